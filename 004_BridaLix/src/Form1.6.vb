Imports System.IO
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by the clip button (and the guide's clip item). TgrMode leaves it unchanged in modes 3,
    ''' 4 and 5 and clears it in modes 0, 1, 2 and 6.
    ''' </summary>
    Private TgrClip As Boolean

    ''' <summary>
    ''' Running applications that have a main window, this process excepted. Filled into the
    ''' export picker by SearchProcess and RefreshProcess.
    ''' </summary>
    Private Function GetAllProcesses() As List(Of Process)
        Dim Ret As New List(Of Process)
        Dim MyId As Integer = Process.GetCurrentProcess.Id
        For Each Proc As Process In Process.GetProcesses
            If Proc.Id = MyId Then Continue For
            ' Mono gives every process the title "null" but no window handle.
            If Proc.MainWindowTitle = "" OrElse Proc.MainWindowHandle = IntPtr.Zero Then Continue For
            Ret.Add(Proc)
        Next
        Return Ret
    End Function

#Region "モード切替"
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        TgrMode = 0 '保存
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        TgrMode = 1 '履歴
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TgrMode = 2 'ツール
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        TgrClip = True
        TgrMode = 3 'クリップ
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        TgrMode = 4 'ガイド
    End Sub
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        TgrMode = 5 'ヘルプ
    End Sub
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        TgrMode = 6 'エクスポート
    End Sub

    ''' <summary>
    ''' The drawing's Back button shows this form again: the current mode's list is rebuilt, so a
    ''' file opened meanwhile appears in the history.
    ''' </summary>
    Private Sub Form1_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible AndAlso TgrMode <> -1 Then TgrMode = TgrMode
    End Sub
#End Region

#Region "リスト選択"
    ''' <summary>
    ''' Runs the clicked item of the current mode. The item index is also the index into the list
    ''' the mode was filled from (DatVend/DatCapt, history, PicTool, HelpCaption).
    ''' </summary>
    Private Sub ListBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseClick
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim Idx As Integer = ListBox1.IndexFromPoint(e.Location)
        If Idx = ListBox.NoMatches Then Exit Sub
        ListboxLast = ListBox1.Items(Idx).ToString
        Select Case TgrMode
            Case 0, 3, 6
                ActVendor(Idx)
            Case 1
                Dim FilePath As String = MyHistory.DatList(Idx)
                If File.Exists(FilePath) = False Then
                    MsgBox("ファイルが見つかりません" & vbCrLf & FilePath)
                    MyHistory.RemoveData(FilePath)
                    TgrMode = 1
                    Exit Sub
                End If
                SetFile(FilePath)
            Case 2
                ActTool(Idx)
            Case 4
                ActGuide(Array.IndexOf(OpArr, ListboxLast.Substring(Len("  ・ "))))
            Case 5
                ActHelp(Idx)
        End Select
    End Sub

    ''' <summary>
    ''' Vendor template: it is opened in the editor (modal) through the temp file, and the edited
    ''' text is saved (0), clipped (3) or pasted into the chosen application (6).
    ''' </summary>
    Private Sub ActVendor(VarIndex As Integer)
        Dim SendProc As Process = Nothing
        If TgrMode = 6 Then
            Dim iSel As Integer = -1
            If ProcSelect IsNot Nothing Then iSel = ProcSelect.ListBox1.SelectedIndex
            ' The placeholder item has no SendList entry.
            If iSel < 0 OrElse iSel >= SendList.Count Then
                MsgBox("出力先のアプリを選択してください")
                Exit Sub
            End If
            SendProc = SendList(iSel)
        End If

        OpenInTheEditor(CreateTemp(DatVend(VarIndex)), True)
        Dim Dat As String = DeleteTemp()
        If Trim(Dat) = "" Then Exit Sub
        ' 改行コードは設定(EOL)に合わせる
        Dat = Replace(Replace(Dat, vbCrLf, vbLf), vbCr, vbLf)
        If UCase(GetCnf("EOL", "CrLf")) = "CRLF" Then Dat = Replace(Dat, vbLf, vbCrLf)
        If UCase(GetCnf("EOL", "")) = "CR" Then Dat = Replace(Dat, vbLf, vbCr)

        Select Case TgrMode
            Case 0
                SaveVendorNCD(Dat, DatCapt(VarIndex))
            Case 3
                Clipboard.SetText(Dat)
                mInfo("NCデータをクリップしました", "Information", Val(GetCnf("InfoTime", "2")))
            Case 6
                Clipboard.SetText(Dat)
                Dim hWnd As IntPtr = SendProc.MainWindowHandle
                If IsIconic(hWnd) Then ShowWindow(hWnd, SW_RESTORE)
                SetForegroundWindow(hWnd)
                SendKeys.SendWait("^v")
                Common.Config.SetValue("LastSend", SendProc.ProcessName)
        End Select
    End Sub

    ''' <summary>
    ''' Saves to the Directory setting as caption + SaveExt (a number is added while the name is
    ''' taken), with the SaveCode encoding; SetFileName=ON asks for the name.
    ''' </summary>
    Private Sub SaveVendorNCD(VarData As String, VarCaption As String)
        Dim SaveExt As String = "." & GetCnf("SaveExt", "nc")
        Dim OutPath As String = GetOutPutPath(GetCnf("Directory", "Desktop")) & "\"
        Dim CapSt As String = Replace(Replace(VarCaption, " ", "_"), ".", "．")
        Dim FullPath As String = OutPath & CapSt & SaveExt
        Dim Num As Integer = 0
        While File.Exists(FullPath)
            FullPath = OutPath & CapSt & Num.ToString("0000") & SaveExt
            Num += 1
        End While
        If LCase(GetCnf("SetFileName", "OFF")) = "on" Then
            Dim MySvF As New SaveFileDialog
            MySvF.FileName = Path.GetFileName(FullPath)
            MySvF.InitialDirectory = Path.GetDirectoryName(FullPath)
            MySvF.Title = "保存先のファイルを選択してください"
            MySvF.Filter = "NCデータ(" & SaveExt & ")|*" & SaveExt & "|すべてのファイル(*.*)|*.*"
            If MySvF.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            FullPath = MySvF.FileName
        End If
        File.WriteAllText(FullPath, VarData, Encoding.GetEncoding(GetCnf("SaveCode", "shift_jis")))
        mInfo("NCデータを保存しました" & vbCrLf & FullPath, "Information", Val(GetCnf("InfoTime", "2")))
    End Sub

    ''' <summary>
    ''' A .xad tool is read as it is; any other tool is run and writes "tool.xac" beside itself
    ''' (as FormMenu's tool button expects). The result opens as a new Xac drawing.
    ''' </summary>
    Private Sub ActTool(VarIndex As Integer)
        Dim SelectTool As String = PicTool(VarIndex)
        Dim ToolName As String = Path.GetFileName(SelectTool)
        RefFileNameClean(ToolName)
        If LCase(Path.GetExtension(SelectTool)) = ".xad" Then
            SetXacDat(File.ReadAllText(SelectTool), ToolName)
            Exit Sub
        End If
        Dim AddPath As String = SelectTool.Substring(0, InStrRev(SelectTool, ".")) & "xac"
        If File.Exists(AddPath) Then File.Delete(AddPath)
        Dim ToolProc As New Process
        ToolProc.StartInfo.FileName = SelectTool
        ToolProc.StartInfo.Arguments = "0,0"
        ToolProc.Start()
        ToolProc.WaitForExit()
        ToolProc.Dispose()
        ' About 5 s of polling for the file after the tool exits.
        For CCount As Integer = 0 To 100
            If File.Exists(AddPath) Then
                SetXacDat(File.ReadAllText(AddPath), ToolName)
                Exit Sub
            End If
            Threading.Thread.Sleep(50)
        Next
    End Sub

    ''' <summary>
    ''' Guide actions, by OpArr index.
    ''' </summary>
    Private Sub ActGuide(VarOpIndex As Integer)
        Select Case VarOpIndex
            Case 0 'CADデータを読み込む
                LoadFileDialog()
            Case 1 'NCデータを直接生成して保存
                TgrMode = 0
            Case 2 'NCデータを生成してクリップ
                TgrClip = True
                TgrMode = 3
            Case 3 '以前開いたファイルを読み込む
                TgrMode = 1
            Case 4 '定義された形状図形を読み込む
                TgrMode = 2
            Case 5 '前回の作業状態を復元する
                RestoreLastXac()
            Case 6 '出力座標系を編集する
                EditGeometry()
        End Select
    End Sub

    ''' <summary>
    ''' Opens the help window at the caption, as FormMenu's help button does.
    ''' </summary>
    Private Sub ActHelp(VarIndex As Integer)
        Dim SelStr As String = HelpCaption(VarIndex)
        Dim Lines() As String = Split(HelpString, vbLf)
        Dim ReadIndex As Integer = 0
        For IND As Integer = 0 To HelpIndex(VarIndex) - 1
            ReadIndex += Len(Lines(IND)) + 1
        Next
        If HelpConsole IsNot Nothing Then HelpConsole.Dispose()
        HelpConsole = New FormHelp
        HelpConsole.rtb.Text = HelpString
        HelpConsole.rtb.SelectionStart = ReadIndex
        HelpConsole.rtb.SelectionLength = Len(SelStr)
        HelpConsole.rtb.ScrollToCaret()
        HelpConsole.Show()
        HelpConsole.Activate()
    End Sub
#End Region

#Region "ボタン"
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        LoadFileDialog()
    End Sub

    Private Sub LoadFileDialog()
        Dim Ext As New List(Of String)({"jww", "dxf", "dwg", "xac"})
        Ext.AddRange(Split(LCase(GetCnf("Data_Ext", "NC,NCD,DAT")), ","))
        Dim Dlg As New OpenFileDialog
        Dlg.Title = "ファイルを選択してください"
        Dlg.Filter = "CAD・NCデータ|*." & Join(Ext.ToArray, ";*.") & "|すべてのファイル(*.*)|*.*"
        If Dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        SetFile(Dlg.FileName)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        RestoreLastXac()
    End Sub

    ''' <summary>
    ''' Restores the state FormMenu wrote at the last close (Files\LastXac.xac).
    ''' </summary>
    Private Sub RestoreLastXac()
        SetXacDat(File.ReadAllText(GetFullPath("LastXac.xac", "\Files\")), "LastXac")
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ContextMenuStrip1.Show(Cursor.Position)
    End Sub

    ''' <summary>
    ''' The form has no border: a right click on it opens the maintenance menu.
    ''' </summary>
    Private Sub Form1_MouseClick(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = MouseButtons.Right Then ContextMenuStrip1.Show(Cursor.Position)
    End Sub
#End Region

#Region "保守メニュー"
    Private Sub ジオメトリToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ジオメトリToolStripMenuItem.Click
        EditGeometry()
    End Sub

    ''' <summary>
    ''' Geometry.dat is edited in the editor (modal) and read again.
    ''' </summary>
    Private Sub EditGeometry()
        Dim GeomFile As String = GetFullPath("Geometry.dat", "\Files\")
        OpenInTheEditor(GeomFile, True)
        Common.Geom.FilePath = GeomFile
    End Sub

    Private Sub 設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 設定ToolStripMenuItem.Click
        Common.Config.ShowDialog(Me)
    End Sub

    Private Sub 主要項目セットToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 主要項目セットToolStripMenuItem.Click
        ConfigSet()
    End Sub

    Private Sub 親フォルダ展開ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 親フォルダ展開ToolStripMenuItem.Click
        ' A folder opens in the file manager; where none is registered (Linux without one) nothing opens.
        On Error Resume Next
        Process.Start(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location))
    End Sub

    Private Sub 実行パス表示ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 実行パス表示ToolStripMenuItem.Click
        MsgBox(Reflection.Assembly.GetExecutingAssembly.Location, MsgBoxStyle.Information, "実行パス")
    End Sub

    ''' <summary>
    ''' Deletes what the loaders leave in Files: the DWG conversion (Tmp.dxf, Tmp.dwg, CnvTmp), the
    ''' JWW exchange files and the editor temp file.
    ''' </summary>
    Private Sub 一時データクリアToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 一時データクリアToolStripMenuItem.Click
        Dim TmpFiles() As String = {"Tmp.dxf", "Tmp.dwg", "JwwAnalyze\file.txt", "JwwAnalyze\Temp.txt", GetCnf("TempFile", "Tmp.txt")}
        For Each TmpFile As String In TmpFiles
            Dim TmpPath As String = GetFullPath(TmpFile, "\Files\")
            If File.Exists(TmpPath) Then File.Delete(TmpPath)
        Next
        Dim CnvTmp As String = GetFullPath("CnvTmp", "\Files\")
        If Directory.Exists(CnvTmp) Then Directory.Delete(CnvTmp, True)
        mInfo("一時データを削除しました", "Information", Val(GetCnf("InfoTime", "2")))
    End Sub
#End Region

#Region "プロセス選択メニュー"
    ''' <summary>
    ''' Adds the selected process name to ExcludeProcess (comma list).
    ''' </summary>
    Private Sub 除外ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 除外ToolStripMenuItem.Click
        Dim iSel As Integer = ProcSelect.ListBox1.SelectedIndex
        If iSel < 0 OrElse iSel >= SendList.Count Then Exit Sub
        Dim ExcludeValue As String = GetCnf("ExcludeProcess", "")
        If ExcludeValue <> "" Then ExcludeValue &= ","
        Common.Config.SetValue("ExcludeProcess", ExcludeValue & SendList(iSel).ProcessName)
        RefreshProcess()
    End Sub

    Private Sub すべて表示ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles すべて表示ToolStripMenuItem.Click
        Common.Config.SetValue("ExcludeProcess", "")
        RefreshProcess()
    End Sub

    ''' <summary>
    ''' Makes the selected application the export target (Export = its executable path), which the
    ''' picker then preselects.
    ''' </summary>
    Private Sub 指定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 指定ToolStripMenuItem.Click
        Dim iSel As Integer = ProcSelect.ListBox1.SelectedIndex
        If iSel < 0 OrElse iSel >= SendList.Count Then Exit Sub
        Try
            Common.Config.SetValue("Export", SendList(iSel).MainModule.FileName)
        Catch ex As Exception
            MsgBox("このプロセスは指定できません" & vbCrLf & SendList(iSel).ProcessName)
        End Try
        RefreshProcess()
    End Sub
#End Region

End Class
