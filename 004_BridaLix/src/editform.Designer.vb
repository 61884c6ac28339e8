Partial Class EditForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.挿入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XacToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.区切りマーカーBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.右OffOnサイクルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.左OffOnサイクルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.右区切りOnOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.左区切りOnOffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.分割分解ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.等分分割ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.タテヨコ分解ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヨコタテ分解ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.延長助走ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ベクトル助走ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CW助走ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CCW助走ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ベクトル延長ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CW延長ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CCW延長ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.移動修正ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.オフセット定義ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ブロックのコードToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.直接編集ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SコードセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FコードセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.深さをセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.逆順ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.バラ順ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ループ閉じToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.右InOutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.左InOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.拡縮ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.反転ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.鏡像反転正順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.鏡像反転逆順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.反転複写ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.現データを複写正順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.現データを複写逆順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.現データに複写正順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.現データに複写逆順ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.スライドToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.移動量ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.現在位置定義ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.スライド複写ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.説明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.旋削スライドToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.上ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.下ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.左ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.右ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.旋回移動ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.旋回複写ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.説明ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.相対旋回複写ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.右方向オフセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.右lにオフセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.現パスから右にオフセット複写ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.現パスに右オフセット複写ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.左方向オフセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.左にオフセット移動ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.パスから左オフセット複写ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.パスに左オフセット複写ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ドットツールToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DotLineToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DotPathToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.FillDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DGenDotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.しきい設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UndoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.座標系ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.クリップボードにコピーToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ストックしてクリアToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.クリアToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(3, 19)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(42, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Abs"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(48, 19)
        Me.Button2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(42, 23)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Abs"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Location = New System.Drawing.Point(3, 44)
        Me.Button3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(42, 23)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Inc"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(48, 44)
        Me.Button4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(42, 23)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "Inc"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button10.Location = New System.Drawing.Point(90, 122)
        Me.Button10.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(77, 24)
        Me.Button10.TabIndex = 5
        Me.Button10.Text = "操作"
        Me.Button10.UseVisualStyleBackColor = True
        Me.Button10.Visible = False
        '
        'Button9
        '
        Me.Button9.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button9.Location = New System.Drawing.Point(90, 144)
        Me.Button9.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(77, 24)
        Me.Button9.TabIndex = 4
        Me.Button9.Text = "データ編集"
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Visible = False
        '
        'Button8
        '
        Me.Button8.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Location = New System.Drawing.Point(104, 14)
        Me.Button8.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(131, 24)
        Me.Button8.TabIndex = 3
        Me.Button8.Text = "ブロック編集"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.挿入ToolStripMenuItem, Me.ToolStripMenuItem1, Me.分割分解ToolStripMenuItem, Me.延長助走ToolStripMenuItem, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.移動修正ToolStripMenuItem, Me.オフセット定義ToolStripMenuItem1, Me.削除ToolStripMenuItem, Me.ToolStripSeparator2, Me.ブロックのコードToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(182, 230)
        '
        '挿入ToolStripMenuItem
        '
        Me.挿入ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.XacToolStripMenuItem, Me.区切りマーカーBToolStripMenuItem, Me.右OffOnサイクルToolStripMenuItem, Me.左OffOnサイクルToolStripMenuItem, Me.右区切りOnOffToolStripMenuItem, Me.左区切りOnOffToolStripMenuItem})
        Me.挿入ToolStripMenuItem.Name = "挿入ToolStripMenuItem"
        Me.挿入ToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.挿入ToolStripMenuItem.Text = "挿入"
        '
        'XacToolStripMenuItem
        '
        Me.XacToolStripMenuItem.Name = "XacToolStripMenuItem"
        Me.XacToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.XacToolStripMenuItem.Text = "Xac"
        Me.XacToolStripMenuItem.ToolTipText = "Xacデータを挿入する"
        '
        '区切りマーカーBToolStripMenuItem
        '
        Me.区切りマーカーBToolStripMenuItem.Name = "区切りマーカーBToolStripMenuItem"
        Me.区切りマーカーBToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.区切りマーカーBToolStripMenuItem.Text = "区切りマーカー(B)"
        Me.区切りマーカーBToolStripMenuItem.ToolTipText = "前のブロックとこのブロックの間に区切りを挿入"
        '
        '右OffOnサイクルToolStripMenuItem
        '
        Me.右OffOnサイクルToolStripMenuItem.Name = "右OffOnサイクルToolStripMenuItem"
        Me.右OffOnサイクルToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.右OffOnサイクルToolStripMenuItem.Text = "右扇サイクル⤵(R_OG)"
        '
        '左OffOnサイクルToolStripMenuItem
        '
        Me.左OffOnサイクルToolStripMenuItem.Name = "左OffOnサイクルToolStripMenuItem"
        Me.左OffOnサイクルToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.左OffOnサイクルToolStripMenuItem.Text = "左扇サイクル⤴(L_OG)"
        '
        '右区切りOnOffToolStripMenuItem
        '
        Me.右区切りOnOffToolStripMenuItem.Name = "右区切りOnOffToolStripMenuItem"
        Me.右区切りOnOffToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.右区切りOnOffToolStripMenuItem.Text = "右区切りOnOff"
        '
        '左区切りOnOffToolStripMenuItem
        '
        Me.左区切りOnOffToolStripMenuItem.Name = "左区切りOnOffToolStripMenuItem"
        Me.左区切りOnOffToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.左区切りOnOffToolStripMenuItem.Text = "左区切りOnOff"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItem1.Text = "フィレット挿入"
        '
        '分割分解ToolStripMenuItem
        '
        Me.分割分解ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.等分分割ToolStripMenuItem, Me.タテヨコ分解ToolStripMenuItem1, Me.ヨコタテ分解ToolStripMenuItem1})
        Me.分割分解ToolStripMenuItem.Name = "分割分解ToolStripMenuItem"
        Me.分割分解ToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.分割分解ToolStripMenuItem.Text = "分割・分解"
        '
        '等分分割ToolStripMenuItem
        '
        Me.等分分割ToolStripMenuItem.Name = "等分分割ToolStripMenuItem"
        Me.等分分割ToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.等分分割ToolStripMenuItem.Text = "等分分割"
        Me.等分分割ToolStripMenuItem.ToolTipText = "選択中ブロックを等長に分解"
        '
        'タテヨコ分解ToolStripMenuItem1
        '
        Me.タテヨコ分解ToolStripMenuItem1.Name = "タテヨコ分解ToolStripMenuItem1"
        Me.タテヨコ分解ToolStripMenuItem1.Size = New System.Drawing.Size(158, 22)
        Me.タテヨコ分解ToolStripMenuItem1.Text = "タテヨコ分解(F11)"
        Me.タテヨコ分解ToolStripMenuItem1.ToolTipText = "選択中ブロックをタテ・ヨコ移動に分解"
        '
        'ヨコタテ分解ToolStripMenuItem1
        '
        Me.ヨコタテ分解ToolStripMenuItem1.Name = "ヨコタテ分解ToolStripMenuItem1"
        Me.ヨコタテ分解ToolStripMenuItem1.Size = New System.Drawing.Size(158, 22)
        Me.ヨコタテ分解ToolStripMenuItem1.Text = "ヨコタテ分解(F12)"
        Me.ヨコタテ分解ToolStripMenuItem1.ToolTipText = "選択中ブロックをヨコ・タテ移動に分解"
        '
        '延長助走ToolStripMenuItem
        '
        Me.延長助走ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ベクトル助走ToolStripMenuItem1, Me.CW助走ToolStripMenuItem, Me.CCW助走ToolStripMenuItem, Me.ベクトル延長ToolStripMenuItem1, Me.CW延長ToolStripMenuItem, Me.CCW延長ToolStripMenuItem})
        Me.延長助走ToolStripMenuItem.Name = "延長助走ToolStripMenuItem"
        Me.延長助走ToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.延長助走ToolStripMenuItem.Text = "延長・助走"
        '
        'ベクトル助走ToolStripMenuItem1
        '
        Me.ベクトル助走ToolStripMenuItem1.Name = "ベクトル助走ToolStripMenuItem1"
        Me.ベクトル助走ToolStripMenuItem1.Size = New System.Drawing.Size(147, 22)
        Me.ベクトル助走ToolStripMenuItem1.Text = "↗ベクトル助走"
        '
        'CW助走ToolStripMenuItem
        '
        Me.CW助走ToolStripMenuItem.Name = "CW助走ToolStripMenuItem"
        Me.CW助走ToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CW助走ToolStripMenuItem.Text = "⤵CW助走"
        '
        'CCW助走ToolStripMenuItem
        '
        Me.CCW助走ToolStripMenuItem.Name = "CCW助走ToolStripMenuItem"
        Me.CCW助走ToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CCW助走ToolStripMenuItem.Text = "⤴CCW助走"
        '
        'ベクトル延長ToolStripMenuItem1
        '
        Me.ベクトル延長ToolStripMenuItem1.Name = "ベクトル延長ToolStripMenuItem1"
        Me.ベクトル延長ToolStripMenuItem1.Size = New System.Drawing.Size(147, 22)
        Me.ベクトル延長ToolStripMenuItem1.Text = "ベクトル延長↗"
        '
        'CW延長ToolStripMenuItem
        '
        Me.CW延長ToolStripMenuItem.Name = "CW延長ToolStripMenuItem"
        Me.CW延長ToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CW延長ToolStripMenuItem.Text = "CW延長⤵"
        '
        'CCW延長ToolStripMenuItem
        '
        Me.CCW延長ToolStripMenuItem.Name = "CCW延長ToolStripMenuItem"
        Me.CCW延長ToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.CCW延長ToolStripMenuItem.Text = "CCW延長⤴"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItem2.Text = "↑↑↑  (PageUp)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItem3.Text = "↓↓↓  (PageDown)"
        '
        '移動修正ToolStripMenuItem
        '
        Me.移動修正ToolStripMenuItem.Name = "移動修正ToolStripMenuItem"
        Me.移動修正ToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.移動修正ToolStripMenuItem.Text = "移動修正"
        '
        'オフセット定義ToolStripMenuItem1
        '
        Me.オフセット定義ToolStripMenuItem1.Name = "オフセット定義ToolStripMenuItem1"
        Me.オフセット定義ToolStripMenuItem1.Size = New System.Drawing.Size(181, 22)
        Me.オフセット定義ToolStripMenuItem1.Text = "オフセット定義"
        Me.オフセット定義ToolStripMenuItem1.ToolTipText = "この座標を基準にして座標系を再定義"
        '
        '削除ToolStripMenuItem
        '
        Me.削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        Me.削除ToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.削除ToolStripMenuItem.Text = "削除"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(178, 6)
        '
        'ブロックのコードToolStripMenuItem
        '
        Me.ブロックのコードToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.直接編集ToolStripMenuItem, Me.SコードセットToolStripMenuItem, Me.FコードセットToolStripMenuItem, Me.深さをセットToolStripMenuItem})
        Me.ブロックのコードToolStripMenuItem.Name = "ブロックのコードToolStripMenuItem"
        Me.ブロックのコードToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.ブロックのコードToolStripMenuItem.Text = "ブロックのコード"
        '
        '直接編集ToolStripMenuItem
        '
        Me.直接編集ToolStripMenuItem.Name = "直接編集ToolStripMenuItem"
        Me.直接編集ToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.直接編集ToolStripMenuItem.Text = "直接編集"
        '
        'SコードセットToolStripMenuItem
        '
        Me.SコードセットToolStripMenuItem.Name = "SコードセットToolStripMenuItem"
        Me.SコードセットToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.SコードセットToolStripMenuItem.Text = "Sコードセット"
        '
        'FコードセットToolStripMenuItem
        '
        Me.FコードセットToolStripMenuItem.Name = "FコードセットToolStripMenuItem"
        Me.FコードセットToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.FコードセットToolStripMenuItem.Text = "Fコードセット"
        '
        '深さをセットToolStripMenuItem
        '
        Me.深さをセットToolStripMenuItem.Name = "深さをセットToolStripMenuItem"
        Me.深さをセットToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.深さをセットToolStripMenuItem.Text = "深さをセット"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.逆順ToolStripMenuItem1, Me.バラ順ToolStripMenuItem1, Me.ループ閉じToolStripMenuItem1, Me.右InOutToolStripMenuItem1, Me.左InOutToolStripMenuItem, Me.ToolStripSeparator8, Me.拡縮ToolStripMenuItem1, Me.反転ToolStripMenuItem1, Me.反転複写ToolStripMenuItem1, Me.ToolStripSeparator3, Me.スライドToolStripMenuItem, Me.旋回移動ToolStripMenuItem, Me.ToolStripSeparator9, Me.スライド複写ToolStripMenuItem1, Me.旋削スライドToolStripMenuItem, Me.旋回複写ToolStripMenuItem, Me.相対旋回複写ToolStripMenuItem1, Me.ToolStripSeparator7, Me.右方向オフセットToolStripMenuItem, Me.左方向オフセットToolStripMenuItem, Me.ドットツールToolStripMenuItem, Me.しきい設定ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(183, 446)
        '
        '逆順ToolStripMenuItem1
        '
        Me.逆順ToolStripMenuItem1.Name = "逆順ToolStripMenuItem1"
        Me.逆順ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.逆順ToolStripMenuItem1.Text = "逆順"
        Me.逆順ToolStripMenuItem1.ToolTipText = "現在のパスを逆順にします"
        '
        'バラ順ToolStripMenuItem1
        '
        Me.バラ順ToolStripMenuItem1.Name = "バラ順ToolStripMenuItem1"
        Me.バラ順ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.バラ順ToolStripMenuItem1.Text = "バラ順"
        Me.バラ順ToolStripMenuItem1.ToolTipText = "選択座標の順序をバラバラにします"
        '
        'ループ閉じToolStripMenuItem1
        '
        Me.ループ閉じToolStripMenuItem1.Name = "ループ閉じToolStripMenuItem1"
        Me.ループ閉じToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.ループ閉じToolStripMenuItem1.Text = "ループ閉じ"
        Me.ループ閉じToolStripMenuItem1.ToolTipText = "現在のパスを閉ループにします(初期座標に戻す)"
        '
        '右InOutToolStripMenuItem1
        '
        Me.右InOutToolStripMenuItem1.Name = "右InOutToolStripMenuItem1"
        Me.右InOutToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.右InOutToolStripMenuItem1.Text = "⤵　右In/Out"
        Me.右InOutToolStripMenuItem1.ToolTipText = "現在のパス先頭に右旋回アプローチ、パス末尾に旋回退避を追加します"
        '
        '左InOutToolStripMenuItem
        '
        Me.左InOutToolStripMenuItem.Name = "左InOutToolStripMenuItem"
        Me.左InOutToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.左InOutToolStripMenuItem.Text = "⤴　左In/Out"
        Me.左InOutToolStripMenuItem.ToolTipText = "現在のパス先頭に左旋回アプローチ、パス末尾に旋回退避を追加します"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(179, 6)
        '
        '拡縮ToolStripMenuItem1
        '
        Me.拡縮ToolStripMenuItem1.Name = "拡縮ToolStripMenuItem1"
        Me.拡縮ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.拡縮ToolStripMenuItem1.Text = "拡縮"
        Me.拡縮ToolStripMenuItem1.ToolTipText = "現在選択済み座標のタテヨコ倍率を変更する"
        '
        '反転ToolStripMenuItem1
        '
        Me.反転ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.鏡像反転正順ToolStripMenuItem, Me.鏡像反転逆順ToolStripMenuItem})
        Me.反転ToolStripMenuItem1.Name = "反転ToolStripMenuItem1"
        Me.反転ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.反転ToolStripMenuItem1.Text = "反転"
        '
        '鏡像反転正順ToolStripMenuItem
        '
        Me.鏡像反転正順ToolStripMenuItem.Name = "鏡像反転正順ToolStripMenuItem"
        Me.鏡像反転正順ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.鏡像反転正順ToolStripMenuItem.Text = "鏡像反転(正順)"
        Me.鏡像反転正順ToolStripMenuItem.ToolTipText = "現在のパスを鏡像反転します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※進行方向は鏡像(正順)になります"
        '
        '鏡像反転逆順ToolStripMenuItem
        '
        Me.鏡像反転逆順ToolStripMenuItem.Name = "鏡像反転逆順ToolStripMenuItem"
        Me.鏡像反転逆順ToolStripMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.鏡像反転逆順ToolStripMenuItem.Text = "鏡像反転(逆順)"
        Me.鏡像反転逆順ToolStripMenuItem.ToolTipText = "現在のパスを鏡像反転します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※進行方向は反転し逆順になります"
        '
        '反転複写ToolStripMenuItem1
        '
        Me.反転複写ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.現データを複写正順ToolStripMenuItem, Me.現データを複写逆順ToolStripMenuItem, Me.現データに複写正順ToolStripMenuItem, Me.現データに複写逆順ToolStripMenuItem})
        Me.反転複写ToolStripMenuItem1.Name = "反転複写ToolStripMenuItem1"
        Me.反転複写ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.反転複写ToolStripMenuItem1.Text = "反転複写"
        '
        '現データを複写正順ToolStripMenuItem
        '
        Me.現データを複写正順ToolStripMenuItem.Name = "現データを複写正順ToolStripMenuItem"
        Me.現データを複写正順ToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.現データを複写正順ToolStripMenuItem.Text = "現データを複写(正順)"
        Me.現データを複写正順ToolStripMenuItem.ToolTipText = "現在のパスを鏡像反転し複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "複写部分の進行方向は変更されません(鏡像のまま)"
        '
        '現データを複写逆順ToolStripMenuItem
        '
        Me.現データを複写逆順ToolStripMenuItem.Name = "現データを複写逆順ToolStripMenuItem"
        Me.現データを複写逆順ToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.現データを複写逆順ToolStripMenuItem.Text = "現データを複写(逆順)"
        Me.現データを複写逆順ToolStripMenuItem.ToolTipText = "現在のパスを鏡像反転し複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "複写部分の進行方向は逆順になります"
        '
        '現データに複写正順ToolStripMenuItem
        '
        Me.現データに複写正順ToolStripMenuItem.Name = "現データに複写正順ToolStripMenuItem"
        Me.現データに複写正順ToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.現データに複写正順ToolStripMenuItem.Text = "現データに複写(正順)"
        Me.現データに複写正順ToolStripMenuItem.ToolTipText = "鏡像を生成し、現在パスに複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "鏡像部分の進行方向は鏡像のまま"
        '
        '現データに複写逆順ToolStripMenuItem
        '
        Me.現データに複写逆順ToolStripMenuItem.Name = "現データに複写逆順ToolStripMenuItem"
        Me.現データに複写逆順ToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.現データに複写逆順ToolStripMenuItem.Text = "現データに複写(逆順)"
        Me.現データに複写逆順ToolStripMenuItem.ToolTipText = "鏡像を生成し、現在パスに複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "鏡像部分の進行方向は逆順になります"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(179, 6)
        '
        'スライドToolStripMenuItem
        '
        Me.スライドToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.移動量ToolStripMenuItem, Me.現在位置定義ToolStripMenuItem})
        Me.スライドToolStripMenuItem.Name = "スライドToolStripMenuItem"
        Me.スライドToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.スライドToolStripMenuItem.Text = "スライド"
        '
        '移動量ToolStripMenuItem
        '
        Me.移動量ToolStripMenuItem.Name = "移動量ToolStripMenuItem"
        Me.移動量ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.移動量ToolStripMenuItem.Text = "移動量"
        Me.移動量ToolStripMenuItem.ToolTipText = "座標の移動量を入力して移動"
        '
        '現在位置定義ToolStripMenuItem
        '
        Me.現在位置定義ToolStripMenuItem.Name = "現在位置定義ToolStripMenuItem"
        Me.現在位置定義ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.現在位置定義ToolStripMenuItem.Text = "現在位置定義"
        Me.現在位置定義ToolStripMenuItem.ToolTipText = "選択ブロックの座標を再定義してパス全体を移動する"
        '
        'スライド複写ToolStripMenuItem1
        '
        Me.スライド複写ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.説明ToolStripMenuItem})
        Me.スライド複写ToolStripMenuItem1.Name = "スライド複写ToolStripMenuItem1"
        Me.スライド複写ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.スライド複写ToolStripMenuItem1.Text = "スライド複写"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem4.Text = "〇⇒"
        Me.ToolStripMenuItem4.ToolTipText = "現在のパスをスライドして複写する" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "タテヨコ移動量と移動ピッチを設定" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "複写部分は現パス後に生成される"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem5.Text = "⇒〇"
        Me.ToolStripMenuItem5.ToolTipText = "パスを複製して現パスまでスライドさせます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "タテヨコ移動量と移動ピッチを設定" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "複写部分は元パス前に生成される"
        '
        '説明ToolStripMenuItem
        '
        Me.説明ToolStripMenuItem.Name = "説明ToolStripMenuItem"
        Me.説明ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.説明ToolStripMenuItem.Text = "説明"
        '
        '旋削スライドToolStripMenuItem
        '
        Me.旋削スライドToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.上ToolStripMenuItem, Me.下ToolStripMenuItem, Me.左ToolStripMenuItem, Me.右ToolStripMenuItem})
        Me.旋削スライドToolStripMenuItem.Name = "旋削スライドToolStripMenuItem"
        Me.旋削スライドToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.旋削スライドToolStripMenuItem.Text = "旋削スライド"
        Me.旋削スライドToolStripMenuItem.ToolTipText = "しきい値を設定し、現パスまでをスライドで埋める" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "切込み切削 : パス開始時に切削送りで切込みする" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & """切上がり : パス終了時に切削で切上がり" & "を実施"
        '
        '上ToolStripMenuItem
        '
        Me.上ToolStripMenuItem.Name = "上ToolStripMenuItem"
        Me.上ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.上ToolStripMenuItem.Text = "↑上↑"
        '
        '下ToolStripMenuItem
        '
        Me.下ToolStripMenuItem.Name = "下ToolStripMenuItem"
        Me.下ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.下ToolStripMenuItem.Text = "↓下↓"
        '
        '左ToolStripMenuItem
        '
        Me.左ToolStripMenuItem.Name = "左ToolStripMenuItem"
        Me.左ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.左ToolStripMenuItem.Text = "←左←"
        '
        '右ToolStripMenuItem
        '
        Me.右ToolStripMenuItem.Name = "右ToolStripMenuItem"
        Me.右ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.右ToolStripMenuItem.Text = "→右→"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(179, 6)
        '
        '旋回移動ToolStripMenuItem
        '
        Me.旋回移動ToolStripMenuItem.Name = "旋回移動ToolStripMenuItem"
        Me.旋回移動ToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.旋回移動ToolStripMenuItem.Text = "旋回移動"
        Me.旋回移動ToolStripMenuItem.ToolTipText = "現パスを指定座標を中心に回転"
        '
        '旋回複写ToolStripMenuItem
        '
        Me.旋回複写ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.説明ToolStripMenuItem1})
        Me.旋回複写ToolStripMenuItem.Name = "旋回複写ToolStripMenuItem"
        Me.旋回複写ToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.旋回複写ToolStripMenuItem.Text = "旋回複写"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem6.Text = "〇⇒"
        Me.ToolStripMenuItem6.ToolTipText = "指定座標中心に現パスを旋回して複写" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "角度ピッチと複写回数を指定"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem7.Text = "⇒〇"
        Me.ToolStripMenuItem7.ToolTipText = "パスを複製して現パスまで回転複写" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "角度ピッチと複写回数を指定"
        '
        '説明ToolStripMenuItem1
        '
        Me.説明ToolStripMenuItem1.Name = "説明ToolStripMenuItem1"
        Me.説明ToolStripMenuItem1.Size = New System.Drawing.Size(98, 22)
        Me.説明ToolStripMenuItem1.Text = "説明"
        '
        '相対旋回複写ToolStripMenuItem1
        '
        Me.相対旋回複写ToolStripMenuItem1.Name = "相対旋回複写ToolStripMenuItem1"
        Me.相対旋回複写ToolStripMenuItem1.Size = New System.Drawing.Size(182, 22)
        Me.相対旋回複写ToolStripMenuItem1.Text = "相対旋回複写　〇⇒"
        Me.相対旋回複写ToolStripMenuItem1.ToolTipText = "指定座標中心に現パスを相対角度で回転複写" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "複写毎に角度を指定"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(179, 6)
        '
        '右方向オフセットToolStripMenuItem
        '
        Me.右方向オフセットToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.右lにオフセットToolStripMenuItem, Me.現パスから右にオフセット複写ToolStripMenuItem, Me.現パスに右オフセット複写ToolStripMenuItem})
        Me.右方向オフセットToolStripMenuItem.Name = "右方向オフセットToolStripMenuItem"
        Me.右方向オフセットToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.右方向オフセットToolStripMenuItem.Text = "右方向オフセット"
        '
        '右lにオフセットToolStripMenuItem
        '
        Me.右lにオフセットToolStripMenuItem.Name = "右lにオフセットToolStripMenuItem"
        Me.右lにオフセットToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.右lにオフセットToolStripMenuItem.Text = "右にオフセット移動"
        Me.右lにオフセットToolStripMenuItem.ToolTipText = "現在のパスを右方向にオフセット移動します"
        '
        '現パスから右にオフセット複写ToolStripMenuItem
        '
        Me.現パスから右にオフセット複写ToolStripMenuItem.Name = "現パスから右にオフセット複写ToolStripMenuItem"
        Me.現パスから右にオフセット複写ToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.現パスから右にオフセット複写ToolStripMenuItem.Text = "パスから右オフセット複写 ↑⇒"
        Me.現パスから右にオフセット複写ToolStripMenuItem.ToolTipText = "現在のパスを右方向にオフセット複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ピッチと回数を指定できます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rアプローチを付加した場合,区切り" & "は付加されません"
        '
        '現パスに右オフセット複写ToolStripMenuItem
        '
        Me.現パスに右オフセット複写ToolStripMenuItem.Name = "現パスに右オフセット複写ToolStripMenuItem"
        Me.現パスに右オフセット複写ToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.現パスに右オフセット複写ToolStripMenuItem.Text = "パスに右オフセット複写　⇒↑"
        Me.現パスに右オフセット複写ToolStripMenuItem.ToolTipText = "現在のパスに向かって右オフセット複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ピッチと回数を指定できます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rアプローチを付加した場合,区切り" & "は付加されません"
        '
        '左方向オフセットToolStripMenuItem
        '
        Me.左方向オフセットToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.左にオフセット移動ToolStripMenuItem, Me.パスから左オフセット複写ToolStripMenuItem, Me.パスに左オフセット複写ToolStripMenuItem})
        Me.左方向オフセットToolStripMenuItem.Name = "左方向オフセットToolStripMenuItem"
        Me.左方向オフセットToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.左方向オフセットToolStripMenuItem.Text = "左方向オフセット"
        '
        '左にオフセット移動ToolStripMenuItem
        '
        Me.左にオフセット移動ToolStripMenuItem.Name = "左にオフセット移動ToolStripMenuItem"
        Me.左にオフセット移動ToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.左にオフセット移動ToolStripMenuItem.Text = "左にオフセット移動"
        Me.左にオフセット移動ToolStripMenuItem.ToolTipText = "現在のパスを左方向にオフセット移動します"
        '
        'パスから左オフセット複写ToolStripMenuItem
        '
        Me.パスから左オフセット複写ToolStripMenuItem.Name = "パスから左オフセット複写ToolStripMenuItem"
        Me.パスから左オフセット複写ToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.パスから左オフセット複写ToolStripMenuItem.Text = "パスから左オフセット複写 ⇐↑"
        Me.パスから左オフセット複写ToolStripMenuItem.ToolTipText = "現在のパスを左方向にオフセット複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ピッチと回数を指定できます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rアプローチを付加した場合,区切り" & "は付加されません"
        '
        'パスに左オフセット複写ToolStripMenuItem
        '
        Me.パスに左オフセット複写ToolStripMenuItem.Name = "パスに左オフセット複写ToolStripMenuItem"
        Me.パスに左オフセット複写ToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.パスに左オフセット複写ToolStripMenuItem.Text = "パスに左オフセット複写　↑⇐"
        Me.パスに左オフセット複写ToolStripMenuItem.ToolTipText = "現在のパスに向かって左オフセット複写します" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ピッチと回数を指定できます" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rアプローチを付加した場合,区切り" & "は付加されません"
        '
        'ドットツールToolStripMenuItem
        '
        Me.ドットツールToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DotLineToolStripMenuItem1, Me.DotPathToolStripMenuItem1, Me.ToolStripSeparator5, Me.FillDotToolStripMenuItem, Me.DGenDotToolStripMenuItem})
        Me.ドットツールToolStripMenuItem.Enabled = False
        Me.ドットツールToolStripMenuItem.Name = "ドットツールToolStripMenuItem"
        Me.ドットツールToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ドットツールToolStripMenuItem.Text = "ドットツール"
        '
        'DotLineToolStripMenuItem1
        '
        Me.DotLineToolStripMenuItem1.Name = "DotLineToolStripMenuItem1"
        Me.DotLineToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.DotLineToolStripMenuItem1.Text = "⇒DotLine⇐"
        Me.DotLineToolStripMenuItem1.ToolTipText = "現在パス両側起点に点の集合に変換"
        '
        'DotPathToolStripMenuItem1
        '
        Me.DotPathToolStripMenuItem1.Name = "DotPathToolStripMenuItem1"
        Me.DotPathToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.DotPathToolStripMenuItem1.Text = "⇒DotPath⇒"
        Me.DotPathToolStripMenuItem1.ToolTipText = "現在パスを点集合に変換"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(138, 6)
        '
        'FillDotToolStripMenuItem
        '
        Me.FillDotToolStripMenuItem.Name = "FillDotToolStripMenuItem"
        Me.FillDotToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.FillDotToolStripMenuItem.Text = "FillDot"
        Me.FillDotToolStripMenuItem.ToolTipText = "現在の形状ををドットで埋める"
        '
        'DGenDotToolStripMenuItem
        '
        Me.DGenDotToolStripMenuItem.Name = "DGenDotToolStripMenuItem"
        Me.DGenDotToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.DGenDotToolStripMenuItem.Text = "D_GenDot"
        '
        'しきい設定ToolStripMenuItem
        '
        Me.しきい設定ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11})
        Me.しきい設定ToolStripMenuItem.Enabled = False
        Me.しきい設定ToolStripMenuItem.Name = "しきい設定ToolStripMenuItem"
        Me.しきい設定ToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.しきい設定ToolStripMenuItem.Text = "しきい設定"
        Me.しきい設定ToolStripMenuItem.ToolTipText = "しきい値を設定して外側をカットオフする"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem8.Text = "↑㊤↑"
        Me.ToolStripMenuItem8.ToolTipText = "しきいを設定し上側を残し" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "パスのしきい下側部分をスキップする"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem9.Text = "↓㊦↓"
        Me.ToolStripMenuItem9.ToolTipText = "しきいを設定し下側を残し" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "パスのしきい上側部分をスキップする"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem10.Text = "⇒㊨⇒"
        Me.ToolStripMenuItem10.ToolTipText = "しきいを設定し右側を残し" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "パスのしきい左側部分をスキップする"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem11.Text = "⇐㊧⇐"
        Me.ToolStripMenuItem11.ToolTipText = "しきいを設定し左側を残し" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "パスのしきい右側部分をスキップする"
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem1, Me.座標系ToolStripMenuItem, Me.保存ToolStripMenuItem, Me.クリップボードにコピーToolStripMenuItem, Me.ストックしてクリアToolStripMenuItem, Me.クリアToolStripMenuItem})
        Me.ContextMenuStrip3.Name = "ContextMenuStrip3"
        Me.ContextMenuStrip3.Size = New System.Drawing.Size(169, 136)
        '
        'UndoToolStripMenuItem1
        '
        Me.UndoToolStripMenuItem1.Name = "UndoToolStripMenuItem1"
        Me.UndoToolStripMenuItem1.Size = New System.Drawing.Size(168, 22)
        Me.UndoToolStripMenuItem1.Text = "Undo"
        Me.UndoToolStripMenuItem1.ToolTipText = "元に戻す"
        '
        '座標系ToolStripMenuItem
        '
        Me.座標系ToolStripMenuItem.Name = "座標系ToolStripMenuItem"
        Me.座標系ToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.座標系ToolStripMenuItem.Text = "座標系"
        Me.座標系ToolStripMenuItem.ToolTipText = "出力座標系を変更"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.保存ToolStripMenuItem.Text = "保存"
        Me.保存ToolStripMenuItem.ToolTipText = "現在のデータを保存する"
        '
        'クリップボードにコピーToolStripMenuItem
        '
        Me.クリップボードにコピーToolStripMenuItem.Name = "クリップボードにコピーToolStripMenuItem"
        Me.クリップボードにコピーToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.クリップボードにコピーToolStripMenuItem.Text = "クリップボードにコピー"
        Me.クリップボードにコピーToolStripMenuItem.ToolTipText = "現在のデータをクリップボードにコピーする"
        '
        'ストックしてクリアToolStripMenuItem
        '
        Me.ストックしてクリアToolStripMenuItem.Name = "ストックしてクリアToolStripMenuItem"
        Me.ストックしてクリアToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ストックしてクリアToolStripMenuItem.Text = "ストックしてクリア"
        Me.ストックしてクリアToolStripMenuItem.ToolTipText = "現在のデータをストックデータに追加しデータをクリアする"
        '
        'クリアToolStripMenuItem
        '
        Me.クリアToolStripMenuItem.Name = "クリアToolStripMenuItem"
        Me.クリアToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.クリアToolStripMenuItem.Text = "クリア"
        Me.クリアToolStripMenuItem.ToolTipText = "現在のデータをクリア"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(93, 73)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Abs/Inc"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TextBox1.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.White
        Me.TextBox1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TextBox1.Location = New System.Drawing.Point(5, 78)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(162, 90)
        Me.TextBox1.TabIndex = 9
        Me.TextBox1.TabStop = False
        '
        'Button5
        '
        Me.Button5.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Location = New System.Drawing.Point(168, 101)
        Me.Button5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(67, 24)
        Me.Button5.TabIndex = 10
        Me.Button5.Text = "次ブロック"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Location = New System.Drawing.Point(168, 78)
        Me.Button6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(67, 24)
        Me.Button6.TabIndex = 11
        Me.Button6.Text = "前ブロック"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.DimGray
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox1.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(100, 49)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(135, 23)
        Me.ComboBox1.TabIndex = 12
        '
        'Button7
        '
        Me.Button7.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Location = New System.Drawing.Point(168, 122)
        Me.Button7.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(67, 24)
        Me.Button7.TabIndex = 14
        Me.Button7.Text = "先頭"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.FlatAppearance.BorderColor = System.Drawing.Color.DimGray
        Me.Button11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button11.Location = New System.Drawing.Point(168, 144)
        Me.Button11.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(67, 24)
        Me.Button11.TabIndex = 13
        Me.Button11.Text = "末尾"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'EditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.ClientSize = New System.Drawing.Size(240, 174)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button8)
        Me.Font = New System.Drawing.Font("Yu Gothic UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "EditForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
