' Runs the main window: it handles command-line arguments at load, keeps a current mode as the one
' highlighted button among seven, and refills ListBox1 and its tooltip for that mode. Form1_Load
' first deals with shortcut and file arguments that replace files on disk and then end or close
' the program; otherwise it picks a start mode and assigns TgrMode. Assigning TgrMode recolours
' the buttons, drops the process window except in mode 6, and calls one SetConsole* filler; mode 6
' also calls SearchProcess to open a FormSelect listing running processes. RefreshProcess rebuilds
' that list in place, and SendList and the list items stay index-aligned throughout.
Imports System.IO
Imports System.Math
Imports System.Text

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ButtonClose As Button
    Friend WithEvents ButtonMin As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ジオメトリToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 主要項目セットToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 親フォルダ展開ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 実行パス表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents 一時データクリアToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 除外ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents すべて表示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 指定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As Label

    ''' <summary>
    ''' Win32 entry points: IsIconic reports whether a window is minimized, ShowWindow with
    ''' SW_RESTORE (9) restores it, SetForegroundWindow activates it, and FindExecutable writes the
    ''' program associated with a file into the StringBuilder.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="IsIconic")>
    Private Shared Function IsIconic(ByVal hWnd As IntPtr) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="ShowWindow")>
    Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="FindExecutable")>
    Private Shared Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As StringBuilder) As Integer
    End Function
    ''' <summary>
    ''' Secondary window listing running processes; it exists only while mode 6 is active, because
    ''' TgrMode disposes it for every other mode.
    ''' </summary>
    Private ProcSelect As FormSelect
    ''' <summary>
    ''' Processes shown in ProcSelect.ListBox1, in the same order, so a list index is also a
    ''' SendList index; the placeholder item is added only when this list is empty.
    ''' </summary>
    Private SendList As List(Of Process)
    Private Const SW_RESTORE As Integer = 9
    Private _anchorX As Integer
    Private _anchorY As Integer
    Private ListboxLast As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Any earlier window is disposed first, so repeated calls never leave two process windows
    ''' open.
    ''' </summary>
    Private Sub SearchProcess()
        If ProcSelect Is Nothing = False Then
            ProcSelect.Dispose()
            ProcSelect = Nothing
        End If
        Dim cnfValue As String = GetCnf("ExcludeProcess", "")
        ' Excluded names are matched exactly against ProcessName; a blank setting splits to a
        ' single empty entry, which excludes nothing.
        Dim arrValue() As String = Split(cnfValue, ",")
        Dim ExcludeList As List(Of String) = arrValue.ToList
        Dim LastSend As String = GetCnf("LastSend", "")
        SendList = New List(Of Process)
        ProcSelect = New FormSelect
        ProcSelect.TopMost = False
        ProcSelect.Top = Me.Top
        ' The process window is docked to the right edge of the main form at the same top.
        ProcSelect.Left = Me.Left + Me.Width
        ProcSelect.TgrDontClose = True
        ProcSelect.Text = "実行中プロセス"
        ProcSelect.ListBox1.ContextMenuStrip = ContextMenuStrip2
        For Each Proc As Process In GetAllProcesses()
            If ExcludeList.IndexOf(Proc.ProcessName) <> -1 Then Continue For
            SendList.Add(Proc)
            ProcSelect.ListBox1.Items.Add(Proc.ProcessName)
        Next
        If SendList.Count = 0 Then
            ProcSelect.ListBox1.Items.Add("表示可能なプロセスがありません")
        End If
        ' A non-empty Export path takes priority over the remembered LastSend name when choosing
        ' the initial selection.
        Dim ExportPath As String = GetCnf("Export", "")
        If ExportPath = "" Then
            If LastSend <> "" Then
                Dim Idx As Integer = ProcSelect.ListBox1.Items.IndexOf(LastSend)
                If Idx <> -1 Then
                    ProcSelect.ListBox1.SelectedIndex = Idx
                End If
            End If
        Else
            For i As Integer = 0 To SendList.Count - 1
                Try
                    ' Reading MainModule can throw for processes this program may not inspect;
                    ' those are skipped silently so the search continues with the next one.
                    If SendList(i).MainModule.FileName = ExportPath Then
                        ProcSelect.ListBox1.SelectedIndex = i
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
        ' A single visible process is always selected, overriding whatever the Export or LastSend
        ' lookup chose.
        If SendList.Count = 1 Then
            ProcSelect.ListBox1.SelectedIndex = 0
        End If
        ' Both heights grow by 15 per item; for example, 4 processes give a window height of 109
        ' and a list height of 65, and the empty placeholder counts as one item.
        ProcSelect.Height = ProcSelect.ListBox1.Items.Count * 15 + 49
        ProcSelect.ListBox1.Height = ProcSelect.ListBox1.Items.Count * 15 + 5
        ProcSelect.Show()
    End Sub
    ''' <summary>
    ''' Rebuilds the process list while keeping the user's choice; it does nothing unless
    ''' SearchProcess has created the window.
    ''' </summary>
    Private Sub RefreshProcess()
        If ProcSelect Is Nothing Then Exit Sub
        Dim iBox As Integer = ProcSelect.ListBox1.SelectedIndex
        If iBox <> -1 Then
            ' The placeholder text is not a process, so selecting it counts as no selection and
            ' keeps SendList from being indexed out of range.
            If ProcSelect.ListBox1.SelectedItem.ToString = "表示可能なプロセスがありません" Then iBox = -1
        End If
        Dim SelectF As Process = Nothing
        If iBox <> -1 Then
            ' The Process object is captured before SendList is replaced, so the old choice can be
            ' found again by Id even if its list position moves.
            SelectF = SendList(iBox)
        End If
        ProcSelect.ListBox1.Items.Clear()
        ProcSelect.Top = Me.Top
        ProcSelect.Left = Me.Left + Me.Width
        Dim AdjProcess As List(Of Process) = GetAllProcesses()
        Dim ExcludeList As New List(Of String)
        Dim cnfValue As String = GetCnf("ExcludeProcess", "")
        Dim arrValue() As String = Split(cnfValue, ",")
        ExcludeList.AddRange(arrValue)
        SendList = New List(Of Process)
        For Each Proc As Process In AdjProcess
            If ExcludeList.IndexOf(Proc.ProcessName) <> -1 Then Continue For
            SendList.Add(Proc)
            ProcSelect.ListBox1.Items.Add(Proc.ProcessName)
        Next
        If SendList.Count = 0 Then
            ProcSelect.ListBox1.Items.Add("表示可能なプロセスがありません")
        End If
        ProcSelect.Height = ProcSelect.ListBox1.Items.Count * 15 + 49
        ProcSelect.ListBox1.Height = ProcSelect.ListBox1.Items.Count * 15 + 5
        Dim ExportPath As String = GetCnf("Export", "")
        If ExportPath = "" Then
            Dim LastSend As String = GetCnf("LastSend", "")
            ' With nothing selected before, only the LastSend name is tried, and the method
            ' returns as soon as it matches; the single-process auto-select in the other branch is
            ' not applied on this path.
            If iBox = -1 Then
                ProcSelect.ListBox1.SelectedIndex = -1
                If LastSend <> "" Then
                    Dim Idx As Integer = ProcSelect.ListBox1.Items.IndexOf(LastSend)
                    If Idx <> -1 Then
                        ProcSelect.ListBox1.SelectedIndex = Idx
                        Exit Sub
                    End If
                End If
            Else
                Dim x As Integer = -1
                If SelectF Is Nothing = False Then
                    For i As Integer = 0 To SendList.Count - 1
                        ' Matching is by process Id, not by name, so two running instances of the
                        ' same program stay distinct.
                        If SendList(i).Id = SelectF.Id Then
                            x = i
                            Exit For
                        End If
                    Next
                End If
                ' x stays -1 when the chosen process has exited, which clears the selection unless
                ' exactly one process remains.
                ProcSelect.ListBox1.SelectedIndex = x
                If SendList.Count = 1 Then
                    ProcSelect.ListBox1.SelectedIndex = 0
                End If
            End If
        Else
            For i As Integer = 0 To SendList.Count - 1
                Try
                    If SendList(i).MainModule.FileName = ExportPath Then
                        ProcSelect.ListBox1.SelectedIndex = i
                        Exit For
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub
    ''' <summary>
    ''' The mode is the index of the highlighted button: 0 Button5, 1 Button6, 2 Button7, 3 Button2,
    ''' 4 Button4, 5 Button8, 6 Button11.
    ''' </summary>
    Private Property TgrMode As Integer
        Get
            Dim TgrButtons() As Button = {Button5, Button6, Button7, Button2, Button4, Button8, Button11}
            For i As Integer = 0 To UBound(TgrButtons)
                ' The getter returns the first button whose colour differs from the form
                ' background, or -1 when none is highlighted.
                If TgrButtons(i).BackColor <> Me.BackColor Then
                    Return i
                End If
            Next
            Return -1
        End Get
        Set(value As Integer)
            Dim TgrButtons() As Button = {Button5, Button6, Button7, Button2, Button4, Button8, Button11}
            For i As Integer = 0 To UBound(TgrButtons)
                Dim cl As Color = Me.BackColor
                If i = value Then
                    cl = Color.YellowGreen
                End If
                ' Every button is reset to the form colour and only the chosen one turns
                ' YellowGreen, so the getter sees exactly one highlighted button.
                TgrButtons(i).BackColor = cl
            Next
            ' Leaving or re-entering any mode other than 6 disposes the process window; mode 6
            ' keeps it, and SearchProcess below replaces it.
            If ProcSelect Is Nothing = False And value <> 6 Then
                ProcSelect.Dispose()
                ProcSelect = Nothing
            End If
            If value <> 6 Then
                ProcSelect = Nothing
            End If
            Select Case value
                Case 0
                    SetConsoleNCD()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"NCDを選択してください", "ファイルに出力されます"}, vbCrLf))
                    ' Modes 0, 1, 2 and 6 reset TgrClip; modes 3, 4 and 5 leave it as it was.
                    TgrClip = False
                Case 1
                    SetConsoleFile()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"CADファイルを再ロードします"}, vbCrLf))
                    TgrClip = False
                Case 2
                    SetConsoleTool()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"NCDツールの一覧です", "座標、図形を生成します"}, vbCrLf))
                    TgrClip = False
                Case 3
                    SetConsoleNCD()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"NCDを選択してください", "データはクリップボードにコピーされます"}, vbCrLf))
                Case 4
                    SetConsoleGuide()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"ガイドを選択してください", "CADファイルをドラッグ&ドロップしてロードできます"}, vbCrLf))
                Case 5
                    SetConsoleHelp()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"ヘルプ項目を選択してください"}, vbCrLf))
                Case 6
                    SetConsoleNCD()
                    _toolTip.SetToolTip(Me.ListBox1, Join({"NCDを選択してください", "外部アプリに出力します"}, vbCrLf))
                    TgrClip = False
                    SearchProcess()
                Case Else
                    ' Any value outside 0 to 6 still clears all highlights before this message, so
                    ' the getter then returns -1.
                    MsgBox("Error")
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Button5's visibility decides whether the save-to-file NCD mode is offered; it also controls
    ''' the start mode at load.
    ''' </summary>
    Private ReadOnly Property EnhanceNCD As Boolean
        Get
            Return Button5.Visible
        End Get

    End Property
    Private Sub SetConsoleNCD()
        Dim TagListBox As ListBox = ListBox1
        Label2.Text = "テンプレート一覧"
        TagListBox.RightToLeft = RightToLeft.No
        TagListBox.Items.Clear()
        For Each st As String In DatCapt
            ' Three leading spaces are added to each caption for display.
            TagListBox.Items.Add("   " & st)
        Next
    End Sub
    Private OpArr() As String = {"CADデータを読み込む", "NCデータを直接生成して保存", "NCデータを生成してクリップ", "以前開いたファイルを読み込む", "定義された形状図形を読み込む", "前回の作業状態を復元する", "出力座標系を編集する"}
    Private _toolTip As ToolTip
    Private Sub SetConsoleGuide()
        Dim TagListBox As ListBox = ListBox1
        Label2.Text = "ガイドオペレーション"
        TagListBox.RightToLeft = RightToLeft.No
        TagListBox.Items.Clear()
        For Each St As String In OpArr
            ' Guide entries are hidden when the button that performs that operation is hidden, or
            ' for the restore entry when Button1 is disabled, so the guide lists only actions that
            ' can be carried out.
            If Button5.Visible = False AndAlso St = "NCデータを直接生成して保存" Then Continue For
            If Button2.Visible = False AndAlso St = "NCデータを生成してクリップ" Then Continue For
            If Button6.Visible = False AndAlso St = "以前開いたファイルを読み込む" Then Continue For
            If Button1.Enabled = False AndAlso St = "前回の作業状態を復元する" Then Continue For
            TagListBox.Items.Add("  ・ " & St)
        Next
    End Sub
    Private Sub SetConsoleHelp()
        Dim TagListBox As ListBox = ListBox1
        Label2.Text = "ヘルプ項目"
        TagListBox.RightToLeft = RightToLeft.No
        TagListBox.Items.Clear()
        For Each St As String In HelpCaption
            TagListBox.Items.Add(St)
        Next
    End Sub
    Private Sub SetConsoleFile()
        Dim TagListBox As ListBox = ListBox1
        Label2.Text = "ファイル一覧"
        ' File paths are shown right-to-left, which keeps the end of a long path visible.
        TagListBox.RightToLeft = RightToLeft.Yes
        TagListBox.Items.Clear()
        If MyHistory.Count > 0 Then
            For Each st As String In MyHistory.DatList
                TagListBox.Items.Add(st)
            Next
        End If
    End Sub
    Private Sub SetConsoleTool()
        Dim TagListBox As ListBox = ListBox1
        Label2.Text = "ツール一覧"
        TagListBox.RightToLeft = RightToLeft.No
        TagListBox.Items.Clear()
        ' An empty tool list leaves the box cleared with only the new label.
        If PicTool.Count = 0 Then Exit Sub
        For Each St As String In PicTool
            Dim FileName As String = System.IO.Path.GetFileName(St)
            ' FileName is passed to RefFileNameClean before display, and the displayed text is
            ' whatever that call leaves in it.
            RefFileNameClean(FileName)
            TagListBox.Items.Add("   " & FileName)
        Next
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each argument ending in .lnk is resolved through the WScript.Shell COM object to its
        ' target path.
        For Each Arg As String In System.Environment.GetCommandLineArgs
            If LCase(IO.Path.GetExtension(Arg)) = ".lnk" Then
                Dim Shell As Object = CreateObject("WScript.Shell")
                Dim link As Object = Shell.CreateShortcut(Arg)
                Dim TargetPath As String = link.TargetPath
                Dim Ext As String = LCase(IO.Path.GetExtension(TargetPath))
                If Ext = ".exe" Then
                    Dim FileName As String = System.IO.Path.GetFileName(TargetPath)
                    Dim CurrentName As String = System.IO.Path.GetFileName(Reflection.Assembly.GetExecutingAssembly.Location)
                    ' The target is replaced without asking only when its file name equals this
                    ' executable's name, compared case-insensitively; otherwise the user must
                    ' confirm, and No is the default button.
                    If LCase(FileName) = LCase(CurrentName) OrElse MsgBox("リンク先のファイル名が異なります" & vbCrLf & "強行しますか？" & vbCrLf & TargetPath, vbYesNo + vbDefaultButton2, "警告") <> vbNo Then
                        Dim FName As String = FileName.Substring(0, Len(FileName) - Len(Ext))
                        ' For example, a target C:\App\Tool.exe gives FName "Tool" and a backup
                        ' path C:\App\Tool_Old.exe next to it.
                        Dim TgrFile As String = System.IO.Path.GetDirectoryName(TargetPath) & "\" & FName & "_Old" & Ext
                        If IO.File.Exists(TgrFile) Then
                            System.IO.File.Delete(TgrFile)
                            Dim Dl As Boolean = False
                            ' The wait polls every 10 ms for up to 30001 checks (about five
                            ' minutes) for the deletion to take effect; if the old backup is still
                            ' there, the program ends.
                            For i As Integer = 0 To 30000
                                System.Threading.Thread.Sleep(10)
                                If IO.File.Exists(TgrFile) = False Then
                                    Dl = True : Exit For
                                End If
                            Next
                            If Dl = False Then
                                MsgBox(TgrFile & " を削除してください")
                                End
                            End If
                        End If
                        If IO.File.Exists(TargetPath) Then
                            ' The current target is kept as the _Old backup, and it must disappear
                            ' from its original path before the copy below can create it again.
                            System.IO.File.Move(TargetPath, TgrFile)
                        End If
                        Dim Err As Boolean = True
                        For i As Integer = 0 To 30000
                            System.Threading.Thread.Sleep(10)
                            If IO.File.Exists(TargetPath) = False Then
                                Err = False : Exit For
                            End If
                        Next
                        If Err Then
                            MsgBox("エラーが発生しました")
                            End
                        End If
                        ' The running executable is copied over the target path, and the loop then
                        ' waits for the new file to appear before reporting.
                        System.IO.File.Copy(Reflection.Assembly.GetExecutingAssembly.Location, TargetPath)
                        For i As Integer = 0 To 30000
                            System.Threading.Thread.Sleep(10)
                            If IO.File.Exists(TargetPath) Then
                                Err = True : Exit For
                            End If
                        Next
                        If Err Then
                            MsgBox("成功しました")
                        Else
                            MsgBox("失敗しました")
                        End If
                        End
                    End If
                End If
            End If
        Next
        Standard_FormLoad()
        Dim LoadDarray As List(Of String) = Environment.GetCommandLineArgs.ToList
        ' Index 0 is this executable's own path, so only the real arguments remain.
        LoadDarray.RemoveAt(0)
        Dim DirLoad As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        DirLoad &= "\Files\"
        If LoadDarray.Count <> 0 Then
            For Each St As String In LoadDarray
                ' Only the file name of each argument is used, looked up in the Files folder next
                ' to the executable.
                Dim TgtPath As String = System.IO.Path.GetFileName(St)
                If TgtPath <> "" Then
                    TgtPath = DirLoad & TgtPath
                    If IO.File.Exists(TgtPath) Then
                        Dim ext As String = Path.GetExtension(TgtPath)
                        Dim InL As Integer = Len(ext)
                        ' Reversing, dropping the extension length and reversing back strips the
                        ' extension; for example, C:\App\Files\a.dat becomes
                        ' C:\App\Files\aOld.dat, with no underscore, unlike the executable backup.
                        Dim OldPath As String = StrReverse(StrReverse(TgtPath).Substring(InL)) & "Old" & ext
                        If IO.File.Exists(OldPath) Then
                            System.IO.File.Delete(OldPath)
                        End If
                        Dim WaitFor As Integer = 5000
                        Dim dix As Integer = 0
                        Dim Interval As Integer = 100
                        If IO.File.Exists(OldPath) Then
                            System.IO.File.Delete(OldPath)
                            ' Waits at most 5000 ms in 100 ms steps (50 checks) for the backup to
                            ' disappear, and closes the form if it is still there.
                            While IO.File.Exists(OldPath) AndAlso dix < WaitFor
                                System.Threading.Thread.Sleep(Interval)
                                dix += Interval
                            End While
                            If IO.File.Exists(OldPath) Then
                                MsgBox("ファイル操作を失敗しました")
                                Me.Close()
                                Exit Sub
                            End If
                        End If
                        ' When the argument is the Files copy itself, the target is moved away on
                        ' the next line, so the copy has to come from the backup instead.
                        Dim Src As String = If(String.Equals(Path.GetFullPath(St), Path.GetFullPath(TgtPath), StringComparison.OrdinalIgnoreCase), OldPath, St)
                        IO.File.Move(TgtPath, OldPath)
                        IO.File.Copy(Src, TgtPath)
                        MsgBox("ファイルを更新しました" & vbCrLf & St)
                        Me.Close()
                    Else
                        ' A name not found in Files is passed to SetFile with its full original
                        ' path, and the form hides when MyPict has been set.
                        SetFile(St, False)
                        If MyPict Is Nothing = False Then Me.Hide()
                    End If
                End If
            Next
        End If
        ' Start mode 1 is the default; when Button5 is visible the VendorMode setting chooses
        ' between 3 (clip, also used when the setting is missing), 6 (export) and 0 (save), and
        ' any other value leaves 0.
        Dim iStart As Integer = 1
        If EnhanceNCD Then
            iStart = 0
            Dim VendorMode As String = LCase(GetCnf("VendorMode", "Clip"))
            Select Case VendorMode
                Case "clip" : iStart = 3
                Case "export" : iStart = 6
                Case "save" : iStart = 0
            End Select
        End If
        ' For example, with Button5 and Button6 both hidden, iStart stays 1 and becomes 4, so the
        ' window opens in the guide list.
        If iStart = 1 And Button6.Visible = False Then iStart = 4
        TgrMode = iStart
    End Sub

End Class
