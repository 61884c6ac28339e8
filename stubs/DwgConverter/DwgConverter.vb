' Stand-in for the DWG-to-DXF converters that BridaLix starts (Files\TeighaFileConverter\
' TeighaFileConverter.exe, or else Files\dconvert\dconvert.exe), which can't be had here. No package
' converts DWG, so the drawings it takes are .dwg files that hold DXF text; "converting" one copies
' it to a .dxf file. Started as BridaLix starts them:
'   TeighaFileConverter.exe "<in folder>" "<out folder>" ACAD12 DXF 0 0
'       every file of the in folder goes to the out folder as <name>.dxf
'   dconvert.exe <file.dwg> DXF
'       the file goes to <file>.dxf beside it
Imports System.IO

Module DwgConverter
    Sub Main(args() As String)
        If Directory.Exists(args(0)) Then
            For Each f As String In Directory.GetFiles(args(0))
                File.Copy(f, Path.Combine(args(1), Path.GetFileNameWithoutExtension(f) & ".dxf"), True)
            Next
        Else
            File.Copy(args(0), Path.ChangeExtension(args(0), ".dxf"), True)
        End If
    End Sub
End Module
