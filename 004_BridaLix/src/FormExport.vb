''' <summary>
''' Export console of FormMenu's output mode 4, placed left of the menu. ListBox1 lists the
''' running applications with a main window (less ExcludeProcess); ActExoprt pastes the NC text
''' into the selected one, as Form1's export mode does with its process picker.
''' </summary>
Public Class FormExport
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="IsIconic")>
    Private Shared Function IsIconic(ByVal hWnd As IntPtr) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="ShowWindow")>
    Private Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    Private Const SW_RESTORE As Integer = 9

    ' SendList and ListBox1 are filled in the same loop, so a list index is a SendList index.
    Private SendList As New List(Of Process)

    Private Sub FormExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ResetStatus()
    End Sub

    ''' <summary>
    ''' Rebuilds the list. The chosen process is kept by Id; without one, the process whose
    ''' executable is the Export setting, else the one named LastSend, is selected.
    ''' </summary>
    Public Sub ResetStatus()
        Dim SelId As Integer = -1
        If ListBox1.SelectedIndex <> -1 AndAlso ListBox1.SelectedIndex < SendList.Count Then SelId = SendList(ListBox1.SelectedIndex).Id
        Dim ExcludeList As List(Of String) = Split(GetCnf("ExcludeProcess", ""), ",").ToList
        Dim MyId As Integer = Process.GetCurrentProcess.Id
        SendList = New List(Of Process)
        ListBox1.BeginUpdate()
        ListBox1.Items.Clear()
        For Each Proc As Process In Process.GetProcesses
            ' Mono gives every process the title "null" but no window handle.
            If Proc.Id = MyId OrElse Proc.MainWindowTitle = "" OrElse Proc.MainWindowHandle = IntPtr.Zero Then Continue For
            If ExcludeList.IndexOf(Proc.ProcessName) <> -1 Then Continue For
            SendList.Add(Proc)
            ListBox1.Items.Add(Proc.ProcessName)
        Next
        Dim Idx As Integer = SendList.FindIndex(Function(p) p.Id = SelId)
        If Idx = -1 Then
            Dim ExportPath As String = GetCnf("Export", "")
            If ExportPath <> "" Then
                For i As Integer = 0 To SendList.Count - 1
                    ' MainModule throws for processes that cannot be inspected; those are skipped.
                    Try
                        If SendList(i).MainModule.FileName = ExportPath Then Idx = i : Exit For
                    Catch ex As Exception
                    End Try
                Next
            End If
        End If
        If Idx = -1 Then Idx = ListBox1.Items.IndexOf(GetCnf("LastSend", ""))
        If Idx = -1 And SendList.Count = 1 Then Idx = 0
        ListBox1.SelectedIndex = Idx
        ListBox1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Puts the text on the clipboard, brings the selected application to the front and pastes
    ''' it there (Ctrl+V). The process name is stored as LastSend.
    ''' </summary>
    Public Sub ActExoprt(ByVal VarStr As String)
        ' The list is rebuilt first, so a process that has exited is no longer selected.
        ResetStatus()
        Dim Idx As Integer = ListBox1.SelectedIndex
        If Idx = -1 Then
            mInfo("送信先のアプリを選択してください", "Export", Val(GetCnf("InfoTime", "2")))
            Exit Sub
        End If
        Dim Proc As Process = SendList(Idx)
        Clipboard.SetText(VarStr)
        Dim hWnd As IntPtr = Proc.MainWindowHandle
        Try
            If IsIconic(hWnd) Then ShowWindow(hWnd, SW_RESTORE)
            SetForegroundWindow(hWnd)
        Catch ex As Exception
            ' user32 exists only on Windows; elsewhere the paste goes to the active window.
        End Try
        SendKeys.SendWait("^v")
        Config.SetValue("LastSend", Proc.ProcessName)
    End Sub
End Class
