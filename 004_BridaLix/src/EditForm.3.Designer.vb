Partial Class EditForm
    Inherits System.Windows.Forms.Form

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
End Class
