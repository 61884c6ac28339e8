Partial Class FormDraw
  Inherits System.Windows.Forms.Form

  'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
  'Windows フォーム デザイナーを使用して変更できます。  
  'コード エディターを使って変更しないでください。
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Button3 = New System.Windows.Forms.Button()
    Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.パス切換ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.インデックスサーチShiftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.原点設定OToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Snap登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.自由点登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.参照登録IToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.選択削除DelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.近接削除EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.タテヨコ分解FToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ヨコタテ分解F12ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ポリサーチToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.マルサーチToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ラインサーチToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.FセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.XacツールToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Xac貼付けToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.パスCloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.座標SendToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.コマンド表示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.ドットラインToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.スナップラインドットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.説明ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
    Me.片サイドPickLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.両サイドPickLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.説明ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドットスライドToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドットスライド上ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドットスライド下ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドットスライド右ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドットスライド左ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドット説明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.スライドToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.上ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.下ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.右ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.左ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.スライド説明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.階段ドット投影ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドット上ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドット下ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドット右ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ドット左ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.オフセットToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.左Block参照ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.右Block参照ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.説明ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.特殊ジェネレータToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.Button4 = New System.Windows.Forms.Button()
    Me.Button5 = New System.Windows.Forms.Button()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.ContextMenuStrip1.SuspendLayout()
    Me.ContextMenuStrip2.SuspendLayout()
    Me.SuspendLayout()
    '
    'PictureBox1
    '
    Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PictureBox1.Location = New System.Drawing.Point(61, 33)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(192, 131)
    Me.PictureBox1.TabIndex = 0
    Me.PictureBox1.TabStop = False
    '
    'Button1
    '
    Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.Button1.ForeColor = System.Drawing.Color.White
    Me.Button1.Location = New System.Drawing.Point(240, 1)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(24, 24)
    Me.Button1.TabIndex = 2
    Me.Button1.Text = "✕"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'Button2
    '
    Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.Button2.ForeColor = System.Drawing.Color.White
    Me.Button2.Location = New System.Drawing.Point(215, 1)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(24, 24)
    Me.Button2.TabIndex = 3
    Me.Button2.Text = "―"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'TextBox1
    '
    Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TextBox1.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TextBox1.ForeColor = System.Drawing.Color.Silver
    Me.TextBox1.Location = New System.Drawing.Point(0, 171)
    Me.TextBox1.Margin = New System.Windows.Forms.Padding(0)
    Me.TextBox1.Multiline = True
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.ReadOnly = True
    Me.TextBox1.Size = New System.Drawing.Size(144, 48)
    Me.TextBox1.TabIndex = 4
    Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'Button3
    '
    Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.Button3.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Button3.ForeColor = System.Drawing.Color.White
    Me.Button3.Location = New System.Drawing.Point(170, 1)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(44, 24)
    Me.Button3.TabIndex = 5
    Me.Button3.Text = "Back"
    Me.Button3.UseVisualStyleBackColor = True
    '
    'ContextMenuStrip1
    '
    Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.パス切換ToolStripMenuItem, Me.インデックスサーチShiftToolStripMenuItem, Me.原点設定OToolStripMenuItem, Me.Snap登録ToolStripMenuItem, Me.自由点登録ToolStripMenuItem, Me.参照登録IToolStripMenuItem, Me.選択削除DelToolStripMenuItem, Me.近接削除EToolStripMenuItem, Me.タテヨコ分解FToolStripMenuItem, Me.ヨコタテ分解F12ToolStripMenuItem, Me.ポリサーチToolStripMenuItem, Me.マルサーチToolStripMenuItem, Me.ラインサーチToolStripMenuItem, Me.FセットToolStripMenuItem, Me.SセットToolStripMenuItem, Me.XacツールToolStripMenuItem, Me.Xac貼付けToolStripMenuItem, Me.パスCloseToolStripMenuItem, Me.座標SendToolStripMenuItem, Me.コマンド表示ToolStripMenuItem})
    Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
    Me.ContextMenuStrip1.Size = New System.Drawing.Size(190, 466)
    '
    'UndoToolStripMenuItem
    '
    Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
    Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.UndoToolStripMenuItem.Text = "Undo (BS)"
    '
    'パス切換ToolStripMenuItem
    '
    Me.パス切換ToolStripMenuItem.Name = "パス切換ToolStripMenuItem"
    Me.パス切換ToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.パス切換ToolStripMenuItem.Text = "パス切換 (←→)"
    '
    'インデックスサーチShiftToolStripMenuItem
    '
    Me.インデックスサーチShiftToolStripMenuItem.Name = "インデックスサーチShiftToolStripMenuItem"
    Me.インデックスサーチShiftToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.インデックスサーチShiftToolStripMenuItem.Text = "インデックスサーチ (Shift)"
    '
    '原点設定OToolStripMenuItem
    '
    Me.原点設定OToolStripMenuItem.Name = "原点設定OToolStripMenuItem"
    Me.原点設定OToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.原点設定OToolStripMenuItem.Text = "原点設定 (O)"
    '
    'Snap登録ToolStripMenuItem
    '
    Me.Snap登録ToolStripMenuItem.Name = "Snap登録ToolStripMenuItem"
    Me.Snap登録ToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.Snap登録ToolStripMenuItem.Text = "Snap登録 (Space)"
    '
    '自由点登録ToolStripMenuItem
    '
    Me.自由点登録ToolStripMenuItem.Name = "自由点登録ToolStripMenuItem"
    Me.自由点登録ToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.自由点登録ToolStripMenuItem.Text = "自由登録 (A)"
    '
    '参照登録IToolStripMenuItem
    '
    Me.参照登録IToolStripMenuItem.Name = "参照登録IToolStripMenuItem"
    Me.参照登録IToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.参照登録IToolStripMenuItem.Text = "参照登録 (I)"
    '
    '選択削除DelToolStripMenuItem
    '
    Me.選択削除DelToolStripMenuItem.Name = "選択削除DelToolStripMenuItem"
    Me.選択削除DelToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.選択削除DelToolStripMenuItem.Text = "選択削除 (Del)"
    '
    '近接削除EToolStripMenuItem
    '
    Me.近接削除EToolStripMenuItem.Name = "近接削除EToolStripMenuItem"
    Me.近接削除EToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.近接削除EToolStripMenuItem.Text = "近接削除 (E)"
    '
    'タテヨコ分解FToolStripMenuItem
    '
    Me.タテヨコ分解FToolStripMenuItem.Name = "タテヨコ分解FToolStripMenuItem"
    Me.タテヨコ分解FToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.タテヨコ分解FToolStripMenuItem.Text = "タテヨコ分解 (F11)"
    '
    'ヨコタテ分解F12ToolStripMenuItem
    '
    Me.ヨコタテ分解F12ToolStripMenuItem.Name = "ヨコタテ分解F12ToolStripMenuItem"
    Me.ヨコタテ分解F12ToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.ヨコタテ分解F12ToolStripMenuItem.Text = "ヨコタテ分解 (F12)"
    '
    'ポリサーチToolStripMenuItem
    '
    Me.ポリサーチToolStripMenuItem.Name = "ポリサーチToolStripMenuItem"
    Me.ポリサーチToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.ポリサーチToolStripMenuItem.Text = "ポリサーチ (P)"
    '
    'マルサーチToolStripMenuItem
    '
    Me.マルサーチToolStripMenuItem.Name = "マルサーチToolStripMenuItem"
    Me.マルサーチToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.マルサーチToolStripMenuItem.Text = "マルサーチ (M)"
    '
    'ラインサーチToolStripMenuItem
    '
    Me.ラインサーチToolStripMenuItem.Name = "ラインサーチToolStripMenuItem"
    Me.ラインサーチToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.ラインサーチToolStripMenuItem.Text = "ラインサーチ (L)"
    '
    'FセットToolStripMenuItem
    '
    Me.FセットToolStripMenuItem.Name = "FセットToolStripMenuItem"
    Me.FセットToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.FセットToolStripMenuItem.Text = "F-セット (F)"
    '
    'SセットToolStripMenuItem
    '
    Me.SセットToolStripMenuItem.Name = "SセットToolStripMenuItem"
    Me.SセットToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.SセットToolStripMenuItem.Text = "S-セット (S)"
    '
    'XacツールToolStripMenuItem
    '
    Me.XacツールToolStripMenuItem.Name = "XacツールToolStripMenuItem"
    Me.XacツールToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.XacツールToolStripMenuItem.Text = "Xacツール (T)"
    '
    'Xac貼付けToolStripMenuItem
    '
    Me.Xac貼付けToolStripMenuItem.Name = "Xac貼付けToolStripMenuItem"
    Me.Xac貼付けToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.Xac貼付けToolStripMenuItem.Text = "Xac貼付け (D)"
    '
    'パスCloseToolStripMenuItem
    '
    Me.パスCloseToolStripMenuItem.Name = "パスCloseToolStripMenuItem"
    Me.パスCloseToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.パスCloseToolStripMenuItem.Text = "パスClose (C)"
    '
    '座標SendToolStripMenuItem
    '
    Me.座標SendToolStripMenuItem.Name = "座標SendToolStripMenuItem"
    Me.座標SendToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.座標SendToolStripMenuItem.Text = "座標Send (F1)"
    '
    'コマンド表示ToolStripMenuItem
    '
    Me.コマンド表示ToolStripMenuItem.Name = "コマンド表示ToolStripMenuItem"
    Me.コマンド表示ToolStripMenuItem.Size = New System.Drawing.Size(189, 22)
    Me.コマンド表示ToolStripMenuItem.Text = "コマンド表示 (Ctrl)"
    '
    'ContextMenuStrip2
    '
    Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ドットラインToolStripMenuItem, Me.ドットスライドToolStripMenuItem, Me.ToolStripSeparator1, Me.スライドToolStripMenuItem, Me.階段ドット投影ToolStripMenuItem, Me.ToolStripSeparator2, Me.オフセットToolStripMenuItem, Me.ToolStripSeparator4, Me.特殊ジェネレータToolStripMenuItem})
    Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
    Me.ContextMenuStrip2.Size = New System.Drawing.Size(181, 154)
    '
    'ドットラインToolStripMenuItem
    '
    Me.ドットラインToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.スナップラインドットToolStripMenuItem, Me.説明ToolStripMenuItem3, Me.片サイドPickLineToolStripMenuItem, Me.両サイドPickLineToolStripMenuItem, Me.説明ToolStripMenuItem4})
    Me.ドットラインToolStripMenuItem.Name = "ドットラインToolStripMenuItem"
    Me.ドットラインToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
    Me.ドットラインToolStripMenuItem.Text = "ドットライン"
    '
    'スナップラインドットToolStripMenuItem
    '
    Me.スナップラインドットToolStripMenuItem.Name = "スナップラインドットToolStripMenuItem"
    Me.スナップラインドットToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
    Me.スナップラインドットToolStripMenuItem.Text = "スナップラインドット"
    '
    '説明ToolStripMenuItem3
    '
    Me.説明ToolStripMenuItem3.Name = "説明ToolStripMenuItem3"
    Me.説明ToolStripMenuItem3.Size = New System.Drawing.Size(168, 22)
    Me.説明ToolStripMenuItem3.Text = "説明"
    '
    '片サイドPickLineToolStripMenuItem
    '
    Me.片サイドPickLineToolStripMenuItem.Name = "片サイドPickLineToolStripMenuItem"
    Me.片サイドPickLineToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
    Me.片サイドPickLineToolStripMenuItem.Text = "Snap始点PickLine"
    '
    '両サイドPickLineToolStripMenuItem
    '
    Me.両サイドPickLineToolStripMenuItem.Name = "両サイドPickLineToolStripMenuItem"
    Me.両サイドPickLineToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
    Me.両サイドPickLineToolStripMenuItem.Text = "両端始点PickLine"
    '
    '説明ToolStripMenuItem4
    '
    Me.説明ToolStripMenuItem4.Name = "説明ToolStripMenuItem4"
    Me.説明ToolStripMenuItem4.Size = New System.Drawing.Size(168, 22)
    Me.説明ToolStripMenuItem4.Text = "説明"
    '
    'ドットスライドToolStripMenuItem
    '
    Me.ドットスライドToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ドットスライド上ToolStripMenuItem, Me.ドットスライド下ToolStripMenuItem, Me.ドットスライド右ToolStripMenuItem, Me.ドットスライド左ToolStripMenuItem, Me.ドット説明ToolStripMenuItem})
    Me.ドットスライドToolStripMenuItem.Name = "ドットスライドToolStripMenuItem"
    Me.ドットスライドToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
    Me.ドットスライドToolStripMenuItem.Text = "ドットスライド"
    '
    'ドットスライド上ToolStripMenuItem
    '
    Me.ドットスライド上ToolStripMenuItem.Name = "ドットスライド上ToolStripMenuItem"
    Me.ドットスライド上ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.ドットスライド上ToolStripMenuItem.Text = "ドットスライド上"
    '
    'ドットスライド下ToolStripMenuItem
    '
    Me.ドットスライド下ToolStripMenuItem.Name = "ドットスライド下ToolStripMenuItem"
    Me.ドットスライド下ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.ドットスライド下ToolStripMenuItem.Text = "ドットスライド下"
    '
    'ドットスライド右ToolStripMenuItem
    '
    Me.ドットスライド右ToolStripMenuItem.Name = "ドットスライド右ToolStripMenuItem"
    Me.ドットスライド右ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.ドットスライド右ToolStripMenuItem.Text = "ドットスライド右"
    '
    'ドットスライド左ToolStripMenuItem
    '
    Me.ドットスライド左ToolStripMenuItem.Name = "ドットスライド左ToolStripMenuItem"
    Me.ドットスライド左ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.ドットスライド左ToolStripMenuItem.Text = "ドットスライド左"
    '
    'ドット説明ToolStripMenuItem
    '
    Me.ドット説明ToolStripMenuItem.Name = "ドット説明ToolStripMenuItem"
    Me.ドット説明ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.ドット説明ToolStripMenuItem.Text = "ドット説明"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
    '
    'スライドToolStripMenuItem
    '
    Me.スライドToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.上ToolStripMenuItem, Me.下ToolStripMenuItem, Me.右ToolStripMenuItem, Me.左ToolStripMenuItem, Me.スライド説明ToolStripMenuItem})
    Me.スライドToolStripMenuItem.Name = "スライドToolStripMenuItem"
    Me.スライドToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
    Me.スライドToolStripMenuItem.Text = "スライド"
    '
    '上ToolStripMenuItem
    '
    Me.上ToolStripMenuItem.Name = "上ToolStripMenuItem"
    Me.上ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
    Me.上ToolStripMenuItem.Text = "↑上↑"
    '
    '下ToolStripMenuItem
    '
    Me.下ToolStripMenuItem.Name = "下ToolStripMenuItem"
    Me.下ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
    Me.下ToolStripMenuItem.Text = "↓下↓"
    '
    '右ToolStripMenuItem
    '
    Me.右ToolStripMenuItem.Name = "右ToolStripMenuItem"
    Me.右ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
    Me.右ToolStripMenuItem.Text = "→右→"
    '
    '左ToolStripMenuItem
    '
    Me.左ToolStripMenuItem.Name = "左ToolStripMenuItem"
    Me.左ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
    Me.左ToolStripMenuItem.Text = "←左←"
    '
    'スライド説明ToolStripMenuItem
    '
    Me.スライド説明ToolStripMenuItem.Name = "スライド説明ToolStripMenuItem"
    Me.スライド説明ToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
    Me.スライド説明ToolStripMenuItem.Text = "スライド説明"
    '
    '階段ドット投影ToolStripMenuItem
    '
    Me.階段ドット投影ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ドット上ToolStripMenuItem, Me.ドット下ToolStripMenuItem, Me.ドット右ToolStripMenuItem, Me.ドット左ToolStripMenuItem})
    Me.階段ドット投影ToolStripMenuItem.Name = "階段ドット投影ToolStripMenuItem"
    Me.階段ドット投影ToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
    Me.階段ドット投影ToolStripMenuItem.Text = "階段ドット投影"
    '
    'ドット上ToolStripMenuItem
    '
    Me.ドット上ToolStripMenuItem.Name = "ドット上ToolStripMenuItem"
    Me.ドット上ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
    Me.ドット上ToolStripMenuItem.Text = "ドット　↑"
    '
    'ドット下ToolStripMenuItem
    '
    Me.ドット下ToolStripMenuItem.Name = "ドット下ToolStripMenuItem"
    Me.ドット下ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
    Me.ドット下ToolStripMenuItem.Text = "ドット　↓"
    '
    'ドット右ToolStripMenuItem
    '
    Me.ドット右ToolStripMenuItem.Name = "ドット右ToolStripMenuItem"
    Me.ドット右ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
    Me.ドット右ToolStripMenuItem.Text = "ドット　→"
    '
    'ドット左ToolStripMenuItem
    '
    Me.ドット左ToolStripMenuItem.Name = "ドット左ToolStripMenuItem"
    Me.ドット左ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
    Me.ドット左ToolStripMenuItem.Text = "ドット　←"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
    '
    'オフセットToolStripMenuItem
    '
    Me.オフセットToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.左Block参照ToolStripMenuItem, Me.右Block参照ToolStripMenuItem, Me.説明ToolStripMenuItem2})
    Me.オフセットToolStripMenuItem.Name = "オフセットToolStripMenuItem"
    Me.オフセットToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
    Me.オフセットToolStripMenuItem.Text = "オフセット(Block参照)"
    '
    '左Block参照ToolStripMenuItem
    '
    Me.左Block参照ToolStripMenuItem.Name = "左Block参照ToolStripMenuItem"
    Me.左Block参照ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.左Block参照ToolStripMenuItem.Text = "左_Block参照"
    '
    '右Block参照ToolStripMenuItem
    '
    Me.右Block参照ToolStripMenuItem.Name = "右Block参照ToolStripMenuItem"
    Me.右Block参照ToolStripMenuItem.Size = New System.Drawing.Size(144, 22)
    Me.右Block参照ToolStripMenuItem.Text = "右_Block参照"
    '
    '説明ToolStripMenuItem2
    '
    Me.説明ToolStripMenuItem2.Name = "説明ToolStripMenuItem2"
    Me.説明ToolStripMenuItem2.Size = New System.Drawing.Size(144, 22)
    Me.説明ToolStripMenuItem2.Text = "説明"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(177, 6)
    '
    '特殊ジェネレータToolStripMenuItem
    '
    Me.特殊ジェネレータToolStripMenuItem.Name = "特殊ジェネレータToolStripMenuItem"
    Me.特殊ジェネレータToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
    Me.特殊ジェネレータToolStripMenuItem.Text = "特殊ジェネレータ-無効"
    '
    'Button4
    '
    Me.Button4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Button4.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.Button4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Button4.ForeColor = System.Drawing.Color.Silver
    Me.Button4.Location = New System.Drawing.Point(147, 196)
    Me.Button4.Name = "Button4"
    Me.Button4.Size = New System.Drawing.Size(67, 23)
    Me.Button4.TabIndex = 6
    Me.Button4.Text = "CAD図形"
    Me.Button4.UseVisualStyleBackColor = True
    '
    'Button5
    '
    Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Button5.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.Button5.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
    Me.Button5.ForeColor = System.Drawing.Color.Silver
    Me.Button5.Location = New System.Drawing.Point(147, 171)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(67, 23)
    Me.Button5.TabIndex = 7
    Me.Button5.Text = "⦿表示"
    Me.Button5.UseVisualStyleBackColor = True
    '
    'FormDraw
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(265, 220)
    Me.ControlBox = False
    Me.Controls.Add(Me.Button5)
    Me.Controls.Add(Me.Button4)
    Me.Controls.Add(Me.Button3)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.PictureBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Name = "FormDraw"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ContextMenuStrip1.ResumeLayout(False)
    Me.ContextMenuStrip2.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout

End Sub
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents Button2 As System.Windows.Forms.Button

End Class
