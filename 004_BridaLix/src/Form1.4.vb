' Converts NC program text and stored point records into drawable point entities and rebuilds the
' shared path state from them. NCD_Load reads an NC file line by line, tracking a running
' position, incremental flags and motion group, and builds POINT entities and a tab-separated
' record string. SetXacDat either reopens a referenced drawing and fills the ModuleOutPut lists
' from a stored record, or plots the record lines as points. Both loading paths replace PictEnt
' and PictLayer, hide the form, reset the path lists, append to PutOnName and PutOnXac, and call
' SetPutOn before an optional refresh. The remaining helpers read a point from code/value line
' pairs, find a named UCS entry, and gather line/arc intersections.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads alternating code and value lines; each code found adds 1, 2 or 4 to i, so one each of
    ''' "  2", " 10" and " 20" totals 7. Repeats also add, so "  2" three times plus " 10" twice
    ''' also reaches 7. If 7 is never reached, Rtn is returned without being assigned.
    ''' </summary>
    Private Function GetUCS_XY(Var As String) As Point2D
        Dim Rtn As Point2D
        Dim VarStr() As String = Split(Var, vbCrLf)
        Dim Buff As Point2D
        Buff = Nothing
        Dim i As Integer
        i = 0
        ' Stopping one short of UBound keeps VarStr(n + 1) inside the array, so the final line is
        ' only ever read as a value.
        For n = 0 To UBound(VarStr) - 1
            Select Case VarStr(n)
                Case "  2"
                    Buff.Tag = VarStr(n + 1)
                    i += 1
                Case " 10"
                    Buff.X = Val(VarStr(n + 1))
                    i += 2
                Case " 20"
                    Buff.Y = Val(VarStr(n + 1))
                    i += 4
            End Select
            If i = 7 Then
                Rtn = Buff
                Exit For
            End If
        Next
        Return Rtn
    End Function

    ''' <summary>
    ''' Linear search over PictUCS by Tag that returns the first match; an empty list makes UBound
    ''' -1, so the loop is skipped and -1 is returned.
    ''' </summary>
    Private Function CheckNameUCS(VarName As String) As Integer
        For i = 0 To UBound(PictUCS.ToArray)
            If VarName = PictUCS(i).Tag Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Sub NCD_Load(VarPath As String)
        ' CRLF is folded to LF so the single Split on vbLf below sees one NC block per line.
        Dim VarStr As String = Replace(System.IO.File.ReadAllText(VarPath), vbCrLf, vbLf)
        ' A blank file exits before any shared state is touched.
        If Trim(VarStr) = "" Then Exit Sub
        Dim VarFileName As String = System.IO.Path.GetFileName(VarPath)
        RefFileNameClean(VarFileName)
        Dim FrmSel As New FormSelect With {
            .Text = "ジオメトリ選択"
        }
        FrmSel.Location = Me.Location
        ' The user picks a DimensionSet by name, and -1 means nothing was chosen, which also
        ' leaves all state unchanged.
        Dim GetID As Integer = FrmSel.ReturnIndexPosAnc(Geom.GetDimNameArray, -1)
        If GetID = -1 Then Exit Sub
        Dim Dim1 As DimensionSet = Geom.Dimension(GetID)
        Dim GCodeNums As New List(Of Integer)
        ' Each G_Act entry loses its first character and is read as a number, so "G01" becomes 1;
        ' list order decides which group digit a code maps to.
        For Each gg In Dim1.G_Act
            GCodeNums.Add(Val(gg.Substring(1)))
        Next
        Dim NowPs As New Point2D
        Dim NowIncH As Boolean = False
        Dim NowIncV As Boolean = False
        Dim NowGrp As String = "0"
        Dim NowXac As String = ""
        ' TgrFirst forces the first non-blank line to be emitted even when it would be skipped or
        ' matches the start position.
        Dim TgrFirst As Boolean = True
        Dim Rtn As New List(Of EntDraw)
        For Each V1 In Split(VarStr, vbLf)
            If Trim(V1) <> "" Then
                Dim TgrSkip As Boolean = False
                ' The rest of the loop treats this result as words joined by "_", each split by
                ' "\" into a key and a value, such as "X\10".
                Dim V2 As String = SeparateClm(V1)

                ' Starting from the previous position keeps an axis modal, so a line without that
                ' axis word keeps its old coordinate; Tag keeps the raw line.
                Dim PointXY As New Point2D
                PointXY.Tag = V1
                PointXY.X = NowPs.X
                PointXY.Y = NowPs.Y

                ' True means incremental: G91 sets it and the record marks such
                ' values with "i". Because G90/G91 are looked for before the words are read, they
                ' govern every axis word on the line wherever they appear.
                Dim NowIncHw As Boolean = NowIncH
                Dim NowIncVw As Boolean = NowIncV
                If V2.IndexOf("G\90") <> -1 Then
                    NowIncHw = False
                    NowIncVw = False
                ElseIf V2.IndexOf("G\91") <> -1 Then
                    NowIncHw = True
                    NowIncVw = True
                End If

                Dim GrpL As New List(Of String)
                For Each V6 In Split(V2, "_")
                    If V6.IndexOf("\") = -1 Then Continue For
                    If V6 = "G\90" Or V6 = "G\91" Then Continue For
                    Dim V3() As String = Split(V6, "\")
                    Dim V4 As String = V3(0)
                    Dim V5 As String = V3(1)

                    ' Every axis value is divided by its Ratio, so with Ratio 2 a word value of 10
                    ' gives 5. With Turn set, KeyAbs always assigns and KeyInc always adds.
                    ' Otherwise, KeyAbs follows the G90/G91 state and KeyInc assigns.
                    Select Case V4
                        Case Dim1.AxisH.KeyAbs
                            If Dim1.Turn Then
                                PointXY.X = Val(V5) / Dim1.AxisH.Ratio
                            ElseIf NowIncHw = False Then
                                PointXY.X = Val(V5) / Dim1.AxisH.Ratio
                            Else
                                PointXY.X += Val(V5) / Dim1.AxisH.Ratio
                            End If
                        Case Dim1.AxisH.KeyInc
                            If Dim1.Turn Then
                                PointXY.X += Val(V5) / Dim1.AxisH.Ratio
                            Else
                                PointXY.X = Val(V5) / Dim1.AxisH.Ratio
                            End If
                        Case Dim1.AxisH.KeyExt
                            ' The Replace changes the text only when the key is "I", turning "I\3"
                            ' into "H3"; other keys keep their backslash.
                            GrpL.Add(Replace(V6, "I\", "H"))
                        Case Dim1.AxisV.KeyAbs
                            If Dim1.Turn Then
                                PointXY.Y = Val(V5) / Dim1.AxisV.Ratio
                            ElseIf NowIncVw = False Then
                                PointXY.Y = Val(V5) / Dim1.AxisV.Ratio
                            Else
                                PointXY.Y += Val(V5) / Dim1.AxisV.Ratio
                            End If
                        Case Dim1.AxisV.KeyInc
                            If Dim1.Turn Then
                                PointXY.Y += Val(V5) / Dim1.AxisV.Ratio
                            Else
                                PointXY.Y = Val(V5) / Dim1.AxisV.Ratio
                            End If
                        Case Dim1.AxisV.KeyExt
                            GrpL.Add(Replace(V6, "J\", "V"))
                        Case "R"
                            ' An R word is kept without its separator, so "R\5" becomes "R5".
                            GrpL.Add(Replace(V6, "\", ""))
                        Case "G"
                            Dim VG As Double = Val(V5)
                            ' Select Case takes the first matching case, so GCodeNums entries are
                            ' tested before the skip lists, and a skip code that equals one of
                            ' them gives a group digit instead. The second list only skips when
                            ' the BlockSkipG28 setting, which defaults to ON, reads "on".
                            Select Case VG
                                ' GCodeNums must hold at least four entries, because a G word that
                                ' matches none of the first three reads GCodeNums(3).
                                Case GCodeNums(0)
                                    GrpL.Add("0")
                                Case GCodeNums(1)
                                    GrpL.Add("1")
                                Case GCodeNums(2)
                                    GrpL.Add("2")
                                Case GCodeNums(3)
                                    GrpL.Add("3")
                                Case 4, 10, 65, 66, 67
                                    TgrSkip = True
                                Case 28, 30, 52, 53, 54, 55, 56, 57, 58, 59
                                    If LCase(GetCnf("BlockSkipG28", "ON")) = "on" Then TgrSkip = True
                            End Select
                        ' These keys are accepted and ignored, as is any other key that matches no
                        ' case.
                        Case "S", "M", "T", "D", "H", "L", "N", "O", "P"
                        Case "Q"
                    End Select
                Next
                ' A line with no group words inherits the whole previous group string. Otherwise
                ' sorting normally brings the digit first, so {"R5","2"} becomes {"2","R5"}.
                If GrpL.Count = 0 Then
                    GrpL.Add(NowGrp)
                Else
                    GrpL.Sort()
                End If
                ' When only H, V or R words were found, the previous motion digit is put in front,
                ' so NowGrp "2,R5" plus a lone "R3" gives {"2","R3"}.
                If IsNumeric(GrpL(0).Substring(0, 1)) = False Then
                    GrpL.Insert(0, NowGrp.Substring(0, 1))
                End If
                ' An arc group with no parameter, or with a single parameter that is not R, drops
                ' to group "1". So {"3"} and {"3","H2"} both become {"1"}, while {"2","R5"} and
                ' lists of three or more entries stay unchanged.
                If GrpL(0) = "2" Or GrpL(0) = "3" Then
                    Select Case GrpL.Count
                        Case 1
                            GrpL(0) = "1"
                        Case 2
                            If UCase(GrpL(1).Substring(0, 1)) <> "R" Then
                                GrpL.RemoveAt(1)
                                GrpL(0) = "1"
                            End If
                    End Select
                End If
                ' Skipped lines emit nothing but still carry their G90/G91 change forward; the
                ' first line is never skipped.
                If TgrSkip = True And TgrFirst = False Then
                    NowIncH = NowIncHw
                    NowIncV = NowIncVw
                    Continue For
                End If
                ' Lines for which NowPs.OnCheck(PointXY) returns True are dropped the same way,
                ' except for the first line.
                If NowPs.OnCheck(PointXY) = True And TgrFirst = False Then
                    NowIncH = NowIncHw
                    NowIncV = NowIncVw
                    Continue For
                End If

                ' Record format: X with an "a" or "i" flag, Y with its flag, then the comma-joined
                ' groups, each ending in a tab. For example, X 5 absolute, Y 2.5 incremental and
                ' {"2","R5"} give "5a", "2.5i", "2,R5" plus a trailing tab.
                V2 = CStr(PointXY.X) & IIf(NowIncHw, "i", "a") & vbTab
                V2 &= CStr(PointXY.Y) & IIf(NowIncVw, "i", "a") & vbTab
                V2 &= Join(GrpL.ToArray, ",") & vbTab


                ' Records are joined with CRLF, which is how SetPutOn and the later scan split
                ' them.
                If NowXac = "" Then
                    NowXac = V2
                Else
                    NowXac &= vbCrLf & V2
                End If

                ' Each emitted line becomes a white POINT on the NCD layer, carrying the raw block
                ' text.
                Dim AddEnt As New EntDraw
                AddEnt.EntType = "POINT"
                AddEnt.VarText = V1
                AddEnt.Layer = "NCD"
                AddEnt.LineType = ""
                AddEnt.L_Width = 1
                AddEnt.Pos = New List(Of Point2D)
                AddEnt.Pos.Add(PointXY)
                AddEnt.RGB = {255, 255, 255}
                Rtn.Add(AddEnt)
                ' The running position and flags advance only after a point is emitted, so skipped
                ' lines never move NowPs.
                NowPs.X = PointXY.X
                NowPs.Y = PointXY.Y
                NowIncH = NowIncHw
                NowIncV = NowIncVw
                ' NowGrp keeps the full group string, parameters included, so later lines without
                ' group words inherit the R, H and V values as well.
                NowGrp = Join(GrpL.ToArray, ",")

                TgrFirst = False
            End If
        Next
        ' The drawn entities and layer list are replaced outright rather than merged.
        PictEnt = Rtn
        PictLayer = New List(Of String)
        PictLayer.Add("NCD")
        SetOriginUCS()

        OpenConsole()
        MyPict.Text = "NCD"
        MyPict.Owner = Me
        Me.Hide()

        '' Graph読み込み
        PickPnt = New List(Of Point2D)
        ' The path lists and absolute flags are emptied so that SetPutOn starts from the new
        ' record alone.
        IncH = New List(Of Boolean)
        IncV = New List(Of Boolean)
        PathCode = New List(Of String)
        PathCodeSelect = New List(Of Integer)
        PictCross = New List(Of Point2D)
        ExtPathCode = New List(Of String)
        TgrAbsH = False
        TgrAbsV = False
        EnhLayer = PictLayer
        If PutOnName Is Nothing Then PutOnName = New List(Of String)
        PutOnName.Add(VarFileName)
        If PutOnXac Is Nothing Then PutOnXac = New List(Of String)
        PutOnXac.Add(NowXac)
        ' LastPutOn points at the record just appended, and that record is placed at the origin.
        LastPutOn = PutOnXac.Count - 1
        SetPutOn(LastPutOn, New Point2D With {.X = 0, .Y = 0})
        ' Val stops at the comma, so "0,R5" reads as 0 and "2,R5" as 2. Any record with a nonzero
        ' third field ends the method before RefreshOutPut, which needs an existing PntList
        ' anyway.
        For Each VL In Split(NowXac, vbCrLf)
            Dim VLp() As String = Split(VL, vbTab)
            If UBound(VLp) > 1 AndAlso Val(VLp(2)) <> 0 Then Exit Sub
        Next
        If PntList IsNot Nothing Then
            PntList.TgrPath = False
            RefreshOutPut()
        End If
    End Sub
    ''' <summary>
    ''' DictXac splits the stored text into keys. A Path to an existing .dxf, .dwg or .jww file
    ''' reloads that drawing and the ModuleOutPut lists; every other case plots the Data lines as
    ''' points.
    ''' </summary>
    Private Sub SetXacDat(XacStr As String, Optional Title As String = "XacUnkuown")
        ' Blank input returns before any state changes.
        If Trim(XacStr) = "" Then Exit Sub
        Dim Rtn As Dictionary(Of String, String) = DictXac(XacStr)

        If Rtn.ContainsKey("Path") Then
            If System.IO.File.Exists(Rtn("Path")) = True Then
                Dim TgtExt As String = System.IO.Path.GetExtension(Rtn("Path"))
                Select Case LCase(TgtExt)
                    Case ".dxf", ".dwg", ".jww"
                        SetFile(Rtn("Path"), False)

                        Dim Entities() As String = Split(Rtn("Data"), vbCrLf)
                        ModuleOutPut.PickPnt = New List(Of Point2D)
                        ModuleOutPut.IncH = New List(Of Boolean)
                        ModuleOutPut.IncV = New List(Of Boolean)
                        ModuleOutPut.PathCode = New List(Of String)
                        ModuleOutPut.PathCodeSelect = New List(Of Integer)
                        ModuleOutPut.ExtPathCode = New List(Of String)
                        For Each Ent In Entities
                            ' Lines without a tab, such as a title line, are ignored here.
                            If Ent.IndexOf(vbTab) = -1 Then Continue For
                            Dim Ent0() As String = Split(Ent, vbTab)
                            Dim PntXY As New Point2D
                            ' Val reads only the leading number, so "5a" gives 5 and the flag
                            ' letter is ignored.
                            PntXY.SetXY(Val(Ent0(0)), Val(Ent0(1)))
                            ModuleOutPut.PickPnt.Add(PntXY)
                            ' The incremental flag is the last character compared without case, so
                            ' "2.5i" and "2.5I" both mean incremental.
                            ModuleOutPut.IncH.Add(LCase(Ent0(0).Substring(Len(Ent0(0)) - 1)) = "i")
                            ModuleOutPut.IncV.Add(LCase(Ent0(1).Substring(Len(Ent0(1)) - 1)) = "i")
                            If UBound(Ent0) >= 2 Then
                                Dim S2 As String = "0"
                                ' The group field has each "/" turned into a tab, and a blank
                                ' field becomes "0", the same as a missing field.
                                If Trim(Ent0(2)) <> "" Then S2 = Replace(Ent0(2), "/", vbTab)
                                ModuleOutPut.PathCode.Add(S2)
                            Else
                                ModuleOutPut.PathCode.Add("0")
                            End If
                            ModuleOutPut.PathCodeSelect.Add(0)
                            ' Records from NCD_Load end with a tab, so Split gives them an empty
                            ' fourth field and an empty ExtPathCode.
                            If UBound(Ent0) >= 3 Then
                                ModuleOutPut.ExtPathCode.Add(Ent0(3))
                            Else
                                ModuleOutPut.ExtPathCode.Add("")
                            End If
                        Next
                        ' Offset is read as "x/y" and stored under the name "XacLast".
                        If Rtn.ContainsKey("Offset") Then
                            Dim VOffX() As String = Split(Rtn("Offset"), "/")
                            ModuleOutPut.AddOffSet({Val(VOffX(0)), Val(VOffX(1))}, "XacLast")
                        End If
                        ModuleOutPut.RefreshOutPut()
                        ' Exiting here skips the point plotting below, which runs only when the
                        ' Path branch did not load a drawing.
                        Exit Sub
                    Case Else
                End Select
            End If
        End If

        Dim Entities2() As String = Split(Rtn("Data"), vbCrLf)
        Dim TgtLayer As String = "Xac"
        BackGroundFilePath = ""
        ' A first line without a tab is taken as the title and overrides the Title argument.
        If Entities2(0).IndexOf(vbTab) = -1 Then
            Title = Entities2(0)
        End If
        Dim Ents As New List(Of EntDraw)
        Dim Dats As New List(Of String)
        ' Only tab-bearing lines become points; Dats keeps them in order so PutOnXac stores the
        ' data without the title line.
        For Each Ent In Entities2
            If Ent.IndexOf(vbTab) <> -1 Then
                Dim S2() As String = Split(Ent, vbTab)
                Dim AddEnt As New EntDraw
                AddEnt.EntType = "POINT"
                AddEnt.VarText = ""
                AddEnt.Layer = TgtLayer
                AddEnt.LineType = ""
                AddEnt.L_Width = 1
                AddEnt.Pos = New List(Of Point2D)
                Dim AddPos As New Point2D With {
                    .X = Val(S2(0)),
                    .Y = Val(S2(1)),
                    .Tag = "点"
                }
                AddEnt.Pos.Add(AddPos)
                AddEnt.RGB = {255, 255, 255}
                Ents.Add(AddEnt)
                Dats.Add(Ent)
            End If
        Next
        PictEnt = Ents
        PictLayer = New List(Of String)
        PictLayer.Add(TgtLayer)
        SetOriginUCS()

        OpenConsole()
        MyPict.Text = Title
        MyPict.Owner = Me
        Me.Hide()

        '' Graph読み込み
        PickPnt = New List(Of Point2D)
        IncH = New List(Of Boolean)
        IncV = New List(Of Boolean)
        PathCode = New List(Of String)
        PathCodeSelect = New List(Of Integer)
        PictCross = New List(Of Point2D)
        ExtPathCode = New List(Of String)
        TgrAbsH = False
        TgrAbsV = False
        EnhLayer = PictLayer
        Dim VarGet As String = Join(Dats.ToArray, vbCrLf)
        If PutOnName Is Nothing Then PutOnName = New List(Of String)
        PutOnName.Add(Title)
        If PutOnXac Is Nothing Then PutOnXac = New List(Of String)
        PutOnXac.Add(VarGet)
        LastPutOn = PutOnXac.Count - 1
        ' The record is placed at a default-constructed Point2D, unlike NCD_Load, which passes an
        ' explicit 0,0.
        SetPutOn(LastPutOn, New Point2D)
        ' The same rule as in NCD_Load applies: any nonzero group field skips the refresh.
        For Each VL In Dats
            Dim VLp() As String = Split(VL, vbTab)
            If UBound(VLp) > 1 AndAlso Val(VLp(2)) <> 0 Then Exit Sub
        Next
        If PntList IsNot Nothing Then
            PntList.TgrPath = False
            RefreshOutPut()
        End If
    End Sub
    ''' <summary>
    ''' The target entity at TgtID is tested against every other entity. A line is always passed
    ''' first to LineArcCross whichever side it is on, and arcs and circles share the same routines.
    ''' LWPOLYLINE and all other types add nothing.
    ''' </summary>
    Private Function GetCross(TgtID As Integer, ChkEnt As List(Of EntDraw)) As List(Of Point2D)
        Dim Rtn As New List(Of Point2D)
        Dim Ent As EntDraw = ChkEnt(TgtID)
        Select Case UCase(Ent.EntType)
            Case "LINE"
                For n = 0 To ChkEnt.Count - 1
                    If n <> TgtID Then
                        Dim ChkEnt2 = ChkEnt(n)
                        Select Case UCase(ChkEnt2.EntType)
                            Case "LINE"
                                Dim LineA As List(Of Point2D) = LineLineCross(Ent, ChkEnt2)
                                If LineA Is Nothing = False Then
                                    Rtn.AddRange(LineA)
                                End If
                            Case "ARC", "CIRCLE"
                                Dim LineA As List(Of Point2D) = LineArcCross(Ent, ChkEnt2)
                                If LineA Is Nothing = False Then
                                    Rtn.AddRange(LineA)
                                End If
                        End Select

                    End If
                Next
            Case "ARC", "CIRCLE"
                For n = 0 To ChkEnt.Count - 1
                    If n <> TgtID Then
                        Dim ChkEnt2 = ChkEnt(n)
                        Select Case UCase(ChkEnt2.EntType)
                            Case "LINE"
                                Dim LineA As List(Of Point2D) = LineArcCross(ChkEnt2, Ent)
                                If LineA Is Nothing = False Then
                                    Rtn.AddRange(LineA)
                                End If
                            Case "ARC", "CIRCLE"

                                Dim LineA As List(Of Point2D) = ArcArcCross(Ent, ChkEnt2)
                                If LineA Is Nothing = False Then
                                    Rtn.AddRange(LineA)
                                End If
                        End Select
                    End If
                Next
            Case "LWPOLYLINE"
        End Select
        ' Points with a NaN coordinate are dropped, and an empty result is returned as Nothing
        ' rather than an empty list, so callers must check for Nothing.
        Dim Rtn2 As New List(Of Point2D)
        For Each X1 In Rtn
            If Double.IsNaN(X1.X) = False AndAlso Double.IsNaN(X1.Y) = False Then Rtn2.Add(X1)
        Next
        If Rtn2.Count = 0 Then Return Nothing
        Return Rtn2
    End Function
End Class
