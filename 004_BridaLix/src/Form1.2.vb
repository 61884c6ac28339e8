' Startup and window behaviour for the borderless main form. Standard_FormLoad builds a "Files"
' working folder beside the executable and fills the shared Common state in order: Config, cached
' settings, history, geometry, help captions, tool list and library list. The config object has to
' exist before any GetCnf or SilentSetCnf call. ConfigSet asks the user for the main output
' settings and writes each answer into Common.Config. The event handlers drag the form by its
' client area, load dropped files, and save config and history on close.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each prompt preselects the stored value, so pressing Enter keeps the current setting.
    ''' Standard_FormLoad calls this on first run, after the default config has been loaded.
    ''' </summary>
    Private Sub ConfigSet()
        Common.Config.SetValue("SaveExt", InputBox("NCデータを出力する拡張子を入力してください", "設定確認-拡張子", Common.GetCnf("SaveExt", "nc")))
        ' An InputBox that is cancelled returns an empty string, so a blank or whitespace-only
        ' answer falls back to "nc".
        If Trim(Common.GetCnf("SaveExt", "")) = "" Then Common.Config.SetValue("SaveExt", "nc")

        ' Yes is the default button only when the stored value is "on" in any letter case; any
        ' other value makes No the default. For example, ModalOmit "ON" gives DefaultButton1.
        Dim Defaults As MsgBoxStyle = IIf(LCase(Common.GetCnf("ModalOmit", "OFF")) = "on", MsgBoxStyle.DefaultButton1, MsgBoxStyle.DefaultButton2)
        If MsgBox("NCデータにおいて省略可能なコードを省略しますか？", MsgBoxStyle.YesNo Or Defaults, "設定確認") = MsgBoxResult.Yes Then
            Common.Config.SetValue("ModalOmit", "ON")
        Else
            Common.Config.SetValue("ModalOmit", "OFF")
        End If

        Defaults = IIf(LCase(Common.GetCnf("ZeroOmit", "OFF")) = "on", MsgBoxStyle.DefaultButton1, MsgBoxStyle.DefaultButton2)
        If MsgBox("NCデータにおいて省略可能な「0」を省略しますか？", MsgBoxStyle.YesNo Or Defaults, "設定確認") = MsgBoxResult.Yes Then
            Common.Config.SetValue("ZeroOmit", "ON")
        Else
            Common.Config.SetValue("ZeroOmit", "OFF")
        End If

        Defaults = IIf(LCase(Common.GetCnf("SetFileName", "OFF")) = "on", MsgBoxStyle.DefaultButton1, MsgBoxStyle.DefaultButton2)
        ' The test checks for No rather than Yes, but a YesNo box can only return one of the two,
        ' so Yes stores ON, the same as the prompts above.
        If MsgBox("NCデータ保存毎にファイル名を設定しますか？", MsgBoxStyle.YesNo Or Defaults, "設定確認") = MsgBoxResult.No Then
            Common.Config.SetValue("SetFileName", "OFF")
        Else
            Common.Config.SetValue("SetFileName", "ON")
        End If

        Dim SelForm As New FormSelect
        SelForm.Text = "改行コードを選択してください_____使用する機器に合わせてください(通常はCrLf)"
        SelForm.Width = 500
        SelForm.StartPosition = FormStartPosition.CenterScreen
        ' The current setting picks the preselected row: 0 when EOL is "crlf" in any case, 1
        ' otherwise. If the returned index is neither 0 nor 1, neither assignment runs and the
        ' stored value is kept.
        Dim EOL As Integer = SelForm.ReturnIndexPosAnc({"CrLf", "Lf"}, IIf(LCase(Common.GetCnf("EOL", "CrLf")) = "crlf", 0, 1))
        If EOL = 0 Then Common.Config.SetValue("EOL", "CrLf")
        If EOL = 1 Then Common.Config.SetValue("EOL", "Lf")

        SelForm.Text = "出力時の文字コードを選択してください_____使用する機器に合わせてください(通常はshift-jis)"
        Dim SCode As Integer = SelForm.ReturnIndexPosAnc({"Shift_Jis", "UTF-8"}, IIf(LCase(Common.GetCnf("SaveCode", "Shift_Jis")) = "shift_jis", 0, 1))
        If SCode = 0 Then Common.Config.SetValue("SaveCode", "Shift_Jis")
        If SCode = 1 Then Common.Config.SetValue("SaveCode", "UTF-8")

        ' The same selection form served both questions; only its caption changed between them.
        SelForm = Nothing
    End Sub

    ''' <summary>
    ''' Each step depends on the ones before it: Dir must be known before any file is touched, and
    ''' Common.Config must exist before any setting is read.
    ''' </summary>
    Private Sub Standard_FormLoad()
        'フォーム位置設定等の初期化処理を記述します'
        TgrDebug = False :ButtonClose.TabStop = False : ButtonMin.TabStop = False


        Label1.Text = Application.ProductName
        Label4.Text = "Ver " & Application.ProductVersion
        ' Right-aligns the version label 10 px from the form's right edge.
        Label4.Left = Me.Width - (Label4.Width + 10)

        Dim Exe As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' When the working folder is missing, running from a drive root is refused, then the user
        ' must confirm before the folder is created. End terminates the whole application.
        Dim Dir As String = IO.Path.GetDirectoryName(Exe) & "\Files" : If IO.Directory.Exists(Dir) = False Then
            ' For example, an executable at C:\app.exe has the directory "C:\", which equals the
            ' path root "C:\", so the program exits.
            Dim Drv As String = IO.Path.GetPathRoot(System.Reflection.Assembly.GetExecutingAssembly().Location) : If IO.Path.GetDirectoryName(Exe) = Drv Then MsgBox("ルートディレクトリからの実行はできません('Д')" & vbCrLf & "フォルダに入れて実行してください") : End
            If MsgBox("作業フォルダを作成します", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.No Then End
            IO.Directory.CreateDirectory(Dir)
            ' Reads each desktop shortcut through WScript.Shell and stops at the first one whose
            ' target path equals this executable.
            Dim LnkFiles As String() = System.IO.Directory.GetFiles(System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory), "*.lnk") '検索
            Dim WSObj = CreateObject("WScript.Shell") : Dim DetectedSK As Boolean = False
            If LnkFiles.Length <> 0 Then
                For n As Integer = 0 To UBound(LnkFiles)
                    If WSObj.CreateShortcut(LnkFiles(n)).TargetPath = Exe Then DetectedSK = True
                    If DetectedSK = True Then Exit For
                Next
            End If
        End If

        ' On first run, when Config.ini is absent, a shortcut is created, the built-in default
        ' config is loaded and the settings prompts are offered. The target file path is assigned
        ' only after that.
        Common.Config = New FormConfig
        Dim CnfFile As String = Dir & "\Config.ini" : If IO.File.Exists(CnfFile) = False Then
            CreateShortCut()
            Common.Config.SetData(My.Resources.DefaultConfig)
            If MsgBox("主要な設定項目を確認しますか？", MsgBoxStyle.YesNo, "項目確認") = MsgBoxResult.Yes Then ConfigSet()
        End If
        Common.Config.TgtFilePath = CnfFile

        ' The legacy key OutputNCD is renamed before the VendorMode line below runs, so an
        ' existing value carries over under the new name.
        If Common.Config.GetKeyIndex("OutputNCD") <> -1 Then Common.Config.RenameKey("OutputNCD", "VendorMode")

        Common.SilentSetCnf("VendorMode", "Clip")
        Common.SilentSetCnf("InfoTime", "1.6")
        Common.SilentSetCnf("StockDataSplit", "\n\n\n[DataCaption]\n")
        Common.SilentSetCnf("CircleDrawRange", "20")
        Common.SilentSetCnf("AntiAlias", "OFF")
        Common.SilentSetCnf("OutPutMode", "0")
        Common.SilentSetCnf("SetStockTitle", "OFF")
        Common.SilentSetCnf("HideEditConsole", "OFF")
        Common.SilentSetCnf("ExcludeProcess", "")
        Common.SilentSetCnf("LastSend", "")
        Common.SilentSetCnf("Export", "")

        Common.MyHistory = New ClsHistory : Common.MyHistory.TargetFile = Dir & "\History.dat" '履歴管理インスタンス生成
        ' The history button is shown only when the history file holds at least one entry.
        If Common.MyHistory.Count <= 0 Then Button6.Visible = False

        ' Writes the built-in default geometry, then polls every 100 ms until the file is visible
        ' before the Geometry instance is given its path.
        If IO.File.Exists(Dir & "\Geometry.dat") = False Then
            IO.File.WriteAllText(Dir & "\Geometry.dat", My.Resources.DefaultGeometry)
            While IO.File.Exists(Dir & "\Geometry.dat") = False : Threading.Thread.Sleep(100) : End While
        End If
        Common.Geom = New Geometry : Common.Geom.FilePath = Dir & "\Geometry.dat" '画面位置設定インスタンス生成

        Dim HelpTarget As String = Dir & "\Help.dat"
        Common.HelpCaption = New List(Of String) : Common.HelpIndex = New List(Of Integer) : Common.HelpString = ""
        If IO.File.Exists(HelpTarget) = True Then Common.HelpString = IO.File.ReadAllText(HelpTarget)
        ' CRLF must be replaced before lone CR. In the reverse order, each CRLF would become two
        ' LFs and add a blank line, shifting every line index.
        Common.HelpString = Replace(Common.HelpString, vbCrLf, Chr(10))
        Common.HelpString = Replace(Common.HelpString, vbCr, Chr(10))
        If Common.HelpString <> "" Then
            ' A caption is any non-empty line whose first character is not a space, hyphen, tab,
            ' bullet, full-width space or 【. HelpIndex keeps its 0-based line number alongside.
            ' For example, "Intro\n  detail\nSetup" gives captions Intro (0) and Setup (2).
            Dim HLine As String() = Split(Common.HelpString, Chr(10)) : Dim NonCaptionHeads As New List(Of String)({" ", "-", vbTab, "・", "　", "【"})
            For n As Integer = 0 To UBound(HLine)
                Dim StringChk As String = HLine(n) : If StringChk <> "" Then
                    If NonCaptionHeads.IndexOf(StringChk.Substring(0, 1)) = -1 Then Common.HelpCaption.Add(StringChk) : Common.HelpIndex.Add(n)
                End If
            Next
        End If
        ' The help button is hidden when no caption was found, including when Help.dat is absent.
        If Common.HelpCaption.Count = 0 Then Button8.Visible = False

        Label1.Text = My.Application.Info.AssemblyName
        ' The window title always stays the assembly name. A Title key replaces only the header
        ' label, and only when its value is non-empty.
        Me.Text = My.Application.Info.AssemblyName : If Common.Config.SearchIndex("Title") <> -1 Then
            Dim Caption As String = Common.GetCnf("Title", "BridaLix") : If Caption <> "" Then Label1.Text = Caption
        End If

        ContextMenuStrip1.Items.Add("更新 : " & File.GetLastWriteTime(Exe)) '実行ファイルの更新日をコンテキストメニュー内に登録

        ' Val reads the leading number and gives 0 for text with no number in front, so a
        ' malformed ErrorRange becomes 0.
        Common.ErrRng = Val(Common.GetCnf("ErrorRange", "0.001"))
        Common.TgrOmit = LCase(Common.GetCnf("ZeroOmit", "OFF")) = "on"
        Common.DlmLen = Val(Common.GetCnf("桁数", "11"))
        Common.AutoSaveCnf = LCase(Common.GetCnf("設定自動更新", "ON")) = "on"
        AllowDrop = True
        StartPosition = FormStartPosition.Manual
        ' Places the main form in the keypad cell named by TenKeyAnc, shifted by the Diff_X and
        ' Diff_Y offsets.
        TenKeyMove(Common.GetCnf("TenKeyAnc", ""), Me, Common.GetCnf("Diff_X", ""), Common.GetCnf("Diff_Y", ""))

        _toolTip = New ToolTip : With _toolTip
            .InitialDelay = 100
            .SetToolTip(Button9, Join({"ファイルをロードします"}, vbCrLf))
            .SetToolTip(Button2, Join({"ベンダデータをクリップするモードです", "データはクリップボードにコピーされます"}, vbCrLf))
            .SetToolTip(Button5, Join({"ベンダデータをファイル保存するモードです", "データはファイルに出力されます"}, vbCrLf))
            .SetToolTip(Button6, Join({"今までに開かれたCADファイルの一覧です", "クリックするとCADファイルがロードされます"}, vbCrLf))
            .SetToolTip(Button7, Join({"座標群,図形ツールの一覧です", "図形、座標が生成されます"}, vbCrLf))
            .SetToolTip(Me, "CADファイルを読み込むにはファイルをドラッグしてください ('ω')ノ")
            .SetToolTip(Button1, Join({"直近のデータ編集時の状態を復元します"}, vbCrLf))
            .SetToolTip(Button10, "保守メニュー")
            .SetToolTip(Button4, Join({"ガイドを表示して操作します"}, vbCrLf))
            .SetToolTip(Button8, Join({"選択リストにヘルプ一覧を表示します"}, vbCrLf))
        End With

        Button1.Enabled = False
        ' Restore stays disabled unless LastXac.xac exists and its Path entry names a file that
        ' still exists.
        Dim XacFile As String = Dir & "\LastXac.xac" : If File.Exists(XacFile) = True Then
            SplXac(File.ReadAllText(XacFile))
            Dim Dict As Dictionary(Of String, String) = DictXac(File.ReadAllText(XacFile)) : If Dict.ContainsKey("Path") = True AndAlso File.Exists(Dict("Path")) = True Then Button1.Enabled = True
        End If

        ' ToolDir is resolved under the Files folder. Tool files are sorted by path, and .xac and
        ' .ini files are excluded in any letter case. The tools button is disabled when none
        ' remain.
        PicTool = New List(Of String) : Dim ToolDir As String = Common.GetCnf("ToolDir", "Tools") : ToolDir = GetFullPath(ToolDir, "\Files\")
        If Directory.Exists(ToolDir) = True Then
            Dim Ary As String() = Directory.GetFiles(ToolDir, "*.*") : Array.Sort(Ary)
            For Each FilePath As String In Ary
                If LCase(Path.GetExtension(FilePath)) <> ".xac" AndAlso LCase(Path.GetExtension(FilePath)) <> ".ini" Then PicTool.Add(FilePath)
            Next
        End If
        Button7.Enabled = True : If PicTool.Count = 0 Then Button7.Enabled = False

        ' The three vendor buttons stay hidden unless the library folder holds at least one .Asm
        ' file.
        Button5.Visible = False : Button2.Visible = False : Button11.Visible = False : Dim LibDir As String = Common.GetCnf("LibraryDir", "Library")
        If LibDir <> "" Then
            LibDir = GetFullPath(LibDir, "\Files\")
            If Directory.Exists(LibDir) = True Then
                Dim Filess As String() = IO.Directory.GetFiles(LibDir, "*.Asm")
                Dim FindCnt As Integer = Filess.Count
                If FindCnt <> 0 Then
                    Button5.Visible = True : Button2.Visible = True : Button11.Visible = True
                    ' DatVend and DatCapt are filled in the same sorted order, so index i in both
                    ' refers to the same .Asm file: its content and its cleaned file name.
                    Array.Sort(Filess) : DatVend = New List(Of String) : DatCapt = New List(Of String)
                    For Each FilePa As String In Filess
                        DatVend.Add(File.ReadAllText(FilePa))
                        Dim Caption As String = IO.Path.GetFileName(FilePa)
                        RefFileNameClean(Caption)
                        DatCapt.Add(Caption)
                    Next

                    ' Add-ons are searched only when a library exists. Matching *Xac.exe files in
                    ' all subfolders are sorted. When none match, ToolsAddOn is left as it was.
                    Dim AddOnDir As String = GetFullPath("AddOn", "\Files\")
                    If Directory.Exists(AddOnDir) = True AndAlso Directory.EnumerateFileSystemEntries(AddOnDir).Any = True Then
                        Dim AddOnFiles As String() = Directory.GetFiles(AddOnDir, "*Xac.exe", SearchOption.AllDirectories)
                        If AddOnFiles.Count <> 0 Then ToolsAddOn = AddOnFiles.ToList : ToolsAddOn.Sort()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The process list is refreshed on each activation and again whenever the mouse enters
    ''' ListBox1.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        RefreshProcess()
    End Sub

    Private Sub ListBox1_MouseEnter(sender As Object, e As EventArgs) Handles ListBox1.MouseEnter
        RefreshProcess()
    End Sub

    ''' <summary>
    ''' The custom caption buttons sit 1 px from the top, with Close at the right edge and Minimize
    ''' directly to its left.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ButtonClose.Top = 1 : ButtonMin.Top = 1
        ButtonClose.Left = Me.Width - (ButtonClose.Width + 1) : ButtonMin.Left = ButtonClose.Left - (ButtonMin.Width + 1)
    End Sub

    ''' <summary>
    ''' When EnhanceNCD is set, TgrMode 0, 3 and 6 are stored as VendorMode Save, Clip and Export;
    ''' other modes leave it unchanged. This happens before DataSaveing so the saved file includes
    ''' it.
    ''' </summary>
    Private Sub Form1_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        If EnhanceNCD = True Then
            Select Case TgrMode
                Case 0 : Common.Config.AddData("VendorMode", "Save", "")
                Case 3 : Common.Config.AddData("VendorMode", "Clip", "")
                Case 6 : Common.Config.AddData("VendorMode", "Export", "")
            End Select
        End If
        Common.Config.DataSaveing()
        Common.MyHistory.SaveHistory()

        If MenuConsole IsNot Nothing Then MenuConsole.Close()
    End Sub

    ''' <summary>
    ''' The grab point is stored relative to the form, so MouseMove can keep the cursor over that
    ''' same spot.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            _anchorX = e.X
            _anchorY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' e.X is measured against the form's current position, so the offset from the anchor equals
    ''' the cursor's travel. For example, anchor (50,20) and cursor (58,23) move the form by (8,3).
    ''' ProcSelect follows, docked to the form's right edge.
    ''' </summary>
    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = MouseButtons.Left Then
            Dim MoveX As Integer = e.X - _anchorX
            Dim MoveY As Integer = e.Y - _anchorY
            Me.Left = Me.Left + MoveX
            Me.Top = Me.Top + MoveY
            If ProcSelect IsNot Nothing Then ProcSelect.Top = Me.Top : ProcSelect.Left = Me.Left + Me.Width
        End If
    End Sub

    Private Sub ButtonMin_Click(sender As Object, e As EventArgs) Handles ButtonMin.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' File lists and plain text are accepted as a copy; anything else shows the no-drop cursor.
    ''' </summary>
    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(GetType(System.String)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Each dropped path that exists as a file is passed to SetFile with False. Folders are
    ''' skipped.
    ''' </summary>
    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If (e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop)) Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
            For index As Integer = 0 To UBound(files)
                If Directory.Exists(files(index)) = False Then If (File.Exists(files(index))) Then SetFile(files(index), False)
            Next
            'ドロップ処理'
        ElseIf e.Data.GetDataPresent(GetType(String)) Then
            Dim str As String = CType(e.Data.GetData(GetType(String)), String)
            If str <> "" Then
                'ドロップ処理'
            End If
        End If
    End Sub

    ''' <summary>
    ''' Positions a form in a numeric keypad grid: 7-9 top, 4-6 middle, 1-3 bottom, and 1/4/7 left,
    ''' 2/5/8 centre, 3/6/9 right. Only the primary screen's working area is used. DiffY moves down
    ''' for the top row and up for the other rows; DiffX always moves right. For example, a
    ''' 1920x1040 area, a 400x300 form, place 3 and offsets of 10 give Top 730 and Left 1530. A
    ''' value outside 1-9 leaves the position unchanged.
    ''' </summary>
    Public Sub TenKeyMove(VarPlace As Integer, Target As Form, Optional DiffX As Long = 0, Optional DiffY As Long = 0)
        Target.StartPosition = FormStartPosition.Manual
        Dim FormH, CenterY, BottomY, FormW, CenterX, RightX As Long
        Dim ScreenH As Long = Screen.PrimaryScreen.WorkingArea.Height
        FormH = Target.Height
        CenterY = CLng((ScreenH - FormH) * 0.5)
        BottomY = ScreenH - FormH
        Dim ScreenW As Long = Screen.PrimaryScreen.WorkingArea.Width
        FormW = Target.Width
        CenterX = CLng((ScreenW - FormW) * 0.5)
        RightX = ScreenW - FormW
        With Target
            Select Case VarPlace
                Case 7, 8, 9 : .Top = CInt(0 + DiffY)
                Case 4, 5, 6 : .Top = CInt(CenterY - DiffY)
                Case 1, 2, 3 : .Top = CInt(BottomY - DiffY)
            End Select
            Select Case VarPlace
                Case 1, 4, 7 : .Left = CInt(0 + DiffX)
                Case 2, 5, 8 : .Left = CInt(CenterX + DiffX)
                Case 3, 6, 9 : .Left = CInt(RightX + DiffX)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Setting this updates both the window title and the header label, and moves the label back to
    ''' its left margin.
    ''' </summary>
    Public Property MyCaption As String
        Get
            Return Text
        End Get
        Set(value As String)
            Text = value
            Label1.Text = value
            Label1.Left = 10
        End Set
    End Property

End Class
