Partial Class EditForm
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents UndoToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents クリアToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents 右方向オフセットToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 右lにオフセットToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 現パスから右にオフセット複写ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 現パスに右オフセット複写ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 左方向オフセットToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 左にオフセット移動ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents パスから左オフセット複写ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents パスに左オフセット複写ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 逆順ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents バラ順ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ループ閉じToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 右InOutToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 左InOutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents スライドToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents スライド複写ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
End Class
