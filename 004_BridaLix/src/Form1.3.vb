' Loads a drawing or machining-data file chosen by its extension into the form's shared drawing
' state, then, for drawings, switches from this form to the picture window. For JWW, DWG and DXF
' input, DataSyokika first clears PictEnt, PictLayer, PictUCS and the picked points. The matching
' loader then fills PictEnt, PictLayer, PictCross, PictUCS and SelectedUCS: DWG is converted to a
' DXF file by an external converter and passed to Dxf_Load, and JWW is dumped to text by an
' external batch and parsed in Jww_Load. XAC files and configured data extensions take their own
' paths and return early, skipping the entity check and window switch.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '****************************************************
    ' CAM-Data input
    '****************************************************
    Public Sub SetFile(ByVal Var As String, Optional SetSuccess As Boolean = False)
        Dim tgr As String = LCase(System.IO.Path.GetExtension(Var))
        ' The empty check keeps Substring(0, 1) from throwing when there is no extension.
        If tgr <> "" AndAlso tgr.Substring(0, 1) = "." Then tgr = tgr.Substring(1)
        ' The configured list defaults to "NC,NCD,DAT" and is lowercased to match tgr; entries are
        ' compared exactly as written, so a space after a comma would become part of the entry.
        Dim dext() As String = Split(LCase(GetCnf("Data_Ext", "NC,NCD,DAT")), ",")
        Select Case tgr
            Case "jww" 'JWWオリジナルファイル
                ' Each drawing loader starts from cleared shared state, so entities, layers and
                ' UCS entries of the previously opened drawing are not mixed into the new one.
                DataSyokika()
                Call Jww_Load(Var)
            Case "dwg" 'DWGファイル
                DataSyokika()
                Call Dwg_Load(Var)
            Case "dxf" 'DXFファイル
                DataSyokika()
                Call Dxf_Load(Var)
            Case "xac"
                DataSyokika()
                ' Reversing twice drops the last four characters, which here are always ".xac"
                ' because the extension matched, so "job.xac" gives "job".
                Dim vFileName As String = StrReverse(StrReverse(System.IO.Path.GetFileName(Var)).Substring(4))
                Call SetXacDat(System.IO.File.ReadAllText(Var), vFileName)
                MyHistory.SetHistory(Var)
                Button6.Visible = True
                ' XAC files do not go through the drawable-entity check or the window switch
                ' below.
                Exit Sub
            Case Else
                If Array.IndexOf(dext, tgr) <> -1 Then
                    Call NCD_Load(Var)
                    MyHistory.SetHistory(Var)
                    Button6.Visible = True
                    Exit Sub
                End If
                ' An extension that matches neither a drawing type nor the data list is ignored
                ' without a message.
                Exit Sub
        End Select


        ' Reached only after a JWW, DWG or DXF load. A loader that stops early leaves PictEnt as
        ' Nothing, because DataSyokika cleared it, and then nothing below runs.
        If PictEnt Is Nothing = False Then
            If PictEnt.Count <> 0 Then
                Dim tgrOK As Boolean = False
                ' One entity of a drawable type is enough to accept the drawing; an entity with no
                ' type, such as a JWW circle record with an unknown flag, does not count.
                For Each v As EntDraw In PictEnt
                    Select Case v.EntType
                        Case "LINE",
                            "CIRCLE",
                            "ARC",
                            "LWPOLYLINE",
                            "POINT"
                            tgrOK = True
                            Exit For
                    End Select
                Next
                If tgrOK = True Then
                    MyHistory.SetHistory(Var)
                    Button6.Visible = True
                    'ヒストリーアップデート

                    Dim BaseData As String = Var

                    ' The source path is kept in BackGroundFilePath, and the file name becomes the
                    ' picture window's caption after RefFileNameClean.
                    BackGroundFilePath = BaseData
                    OpenConsole()
                    Dim tgrName As String = System.IO.Path.GetFileName(BaseData)
                    RefFileNameClean(tgrName)
                    MyPict.Text = "XaChu-" & tgrName
                    MyPict.Owner = Me
                    ' This form hides and MyPict, owned by it, takes over.
                    Me.Visible = False
                    TgrMode = 1

                    ' All output lists are replaced with empty ones, so picks, increment flags and
                    ' path codes from the previous drawing do not carry over into this one.
                    If ModuleOutPut.PickPnt Is Nothing = False Then ModuleOutPut.PickPnt = Nothing
                    ModuleOutPut.PickPnt = New List(Of Point2D)
                    If ModuleOutPut.IncH Is Nothing = False Then ModuleOutPut.IncH = Nothing
                    ModuleOutPut.IncH = New List(Of Boolean)
                    If ModuleOutPut.IncV Is Nothing = False Then ModuleOutPut.IncV = Nothing
                    ModuleOutPut.IncV = New List(Of Boolean)
                    If ModuleOutPut.PathCode Is Nothing = False Then ModuleOutPut.PathCode = Nothing
                    ModuleOutPut.PathCode = New List(Of String)
                    If ModuleOutPut.PathCodeSelect Is Nothing = False Then ModuleOutPut.PathCodeSelect = Nothing
                    ModuleOutPut.PathCodeSelect = New List(Of Integer)
                    If ModuleOutPut.ExtPathCode Is Nothing = False Then ModuleOutPut.ExtPathCode = Nothing
                    ModuleOutPut.ExtPathCode = New List(Of String)
                    ModuleOutPut.TgrAbsH = False
                    ModuleOutPut.TgrAbsV = False

                    ' EnhLayer receives a separate copy of the layer names, so adding to or
                    ' removing from it leaves PictLayer unchanged.
                    Dim tgrList As New List(Of String)
                    For Each v As String In PictLayer
                        tgrList.Add(v)
                    Next
                    EnhLayer = tgrList
                End If
            End If
        End If

    End Sub
    Private Sub DataSyokika()
        If PictUCS Is Nothing = False Then
            PictUCS = Nothing
        End If
        If PictLayer Is Nothing = False Then
            PictLayer = Nothing
        End If
        PictEnt = Nothing

        If ModuleOutPut.PickPnt Is Nothing = False Then ModuleOutPut.PickPnt = Nothing
    End Sub

    ''' <summary>
    ''' Converts a JWW file by handing its path to an external batch that writes a text dump, then
    ''' parses line, point, arc and circle records and the colour table from that dump. Returns with
    ''' a message, leaving PictEnt Nothing, when the tool or its output is missing.
    ''' </summary>
    Private Sub Jww_Load(ByVal VarPayh As String)
        '昔 JWDataのソフトで始点座標を取得してデータベース化した
        'プログラムを転用。

        Dim wFileName As String = GetFullPath("JwwAnalyze\\jww_data.exe", "\Files\")
        If System.IO.File.Exists(wFileName) = False Then
            MsgBox("拡張子 Jww を処理する事ができません(T_T)" & vbCrLf _
                   & VarPayh, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The exchange file holds only the drawing's path, written in Shift_JIS; any earlier copy
        ' is removed first.
        Dim WriteFileName As String = GetFullPath("JwwAnalyze\file.txt", "\Files\")
        '書き込むファイルが既に存在している場合は、上書きする
        If System.IO.File.Exists(WriteFileName) = True Then TmpFileDelete(WriteFileName)
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        System.IO.File.WriteAllText(WriteFileName, VarPayh, enc)

        'コンソル処理が完了してからでないと、後の行程に進めなくなった
        Dim tgr As Boolean = False
        ' Polls up to 1001 times at 50 ms, about 50 seconds in all. If the file appears on the
        ' first check, the loop exits silently; otherwise a box shows the count reached.
        For i As Integer = 0 To 1000
            If System.IO.File.Exists(WriteFileName) = True Then
                tgr = True
                If i = 0 Then Exit For
                'i=0の場合は、すぐにフォルダに行き渡った場合である。
                MsgBox("Count=" & i.ToString)
                Exit For
            End If
            Threading.Thread.Sleep(50)
        Next
        If tgr = False Then
            MsgBox("Jwwファイルの展開に失敗しました(T_T)", MsgBoxStyle.Critical, "申し訳ありません")
            Exit Sub
        End If

        tgr = False

        ' This changes the working directory of the whole process, and it is not set back
        ' afterwards, so later relative paths resolve against JwwAnalyze.
        System.IO.Directory.SetCurrentDirectory(GetFullPath("JwwAnalyze\", "\Files\"))
        Dim MyPsi As New System.Diagnostics.ProcessStartInfo With {
            .FileName = GetFullPath("JwwAnalyze\jwa.bat", "\Files\"),
            .WindowStyle = ProcessWindowStyle.Hidden
            }
        ' An old Temp.txt is deleted before the batch runs, so the wait below can only find output
        ' from this run.
        If System.IO.File.Exists(GetFullPath("JwwAnalyze\Temp.txt", "\Files\")) = True Then System.IO.File.Delete(GetFullPath("JwwAnalyze\Temp.txt", "\Files\"))
        Dim JwaProc As System.Diagnostics.Process = System.Diagnostics.Process.Start(MyPsi)
        ' The UI thread blocks here until the batch ends.
        JwaProc.WaitForExit()

        Dim NewPath As String = GetFullPath("JwwAnalyze\Temp.txt", "\Files\")
        For i As Integer = 0 To 1000
            If System.IO.File.Exists(NewPath) = True Then
                tgr = True
                If i = 0 Then Exit For
                'i=0の場合は、すぐにフォルダに行き渡った場合である。
                MsgBox("Count=" & i.ToString)
                Exit For
            End If
            Threading.Thread.Sleep(50)
        Next
        If tgr = False Then
            MsgBox("Jwwファイルの展開に失敗しました(T_T)", MsgBoxStyle.Critical, "申し訳ありません")
            Exit Sub
        End If

        ' The dump is read with the same Shift_JIS encoding used to write the path and is split
        ' into lines on CRLF.
        Dim LineData As String = System.IO.File.ReadAllText(NewPath, enc)

        Dim Ent() As String = Split(LineData, vbCrLf)

        ' The colour arrays have indices 0 to 356. A line with the RGB-value key stores its colour
        ' at the number GetNum_R yields from the text before the key, and "グレー" is forced to 9. A
        ' line with the plain colour key stores at that number plus 100, so a prefix yielding 5
        ' lands at 105.
        Const intMax As Integer = 356
        Dim JwRGB_R(intMax) As Integer
        Dim JwRGB_G(intMax) As Integer
        Dim JwRGB_B(intMax) As Integer
        '画面表示色配列作成

        For Each v As String In Ent
            If v.IndexOf("の画面表示色") <> -1 Then
                Dim ColorKeys() As String = {"の画面表示色のRGB値:", "の画面表示色:"}
                Dim CNum() As String = Nothing
                Dim kCnum As Integer = 0
                For kj As Integer = 0 To 1
                    If v.IndexOf(ColorKeys(kj)) <> -1 Then
                        CNum = Split(v, ColorKeys(kj))
                        Select Case kj
                            Case 0 '00 00 00の表記のケース
                                kCnum = Val(GetNum_R(CNum(0)))
                                If CNum(0) = "グレー" Then kCnum = 9
                            Case 1 '色のケース
                                kCnum = Val(GetNum_R(CNum(0))) + 100
                                'レキシコン・グレーが、jwwファイル内で95から99までは
                                '空白になっているから
                        End Select
                    End If
                Next
                ' The text after the key is split on single spaces, and its first three fields are
                ' taken as R, G and B.
                Dim tgrRGB() As String = Split(CNum(1), " ")
                JwRGB_R(kCnum) = Val(GetNum_R(tgrRGB(0)))
                JwRGB_G(kCnum) = Val(GetNum_R(tgrRGB(1)))
                JwRGB_B(kCnum) = Val(GetNum_R(tgrRGB(2)))
            End If
        Next

        '要素のリスト
        Dim tmpList As New List(Of EntDraw)

        '要素ソート
        For Each v As String In Ent
            ' Split on single spaces keeps an empty field for each extra space, so the field
            ' positions below depend on the dump's exact spacing.
            Dim FldTmp() As String = Split(Trim(v), " ")
            ' 0    , 1       ,  2,     3,     4,    5
            'CDataSen    5    0   52224    40        0      17654           0   18900     -17850    55650   -17850    18900       70       30        0    0.0
            'CData円弧   5                     1       10       11   1  102056     -22140    96100       700     267749    -2288   100430        90      180       91       90        0        0  0.000000
            'CData円      5      9              1        50   17000    -50000    -25000         0   17000      0 y:0.000000000000000e+000 r:2.200000000000000e+001
            'CData楕円   0      0                 1       10        0         0         0         0         50       21       30        0   1.570796 #CRLF#
            Select Case FldTmp(0)
                ' For line records, field 5 is the layer, 2 the line type, 3 the colour index, 4
                ' the width, and 8 to 11 the two endpoints. The colour index must lie within 0 to
                ' 356.
                Case "CDataSen"
                    Dim tmpEnt As New EntDraw
                    tmpEnt.EntType = "LINE"
                    tmpEnt.VarText = ""
                    '4 つまり、FldTmp(5)がレイヤ番号
                    tmpEnt.Layer = FldTmp(5)
                    tmpEnt.LineType = FldTmp(2)
                    tmpEnt.L_Width = Val(FldTmp(4))
                    Dim tmpKiroku As Integer = Val(FldTmp(3))
                    tmpEnt.RGB = {JwRGB_R(tmpKiroku), JwRGB_G(tmpKiroku), JwRGB_B(tmpKiroku)}

                    If tmpEnt.Pos Is Nothing = True Then tmpEnt.Pos = New List(Of Point2D)
                    Dim tmp As Point2D = Nothing
                    tmp.X = Val(FldTmp(8))
                    tmp.Y = Val(FldTmp(9))
                    Dim tmp2 As Point2D = Nothing
                    tmp2.X = Val(FldTmp(10))
                    tmp2.Y = Val(FldTmp(11))
                    ' The tag carries the length, so a line from (0,0) to (3,4) is tagged "線 L="
                    ' followed by NumNC(5), and both endpoints reuse it with " 端点".
                    tmpEnt.Tag = "線 L=" & NumNC(tmp.Distance(tmp2))
                    tmp.Tag = tmpEnt.Tag & " 端点"
                    tmp2.Tag = tmpEnt.Tag & " 端点"

                    tmpEnt.Pos.Add(tmp)
                    tmpEnt.Pos.Add(tmp2)

                    If PictLayer Is Nothing = True Then
                        PictLayer = New List(Of String)
                        PictLayer.Add(tmpEnt.Layer)
                    Else
                        If PictLayer.IndexOf(tmpEnt.Layer) = -1 Then
                            PictLayer.Add(tmpEnt.Layer)
                        End If
                    End If
                    tmpList.Add(tmpEnt)
                ' Point records use the same layer, colour and width fields as lines, with the
                ' single position taken from fields 8 and 9.
                Case "CDataTen"
                    Dim tmpEnt As New EntDraw
                    tmpEnt.EntType = "POINT"
                    tmpEnt.VarText = ""
                    '4 つまり、FldTmp(5)がレイヤ番号
                    tmpEnt.Layer = FldTmp(5)
                    tmpEnt.LineType = ""
                    tmpEnt.L_Width = Val(FldTmp(4))

                    Dim tmpKiroku As Integer = Val(FldTmp(3))
                    tmpEnt.RGB = {JwRGB_R(tmpKiroku), JwRGB_G(tmpKiroku), JwRGB_B(tmpKiroku)}
                    If tmpEnt.Pos Is Nothing = True Then tmpEnt.Pos = New List(Of Point2D)
                    Dim tmp As Point2D = Nothing
                    tmp.X = Val(FldTmp(8))
                    tmp.Y = Val(FldTmp(9))
                    tmp.Tag = "点"
                    tmpEnt.Pos.Add(tmp)

                    If PictLayer Is Nothing = True Then
                        PictLayer = New List(Of String)
                        PictLayer.Add(tmpEnt.Layer)
                    Else
                        If PictLayer.IndexOf(tmpEnt.Layer) = -1 Then
                            PictLayer.Add(tmpEnt.Layer)
                        End If
                    End If
                    tmpList.Add(tmpEnt)
                ' In arc and circle records, field 10 is the radius, 8 and 9 the centre, and field
                ' 15 a flag: 0 makes an ARC, 1 a CIRCLE. Any other value still adds the entity,
                ' with no type assigned here and an empty Pos.
                Case "CDataEnko"
                    Dim tmpEnt As New EntDraw
                    tmpEnt.VarText = ""
                    tmpEnt.LineType = FldTmp(2)
                    '4 つまり、FldTmp(5)がレイヤ番号
                    tmpEnt.Layer = FldTmp(5)

                    Dim tmpKiroku As Integer = Val(FldTmp(3))
                    tmpEnt.RGB = {JwRGB_R(tmpKiroku), JwRGB_G(tmpKiroku), JwRGB_B(tmpKiroku)}
                    tmpEnt.Radius = Val(FldTmp(10))
                    tmpEnt.L_Width = Val(FldTmp(4))
                    Dim tmp As Point2D = Nothing
                    tmp.X = Val(FldTmp(8))
                    tmp.Y = Val(FldTmp(9))
                    If tmpEnt.Pos Is Nothing = True Then tmpEnt.Pos = New List(Of Point2D)
                    Dim CircleFlg As Double = Val(FldTmp(15))
                    If CircleFlg = 0 Then
                        tmpEnt.EntType = "ARC"
                        tmpEnt.StartAngle = Val(FldTmp(11))
                        ' Field 12 is the sweep added to the start angle, so a start of 30 and a
                        ' sweep of 90 give an end angle of 120.
                        tmpEnt.EndAngle = tmpEnt.StartAngle + Val(FldTmp(12))
                        tmpEnt.Tag = "円弧 R=" & NumNC(tmpEnt.Radius)
                        tmp.Tag = tmpEnt.Tag & " 中心"
                        tmpEnt.Pos.Add(tmp)
                        ' PosStart and PosEnd are read only after the radius and both angles have
                        ' been set.
                        Dim tmp2 As Point2D = tmpEnt.PosStart
                        tmp2.Tag = tmpEnt.Tag & " 端点"
                        tmpEnt.Pos.Add(tmp2)
                        Dim tmp3 As Point2D = tmpEnt.PosEnd
                        tmp3.Tag = tmpEnt.Tag & " 端点"
                        tmpEnt.Pos.Add(tmp3)
                    Else
                        If CircleFlg = 1 Then
                            tmpEnt.EntType = "CIRCLE"
                            tmpEnt.Tag = "環 R=" & NumNC(tmpEnt.Radius)
                            tmp.Tag = tmpEnt.Tag & " 中心"
                            tmpEnt.Pos.Add(tmp)
                        End If
                    End If
                    tmpList.Add(tmpEnt)
                Case Else
            End Select
        Next

        ' The layer list is rebuilt from the final entity list. This brings in layers used only by
        ' arcs and circles, which the loop above never added, and orders the layers by first use.
        PictLayer = New List(Of String)
        For Each v As EntDraw In tmpList
            If PictLayer.IndexOf(v.Layer) = -1 Then PictLayer.Add(v.Layer)
        Next

        '交点作成
        Dim tgrCross As New List(Of Point2D)
        ' Intersections are merged across entities. A point from GetCross is dropped when an
        ' already kept point has the same Tag, the same set of tab-separated layers after sorting,
        ' and lies within ErrRng of it; layers "2<Tab>1" and "1<Tab>2" therefore count as equal.
        For n As Integer = 0 To tmpList.Count - 1 'エンティティの数だけ繰り返し
            Dim cross As List(Of Point2D) = GetCross(n, tmpList) '交点成分の取得
            If cross Is Nothing = False Then
                If tgrCross.Count = 0 Then
                    tgrCross.AddRange(cross)
                Else
                    For Each CrossVar As Point2D In cross
                        Dim tgrAdd As Boolean = True
                        For Each v As Point2D In tgrCross
                            If CrossVar.Tag = v.Tag Then '交点だけじゃあない事がある。
                                'Layを比較すること。
                                'もし直線の重なりの交点が有れば、追加すること
                                Dim tgrMoto As List(Of String) = Split(CrossVar.Layer, vbTab).ToList
                                tgrMoto.Sort()
                                Dim tgrNew As List(Of String) = Split(v.Layer, vbTab).ToList
                                tgrNew.Sort()
                                Dim tgrSame As Boolean = True
                                For i As Integer = 0 To tgrMoto.Count - 1
                                    If tgrMoto(i) <> tgrNew(i) Then
                                        tgrSame = False
                                        Exit For
                                    End If
                                Next
                                If tgrSame = True Then
                                    If v.Distance(CrossVar) <= ErrRng Then
                                        tgrAdd = False
                                        Exit For
                                    End If
                                End If

                            End If
                        Next
                        If tgrAdd = True Then
                            tgrCross.Add(CrossVar)
                        End If
                    Next
                End If
            End If
        Next

        ' The results are published, and SetOriginUCS replaces PictUCS with a single origin entry.
        ' JWW input reads no UCS data, and SelectedUCS is not changed here.
        PictEnt = tmpList
        PictCross = tgrCross
        Call SetOriginUCS()
    End Sub
    ''' <summary>
    ''' Converts a DWG file to DXF with whichever converter executable is present and loads the
    ''' result through Dxf_Load. Shows a message when no DXF is produced.
    ''' </summary>
    Private Sub Dwg_Load(ByVal VarPath As String)
        Dim VarFlNm() As String = {"TeighaFileConverter\TeighaFileConverter.exe", "dconvert\dconvert.exe"}
        For i As Integer = 0 To UBound(VarFlNm)
            VarFlNm(i) = GetFullPath(VarFlNm(i), "\Files\")
        Next
        Dim DxfPaht As String = ""
        ' The Teigha converter is used if it exists; dconvert is tried only when it does not.
        If System.IO.File.Exists(VarFlNm(0)) Then '実行プロセスファイルの存在を確認
            '処理させる内容
            Dim TeighaPath As String = VarFlNm(0)
            Dim tmpDat As String = System.IO.Path.GetFileName(VarPath)

            ' The converter works on folders, so Files\CnvTmp is wiped and rebuilt with an "in"
            ' folder holding only a copy of this drawing and an empty "out" folder.
            Dim StartTempDir As String = System.AppDomain.CurrentDomain.BaseDirectory & "Files\CnvTmp"
            If System.IO.Directory.Exists(StartTempDir) = True Then
                'あったら消す
                System.IO.Directory.Delete(StartTempDir, True)
            End If
            Dim InputDir As String = StartTempDir & "\in"
            Dim OutputDir As String = StartTempDir & "\out"

            '入力フォルダに、コピーしてくる。
            System.IO.Directory.CreateDirectory(InputDir)
            Dim isfile As String = InputDir & "\" & tmpDat
            System.IO.File.Copy(VarPath, isfile)

            '選択したファイルの読み取り専用を解除
            Dim myattr As IO.FileAttributes '読み取り専用属性を解除する
            myattr = System.IO.File.GetAttributes(isfile)
            ' The copy keeps the source attributes, so read-only is cleared to let the temporary
            ' tree be deleted later.
            System.IO.File.SetAttributes(isfile, myattr And Not IO.FileAttributes.ReadOnly)

            '出力フォルダを作成
            System.IO.Directory.CreateDirectory(OutputDir)

            Dim tmpPrm As String = """" & InputDir & """ "
            tmpPrm &= """" & OutputDir & """"
            tmpPrm &= " ACAD12 DXF 0 0"
            'File Methods
            'Filters - (optional) Wildcard filters for the source file names.
            'Recurse - (optional) Flag indicating whether to include subdirectories.
            'Audit - (optional) Flag indicating whether to audit each file.
            'None of these is required. Default=1 for each.

            'Version List
            '   ACADANY,9|2.5, ..., 11|LT1, ..., 2.13|LT95
            '   12|LT98, ..., 14|LT2005, 15|LT2007, ..., 18|LT2010
            '   19|LT2013, 22|220?, ..., 27|NONE

            'ファイルタイプ
            '  2000ファイルに関するオプション
            '   PS - (optional) サムネイルプレビュー画像、タイプ 
            '   PZ - (optional) 圧縮レベル 
            '   P16 - (optional) 16 ビット レイヤーの色を有効にする
            '  DWG または DXF に関するオプション 
            '   DXF 
            '    DXF - (optional; 指定しないと、DWG ファイルの 
            '          拡張子を使用すると想定する) ファイル タイプ 
            '          - DWG, DXF, DXB のいずれか 
            '     DBL - (optional) 倍精度フォーマットを使用可能にする 
            '     LW - (optional) 線幅を使用可能にする 
            '     P16 - (optional) 16 ビット レイヤーの色を有効にする

            Dim myProcess As New System.Diagnostics.Process()
            With myProcess.StartInfo
                .FileName = TeighaPath 'フルパス指定
                .Arguments = Replace(tmpPrm, "\", IO.Path.DirectorySeparatorChar)
                .UseShellExecute = True
                .WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
            End With
            '指定したコマンドを実行
            myProcess.Start() '設定した内容でプロセスを起動する

            'プロセスの終了を待機
            myProcess.WaitForExit()

            ' Polls the output folder up to 1000 times at 50 ms. The first file found is moved to
            ' Files\Tmp.dxf, replacing any old copy, and the whole temporary tree is deleted. If
            ' nothing appears, DxfPaht stays "".
            For i As Integer = 0 To 999
                Dim tgr1() As String = System.IO.Directory.GetFiles(OutputDir)
                If tgr1 Is Nothing = False Then
                    If tgr1.Count <> 0 Then
                        Dim itmpDxf As String = tgr1(0)
                        DxfPaht = GetFullPath("Tmp.dxf", "\Files\")
                        If System.IO.File.Exists(DxfPaht) = True Then System.IO.File.Delete(DxfPaht)
                        System.IO.File.Move(itmpDxf, DxfPaht)
                        System.IO.Directory.Delete(StartTempDir, True)
                        Exit For
                    End If
                End If
                Threading.Thread.Sleep(50)
            Next

        ElseIf System.IO.File.Exists(VarFlNm(1)) Then
            ' Old Tmp.dwg and Tmp.dxf are deleted first, so a stale Tmp.dxf cannot be mistaken for
            ' this run's output. The converter is given Tmp.dwg and is expected to write Tmp.dxf
            ' beside it.
            Dim VarDwgDst() As String = {"Tmp.dwg", "Tmp.dxf"}
            For i As Integer = 0 To UBound(VarDwgDst)
                VarDwgDst(i) = GetFullPath(VarDwgDst(i), "\Files\")
                If System.IO.File.Exists(VarDwgDst(i)) Then
                    System.IO.File.Delete(VarDwgDst(i))
                End If
            Next
            '処理させる内容
            System.IO.File.Copy(VarPath, VarDwgDst(0)) 'コピー

            Dim myProcess As New System.Diagnostics.Process()
            With myProcess.StartInfo
                .FileName = VarFlNm(1) 'フルパス指定
                .Arguments = """" & VarDwgDst(0) & """ DXF"
                .UseShellExecute = True
                .WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
            End With
            '指定したコマンドを実行
            myProcess.Start() '設定した内容でプロセスを起動する

            'プロセスの終了を待機
            myProcess.WaitForExit()

            For i As Integer = 0 To 1000
                If System.IO.File.Exists(VarDwgDst(1)) Then
                    DxfPaht = VarDwgDst(1)
                End If
                If DxfPaht <> "" Then
                    Exit For
                End If
                Threading.Thread.Sleep(50)
            Next

        End If
        ' DxfPaht is empty when neither converter exists or when no output appeared within the
        ' polling time.
        If DxfPaht = "" Then
            MsgBox("拡張子 Dwg を処理することができません(T_T)" & vbCrLf _
                   & VarPath, MsgBoxStyle.Critical)
            Exit Sub
        End If

        Call Dxf_Load(DxfPaht)
    End Sub

    ''' <summary>
    ''' Reads the ENTITIES section of a DXF file and keeps only line, circle, arc, lightweight
    ''' polyline and point entities. It builds the layer list and merged intersections, then
    ''' registers UCS records and selects the current UCS named in the header.
    ''' </summary>
    Private Sub Dxf_Load(ByVal VarPath As String)
        PictEnt = Nothing 'エンティティを初期化

        Dim LineData As String = System.IO.File.ReadAllText(VarPath, System.Text.Encoding.GetEncoding("Shift-jis"))
        'テキスト全文読込
        Dim EntSplit() As String = Split(LineData, Join({"  0", "ENDSEC", ""}, vbCrLf))

        Dim Sectup1 As String = Join({"  0", "SECTION", "  2", "ENTITIES", "  0", ""}, vbCrLf)
        Dim Sectup2 As String = Join({"   0", "SECTION", "   2", "ENTITIES", "   0", ""}, vbCrLf)
        Dim LineData2() As String = Nothing

        For Each v As String In EntSplit
            If v.IndexOf(Sectup1) <> -1 Then
                ' The header's trailing group-0 line is part of the match, so the first piece
                ' starts at an entity name. The rest of the section is split at each following
                ' group-0 line into one record per entity.
                LineData2 = Split(v.Substring(Len(Sectup1)), vbCrLf & "  0" & vbCrLf)

            ElseIf v.IndexOf(Sectup2) <> -1 Then
                LineData2 = Split(v.Substring(Len(Sectup2)), vbCrLf & "   0" & vbCrLf)
            End If
            If LineData2 Is Nothing = False Then Exit For
        Next

        ' With no ENTITIES section, the method returns with PictEnt still Nothing, so SetFile does
        ' not switch windows.
        If LineData2 Is Nothing = True Then
            Exit Sub
        End If

        Dim tgrDraw As New List(Of EntDraw)
        Dim tgrLayer As New List(Of String)

        If tgrDraw Is Nothing Then tgrDraw = New List(Of EntDraw)
        If tgrLayer Is Nothing Then tgrLayer = New List(Of String)

        For i As Integer = 0 To UBound(LineData2)
            Dim tgrEnt As New EntDraw
            ' SetDxfEntStr parses a whole record. The type list below then decides whether the
            ' entity and its layer are kept.
            tgrEnt.SetDxfEntStr(LineData2(i))
            '必要のないENTITYを消去
            Dim tgr As Boolean = True
            For Each vEnt As String In {"LINE", "CIRCLE", "ARC", "LWPOLYLINE", "POINT"}
                If tgrEnt.EntType = vEnt Then
                    tgr = False
                    Exit For
                End If
            Next

            If tgr = False Then
                tgrDraw.Add(tgrEnt)

                If tgrLayer.IndexOf(tgrEnt.Layer) = -1 Then
                    tgrLayer.Add(tgrEnt.Layer)
                End If

            End If
        Next
        '全体から不要Entの消去
        '全体からレイヤー成分の取り出し

        '全体のレイヤー最終処理
        PictLayer = New List(Of String)
        For Each v As String In tgrLayer
            If PictLayer.IndexOf(v) = -1 Then PictLayer.Add(v)
        Next

        '交点作成
        Dim tgrCross As New List(Of Point2D)
        ' Uses the same duplicate rule as Jww_Load: same Tag, same sorted layer set, and a
        ' distance within ErrRng. Here the sorted sets are compared as joined strings.
        For n As Integer = 0 To tgrDraw.Count - 1 'エンティティの数だけ繰り返し
            Dim cross As List(Of Point2D) = GetCross(n, tgrDraw) '交点成分の取得
            If cross Is Nothing = False Then
                If tgrCross.Count = 0 Then
                    tgrCross.AddRange(cross)
                Else
                    For Each CrossVar As Point2D In cross
                        Dim tgrAdd As Boolean = True
                        Dim LayData1() As String = Split(CrossVar.Layer, vbTab)
                        Array.Sort(LayData1)
                        For Each v As Point2D In tgrCross
                            If CrossVar.Tag = v.Tag Then '交点だけじゃあない事がある。
                                'Layを比較すること。
                                'もし直線の重なりの交点が有れば、追加すること
                                Dim LayData2() As String = Split(v.Layer, vbTab)
                                Array.Sort(LayData2)
                                If Join(LayData1, vbTab) = Join(LayData2, vbTab) Then
                                    If v.Distance(CrossVar) <= ErrRng Then
                                        tgrAdd = False
                                        Exit For
                                    End If
                                End If

                            End If
                        Next
                        If tgrAdd = True Then
                            tgrCross.Add(CrossVar)
                        End If
                    Next
                End If
            End If
        Next

        PictEnt = tgrDraw
        PictCross = tgrCross

        ' After DataSyokika, PictUCS is Nothing, so the origin entry always becomes index 0 before
        ' any file UCS is added.
        If PictUCS Is Nothing = True Then Call SetOriginUCS()
        '取得
        Dim Scn1 As String = "AcDbUCSTableRecord" & vbCrLf
        ' Each block after an AcDbUCSTableRecord marker is parsed by GetUCS_XY and added only when
        ' it produced a name. AddPictUCS ignores a name already present.
        If LineData.IndexOf(Scn1) <> -1 Then
            Dim tgrUCS() As String = Split(LineData, Scn1)
            For i As Integer = 1 To UBound(tgrUCS)
                Dim tgrVar As Point2D = GetUCS_XY(tgrUCS(i))
                If tgrVar.Tag Is Nothing = False Then
                    Call AddPictUCS(tgrVar)
                End If
            Next
        End If
        ' $UCSNAME names the current UCS. Only the text after its first occurrence is parsed, and
        ' an empty name becomes "unknown".
        Scn1 = "$UCSNAME" & vbCrLf
        If LineData.IndexOf(Scn1) <> -1 Then
            Dim tgrUCS() As String = Split(LineData, Scn1)
            Dim VarUCS As Point2D = GetUCS_XY(tgrUCS(1))
            If VarUCS.Tag = "" Then
                VarUCS.Tag = "unknown"
            End If
            Dim UcsIdx As Integer = CheckNameUCS(VarUCS.Tag)
            If UcsIdx <> -1 Then
                '同名の既存データと照合
                If PictUCS(UcsIdx).OnCheck(VarUCS) = True Then
                    SelectedUCS = VarUCS
                    Exit Sub
                End If
            End If
            ' A free name is found by trying the name as is, then the name with 0000, 0001 and so
            ' on appended. "A" with "A" already taken becomes "A0000". A name not yet in the list
            ' is kept unchanged.
            Dim tgr As String = VarUCS.Tag
            Dim i As Integer = 0
            Do
                If CheckNameUCS(VarUCS.Tag) = -1 Then
                    Exit Do
                End If
                VarUCS.Tag = tgr & i.ToString("0000")
                i += 1
            Loop
            Call AddPictUCS(VarUCS)
            SelectedUCS = VarUCS
            Exit Sub
        End If
        ' Without a $UCSNAME entry, the first entry, the origin, is selected.
        SelectedUCS = PictUCS(0)

    End Sub
    ''' <summary>
    ''' Replaces PictUCS with a list holding only the point (0,0) tagged "Origin". Any earlier
    ''' entries are discarded.
    ''' </summary>
    Private Sub SetOriginUCS()
        Dim tgr As Point2D = Nothing
        tgr.X = 0
        tgr.Y = 0
        tgr.Tag = "Origin"

        PictUCS = New List(Of Point2D)
        PictUCS.Add(tgr)
    End Sub
    ''' <summary>
    ''' Appends a UCS point, creating the list when it is Nothing. A name already in the list is
    ''' ignored, so the first point with a given name is kept.
    ''' </summary>
    Private Sub AddPictUCS(ByVal Var As Point2D)
        If PictUCS Is Nothing Then
            PictUCS = New List(Of Point2D)
        Else
            Dim tgr As Integer = PictUCS.Count
            If tgr <> 0 Then
                For i As Integer = 0 To tgr - 1
                    If PictUCS(i).Tag = Var.Tag Then Exit Sub
                Next
            End If
        End If
        PictUCS.Add(Var)
    End Sub

End Class
