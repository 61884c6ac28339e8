Partial Class FormDraw
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents パス切換ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents タテヨコ分解FToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヨコタテ分解F12ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents インデックスサーチShiftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents コマンド表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Snap登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 選択削除DelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 近接削除EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 自由点登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 参照登録IToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 原点設定OToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ポリサーチToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents マルサーチToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XacツールToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Xac貼付けToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents パスCloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 座標SendToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ラインサーチToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 特殊ジェネレータToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents スライドToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 下ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 右ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 階段ドット投影ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドット上ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドット下ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドット右ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ドット左ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents スライド説明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents オフセットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
