' Edits NC output templates of three kinds (repeat, path and point) and uses them to turn the
' picked points into NC text. The mode buttons drive TgrCustomEdit, which lists the sorted .dat
' files of that kind. Picking a file splits it into the header, body and footer editors and parses
' its completion definitions into five parallel key lists that every key button reads and edits.
' Export calls GetRepeatDat, GetPathDat or GetPointDat. Each of these expands placeholders in the
' editor text, then runs RefGeomComp, RefComp and RefRepEOL in that order before the text is
' copied or saved. While open, the form writes Common.Geom.Crt and Common.TgrOmit, and when it
' closes it puts back the values saved at load.
Imports System.Text
Imports System.Runtime.InteropServices
''' <summary>
''' RichTextBox1 holds the body, RichTextBox2 the header and RichTextBox3 the footer. In path mode
''' RichTextBox1 holds the whole template and RichTextBox3 the section-break text, and the header
''' box is hidden.
''' </summary>
Public Class FormRepEdit

    ''' <summary>
    ''' Mode buttons in mode order: repeat, path, point. The lit button is the current mode, and
    ''' TgrCustomEdit reads the mode back from their colors, so this must be set before anything
    ''' reads that property.
    ''' </summary>
    Private BtnArr() As Button
    ''' <summary>
    ''' Full paths of the repeat templates, sorted when loaded. Item i matches ListBox1 item i, so
    ''' every add or remove has to touch both.
    ''' </summary>
    Private RepList As List(Of String)
    ''' <summary>
    ''' Placeholder names listed in ListBox2 in repeat mode, each shown wrapped in angle brackets.
    ''' Changing this array changes only the list, not what the generators replace.
    ''' </summary>
    Private KeyRep() As String = {"KeyH", "IncH", "ExtH", "KeyV", "IncV", "ExtV", "Depth", "深さKey", "G17~G19", "深さ復帰", "座標Set", "PosStart", "座標復帰", "パス始点", "Path"}
    ''' <summary>
    ''' Full paths of the path templates, kept in the same order as the ListBox1 items while path
    ''' mode is shown.
    ''' </summary>
    Private PathList As List(Of String)
    ''' <summary>
    ''' Placeholder names offered in path mode; the generators and RefCompSectDlm replace these tags
    ''' by their own fixed spellings.
    ''' </summary>
    Private KeyPath() As String = {"KeyH", "IncH", "ExtH", "KeyV", "IncV", "ExtV", "深さKey", "G17~G19", "深さ復帰", "座標Set", "PosStart", "StartH", "StartV", "座標復帰", "パス始点", "Path", "SectID", "InvSectID", "NextLine", "←"}
    ''' <summary>
    ''' Full paths of the point templates, kept in the same order as the ListBox1 items while point
    ''' mode is shown.
    ''' </summary>
    Private PointList As List(Of String)
    ''' <summary>
    ''' Placeholder names offered in point mode, including the per-point tags that GetPointDat fills
    ''' for each picked point.
    ''' </summary>
    Private KeyPoint() As String = {"Pos", "PosH", "PosV", "Last", "LastH", "LastV", "Next", "NextH", "NextV", "KeyH", "KeyV", "IncH", "IncV", "ExtH", "ExtV", "深さKey", "G17~G19", "深さ復帰", "座標Set", "PosStart", "StartH", "StartV", "座標復帰", "パス始点", "マ位置", "Index", "EndH", "EndV"}
    ''' <summary>
    ''' Raw text with real tabs. In repeat and point modes it is the header, a line holding only "\"
    ''' and the footer, as read from the file. In path mode it is the template body left after the
    ''' "?" lines are taken out.
    ''' </summary>
    Private CrtData_ As String
    ''' <summary>
    ''' Completion-definition lines of the selected template, one key per CRLF line. They are parsed
    ''' into the key lists when a template is picked.
    ''' </summary>
    Private CmpData As String
    Private TT As ToolTip
    ''' <summary>
    ''' Coordinate system index in use when the form opened. ComboBox2 changes Common.Geom.Crt, and
    ''' the Closed handler puts this value back.
    ''' </summary>
    Private DimLast As Integer
    ''' <summary>
    ''' Value of Common.TgrOmit at load. The zero-omit button writes the shared flag, and the Closed
    ''' handler restores this copy.
    ''' </summary>
    Private Z_OmitRet As Boolean
    ''' <summary>
    ''' First of five parallel lists, one entry per completion key, all at the same index as the
    ''' matching ComboBox1 item: key text, prompt, default value, value type and current value.
    ''' Every add, remove or rename has to keep them aligned.
    ''' </summary>
    Private KeyList As List(Of String)
    Private QuestList As List(Of String)
    Private IniVarList As List(Of String)
    ''' <summary>
    ''' Value types: 0 is an NC number through Common.NumNC, 1 is free text, 2 is CStr of the
    ''' number, and 3 to 5 are integers zero-padded to 2, 3 or 4 digits.
    ''' </summary>
    Private VarTypeList As List(Of Integer)
    Private CrtVarList As List(Of String)
    ''' <summary>
    ''' Editor that last got focus: 1 body, 2 header, 3 footer. It stays 0 until an editor is
    ''' focused, and the insert handlers treat 0 as the body.
    ''' </summary>
    Private TgrIndexRTB As Integer

    ''' <summary>
    ''' Windows shell lookup of the program associated with a file; only FindExecutableFile calls
    ''' it.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="FindExecutable")>
    Private Shared Function FindExecutable(lpFile As String, lpDirectory As String, lpResult As StringBuilder) As Integer
    End Function

    Private Property CrtData As String
        Get
            Return CrtData_
        End Get
        Set(value As String)
            ' The editors show each tab as " _ " and each line break as LF (Mono's box keeps CRLF, the
            ' Windows box does not), while CrtData_ keeps real tabs. Every reader of the rich text
            ' boxes turns " _ " back into a tab.
            Me.RichTextBox1.Text = Replace(Replace(value, vbTab, " _ "), vbCrLf, vbLf)
            CrtData_ = value
        End Set
    End Property

    ''' <summary>
    ''' The mode is stored in the button colors. The getter returns the 1-based position of the
    ''' first mode button not painted in the form color, or 0 when none is lit.
    ''' </summary>
    Private Property TgrCustomEdit As Integer
        Get
            For i = 0 To UBound(BtnArr)
                If Not (BtnArr(i).BackColor = Me.BackColor) Then
                    Return i + 1 '有効のタグ値を取得
                End If
            Next
            Return 0
        End Get
        Set(ByVal value As Integer)
            ' Setting the current mode again does nothing, so code that needs a reload passes
            ' through another mode first. Values outside 1 to 3 are ignored.
            If value <> TgrCustomEdit Then
                value -= 1
                If value > -1 And value < 3 Then
                    For i = 0 To UBound(BtnArr)
                        BtnArr(i).BackColor = Me.BackColor
                        If i = value Then
                            BtnArr(i).BackColor = Color.YellowGreen
                        End If
                    Next
                    ' Top of the body editor. In path mode it is 20 with height 350, since there
                    ' is no header box; in the other modes it is 204 with height 160, between the
                    ' header and footer boxes.
                    Dim LT As Integer = 20
                    Dim LH As Integer = 204
                    Label5.Text = "フッター"
                    ListBox1.Items.Clear()
                    Call ClearKeyList()
                    Select Case value + 1
                        Case 1 'Repeat
                            ' The template list and key lists are already cleared at this point.
                            ' If this kind has no files, the property leaves here, after the
                            ' highlight and these clears, and the editors keep the previous
                            ' template.
                            If RepList.Count = 0 Then Exit Property
                            For Each FP In RepList
                                Dim FileNm As String = System.IO.Path.GetFileName(FP)
                                Common.RefFileNameClean(FileNm)
                                ListBox1.Items.Add(FileNm)
                            Next
                            ListBox2.Items.Clear()
                            For Each BufRep In KeyRep
                                ListBox2.Items.Add("<" & BufRep & ">")
                            Next
                            RichTextBox1.Top = LH
                            RichTextBox1.Height = 160
                            Label4.Text = "ヘッダー"
                            Label6.Text = "パス"
                            Label5.Text = "フッター"
                            Label6.Visible = True
                            RichTextBox2.Visible = True
                            TT.SetToolTip(RichTextBox2, "ヘッダーセクション")
                            TT.SetToolTip(RichTextBox1, "パスセクション")
                            TT.SetToolTip(RichTextBox3, "フッターセクション")
                        Case 2 'Path
                            If PathList.Count = 0 Then Exit Property
                            For Each FP In PathList
                                Dim FileNm As String = System.IO.Path.GetFileName(FP)
                                Common.RefFileNameClean(FileNm)
                                ListBox1.Items.Add(FileNm)
                            Next
                            ListBox2.Items.Clear()
                            For Each BufPath In KeyPath
                                ListBox2.Items.Add("<" & BufPath & ">")
                            Next
                            ' In path mode ListBox2 shows the path keys and RichTextBox3 is
                            ' relabelled to hold the section-break text instead of a footer.
                            RichTextBox1.Top = LT
                            RichTextBox1.Height = 350
                            Label4.Text = "パス"
                            RichTextBox2.Visible = False
                            Label6.Visible = False
                            Label5.Text = "区切り"
                            TT.SetToolTip(RichTextBox1, "出力データの本体部分")
                            TT.SetToolTip(RichTextBox3, "セクションの区切りデータ")
                        Case 3 'Point
                            If PointList.Count = 0 Then Exit Property
                            For Each FP In PointList
                                Dim FileNm As String = System.IO.Path.GetFileName(FP)
                                Common.RefFileNameClean(FileNm)
                                ListBox1.Items.Add(FileNm)
                            Next
                            ListBox2.Items.Clear()
                            For Each BufPoint In KeyPoint
                                ListBox2.Items.Add("<" & BufPoint & ">")
                            Next
                            RichTextBox1.Top = LH
                            RichTextBox1.Height = 160
                            Label4.Text = "ヘッダー"
                            Label6.Text = "パス"
                            Label5.Text = "フッター"
                            Label6.Visible = True
                            RichTextBox2.Visible = True
                            TT.SetToolTip(RichTextBox2, "ヘッダーセクション")
                            TT.SetToolTip(RichTextBox1, "パスセクション")
                            TT.SetToolTip(RichTextBox3, "フッターセクション")
                    End Select
                    ' After the switch, the editors and the number box start empty; RichTextBox1
                    ' is emptied through the CrtData setter.
                    CrtData = ""
                    CmpData = ""
                    TextBox2.Clear()
                    RichTextBox2.Clear()
                    RichTextBox3.Clear()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Modal-omit state, kept as Button17's color: any color other than the form's reads as on.
    ''' </summary>
    Private Property TgrOmit As Boolean
        Get
            If Button17.BackColor = Me.BackColor Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Button17.BackColor = Me.BackColor
            If value Then
                Button17.BackColor = Color.LightGreen
            End If
        End Set
    End Property
    ''' <summary>
    ''' Index-numbering state for path export, kept as Button19's color in the same way as TgrOmit.
    ''' </summary>
    Private Property TgrIndexSet As Boolean
        Get
            If Button19.BackColor = Me.BackColor Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Button19.BackColor = Me.BackColor
            If value Then
                Button19.BackColor = Color.LightGreen
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds RepList from the *.dat files of the Path\Repeat folder under the Files folder,
    ''' sorted so that numeric name prefixes set the order. A missing or empty folder hides Button1,
    ''' which makes VisibleChanged skip the repeat mode.
    ''' </summary>
    Private Sub LoadRepDir()
        RepList = New List(Of String)
        Dim CrtDir As String = GetFullPath("Path\Repeat", "\Files\")
        If System.IO.Directory.Exists(CrtDir) Then
            Dim FilesP As String() = System.IO.Directory.GetFiles(CrtDir, "*.dat")
            If FilesP.Count <> 0 Then
                Array.Sort(FilesP)
                For Each f In FilesP
                    RepList.Add(f)
                Next

            Else
                Button1.Visible = False
            End If
        Else
            Button1.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Same as LoadRepDir for the Path folder, filling PathList and hiding Button2 when there is
    ''' nothing to list.
    ''' </summary>
    Private Sub LoadPathDir()
        PathList = New List(Of String)
        Dim CrtDir As String = GetFullPath("Path", "\Files\")
        If System.IO.Directory.Exists(CrtDir) Then
            Dim FilesP As String() = System.IO.Directory.GetFiles(CrtDir, "*.dat")
            If FilesP.Count <> 0 Then
                Array.Sort(FilesP)
                For Each f In FilesP
                    PathList.Add(f)
                Next

            Else
                Button2.Visible = False
            End If
        Else
            Button2.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Same as LoadRepDir for the Point folder, filling PointList and hiding Button3 when there is
    ''' nothing to list.
    ''' </summary>
    Private Sub LoadPointDir()
        PointList = New List(Of String)
        Dim CrtDir As String = GetFullPath("Point", "\Files\")
        If System.IO.Directory.Exists(CrtDir) Then
            Dim FilesP As String() = System.IO.Directory.GetFiles(CrtDir, "*.dat")
            If FilesP.Count <> 0 Then
                Array.Sort(FilesP)
                For Each f In FilesP
                    PointList.Add(f)
                Next
            Else
                Button3.Visible = False
            End If
        Else
            Button3.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Zero-omit state is the shared Common.TgrOmit flag. The setter also paints Button22 so that
    ''' the button matches the flag.
    ''' </summary>
    Private Property TgrZeroOmit As Boolean
        Get
            Return Common.TgrOmit
        End Get
        Set(value As Boolean)
            Button22.BackColor = Me.BackColor
            If value Then
                Button22.BackColor = Color.LightGreen
            End If
            Common.TgrOmit = value
        End Set
    End Property
    Private Sub FormRepEdit_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' BtnArr is filled before the folders are loaded, because those loaders and VisibleChanged
        ' hide or test these buttons.
        BtnArr = {Button1, Button2, Button3}

        Call LoadRepDir()
        Call LoadPathDir()
        Call LoadPointDir()

        ' Saved so that coordinate system changes made in ComboBox2 are undone when the form
        ' closes.
        DimLast = Common.Geom.Crt

        '座標系
        ComboBox2.Items.Clear()
        For Each buf In Common.Geom.GetDimNameArray
            ComboBox2.Items.Add(buf)
        Next
        ComboBox2.SelectedItem = Common.Geom.GetCrtDimName

        ' Settings are compared without regard to case. ModalOmit defaults to off and Index
        ' defaults to on.
        TgrOmit = (LCase(GetCnf("ModalOmit", "OFF")) = "on")
        TgrIndexSet = (LCase(GetCnf("Index", "ON")) = "on")
        ' Only Button22's color follows the ZeroOmit setting here. Common.TgrOmit keeps the value
        ' just saved in Z_OmitRet until the button is clicked.
        Z_OmitRet = Common.TgrOmit
        If UCase(GetCnf("ZeroOmit", "OFF")) = "ON" Then
            Button22.BackColor = Color.LightGreen

        End If
        ' ListBox3 index 0 means CRLF and index 1 means LF, the same order RefRepEOL tests.
        If UCase(GetCnf("EOL", "CRLF")) = "LF" Then
            ListBox3.SelectedIndex = 1
        Else
            ListBox3.SelectedIndex = 0
        End If
        ' The listed Shift-JIS spellings and any unknown value select index 0; the UTF-8 spellings
        ' select index 1, which SaveNCD turns into Encoding.UTF8.
        Select Case UCase(GetCnf("SaveCode", "shift_jis"))
            Case "SHIFT_JIS", "S_JIS", "SHIFT-JIS", "S=JIS"
                ListBox5.SelectedIndex = 0
            Case "UTF-8", "UTF", "UNICODE"
                ListBox5.SelectedIndex = 1
            Case Else
                ListBox5.SelectedIndex = 0
        End Select

        ' InitialDelay is in milliseconds. Join over a one-item array gives that item, and arrays
        ' with more items put each item on its own tooltip line.
        TT = New ToolTip()
        With TT
            .InitialDelay = 100

            .SetToolTip(Button3, Join({"データをポイントデータ形式で出力します"}, vbCrLf))
            .SetToolTip(Button2, Join({"データを経路データ形式で出力します"}, vbCrLf))
            .SetToolTip(Button1, Join({"データを深さ方向に繰り返す経路を出力します"}, vbCrLf))

            .SetToolTip(Me, "データのカスタム出力、出力形式の編集を行います")
            .SetToolTip(ListBox1, Join({"データの出力テンプレートを選択してください"}, vbCrLf))
            .SetToolTip(TextBox2, Join({"選択されたテンプレートのインデックス番号です", "クリックで編集できます"}, vbCrLf))
            .SetToolTip(ComboBox2, Join({"現在選択されている出力座標系です", "変更可能です"}, vbCrLf))
            .SetToolTip(Button15, Join({"出力データに座標系を反映させます", "反映後は座標系変更できません"}, vbCrLf))

            .SetToolTip(ListBox2, Join({"出力データで置換されるKeyの一覧です", "クリックでデータにKeyが挿入されます"}, vbCrLf))
            .SetToolTip(Button20, Join({"置換Keyの凡例一覧を表示します"}, vbCrLf))

            .SetToolTip(Button16, Join({"出力テンプレートを削除します"}, vbCrLf))
            .SetToolTip(Button11, Join({"出力テンプレートの変更を保存します", "ファイルは上書き更新されます"}, vbCrLf))
            .SetToolTip(Button14, Join({"出力テンプレートを複製します"}, vbCrLf))

            .SetToolTip(GroupBox1, Join({"置換Keyの編集"}, vbCrLf))
            .SetToolTip(ComboBox1, Join({"現在選択されているKey"}, vbCrLf))
            .SetToolTip(TextBox3, Join({"置換の質問内容です"}, vbCrLf))
            .SetToolTip(ListBox4, Join({"選択置換Keyのデータ形式です"}, vbCrLf))
            .SetToolTip(Button18, Join({"テンプレート上のKeyを変更します", "Key名称が変更され補完はされません"}, vbCrLf))
            .SetToolTip(Button13, Join({"テンプレート上カーソル位置にKeyを挿入します"}, vbCrLf))
            .SetToolTip(Button7, Join({"選択Keyの置換データを代入します"}, vbCrLf))
            .SetToolTip(Button8, Join({"データ上のKeyの補完を反映させます", "反映後は変更できません"}, vbCrLf))
            .SetToolTip(Button10, Join({"置換Keyを新規で作成します"}, vbCrLf))
            .SetToolTip(Button12, Join({"置換Keyを削除します", "テンプレート上からは削除されません"}, vbCrLf))

            .SetToolTip(Button6, Join({"全ての置換Keyデータを代入します"}, vbCrLf))
            .SetToolTip(Button9, Join({"全ての置換Keyを代入されたデータで補完反映させます", "反映後は変更できません"}, vbCrLf))

            .SetToolTip(TextBox4, Join({"選択中Keyの既定値です", "変更後データ更新で既定値を変更できます"}, vbCrLf))
            .SetToolTip(TextBox5, Join({"選択中Keyの現在値です"}, vbCrLf))

            .SetToolTip(GroupBox2, Join({"NCデータの出力フォーマットを設定します"}, vbCrLf))
            .SetToolTip(Button17, Join({"出力NCデータから省略可能なGコードを省略します"}, vbCrLf))
            .SetToolTip(Button22, Join({"出力NCデータから省略可能な0を省略します"}, vbCrLf))
            .SetToolTip(Button19, Join({"出力NCデータにインデックスNoを付加します"}, vbCrLf))
            .SetToolTip(ListBox3, Join({"出力データの改行コードを選択します"}, vbCrLf))
            .SetToolTip(ListBox5, Join({"出力データの文字コードを選択します"}, vbCrLf))

            .SetToolTip(TextBox7, Join({"テンプレートファイルのフルパスです"}, vbCrLf))

            .SetToolTip(Button5, Join({"出力データをクリップボードにコピーします"}, vbCrLf))
            .SetToolTip(Button4, Join({"出力データをファイルに保存します"}, vbCrLf))

        End With
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Clicking the mode that is already lit changes nothing, because the setter ignores an
        ' unchanged value.
        TgrCustomEdit = 1
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        TgrCustomEdit = 2
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        TgrCustomEdit = 3
    End Sub
    ''' <summary>
    ''' Recolors a whole editor: the bracket pairs (), &lt;&gt; and [] each get their own color,
    ''' then every "_" (the tab marker) and every GOTO. Redraw is held off for all passes and
    ''' resumed at the end.
    ''' </summary>
    Private Sub ActColorRTB(Tgt As RichTextBox)
        SuspendRedraw(Tgt)
        KakkoColorAct(Tgt, "(", ")", Color.YellowGreen)
        KakkoColorAct(Tgt, "<", ">", Color.Yellow)
        KakkoColorAct(Tgt, "[", "]", Color.LightBlue)
        WordColorAct(Tgt, "_", Color.Violet)
        WordColorAct(Tgt, "GOTO", Color.Orange)
        ResumeRedraw(Tgt)
    End Sub
    ''' <summary>
    ''' Files may name placeholders in English. They are turned into the Japanese keys used by
    ''' KeyRep, KeyPath and KeyPoint, pairing EngKeys(i) with JpRep(i), so &lt;KeyDepth&gt; becomes
    ''' &lt;深さKey&gt;. Saving writes the Japanese form, and nothing maps it back.
    ''' </summary>
    Private Function ReadCompFile(VarPath As String) As String
        Dim CrtComp = System.IO.File.ReadAllText(VarPath)
        Dim EngKeys() As String = {"SysVarSet", "PosHome", "DepthRelease", "KeyDepth",
                                  "PosMacro", "PosOrigin", "DimCode"}
        Dim JpRep() As String = {"座標Set", "パス始点", "深さ復帰", "深さKey",
                                "マ位置", "座標復帰", "G17~G19"}
        For i = 0 To UBound(EngKeys)
            Dim CrtEng As String = "<" & EngKeys(i) & ">"
            Dim CrtJp As String = "<" & JpRep(i) & ">"
            CrtComp = Replace(CrtComp, CrtEng, CrtJp)
        Next
        Return CrtComp
    End Function
    ''' <summary>
    ''' Loads the picked template into the editors according to the current mode, then parses its
    ''' completion definitions. An index of -1, as seen while the list is being cleared, does
    ''' nothing.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim Index = ListBox1.SelectedIndex
        If Index = -1 Then Exit Sub
        Dim CrtComp As String
        Select Case TgrCustomEdit
            Case 1 'リピート
                ' Repeat files hold four parts, each separated by a line holding only "\": header,
                ' body, footer and completion definitions. All four must exist, because Var(3) is
                ' read without a check.
                Dim Var() As String = Split(ReadCompFile(RepList(Index)), vbCrLf & "\" & vbCrLf)
                CmpData = Var(3)
                ' CrtData_ is written directly so that the body editor does not receive the header
                ' and footer; the body is put there on its own just below.
                CrtData_ = Var(0) & vbCrLf & "\" & vbCrLf & Var(2)
                SuspendRedraw(RichTextBox1)
                RichTextBox1.Text = Replace(Replace(Var(1), vbTab, " _ "), vbCrLf, vbLf)
                ActColorRTB(RichTextBox1)
                RichTextBox1.SelectionStart = 0
                RichTextBox1.SelectionLength = 0
                Dim Fn = System.IO.Path.GetFileName(RepList(Index))
                Dim BufTgNum As String = ""
                ' Builds the longest leading part of the file name that IsNumeric accepts. For
                ' "04_Drill.dat" the candidates are "0" and "04", and the loop stops at "04_", so
                ' TextBox2 shows "04".
                For i = 0 To Len(Fn) - 1
                    If IsNumeric(BufTgNum & Fn.Substring(i, 1)) = False Then Exit For
                    BufTgNum &= Fn.Substring(i, 1)
                Next
                TextBox2.Text = BufTgNum

                ' CrtData now holds the header, a "\" line and the footer, so this split gives
                ' back the header and the footer.
                Dim RepVar() As String = Split(CrtData, vbCrLf & "\" & vbCrLf)
                RichTextBox2.Text = Replace(Replace(RepVar(0), vbTab, " _ "), vbCrLf, vbLf)
                RichTextBox3.Text = Replace(Replace(RepVar(1), vbTab, " _ "), vbCrLf, vbLf)

                ActColorRTB(RichTextBox2)
                ActColorRTB(RichTextBox3)
                TextBox7.Text = RepList(Index)
            Case 2 'パス
                CrtComp = ReadCompFile(PathList(Index))
                ' A path file is one body, optionally followed by sections, each starting after a
                ' CRLF and the literal \\\\Section\\\\ marker. Only the section that begins with
                ' "delimiter" and a line break (in any case) is used, and the rest of it becomes
                ' the section-break text.
                Dim Dlm As String = vbCrLf & "\\\\Section\\\\"
                Dim Var() As String = Split(CrtComp, Dlm)
                'データ額の解析
                'セクションDlmの抽出
                SuspendRedraw(RichTextBox3)
                RichTextBox3.Clear()
                ' With no sections, RichTextBox3 shows the built-in SectionBreak resource, with
                ' its literal "\n" sequences turned into line breaks.
                If Var.Length = 1 Then
                    Dim BufSBreak As String = My.Resources.SectionBreak
                    BufSBreak = Replace(BufSBreak, vbTab, " _ ")
                    BufSBreak = Replace(BufSBreak, vbCrLf, vbLf)
                    BufSBreak = Replace(BufSBreak, "\n", vbLf)
                    RichTextBox3.Text = BufSBreak
                    ActColorRTB(RichTextBox3)
                Else
                    ' From here on CrtComp is only the part before the first section marker.
                    CrtComp = Var(0)
                    Dim CompDlm As String = "delimiter" & vbCrLf
                    Dim DlmLen As Integer = Len(CompDlm)

                    For i = 1 To UBound(Var)
                        If LCase(Var(i)).Substring(0, DlmLen) = CompDlm Then
                            SuspendRedraw(RichTextBox3)
                            RichTextBox3.Text = Replace(Replace(Var(i).Substring(DlmLen), vbTab, " _ "), vbCrLf, vbLf)
                            ActColorRTB(RichTextBox3)
                            ResumeRedraw(RichTextBox3)
                            Exit For
                        End If
                    Next
                End If
                ResumeRedraw(RichTextBox3)
                ' RefGetCompDat takes the "?" lines out of CrtComp (passed ByRef) and returns
                ' them, so the body editor shows the template without its definitions.
                CmpData = RefGetCompDat(CrtComp)

                SuspendRedraw(RichTextBox1)
                CrtData = CrtComp
                ActColorRTB(RichTextBox1)
                RichTextBox1.SelectionStart = 0
                RichTextBox1.SelectionLength = 0


                Dim Fn = System.IO.Path.GetFileName(PathList(Index))
                Dim BufTgNum As String = ""
                For i = 0 To Len(Fn) - 1
                    If IsNumeric(BufTgNum & Fn.Substring(i, 1)) = False Then Exit For
                    BufTgNum &= Fn.Substring(i, 1)
                Next
                TextBox2.Text = BufTgNum
                TextBox7.Text = PathList(Index)

            Case 3 'ポイント
                ' Point files use the same four-part layout as repeat files.
                Dim Var() As String = Split(ReadCompFile(PointList(Index)), vbCrLf & "\" & vbCrLf)
                CmpData = Var(3)
                CrtData_ = Var(0) & vbCrLf & "\" & vbCrLf & Var(2)
                SuspendRedraw(RichTextBox1)
                RichTextBox1.Text = Replace(Replace(Var(1), vbTab, " _ "), vbCrLf, vbLf)
                ActColorRTB(RichTextBox1)
                RichTextBox1.SelectionStart = 0
                RichTextBox1.SelectionLength = 0
                Dim Fn = System.IO.Path.GetFileName(PointList(Index))
                Dim BufTgNum As String = ""
                For i = 0 To Len(Fn) - 1
                    If IsNumeric(BufTgNum & Fn.Substring(i, 1)) = False Then Exit For
                    BufTgNum &= Fn.Substring(i, 1)
                Next
                TextBox2.Text = BufTgNum

                Dim RepVar() As String = Split(CrtData, vbCrLf & "\" & vbCrLf)
                RichTextBox2.Text = Replace(Replace(RepVar(0), vbTab, " _ "), vbCrLf, vbLf)
                RichTextBox3.Text = Replace(Replace(RepVar(1), vbTab, " _ "), vbCrLf, vbLf)

                ActColorRTB(RichTextBox2)
                ActColorRTB(RichTextBox3)
                TextBox7.Text = PointList(Index)
            Case Else
                Exit Sub
        End Select
        ' Loading a template unlocks ComboBox2 again after Button15 has locked it.
        ComboBox2.Enabled = True

        ' Each definition line yields one entry in each of the five lists and one ComboBox1 item,
        ' in file order.
        If Not CmpData = "" Then
            Dim Var() As String = Split(CmpData, vbCrLf)
            KeyList = New List(Of String)
            QuestList = New List(Of String)
            IniVarList = New List(Of String)
            VarTypeList = New List(Of Integer)
            CrtVarList = New List(Of String)

            ComboBox1.Items.Clear()
            For Each s In Var
                ' Commas count as separators too. "? Feed,100\<F>\NumNC" gives the prompt "Feed",
                ' the default "100", the key "<F>" and the type "NumNC". Every line needs four
                ' fields, since Buf(3) is read. Every "?" in the prompt is removed, not only the
                ' leading one.
                Dim Buf() As String = Split(Replace(s, ",", "\"), "\")
                QuestList.Add(Trim(Replace(Buf(0), "?", "")))
                KeyList.Add(Buf(2))
                ComboBox1.Items.Add(Buf(2))
                IniVarList.Add(Buf(1))
                CrtVarList.Add(Buf(1))

                Dim VT As Integer = -1
                ' Type names are matched without regard to case, and unknown names fall back to
                ' type 1 (text). Both the default and the current value start as the file's
                ' default.
                Select Case LCase(Buf(3))
                    Case "numnc", "numnct"
                        VT = 0
                    Case "str", "string", "moji"
                        VT = 1
                    Case "0"
                        VT = 2
                    Case "00"
                        VT = 3
                    Case "000"
                        VT = 4
                    Case "0000"
                        VT = 5
                    Case Else
                        VT = 1
                End Select


                VarTypeList.Add(VT)

            Next
            ' Selecting the first key fills the key fields and highlights that key through
            ' ComboBox1_SelectedIndexChanged.
            ComboBox1.SelectedIndex = 0
        End If


        ListBox2.SelectedIndex = -1
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim Index As Integer = ComboBox1.SelectedIndex
        If Index = -1 Then Exit Sub
        ' Shows the selected key's prompt, default, current value and type. The type index selects
        ' the matching ListBox4 row.
        TextBox3.Text = QuestList(Index)
        TextBox4.Text = IniVarList(Index)
        TextBox5.Text = CrtVarList(Index)
        ListBox4.SelectedIndex = VarTypeList(Index)

        ' In each editor the background highlight is reset over the whole text, keeping the caret
        ' and selection. Then every occurrence of the selected key is marked in CornflowerBlue;
        ' only this call passes the extra True to WordColorAct.
        For Each RTB2 In {RichTextBox2, RichTextBox1, RichTextBox3}
            SuspendRedraw(RTB2)
            Dim CS = RTB2.SelectionStart
            Dim SL = RTB2.SelectionLength
            RTB2.SelectAll()
            RTB2.SelectionBackColor = RTB2.BackColor
            RTB2.SelectionStart = CS
            RTB2.SelectionLength = SL
            ResumeRedraw(RTB2)
            WordColorAct(RTB2, ComboBox1.Text, Color.CornflowerBlue, True)
        Next

    End Sub
    ''' <summary>
    ''' Empties all five key lists together and blanks the key fields. Before any template has
    ''' created the lists there is nothing to clear.
    ''' </summary>
    Private Sub ClearKeyList()
        If KeyList Is Nothing Then Exit Sub
        KeyList.Clear()
        QuestList.Clear()
        IniVarList.Clear()
        VarTypeList.Clear()
        CrtVarList.Clear()
        ComboBox1.Text = ""
        ComboBox1.Items.Clear()
        TextBox3.Clear()
        TextBox4.Clear()
        TextBox5.Clear()
        ListBox4.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Splits a path template into body and definitions. Lines whose first character is "?" lose
    ''' that character and are returned joined by CRLF; every other line, blank ones included, stays
    ''' in Var. The "?" must be in column one, so " ? x" stays in the body.
    ''' </summary>
    Private Function RefGetCompDat(ByRef Var As String) As String

        Dim Vars() As String = Split(Var, vbCrLf)
        Dim VarCp As New List(Of String)
        Dim VarRt As New List(Of String)
        For i = 0 To UBound(Vars)
            If Trim(Vars(i)) = "" Then
                VarRt.Add(Vars(i))
            ElseIf Vars(i).Substring(0, 1) = "?" Then
                VarCp.Add(Vars(i).Substring(1))
            Else
                VarRt.Add(Vars(i))
            End If
        Next
        Var = Join(VarRt.ToArray, vbCrLf)
        Return Join(VarCp.ToArray, vbCrLf)
    End Function
    ''' <summary>
    ''' Shows the VolConsole number dialog modally over this form and returns its ResultCstr.
    ''' Callers apply Val to the result, so text that is not numeric becomes 0. An empty title is
    ''' replaced by the default Japanese prompt.
    ''' </summary>
    Private Function NumInput(VarTitle As String, VarDeffalt As String, Optional VarStep As Single = 1) As String
        Dim FC As New VolConsole
        With FC
            If VarTitle = "" Then VarTitle = "数値を入力してください"
            .Title = VarTitle
            .TopMost = True
            .TextBox1.Text = VarDeffalt
            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With
        Dim D_Result As String = FC.ResultCstr
        FC.Dispose()
        Return D_Result

    End Function

    ''' <summary>
    ''' Opens in the first mode whose button is still visible; the Load routines hide the buttons of
    ''' empty folders. The form closes when no kind has any template.
    ''' </summary>
    Private Sub FormRepEdit_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Dim Flg As Boolean = False
        For i = 0 To UBound(BtnArr)
            If BtnArr(i).Visible = True Then
                TgrCustomEdit = i + 1
                Flg = True
                Exit For
            End If
        Next
        If Flg = False Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Left clicks only. The chosen key is inserted at the caret of the editor that last had focus.
    ''' A space is added on a side unless the neighbouring character there is a line feed, space or
    ''' tab, or the caret is at that end of the text. With the caret after "G01X" at the end of the
    ''' text, the result is "G01X &lt;KeyH&gt;".
    ''' </summary>
    Private Sub ListBox2_MouseUp(sender As Object, e As MouseEventArgs) Handles ListBox2.MouseUp
        If Not e.Button = Windows.Forms.MouseButtons.Left Then Exit Sub
        If ListBox2.SelectedIndex = -1 Then Exit Sub

        Dim CrtRTB As RichTextBox = RichTextBox1
        If TgrIndexRTB = 2 Then CrtRTB = RichTextBox2
        If TgrIndexRTB = 3 Then CrtRTB = RichTextBox3


        Dim Dat As String = CrtRTB.Text
        Dim CS As Integer = CrtRTB.SelectionStart
        Dim IDX As String = Trim(ListBox2.SelectedItem)
        Dim Bef As String = ""
        Dim Aft As String = ""
        If Not CS = 0 Then
            Bef = Dat.Substring(CS - 1, 1)
        End If
        If Not CS = Len(Dat) Then
            Aft = Dat.Substring(CS, 1)
        End If
        Dim BufAkiList() As String = {vbLf, " ", vbTab, "", Asc(0)}
        If Not BufAkiList.ToList.IndexOf(Bef) <> -1 Then
            IDX = " " & IDX
        End If
        If Not BufAkiList.ToList.IndexOf(Aft) <> -1 Then
            IDX = IDX & " "
        End If
        ' The caret ends up just after the inserted text, padding included.
        CS += Len(IDX)
        CrtRTB.SelectionLength = 0
        CrtRTB.SelectedText = IDX
        ActColorRTB(CrtRTB)
        CrtRTB.SelectionStart = CS
        CrtRTB.SelectionLength = 0
        Me.ActiveControl = CrtRTB
    End Sub

    ''' <summary>
    ''' Lines setting #14 and #15 from Common.Geom.SysVarArray, plus #16 when the array has a third
    ''' entry. PosOrigin_ reads #14 and #15, and DepthRelease_ reads #16.
    ''' </summary>
    Private Function SysVarSet_() As String
        Dim S As String = "#14=" & Common.Geom.SysVarArray(0)
        S &= vbCrLf & "#15=" & Common.Geom.SysVarArray(1)
        If UBound(Common.Geom.SysVarArray) >= 2 Then
            S &= vbCrLf & "#16=" & Common.Geom.SysVarArray(2)
        End If
        Return S
    End Function
    ''' <summary>
    ''' Absolute move of the depth axis to #16 using the first path code. With path code P and depth
    ''' key D, the result is "G90 P D#16".
    ''' </summary>
    Private Function DepthRelease_() As String
        Return "G90 " & Common.Geom.CrtPathCodeArray(0) & " " & Common.Geom.KeyDepth & "#16"
    End Function
    ''' <summary>
    ''' Move to the first picked point. Both branches build the same coordinate words; FlgTurn only
    ''' drops the leading G90. When Geom.Order is true the horizontal word comes first: with keys X
    ''' and Y and the point (5, 7) the result ends "X5 Y7", and otherwise "Y7 X5".
    ''' </summary>
    Private Function PosHome_() As String
        Dim S As String = ""
        Dim HS As String = ""
        Dim VS As String = ""
        If Common.Geom.FlgTurn Then
            S = Common.Geom.CrtPathCodeArray(0) & " "
            HS = Common.Geom.KeyAbsArray(0) & ZahyouX(0)
            VS = Common.Geom.KeyAbsArray(1) & ZahyouY(0)
        Else
            S = "G90 " & Common.Geom.CrtPathCodeArray(0) & " "
            HS = Common.Geom.KeyAbsArray(0) & ZahyouX(0)
            VS = Common.Geom.KeyAbsArray(1) & ZahyouY(0)
        End If
        S &= IIf(Common.Geom.Order, HS & " " & VS, VS & " " & HS)
        Return S
    End Function
    ''' <summary>
    ''' Move to #14 and #15 on the two absolute keys, with G90 in front unless FlgTurn is set; the
    ''' horizontal word always comes first here.
    ''' </summary>
    Private Function PosOrigin_() As String
        Dim S As String = Common.Geom.CrtPathCodeArray(0) & " " & Common.Geom.KeyAbsArray(0) & "#14 " & Common.Geom.KeyAbsArray(1) & "#15"
        If Not Common.Geom.FlgTurn Then S = "G90 " & S
        Return S
    End Function
    ''' <summary>
    ''' Builds repeat output. The body editor's &lt;Path&gt; line is expanded once, then the whole
    ''' body is copied once per depth step with its &lt;Depth…&gt; tags filled, and the copies are
    ''' wrapped in the header and footer. A cancelled or invalid prompt returns an empty string,
    ''' which both callers treat as nothing to copy or save.
    ''' </summary>
    Private Function GetRepeatDat() As String

        Dim EndLine As New List(Of String)
        '座標
        For i = 0 To PickPnt.Count - 1
            ' Each picked point gives one NC line, and blank lines are dropped. "\" is removed and
            ' "_" becomes a space.
            Dim Buf = GetKeiroNCD_Clm(i)
            If Not Buf = "" Then
                EndLine.Add(Replace(Replace(SeparateClm(Buf), "\", ""), "_", " "))
            End If
        Next
        ' Numbering follows the Index setting read from configuration. Lines after the first get
        ' "(01)", "(02)" and so on.
        If LCase(GetCnf("Index", "ON")) = "on" Then
            For i = 0 To EndLine.Count - 1
                If i = 0 Then Continue For
                EndLine(i) = i.ToString("(00)") & " " & EndLine(i)
            Next
        End If
        Dim EndLine1 As String = EndLine(0)
        ' When there are other lines, the first one is dropped, so a three-line path expands to
        ' only its second and third lines.
        If EndLine.Count > 1 Then EndLine.RemoveAt(0)


        Dim Index As Integer = -1

        Dim FS As New FormSelect
        With FS
            .Text = "切込み軸を選択してください"
            .Location = Cursor.Position
        End With
        ' The axis choices are the absolute keys plus the depth key when one is set. An index of
        ' -1 from the selector ends with an empty result.
        Dim ExKeyList As List(Of String) = Common.Geom.KeyAbsArray.ToList
        If Not Common.Geom.KeyDepth = "" Then ExKeyList.Add(Common.Geom.KeyDepth)
        Index = FS.ReturnIndexPosAnc(ExKeyList.ToArray, -1)


        If Index = -1 Then
            GetRepeatDat = ""
            Exit Function
        End If

        Dim KEY As String = ExKeyList(Index)
        '開始値の取得
        Dim StartP As Single = Val(NumInput(KEY & "の初期値をセットしてください", "0"))
        Dim EndP As Single = Val(NumInput(KEY & "の終了値をセットしてください", "0"))

        If StartP = EndP Then
            GetRepeatDat = ""
            Exit Function
        End If
        Dim StepVal As Single = Val(NumInput(KEY & "の変化量をセットしてください", "0"))
        ' A step that is not above Common.ErrRng ends here. The sign of the step is then set from
        ' the direction of travel.
        If StepVal <= Common.ErrRng Then
            GetRepeatDat = ""
            Exit Function
        End If
        '値の入れ替えと増分方向の決定
        If EndP < StartP Then
            If StepVal > 0 Then StepVal *= -1
        Else
            If StepVal < 0 Then StepVal *= -1
        End If
        Dim YN As MsgBoxResult = MsgBoxResult.Yes

        ' More than 500 steps asks for confirmation; for example, 0 to 10 by 0.01 is 1000 steps.
        If Math.Abs(StartP - EndP) / Math.Abs(StepVal) > 500 Then
            YN = MsgBox("データが非常に大きくなります" & vbCrLf & "実行してよいですか？", MsgBoxStyle.YesNo, "確認")
        End If
        If YN = MsgBoxResult.No Then
            GetRepeatDat = ""
            Exit Function
        End If

        '改行単位でデータを分解
        Dim CrtList() As String = Split(Replace(RichTextBox1.Text, " _ ", vbTab), vbLf)
        'データ内の<Path>をピックアップする
        For i = 0 To UBound(CrtList)
            ' The text before <Path> on its line becomes the prefix of every path line. Text after
            ' <Path> on the same line is not kept.
            Dim TgFlex As Integer = CrtList(i).IndexOf("<Path>")
            If Not TgFlex = -1 Then
                '頭に<Path>を含む場合
                Dim PathBef = CrtList(i).Substring(0, TgFlex)

                Dim RepList As New List(Of String)
                For Each BufRep In EndLine
                    RepList.Add(PathBef & BufRep)
                Next
                CrtList(i) = Join(RepList.ToArray, vbCrLf)

                ' With modal omit on, the angle brackets in the expanded lines are changed to
                ' "(((" and ")))" while Common.RefModalOmit1st and RefModalOmit2nd run.
                If TgrOmit Then
                    '一旦<>をここの限定で退避する
                    CrtList(i) = Replace(CrtList(i), "<", "(((")
                    CrtList(i) = Replace(CrtList(i), ">", ")))")
                    'GOTO行省略処理
                    Common.RefModalOmit1st(CrtList(i))
                    Common.RefModalOmit2nd(CrtList(i))
                    '<>を復帰
                    CrtList(i) = Replace(CrtList(i), "(((", "<")
                    CrtList(i) = Replace(CrtList(i), ") ))", ">")
                End If
            End If
        Next
        Dim NCD As String = Join(CrtList, vbCrLf)

        '<Depth***>を処理
        Dim CrtLst1 As New List(Of String)
        ' One pass per depth value: every "<Depth" tag in the body is rewritten for the current
        ' StartP, and the filled copy is added to CrtLst1.
        Do
            Dim BufBunri As String = NCD
            Do
                Dim BufIndex As Integer = BufBunri.IndexOf("<Depth")
                If BufIndex = -1 Then
                    Exit Do
                Else
                    Dim BufBef As String = BufBunri.Substring(0, BufIndex)
                    Dim BufAft As String = BufBunri.Substring(BufIndex + 6)
                    BufIndex = BufAft.IndexOf(">")
                    ' "<Depth>" with nothing before ">" writes the key and the current depth.
                    ' "<Depth-0.5>" at depth -2 evaluates "-2-0.5" and writes the key followed by
                    ' NumNC(-2.5).
                    If BufIndex = 0 Then '指定なし
                        BufAft = KEY & Common.NumNC(Val(StartP)) & BufAft.Substring(BufIndex + 1)
                    Else
                        Dim BufAft2 As String = BufAft.Substring(0, BufIndex)
                        BufAft = KEY & Common.NumNC(Val(Common.EvaluateFormula(StartP & BufAft2))) & BufAft.Substring(BufIndex + 1)
                    End If
                    BufBunri = BufBef & BufAft
                End If
            Loop

            CrtLst1.Add(BufBunri)
            ' The last step is clamped to the end value. From 0 to -5 by -2 the passes are 0, -2
            ' and -4; the remaining distance of 1 is within one step, so the final pass is -5, and
            ' then the loop stops.
            If StartP = EndP Then Exit Do 'リピート終了
            If Math.Abs(StartP - EndP) <= Math.Abs(StepVal) Then
                '範囲外に行こうとしたらば  
                StartP = EndP
            Else
                StartP += StepVal
            End If
        Loop

        ' Passes are joined by LF so that header, passes and footer can be split together on LF,
        ' with " _ " turned back into a tab.
        Dim RepData = Join(CrtLst1.ToArray, vbLf)
        Dim VarList As String() = Split(Replace(Replace(Join({RichTextBox2.Text, RepData, RichTextBox3.Text}, vbLf), " _ ", vbTab), vbCrLf, vbLf), vbLf)
        For i = 0 To UBound(VarList)
            ' A line holding <座標Set> is replaced by the SysVarSet_ lines, each with the text
            ' before the tag as its prefix; text after the tag is not kept. "  <座標Set>" becomes
            ' two or three indented "#1n=" lines.
            Dim BufSet As Integer = VarList(i).IndexOf("<座標Set>")
            If Not BufSet = -1 Then
                Dim BufFlex As String = VarList(i).Substring(0, BufSet)
                Dim BList As String() = Split(SysVarSet_, vbCrLf)

                For j = 0 To UBound(BList)
                    BList(j) = BufFlex & BList(j)
                Next
                VarList(i) = Join(BList, vbCrLf)
            End If
        Next


        Dim FinData As String = Join(VarList, vbCrLf)
        ' Tags and Vals are paired by index; keep both in the same order.
        Dim Tags() As String = {"<深さ復帰>", "<パス始点>", "<座標復帰>", "<PosStart>"}
        ' <PosStart> gets the first point's coordinate line, cleaned of "\" and "_" in the same
        ' way as the path lines.
        Dim StartNCD As String = SeparateClm(GetZahyouNCD_Clm(0))
        StartNCD = Replace(Replace(StartNCD, "\", ""), "_", " ")
        Dim Vals() As String = {DepthRelease_(), PosHome_(), PosOrigin_(), StartNCD}

        ' Replacement runs in array order over the whole text, so each tag is filled everywhere it
        ' appears.
        For i = 0 To UBound(Tags)
            FinData = Replace(FinData, Tags(i), Vals(i))
        Next
        ' RefComp sees the text after the geometry keys are filled and prompts only for user keys
        ' still present in it. RefRepEOL comes last, since earlier steps joined lines with both LF
        ' and CRLF.
        RefGeomComp(FinData)
        RefComp(FinData)

        '改行コード変換
        RefRepEOL(FinData)
        GetRepeatDat = FinData

    End Function

    ''' <summary>
    ''' Builds path output. Each picked point becomes one NC line, section-break markers are
    ''' expanded by RefCompSectDlm, and the result fills the &lt;Path&gt; line of the body editor,
    ''' which here is the whole template.
    ''' </summary>
    Private Function GetPathDat() As String
        '座標
        Dim RepList As New List(Of String)
        For i = 0 To PickPnt.Count - 1
            Dim Buf = GetKeiroNCD_Clm(i)
            If Not Buf = "" Then
                Buf = Replace(SeparateClm(Buf), "\", "")
                Buf = Replace(Buf, "_", " ")
                ' Moves a space from after "<" to before it, so "X1< N" becomes "X1 <N".
                Buf = Replace(Buf, "< ", " <")
                RepList.Add(Buf)
            End If
        Next
        ' Numbering here follows Button19's state; the first line gets no number.
        If TgrIndexSet Then
            For i = 0 To RepList.Count - 1
                If i = 0 Then Continue For
                RepList(i) = i.ToString("(00)") & " " & RepList(i)
            Next
        End If
        ' StartLine is the first point's line without its section-break marker. It fills
        ' <PosStart> below, and it is taken out of the path when other lines follow.
        Dim StartLine As String = Replace(RepList(0), " (----SectionBreak----)", "")
        If RepList.Count > 1 Then RepList.RemoveAt(0)
        Dim PathNCD As String = Join(RepList.ToArray, vbCrLf)

        ' Modal omit is split around RefCompSectDlm: the first pass runs before the break text is
        ' inserted and the second pass after it.
        If TgrOmit Then
            Common.RefModalOmit1st(PathNCD)
        End If

        RefCompSectDlm(PathNCD)

        If TgrOmit Then
            Common.RefModalOmit2nd(PathNCD)
        End If

        '座標系の解析
        For j = 0 To 9
            PathNCD = Replace(PathNCD, j & "#", j & " #")
        Next

        ' Any "<座標 Set>" in the path text is folded back to "<座標Set>" so that the expansion below
        ' finds it.
        PathNCD = Replace(PathNCD, "<座標 Set>", "<座標Set>")

        ' The body editor's lines, with tabs restored, are handled one at a time. A line may grow
        ' into several CRLF-joined lines, and the final join also uses CRLF.
        Dim CrtLi As String = Replace(RichTextBox1.Text, " _ ", vbTab)

        Dim VarList As String() = Split(CrtLi, vbLf)
        Dim Tags() As String = {"<Path>", "<座標Set>"}
        Dim Vals() As String = {PathNCD, SysVarSet_()}

        For Flex = 0 To UBound(VarList)
            Dim S As String = VarList(Flex)
            Dim BufFlex As Integer = S.IndexOf("<Path>")
            If Not BufFlex = -1 Then
                Dim Bef As String = S.Substring(0, BufFlex)
                Dim CList As New List(Of String)
                For Each BufPath In Split(PathNCD, vbCrLf)
                    ' Path lines containing <←> are added without the prefix, with the marker and
                    ' its adjacent spaces removed. With "  <Path>", the path line "<←> M00" comes
                    ' out as "M00" in column one.
                    If Not BufPath.IndexOf("<←>") = -1 Then
                        Dim V As String = Replace(BufPath, " <←> ", "")
                        V = Replace(V, " <←>", "")
                        V = Replace(V, "<←> ", "")
                        V = Replace(V, "<←>", "")
                        CList.Add(V)
                    Else
                        CList.Add(Bef & BufPath)
                    End If
                Next
                S = Join(CList.ToArray, vbCrLf)
            End If
            ' Runs after the <Path> expansion, so a <座標Set> that arrived inside the path lines is
            ' expanded too, each line keeping the text before its tag.
            If Not S.IndexOf("<座標Set>") = -1 Then
                Dim CList As New List(Of String)
                Dim CSplit() As String = Split(S, vbCrLf)
                For Each BufPath In CSplit
                    Dim SetFlex As Integer = BufPath.IndexOf("<座標Set>")
                    If SetFlex = -1 Then
                        CList.Add(BufPath)
                    Else
                        Dim Bef As String = BufPath.Substring(0, SetFlex)
                        Dim V() As String = Split(SysVarSet_, vbCrLf)
                        Dim C2 As String = Bef & Join(V, vbCrLf & Bef)
                        CList.Add(C2)
                    End If
                Next
                S = Join(CList.ToArray, vbCrLf)
            End If
            ' The line is written back only when it changed, which leaves every other line as it
            ' was.
            If Not VarList(Flex) = S Then VarList(Flex) = S
        Next


        ' The lookup uses Array.IndexOf, so Tags entries must be unique and aligned with Vals.
        Tags = {"<深さ復帰>", "<パス始点>", "<座標復帰>", "<PosStart>", "<StartH>", "<StartV>"}
        ' Here <StartH> and <StartV> are exact tags only, filled with the first point; GetPointDat
        ' also accepts an offset after them.
        Vals = {DepthRelease_(), PosHome_(), PosOrigin_(), StartLine, Common.Geom.KeyAbsArray(0) & ZahyouX(0), Common.Geom.KeyAbsArray(1) & ZahyouY(0)}
        Dim FinData As String = Join(VarList, vbCrLf)
        For Each w In Tags
            FinData = Replace(FinData, w, Vals(Array.IndexOf(Tags, w)))
        Next


        'データ成形
        RefGeomComp(FinData)
        RefComp(FinData)

        '改行コード変換
        RefRepEOL(FinData)

        Return FinData
    End Function

    ''' <summary>
    ''' Builds point output. The body editor is copied once per picked point with that point's tags
    ''' filled, then the header and footer are added and the tags for the whole text are filled.
    ''' </summary>
    Private Function GetPointDat() As String
        Dim DATA As String
        Dim VarList As New List(Of String)
        Dim CrtPoint As String = Replace(RichTextBox1.Text, " _ ", vbTab)
        Dim KeyH As String = Common.Geom.KeyAbsArray(0)
        Dim KeyV As String = Common.Geom.KeyAbsArray(1)

        For i = 0 To UBound(PickPnt.ToArray)
            Dim Bf As String = CrtPoint
            ' Exact tags are filled first. <Index> is i+1 as "(01)", <マ位置> is a macro position
            ' such as "X[5+#14] Y[7+#15]" ordered by Geom.Order, and <Block> is the point's raw
            ' coordinate line.
            Dim Tags() As String = {"<Pos>", "<PosH>", "<PosV>", "<Index>", "<マ位置>", "<Block>"}
            Dim ZH As String = KeyH & ZahyouX(i)
            Dim ZV As String = KeyV & ZahyouY(i)
            Dim PosPair As String
            PosPair = IIf(Common.Geom.Order, Join({ZH, ZV}, " "), Join({ZV, ZH}, " "))
            Dim MACRO As String = Join({KeyH, "[", ZahyouX(i), "+#14]"}, "")
            ' With Geom.Order false the vertical part comes first, for example "Y[7+#15]
            ' X[5+#14]".
            MACRO = IIf(Common.Geom.Order, MACRO & Join({" ", KeyV, "[", ZahyouY(i), "+#15]"}, ""), Join({KeyV, "[", ZahyouY(i), "+#15] "}, "") & MACRO)

            Dim Vals() As String = {PosPair, ZH, ZV, (i + 1).ToString("(00)"), MACRO, GetZahyouNCD_Clm(i)}
            For ii = 0 To UBound(Tags)
                Bf = Replace(Bf, Tags(ii), Vals(ii))
            Next
#Region "<PosH"
            ' "<PosH" followed by an expression up to ">" is evaluated with the point's horizontal
            ' value in front. At x 10, "<PosH+5>" evaluates "10+5" and writes KeyH followed by the
            ' result. A tag with no closing ">" ends the loop and stays as written.
            Do
                If Bf.IndexOf("<PosH") = -1 Then
                    Exit Do
                Else
                    Dim Bef As String = Bf.Substring(0, Bf.IndexOf("<PosH"))
                    Dim Aft As String = Bf.Substring(Bf.IndexOf("<PosH") + 5)
                    If Not Aft.IndexOf(">") = -1 Then
                        Dim VS As String = Aft.Substring(0, Aft.IndexOf(">"))
                        VS = KeyH & Common.EvaluateFormula(ZahyouX(i) & VS)
                        Bf = Bef & VS & Aft.Substring(Aft.IndexOf(">") + 1)
                    Else
                        Exit Do
                    End If
                End If
            Loop
#End Region
#Region "<PosV"
            ' Same as the <PosH loop for the vertical value and KeyV.
            Do
                If Bf.IndexOf("<PosV") = -1 Then
                    Exit Do
                Else
                    Dim Bef As String = Bf.Substring(0, Bf.IndexOf("<PosV"))
                    Dim Aft As String = Bf.Substring(Bf.IndexOf("<PosV") + 5)
                    If Not Aft.IndexOf(">") = -1 Then
                        Dim VS As String = Aft.Substring(0, Aft.IndexOf(">"))
                        VS = KeyV & Common.EvaluateFormula(ZahyouY(i) & VS)
                        Bf = Bef & VS & Aft.Substring(Aft.IndexOf(">") + 1)
                    Else
                        Exit Do
                    End If
                End If
            Loop
#End Region
            ' The first point has no previous point, so its <Last…> tags stay in the text as
            ' written.
            If Not i = 0 Then
                Tags = {"<Last>", "<LastH>", "<LastV>"}
                Dim ZH2 As String = KeyH & ZahyouX(i - 1)
                Dim ZV2 As String = KeyV & ZahyouY(i - 1)
                Dim NearPair As String
                NearPair = IIf(Common.Geom.Order, Join({ZH2, ZV2}, " "), Join({ZV2, ZH2}, " "))
                Vals = {NearPair, ZH2, ZV2}
                For ii = 0 To UBound(Tags)
                    Bf = Replace(Bf, Tags(ii), Vals(ii))
                Next
#Region "<LastH"
                ' Offset form of <LastH, evaluated against the previous point's horizontal value.
                Do
                    If Bf.IndexOf("<LastH") = -1 Then
                        Exit Do
                    Else
                        Dim Bef As String = Bf.Substring(0, Bf.IndexOf("<LastH"))
                        Dim Aft As String = Bf.Substring(Bf.IndexOf("<LastH") + 6)
                        If Not Aft.IndexOf(">") = -1 Then
                            Dim VS As String = Aft.Substring(0, Aft.IndexOf(">"))
                            VS = KeyH & Common.EvaluateFormula(ZahyouX(i - 1) & VS)
                            Bf = Bef & VS & Aft.Substring(Aft.IndexOf(">") + 1)
                        Else
                            Exit Do
                        End If
                    End If
                Loop
#End Region
#Region "<LastV"
                ' Offset form of <LastV, evaluated against the previous point's vertical value.
                Do
                    If Bf.IndexOf("<LastV") = -1 Then
                        Exit Do
                    Else
                        Dim Bef As String = Bf.Substring(0, Bf.IndexOf("<LastV"))
                        Dim Aft As String = Bf.Substring(Bf.IndexOf("<LastV") + 6)
                        If Not Aft.IndexOf(">") = -1 Then
                            Dim VS As String = Aft.Substring(0, Aft.IndexOf(">"))
                            VS = KeyV & Common.EvaluateFormula(ZahyouY(i - 1) & VS)
                            Bf = Bef & VS & Aft.Substring(Aft.IndexOf(">") + 1)
                        Else
                            Exit Do
                        End If
                    End If
                Loop
#End Region
            End If
            ' The last point has no next point, so its <Next…> tags stay in the text as written.
            If Not i = UBound(PickPnt.ToArray) Then
                Tags = {"<Next>", "<NextH>", "<NextV>"}
                Dim ZH2 As String = KeyH & ZahyouX(i + 1)
                Dim ZV2 As String = KeyV & ZahyouY(i + 1)
                Dim NearPair As String
                NearPair = IIf(Common.Geom.Order, Join({ZH2, ZV2}, " "), Join({ZV2, ZH2}, " "))
                Vals = {NearPair, ZH2, ZV2}
                For ii = 0 To UBound(Tags)
                    Bf = Replace(Bf, Tags(ii), Vals(ii))
                Next

#Region "<NextH"
                ' Offset form of <NextH, evaluated against the next point's horizontal value.
                Do
                    If Bf.IndexOf("<NextH") = -1 Then
                        Exit Do
                    Else
                        Dim Bef As String = Bf.Substring(0, Bf.IndexOf("<NextH"))
                        Dim Aft As String = Bf.Substring(Bf.IndexOf("<NextH") + 6)
                        If Not Aft.IndexOf(">") = -1 Then
                            Dim VS As String = Aft.Substring(0, Aft.IndexOf(">"))
                            VS = KeyH & Common.EvaluateFormula(ZahyouX(i + 1) & VS)
                            Bf = Bef & VS & Aft.Substring(Aft.IndexOf(">") + 1)
                        Else
                            Exit Do
                        End If
                    End If
                Loop
#End Region
#Region "<NextV"
                ' Offset form of <NextV, evaluated against the next point's vertical value.
                Do
                    If Bf.IndexOf("<NextV") = -1 Then
                        Exit Do
                    Else
                        Dim Bef As String = Bf.Substring(0, Bf.IndexOf("<NextV"))
                        Dim Aft As String = Bf.Substring(Bf.IndexOf("<NextV") + 6)
                        If Not Aft.IndexOf(">") = -1 Then
                            Dim VS As String = Aft.Substring(0, Aft.IndexOf(">"))
                            VS = KeyV & Common.EvaluateFormula(ZahyouY(i + 1) & VS)
                            Bf = Bef & VS & Aft.Substring(Aft.IndexOf(">") + 1)
                        Else
                            Exit Do
                        End If
                    End If
                Loop
#End Region
            End If

            VarList.Add(Bf)
        Next

        Dim Dat1 As String = Join(VarList.ToArray, vbLf)
        ' Point blocks, header and footer are joined with LF, split again and rejoined with CRLF
        ' once <座標Set> lines are expanded.
        DATA = Join({RichTextBox2.Text, Dat1, RichTextBox3.Text}, vbLf)
        DATA = Replace(DATA, " _ ", vbTab)
        Dim VarList2() As String = Split(DATA, vbLf)
        For i = 0 To UBound(VarList2)
            Dim S As String = VarList2(i)
            Dim BufFlex As Integer = S.IndexOf("<座標Set>")
            If Not BufFlex = -1 Then
                Dim Bef As String = S.Substring(0, BufFlex)
                Dim BList As String() = Split(SysVarSet_, vbCrLf)

                For j = 0 To UBound(BList)
                    BList(j) = Bef & BList(j)
                Next
                VarList2(i) = Join(BList, vbCrLf)
            End If
        Next

        DATA = Join(VarList2, vbCrLf)

        Dim Tags2() As String = {"<深さ復帰>", "<パス始点>", "<座標復帰>", "<PosStart>"}
        ' Here <PosStart> gets the first point's line through FixNC, unlike in the repeat and path
        ' builders.
        Dim Vals2() As String = {DepthRelease_(), PosHome_(), PosOrigin_(), FixNC(GetZahyouNCD_Clm(0))}

        For ii = 0 To UBound(Tags2)
            DATA = Replace(DATA, Tags2(ii), Vals2(ii))
        Next

#Region "<StartH"
        ' <StartH and <StartV use the first point. A bare "<StartH>" evaluates just that point's
        ' value, and "<StartH-2>" at x 10 writes KeyH followed by the result of "10-2".
        Do
            If DATA.IndexOf("<StartH") = -1 Then
                Exit Do
            Else
                Dim Bef As String = DATA.Substring(0, DATA.IndexOf("<StartH"))
                Dim Aft As String = DATA.Substring(DATA.IndexOf("<StartH") + 7)
                Dim Flex As Integer = Aft.IndexOf(">")
                If Flex = -1 Then
                    Exit Do
                Else
                    Dim VS As String = Aft.Substring(0, Flex)
                    VS = KeyH & Common.EvaluateFormula(ZahyouX(0) & VS)
                    DATA = Bef & VS & Aft.Substring(Flex + 1)
                End If
            End If
        Loop
#End Region
#Region "<StartV"
        Do
            If DATA.IndexOf("<StartV") = -1 Then
                Exit Do
            Else
                Dim Bef As String = DATA.Substring(0, DATA.IndexOf("<StartV"))
                Dim Aft As String = DATA.Substring(DATA.IndexOf("<StartV") + 7)
                Dim Flex As Integer = Aft.IndexOf(">")
                If Flex = -1 Then
                    Exit Do
                Else
                    Dim VS As String = Aft.Substring(0, Flex)
                    VS = KeyV & Common.EvaluateFormula(ZahyouY(0) & VS)
                    DATA = Bef & VS & Aft.Substring(Flex + 1)
                End If
            End If
        Loop
#End Region
#Region "<EndH"
        ' <EndH and <EndV use the last picked point in the same way.
        Do
            If DATA.IndexOf("<EndH") = -1 Then
                Exit Do
            Else
                Dim Bef As String = DATA.Substring(0, DATA.IndexOf("<EndH"))
                Dim Aft As String = DATA.Substring(DATA.IndexOf("<EndH") + 5)
                Dim Flex As Integer = Aft.IndexOf(">")
                If Flex = -1 Then
                    Exit Do
                Else
                    Dim VS As String = Aft.Substring(0, Flex)
                    VS = KeyH & Common.EvaluateFormula(ZahyouX(UBound(PickPnt.ToArray)) & VS)
                    DATA = Bef & VS & Aft.Substring(Flex + 1)
                End If
            End If
        Loop
#End Region
#Region "<EndV"
        Do
            If DATA.IndexOf("<EndV") = -1 Then
                Exit Do
            Else
                Dim Bef As String = DATA.Substring(0, DATA.IndexOf("<EndV"))
                Dim Aft As String = DATA.Substring(DATA.IndexOf("<EndV") + 5)
                Dim Flex As Integer = Aft.IndexOf(">")
                If Flex = -1 Then
                    Exit Do
                Else
                    Dim VS As String = Aft.Substring(0, Flex)
                    VS = KeyV & Common.EvaluateFormula(ZahyouY(UBound(PickPnt.ToArray)) & VS)
                    DATA = Bef & VS & Aft.Substring(Flex + 1)
                End If
            End If
        Loop
#End Region
        ' Same closing order as the other builders: geometry keys, user keys, then line endings.
        RefGeomComp(DATA)
        RefComp(DATA)

        '改行コード変換
        RefRepEOL(DATA)

        Return DATA

    End Function
    Private Function OrgPosH() As String
        Return Common.Geom.KeyAbsArray(0) & ZahyouX(0)
    End Function
    Private Function OrgPosV() As String
        Return Common.Geom.KeyAbsArray(0) & ZahyouY(0)
    End Function
    Private ReadOnly Property CrtCompDat As String
        'リピ・パス・ポイントのダイアログの形式例)
        Get
            Dim CrtVar As String = Join({RichTextBox2.Text, RichTextBox1.Text, RichTextBox3.Text}, vbLf & "\" & vbLf)
            If TgrCustomEdit = 2 Then CrtVar = RichTextBox1.Text
            CrtVar = Replace(CrtVar, " _ ", vbTab)
            CrtVar = Replace(CrtVar, vbLf, vbCrLf)
            If KeyList Is Nothing Then
                Return CrtVar
            Else
                If KeyList.Count = 0 Then
                    Return CrtVar
                Else
                    Stop
                    Return CrtVar
                End If
            End If
        End Get
    End Property
    ''' <summary>
    ''' Fills the six geometry keys from Common.Geom for the current coordinate system; for example,
    ''' &lt;ExtH&gt; becomes KeyExtArray(0). Keys are replaced wherever they appear, in array order.
    ''' </summary>
    Private Sub RefGeomComp(ByRef Ref As String)
        Dim GeomKey() As String = {"<G17~G19>", "<KeyH>", "<KeyV>", "<深さKey>", "<ExtH>", "<ExtV>"}
        Dim GeomVals() As String = {Common.Geom.CrtDimCode, Common.Geom.KeyAbsArray(0), Common.Geom.KeyAbsArray(1), Common.Geom.KeyDepth, Common.Geom.KeyExtArray(0), Common.Geom.KeyExtArray(1)}
        For i = 0 To UBound(GeomKey)
            Ref = Replace(Ref, GeomKey(i), GeomVals(i))
        Next
    End Sub
    ''' <summary>
    ''' Fills the user keys found in Var, in list order. A key missing from the text is skipped
    ''' without a prompt.
    ''' </summary>
    Private Sub RefComp(ByRef Var As String, Optional TgrOverComp As Boolean = False)
        If KeyList Is Nothing Then Exit Sub
        If KeyList.Count = 0 Then Exit Sub
        For i = 0 To KeyList.Count - 1
            If Not Var.IndexOf(KeyList(i)) = -1 Then
                ' A key is prompted only while its current value still equals its default, or when
                ' TgrOverComp is set. Values set earlier with Button7 or Button6 are used as they
                ' stand. The answer becomes the current value, so an answer that differs from the
                ' default is not asked for again on later exports.
                If IniVarList(i) = CrtVarList(i) Or TgrOverComp Then
                    ' The type decides the prompt and format. A type outside 0 to 5 (ListBox4
                    ' cleared to -1) gives no prompt and uses the current value.
                    Select Case VarTypeList(i)
                        Case 0
                            CrtVarList(i) = Common.NumNC(Val(NumInput(QuestList(i), IniVarList(i))))
                        Case 1
                            CrtVarList(i) = InputBox(QuestList(i), "補完", IniVarList(i))
                        Case 2
                            CrtVarList(i) = CStr(Val(NumInput(QuestList(i), IniVarList(i))))
                        Case 3
                            CrtVarList(i) = Val(NumInput(QuestList(i), IniVarList(i))).ToString("00")
                        Case 4
                            CrtVarList(i) = Val(NumInput(QuestList(i), IniVarList(i))).ToString("000")
                        Case 5
                            CrtVarList(i) = Val(NumInput(QuestList(i), IniVarList(i))).ToString("0000")
                    End Select
                End If
                Var = Replace(Var, KeyList(i), CrtVarList(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Expands every "(----SectionBreak----)" marker in the path text into the section-break text
    ''' from RichTextBox3, or into the SectionBreak resource when that box is empty. A space before
    ''' a marker is removed first.
    ''' </summary>
    Private Sub RefCompSectDlm(ByRef Var As String)
        Dim SectDlm As String = "(----SectionBreak----)"
        Var = Replace(Var, " " & SectDlm, SectDlm)
        If Not Var.IndexOf(SectDlm) = -1 Then
            Dim BreakDat As String = Replace(Replace(RichTextBox3.Text, " _ ", vbTab), vbLf, vbCrLf)
            If BreakDat = "" Then BreakDat = Replace(My.Resources.SectionBreak, "\n", vbCrLf)
            Dim SeqNo As Integer = 0
            Dim SeqStep As Integer = 0
            Dim SectID As Integer = 0
            ' InvSectID starts at the number of markers. With 3 markers, <SectID> becomes 0, 1 and
            ' 2 and <InvSectID> becomes 3, 2 and 1.
            Dim InvSectID As Integer = UBound(Split(Var, SectDlm))
            ' Sequence numbers are asked for only when the break text contains "N0000". With start
            ' 1000 and step 10, the breaks get N1000, N1010 and N1020; otherwise every "N0000"
            ' becomes "N0000".
            If Not BreakDat.IndexOf("N0000") = -1 Then
                SeqNo = CInt(Val(NumInput("シーケンスNoの初期値をセットしてください", "1000")))
                SeqStep = CInt(Val(NumInput("シーケンスNoの増分値をセットしてください", "10")))
            End If
            Dim Lines() As String = Split(Var, vbCrLf)
            Dim NewLines As New List(Of String)
            For i = 0 To UBound(Lines)
                Dim CrtLine As String = Lines(i)
                If Not CrtLine.IndexOf(SectDlm) = -1 Then
                    Dim BufBreak As String = Replace(BreakDat, "N0000", "N" & SeqNo.ToString("0000"))
                    SeqNo += SeqStep
                    BufBreak = Replace(BufBreak, "<SectID>", CStr(SectID))
                    SectID += 1
                    BufBreak = Replace(BufBreak, "<InvSectID>", CStr(InvSectID))
                    InvSectID -= 1
                    ' "<NextLine n>" pulls the next n lines into the break at that spot. The
                    ' indent is the text before the tag on its line, and that indent is stripped
                    ' from the pulled lines when the first of them starts with it. With "M01", "
                    ' <NextLine2>" and lines "  G00X1" and "  G00Y2", the result is "M01", "
                    ' G00X1", "  G00Y2".
                    If Not BufBreak.IndexOf("<NextLine") = -1 Then
                        Lines.ToList()
                        Dim NL() As String = Split(BufBreak, "<NextLine")
                        For j = 1 To UBound(NL)
                            Dim Indent As String = Split(NL(j - 1), vbCrLf).Last
                            Dim IndLen As Integer = Len(Indent)
                            Dim SkipLen As Integer = 0
                            If Lines(i + 1).Substring(0, IndLen) = Indent Then
                                SkipLen = IndLen
                            End If
                            Dim NextDat As String = Lines(i + 1).Substring(SkipLen)
                            ' Pulled lines are marked <LineSkip> so that the outer loop drops them
                            ' instead of writing them twice.
                            Lines(i + 1) = "<LineSkip>"
                            ' Val reads the digits before ">", so "2>…" gives 2; both 0 and 1 pull
                            ' one line.
                            Dim LineCnt As Integer = CInt(Math.Abs(Val(NL(j))))
                            If Not (LineCnt = 0 Or LineCnt = 1) Then
                                For k = 2 To LineCnt
                                    NextDat = NextDat & vbCrLf & Indent & Lines(i + k).Substring(SkipLen)
                                    Lines(i + k) = "<LineSkip>"
                                Next
                            End If
                            Dim CloseIdx As Integer = NL(j).IndexOf(">") + 1
                            NL(j) = NextDat & NL(j).Substring(CloseIdx)
                        Next
                        BufBreak = Join(NL, "")
                    End If
                    ' The marker is replaced inside its own line, so text around the marker on
                    ' that line stays around the break text.
                    Dim Rows() As String = Split(Replace(CrtLine, SectDlm, BufBreak), vbCrLf)
                    For Each Row In Rows
                        NewLines.Add(Row)
                    Next
                ElseIf Not CrtLine = "<LineSkip>" Then
                    NewLines.Add(CrtLine)
                End If
            Next
            Var = Join(NewLines.ToArray, vbCrLf)
            ' Break text can carry geometry keys, so they are filled here as well.
            RefGeomComp(Var)
        End If
    End Sub
    ''' <summary>
    ''' Normalises all line endings to LF and then, when ListBox3 index 0 is selected, to CRLF;
    ''' "a\r\nb\rc" becomes a, b and c separated by the chosen ending.
    ''' </summary>
    Private Sub RefRepEOL(ByRef Var As String)
        Var = Replace(Var, vbCrLf, vbLf)
        Var = Replace(Var, vbCr, vbLf)
        If ListBox3.SelectedIndex = 0 Then
            Var = Replace(Var, vbLf, vbCrLf)
        End If
    End Sub
    Private Sub SaveNCD(Var As String)
        Dim FileNm As String = CStr(ListBox1.SelectedItem)
        ' The file name is the selected template's title, or the MyPict caption without "Xac-"
        ' when nothing is selected.
        If FileNm = "" Then FileNm = Replace(Common.MyPict.Text, "Xac-", "")
        FileNm = Replace(FileNm, " ", "_")
        ' Dots become the full-width "．", so the only "." in the saved name is the one before the
        ' extension.
        FileNm = Replace(FileNm, ".", "．")
        Dim Ext As String = "." & GetCnf("SaveExt", "nc")
        Dim SaveDir As String = GetCnf("Directory", "Desktop")
        SaveDir = GetOutPutPath(SaveDir) & System.IO.Path.DirectorySeparatorChar
        Dim SavePath As String = SaveDir & FileNm & Ext
        Dim Enc As Encoding
        ' Taken names are avoided with four-digit suffixes. The base name is tried first, then
        ' name0000 up to name9998; if all of them exist, a message is shown and nothing is saved.
        For i = 0 To 9999
            If Not System.IO.File.Exists(SavePath) Then Exit For
            Dim No As String = i.ToString("0000")
            SavePath = SaveDir & FileNm & No & Ext
            If i = 9999 Then
                MsgBox("ファイルを保存できませんでした(;_;)")
                Exit Sub
            End If
        Next
        ' With SetFileName on, the user can change the path, and Cancel saves nothing.
        If LCase(GetCnf("SetFileName", "OFF")) = "on" Then
            With New SaveFileDialog
                .FileName = System.IO.Path.GetFileName(SavePath)
                .InitialDirectory = System.IO.Path.GetDirectoryName(SavePath)
                .Title = "保存先のファイルを選択してください"
                .Filter = "NCデータ(" & Ext & ")|*" & Ext & "|すべてのファイル(*.*)|*.*"
                .FilterIndex = 0
                Select Case .ShowDialog()
                    Case DialogResult.Cancel
                        Exit Sub
                    Case DialogResult.OK
                        SavePath = .FileName
                End Select
            End With
        End If
        ' ListBox5 index 1 saves as Encoding.UTF8, which writes a byte order mark; anything else
        ' saves as Shift-JIS.
        Enc = Encoding.GetEncoding("shift_jis")
        If ListBox5.SelectedIndex = 1 Then Enc = Encoding.UTF8
        System.IO.File.WriteAllText(SavePath, Var, Enc)
        ' With FileOpen on, the configured editor is tried first, then the program associated with
        ' the file. If neither is found, nothing opens and no message is shown.
        If LCase(GetCnf("FileOpen", "ON")) = "on" Then
            If Not Common.Config.SearchIndex("EditerPath") = -1 Then
                Dim EditerPath As String = GetCnf("EditerPath", "")
                ' The setting is split at ".exe" (any case). The part before is the program,
                ' and anything after is passed, quoted, after the file name: "ed.exe -n" runs
                ' ed.exe with "file" "-n".
                Dim ExeArr() As String = Split(GetCnf("EditerPath", ""), ".exe", -1, CompareMethod.Text)
                If System.IO.File.Exists(ExeArr(0) & ".exe") Then
                    Dim PSI As New ProcessStartInfo
                    PSI.FileName = ExeArr(0) & ".exe"
                    PSI.Arguments = """" & SavePath & """"
                    If UBound(ExeArr) = 1 Then
                        PSI.Arguments &= " """ & Trim(ExeArr(1)) & """"
                    End If
                    Process.Start(PSI)
                    Exit Sub
                End If
            End If
            If Not FindExecutableFile(SavePath) = "" Then
                Dim Prc As New Process
                Prc.StartInfo.FileName = SavePath
                Prc.Start()
                Exit Sub
            End If
        Else
            Common.mInfo(SavePath & vbCrLf & "を保存しました", "Information", Val(GetCnf("InfoTime", "2")))
        End If
    End Sub
    Public Shared Function FindExecutableFile(fileName As String) As String
        ' Room for a returned program path of up to 255 characters.
        Dim Result As New StringBuilder(255)
        ' FindExecutable returns a value above 32 on success; 32 or less means no associated
        ' program was found. Mono has no shell32: the error resumes at Return String.Empty.
        On Error Resume Next
        If FindExecutable(fileName, Nothing, Result) <= 32 Then
            Return String.Empty
        Else
            Return Result.ToString
        End If
    End Function
    ''' <summary>
    ''' Copies the output of the current mode. It needs at least one picked point and a non-empty
    ''' body editor. An empty result, as after a cancelled prompt, leaves the clipboard unchanged.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If PickPnt.Count - 1 = -1 Then Exit Sub
        If Trim(RichTextBox1.Text = "") Then Exit Sub
        ' The form stops staying on top before the generator may show its prompts and dialogs.
        Me.TopMost = False
        Dim Dat As String = ""
        Select Case TgrCustomEdit
            Case 1
                Dat = GetRepeatDat()
            Case 2
                Dat = GetPathDat()
            Case 3
                Dat = GetPointDat()
        End Select
        If Not Dat = "" Then
            Clipboard.SetText(Dat)
        End If
    End Sub
    ''' <summary>
    ''' Same as Button5, but the output goes through SaveNCD into a file.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If PickPnt.Count - 1 = -1 Then Exit Sub
        If Trim(RichTextBox1.Text = "") Then Exit Sub
        Me.TopMost = False
        Dim Dat As String = ""
        Select Case TgrCustomEdit
            Case 1
                Dat = GetRepeatDat()
            Case 2
                Dat = GetPathDat()
            Case 3
                Dat = GetPointDat()
        End Select
        If Not Dat = "" Then
            SaveNCD(Dat)
        End If
    End Sub
    ''' <summary>
    ''' Puts back the coordinate system and the zero-omit flag saved at load, and shows the main
    ''' windows again.
    ''' </summary>
    Private Sub FormRepEdit_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Common.Geom.Crt = DimLast
        Common.TgrOmit = Z_OmitRet
        Common.MenuConsole.Visible = True
        Common.MyPict.Visible = True
        Common.MyConsole.Visible = True
        Common.PntList.Visible = True
    End Sub
    ''' <summary>
    ''' Records the header box as the target for key inserts.
    ''' </summary>
    Private Sub RichTextBox2_GotFocus(sender As Object, e As EventArgs) Handles RichTextBox2.GotFocus
        TgrIndexRTB = 2
    End Sub
    ''' <summary>
    ''' Tab is typed as the " _ " marker that stands for a tab in every editor, and the caret moves
    ''' past its 3 characters. Typed text is reset to the normal fore color first, so it does not
    ''' take on a highlight color.
    ''' </summary>
    Private Sub RichTextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RichTextBox2.KeyPress
        With RichTextBox2
            .SelectionColor = .ForeColor
            Select Case e.KeyChar
                Case ControlChars.Tab
                    e.Handled = True
                    Dim CS As Integer = .SelectionStart
                    .SelectedText = " _ "
                    ActColorRTB(RichTextBox2)
                    .SelectionStart = CS + 3
                    .SelectionLength = 0
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Recolors on leaving and keeps the caret where it was.
    ''' </summary>
    Private Sub RichTextBox2_LostFocus(sender As Object, e As EventArgs) Handles RichTextBox2.LostFocus
        Dim CS As Integer = RichTextBox2.SelectionStart
        ActColorRTB(RichTextBox2)
        RichTextBox2.SelectionStart = CS
    End Sub
    Private Sub RichTextBox1_GotFocus(sender As Object, e As EventArgs) Handles RichTextBox1.GotFocus
        TgrIndexRTB = 1
    End Sub
    ''' <summary>
    ''' Same tab handling as the header box, for the body editor.
    ''' </summary>
    Private Sub RichTextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RichTextBox1.KeyPress
        RichTextBox1.SelectionColor = RichTextBox1.ForeColor
        If e.KeyChar = vbTab Then
            e.Handled = True
            Dim CS As Integer = RichTextBox1.SelectionStart
            RichTextBox1.SelectedText = " _ "
            ActColorRTB(RichTextBox1)
            RichTextBox1.SelectionStart = CS + 3
            RichTextBox1.SelectionLength = 0
        End If
    End Sub
    Private Sub RichTextBox1_LostFocus(sender As Object, e As EventArgs) Handles RichTextBox1.LostFocus
        Dim CS As Integer = RichTextBox1.SelectionStart
        ActColorRTB(RichTextBox1)
        RichTextBox1.SelectionStart = CS
    End Sub
    Private Sub RichTextBox3_GotFocus(sender As Object, e As EventArgs) Handles RichTextBox3.GotFocus
        TgrIndexRTB = 3
    End Sub
    ''' <summary>
    ''' Same tab handling as the header box, for the footer editor.
    ''' </summary>
    Private Sub RichTextBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RichTextBox3.KeyPress
        With RichTextBox3
            .SelectionColor = .ForeColor
            Select Case e.KeyChar
                Case ControlChars.Tab
                    e.Handled = True
                    Dim CS As Integer = .SelectionStart
                    .SelectedText = " _ "
                    ActColorRTB(RichTextBox3)
                    .SelectionStart = CS + 3
                    .SelectionLength = 0
            End Select
        End With
    End Sub
    Private Sub RichTextBox3_LostFocus(sender As Object, e As EventArgs) Handles RichTextBox3.LostFocus
        Dim CS As Integer = RichTextBox3.SelectionStart
        ActColorRTB(RichTextBox3)
        RichTextBox3.SelectionStart = CS
    End Sub
    ''' <summary>
    ''' Asks for a new current value for the selected key, using the prompt and format of its type.
    ''' The edited prompt text is stored as well, and focus moves to Button8. Keys typed in
    ''' ComboBox1 but missing from the list are ignored.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If KeyList Is Nothing Then Exit Sub
        If KeyList.Count = 0 Then Exit Sub
        If KeyList.IndexOf(ComboBox1.Text) = -1 Then Exit Sub
        Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
        Dim Var As String = TextBox5.Text
        Select Case VarTypeList(Index)
            Case 0
                Var = Common.NumNC(Val(NumInput(TextBox3.Text, Var)))
            Case 1
                Var = InputBox(TextBox3.Text, "入力", Var)
            Case 2
                Var = CStr(Val(NumInput(TextBox3.Text, Var)))
            Case 3
                Var = Val(NumInput(TextBox3.Text, Var)).ToString("00")
            Case 4
                Var = Val(NumInput(TextBox3.Text, Var)).ToString("000")
            Case 5
                Var = Val(NumInput(TextBox3.Text, Var)).ToString("0000")
            Case Else
                Var = InputBox(TextBox3.Text, "入力", Var)
        End Select
        TextBox5.Text = Var
        CrtVarList(Index) = Var
        QuestList(Index) = TextBox3.Text
        Me.ActiveControl = Button8
    End Sub
    ''' <summary>
    ''' Asks for every key's current value in list order. The index is set to -1 and then to 0
    ''' because SelectedIndexChanged fires only on a change, and the key fields need to refresh.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If KeyList Is Nothing Then Exit Sub
        If KeyList.Count = 0 Then Exit Sub
        For i = 0 To KeyList.Count - 1
            Dim Var As String = CrtVarList(i)
            Select Case VarTypeList(i)
                Case 0
                    Var = Common.NumNC(Val(NumInput(QuestList(i), Var)))
                Case 1
                    Var = InputBox(QuestList(i), "入力", Var)
                Case 2
                    Var = CStr(Val(NumInput(QuestList(i), Var)))
                Case 3
                    Var = Val(NumInput(QuestList(i), Var)).ToString("00")
                Case 4
                    Var = Val(NumInput(QuestList(i), Var)).ToString("000")
                Case 5
                    Var = Val(NumInput(QuestList(i), Var)).ToString("0000")
                Case Else
                    Var = InputBox(QuestList(i), "入力", Var)
            End Select
            CrtVarList(i) = Var
        Next
        ComboBox1.SelectedIndex = -1
        ComboBox1.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Stores a new type for the selected key; the type is written out by GetCompStr and used by
    ''' RefComp.
    ''' </summary>
    Private Sub ListBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox4.SelectedIndexChanged
        If KeyList Is Nothing Then Exit Sub
        Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
        If Index = -1 Then Exit Sub
        If Not VarTypeList(Index) = ListBox4.SelectedIndex Then
            VarTypeList(Index) = ListBox4.SelectedIndex
        End If
    End Sub
    ''' <summary>
    ''' Stores an edited current value when the box loses focus.
    ''' </summary>
    Private Sub TextBox5_LostFocus(sender As Object, e As EventArgs) Handles TextBox5.LostFocus
        If KeyList Is Nothing Then Exit Sub
        Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
        If Index = -1 Then Exit Sub
        If Not CrtVarList(Index) = TextBox5.Text Then
            CrtVarList(Index) = TextBox5.Text
        End If
    End Sub
    ''' <summary>
    ''' Replaces the selected key in all three editors by its current value, or by TextBox5 when the
    ''' typed key is not in the list. The key is then removed from the lists, so the template no
    ''' longer asks for it.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        If KeyList Is Nothing Then Exit Sub
        For Each RTB In {RichTextBox2, RichTextBox1, RichTextBox3}
            Dim CS = RTB.SelectionStart
            Dim SL = RTB.SelectionLength
            Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
            If Index = -1 Then
                RTB.Text = Replace(RTB.Text, ComboBox1.Text, TextBox5.Text)
            Else
                RTB.Text = Replace(RTB.Text, ComboBox1.Text, CrtVarList(Index))
            End If
            ActColorRTB(RTB)
            RTB.SelectionStart = CS
            RTB.SelectionLength = SL
        Next
        RemoveKey(ComboBox1.Text)
        Me.ActiveControl = Button7
    End Sub
    ''' <summary>
    ''' Replaces every key in the editors by its current value. The selected key is filled from
    ''' TextBox5 first. Unlike Button8, the keys stay in the lists.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        If KeyList Is Nothing Then Exit Sub
        Dim RTBs() As RichTextBox = {RichTextBox2, RichTextBox1, RichTextBox3}
        If Not KeyList.IndexOf(ComboBox1.Text) = -1 Then
            For Each RTB In RTBs
                Dim CS = RTB.SelectionStart
                Dim SL = RTB.SelectionLength
                Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
                RTB.Text = Replace(RTB.Text, ComboBox1.Text, TextBox5.Text)
                RTB.SelectionStart = CS
                RTB.SelectionLength = SL
            Next
        End If
        For i = 0 To KeyList.Count - 1
            For Each RTB In RTBs
                Dim CS = RTB.SelectionStart
                Dim SL = RTB.SelectionLength
                RTB.Text = Replace(RTB.Text, KeyList(i), CrtVarList(i))
                RTB.SelectionStart = CS
                RTB.SelectionLength = SL
            Next
        Next
        For Each RTB In RTBs
            Dim CS = RTB.SelectionStart
            Dim SL = RTB.SelectionLength
            ActColorRTB(RTB)
            RTB.SelectionStart = CS
            RTB.SelectionLength = SL
        Next
    End Sub
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        For Each RTB In {RichTextBox2, RichTextBox1, RichTextBox3}
            Dim CS = RTB.SelectionStart
            Dim SL = RTB.SelectionLength
            ' RTB.Text is passed ByRef as a property, so Visual Basic writes the replaced text
            ' back into the editor after the call.
            RefGeomComp(RTB.Text)
            ActColorRTB(RTB)
            RTB.SelectionStart = CS
            RTB.SelectionLength = SL
        Next
        ' The coordinate system is locked because its keys are now literal text; loading a
        ' template unlocks it.
        ComboBox2.Enabled = False
    End Sub
    ''' <summary>
    ''' Stores an edited default when the box loses focus; RefComp compares the current value
    ''' against this default.
    ''' </summary>
    Private Sub TextBox4_LostFocus(sender As Object, e As EventArgs) Handles TextBox4.LostFocus
        If KeyList Is Nothing Then Exit Sub
        Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
        If Index = -1 Then Exit Sub
        If Not IniVarList(Index) = TextBox4.Text Then
            IniVarList(Index) = TextBox4.Text
        End If
    End Sub
    ''' <summary>
    ''' Enter takes focus off the box, so the LostFocus handler stores the default.
    ''' </summary>
    Private Sub TextBox4_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox4.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.ActiveControl = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stores an edited prompt when the box loses focus.
    ''' </summary>
    Private Sub TextBox3_LostFocus(sender As Object, e As EventArgs) Handles TextBox3.LostFocus
        If KeyList Is Nothing Then Exit Sub
        Dim Index As Integer = KeyList.IndexOf(ComboBox1.Text)
        If Index = -1 Then Exit Sub
        If Not QuestList(Index) = TextBox3.Text Then
            QuestList(Index) = TextBox3.Text
        End If
    End Sub
    Private Sub TextBox3_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox3.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.ActiveControl = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Inserts the selected key at the caret, with the same spacing rules as ListBox2_MouseUp.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim CrtRTB As RichTextBox = RichTextBox1
        If TgrIndexRTB = 2 Then CrtRTB = RichTextBox2
        If TgrIndexRTB = 3 Then CrtRTB = RichTextBox3

        Dim Dat As String = CrtRTB.Text
        Dim CS As Integer = CrtRTB.SelectionStart
        Dim IDX As String = Trim(ComboBox1.Text)
        Dim Bef As String = ""
        Dim Aft As String = ""
        If Not CS = 0 Then
            Bef = Dat.Substring(CS - 1, 1)
        End If
        If Not CS = Len(Dat) Then
            Aft = Dat.Substring(CS, 1)
        End If
        Dim BufAkiList() As String = {vbLf, " ", vbTab, "", Asc(0)}
        If Not BufAkiList.ToList.IndexOf(Bef) <> -1 Then
            IDX = " " & IDX
        End If
        If Not BufAkiList.ToList.IndexOf(Aft) <> -1 Then
            IDX = IDX & " "
        End If
        CS += Len(IDX)
        CrtRTB.SelectionLength = 0
        CrtRTB.SelectedText = IDX
        ActColorRTB(CrtRTB)
        CrtRTB.SelectionStart = CS
        CrtRTB.SelectionLength = 0
        Me.ActiveControl = CrtRTB
    End Sub
    ''' <summary>
    ''' Renames the selected key in the list and in all three editors. A blank or unchanged name
    ''' does nothing.
    ''' </summary>
    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        If KeyList Is Nothing Then Exit Sub
        If KeyList.Count = 0 Then Exit Sub
        Dim NewKey As String = ComboBox1.Text
        Dim Index As Integer = KeyList.IndexOf(NewKey)
        If Index = -1 Then Exit Sub
        NewKey = InputBox("新しいKeyを設定してください", "Key更新", NewKey)
        If Trim(NewKey) = "" Then Exit Sub
        If NewKey = ComboBox1.Text Then Exit Sub
        KeyList(Index) = NewKey
        For Each RTB In {RichTextBox2, RichTextBox1, RichTextBox3}
            SuspendRedraw(RTB)
            Dim CS = RTB.SelectionStart
            Dim SL = RTB.SelectionLength
            RTB.Text = Replace(RTB.Text, ComboBox1.Text, NewKey)
            ActColorRTB(RTB)
            RTB.SelectionStart = CS
            RTB.SelectionLength = SL
            ResumeRedraw(RTB)
        Next
        ComboBox1.Items(Index) = NewKey
        ComboBox1.SelectedIndex = Index
    End Sub
    ''' <summary>
    ''' Removes one key from all five lists and from ComboBox1. The selection stays at the same
    ''' position, moves to 0 when the last item was removed, and becomes -1 when none remain.
    ''' </summary>
    Private Sub RemoveKey(VarKey As String)
        If KeyList Is Nothing Then Exit Sub
        If KeyList.Count = 0 Then Exit Sub
        Dim Index As Integer = KeyList.IndexOf(VarKey)
        If Index = -1 Then Exit Sub
        KeyList.RemoveAt(Index)
        QuestList.RemoveAt(Index)
        IniVarList.RemoveAt(Index)
        VarTypeList.RemoveAt(Index)
        CrtVarList.RemoveAt(Index)
        ComboBox1.Items.RemoveAt(Index)
        If Index = ComboBox1.Items.Count Then Index = 0
        If ComboBox1.Items.Count = 0 Then Index = -1
        If ComboBox1.SelectedIndex = -1 Then ComboBox1.Text = ""
        ComboBox1.SelectedIndex = Index
    End Sub
    ''' <summary>
    ''' Creates a key wrapped in angle brackets, with any brackets the user typed removed. A
    ''' cancelled type choice falls back to text. Only type 1 asks for the default as free text; the
    ''' other types use the number dialog.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        If ListBox1.SelectedIndex = -1 Then Exit Sub
        Dim NewKey As String = InputBox("Keyを入力してください(^^)/", "新しいKey", "")
        NewKey = Replace(NewKey, "<", "")
        NewKey = Replace(NewKey, ">", "")
        If Trim(NewKey) = "" Then Exit Sub
        NewKey = "<" & NewKey & ">"
        Dim Quest As String = InputBox(NewKey & "の入力文をセットしてください", "入力文", NewKey & "をセットしてください")
        Dim FS As New FormSelect
        Dim TypeArr() As String = {"NC数値", "文字列", "0", "00", "000", "0000"}
        With FS
            .Text = "出力形式を選択してください"
            .StartPosition = FormStartPosition.CenterScreen
        End With
        Dim VT As Integer = FS.ReturnIndexPosAnc(TypeArr, -1)
        If VT = -1 Then VT = 1
        Dim IniVar As String = ""
        If VT = 1 Then
            IniVar = InputBox(NewKey & "の既定値をセットしてください", "既定値", "")
        Else
            IniVar = NumInput(NewKey & "の既定値をセットしてください", "0")
        End If
        If KeyList Is Nothing Then
            KeyList = New List(Of String)
            QuestList = New List(Of String)
            IniVarList = New List(Of String)
            VarTypeList = New List(Of Integer)
            CrtVarList = New List(Of String)
        End If
        KeyList.Add(NewKey)
        QuestList.Add(Quest)
        IniVarList.Add(IniVar)
        CrtVarList.Add(IniVar)
        ComboBox1.Items.Add(NewKey)
        VarTypeList.Add(VT)
        ComboBox1.SelectedItem = NewKey
    End Sub
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        RemoveKey(ComboBox1.Text)
    End Sub
    ''' <summary>
    ''' A cleared key name also clears the prompt, default, value and type fields.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(sender As Object, e As EventArgs) Handles ComboBox1.TextChanged
        If ComboBox1.Text = "" Then
            TextBox3.Clear()
            TextBox4.Clear()
            TextBox5.Clear()
            ListBox4.SelectedIndex = -1
        End If
    End Sub
    ''' <summary>
    ''' Writes the key lists back in the file's definition format: one "? prompt\default\key\type"
    ''' line per key, such as "? Feed\100\&lt;F&gt;\NumNC". ListBox1_SelectedIndexChanged can read
    ''' this format again.
    ''' </summary>
    Private Function GetCompStr() As String
        If KeyList Is Nothing Then
            Return ""
        ElseIf KeyList.Count = 0 Then
            Return ""
        Else
            Dim Lines As New List(Of String)
            For i = 0 To KeyList.Count - 1
                Dim S As String = "? " & QuestList(i) & "\"
                S = S & IniVarList(i) & "\" & KeyList(i) & "\"
                Select Case VarTypeList(i)
                    Case 0
                        S &= "NumNC"
                    Case 1
                        S &= "String"
                    Case 2
                        S &= "0"
                    Case 3
                        S &= "00"
                    Case 4
                        S &= "000"
                    Case 5
                        S &= "0000"
                End Select
                Lines.Add(S)
            Next
            Return Join(Lines.ToArray, vbCrLf)
        End If
    End Function
    ''' <summary>
    ''' Saves the editors as a new template file next to the last file of the current kind, under a
    ''' new title.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        If RichTextBox1.Text = "" Then Exit Sub
        Dim Dat As String = ""
        ' Path templates are the body followed by the definition lines. A section-break text that
        ' is neither empty nor the built-in one is added as the \\\\Section\\\\Delimiter section.
        If TgrCustomEdit = 2 Then
            Dat = Replace(RichTextBox1.Text, vbLf, vbCrLf)
            Dat = Dat & vbCrLf & GetCompStr()
            Dat = Replace(Dat, " _ ", vbTab)
            Dim Dlm As String = Replace(RichTextBox3.Text, " _ ", vbTab)
            Dim DefDlm As String = Replace(My.Resources.SectionBreak, "\n", vbLf)
            If Dlm <> "" And Dlm <> DefDlm Then
                Dat &= vbCrLf & "\\\\Section\\\\Delimiter" & vbCrLf
                Dat &= Replace(Dlm, vbLf, vbCrLf)
            End If
        Else
            ' Repeat and point templates are header, body, footer and definitions, each separated
            ' by a "\" line.
            Dat = Join({RichTextBox2.Text, RichTextBox1.Text, RichTextBox3.Text}, vbLf & "\" & vbLf)
            Dat = Replace(Dat, vbLf, vbCrLf)
            Dat = Dat & vbCrLf & "\" & vbCrLf & GetCompStr()
            Dat = Replace(Dat, " _ ", vbTab)
        End If
        Dim Title As String = InputBox("表題をセットしてください ･ω･", "表題入力", CStr(ListBox1.SelectedItem))
        If Trim(Title) = "" Then Exit Sub
        Dim TgtList As List(Of String) = PathList
        If TgrCustomEdit = 1 Then TgtList = RepList
        If TgrCustomEdit = 3 Then TgtList = PointList
        Dim FP As String = TgtList(TgtList.Count - 1)
        FP = System.IO.Path.GetFileName(FP)
        ' The new number comes from the last listed file: Val reads its leading digits, adds 1 and
        ' rounds up to an even number. "05_x.dat" and "04_x.dat" both give 6, so the file is saved
        ' as "06_Title.Dat".
        Dim No As Integer = CInt(Val(FP) + 1)
        If No Mod 2 = 1 Then No += 1
        FP = System.IO.Path.GetDirectoryName(TgtList(TgtList.Count - 1)) & "\" & No.ToString("00") & "_" & Title & ".Dat"
        Do While System.IO.File.Exists(FP)
            No += 1
            FP = System.IO.Path.GetDirectoryName(TgtList(TgtList.Count - 1)) & "\" & No.ToString("00") & Title & ".Dat"
        Loop
        System.IO.File.WriteAllText(FP, Dat)
        ' The new path and title are added to the end of both lists, keeping their indexes in
        ' step.
        TgtList.Add(FP)
        ListBox1.Items.Add(Title)
        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
    End Sub
    ''' <summary>
    ''' Overwrites the file shown in TextBox7 with the editors' content, in the same layout as
    ''' Button14. The confirmation defaults to No.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If ListBox1.SelectedIndex = -1 Then Exit Sub
        Dim Dat As String = ""
        If TgrCustomEdit = 2 Then
            Dat = Replace(RichTextBox1.Text, vbLf, vbCrLf)
            Dat = Dat & vbCrLf & GetCompStr()
            Dat = Replace(Dat, " _ ", vbTab)
            Dim Dlm As String = Replace(RichTextBox3.Text, " _ ", vbTab)
            Dim DefDlm As String = Replace(My.Resources.SectionBreak, "\n", vbLf)
            If Dlm <> "" And Dlm <> DefDlm Then
                Dat &= vbCrLf & "\\\\Section\\\\Delimiter" & vbCrLf
                Dat &= Replace(Dlm, vbLf, vbCrLf)
            End If
        Else
            Dat = Join({RichTextBox2.Text, RichTextBox1.Text, RichTextBox3.Text}, vbLf & "\" & vbLf)
            Dat = Replace(Dat, vbLf, vbCrLf)
            Dat = Dat & vbCrLf & "\" & vbCrLf & GetCompStr()
            Dat = Replace(Dat, " _ ", vbTab)
        End If
        If MsgBox("ファイルを更新します" & vbCrLf & "よろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "確認") = MsgBoxResult.No Then Exit Sub
        System.IO.File.WriteAllText(TextBox7.Text, Dat)
    End Sub
    ''' <summary>
    ''' Saves as a new file in the current kind's folder. The number is one above the highest
    ''' leading number in the sorted listing, rounded up to even, and an empty folder gives 00.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim Dat As String = ""
        If TgrCustomEdit = 2 Then
            Dat = Replace(RichTextBox1.Text, vbLf, vbCrLf)
            Dat = Dat & vbCrLf & GetCompStr()
            Dat = Replace(Dat, " _ ", vbTab)
            Dim Dlm As String = Replace(RichTextBox3.Text, " _ ", vbTab)
            Dim DefDlm As String = Replace(My.Resources.SectionBreak, "\n", vbLf)
            If Dlm <> "" And Dlm <> DefDlm Then
                Dat &= vbCrLf & "\\\\Section\\\\Delimiter" & vbCrLf
                Dat &= Replace(Dlm, vbLf, vbCrLf)
            End If
        Else
            Dat = Join({RichTextBox2.Text, RichTextBox1.Text, RichTextBox3.Text}, vbLf & "\" & vbLf)
            Dat = Replace(Dat, vbLf, vbCrLf)
            Dat = Dat & vbCrLf & "\" & vbCrLf & GetCompStr()
            Dat = Replace(Dat, " _ ", vbTab)
        End If
        Dim Title As String = Trim(InputBox("表題をセットしてください ･ω･", "表題入力", CStr(ListBox1.SelectedItem)))
        If Title = "" Then Exit Sub
        Dim CrtDir As String = "Path"
        If TgrCustomEdit = 1 Then CrtDir = "Path\Repeat"
        If TgrCustomEdit = 3 Then CrtDir = "Point"
        CrtDir = GetFullPath(CrtDir, "\Files\")
        Dim No As Integer = 0
        Dim FilesP() As String = System.IO.Directory.GetFiles(CrtDir, "*.dat")
        If FilesP.Count <> 0 Then
            Array.Sort(FilesP)
            No = CInt(Val(System.IO.Path.GetFileName(FilesP(UBound(FilesP)))) + 1)
            If No Mod 2 = 1 Then No += 1
        End If
        Dim FP As String = CrtDir & "\" & No.ToString("00") & "_" & Title & ".Dat"
        System.IO.File.WriteAllText(FP, Dat)
        Dim TgtList As List(Of String) = PathList
        If TgrCustomEdit = 1 Then TgtList = RepList
        If TgrCustomEdit = 3 Then TgtList = PointList
        TgtList.Add(FP)
        ListBox1.Items.Add(Title)
        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
    End Sub
    ''' <summary>
    ''' Deletes the selected template after confirmation, removing it from the path list, the disk
    ''' and ListBox1.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        If ListBox1.SelectedIndex = -1 Then Exit Sub
        Dim Title As String = CStr(ListBox1.SelectedItem)
        Dim FP As String = TextBox7.Text
        If MsgBox(Title & "を削除しようとしています" & vbCrLf & "実行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "確認") = MsgBoxResult.No Then Exit Sub
        Dim Index As Integer = ListBox1.SelectedIndex
        If TgrCustomEdit = 1 Then RepList.RemoveAt(Index)
        If TgrCustomEdit = 2 Then PathList.RemoveAt(Index)
        If TgrCustomEdit = 3 Then PointList.RemoveAt(Index)
        System.IO.File.Delete(FP)
        ListBox1.Items.RemoveAt(Index)
    End Sub
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        TgrOmit = Not TgrOmit
    End Sub
    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        TgrIndexSet = Not TgrIndexSet
    End Sub
    ''' <summary>
    ''' Switches Common.Geom.Crt to the system whose name is shown; the Closed handler restores the
    ''' original.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        For i = 0 To UBound(Common.Geom.Dimension)
            If Common.Geom.Dimension(i).Name = ComboBox2.Text Then
                Common.Geom.Crt = i
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renumbers the selected file. The entered value is formatted as two digits and, if it differs
    ''' numerically, replaces the old prefix. With the old prefix "04", "04_Drill.dat" becomes
    ''' "12_Drill.dat" when 12 is entered. The file is copied to the new name and the old one
    ''' deleted, and then the folder list is reloaded.
    ''' </summary>
    Private Sub TextBox2_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox2.MouseClick
        Dim NewID As String = Val(NumInput("インデックス値Set", TextBox2.Text)).ToString("00")
        If Val(NewID) = Val(TextBox2.Text) Then Exit Sub
        Dim FP As String = TextBox7.Text
        Dim CrtDir As String = System.IO.Path.GetDirectoryName(FP)
        Dim Fn As String = System.IO.Path.GetFileName(FP)
        Dim NewFP As String = CrtDir & "\" & NewID & Fn.Substring(Len(TextBox2.Text))
        System.IO.File.Copy(FP, NewFP)
        System.IO.File.Delete(FP)
        Select Case TgrCustomEdit
            Case 1
                LoadRepDir()
            Case 2
                LoadPathDir()
            Case 3
                LoadPointDir()
        End Select
        ' The setter ignores an unchanged value, so passing through another mode (1, or 2 from
        ' mode 1) forces the list to be rebuilt.
        Dim Index As Integer = TgrCustomEdit
        TgrCustomEdit = If(Index = 1, 2, 1)
        TgrCustomEdit = Index
        ' The renamed file is found by full path in the rebuilt list and selected, which loads it
        ' into the editors again.
        Dim TgtList As List(Of String) = RepList
        If TgrCustomEdit = 2 Then TgtList = PathList
        If TgrCustomEdit = 3 Then TgtList = PointList
        Index = TgtList.IndexOf(NewFP)
        If Index = -1 Then Exit Sub
        ListBox1.SelectedIndex = Index
        Me.ActiveControl = Nothing
    End Sub
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        ' Toggles the shared zero-omit flag and Button22's color together.
        TgrZeroOmit = Not TgrZeroOmit
    End Sub
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        ' Shows the legend of replacement keys, taken from the resources.
        MsgBox(My.Resources.凡例, MsgBoxStyle.OkOnly, "凡例")
    End Sub
    ''' <summary>
    ''' The open-file and open-folder menu appears only when a template path is shown.
    ''' </summary>
    Private Sub TextBox7_MouseClick(sender As Object, e As MouseEventArgs) Handles TextBox7.MouseClick
        If Not TextBox7.Text = "" Then
            ContextMenuStrip1.Show(Cursor.Position)
        End If
    End Sub
    Private Sub ファイルを開くToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ファイルを開くToolStripMenuItem.Click
        ' Where no program is registered for it (Linux), nothing opens.
        On Error Resume Next
        Dim FP As String = TextBox7.Text
        If FP = "" Then Exit Sub
        If System.IO.File.Exists(FP) Then
            Process.Start(FP)
        End If
    End Sub
    Private Sub フォルダを開くToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles フォルダを開くToolStripMenuItem.Click
        ' Where no program is registered for it (Linux), nothing opens.
        On Error Resume Next
        Dim FP As String = TextBox7.Text
        If FP = "" Then Exit Sub
        FP = System.IO.Path.GetDirectoryName(FP)
        If System.IO.Directory.Exists(FP) Then
            Process.Start(FP)
        End If
    End Sub
End Class
