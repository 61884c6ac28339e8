' Turns the shared picked-point lists (PickPnt, IncH, IncV, PathCode, PathCodeSelect, ExtPathCode)
' into text output and routes it. PathData and PointData fill a user-chosen .dat template with
' tags and prompted values. Button8 and Button7 then send the result by the TgrOutPut mode to a
' file (SaveNCD), the clipboard, the in-memory stock or the FormExport window. Stocked entries
' collect in StockTitle/StockData and are written as one file when the form closes, together with
' a LastXac.xac snapshot. Load applies the stored OutPutMode while ChkIni is still False, so the
' mode is always set at start without a popup.
Imports System.ComponentModel
Imports System.Text
Public Class FormMenu
    ''' <summary>
    ''' Win32 lookup of the program associated with a file; only FindExecutableFile calls it, and
    ''' that wrapper turns failures into an empty string.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="FindExecutable")>
    Private Shared Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As StringBuilder) As Integer
    End Function

    ''' <summary>
    ''' Created in Load; the TgrOutPut setter rewrites the Button8/Button7 tips through it, so Load
    ''' must run before the mode is first set.
    ''' </summary>
    Private TT As ToolTip

    ''' <summary>
    ''' Tooltips are set first because the TgrOutPut assignment below calls TT.SetToolTip and would
    ''' fail on a Nothing TT.
    ''' </summary>
    Private Sub FormMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TT = New ToolTip
        TT.InitialDelay = 100
        TT.SetToolTip(Button5, "CADファイルを編集します" & vbCrLf & "編集後は必ず上書き保存してください")
        TT.SetToolTip(Button10, "元に戻します")
        TT.SetToolTip(Button11, "ツールを起動します" & vbCrLf & "データはメモリされます")
        TT.SetToolTip(Button8, "ツールパスを生成します" & vbCrLf & "左クリックで保存します" & vbCrLf & "右クリックでクリップボードにコピーされます")
        TT.SetToolTip(Button7, "ポイントデータを生成します" & vbCrLf & "左クリックで保存します" & vbCrLf & "右クリックでクリップボードにコピーされます")
        TT.SetToolTip(Button6, "作業状態をファイルで保存します")
        TT.SetToolTip(Button14, "データの出力形式を変更します")
        TT.SetToolTip(TextBox1, "現在のデータ出力形式です")
        TT.SetToolTip(Button1, "出力テンプレートを編集して出力します")

        ' One-time migration: when StockDataNameing has no entry, it takes its ON/OFF value from
        ' the older SetFileName switch, so the stock-file dialog follows the existing save-dialog
        ' preference.
        If Config.SearchIndex("StockDataNameing") = -1 Then
            If LCase(GetCnf("SetFileName", "")) = "on" Then
                SilentSetCnf("StockDataNameing", "ON")
            Else
                SilentSetCnf("StockDataNameing", "OFF")
            End If
        End If

        ' ChkIni is still False here, so the setter neither skips an unchanged value nor shows the
        ' mode message. The menu check, tooltips, TextBox1 and the Export window are therefore
        ' always brought in line with the saved mode.
        TgrOutPut = CInt(Val(GetCnf("OutPutMode", "0")))

        ' From now on, mode changes show an info popup, and choosing the mode that is already
        ' active does nothing (except Stock, which opens the stock list).
        ChkIni = True


    End Sub

    ''' <summary>
    ''' False only while Load runs; the TgrOutPut setter reads it to tell the initial restore apart
    ''' from user changes.
    ''' </summary>
    Private ChkIni As Boolean
    ''' <summary>
    ''' Exists only while the mode is 4. The setter creates it on entering mode 4 and disposes it on
    ''' leaving, and MouseEnter/VisibleChanged keep it next to this form.
    ''' </summary>
    Private Export As FormExport

    ''' <summary>
    ''' Joins a list through the array form of Join, e.g. {"a","b"} with "/" gives "a/b".
    ''' </summary>
    Private Function L_Join(Var As List(Of String), Dlm As String) As String
        Return Join(Var.ToArray, Dlm)
    End Function

    ''' <summary>
    ''' Builds Xac text with one tab-separated line per point: X and Y minus GetOffSetXY, each
    ''' tagged "i" or "a" from IncH/IncV, then the path-code choices, then the extra code. Returns
    ''' "" when there are no points, so callers can treat "" as nothing to save.
    ''' </summary>
    Private Function GetXac() As String
        If PickPnt Is Nothing Then Return ""
        If PickPnt.Count = 0 Then Return ""

        Dim L As New List(Of String)
        ' The parallel lists IncH, IncV, PathCode, PathCodeSelect and ExtPathCode are indexed with
        ' the same IND, so each must have at least as many entries as PickPnt.
        For IND As Integer = 0 To UBound(PickPnt.ToArray)
            ' Example: point X 105 with offset X 5 and IncH True gives "100i"; with IncH False it
            ' gives "100a".
            Dim C_X As String = PickPnt(IND).X - GetOffSetXY.X & IIf(IncH(IND), "i", "a")
            Dim C_Y As String = PickPnt(IND).Y - GetOffSetXY.Y & IIf(IncV(IND), "i", "a")
            ' PathCode holds the candidate codes as one tab-separated string, and PathCodeSelect
            ' is the index of the chosen one.
            Dim CstrArr As List(Of String) = Split(PathCode(IND), vbTab).ToList
            ' The chosen code is moved to the front, so "G00<tab>G01<tab>G02" with selection 2
            ' becomes "G02/G00/G01". Remove drops the first equal entry, so duplicates keep their
            ' count.
            Dim W As String = CstrArr(PathCodeSelect(IND))
            CstrArr.Remove(W)
            CstrArr.Insert(0, W)
            ' Line layout: X, Y, codes joined by "/", extra code, all separated by tabs.
            L.Add(Join({C_X, C_Y, L_Join(CstrArr, "/"), ExtPathCode(IND)}, vbTab))
        Next
        Return L_Join(L, vbCrLf)
    End Function

    ''' <summary>
    ''' Same layout as GetXac but with raw coordinates and no offset subtracted. It is paired with a
    ''' header that records the offset on its own "Offset=" line.
    ''' </summary>
    Private Function GetProtXac() As String
        If PickPnt Is Nothing Then Return ""
        If PickPnt.Count = 0 Then Return ""

        Dim L As New List(Of String)
        For IND As Integer = 0 To UBound(PickPnt.ToArray)
            ' Raw coordinate, so a reader of the file must apply the Offset header itself.
            Dim C_X As String = PickPnt(IND).X & IIf(IncH(IND), "i", "a")
            Dim C_Y As String = PickPnt(IND).Y & IIf(IncV(IND), "i", "a")
            Dim CstrArr As List(Of String) = Split(PathCode(IND), vbTab).ToList
            Dim W As String = CstrArr(PathCodeSelect(IND))
            CstrArr.Remove(W)
            CstrArr.Insert(0, W)
            L.Add(Join({C_X, C_Y, L_Join(CstrArr, "/"), ExtPathCode(IND)}, vbTab))
        Next
        Return L_Join(L, vbCrLf)
    End Function

    ''' <summary>
    ''' On close: writes a LastXac.xac snapshot next to the executable, then, when anything was
    ''' stocked, writes all stock entries to one NC file and opens it or reports it. All of it is
    ''' compiled only when CONF_OFF is 0.
    ''' </summary>
    Private Sub FormMenu_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

#If CONF_OFF = 0 Then
        ' The snapshot is written only when there are points; its header matches the "Location &
        ' Xac" format produced by SaveXac.
        Dim GetXacStr As String = GetProtXac()
        If GetXacStr <> "" Then
            ' Header lines: Path= background file, Offset=X/Y, then a [Data] line followed by the
            ' raw point lines.
            Dim ExecPathINI As String = "Path=" & BackGroundFilePath
            ExecPathINI &= vbCrLf & "Offset=" & GetOffSet()(0) & "/" & GetOffSet()(1)
            ExecPathINI &= vbCrLf & "[Data]" & vbCrLf
            System.IO.File.WriteAllText(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\Files" & "\LastXac" & ".xac", ExecPathINI & GetXacStr)
        End If
        ' Stock output runs only when at least one entry was stocked; StockTitle and StockData are
        ' added to in pairs, so their counts match.
        If Not StockTitle Is Nothing Then
            If Not StockTitle.Count = 0 Then
                ' A single entry is written as it is, without a caption section.
                Dim NewNc As String = StockData(0)
                ' With several entries, each is preceded by the StockDataSplit template, with "\n"
                ' turned into CRLF and [DataCaption] replaced by the entry title in full-width
                ' form. Example with the default template: three blank lines, the title, then the
                ' data.
                If Not StockData.Count = 1 Then
                    NewNc = ""
                    Dim SectionStr As String = Replace(GetCnf("StockDataSplit", "\n\n\n[DataCaption]\n"), "\n", vbCrLf)
                    For ind As Integer = 0 To StockTitle.Count - 1
                        Dim C As String = Replace(SectionStr, "[DataCaption]", StrConv(StockTitle(ind), VbStrConv.Wide))
                        C &= StockData(ind)
                        If NewNc = "" Then
                            NewNc = C
                        Else
                            NewNc &= vbCrLf & C
                        End If
                    Next
                End If
                ' Leading line feeds that the split template put before the first entry are
                ' stripped. Line ends are first reduced to LF so each one is a single character,
                ' then turned back into CRLF.
                NewNc = Replace(NewNc, vbCrLf, vbLf)
                ' Removes one leading LF per pass and stops at the first other character.
                For ind As Integer = 0 To Len(NewNc)
                    If NewNc.Substring(0, 1) = vbLf Then
                        NewNc = NewNc.Substring(1)
                    Else
                        Exit For
                    End If
                Next
                ' RefRepEOL then converts to the configured EOL, so the CRLF here is only an
                ' intermediate form.
                NewNc = Replace(NewNc, vbLf, vbCrLf)
                RefRepEOL(NewNc)
                Dim NowFn As String = "NC_Data"
                ' File name base: the background file name without its extension, or "NC_Data"
                ' when there is no background file.
                If BackGroundFilePath <> "" Then NowFn = RemoveExt(System.IO.Path.GetFileName(BackGroundFilePath))
                ' Spaces become "_", dots become ",", and tabs are removed; e.g. "my part.v2"
                ' becomes "my_part,v2".
                Dim CLean_IN() As String = {" ", ".", vbTab}
                Dim CLean_OU() As String = {"_", ",", ""}
                For IND As Integer = 0 To UBound(CLean_IN)
                    NowFn = Replace(NowFn, CLean_IN(IND), CLean_OU(IND))
                Next
                ' Extension from the SaveExt setting, "nc" by default.
                Dim SaveExt As String = "." & GetCnf("SaveExt", "nc")
                Dim Path1 As String = GetOutPutPath(GetCnf("Directory", "Desktop")) & System.IO.Path.DirectorySeparatorChar
                Dim FileName As String = Path1 & NowFn & SaveExt
                ' Collision naming: "part.nc" exists, so "part_00.nc" is tried, then "part_01.nc"
                ' and so on; the loop stops trying after Num passes 9999.
                Dim Num As Integer = 0
                Do While System.IO.File.Exists(FileName)
                    FileName = Path1 & NowFn & "_" & Num.ToString("00") & SaveExt
                    If Num > 9999 Then Exit Do
                    Num += 1
                Loop
                ' With StockDataNameing on, the user can change the name; Cancel leaves the
                ' handler, so the stock file is not written.
                If LCase(GetCnf("StockDataNameing", "OFF")) = "on" Then
                    Dim MySvF2 As New SaveFileDialog
                    MySvF2.FileName = System.IO.Path.GetFileName(FileName)
                    MySvF2.InitialDirectory = System.IO.Path.GetDirectoryName(FileName)
                    MySvF2.Title = "ストックデータのファイル名を設定してください"
                    MySvF2.Filter = "NCデータ(" & SaveExt & ")|*" & SaveExt & "|すべてのファイル(*.*)|*.*"
                    MySvF2.FilterIndex = 0
                    Select Case MySvF2.ShowDialog()
                        Case DialogResult.OK
                            FileName = MySvF2.FileName
                        Case DialogResult.Cancel
                            Exit Sub
                    End Select
                    MySvF2 = Nothing
                End If
                ' Encoding is chosen by name from SaveCode (shift_jis by default); GetEncoding
                ' throws for an unknown name.
                Dim SaveEncode As Encoding = Encoding.GetEncoding(GetCnf("SaveCode", "shift_jis"))
                System.IO.File.WriteAllText(FileName, NewNc, SaveEncode)
                ' FileOpen on opens the saved file, otherwise an info popup names it. The Export
                ' window is disposed only in the info branch.
                If LCase(GetCnf("FileOpen", "ON")) = "on" Then
                    ' A configured editor is tried first; when the path up to ".exe" does not
                    ' exist, the code falls back to the program associated with the file.
                    If Config.SearchIndex("EditerPath") <> -1 Then
                        Dim EditerProc As New Process
                        Dim EditerPath As String = GetCnf("EditerPath", "")
                        ' EditerPath is cut at ".exe" (any case). Text after it becomes a
                        ' second quoted argument, so "c:\ed\ed.exe -n" starts ed.exe with "file"
                        ' "-n". A successful start returns before the default-app open below.
                        Dim MySpl2() As String = Split(GetCnf("EditerPath", ""), ".exe", -1, CompareMethod.Text)
                        If System.IO.File.Exists(MySpl2(0) & ".exe") Then
                            Dim PsSt As New ProcessStartInfo
                            PsSt.FileName = MySpl2(0) & ".exe"
                            PsSt.Arguments = """" & FileName & """"
                            If UBound(MySpl2) = 1 Then PsSt.Arguments &= " """ & Trim(MySpl2(1)) & """"
                            EditerProc = Process.Start(PsSt)
                            Exit Sub
                        End If
                    End If
                    ' The file is started through the shell only when FindExecutableFile finds an
                    ' associated program; otherwise nothing opens and no message is shown.
                    If FindExecutableFile(FileName) <> "" Then
                        Dim OpenProc As New Process
                        OpenProc.StartInfo.FileName = FileName
                        OpenProc.Start()
                    End If
                Else

                    ' Info popup shown for the InfoTime value (default "2").
                    mInfo(FileName & vbCrLf & "を保存しました", "Information", Val(GetCnf("InfoTime", "2")))

                    If Not Export Is Nothing Then Export.Dispose()
                End If
            End If
        End If
#End If

    End Sub

    ''' <summary>
    ''' Strips the extension by reversing the string and cutting as many characters as the extension
    ''' is long. Example: "plate.dxf" has ".dxf" (4 characters), "fxd.etalp" becomes "etalp", which
    ''' gives "plate". A name without an extension comes back unchanged.
    ''' </summary>
    Private Function RemoveExt(Var As String) As String
        Dim ExtLen As Integer = Len(System.IO.Path.GetExtension(Var))
        Dim N As String = StrReverse(Var)
        N = N.Substring(ExtLen)
        RemoveExt = StrReverse(N)
    End Function

    ''' <summary>
    ''' Time of the last MouseEnter that was acted on; starts at DateTime's default, so the first
    ''' entry always passes the 4-second check.
    ''' </summary>
    Dim LastUpdateTime As New DateTime

    ''' <summary>
    ''' Throttled to at most once per 4000 ms so that moving in and out of the form does not keep
    ''' resetting and raising the Export window.
    ''' </summary>
    Private Sub FormMenu_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Dim TmpNow As DateTime = DateTime.Now
        Dim ts As TimeSpan = TmpNow - LastUpdateTime
        If ts.TotalMilliseconds < 4000 Then Exit Sub
        LastUpdateTime = TmpNow


        ' Setting TopMost to True and then back to False brings Export in front of other windows
        ' without leaving it always on top.
        If Not Export Is Nothing Then
            Export.ResetStatus()
            Export.TopMost = True
            Export.TopMost = False
        End If
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Hovering gives the menu focus so its buttons react without a first click.
    ''' </summary>
    Private Sub FormMenu_MouseHover(sender As Object, e As EventArgs) Handles Me.MouseHover

        If Form.ActiveForm IsNot Me Then Me.Activate()
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Clearing ActiveControl on leave and on deactivate keeps no button or TextBox1 focused, so no
    ''' focus cue stays drawn.
    ''' </summary>
    Private Sub FormMenu_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        Me.ActiveControl = Nothing
    End Sub

    Private Sub FormMenu_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        Me.ActiveControl = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites English tag names in a template into the Japanese names that PathData and PointData
    ''' replace, so a template may use either spelling. Plain Replace is used, so the words are
    ''' changed anywhere they occur, not only inside angle brackets.
    ''' </summary>
    Private Sub RefChgKeyCmp(ByRef Var As String)
        Dim KeyDEF() As String = {"SysVarSet", "PosHome", "DepthRelease",
                                       "KeyDepth", "PosMacro", "PosOrigin",
                                       "DimCode"}
        Dim KeyCmp() As String = {"座標Set", "パス始点", "深さ復帰",
                                       "深さKey", "マ位置", "座標復帰",
                                       "G17~G19"}
        For ind As Integer = 0 To UBound(KeyDEF)
            Var = Replace(Var, KeyDEF(ind), KeyCmp(ind))
        Next
    End Sub
    ''' <summary>
    ''' Builds the tool-path text. The user picks a template; its head section (FirstTag) and
    ''' optional "delimiter" section (LoopTag) are filled with the per-point NC lines,
    ''' system-variable lines, position commands, prompted values and geometry keys. Returns "" when
    ''' the template choice is cancelled. Sets Capt to the template's display name, which Button8
    ''' uses as caption and then clears.
    ''' </summary>
    Public ReadOnly Property PathData As String
        Get

            Dim Disp As New List(Of String)
            Disp.Add("そのまま出力")

            Dim File As New List(Of String)
            File.Add("")

            ' Templates are the *.dat files in the folder that GetFullPath returns for the "Path"
            ' setting; entry 0 ("そのまま出力") always exists and means the built-in template.
            Dim FolderPath As String = GetFullPath("Path", "\Files\")

            If System.IO.Directory.Exists(FolderPath) Then
                ' Sorting keeps the list order stable; File and Disp are filled in parallel, so a
                ' selected index picks both the path and the display name.
                Dim Flist() As String = System.IO.Directory.GetFiles(FolderPath, "*.dat")
                Array.Sort(Flist)
                For Each IND In Flist
                    File.Add(IND)
                    Dim Na As String = System.IO.Path.GetFileName(IND)
                    RefFileNameClean(Na)
                    Disp.Add(Na)
                Next
            End If

            Dim S_SelIndex As Integer = 0
            ' The selector is shown only when at least one .dat file exists; otherwise index 0 is
            ' used without asking.
            If Disp.Count > 1 Then
                Dim Sel = New FormSelect
                Sel.Text = "出力形式を選択してください"
                Sel.Location = Cursor.Position
                With Sel
                    .Top -= 30
                    If .Top < 0 Then .Top = 0
                    ' The selector is placed just above the cursor and centred on it horizontally,
                    ' and never above the top of the screen.
                    .Left -= .Width / 2
                End With
                ' TgrCentCheck is a one-shot request to centre the next selector on screen; it is
                ' reset here so later selectors return to cursor placement.
                If TgrCentCheck = True Then
                    Sel.StartPosition = FormStartPosition.CenterScreen
                    TgrCentCheck = False
                End If
                ' -1 means cancelled, which makes the whole property return "".
                S_SelIndex = Sel.ReturnIndexPosAnc(Disp.ToArray, -1)
                If S_SelIndex = -1 Then Return ""
            End If

            ' Built-in head: the first keyword line, then every loop line.
            Dim FirstTag As String = "<PosStart>" & vbCrLf & "<Path>"
            ' Built-in delimiter comes from the SectionBreak resource, with "\n" turned into CRLF.
            Dim LoopTag As String = Replace(My.Resources.SectionBreak, "\n", vbCrLf)
            If Not S_SelIndex = 0 Then
                Capt = Disp(S_SelIndex)
                ' Template layout: head text, then sections that each start with CRLF and the
                ' literal marker \\\\Section\\\\. Only a section whose first line is "delimiter"
                ' is used.
                Dim TmpStr() As String = Split(System.IO.File.ReadAllText(File(S_SelIndex)), vbCrLf & "\\\\Section\\\\")
                FirstTag = TmpStr(0)
                If Not UBound(TmpStr) = 0 Then
                    For IND = 1 To UBound(TmpStr)
                        Dim TmpArr() As String = Split(TmpStr(IND), vbCrLf)
                        If Trim(LCase(TmpArr(0))) = "delimiter" Then
                            ' The delimiter body is everything after the "delimiter" line and its
                            ' CRLF, hence the +2.
                            LoopTag = TmpStr(IND).Substring(Len(TmpArr(0)) + 2)
                        End If
                    Next
                End If
            End If
            ' Both templates are normalised to the Japanese tag names before any tag is searched
            ' for.
            RefChgKeyCmp(FirstTag)
            RefChgKeyCmp(LoopTag)

            ' The head is processed line by line, so a tag can expand into several lines without
            ' disturbing the others.
            Dim KeyWordF() As String = Split(FirstTag, vbCrLf)
            Dim KeyWordL As New List(Of String)
            ' One keyword line per point that has NC text; points whose GetKeiroNCD_Clm is empty
            ' are skipped. Backslashes are removed, underscores become spaces, and "< " becomes "
            ' <" so a tag keeps a space in front of it.
            For IND As Integer = 0 To PickPnt.Count - 1
                Dim GetBase As String = GetKeiroNCD_Clm(IND)
                If Not GetBase = "" Then
                    GetBase = Replace(SeparateClm(GetBase), "\", "")
                    GetBase = Replace(GetBase, "_", " ")
                    GetBase = Replace(GetBase, "< ", " <")
                    KeyWordL.Add(GetBase)
                End If
            Next
            ' With Index on (the default), every line except the first gets a "(01) ", "(02) " ...
            ' prefix. The first line is about to be removed, so the remaining numbering starts at
            ' (01).
            If LCase(GetCnf("Index", "ON")) = "on" Then
                For ind As Integer = 0 To KeyWordL.Count - 1
                    If Not ind = 0 Then
                        KeyWordL(ind) = ind.ToString("(00)") & " " & KeyWordL(ind)
                    End If
                Next
            End If
            ' The first keyword line becomes the <PosStart> text with its section-break mark
            ' removed. It stays in the loop only when it is the sole line. An empty KeyWordL makes
            ' KeyWordL(0) throw.
            Dim PathLoopKeyWord As String = KeyWordL(0)
            PathLoopKeyWord = Replace(PathLoopKeyWord, " (----SectionBreak----)", "")
            If KeyWordL.Count > 1 Then KeyWordL.RemoveAt(0)
            Dim KeyWord() As String = KeyWordL.ToArray
            Dim KeyLoop As String = Join(KeyWord, vbCrLf)
            ' Modal omission is done in two passes around the delimiter expansion: the first
            ' before section breaks are replaced, the second after.
            If UCase(GetCnf("ModalOmit", "OFF")) = "ON" Then RefModalOmit1st(KeyLoop)

            ' Each "(----SectionBreak----)" mark in the loop text is replaced by the delimiter
            ' template; see RefCompDlmDat.
            RefCompDlmDat(KeyLoop, LoopTag)
            If UCase(GetCnf("ModalOmit", "OFF")) = "ON" Then RefModalOmit2nd(KeyLoop)

            ' Puts a space before "#" after any digit, e.g. "X10#14" becomes "X10 #14".
            For SetInd As Integer = 0 To 9
                KeyLoop = Replace(KeyLoop, SetInd & "#", SetInd & " #")
            Next
            KeyWord = Split(KeyLoop, vbCrLf)

            ' Per head line: <Path> expansion, <座標Set> expansion, then replacement of the four
            ' position tags.
            For IND As Integer = 0 To UBound(KeyWordF)
                Dim RepStr As String = "<Path>"
                ' The text before <Path> is a prefix put on every loop line, e.g. "G01 <Path>"
                ' with "X1 Y2" gives "G01 " plus the FixLineNCD form of "X1 Y2". Anything after
                ' <Path> on that line is dropped.
                If KeyWordF(IND).IndexOf(RepStr) <> -1 Then
                    Dim BaseCode As String = Split(KeyWordF(IND), RepStr)(0)
                    Dim RepKey As New List(Of String)
                    For Each Base In KeyWord
                        Dim RepSepa As String = "<←>"
                        ' A loop line containing "<←>" is written without the prefix and with the
                        ' marker removed.
                        If Base.IndexOf(RepSepa) = -1 Then
                            Dim FixCode As String = FixLineNCD(Base, "", "", Nothing)
                            RepKey.Add(BaseCode & FixCode)
                        Else
                            Dim FixCode As String = FixLineNCD(Replace(Base, RepSepa, ""), "", "", Nothing)
                            RepKey.Add(FixCode)
                        End If
                    Next
                    KeyWordF(IND) = Join(RepKey.ToArray, vbCrLf)

                End If

                ' Each line holding <座標Set> becomes two or three lines (#14, #15, optional #16),
                ' each starting with the text that stood before the tag.
                RepStr = "<座標Set>"
                If KeyWordF(IND).IndexOf(RepStr) <> -1 Then

                    Dim BaseStr() As String = Split(KeyWordF(IND), vbCrLf)
                    Dim RepDat As New List(Of String)
                    For ind2 As Integer = 0 To UBound(BaseStr)
                        If BaseStr(ind2).IndexOf(RepStr) = -1 Then
                            RepDat.Add(BaseStr(ind2))
                        Else
                            Dim Tgr As String = Split(BaseStr(ind2), "<座標Set>")(0)
                            Dim TmpDat As New List(Of String)
                            For Each Base In GetSetSysVarStr()
                                TmpDat.Add(Tgr & Base)
                            Next
                            RepDat.Add(Join(TmpDat.ToArray, vbCrLf))
                        End If
                    Next
                    KeyWordF(IND) = Join(RepDat.ToArray, vbCrLf)
                End If

                ' Position tags: <PosStart> is the first keyword line, and the other three are
                ' built by the helper functions below from Geom and the first point.
                Dim CmpDat() As String = {"<PosStart>", "<深さ復帰>", "<パス始点>", "<座標復帰>"}
                Dim CmpKey() As String = {PathLoopKeyWord, DepthRelease_, PosHome_, PosOrigin_}
                For ind2 As Integer = 0 To UBound(CmpDat)
                    KeyWordF(IND) = Replace(KeyWordF(IND), CmpDat(ind2), CmpKey(ind2))
                Next


            Next

            ' Prompt lines start with "?" and have comma or backslash fields: prompt, default,
            ' placeholder, format. Example "?Feed,100,<F>,0.0": entering 250 gives "250.0", which
            ' replaces "<F>" in every other line. The prompt line itself is marked for removal.
            For INDEX1 As Integer = 0 To UBound(KeyWordF)
                If Not Trim(KeyWordF(INDEX1)) = "" Then
                    ' At least four fields are needed, since OneReplace(3) is read.
                    If Trim(KeyWordF(INDEX1)).Substring(0, 1) = "?" Then
                        KeyWordF(INDEX1) = Replace(KeyWordF(INDEX1), ",", "\")
                        Dim OneReplace() As String = Split(KeyWordF(INDEX1), "\")
                        If OneReplace(0).Substring(0, 1) = "?" Then OneReplace(0) = OneReplace(0).Substring(1)
                        Dim InVal As String = ""

                        ' Format "string" asks for text, "numnc" passes the number through NumNC,
                        ' and any other value is used as a .NET numeric format string, e.g.
                        ' "0.000".
                        Select Case LCase(OneReplace(3))
                            Case "string"
                                InVal = InputStr(OneReplace(0), OneReplace(1), ImeMode.NoControl)
                            Case "numnc"
                                InVal = NumNC(Val(NumInput(OneReplace(0), OneReplace(1), 1)))
                            Case Else
                                InVal = Val(NumInput(OneReplace(0), OneReplace(1), 1)).ToString(OneReplace(3))
                        End Select
                        ' The placeholder is replaced in every other head line, including lines
                        ' already expanded above, but not in values entered for later prompts.
                        For INDEX2 As Integer = 0 To UBound(KeyWordF)
                            If Not INDEX2 = INDEX1 Then
                                KeyWordF(INDEX2) = Replace(KeyWordF(INDEX2), OneReplace(2), InVal)
                            End If
                        Next
                        ' Marks the prompt line for removal below; a template line that is exactly
                        ' ten dashes is removed the same way.
                        KeyWordF(INDEX1) = "----------"
                    End If
                End If
            Next

            ' Joins the remaining lines with CRLF, leaving out the marked ones.
            Dim ReturnValue As String = ""
            For Each Base In KeyWordF
                If Not Base = "----------" Then
                    If ReturnValue = "" Then
                        ReturnValue = Base
                    Else
                        ReturnValue &= vbCrLf & Base
                    End If
                End If
            Next
            ' <StartH>/<StartV> become the axis key and the first point's coordinate, e.g. "X" &
            ' "10" gives "X10".
            If ReturnValue.IndexOf("<StartH>") <> -1 Then
                Dim StartH As String = Geom.KeyAbsArray()(0) & ZahyouX(0)
                ReturnValue = Replace(ReturnValue, "<StartH>", StartH)
            End If
            If ReturnValue.IndexOf("<StartV>") <> -1 Then
                Dim StartV As String = Geom.KeyAbsArray()(1) & ZahyouY(0)
                ReturnValue = Replace(ReturnValue, "<StartV>", StartV)
            End If
            ' Geometry keys are filled in last, then the text is converted to the configured line
            ' ending.
            RefGeomComp(ReturnValue)
            RefRepEOL(ReturnValue)

            Return ReturnValue

        End Get
    End Property

    ''' <summary>
    ''' Replaces every line that holds the section-break mark with the delimiter template (DlmBase),
    ''' numbering it with N0000, &lt;SectID&gt; and &lt;InvSectID&gt;. &lt;NextLine n&gt; in the
    ''' delimiter pulls the next n lines of Var into it. Returns at once when there is no mark.
    ''' </summary>
    Private Sub RefCompDlmDat(ByRef Var As String, DlmBase As String)
        Dim ChkTag As String = "(----SectionBreak----)"
        ' Leaves Var unchanged, so RefGeomComp is not applied on this path either.
        If Not Var.IndexOf(ChkTag) <> -1 Then Exit Sub
        Dim TmpStr As String = Replace(Var, " " & ChkTag, ChkTag)
        Dim SeqNo As Integer = 0
        Dim SeqDlm As Integer = 0
        Dim SectID As Integer = 0
        ' Counts the marks: Split yields one more piece than there are marks. Example: three marks
        ' give 3.
        Dim InvSectID As Integer = Split(Var, ChkTag).Count - 1
        ' Sequence numbers are asked for only when the delimiter uses N0000; otherwise SeqNo and
        ' SeqDlm stay 0, which is harmless because there is nothing to replace.
        If DlmBase.IndexOf("N0000") <> -1 Then
            SeqNo = NumInput("シーケンスNoの初期値をセットしてください", "1000")
            SeqDlm = NumInput("シーケンスNoの増分値をセットしてください", "10")
        End If

        Dim TmpArr() As String = Split(Var, vbCrLf)
        Dim ReturnArr As New List(Of String)
        For ind As Integer = 0 To UBound(TmpArr)
            If TmpArr(ind).IndexOf(ChkTag) <> -1 Then
                ' Example with start 1000 and step 10: the first break gets N1000, the second
                ' N1010.
                Dim CmpDlm As String = Replace(DlmBase, "N0000", "N" & SeqNo.ToString("0000"))
                SeqNo += SeqDlm
                ' <SectID> counts 0, 1, 2 …; <InvSectID> counts down from the total, e.g. 3, 2, 1
                ' for three breaks.
                CmpDlm = Replace(CmpDlm, "<SectID>", SectID)
                SectID += 1
                CmpDlm = Replace(CmpDlm, "<InvSectID>", InvSectID)
                InvSectID -= 1

                ' "<NextLine2>" takes the next two source lines into this delimiter and marks them
                ' <LineSkip>. Text after ">" is appended after them; a count of 0 or a missing
                ' count is treated as 1.
                If CmpDlm.IndexOf("<NextLine") <> -1 Then
                    On Error Resume Next
                    Dim TmpDlm As String = Split(CmpDlm, "<NextLine")(0)
                    Dim TmpNum As String = Split(CmpDlm, "<NextLine")(1)
                    On Error GoTo 0
                    ' The line after the mark is taken even when the mark is on the last line, so
                    ' a trailing mark needs a following line.
                    Dim NextOneStr As String = TmpArr(ind + 1)
                    TmpArr(ind + 1) = "<LineSkip>"
                    ' When the following line begins with the delimiter's own last line, that text
                    ' is cut from the end of the delimiter so it is not written twice.
                    Dim NextStrBase As String = Split(TmpDlm, vbCrLf).Last


                    If NextOneStr.IndexOf(NextStrBase) = 0 Then
                        TmpDlm = StrReverse(StrReverse(TmpDlm).Substring(Len(NextStrBase)))
                    End If
                    ' Val reads the leading digits of "2>..." as 2, and Abs makes a negative count
                    ' positive.
                    Dim LoopNum As Integer = Math.Abs(Val(TmpNum))
                    If LoopNum = 0 Then LoopNum = 1
                    If Not LoopNum = 1 Then
                        For CLoop As Integer = 2 To LoopNum
                            NextOneStr &= vbCrLf & TmpArr(ind + CLoop)
                            TmpArr(ind + CLoop) = "<LineSkip>"
                        Next
                    End If

                    ' Everything after the first ">" of the NextLine tag is appended after the
                    ' pulled lines.
                    Dim PointOP As Integer = TmpNum.IndexOf(">") + 1
                    CmpDlm = TmpDlm & NextOneStr & TmpNum.Substring(PointOP)
                End If

                ' The expanded delimiter may hold CRLFs, so the result is split again so each
                ' piece becomes its own output line.
                Dim DlmArr() As String = Split(Replace(TmpArr(ind), ChkTag, CmpDlm), vbCrLf)

                For Each Dlms In DlmArr
                    ReturnArr.Add(Dlms)
                Next
            Else
                ' Lines already taken into a delimiter are dropped here.
                If TmpArr(ind) = "<LineSkip>" Then Continue For
                ReturnArr.Add(TmpArr(ind))
            End If
        Next

        Var = Join(ReturnArr.ToArray, vbCrLf)

        RefGeomComp(Var)
    End Sub

    ''' <summary>
    ''' Replaces the geometry tags with values from Geom: plane code, horizontal and vertical axis
    ''' keys, depth key and the extra axis keys. Both PathData and RefCompDlmDat use it.
    ''' </summary>
    Private Sub RefGeomComp(ByRef Ref As String)
        Dim RefDef() As String = {"<G17~G19>", "<KeyH>", "<KeyV>", "<深さKey>", "<ExtH>", "<ExtV>"}
        Dim RefCmp() As String = {Geom.CrtDimCode, Geom.KeyAbsArray()(0), Geom.KeyAbsArray()(1), Geom.KeyDepth, Geom.KeyExtArray()(0), Geom.KeyExtArray()(1)}

        For ind As Integer = 0 To UBound(RefDef)
            Ref = Replace(Ref, RefDef(ind), RefCmp(ind))
        Next
    End Sub
    ''' <summary>
    ''' System-variable lines: "#14=" and "#15=" from the first two SysVarArray values, and "#16="
    ''' only when a third exists. &lt;座標Set&gt; expands into these lines, and PosOrigin_ and
    ''' DepthRelease_ read #14, #15 and #16 back.
    ''' </summary>
    Private Function GetSetSysVarStr() As String()

        Dim Retrun As String = "#14=" & Geom.SysVarArray()(0)
        Retrun &= vbCrLf & "#15=" & Geom.SysVarArray()(1)
        If UBound(Geom.SysVarArray) >= 2 Then Retrun &= vbCrLf & "#16=" & Geom.SysVarArray()(2)

        Return Split(Retrun, vbCrLf)
    End Function

    ''' <summary>
    ''' Returns to the depth stored in #16: "G90", the first path code, then the depth axis key
    ''' followed by #16.
    ''' </summary>
    Private Function DepthRelease_() As String
        Return "G90 " & Geom.CrtPathCodeArray()(0) & " " & Geom.KeyDepth & "#16"
    End Function
    ''' <summary>
    ''' Move to the first point with the first path code. G90 is added only when Geom.FlgTurn is
    ''' False, and Geom.Order decides whether the horizontal or the vertical coordinate comes first.
    ''' </summary>
    Private Function PosHome_() As String
        Dim Return1 As String = ""
        Dim X As String = ""
        Dim Y As String = ""

        If Geom.FlgTurn Then
            Return1 = Geom.CrtPathCodeArray()(0) & " "
            X = Geom.KeyAbsArray()(0) & ZahyouX(0)
            Y = Geom.KeyAbsArray()(1) & ZahyouY(0)
        Else
            Return1 = "G90 " & Geom.CrtPathCodeArray()(0) & " "
            X = Geom.KeyAbsArray()(0) & ZahyouX(0)
            Y = Geom.KeyAbsArray()(1) & ZahyouY(0)
        End If
        ' Order True gives e.g. "X10 Y20", False gives "Y20 X10".
        Return1 &= IIf(Geom.Order, X & " " & Y, Y & " " & X)
        Return Return1
    End Function
    ''' <summary>
    ''' Move to the origin held in #14/#15, e.g. "&lt;code&gt; X#14 Y#15", with G90 in front unless
    ''' FlgTurn.
    ''' </summary>
    Private Function PosOrigin_() As String
        Dim Return1 As String = Geom.CrtPathCodeArray()(0) & " " & Geom.KeyAbsArray()(0) & "#14 " & Geom.KeyAbsArray()(1) & "#15"
        If Not Geom.FlgTurn Then Return1 = "G90 " & Return1
        Return Return1
    End Function

    ''' <summary>
    ''' Builds the per-point text from a template of up to four sections separated by lines starting
    ''' with "\": header, body repeated per point, footer, and prompt lines. Body tags are filled
    ''' from the point's coordinates and from its neighbours. Returns "" when the template choice is
    ''' cancelled and sets Capt like PathData.
    ''' </summary>
    Public ReadOnly Property PointData As String
        Get

            Dim Disp As New List(Of String)
            Disp.Add("そのまま出力")

            Dim File As New List(Of String)
            File.Add("")

            ' Same template selection as PathData, but from the folder set by "Point".
            Dim FolderPath As String = GetFullPath("Point", "\Files\")

            If System.IO.Directory.Exists(FolderPath) Then
                Dim Flist() As String = System.IO.Directory.GetFiles(FolderPath, "*.dat")
                Array.Sort(Flist)
                For Each IND In Flist
                    File.Add(IND)
                    Dim Na As String = System.IO.Path.GetFileName(IND)
                    RefFileNameClean(Na)
                    Disp.Add(Na)
                Next
            End If

            Dim S_SelIndex As Integer = 0
            If Disp.Count > 1 Then
                Dim Sel = New FormSelect
                Sel.Text = "出力形式を選択してください"
                Sel.Location = Cursor.Position
                With Sel
                    .Top -= 30
                    If .Top < 0 Then .Top = 0
                    .Left -= .Width / 2
                End With
                If TgrCentCheck = True Then
                    Sel.StartPosition = FormStartPosition.CenterScreen
                    TgrCentCheck = False
                End If
                S_SelIndex = Sel.ReturnIndexPosAnc(Disp.ToArray, -1)
                If S_SelIndex = -1 Then Return ""
            End If

            If Not S_SelIndex = 0 Then Capt = Disp(S_SelIndex)

            ' Built-in template: lines "\", "<Block>", "\", "\". The header is empty, the body is
            ' just <Block>, and footer and prompts are empty, so each point's NC block is written
            ' on its own line.
            Dim BlockStr As String = Replace("\_<Block>_\_\", "_", vbCrLf)

            If Not S_SelIndex = 0 Then
                BlockStr = System.IO.File.ReadAllText(File(S_SelIndex))
            End If

            ' Tag names are normalised before the sections are split, so English names work in
            ' every section.
            RefChgKeyCmp(BlockStr)

            Dim BlockArr() As String = Split(BlockStr, vbCrLf)
            Dim Base As String = ""
            Dim BodyTpl As String = ""
            Dim FootTpl As String = ""
            Dim PromptTpl As String = ""
            Dim S_Index As Integer = 0
            ' Each line whose trimmed text starts with "\" opens the next section and is not
            ' copied; lines after a fourth separator are ignored.
            For Each Line As String In BlockArr
                Dim S_Ch As String = ""
                If Len(Trim(Line)) > 0 Then

                    S_Ch = Trim(Line).Substring(0, 1)

                End If
                If S_Ch = "\" Then S_Index += 1 : Continue For
                Select Case S_Index
                    Case 0
                        If Base = "" Then
                            Base = Line
                        Else
                            Base &= vbCrLf & Line
                        End If
                    Case 1
                        If BodyTpl = "" Then
                            BodyTpl = Line
                        Else
                            BodyTpl &= vbCrLf & Line
                        End If
                    Case 2
                        If FootTpl = "" Then
                            FootTpl = Line
                        Else
                            FootTpl &= vbCrLf & Line
                        End If
                    Case 3
                        If PromptTpl = "" Then
                            PromptTpl = Line
                        Else
                            PromptTpl &= vbCrLf & Line
                        End If
                End Select
            Next
            ' Output starts with the header; the body copies follow on the next line, or open the
            ' text when there is no header.
            Dim Ret As String = Base
            Dim A1 As String = Geom.KeyAbsArray()(0)
            Dim A2 As String = Geom.KeyAbsArray()(1)

            ' Turns on the "(01) " prefix for <Block>.
            Dim Incremental As Boolean = UCase(GetCnf("Index", "")) = "ON"
            Dim InCrListSta As New List(Of String)
            For IndexNum As Integer = 0 To UBound(PickPnt.ToArray)
                Dim TmpStr As String = BodyTpl
                ' <Index> is 1-based with two digits in brackets: the first point gives "(01)".
                Dim NumIndex As String = (IndexNum + 1).ToString("(00)")
                Dim MainPos As String = A1 & ZahyouX(IndexNum)
                If Geom.Order Then
                    MainPos &= " " & A2 & ZahyouY(IndexNum)
                Else
                    MainPos = A2 & ZahyouY(IndexNum) & " " & MainPos
                End If
                ' Macro form adds the work-offset variables, e.g. "X[10+#14] Y[20+#15]", with the
                ' order set by Geom.Order.
                Dim MacroPos As String = Join({A1, "[", ZahyouX(IndexNum), "+#14]"}, "")
                If Geom.Order Then
                    MacroPos &= Join({" ", A2, "[", ZahyouY(IndexNum), "+#15]"}, "")
                Else
                    MacroPos = Join({A2, "[", ZahyouY(IndexNum), "+#15] "}, "") & MacroPos
                End If
                ' The point's NC block with underscores turned into spaces and backslashes
                ' removed, like the path keyword lines.
                Dim BlockNcd As String = Replace(Replace(SeparateClm(GetZahyouNCD_Clm(IndexNum)), "_", " "), "\", "")
                If Incremental Then BlockNcd = "(" & (IndexNum + 1).ToString("00") & ") " & BlockNcd
                Dim CmpDat() As String = {"<Pos>", "<PosH>", "<PosV>", "<Index>", "<マ位置>", "<Block>"}
                Dim CmpKey() As String = {MainPos, A1 & ZahyouX(IndexNum), A2 & ZahyouY(IndexNum), NumIndex, MacroPos, BlockNcd}
                For ind As Integer = 0 To UBound(CmpDat)
                    TmpStr = Replace(TmpStr, CmpDat(ind), CmpKey(ind))
                Next
                ' <Last...> tags are filled only from the second point on, so on the first point
                ' they stay as written. <Next...> tags are likewise left as written on the last
                ' point.
                If Not IndexNum = 0 Then
                    MainPos = A2 & ZahyouY(IndexNum - 1) & " " & A1 & ZahyouX(IndexNum - 1)
                    If Geom.Order Then MainPos = A1 & ZahyouX(IndexNum - 1) & " " & A2 & ZahyouY(IndexNum - 1)
                    CmpDat = {"<Last>", "<LastH>", "<LastV>"}
                    CmpKey = {MainPos, A1 & ZahyouX(IndexNum - 1), A2 & ZahyouY(IndexNum - 1)}
                    For ind As Integer = 0 To UBound(CmpDat)
                        TmpStr = Replace(TmpStr, CmpDat(ind), CmpKey(ind))
                    Next
                End If

                If Not IndexNum = UBound(PickPnt.ToArray) Then
                    MainPos = A2 & ZahyouY(IndexNum + 1) & " " & A1 & ZahyouX(IndexNum + 1)
                    If Geom.Order Then MainPos = A1 & ZahyouX(IndexNum + 1) & " " & A2 & ZahyouY(IndexNum + 1)
                    CmpDat = {"<Next>", "<NextH>", "<NextV>"}
                    CmpKey = {MainPos, A1 & ZahyouX(IndexNum + 1), A2 & ZahyouY(IndexNum + 1)}
                    For ind As Integer = 0 To UBound(CmpDat)
                        TmpStr = Replace(TmpStr, CmpDat(ind), CmpKey(ind))
                    Next
                End If
                InCrListSta.Add(TmpStr)
            Next
            ' Joins the header, the body copies and the footer with CRLF.
            If Base = "" Then
                Ret = Join(InCrListSta.ToArray, vbCrLf)
            Else
                Ret &= vbCrLf & Join(InCrListSta.ToArray, vbCrLf)
            End If
            If Not FootTpl = "" Then Ret &= vbCrLf & FootTpl
            Dim RetLines() As String = Split(Ret, vbCrLf)
            For ind As Integer = 0 To UBound(RetLines)
                ' <座標Set> expansion as in PathData: one line per system variable, each with the
                ' text that stood before the tag.
                If Not RetLines(ind).IndexOf("<座標Set>") = -1 Then
                    Dim Tgr As String = Split(RetLines(ind), "<座標Set>")(0)
                    Dim SysVarSet As String() = GetSetSysVarStr()
                    For ind2 As Integer = 0 To UBound(SysVarSet)
                        SysVarSet(ind2) = Tgr & SysVarSet(ind2)
                    Next
                    RetLines(ind) = Join(SysVarSet, vbCrLf)
                End If
            Next
            Ret = Join(RetLines, vbCrLf)

            ' Same geometry replacement as RefGeomComp, written inline.
            Dim CmpDat_Geo() As String = {"<G17~G19>", "<KeyH>", "<KeyV>", "<深さKey>", "<ExtH>", "<ExtV>"}
            Dim CmpKey_Geo() As String = {Geom.CrtDimCode, Geom.KeyAbsArray()(0), Geom.KeyAbsArray()(1), Geom.KeyDepth, Geom.KeyExtArray()(0), Geom.KeyExtArray()(1)}
            For ind As Integer = 0 To UBound(CmpDat_Geo)
                Ret = Replace(Ret, CmpDat_Geo(ind), CmpKey_Geo(ind))
            Next
            ' Every line of the prompt section is a prompt, with or without a leading "?". Fields
            ' and formats are as in PathData, and the placeholder is replaced anywhere in the
            ' output.
            If Not PromptTpl = "" Then
                Dim PromptLines() As String = Split(PromptTpl, vbCrLf)
                For Each Val1 In PromptLines
                    Val1 = Replace(Val1, ",", "\")
                    Dim Var3() As String = Split(Val1, "\")
                    If Var3(0).Substring(0, 1) = "?" Then Var3(0) = Var3(0).Substring(1)
                    Dim InVal As String = ""
                    ' Each prompt line needs four fields, because Var3(3) is read.
                    Select Case LCase(Var3(3))
                        Case "numnc"
                            InVal = NumNC(Val(NumInput(Var3(0), Var3(1), 1)))
                        Case "string"
                            InVal = InputStr(Var3(0), Var3(1), ImeMode.NoControl)
                        Case Else
                            InVal = Val(NumInput(Var3(0), Var3(1), 1)).ToString(Var3(3))
                    End Select
                    Ret = Replace(Ret, Var3(2), InVal)
                Next
            End If

            ' <PosStart> becomes the FixNC form of the first point's NC block.
            Ret = Replace(Ret, "<PosStart>", FixNC(GetZahyouNCD_Clm(0)))
            ' "<StartH expr>" evaluates the first X coordinate followed by expr. Example: X 10 and
            ' "<StartH+5>" give "X" & EvaluateFormula("10+5"). The 7 skips the length of
            ' "<StartH".
            Dim Code As String = "<StartH"
            Do Until Ret.IndexOf(Code) = -1
                Dim FirstS As Integer = Ret.IndexOf(Code)
                Dim LastS As String = Ret.Substring(0, FirstS)
                Dim RestStr As String = Ret.Substring(FirstS + 7)
                Dim FirstE As Integer = RestStr.IndexOf(">")
                ' A tag without a closing ">" stops the loop and is left in the text.
                If FirstE = -1 Then Exit Do
                Dim ExprStr As String = RestStr.Substring(0, FirstE)
                ExprStr = A1 & EvaluateFormula(ZahyouX(0) & ExprStr)
                Ret = LastS & ExprStr & RestStr.Substring(FirstE + 1)
            Loop

            Dim Code2 As String = "<StartV"
            Do Until Ret.IndexOf(Code2) = -1
                Dim FirstS As Integer = Ret.IndexOf(Code2)
                Dim LastS As String = Ret.Substring(0, FirstS)
                Dim RestStr As String = Ret.Substring(FirstS + 7)
                Dim FirstE As Integer = RestStr.IndexOf(">")
                If FirstE = -1 Then Exit Do
                Dim ExprStr As String = RestStr.Substring(0, FirstE)
                ExprStr = A2 & EvaluateFormula(ZahyouY(0) & ExprStr)
                Ret = LastS & ExprStr & RestStr.Substring(FirstE + 1)
            Loop

            ' <EndH>/<EndV> work the same way on the last point; 5 is the length of "<EndH".
            Dim Code3 As String = "<EndH"
            Do Until Ret.IndexOf(Code3) = -1
                Dim FirstS As Integer = Ret.IndexOf(Code3)
                Dim LastS As String = Ret.Substring(0, FirstS)
                Dim RestStr As String = Ret.Substring(FirstS + 5)
                Dim FirstE As Integer = RestStr.IndexOf(">")
                If FirstE = -1 Then Exit Do
                Dim ExprStr As String = RestStr.Substring(0, FirstE)
                ExprStr = A1 & EvaluateFormula(ZahyouX(UBound(PickPnt.ToArray)) & ExprStr)
                Ret = LastS & ExprStr & RestStr.Substring(FirstE + 1)
            Loop
            Dim Code4 As String = "<EndV"
            Do Until Ret.IndexOf(Code4) = -1
                Dim FirstS As Integer = Ret.IndexOf(Code4)
                Dim LastS As String = Ret.Substring(0, FirstS)
                Dim RestStr As String = Ret.Substring(FirstS + 5)
                Dim FirstE As Integer = RestStr.IndexOf(">")
                If FirstE = -1 Then Exit Do
                Dim ExprStr As String = RestStr.Substring(0, FirstE)
                ExprStr = A2 & EvaluateFormula(ZahyouY(UBound(PickPnt.ToArray)) & ExprStr)
                Ret = LastS & ExprStr & RestStr.Substring(FirstE + 1)
            Loop


            RefRepEOL(Ret)

            Return Ret
        End Get
    End Property
    ''' <summary>
    ''' Normalises every line end to LF, then converts to CRLF (EOL unset or "CrLf") or to CR
    ''' ("CR"). Any other EOL value leaves LF.
    ''' </summary>
    Private Sub RefRepEOL(ByRef Var As String)
        Var = Replace(Var, vbCrLf, vbLf)
        Var = Replace(Var, vbCr, vbLf)
        If UCase(GetCnf("EOL", "CrLf")) = "CRLF" Then Var = Replace(Var, vbLf, vbCrLf)
        If UCase(GetCnf("EOL", "")) = "CR" Then Var = Replace(Var, vbLf, vbCr)
    End Sub

    ''' <summary>
    ''' Saves the picked points as a .Xac file: the caption line followed by the offset Xac lines.
    ''' When a background file exists, the user may choose the located form, a Path/Offset header
    ''' with raw points. Nothing is done when there are no points.
    ''' </summary>
    Public Sub SaveXac()
        Dim ActStr As String = GetXac()

        If ActStr = "" Then Exit Sub

        Dim CapSt As String = System.IO.Path.GetFileName(BackGroundFilePath)
        RefFileNameClean(CapSt)
        ' Caption falls back to the picture window's title with "Xac-" removed.
        If CapSt = "" Then CapSt = Replace(MyPict.Text, "Xac-", "")
        Dim sVar As String = InputStr("ファイル表題をセットしてください", CapSt, ImeMode.NoControl)

        If Trim(sVar) <> "" Then CapSt = sVar

        RefFileNameClean(CapSt)

        ' The located form is offered only when the background file exists on disk.
        Dim Has_Pic As Boolean = System.IO.File.Exists(BackGroundFilePath)
        ActStr = CapSt & vbCrLf & ActStr

        If Has_Pic Then
            Dim MySS As New FormSelect
            MySS.Text = "出力形式を選択してください"
            Dim Sel As Integer = MySS.ReturnIndex({"Location & Xac", "XacOnly(BlockTool)"}, 0)
            If Sel = -1 Then Exit Sub
            ' The located form replaces the whole text, so the caption line is not included in it.
            If Sel = 0 Then
                Dim ExecPathINI As String = "Path=" & BackGroundFilePath
                ExecPathINI &= vbCrLf & "Offset=" & GetOffSet()(0) & "/" & GetOffSet()(1)
                ExecPathINI &= vbCrLf & "[Data]" & vbCrLf
                ActStr = ExecPathINI & GetProtXac()
            End If
        End If
        Dim DefPath As String = GetCnf("Directory", "Desktop")
        DefPath = GetOutPutPath(DefPath) & "\"

        ' Collision naming adds four digits without a separator: "name.Xac", then "name0000.Xac",
        ' "name0001.Xac" …; when all are taken, the user is told and nothing is saved.
        Dim SavePath As String = DefPath & CapSt & ".Xac"
        For Num = 0 To 9999
            If Not System.IO.File.Exists(SavePath) Then Exit For
            Dim NumStr As String = Num.ToString("0000")
            SavePath = DefPath & CapSt & NumStr & ".Xac"
            If Num = 9999 Then MsgBox("ファイルが保存できませんでした(T_T)") : Exit Sub
        Next
        System.IO.File.WriteAllText(SavePath, ActStr)
        mInfo("Xacファイルを保存しました", "Information", Val(GetCnf("InfoTime", "2")))
    End Sub

    ''' <summary>
    ''' Writes NC text to the output folder with the configured extension and encoding, then opens
    ''' it in the editor or shows an info popup. VarCaption, when given, replaces the background
    ''' file name as the name base.
    ''' </summary>
    Public Sub SaveNCD(Var As String, Optional VarCaption As String = "")
        If Var = "" Then Exit Sub

        Dim CapSt As String = System.IO.Path.GetFileName(BackGroundFilePath)
        If Not VarCaption = "" Then CapSt = VarCaption
        RefFileNameClean(CapSt)
        ' Spaces become "_" and dots become full-width "．", so the name cannot get a second
        ' extension.
        If CapSt = "" Then CapSt = Replace(MyPict.Text, "Xac-", "")
        CapSt = Replace(CapSt, " ", "_")
        CapSt = Replace(CapSt, ".", "．")


        Dim OutPath1 As String = GetCnf("Directory", "Desktop")
        Dim SaveExt As String = "." & GetCnf("SaveExt", "nc")
        OutPath1 = GetOutPutPath(OutPath1) & System.IO.Path.DirectorySeparatorChar
        Dim FullPath_Save As String = OutPath1 & CapSt & SaveExt

        ' Same four-digit collision naming as SaveXac, e.g. "part0000.nc".
        For Num = 0 To 9999
            If Not System.IO.File.Exists(FullPath_Save) Then Exit For
            Dim Num1 As String = Num.ToString("0000")
            FullPath_Save = OutPath1 & CapSt & Num1 & SaveExt
            If Num = 9999 Then MsgBox("ファイルを保存できませんでした(;_;)") : Exit Sub
        Next
        ' SetFileName on shows a save dialog with the proposed name; Cancel aborts without
        ' writing.
        If LCase(GetCnf("SetFileName", "OFF")) = "on" Then
            Dim MySvF As New SaveFileDialog
            MySvF.FileName = System.IO.Path.GetFileName(FullPath_Save)
            MySvF.InitialDirectory = System.IO.Path.GetDirectoryName(FullPath_Save)
            MySvF.Title = "保存先のファイルを選択してください"
            MySvF.Filter = "NCデータ(" & SaveExt & ")|*" & SaveExt & "|すべてのファイル(*.*)|*.*"
            MySvF.FilterIndex = 0
            Select Case MySvF.ShowDialog()
                Case DialogResult.OK
                    FullPath_Save = MySvF.FileName
                Case DialogResult.Cancel
                    Exit Sub
            End Select
            MySvF = Nothing
        End If
        Dim SaveEncode As Encoding = Encoding.GetEncoding(GetCnf("SaveCode", "shift_jis"))

        System.IO.File.WriteAllText(FullPath_Save, Var, SaveEncode)
        ' Same opening order as on close: the configured editor (path up to ".exe", with text
        ' after it as a second quoted argument), otherwise the associated program, otherwise
        ' nothing.
        If LCase(GetCnf("FileOpen", "ON")) = "on" Then
            If Config.SearchIndex("EditerPath") <> -1 Then
                Dim EditerProc As New Process
                Dim EditerPath As String = GetCnf("EditerPath", "")
                Dim MySpl2() As String = Split(GetCnf("EditerPath", ""), ".exe", -1, CompareMethod.Text)
                If System.IO.File.Exists(MySpl2(0) & ".exe") Then
                    Dim PsSt As New ProcessStartInfo
                    PsSt.FileName = MySpl2(0) & ".exe"
                    PsSt.Arguments = """" & FullPath_Save & """"
                    If UBound(MySpl2) = 1 Then PsSt.Arguments &= " """ & Trim(MySpl2(1)) & """"
                    EditerProc = Process.Start(PsSt)
                    Exit Sub
                End If
            End If
            If FindExecutableFile(FullPath_Save) <> "" Then
                Dim OpenProc As New Process
                OpenProc.StartInfo.FileName = FullPath_Save
                OpenProc.Start()
            End If
        Else
            mInfo(FullPath_Save & vbCrLf & "を保存しました", "Information", Val(GetCnf("InfoTime", "2")))
        End If
    End Sub
    ''' <summary>
    ''' Shows the VolConsole number dialog modally over this form and returns its ResultCstr text.
    ''' An empty title gets a default prompt, and the dialog is disposed before returning.
    ''' </summary>
    Private Function NumInput(VarTitle As String, VarDeffalt As String, Optional ByVal VarStep As Single = 1) As String
        Dim NumVal = New VolConsole
        With NumVal
            If VarTitle = "" Then VarTitle = "数値を入力してください"
            .Title = VarTitle
            .TextBox1.Text = VarDeffalt
            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With
        Dim D_Result As String = NumVal.ResultCstr
        NumVal.Dispose()
        Return D_Result
    End Function

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        UndoAct()
    End Sub

    ''' <summary>
    ''' Opens the background CAD file for editing, waits for the editor to exit, reloads the file,
    ''' and then restores the picked points and their lists so the work survives the reload. Only
    ''' the .dxf, .dwg, .jww and .jwc extensions are handled.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim Ext As String = LCase(IO.Path.GetExtension(BackGroundFilePath))
        Dim CmpList() As String = {".dxf", ".dwg", ".jww", ".jwc"}
        Dim TgrCAD As Boolean = False
        For Each Chk In CmpList
            If Ext = Chk Then TgrCAD = True : Exit For
        Next

        ' The current lists and their *_Old undo lists are copied to arrays before the editor
        ' starts. Whatever Form1.SetFile does to them, they are put back afterwards, and NcdIndex
        ' is restored too.
        If TgrCAD Then
            Dim NcdIndex_Old As Integer = NcdIndex

            Dim PickPnt_Bak As Point2D() = Nothing
            Dim PickPnt_OldBak As List(Of Point2D)() = Nothing

            Dim IncH_Bak As Boolean() = Nothing
            Dim IncH_OldBak As List(Of Boolean)() = Nothing
            Dim IncV_Bak As Boolean() = Nothing
            Dim IncV_OldBak As List(Of Boolean)() = Nothing


            Dim PathCode_Bak As String() = Nothing
            Dim PathCode_OldBak As List(Of String)() = Nothing
            Dim PathCodeSelect_Bak As Integer() = Nothing
            Dim PathCodeSelect_OldBak As List(Of Integer)() = Nothing
            Dim ExtPath_Bak As String() = Nothing
            Dim ExtPath_OldBak As List(Of String)() = Nothing

            If PickPnt IsNot Nothing Then PickPnt_Bak = PickPnt.ToArray
            If PickPnt_Old IsNot Nothing Then PickPnt_OldBak = PickPnt_Old.ToArray

            If IncH IsNot Nothing Then IncH_Bak = IncH.ToArray
            If IncH_Old IsNot Nothing Then IncH_OldBak = IncH_Old.ToArray

            If IncV IsNot Nothing Then IncV_Bak = IncV.ToArray
            If IncV_Old IsNot Nothing Then IncV_OldBak = IncV_Old.ToArray

            If PathCode IsNot Nothing Then PathCode_Bak = PathCode.ToArray
            If PathCode_Old IsNot Nothing Then PathCode_OldBak = PathCode_Old.ToArray

            If PathCodeSelect IsNot Nothing Then PathCodeSelect_Bak = PathCodeSelect.ToArray
            If PathCodeSelectOLD IsNot Nothing Then PathCodeSelect_OldBak = PathCodeSelectOLD.ToArray

            If ExtPathCode IsNot Nothing Then ExtPath_Bak = ExtPathCode.ToArray
            If ExtPathCode_Old IsNot Nothing Then ExtPath_OldBak = ExtPathCode_Old.ToArray

            Dim OpenCAD As New Process
            ' With no associated program, the CAD_Path setting is used. A missing key is added
            ' with a default path and the user is offered a file dialog; an invalid path also
            ' leads to the dialog.
            If FindExecutableFile(BackGroundFilePath) = "" Then
                Dim CadKeyIdx As Integer = Config.GetKeyIndex("CAD_Path"), JwwPath As String = ""
                If CadKeyIdx = -1 Then
                    Config.AddData("CAD_Path", "C:\jww\Jw_win.exe", "")
                    JwwPath = GetCnf("CAD_Path", "")
                    If MsgBox("CADアプリが設定されていません" & vbCrLf & "設定しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Dim OpenDlg As New OpenFileDialog
                        OpenDlg.InitialDirectory = "C:\"
                        If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(JwwPath)) Then
                            OpenDlg.InitialDirectory = System.IO.Path.GetDirectoryName(JwwPath)
                        End If
                        OpenDlg.FileName = ""
                        If System.IO.File.Exists(JwwPath) Then OpenDlg.FileName = System.IO.Path.GetFileName(JwwPath)
                        OpenDlg.Title = "CADアプリケーションを指定してください"
                        If Not OpenDlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                            JwwPath = OpenDlg.FileName
                            ' A chosen shortcut is resolved to its target through WScript.Shell,
                            ' so the stored path is the program itself.
                            If LCase(System.IO.Path.GetExtension(JwwPath)) = ".lnk" Then
                                With CreateObject("WScript.Shell")
                                    JwwPath = .CreateShortcut(JwwPath).TargetPath
                                End With
                            End If
                        End If
                        OpenDlg = Nothing
                    End If
                    ' An invalid choice is stored as "None", so the next click asks again and this
                    ' one ends at the existence check below.
                    If Not System.IO.File.Exists(JwwPath) Then
                        JwwPath = "None"
                    End If
                Else
                    JwwPath = GetCnf("CAD_Path", "")
                    If Not System.IO.File.Exists(JwwPath) Then
                        If MsgBox("CADアプリが有効ではありません" & vbCrLf & "設定しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            Dim OpenDlg As New OpenFileDialog
                            OpenDlg.InitialDirectory = "C:\"
                            If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(JwwPath)) Then
                                OpenDlg.InitialDirectory = System.IO.Path.GetDirectoryName(JwwPath)
                            End If
                            OpenDlg.FileName = ""
                            If System.IO.File.Exists(JwwPath) Then OpenDlg.FileName = System.IO.Path.GetFileName(JwwPath)
                            OpenDlg.Title = "CADアプリケーションを指定してください"
                            If Not OpenDlg.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                                JwwPath = OpenDlg.FileName
                                If LCase(System.IO.Path.GetExtension(JwwPath)) = ".lnk" Then
                                    With CreateObject("WScript.Shell")
                                        JwwPath = .CreateShortcut(JwwPath).TargetPath
                                    End With
                                End If
                            End If
                            OpenDlg = Nothing
                        End If
                    End If
                End If
                ' The path is stored even when it is invalid; editing goes on only when the file
                ' exists.
                Config.SetValue("CAD_Path", JwwPath)
                If Not System.IO.File.Exists(JwwPath) Then Exit Sub
                OpenCAD.StartInfo.FileName = JwwPath
                If Not System.IO.File.Exists(OpenCAD.StartInfo.FileName) Then Exit Sub
                OpenCAD.StartInfo.Arguments = BackGroundFilePath
                ' The picture window is hidden while the CAD program runs.
                MyPict.Visible = False
                OpenCAD.Start()
            Else
                OpenCAD.StartInfo.FileName = BackGroundFilePath
                MyPict.Visible = False
                OpenCAD.Start()
            End If


            ' Blocks this UI thread until the CAD program closes.
            OpenCAD.WaitForExit()
            MyPict.Visible = True
            ' Reloads the edited file; the restoration below must come after it.
            Form1.SetFile(BackGroundFilePath, False)


            ' Only lists that existed before the edit are restored; a list that was Nothing keeps
            ' whatever SetFile left.
            If Not PickPnt_Bak Is Nothing Then PickPnt = PickPnt_Bak.ToList
            If Not PickPnt_OldBak Is Nothing Then PickPnt_Old = PickPnt_OldBak.ToList
            If Not IncH_Bak Is Nothing Then IncH = IncH_Bak.ToList
            If Not IncH_OldBak Is Nothing Then IncH_Old = IncH_OldBak.ToList
            If Not IncV_Bak Is Nothing Then IncV = IncV_Bak.ToList
            If Not IncV_OldBak Is Nothing Then IncV_Old = IncV_OldBak.ToList
            If Not PathCode_Bak Is Nothing Then PathCode = PathCode_Bak.ToList
            If Not PathCode_OldBak Is Nothing Then PathCode_Old = PathCode_OldBak.ToList
            If Not PathCodeSelect_Bak Is Nothing Then PathCodeSelect = PathCodeSelect_Bak.ToList
            If Not PathCodeSelect_OldBak Is Nothing Then PathCodeSelectOLD = PathCodeSelect_OldBak.ToList
            If Not ExtPath_Bak Is Nothing Then ExtPathCode = ExtPath_Bak.ToList
            If Not ExtPath_OldBak Is Nothing Then ExtPathCode_Old = ExtPath_OldBak.ToList

            ' Output and list display are refreshed only after both the lists and NcdIndex are
            ' restored.
            RefreshOutPut()

            NcdIndex = NcdIndex_Old

            PntList.IndexChange()
        End If

    End Sub

    ''' <summary>
    ''' Returns the associated program's path for fileName, or an empty string when there is none.
    ''' </summary>
    Public Shared Function FindExecutableFile(ByVal fileName As String) As String

        Dim result As New StringBuilder(255)
        ' Mono has no shell32: Ret stays 0, read as no associated program.
        On Error Resume Next
        Dim Ret As Integer = FindExecutable(fileName, Nothing, result)
        ' Return values of 32 or less are treated as failure.
        If Ret <= 32 Then Return String.Empty
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Runs a tool from PicTool and stores its Xac result as a put-on entry: the first line goes to
    ''' PutOnName, the tab-containing lines to PutOnXac, and LastPutOn points at the new entry. A
    ''' .xad file is read directly; any other file is started and its .xac output is read.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        If Not PicTool.Count = 0 Then
            Dim arr As String() = PicTool.ToArray
            For IND = 0 To UBound(arr)
                Dim ToolName As String = System.IO.Path.GetFileName(arr(IND))
                RefFileNameClean(ToolName)
                arr(IND) = ToolName
            Next
            Dim MySS As New FormSelect
            MySS.Text = "ツール一覧"
            MySS.ControlBox = False
            Dim Sel As Integer = MySS.ReturnIndex(arr, -1)
            If Not Sel = -1 Then
                Dim SelectTool As String = PicTool(Sel)
                ' A .xad file with only one line adds nothing.
                If LCase(IO.Path.GetExtension(SelectTool)) = ".xad" Then
                    Dim ADD_Data() As String = Split(System.IO.File.ReadAllText(SelectTool), vbCrLf)
                    If ADD_Data.Count > 1 Then
                        Dim AS_DAT As New List(Of String)
                        If PutOnName Is Nothing Then PutOnName = New List(Of String)
                        PutOnName.Add(ADD_Data(0))
                        For Each Line1 In ADD_Data
                            If Not Trim(Line1) = "" Then
                                If Line1.IndexOf(vbTab) <> -1 Then
                                    AS_DAT.Add(Line1)
                                End If
                            End If
                        Next
                        If PutOnXac Is Nothing Then PutOnXac = New List(Of String)
                        PutOnXac.Add(Join(AS_DAT.ToArray, vbCrLf))
                        LastPutOn = PutOnXac.Count - 1
                        Exit Sub
                    End If
                Else

                    Dim ToolProc As New Process
                    ToolProc.StartInfo.FileName = SelectTool
                    ' The tool gets the snap point as "X,Y".
                    ToolProc.StartInfo.Arguments = SnapPnt.X & "," & SnapPnt.Y
                    ' Output path is the tool path with its extension replaced by "xac"; InStrRev
                    ' is 1-based, so the substring keeps the dot, e.g. "C:\t\hole.exe" gives
                    ' "C:\t\hole.xac".
                    Dim DotPos As Integer = InStrRev(SelectTool, ".")
                    Dim AddPath As String = SelectTool.Substring(0, DotPos) & "xac"
                    ' A stale result is deleted first, with a wait of up to about 50 s for it to
                    ' disappear, so an old result cannot be read as new.
                    If System.IO.File.Exists(AddPath) Then System.IO.File.Delete(AddPath)
                    For CCount As Integer = 0 To 1000
                        If Not System.IO.File.Exists(AddPath) Then Exit For
                        System.Threading.Thread.Sleep(50)
                    Next
                    ToolProc.Start()
                    ToolProc.WaitForExit()
                    ToolProc.Dispose()

                    Dim TgrXac As Boolean = False
                    ' After the tool exits, the result file is polled for up to about 5 s; if it
                    ' never appears, nothing is added.
                    For CCount As Integer = 0 To 100
                        If System.IO.File.Exists(AddPath) Then TgrXac = True : Exit For
                        System.Threading.Thread.Sleep(50)
                    Next
                    If TgrXac Then
                        Dim ADD_Data() As String = Split(System.IO.File.ReadAllText(AddPath), vbCrLf)
                        Dim AS_DAT As New List(Of String)
                        For Each Line1 In ADD_Data
                            If Not Trim(Line1) = "" Then
                                If Line1.IndexOf(vbTab) <> -1 Then

                                    AS_DAT.Add(Line1)
                                End If
                            End If
                        Next
                        Dim JoinXac As String = Join(AS_DAT.ToArray, vbCrLf)
                        If PutOnName Is Nothing Then PutOnName = New List(Of String)
                        PutOnName.Add(ADD_Data(0))
                        If PutOnXac Is Nothing Then PutOnXac = New List(Of String)
                        PutOnXac.Add(JoinXac)
                        LastPutOn = PutOnXac.Count - 1


                    End If
                End If
            End If


        End If


    End Sub

    ''' <summary>
    ''' Saves only when the point list shows any text.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If Not PntList.RichTextBox1.Text = "" Then

            SaveXac()
        End If


    End Sub

    ''' <summary>
    ''' Stocked outputs; StockTitle(i) names StockData(i). Both are filled by SetStock, emptied
    ''' entry by entry by ActStockDat, and written on close.
    ''' </summary>
    Public StockData As List(Of String)
    Public StockTitle As List(Of String)
    ''' <summary>
    ''' Adds an entry with a unique, non-empty title. When "Path" is taken, "Path01" is tried, then
    ''' "Path02" and so on; an empty title also gets numbered, e.g. "01".
    ''' </summary>
    Private Sub SetStock(VarStr As String, Optional SetTitle As String = "")

        If StockTitle Is Nothing Then StockTitle = New List(Of String)
        If StockData Is Nothing Then StockData = New List(Of String)
        Dim tgr_Title As String = SetTitle
        Dim tgr_Cnt As Integer = 1

        ' The title is asked for only when the split template contains [DataCaption] (so the title
        ' appears in the file) and SetStockTitle is on.
        If Not CStr(GetCnf("StockDataSplit", "\n\n\n[DataCaption]\n")).IndexOf("[DataCaption]") = -1 And LCase(GetCnf("SetStockTitle", "OFF")) = "on" Then
            tgr_Title = InputStr("表題を入力してください" & vbCrLf & "(ストックリスト表示のみ)", tgr_Title, ImeMode.NoControl)
        End If

        Do Until StockTitle.IndexOf(tgr_Title) = -1 And Not tgr_Title = ""
            tgr_Title = SetTitle & tgr_Cnt.ToString("00")
            tgr_Cnt += 1
        Loop
        StockTitle.Add(tgr_Title)
        StockData.Add(VarStr)
    End Sub

    ''' <summary>
    ''' Set elsewhere to centre the next template selector on screen; PathData and PointData reset
    ''' it after use.
    ''' </summary>
    Public TgrCentCheck As Boolean
    ''' <summary>
    ''' Display name of the template last chosen by PathData or PointData. The MouseUp handlers use
    ''' it as caption or stock title and then clear it; it is not cleared in the unknown-mode
    ''' branch.
    ''' </summary>
    Public Capt As String

    ''' <summary>
    ''' Generates the path text and routes it by mode: 0 save, 1 clipboard, 2 stock, 3 by mouse
    ''' button (left save, right clipboard, middle stock), 4 send to Export.
    ''' </summary>
    Private Sub Button8_MouseUp(sender As Object, e As MouseEventArgs) Handles Button8.MouseUp
        If PntList.RichTextBox1.Text = "" Then Exit Sub



        Dim DataStr As String = PathData
        If DataStr = "" Then Exit Sub
        ' MouseUp is used instead of Click so mode 3 can tell right and middle clicks apart.
        Select Case TgrOutPut
            Case 0
                SaveNCD(DataStr, Capt)
            Case 1
                Clipboard.SetText(DataStr)
                mInfo("パスをクリップしました", "Information", Val(GetCnf("InfoTime", "2")))
            Case 2

                SetStock(DataStr, IIf(Capt = "", "Path", Capt))
                mInfo("パスをストックしました", "Information", Val(GetCnf("InfoTime", "2")))
            Case 3
                Select Case e.Button
                    Case MouseButtons.Left
                        SaveNCD(DataStr, Capt)
                    Case MouseButtons.Right
                        Clipboard.SetText(DataStr)
                        mInfo("パスをクリップしました", "Information", Val(GetCnf("InfoTime", "2")))
                    Case MouseButtons.Middle
                        SetStock(DataStr, IIf(Capt = "", "Path", Capt))
                        mInfo("パスをストックしました", "Information", Val(GetCnf("InfoTime", "2")))
                End Select
            ' Mode 4 depends on Export, which the setter creates when entering that mode.
            Case 4
                Export.ActExoprt(DataStr & vbCrLf)
            Case Else
                If TgrDebug Then Stop
                Exit Sub
        End Select
        Capt = ""


    End Sub

    ''' <summary>
    ''' Same routing as Button8 but with PointData; stocked entries default to the title "Point".
    ''' </summary>
    Private Sub Button7_MouseUp(sender As Object, e As MouseEventArgs) Handles Button7.MouseUp
        If PntList.RichTextBox1.Text = "" Then Exit Sub

        Dim DataStr As String = PointData
        If DataStr = "" Then Exit Sub
        Select Case TgrOutPut
            Case 0
                SaveNCD(DataStr, Capt)
            Case 1
                Clipboard.SetText(DataStr)
                mInfo("ポイントをクリップしました", "Information", Val(GetCnf("InfoTime", "2")))
            Case 2
                SetStock(DataStr, IIf(Capt = "", "Point", Capt))
                mInfo("ポイントをストックしました", "Information", Val(GetCnf("InfoTime", "2")))
            Case 3
                Select Case e.Button
                    Case MouseButtons.Left
                        SaveNCD(DataStr, Capt)
                    Case MouseButtons.Right
                        Clipboard.SetText(DataStr)
                        mInfo("ポイントをクリップしました", "Information", Val(GetCnf("InfoTime", "2")))
                    Case MouseButtons.Middle
                        SetStock(DataStr, IIf(Capt = "", "Point", Capt))
                        mInfo("ポイントをストックしました", "Information", Val(GetCnf("InfoTime", "2")))
                End Select
            Case 4
                Export.ActExoprt(DataStr & vbCrLf)
            Case Else
                If TgrDebug Then Stop
                Exit Sub
        End Select
        Capt = ""



    End Sub

    ''' <summary>
    ''' Hides the menu, picture, console and point list, then opens the template editor modally over
    ''' this form.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim NewRep As New FormRepEdit
        Me.Hide()
        MyPict.Hide()
        MyConsole.Hide()
        PntList.Hide()
        NewRep.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Lets the user pick a stocked entry and then save it alone, copy it, or delete it. After save
    ''' or copy, the entry is removed from the stock too; declining the delete confirmation keeps
    ''' it.
    ''' </summary>
    Private Sub ActStockDat()
        If StockTitle Is Nothing Then Exit Sub
        If StockTitle.Count = 0 Then Exit Sub

        Dim SelectIndex As Integer = -1

        Dim MySS As New FormSelect
        MySS.Text = "データを選択してください"
        MySS.Location = Cursor.Position
        SelectIndex = MySS.ReturnIndexPosAnc(StockTitle.ToArray, -1)


        If SelectIndex = -1 Then Exit Sub
        Dim ImgSel As Integer = -1
        ' The same selector is reused for the second question, placed around the cursor.
        With MySS
            .Text = "選択してください"
            .Location = Cursor.Position
            .Left -= .Width / 2
            .Top -= 20
            ImgSel = .ReturnIndexPosAnc({"単独保存", "単独クリップ", "削除"}, -1)
        End With
        Select Case ImgSel
            Case 0
                SaveNCD(StockData(SelectIndex), StockTitle(SelectIndex))
            Case 1
                Clipboard.SetText(StockData(SelectIndex))
            Case 2
                If MsgBox("データを除去します", MsgBoxStyle.YesNo, "データ削除") = MsgBoxResult.No Then Exit Sub
            Case Else
                Exit Sub
        End Select
        StockTitle.RemoveAt(SelectIndex)
        StockData.RemoveAt(SelectIndex)
    End Sub

    ''' <summary>
    ''' Backing field for TgrOutPut: 0 save, 1 clip, 2 stock, 3 by button, 4 export.
    ''' </summary>
    Private VarTgrOutPut As Integer
    ''' <summary>
    ''' Setting the mode updates the context-menu check, tooltips, TextBox1, the OutPutMode setting
    ''' and the Export window. Once ChkIni is True, it also shows a mode message.
    ''' </summary>
    Private Property TgrOutPut As Integer
        Get
            Return VarTgrOutPut
        End Get
        Set(value As Integer)

            ' Choosing Stock while already in Stock opens the stock list rather than switching
            ' modes.
            If value = 2 And TgrOutPut = 2 Then ActStockDat()

            ' After Load, choosing the current mode again does nothing; during Load the value is
            ' always applied.
            If ChkIni And value = TgrOutPut Then Exit Property

            ' All checks are cleared, then the Select Case below checks the one item that matches
            ' the mode.
            For Each Base As ToolStripItem In ContextMenuStrip1.Items
                If TypeOf Base Is ToolStripMenuItem Then
                    CType(Base, ToolStripMenuItem).Checked = False
                End If
            Next

            VarTgrOutPut = value
            Config.SetValue("OutPutMode", value.ToString)

            ' Entering mode 4 creates a new Export window to the left of this form; any other mode
            ' disposes an existing one.
            If value = 4 Then
                Export = New FormExport
                Export.Location = Me.Location
                With Export
                    .Left -= (Export.Width + 2)
                    .Show()
                End With
            Else
                If Not Export Is Nothing Then Export.Dispose()
            End If
            Select Case value
                Case 0
                    保存ToolStripMenuItem.Checked = True
                    TT.SetToolTip(Button8, "ツールパスをSaveします")
                    TT.SetToolTip(Button7, "ポイントデータをSaveします")
                    TextBox1.Text = "保存"
                    If ChkIni Then mInfo("Saveモード" & vbCrLf & "NCデータは保存出力します", "", Val(GetCnf("InfoTime", "2")))
                Case 1
                    クリップToolStripMenuItem.Checked = True
                    TT.SetToolTip(Button8, "ツールパスをクリップボードにコピーします")
                    TT.SetToolTip(Button7, "ポイントデータをクリップボードにコピーします")
                    TextBox1.Text = "クリップ"
                    If ChkIni Then mInfo("Clipモード" & vbCrLf & "NCデータはクリップボードにコピーされます", "", Val(GetCnf("InfoTime", "2")))
                Case 2
                    ストックToolStripMenuItem.Checked = True
                    TT.SetToolTip(Button8, "ツールパスを保持します" & vbCrLf & "終了時に一括Saveします")
                    TT.SetToolTip(Button7, "ポイントデータを保持します" & vbCrLf & "終了時に一括Saveします")
                    TextBox1.Text = "ストック"
                    If ChkIni Then mInfo("Stockモード" & vbCrLf & "NCデータ一時メモリされて" & vbCrLf & "終了時に一つのファイルとして出力されます", "", Val(GetCnf("InfoTime", "2")))
                Case 3
                    ボタン指定ToolStripMenuItem.Checked = True
                    TT.SetToolTip(Button8, "ツールパスを生成します" & vbCrLf & "左クリックで保存します" & vbCrLf & "右クリックでクリップボードにコピーされます")
                    TT.SetToolTip(Button7, "ポイントデータを生成します" & vbCrLf & "左クリックで保存します" & vbCrLf & "右クリックでクリップボードにコピーされます")
                    TextBox1.Text = "クリック指定"
                    If ChkIni Then mInfo("クリック選択" & vbCrLf & "左クリック→保存" & vbCrLf & "右クリック→クリップボードにコピー", "", Val(GetCnf("InfoTime", "2")))
                Case 4
                    エクスポートToolStripMenuItem.Checked = True
                    TT.SetToolTip(Button8, "ツールパスをアプリに送信します")
                    TT.SetToolTip(Button7, "ポイントデータをアプリに送信します")
                    TextBox1.Text = "エクスポート"
                    If ChkIni Then mInfo("エクスポートモード" & vbCrLf & "NCデータはアプリに送信されます", "", Val(GetCnf("InfoTime", "2")))
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Shows the help caption list, then opens the help text with the chosen caption selected and
    ''' scrolled into view, and moves the cursor onto the help window.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim MySS As New FormSelect
        MySS.Text = "ヘルプ項目を選択"
        With MySS
            .Width = .Width * 1.25
        End With
        MySS.ListBox1.Width = MySS.Width - (MySS.ListBox1.Left + 20)

        Dim Sel As Integer = MySS.ReturnIndex(HelpCaption.ToArray, -1)
        If Sel = -1 Then Exit Sub

        Dim SelStr As String = HelpCaption(Sel)
        Dim SelIndex As Integer = HelpIndex(Sel)

        Dim ReadIndex As Integer = 0
        ' HelpIndex gives the caption's line number; its character offset is the sum of the
        ' earlier line lengths plus one per LF. Example: lines "ab" and "cde" before it give 3 + 4
        ' = 7.
        Dim HelpLines() As String = Split(HelpString, vbLf)

        If Not SelIndex = 0 Then
            For IND As Integer = 0 To SelIndex - 1
                ReadIndex += Len(HelpLines(IND)) + 1
            Next
        End If

        If Not HelpConsole Is Nothing Then HelpConsole.Dispose()
        HelpConsole = New FormHelp
        HelpConsole.rtb.Text = HelpString

        HelpConsole.rtb.SelectionStart = ReadIndex
        HelpConsole.rtb.SelectionLength = Len(SelStr)
        HelpConsole.rtb.ScrollToCaret()

        ' The help window is sized to fill the space to the left of the menu.
        HelpConsole.Width = Me.Left - 4
        HelpConsole.Show()

        Dim CurPos As Point = HelpConsole.Location
        CurPos.X += HelpConsole.Width / 2
        CurPos.Y += 100
        Cursor.Position = CurPos
        HelpConsole.Activate()
    End Sub

    ''' <summary>
    ''' Export follows the menu's visibility; errors, such as from an already disposed window, are
    ''' ignored.
    ''' </summary>
    Private Sub FormMenu_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Export Is Nothing Then
            On Error Resume Next
            Export.Visible = Me.Visible
            On Error GoTo 0
        End If

    End Sub

    ''' <summary>
    ''' Button14 and a click on TextBox1 both open the mode menu at the cursor.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        ContextMenuStrip1.Show(Cursor.Position)
    End Sub

    ''' <summary>
    ''' Each mode menu item assigns its mode through the TgrOutPut setter.
    ''' </summary>
    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        TgrOutPut = 0
    End Sub

    Private Sub クリップToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles クリップToolStripMenuItem.Click
        TgrOutPut = 1
    End Sub

    Private Sub ストックToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ストックToolStripMenuItem.Click
        TgrOutPut = 2
    End Sub

    Private Sub エクスポートToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles エクスポートToolStripMenuItem.Click
        TgrOutPut = 4
    End Sub

    Private Sub ボタン指定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ボタン指定ToolStripMenuItem.Click
        TgrOutPut = 3
    End Sub

    ''' <summary>
    ''' TextBox1 only displays the mode, so focus is dropped as soon as it is received.
    ''' </summary>
    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus
        Me.ActiveControl = Nothing
    End Sub

    Private Sub TextBox1_Click(sender As Object, e As EventArgs) Handles TextBox1.Click
        ContextMenuStrip1.Show(Cursor.Position)
    End Sub
End Class
