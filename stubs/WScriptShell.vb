' Stand-in for the Windows COM object "WScript.Shell", which can't be created under Mono. Only what
' BridaLix calls: CreateShortcut(path), and the shortcut's TargetPath and Save. A Windows .lnk can't
' be made here, so the shortcut is a small text file of its own at that path:
'   [Shortcut]
'   TargetPath=<target>
' CreateShortcut reads the target from an existing file, as the COM object does; a file in another
' form gives an empty TargetPath. Built into BridaLix, so the CreateObject("WScript.Shell") calls
' run unchanged.
<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WScriptShell
    Public Function CreateShortcut(PathLink As String) As WshShortcut
        Return New WshShortcut(PathLink)
    End Function
End Class

Public Class WshShortcut
    Private ReadOnly LinkPath As String
    Public Property TargetPath As String = ""

    Public Sub New(PathLink As String)
        LinkPath = PathLink
        If IO.File.Exists(PathLink) Then
            For Each v As String In IO.File.ReadAllLines(PathLink)
                If v.StartsWith("TargetPath=") Then TargetPath = v.Substring(Len("TargetPath="))
            Next
        End If
    End Sub

    Public Sub Save()
        IO.File.WriteAllText(LinkPath, "[Shortcut]" & vbLf & "TargetPath=" & TargetPath & vbLf)
    End Sub
End Class
