' Offsets a picked 2D path of lines and arcs by a signed distance and replaces the form's point
' lists with the result. ActOffset turns the text from GetXac into one EntDraw per pair of
' neighbouring lines and offsets each piece with GetEntOffSet. It then joins neighbouring offset
' pieces at the crossing nearest each original vertex, found by EntCrossByEnt through
' LineLineCross or LineArcCross. Where two pieces do not meet, a corner arc of radius |VarOffset|
' bridges the gap. Output rows are built as "X<tab>Y<tab>code" strings, then shifted by
' ModuleOutPut.GetOffSetXY into PickPnt and PathCode, and the output is refreshed.
Imports System.Math
Partial Public Class FormPntList
    Inherits Form

    '偏移
    Public Sub ActOffset(VarOffset As Double)
        ' These lists take a copy of the current points, codes and selections before the form's
        ' lists are replaced at the end.
        Dim InitPnt As New List(Of Point2D)
        Dim InitCode As New List(Of String)
        Dim InitSelect As New List(Of Integer)
        Dim IsClosed As Boolean
        With PickPnt
            ' The path counts as closed when its last picked point matches the first by OnCheck;
            ' PickPnt must hold at least one point.
            IsClosed = .Item(.Count - 1).OnCheck(.Item(0))
        End With
        For i = 0 To PickPnt.Count - 1
            InitPnt.Add(PickPnt.Item(i))
            InitCode.Add(PathCode.Item(i))
            InitSelect.Add(PathCodeSelect.Item(i))
        Next

        ' Each line holds X, Y and a path code separated by tabs, and the code may carry text
        ' after a "/". At least two lines are needed, since XacStr(1) is read below.
        Dim XacStr() As String = Split(GetXac(), vbCrLf)
        Dim XacMaxCnt As Integer = UBound(XacStr)
        Dim EntSET As New List(Of EntDraw)
        ' Piece LinCnt-1 runs from vertex LinCnt-1 to vertex LinCnt and takes the code of its end
        ' line. Four lines give UBound 3 and pieces 0 to 2.
        For LinCnt = 1 To XacMaxCnt
            Dim StartXacA As String = XacStr(LinCnt - 1)
            Dim StartXacB() As String = Split(StartXacA, vbTab)
            Dim StartXY As Point2D = CreatePosXY(Val(StartXacB(0)), Val(StartXacB(1)))
            Dim MidXacC() As String = Split(XacStr(LinCnt), vbTab)
            Dim MidXY As Point2D = CreatePosXY(Val(MidXacC(0)), Val(MidXacC(1)))
            EntSET.Add(CreateEnt(StartXY, MidXY, MidXacC(2)))
        Next

        ' Collects output rows as "X<tab>Y<tab>code", one per vertex plus any corner arcs added
        ' where offset pieces fail to meet.
        Dim GeomSet As New List(Of String)

        '先頭点処理
        If IsClosed Then
            ' On a closed path the first vertex joins the last piece to the first one; the third
            ' argument is the start vertex of the piece being offset.
            Dim EntA As EntDraw = GetEntOffSet(EntSET(EntSET.Count - 1), VarOffset, PickPnt.Item(PickPnt.Count - 2))
            Dim EntB As EntDraw = GetEntOffSet(EntSET(0), VarOffset, PickPnt.Item(0))
            Dim CrossPnt As List(Of Point2D) = EntCrossByEnt(EntA, EntB, False)
            If CrossPnt.Count = 0 Then
                ' When the first piece has code 2, its offset entity's PosEnd is used as the point
                ' where the offset path starts.
                If Get1stPathCode(XacStr(1)) <> 2 Then
                    GeomSet.Add(CStr(EntB.PosStart.X) & "a" & vbTab & CStr(EntB.PosStart.Y) & "a" & vbTab & "0")
                Else '   End Pnt of GEOM
                    GeomSet.Add(CStr(EntB.PosEnd.X) & "a" & vbTab & CStr(EntB.PosEnd.Y) & "a" & vbTab & "0")
                End If
            Else
                ' The first point is always written with path code 0. Of several crossings, the
                ' one nearest the original vertex is kept, the same choice made at the tail.
                Dim MinusPnt As Point2D = GetXacXY(XacStr(0))
                Dim GetPnt As Point2D = CrossPnt.Item(0)
                Dim AbDist As Double = GetPnt.Distance(MinusPnt)
                For Each CtPnt As Point2D In CrossPnt
                    Dim TmpVal As Double = CtPnt.Distance(MinusPnt)
                    If TmpVal > AbDist Then Continue For
                    AbDist = TmpVal
                    GetPnt = CtPnt
                Next
                ' Path code 0 marks this row as the start of the path.
                GeomSet.Add(GetGeomXac(GetPnt.X, GetPnt.Y) & "0")
            End If
        Else
            Dim EntB As EntDraw = GetEntOffSet(EntSET.Item(0), VarOffset, PickPnt.Item(0))
            ' An open path starts where the first offset piece starts, with no joining needed.
            If Get1stPathCode(XacStr(1)) <> 2 Then
                GeomSet.Add(GetGeomXac(EntB.PosStart.X, EntB.PosStart.Y) & "0")
            Else '   End Pnt of GEOM
                GeomSet.Add(GetGeomXac(EntB.PosEnd.X, EntB.PosEnd.Y) & "0")
            End If
        End If

        '中間点処理
        If UBound(XacStr) > 1 Then
            ' Each inner vertex joins offset piece LinCnt-1 to piece LinCnt; vertices 0 and UBound
            ' are handled by the head and tail blocks.
            For LinCnt = 1 To UBound(XacStr) - 1
                Dim MinusPnt As Point2D = GetXacXY(XacStr(LinCnt))
                ' For a field such as "2,R5/x", ItemCode0 is "2,R5" and TxtCode is {"2","R5"}.
                Dim ItemCode0 As String = Split(Split(XacStr(LinCnt), vbTab)(2), "/")(0)
                Dim TxtCode() As String = Split(ItemCode0, ",")
                Dim EntA As EntDraw = GetEntOffSet(EntSET(LinCnt - 1), VarOffset, GetXacXY(XacStr(LinCnt - 1)))
                Dim EntB As EntDraw = GetEntOffSet(EntSET(LinCnt), VarOffset, GetXacXY(XacStr(LinCnt)))
                ' NowPnt is the last row written, which is the start of the offset arc that ends
                ' at this vertex.
                Dim NowPnt As Point2D = GetXacXY(GeomSet(GeomSet.Count - 1))
                Dim CrossPnt As List(Of Point2D) = EntCrossByEnt(EntA, EntB, False)
                If CrossPnt.Count > 0 Then
                    Dim GetPnt As Point2D = CrossPnt.Item(0)
                    Dim AbDist As Double = GetPnt.Distance(MinusPnt)
                    For Each CtPnt As Point2D In CrossPnt
                        Dim TmpVal As Double = CtPnt.Distance(MinusPnt)
                        If TmpVal > AbDist Then Continue For
                        AbDist = TmpVal
                        GetPnt = CtPnt
                    Next
                    Dim GeomCode As String = GetGeomXac(GetPnt.X, GetPnt.Y)
                    ' Codes 0 and 1 are copied as they stand. Any other code keeps its number and
                    ' is rewritten from the offset arc, as R and its new radius or as H and V.
                    Select Case TxtCode(0)
                        Case "0", "1"
                            GeomCode += ItemCode0
                        Case Else
                            If TxtCode(1).Substring(0, 1) = "R" Then
                                GeomCode &= TxtCode(0) & ",R" & CStr(EntA.Radius)
                            Else
                                ' H and V are the offset arc's center minus its start point. A
                                ' center at (10,0) after a row at (7,0) gives ",H3,V0".
                                Dim AbsH As Double = EntA.Pos.Item(0).X - NowPnt.X
                                Dim AbsV As Double = EntA.Pos.Item(0).Y - NowPnt.Y
                                GeomCode &= TxtCode(0) & ",H" & CStr(AbsH) & ",V" & CStr(AbsV)
                            End If
                    End Select
                    GeomSet.Add(GeomCode)
                Else
                    ' No crossing means the offset pieces leave a gap. EntA is closed at its end
                    ' point (its PosStart for code 2), then a corner arc runs to EntB's first
                    ' point.
                    Dim GeomCode As String = GetGeomXac(EntA.PosEnd.X, EntA.PosEnd.Y)
                    ' Code 2 takes PosStart as the end of the offset piece, mirroring the head's
                    ' use of PosEnd for code 2.
                    If TxtCode(0) = "2" Then GeomCode = GetGeomXac(EntA.PosStart.X, EntA.PosStart.Y)
                    Select Case TxtCode(0)
                        Case "0", "1"
                            GeomCode += ItemCode0
                        Case Else
                            If TxtCode(1).Substring(0, 1) = "R" Then
                                GeomCode &= TxtCode(0) & ",R" & CStr(EntA.Radius)
                            Else
                                Dim AbsH As Double = EntA.Pos.Item(0).X - NowPnt.X
                                Dim AbsV As Double = EntA.Pos.Item(0).Y - NowPnt.Y
                                GeomCode &= TxtCode(0) & ",H" & CStr(AbsH) & ",V" & CStr(AbsV)
                            End If
                    End Select

                    GeomSet.Add(GeomCode)
                    GeomCode = GetGeomXac(EntB.PosStart.X, EntB.PosStart.Y)
                    ' A next piece with code 2 starts at its PosEnd, as in the head block.
                    If Get1stPathCode(XacStr(LinCnt + 1)) = 2 Then GeomCode = GetGeomXac(EntB.PosEnd.X, EntB.PosEnd.Y)
                    Dim TmpTxt As String = Split(Split(XacStr(LinCnt + 1), vbTab)(2), "/")(0)
                    ' The bridging arc's direction follows the offset sign: VarOffset 1.5 gives
                    ' "2,R1.5", and -1.5 gives "3,R1.5".
                    GeomCode = GeomCode & IIf(VarOffset > 0, "2,R", "3,R") & CStr(Math.Abs(VarOffset))
                    GeomSet.Add(GeomCode)
                End If
            Next
        End If

        ' EndLine is the last vertex index, so EntSET(EndLine-1) is the last piece.
        Dim EndLine As Integer = UBound(XacStr)
        '後端点処理
        If IsClosed Then
            ' The closed tail joins the last piece back to the first one at vertex 0, keeping the
            ' crossing nearest that vertex.
            Dim NowPnt As Point2D = GetXacXY(GeomSet.Item(GeomSet.Count - 1))
            Dim EntA As EntDraw = GetEntOffSet(EntSET(EndLine - 1), VarOffset, GetXacXY(XacStr(EndLine - 1)))
            Dim EntB As EntDraw = GetEntOffSet(EntSET(0), VarOffset, GetXacXY(XacStr(0)))
            Dim CrossPnt As List(Of Point2D) = EntCrossByEnt(EntA, EntB, False)
            Dim MinusPnt As Point2D = GetXacXY(XacStr(0))
            If CrossPnt.Count > 0 Then
                Dim GetPnt As Point2D = CrossPnt.Item(0)
                Dim AbDist As Double = GetPnt.Distance(MinusPnt)
                For Each CtPnt As Point2D In CrossPnt
                    Dim TmpVal As Double = CtPnt.Distance(MinusPnt)
                    If TmpVal > AbDist Then Continue For
                    AbDist = TmpVal
                    GetPnt = CtPnt
                Next
                Dim GeomCode As String = GetGeomXac(GetPnt.X, GetPnt.Y)
                ' The closing row takes its code number from the last line, since it ends the last
                ' piece.
                Dim TmpNum As Integer = Get1stPathCode(XacStr(EndLine))
                GeomCode += CStr(TmpNum)
                If TmpNum = 2 Or TmpNum = 3 Then
                    ' Field 1 of the comma split decides between an R radius form and the H, V
                    ' center form.
                    Dim TmpTxt As String = Split(Split(Split(XacStr(EndLine), vbTab)(2), "/")(0), ",")(1)
                    If TmpTxt.Substring(0, 1) = "R" Then
                        GeomCode &= ",R" & CStr(EntA.Radius)

                    Else
                        ' H and V are measured from the last row written, the start of the closing
                        ' offset arc.
                        Dim AbsH As Double = EntA.Pos.Item(0).X - GetXacXY(GeomSet.Item(GeomSet.Count - 1)).X
                        Dim AbsV As Double = EntA.Pos.Item(0).Y - GetXacXY(GeomSet.Item(GeomSet.Count - 1)).Y
                        GeomCode &= ",H" & CStr(AbsH) & ",V" & CStr(AbsV)
                    End If
                End If

                GeomSet.Add(GeomCode)
            Else
                ' Without a crossing, the last piece is ended on its own and a bridging arc is
                ' added back to the first output row.
                Dim GeomCode As String = GetGeomXac(EntA.PosEnd.X, EntA.PosEnd.Y)
                Dim ItemCode() As String = Split(Split(Split(XacStr(EndLine), vbTab)(2), "/")(0), ",")
                If ItemCode(0) = "2" Then GeomCode = GetGeomXac(EntA.PosStart.X, EntA.PosStart.Y)
                Select Case ItemCode(0)
                    Case "0", "1"
                        GeomCode &= ItemCode(0)
                    Case Else
                        If ItemCode(1).Substring(0, 1) = "R" Then
                            GeomCode &= ItemCode(0) & ",R" & CStr(EntA.Radius)
                        Else
                            Dim AbsH As Double = EntA.Pos.Item(0).X - NowPnt.X
                            Dim AbsV As Double = EntA.Pos.Item(0).Y - NowPnt.Y
                            GeomCode &= ItemCode(0) & ",H" & CStr(AbsH) & ",V" & CStr(AbsV)
                        End If
                End Select
                GeomSet.Add(GeomCode)
                ' The closing arc ends on the row written for vertex 0, so the output path closes
                ' on its own first point.
                Dim NewXY As Point2D = GetXacXY(GeomSet.Item(0))
                GeomCode = GetGeomXac(NewXY.X, NewXY.Y)
                GeomCode = GeomCode & IIf(VarOffset > 0, "2,R", "3,R") & CStr(Math.Abs(VarOffset))
                GeomSet.Add(GeomCode)
            End If
        Else
            ' An open path ends where the last offset piece ends, with no joining to the first
            ' piece.
            Dim NowPnt As Point2D = GetXacXY(GeomSet.Item(GeomSet.Count - 1))
            Dim EntA As EntDraw = GetEntOffSet(EntSET(EndLine - 1), VarOffset, GetXacXY(XacStr(EndLine - 1)))
            Dim GeomCode As String = GetGeomXac(EntA.PosEnd.X, EntA.PosEnd.Y)
            Dim ItemCode() As String = Split(Split(Split(XacStr(EndLine), vbTab)(2), "/")(0), ",")
            If ItemCode(0) = "2" Then GeomCode = GetGeomXac(EntA.PosStart.X, EntA.PosStart.Y)
            Select Case ItemCode(0)
                Case "0", "1"
                    GeomCode &= ItemCode(0)
                Case Else
                    If ItemCode(1).Substring(0, 1) = "R" Then
                        GeomCode &= ItemCode(0) & ",R" & CStr(EntA.Radius)
                    Else
                        Dim AbsH As Double = EntA.Pos.Item(0).X - NowPnt.X
                        Dim AbsV As Double = EntA.Pos.Item(0).Y - NowPnt.Y
                        GeomCode &= ItemCode(0) & ",H" & CStr(AbsH) & ",V" & CStr(AbsV)
                    End If
            End Select
            GeomSet.Add(GeomCode)
        End If

        '更新
        Dim NewPickPnt As New List(Of Point2D)
        Dim NewPathCode As New List(Of String)
        Dim NewPathSelect As New List(Of Integer)
        Dim NewIncH As New List(Of Boolean)
        Dim NewIncV As New List(Of Boolean)
        Dim NewExt As New List(Of String)

        ' Each row is shifted by GetOffSetXY. Val reads only the leading number, so the "a" suffix
        ' written at a closed head is dropped.
        For Each Lin As String In GeomSet
            Dim TmpStr() As String = Split(Lin, vbTab)
            Dim NxPnt As Point2D = CreatePosXY(Val(TmpStr(0)) + ModuleOutPut.GetOffSetXY.X, Val(TmpStr(1)) + ModuleOutPut.GetOffSetXY.Y)
            NewPickPnt.Add(NxPnt)
            NewPathCode.Add(TmpStr(2))
            ' The new points start unselected, with IncH and IncV off and no extra path code.
            NewPathSelect.Add(0)
            NewIncH.Add(False)
            NewIncV.Add(False)
            NewExt.Add("")
        Next
        ' SetOld is called before the lists are swapped and RefreshOutPut after, so both see the
        ' matching state.
        ModuleOutPut.SetOld()
        PickPnt = NewPickPnt
        IncH = NewIncH
        IncV = NewIncV
        PathCode = NewPathCode
        PathCodeSelect = NewPathSelect
        ExtPathCode = NewExt
        ModuleOutPut.RefreshOutPut()

        ' The caret is moved to the end of the list text before IndexChange runs.
        Dim TextLen As Integer = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionStart = TextLen
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()

    End Sub
    ''' <summary>
    ''' Only LINE, ARC and CIRCLE pairs are tested; any other type gives an empty list. A line is
    ''' always passed first to LineArcCross.
    ''' </summary>
    Private Function EntCrossByEnt(CrtEnt As EntDraw, VarEnt As EntDraw, Optional NotSrcTan As Boolean = False) As List(Of Point2D)
        Dim CheckType() As String = {"LINE", "ARC", "CIRCLE"}
        If Array.IndexOf(CheckType, CrtEnt.EntType) = -1 Then Return New List(Of Point2D)
        If Array.IndexOf(CheckType, VarEnt.EntType) = -1 Then Return New List(Of Point2D)

        Dim OutList As New List(Of Point2D)
        If CrtEnt.EntType = "LINE" Then
            If VarEnt.EntType = "LINE" Then
                OutList = LineLineCross(CrtEnt, VarEnt)
            Else
                OutList = LineArcCross(CrtEnt, VarEnt, NotSrcTan)
            End If
        Else
            If VarEnt.EntType = "LINE" Then
                OutList = LineArcCross(VarEnt, CrtEnt, NotSrcTan)
            Else
                OutList = ArcArcCross(CrtEnt, VarEnt, NotSrcTan)
            End If
        End If

        Dim Pnts As New List(Of Point2D)
        ' Shared end points also count as crossings. This covers collinear lines touching end to
        ' end, which LineLineCross rejects as parallel.
        If IsSamePoint(CrtEnt.PosStart, VarEnt.PosStart) Then Pnts.Add(CrtEnt.PosStart.Clone)
        If IsSamePoint(CrtEnt.PosStart, VarEnt.PosEnd) Then Pnts.Add(CrtEnt.PosStart.Clone)
        If IsSamePoint(CrtEnt.PosEnd, VarEnt.PosStart) Then Pnts.Add(CrtEnt.PosEnd.Clone)
        If IsSamePoint(CrtEnt.PosEnd, VarEnt.PosEnd) Then Pnts.Add(CrtEnt.PosEnd.Clone)

        ' A shared end point is added only when no computed crossing already matches it by
        ' IsSamePoint.
        For Each TmpPnt As Point2D In Pnts
            Dim AddFlg As Boolean = True
            For Each NewPnt As Point2D In OutList
                If IsSamePoint(TmpPnt, NewPnt) Then AddFlg = False
                If AddFlg = False Then Exit For
            Next
            If AddFlg Then OutList.Add(TmpPnt)
        Next
        Return OutList
    End Function
    Private Function LineLineCross(CrtLine As EntDraw, TgtLine As EntDraw) As List(Of Point2D)
        ' Mod PI makes opposite directions equal, so lines drawn either way round compare as
        ' parallel and return no crossing.
        Dim Rad1 As Double = GetAng(CrtLine.DeltaX, CrtLine.DeltaY) Mod PI
        Dim Rad2 As Double = GetAng(TgtLine.DeltaX, TgtLine.DeltaY) Mod PI

        If HoboEq(Rad1 * 1000000, Rad2 * 1000000) Then Return New List(Of Point2D)

        Dim OutPnt As New Point2D
        Dim Deltas() As Double = {CrtLine.DeltaX, CrtLine.DeltaY, TgtLine.DeltaX, TgtLine.DeltaY}
        ' Vertical lines have no finite slope, so these branches avoid slope form. Deltas(0) or
        ' (2) at zero means vertical; Deltas(1) or (3) at zero means horizontal.
        If ChkZero(Deltas(0)) And ChkZero(Deltas(3)) Then
            OutPnt.X = CrtLine.Pos.Item(0).X
            OutPnt.Y = TgtLine.Pos.Item(0).Y
        ElseIf ChkZero(Deltas(0)) And ChkZero(Deltas(3)) = False Then
            OutPnt.X = CrtLine.Pos.Item(0).X
            Dim ABDat As Double() = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            OutPnt.Y = ABDat(0) * OutPnt.X + ABDat(1)
        ElseIf ChkZero(Deltas(1)) And ChkZero(Deltas(2)) Then
            OutPnt.X = TgtLine.Pos.Item(0).X
            OutPnt.Y = CrtLine.Pos.Item(0).Y
        ElseIf ChkZero(Deltas(1)) And ChkZero(Deltas(2)) = False Then
            OutPnt.Y = CrtLine.Pos.Item(0).Y
            Dim ABDat As Double() = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            OutPnt.X = (OutPnt.Y - ABDat(1)) / ABDat(0)
        ElseIf ChkZero(Deltas(2)) Then
            OutPnt.X = TgtLine.Pos.Item(0).X
            Dim ABDat As Double() = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            OutPnt.Y = ABDat(0) * OutPnt.X + ABDat(1)
        ElseIf ChkZero(Deltas(3)) Then
            OutPnt.Y = TgtLine.Pos.Item(0).Y
            Dim ABDat As Double() = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            OutPnt.X = (OutPnt.Y - ABDat(1)) / ABDat(0)
        Else
            ' Both lines in slope form y = a x + b meet where x = (b1 - b2) / (a2 - a1). y = x and
            ' y = -x + 4 give x = (0 - 4) / (-1 - 1) = 2 and y = 2.
            Dim ABCrt As Double() = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            Dim ACA As Double = ABCrt(0)
            Dim ACB As Double = ABCrt(1)
            Dim ABVar As Double() = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            Dim AVA As Double = ABVar(0)
            Dim AVB As Double = ABVar(1)
            OutPnt.X = (ACB - AVB) / (AVA - ACA)
            OutPnt.Y = ACA * OutPnt.X + ACB
        End If

        ' The point must lie on both entities, so a crossing found only on a line's extension is
        ' rejected.
        If Not CheckEntOn(CrtLine, OutPnt) Then Return New List(Of Point2D)
        If Not CheckEntOn(TgtLine, OutPnt) Then Return New List(Of Point2D)

        OutPnt.Tag = "交点 線/線"
        ' The layer records both entities' layers joined by a tab, in argument order.
        OutPnt.Layer = Join({CrtLine.Layer, TgtLine.Layer}, vbTab)
        Return New List(Of Point2D) From {OutPnt}
    End Function
    Private Function LineArcCross(VarLine As EntDraw, TgtArc As EntDraw, Optional NotSrcTan As Boolean = False) As List(Of Point2D)
        Dim DeltaX As Double = VarLine.DeltaX
        Dim DeltaY As Double = VarLine.DeltaY
        ' A zero-length line has no direction, so it yields no crossing.
        If DeltaX = 0 And DeltaY = 0 Then Return New List(Of Point2D)

        Dim CrossPnt As New Point2D
        Dim CPDist As Double = -1
        ' CrossPnt becomes the foot of the perpendicular from the arc center to the line. Vertical
        ' and horizontal lines take it straight from the coordinates.
        If ChkZero(DeltaX) Then
            CrossPnt.X = VarLine.Pos.Item(0).X
            CrossPnt.Y = TgtArc.Pos.Item(0).Y
        ElseIf ChkZero(DeltaY) Then
            CrossPnt.Y = VarLine.Pos.Item(0).Y
            CrossPnt.X = TgtArc.Pos.Item(0).X
        Else
            Dim ABDat As Double() = GetAB(VarLine.PosStart, VarLine.PosEnd)
            ' The perpendicular through the center has slope -1/a. For y = 2x and center (5,0),
            ' CrtA is -0.5 and CrtB is 2.5, giving the foot (1,2).
            Dim CrtA As Double = -1 / ABDat(0)
            Dim CrtB As Double = TgtArc.Pos.Item(0).Y - CrtA * TgtArc.Pos.Item(0).X
            CrossPnt.X = (ABDat(1) - CrtB) / (CrtA - ABDat(0))
            CrossPnt.Y = ABDat(0) * CrossPnt.X + ABDat(1)
        End If

        CPDist = TgtArc.Pos.Item(0).Distance(CrossPnt)
        Dim DistDiff As Double = Abs(CPDist - TgtArc.Radius)
        ' A foot farther from the center than the radius, beyond ErrRng, means the line misses the
        ' arc.
        If DistDiff > ErrRng AndAlso CPDist > TgtArc.Radius Then Return New List(Of Point2D)

        ' A foot within ErrRng of the radius is a single touching point; with NotSrcTan set, such
        ' touching points are dropped.
        If DistDiff <= ErrRng Then
            If NotSrcTan Then Return New List(Of Point2D)
            If Not CheckEntOn(VarLine, CrossPnt) Then Return New List(Of Point2D)
            If Not CheckEntOn(TgtArc, CrossPnt) Then Return New List(Of Point2D)
            CrossPnt.Tag = "接点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then CrossPnt.Tag = "接点 線/環"
            CrossPnt.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            Return New List(Of Point2D) From {CrossPnt}
        ElseIf CPDist <= ErrRng Then
            ' When the line passes through the center, the crossings lie a radius away along the
            ' line's direction. Delta (3,4) with radius 10 gives DDRate 2 and points at the center
            ' plus and minus (6,8).
            Dim LineLen As Double = (DeltaX ^ 2 + DeltaY ^ 2) ^ 0.5
            Dim DDRate As Double = TgtArc.Radius / LineLen
            Dim DstPnt As New List(Of Point2D)
            Dim ObjPnt As New Point2D
            ObjPnt.X = TgtArc.Pos.Item(0).X + DeltaX * DDRate
            ObjPnt.Y = TgtArc.Pos.Item(0).Y + DeltaY * DDRate
            ObjPnt.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then ObjPnt.Tag = "交点 線/環"
            ObjPnt.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            DstPnt.Add(ObjPnt)
            Dim ObjPnt2 As New Point2D
            ObjPnt2.X = TgtArc.Pos.Item(0).X - DeltaX * DDRate
            ObjPnt2.Y = TgtArc.Pos.Item(0).Y - DeltaY * DDRate
            ObjPnt2.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then ObjPnt2.Tag = "交点 線/環"
            ObjPnt2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            DstPnt.Add(ObjPnt2)

            Dim OutPnt As New List(Of Point2D)
            For Each TmpPnt As Point2D In DstPnt
                If CheckEntOn(VarLine, TmpPnt) Then
                    If CheckEntOn(TgtArc, TmpPnt) Then
                        OutPnt.Add(TmpPnt)
                    End If
                End If
            Next
            Return OutPnt

        ElseIf CPDist < TgtArc.Radius Then
            Dim DstPnt As New List(Of Point2D)
            ' The half chord follows from the right triangle with hypotenuse equal to the radius.
            ' Radius 5 and foot distance 3 give 4.
            Dim ShftDist As Double = (TgtArc.Radius ^ 2 - CPDist ^ 2) ^ 0.5
            Dim TgtCenter As Point2D = TgtArc.Pos.Item(0)
            Dim BasAng As Double = GetAng(CrossPnt.X - TgtCenter.X, CrossPnt.Y - TgtCenter.Y)
            Dim ObjPnt2 As New Point2D
            ObjPnt2.X = CPDist
            ObjPnt2.Y = ShftDist
            ' Point (d, ±h) is laid out with its x axis pointing from the center to the foot, then
            ' turned by BasAng with SpinXY and moved by the center.
            ObjPnt2 = SpinXY(ObjPnt2, BasAng)
            ObjPnt2 = ObjPnt2.ShiftPnt(TgtCenter.X, TgtCenter.Y)
            ObjPnt2.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then ObjPnt2.Tag = "交点 線/環"
            ObjPnt2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            DstPnt.Add(ObjPnt2)

            Dim ObjPnt As New Point2D
            ObjPnt.X = CPDist
            ObjPnt.Y = -1 * ShftDist
            ObjPnt = SpinXY(ObjPnt, BasAng)
            ObjPnt = ObjPnt.ShiftPnt(TgtCenter.X, TgtCenter.Y)
            ObjPnt.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then ObjPnt.Tag = "交点 線/環"
            ObjPnt.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            DstPnt.Add(ObjPnt)

            Dim OutPnt As New List(Of Point2D)
            For Each TmpPnt As Point2D In DstPnt

                If CheckEntOn(VarLine, TmpPnt) = False Then Continue For
                ' A CIRCLE point needs only to lie on the line, while an ARC point must also lie
                ' on the arc; other types are skipped.
                Dim CheckS As String = UCase(TgtArc.EntType)
                Select Case CheckS
                    Case "CIRCLE"
                        OutPnt.Add(TmpPnt)
                        Continue For
                    Case "ARC"
                        If CheckEntOn(TgtArc, TmpPnt) = False Then Continue For
                        OutPnt.Add(TmpPnt)
                    Case Else
                        Continue For
                End Select
            Next
            Return OutPnt
        Else
            Return New List(Of Point2D)
        End If
        '円の中心と線の最近接点と円の中心の距離を測定
        '最近接点と円の交点はその距離を斜辺とした直角三角形


    End Function
End Class
