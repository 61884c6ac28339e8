' Partial part of the edit form that declares its menu item fields, a hide flag and handlers for
' visibility, resizing and loading. Showing the form calls ActHyouji, and hiding it hands
' activation back to the owning form. Each resize makes sure the shared tooltip exists and
' re-registers the button hints. Load derives two block widths from the buttons' layout, which
' other parts of the form can read.
Partial Public Class EditForm
    Inherits System.Windows.Forms.Form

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
    ''' Load sets this flag to False; it has no other use in this file.
    ''' </summary>
    Dim _checkEnabled As Boolean
    Dim TgrHide_ As Boolean

    ''' <summary>
    ''' Plain wrapper over TgrHide_ with no side effects when read or set.
    ''' </summary>
    Property TgrHide() As Boolean
        Get
            Return TgrHide_
        End Get
        Set(ByVal value As Boolean)
            TgrHide_ = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on both show and hide, so the Visible test decides the branch.
    ''' </summary>
    Private Sub EditForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then

            ActHyouji()
        Else
            ' Gives focus back to the owning form so it becomes active when this form is hidden.
            Owner.Activate()


        End If
    End Sub

    Private Sub EditForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Resize can fire many times, so the tooltip is created only once and reused. SetToolTip
        ' replaces a control's previous text, so calling it again does not add duplicates.
        If ToolTips Is Nothing Then ToolTips = New ToolTip
        ' A zero delay makes each hint appear as soon as the pointer rests on a control.
        ToolTips.InitialDelay = 0

        ToolTips.SetToolTip(ComboBox1, "このブロックのＧコードを変更します")
        ToolTips.SetToolTip(Button6, "前のブロックを選択します")
        ToolTips.SetToolTip(Button5, "次のブロックを選択します")
        ToolTips.SetToolTip(Button8, "このブロックの状態を編集します")
        ToolTips.SetToolTip(Button9, "データ全体に対し編集を加えます")
        ToolTips.SetToolTip(Button10, "その他の操作を行います")

    End Sub
    Private Sub EditForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BlockWidthTurn = Button1.Width
        ' Two Button1 widths plus the gap between Button1 and Button2. Example: Left 10, Width 40,
        ' Button2.Left 55 gives a gap of 5, so 40*2+5 = 85.
        BlockWidthLinear = Button1.Width * 2 + (Button2.Left - (Button1.Left + Button1.Width))
        _checkEnabled = False

    End Sub
End Class
