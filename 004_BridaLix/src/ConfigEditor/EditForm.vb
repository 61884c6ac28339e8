Imports BridaLix
Namespace Global.ConfigEditor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent has to run first. Every WithEvents control field below is Nothing until
    ''' it runs, and a Handles-bound handler is attached only when its field is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if components.Dispose throws. Without
        ' it, the base form would keep its window handle and child controls alive.
        Try
            ' disposing is False when this is reached from the finalizer, where other managed
            ' objects may already be finalized, so components is touched only on an explicit
            ' Dispose call. components stays Nothing when no designer component needs a container,
            ' which is why the Nothing check is needed.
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
    ''' Assigning to a WithEvents field detaches its Handles-bound handlers from the old control and
    ''' attaches them to the new one. Replacing or clearing any of these fields therefore changes
    ''' which control raises the events. Being Friend, they can be reassigned from anywhere in the
    ''' assembly.
    ''' </summary>
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ストックしてクリアToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents クリップボードにコピーToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents クリアToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents 右方向オフセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右lにオフセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現パスから右にオフセット複写ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現パスに右オフセット複写ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左方向オフセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左にオフセット移動ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents パスから左オフセット複写ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents パスに左オフセット複写ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 逆順ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バラ順ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ループ閉じToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右InOutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左InOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents スライドToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents スライド複写ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 旋回移動ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 相対旋回複写ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 拡縮ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反転ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反転複写ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 旋削スライドToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 旋回複写ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 説明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 説明ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents 座標系ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 移動修正ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 延長助走ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ベクトル助走ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CW助走ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CCW助走ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ベクトル延長ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CW延長ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CCW延長ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 鏡像反転正順ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 鏡像反転逆順ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現データを複写正順ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現データを複写逆順ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現データに複写正順ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現データに複写逆順ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドットツールToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DotLineToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DotPathToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FillDotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DGenDotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 移動量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 現在位置定義ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents オフセット定義ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents しきい設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 分割分解ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 等分分割ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents タテヨコ分解ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヨコタテ分解ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 挿入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XacToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 区切りマーカーBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右OffOnサイクルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左OffOnサイクルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右区切りOnOffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左区切りOnOffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ブロックのコードToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 直接編集ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SコードセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FコードセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 深さをセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Plain Dim fields in a class are Private, and both widths stay 0 until something stores a
    ''' backup in them.
    ''' </summary>
    Dim BlockWidthTurn As Integer, BlockWidthLinear As Integer '部分拡大表示用画面幅のバックアップ値
    Dim _checkEnabled As Boolean 'コントロール上にマウス入れたかの判断用
    ''' <summary>
    ''' Declared without New, so ToolTips is Nothing until something assigns it, and member access
    ''' before then throws a NullReferenceException. It is Public, so code outside the form can
    ''' replace it at any time.
    ''' </summary>
    Public ToolTips As ToolTip ' Simpleコントロール用
    Dim TgrHide_ As Boolean, TgrRefCancel As Boolean 'SimpleのUnloadなのにCheckChngが勝手に発火する件
    ''' <summary>
    ''' These seven values start at 0.0 and are Private. Only code in the EditForm partial class,
    ''' across all its files, can change them.
    ''' </summary>
    Private CoordR As Double
    Private CoordT As Double
    Private CoordU As Double
    Private CoordV As Double
    Private CoordW As Double
    Private CoordX As Double
    Private CoordY As Double
End Class
End Namespace
