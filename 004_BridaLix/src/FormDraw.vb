' Declares a designer-generated Windows Forms form whose constructor builds its controls and whose
' Dispose override releases the designer's component container before base cleanup. It also holds
' the form's menu item and button fields, drawing state such as a picture box, bitmap and point
' values, two tooltips, integer and flag settings, and a user32 HideCaret import.
Imports System.Runtime.InteropServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first so that the designer-created controls exist before
    ''' anything else uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the container
        ' throws.
        Try
            ' The container is disposed only on an explicit Dispose call (disposing is True) and
            ' only if it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these menu items' events.
    ''' </summary>
    Friend WithEvents 左Block参照ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右Block参照ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 説明ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットラインToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents スナップラインドットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットスライドToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットスライド上ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットスライド下ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットスライド右ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットスライド左ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドット説明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 説明ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 片サイドPickLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 両サイドPickLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 説明ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button

    Private Pict As PictureBox
    Private PictCnt As Point2D
    ''' <summary>
    ''' Unlike the neighbouring fields, MinEdge and MaxEdge are Public, so other classes can read or
    ''' replace them.
    ''' </summary>
    Public MinEdge As Point2D
    Public MaxEdge As Point2D
    Private Anc_X As Integer
    Private Anc_Y As Integer
    Private Img As Bitmap
    ''' <summary>
    ''' HideCaret takes a window handle and returns True if the caret in that window was hidden.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function HideCaret(ByVal hWnd As IntPtr) As Boolean
    End Function
    Private _hintTip As ToolTip
    Private TTs As ToolTip

    Private SnapColor As Integer
    Private SnapSize As Integer
    Private PickColor As Integer
    Private RngDrawC As Single
    Private TgrAntiAlias As Boolean
    Private TgrShowIndex As Boolean
    Private _anchorX As Integer
    Private _anchorY As Integer
    Private LastMouseX As Integer
    Private LastMouseY As Integer
End Class
