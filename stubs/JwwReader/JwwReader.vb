' Stand-in for the JW_CAD drawing reader (Files\JwwAnalyze\jww_data.exe, started through jwa.bat),
' which can't be had here. No package reads .jww, so the drawings it takes are text files of our own,
' one entity a line ("#" starts a comment; layer names without spaces; angles in degrees):
'   LINE   layer color x1 y1 x2 y2
'   ARC    layer color cx cy r start sweep      (counter-clockwise from start)
'   CIRCLE layer color cx cy r
'   POINT  layer color x y
' color is a pen number 1-9. Started with no arguments, as BridaLix starts jwa.bat, it reads the
' drawing path from file.txt in the current folder and writes Temp.txt there (Shift_JIS, CRLF) in the text
' form that Form1.Jww_Load parses: the screen colour table, then CDataSen / CDataEnko / CDataTen
' lines, fields split by single spaces at the places Jww_Load reads.
Imports System.Globalization
Imports System.IO
Imports System.Text

Module JwwReader
    ' 線色1～9の画面表示色 (R G B)
    ReadOnly PenRGB() As String = {"255 0 0", "255 255 0", "0 255 0", "0 255 255", "0 0 255",
                                   "255 0 255", "255 255 255", "128 128 128", "192 192 192"}

    Sub Main()
        ' Like the batch file it stands in for, it works in the current folder, which BridaLix sets
        ' to Files\JwwAnalyze before it starts jwa.bat.
        Dim Dir As String = Directory.GetCurrentDirectory
        Dim enc As Encoding = Encoding.GetEncoding("shift_jis")
        Dim OutPath As String = Path.Combine(Dir, "Temp.txt")
        If File.Exists(OutPath) Then File.Delete(OutPath)
        Dim JwwPath As String = Trim(File.ReadAllText(Path.Combine(Dir, "file.txt"), enc))

        Dim Ret As New List(Of String)
        For n As Integer = 1 To 9
            Ret.Add("線色" & n & "の画面表示色のRGB値:" & PenRGB(n - 1))
        Next
        For Each v As String In File.ReadAllLines(JwwPath)
            Dim Fld() As String = v.Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            If Fld.Length = 0 OrElse Fld(0).StartsWith("#") Then Continue For
            ' 0 name, 2 line type, 3 colour, 4 width, 5 layer, 8- coordinates
            Dim Head As String = " 0 1 " & Fld(2) & " 0 " & Fld(1) & " 0 0 "
            Select Case UCase(Fld(0))
                Case "LINE"
                    Ret.Add("CDataSen" & Head & Join(Fld.Skip(3).Take(4).ToArray, " "))
                Case "POINT"
                    Ret.Add("CDataTen" & Head & Fld(3) & " " & Fld(4))
                Case "ARC"
                    ' 11 start and 12 sweep in radians, 13 tilt, 14 flatness, 15 0 = arc
                    Ret.Add("CDataEnko" & Head & Fld(3) & " " & Fld(4) & " " & Fld(5) & " " &
                            Rad(Fld(6)) & " " & Rad(Fld(7)) & " 0 1 0")
                Case "CIRCLE"
                    ' 15 1 = full circle
                    Ret.Add("CDataEnko" & Head & Fld(3) & " " & Fld(4) & " " & Fld(5) & " 0 " & Rad("360") & " 0 1 1")
            End Select
        Next
        File.WriteAllText(OutPath, Join(Ret.ToArray, vbCrLf) & vbCrLf, enc)
    End Sub

    Private Function Rad(Deg As String) As String
        Return (Double.Parse(Deg, CultureInfo.InvariantCulture) * Math.PI / 180).ToString("R", CultureInfo.InvariantCulture)
    End Function
End Module
