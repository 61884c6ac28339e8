' Stand-in for the CAD program (Config.ini CAD_Path, on Windows C:\jww\Jw_win.exe) and the text
' editor (EditerPath, EditorPath), which can't be had here. BridaLix starts it with the file to edit
' (and the editor's options), waits for it or not, and then reads the file back. It edits nothing:
' it adds its command line to CadEditor.log beside itself, so that a run can be checked, and exits.
Imports System.IO

Module CadEditor
    Sub Main(args() As String)
        Dim Dir As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location.Replace("\", "/"))
        File.AppendAllText(Path.Combine(Dir, "CadEditor.log"), Join(args, " ") & vbLf)
    End Sub
End Module
