' Builds connected chains and evenly pitched dot lists from drawn lines and arcs, and converts
' between the form's parallel point lists (PickPnt, IncH, IncV, PathCode, PathCodeSelect,
' ExtPathCode), tab-separated path text and entity lists. GetEntConnect follows chains from a
' picked point by matching endpoints. GetDotList walks those chains in each direction with a
' circle of the pitch radius, carrying the leftover distance across joints. GetEntFromPickPnt and
' GetEntFromXac rebuild lines and arcs segment by segment, each segment taking its code from its
' end point. ForcedSetXac, SetRouteData and PathOffSetAct rebuild all the parallel lists together,
' call SetOld before replacing them, then refresh the output and move the point list caret to the
' end.
Imports System.Math

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For a line or arc, returns a copy of the endpoint opposite the one VarPos matches within
    ''' ErrRng. The start is tested first, so on an entity shorter than ErrRng the end comes back.
    ''' If VarPos matches neither endpoint, or the type is anything else, the function falls through
    ''' and returns Nothing, after a debugger break when TgrDebug is set.
    ''' </summary>
    Private Function GetOtherEdge(ByVal VarEnt As EntDraw, ByVal VarPos As Point2D) As Point2D
        Select Case VarEnt.EntType
            Case "LINE", "ARC"
                If VarPos.Distance(VarEnt.PosStart) <= ErrRng Then Return VarEnt.PosEnd.Clone
                If VarPos.Distance(VarEnt.PosEnd) <= ErrRng Then Return VarEnt.PosStart.Clone
                If TgrDebug = True Then Debugger.Break()
            Case Else
        End Select
    End Function
    ''' <summary>
    ''' Returns whichever endpoint is nearer to VarPos, as the entity's own point object rather than
    ''' a copy. On a tie the strict comparison picks PosEnd, and other entity types give Nothing.
    ''' </summary>
    Private Function GetProxEdge(ByVal VarEnt As EntDraw, ByVal VarPos As Point2D) As Point2D
        If VarEnt.EntType = "LINE" Or VarEnt.EntType = "ARC" Then
            Dim DisSta As Double = VarPos.Distance(VarEnt.PosStart)
            Dim DisEnd As Double = VarPos.Distance(VarEnt.PosEnd)
            Return CType(IIf(DisSta < DisEnd, VarEnt.PosStart, VarEnt.PosEnd), Point2D)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Starts from the entities GetPosOnEnt finds at VarPos and walks end to end from each of their
    ''' endpoints that is not on VarPos. A walk continues only while exactly one unvisited entity
    ''' touches the current point, so it stops at a free end or a branch. Each step adds its hit to
    ''' BackMain once and removes it from that walk's search list, so it cannot be taken again.
    ''' </summary>
    Private Function GetEntConnect(ByVal VarList As List(Of EntDraw), ByVal VarPos As Point2D) As List(Of EntDraw)
        Dim ListKeep = GetLineArc(VarList)
        Dim BackMain = GetPosOnEnt(ListKeep, VarPos)
        ' Iterates over a snapshot, so entities appended by the walks do not become new starting
        ' points.
        For Each ObjEnt As EntDraw In BackMain.ToArray
            ' Each direction gets a fresh search list with the start entity removed, so the walk
            ' cannot step back onto it.
            If ChkOnXY(VarPos, ObjEnt.PosStart) = False Then
                Dim ListSearch = GetLineArc(VarList)
                ListSearch.Remove(ObjEnt)
                Dim PosNow As Point2D = ObjEnt.PosStart
                Do
                    Dim ListHit = GetOnEdgeEnt(PosNow, ListSearch)
                    If ListHit.Count <> 1 Then Exit Do
                    If BackMain.IndexOf(ListHit(0)) = -1 Then BackMain.Add(ListHit(0))
                    PosNow = GetOtherEdge(ListHit(0), PosNow)
                    ListSearch.Remove(ListHit(0))
                Loop
            End If
            If ChkOnXY(VarPos, ObjEnt.PosEnd) = False Then
                Dim ListSearch = GetLineArc(VarList)
                ListSearch.Remove(ObjEnt)
                Dim PosNow As Point2D = ObjEnt.PosEnd
                Do
                    Dim ListHit = GetOnEdgeEnt(PosNow, ListSearch)
                    If ListHit.Count <> 1 Then Exit Do
                    If BackMain.IndexOf(ListHit(0)) = -1 Then BackMain.Add(ListHit(0))
                    PosNow = GetOtherEdge(ListHit(0), PosNow)
                    ListSearch.Remove(ListHit(0))
                Loop
            End If
        Next
        Return BackMain
    End Function
    ''' <summary>
    ''' Places dots VarPitch apart, measured as straight-line distance, along the chain through
    ''' PosIni, making one run per direction and then merging the runs. Returns an empty list when
    ''' nothing connects at PosIni or the pitch is zero; a negative pitch is used as its absolute
    ''' value.
    ''' </summary>
    Private Function GetDotList(ByVal PosIni As Point2D, ByVal VarList As List(Of EntDraw), ByVal VarPitch As Double) As List(Of Point2D)
        If GetEntConnect(VarList, PosIni).Count = 0 Then Return New List(Of Point2D)
        If VarPitch = 0 Then Return New List(Of Point2D)
        VarPitch = Math.Abs(VarPitch)
        VarList = GetLineArc(VarList)
        Dim ListIndex As New List(Of List(Of Point2D))
        ' Each crossing of the pitch circle around PosIni with the entities through PosIni starts
        ' one run. A crossing lying on no entity or on several, such as at a joint, starts none.
        For Each VarXY As Point2D In EntCrossByList(CreateCircle(PosIni, VarPitch), GetPosOnEnt(VarList, PosIni), False)
            'VarXY : PosIniから操作用円弧と現在判明している残余構成線分群の交点
            Dim ListHit As EntDraw() = GetPosOnEnt(VarList, VarXY).ToArray
            If UBound(ListHit) = 0 Then
                Dim EntNow = ListHit(0)
                Dim PosNow As Point2D = PosIni
                If ChkOnXY(PosNow, EntNow.PosStart) Then PosNow = EntNow.PosStart
                If ChkOnXY(PosNow, EntNow.PosEnd) Then PosNow = EntNow.PosEnd
                Dim ListSearchEnt As List(Of EntDraw) = VarList.ToArray.ToList
                ListSearchEnt.Remove(EntNow)
                Dim ListDot As New List(Of Point2D) From {PosIni, VarXY}
                ' Adds at most 1000 dots per run. Each step intersects a pitch circle around the
                ' last dot with the current entity and discards crossings already in the run,
                ' which removes the backward one.
                For count = 0 To 999
                    Dim PosSeed As Point2D = ListDot(ListDot.Count - 1).Clone
                    Dim ListHitPos As List(Of Point2D) = EntCrossByEnt(CreateCircle(PosSeed, VarPitch), EntNow, False)
                    If ListHitPos Is Nothing Then ListHitPos = New List(Of Point2D)
                    If ListHitPos.Count <> 0 Then
                        For Each DotExist In ListHitPos.ToArray
                            If ChkExistListXY(DotExist, ListDot) = True Then ListHitPos.Remove(DotExist)
                        Next
                    End If
                    Select Case ListHitPos.Count
                        Case 0
                            ' The circle has left the current entity, so the remaining pitch is
                            ' carried past the nearer endpoint. With pitch 10 and the last dot 4
                            ' from the joint, PitchSetup is 6, and the next dot is where a
                            ' radius-6 circle around the joint meets the next entity.
                            Dim ProxEdge As Point2D = GetProxEdge(EntNow, PosSeed)
                            Dim PitchSetup As Double = VarPitch - ProxEdge.Distance(PosSeed)
                            Dim EntList_ProxEdge As List(Of EntDraw) = GetPosOnEnt(ListSearchEnt, ProxEdge)
                            If EntList_ProxEdge Is Nothing Then EntList_ProxEdge = New List(Of EntDraw)
                            ' A free end or a branch ends the run, with the endpoint itself as the
                            ' last dot.
                            If EntList_ProxEdge.Count <> 1 Then
                                ListDot.Add(ProxEdge)
                                Exit For
                            End If
                            EntNow = EntList_ProxEdge(0) : ListSearchEnt.Remove(EntNow)
                            PosNow = ProxEdge
                            Do
                                Dim EntDummy = CreateCircle(PosNow, PitchSetup)
                                Dim ListHitPosEnt As List(Of Point2D) = EntCrossByEnt(EntDummy, EntNow, False)
                                If ListHitPosEnt Is Nothing Then ListHitPosEnt = New List(Of Point2D)
                                If ListHitPosEnt.Count >= 1 Then
                                    ListDot.Add(ListHitPosEnt(0))
                                    Exit Do
                                End If
                                ' The entity is too short to hold the leftover distance, so its
                                ' endpoint-to-endpoint length is subtracted and the search moves
                                ' to its far end.
                                PitchSetup -= PosNow.Distance(GetOtherEdge(EntNow, PosNow))
                                PosNow = GetOtherEdge(EntNow, PosNow)
                                EntList_ProxEdge = GetPosOnEnt(ListSearchEnt, PosNow)
                                ' Stops at a free end, at a branch, or once the leftover distance
                                ' goes negative, keeping the current joint as the final dot.
                                If EntList_ProxEdge.Count <> 1 Or PitchSetup < 0 Then
                                    ListDot.Add(PosNow)
                                    Exit For
                                End If
                                EntNow = EntList_ProxEdge(0) : ListSearchEnt.Remove(EntNow)
                                ' Continues from the new entity's endpoint nearer the joint just
                                ' reached.
                                PosNow = GetProxEdge(EntNow, PosNow)
                            Loop
                        Case 1
                            ListDot.Add(ListHitPos(0))
                        ' Two or more new crossings are not resolved, so the run ends here.
                        Case Else
                            If TgrDebug = True Then Debugger.Break()
                            Exit For
                    End Select
                Next
                ListIndex.Add(ListDot)
            End If
        Next
        Dim ListBack As New List(Of Point2D)
        ' Interleaves the runs index by index and drops points already taken, so PosIni, which
        ' heads every run, appears once. Reading past a shorter run throws and is counted in
        ' flgEnd, which starts at -1, so the loop ends once every run is exhausted. Runs of 3 and
        ' 5 dots give PosIni, a1, b1, a2, b2, b3, b4. With no runs the test holds at once and the
        ' list comes back empty.
        For outmost As Integer = 0 To 9999
            Dim flgEnd As Integer = -1
            For Each ListNow In ListIndex
                Try
                    If ChkExistListXY(ListNow.Item(outmost), ListBack) = False Then ListBack.Add(ListNow.Item(outmost))
                Catch ex As Exception
                    flgEnd += 1
                End Try
            Next
            If flgEnd = ListIndex.Count - 1 Then Exit For
        Next
        Return ListBack
    End Function
    ''' <summary>
    ''' Builds one entity per segment between consecutive picked points. The code comes from the
    ''' destination point's PathCode entry, in the tab column chosen by PathCodeSelect. Code 0 or 1
    ''' gives a line, with 0 marked by an L_Width of -1, and codes 2 and 3 give clockwise and
    ''' counterclockwise arcs. Any other code, or an arc code lacking an R field and two H/V fields,
    ''' adds nothing, so the result can be shorter than the segment count.
    ''' </summary>
    Private Function GetEntFromPickPnt() As List(Of EntDraw)
        Dim ListBack As New List(Of EntDraw)
        For index = 1 To UBound(PathCode.ToArray) '開始点は用なし
            Dim dataSplit = Split(Split(PathCode(index), vbTab)(PathCodeSelect(index)), ",")
            Select Case dataSplit(0)
                Case "1", "0"
                    Dim TempEnt As EntDraw = GetLineXY(PickPnt(index - 1), PickPnt(index))
                    If dataSplit(0) = "0" Then TempEnt.L_Width = -1
                    ListBack.Add(TempEnt)
                Case "2"
                    Dim HVCount As Integer = 0
                    Dim BufH As Double = 0
                    Dim BufV As Double = 0
                    ' Fields are scanned in order. The first R field fixes the radius; otherwise
                    ' the arc is built as soon as two H or V fields in total have been seen, using
                    ' the latest value of each.
                    For Each dataXac As String In dataSplit
                        Dim Word As String() = Split(SeparateClm(dataXac), "\")
                        Select Case Word(0)
                            Case "R"
                                ListBack.Add(CreateArcCW(PickPnt(index - 1), PickPnt(index), Val(Word(1))))
                                Exit For
                            Case "H"
                                BufH = Val(Word(1))
                                HVCount += 1
                            Case "V"
                                BufV = Val(Word(1))
                                HVCount += 1
                        End Select
                        If HVCount = 2 Then
                            ListBack.Add(CreateArc(PickPnt(index - 1), PickPnt(index), BufH, BufV))
                            Exit For
                        End If
                    Next
                Case "3"
                    Dim HVCount As Integer = 0
                    Dim BufH As Double = 0
                    Dim BufV As Double = 0
                    For Each dataXac As String In dataSplit
                        Dim Word As String() = Split(SeparateClm(dataXac), "\")
                        Select Case Word(0)
                            Case "R"
                                ListBack.Add(CreateArcCCW(PickPnt(index - 1), PickPnt(index), Val(Word(1))))
                                Exit For
                            Case "H"
                                BufH = Val(Word(1))
                                HVCount += 1
                            Case "V"
                                BufV = Val(Word(1))
                                HVCount += 1
                        End Select
                        If HVCount = 2 Then
                            ListBack.Add(IJK_ArcCCW(PickPnt(index - 1), PickPnt(index), BufH, BufV))
                            Exit For
                        End If
                    Next
            End Select
        Next
        Return ListBack
    End Function
    ''' <summary>
    ''' Parses tab-separated lines of X, Y and a comma-separated code into entities, one per pair of
    ''' consecutive lines, taking the code from the second line. Val reads only the leading number
    ''' of each coordinate, so a trailing i marker like the one ForcedSetXac checks is ignored.
    ''' </summary>
    Private Function GetEntFromXac(ByVal VarXac As String) As List(Of EntDraw)
        Dim dataSingle As String() = Split(VarXac, vbCrLf)
        Dim ListBack As New List(Of EntDraw)
        For index = 1 To UBound(dataSingle)
            Dim CoordA = Split(dataSingle(index - 1), vbTab)
            Dim PosA = CreatePosXY(Val(CoordA(0)), Val(CoordA(1)))
            Dim CoordB = Split(dataSingle(index), vbTab)
            Dim PosB = CreatePosXY(Val(CoordB(0)), Val(CoordB(1)))
            Dim FlgCode = Split(CoordB(2), ",")
            Dim PrecCode As String = FlgCode(0)
            Select Case PrecCode
                ' An empty code is treated as a line too.
                Case "", "0", "1"
                    Dim EntSub As EntDraw = GetLineXY(PosA, PosB)
                    If FlgCode(0) = "0" Then EntSub.L_Width = -1
                    ListBack.Add(EntSub)
                Case "2", "3"
                    Dim HVCount As Integer = 0
                    Dim BufH As Double = 0
                    Dim BufV As Double = 0
                    ' Every field is scanned, so repeated H or V fields change the count. Only
                    ' exactly two select the H/V form; any other count falls back to a radius read
                    ' from the second field with its R removed.
                    For Each dataXac As String In FlgCode
                        Dim dataSplit As String() = Split(SeparateClm(dataXac), "\")
                        Select Case dataSplit(0)
                            Case "H"
                                BufH = Val(dataSplit(1))
                                HVCount += 1
                            Case "V"
                                BufV = Val(dataSplit(1))
                                HVCount += 1
                        End Select
                    Next
                    If HVCount = 2 And FlgCode(0) = "2" Then
                        ListBack.Add(CreateArc(PosA, PosB, BufH, BufV))
                    ElseIf HVCount = 2 And FlgCode(0) = "3" Then
                        ListBack.Add(IJK_ArcCCW(PosA, PosB, BufH, BufV))
                    ElseIf HVCount <> 2 And FlgCode(0) = "2" Then
                        ListBack.Add(CreateArcCW(PosA, PosB, Val(Replace(FlgCode(1), "R", ""))))
                    ElseIf HVCount <> 2 And FlgCode(0) = "3" Then
                        ListBack.Add(CreateArcCCW(PosA, PosB, Val(Replace(FlgCode(1), "R", ""))))
                    End If
                Case Else
            End Select
        Next
        Return ListBack
    End Function
    ''' <summary>
    ''' Replaces the whole path with the points in VarXac. A coordinate whose text ends in i sets
    ''' the matching IncH or IncV flag, while Val still reads its numeric part. Each point keeps its
    ''' raw code, with column 0 selected and an empty extension.
    ''' </summary>
    Private Sub ForcedSetXac(ByVal VarXac As String)
        Dim dataSplit As String() = Split(VarXac, vbCrLf)
        Dim NewPnt As New List(Of Point2D)
        Dim NewIncH, NewIncV As New List(Of Boolean)
        Dim NewCode, NewExt As New List(Of String)
        Dim NewSel As New List(Of Integer)
        For Each dataSingle As String In dataSplit
            Dim data = Split(dataSingle, vbTab)
            NewPnt.Add(CreatePosXY(Val(data(0)), Val(data(1))))
            NewIncH.Add((StrReverse(data(0)).Substring(0, 1) = "i"))
            NewIncV.Add((StrReverse(data(1)).Substring(0, 1) = "i"))
            NewCode.Add(data(2))
            NewSel.Add(0)
            NewExt.Add("")
        Next
        ' SetOld runs before any list is replaced, so it still sees the previous path.
        SetOld()
        PickPnt = NewPnt
        IncH = NewIncH
        IncV = NewIncV
        PathCode = NewCode
        PathCodeSelect = NewSel
        ExtPathCode = NewExt
        ' After the lists are swapped, the output is refreshed and the point list caret moves to
        ' the end before IndexChange is called.
        RefreshOutPut()
        PntList.RichTextBox1.SelectionStart = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()
    End Sub
    ''' <summary>
    ''' Replaces the path with Pnt and P_Code, which are read in step, so P_Code must be at least as
    ''' long as Pnt. Increment flags are cleared and selections reset to 0. A given Ext list is
    ''' adopted by reference without a length check; otherwise each point gets an empty extension.
    ''' </summary>
    Private Sub SetRouteData(ByVal Pnt As List(Of Point2D), ByVal P_Code As List(Of String), Optional ByVal Ext As List(Of String) = Nothing)
        Dim UbLim As Integer = Pnt.Count - 1
        Dim NewPnt As New List(Of Point2D)
        Dim NewIncH, NewIncV As New List(Of Boolean)
        Dim NewCode, NewExt As New List(Of String)
        Dim NewSel As New List(Of Integer)
        If Ext Is Nothing Then
            For index = 0 To UbLim
                NewPnt.Add(Pnt(index))
                NewCode.Add(P_Code(index))
                NewIncH.Add(False)
                NewIncV.Add(False)
                NewSel.Add(0)
                NewExt.Add("")
            Next
        Else
            For index = 0 To UbLim
                NewPnt.Add(Pnt(index))
                NewCode.Add(P_Code(index))
                NewIncH.Add(False)
                NewIncV.Add(False)
                NewSel.Add(0)
            Next
            NewExt = Ext
        End If
        SetOld()
        PickPnt = NewPnt
        IncH = NewIncH
        IncV = NewIncV
        PathCode = NewCode
        PathCodeSelect = NewSel
        ExtPathCode = NewExt
        RefreshOutPut()
        PntList.RichTextBox1.SelectionStart = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()
    End Sub
    ''' <summary>
    ''' Orders the distinct points of VarList by walking along VarArc from VarEdge. The step is half
    ''' the smaller of the arc radius and the closest spacing between points, floored at ErrRng; for
    ''' radius 20 and points 6 apart it is 3.
    ''' </summary>
    Private Function SortArcOnPnt(ByVal VarArc As EntDraw, ByVal VarList As List(Of Point2D), ByVal VarEdge As Point2D) As List(Of Point2D)
        Dim ListNoOver As New List(Of Point2D)
        For Each DotAct In VarList
            If ChkExistListXY(DotAct, ListNoOver) = False Then ListNoOver.Add(DotAct)
        Next
        ' With zero or one distinct point there is nothing to order, and ListNoOver comes back.
        If ListNoOver.Count <= 1 Then Return ListNoOver
        Dim PitchActual As Double = VarArc.Radius
        For countA = 0 To ListNoOver.Count - 1
            For countB = 0 To ListNoOver.Count - 1
                If countA = countB Then Continue For
                Dim DistActual As Double = ListNoOver(countA).Distance(ListNoOver(countB))
                If DistActual < PitchActual Then PitchActual = DistActual
            Next
        Next
        ' Any two points are at least twice the step apart, so no two can lie strictly inside one
        ' marker circle, unless the ErrRng floor raised the step.
        PitchActual /= 2 : If PitchActual < ErrRng Then PitchActual = ErrRng
        Dim PosIncrement As New List(Of Point2D) From {VarEdge}
        Dim ListRetrieval As New List(Of Point2D)
        Do
            ' Each pass takes the first remaining point inside a step-radius circle around the
            ' position GetAftXY gives for the walk so far.
            Dim EntMark = CreateCircle(GetAftXY(PosIncrement), PitchActual)
            For Each PosBuf In ListNoOver.ToArray
                If CheckInCircle(EntMark, PosBuf) = True Then
                    ListRetrieval.Add(PosBuf)
                    ListNoOver.Remove(PosBuf)
                    Exit For
                End If
            Next
            ' The last remaining point is appended without being reached, which ends the walk.
            If ListNoOver.Count = 1 Then
                ListRetrieval.Add(ListNoOver(0))
                Exit Do
            End If
            ' Of the circle's crossings with the arc, those already walked are dropped, which
            ' removes the one just behind, and the walk moves to the first one left.
            Dim ListHit As List(Of Point2D) = EntCrossByEnt(EntMark, VarArc, False)
            For Each PosBuf In ListHit.ToArray
                If ChkExistListXY(PosBuf, PosIncrement) = True Then ListHit.Remove(PosBuf)
            Next
            PosIncrement.Add(ListHit(0))
        Loop
        Return ListRetrieval
    End Function
    ''' <summary>
    ''' Replaces the path from the point selected in PntList onward with an offset copy. An index
    ''' equal to the point count becomes -1, so every point is offset, and selecting the last point
    ''' leaves the path unchanged. Points before the index keep all their data; the rest keep only
    ''' point, code and selection for XacConvert.
    ''' </summary>
    Private Sub PathOffSetAct(ByVal VarOffset As Single)
        Dim count As Integer = PntList.GetIndex()
        If count = PickPnt.Count Then count = -1
        If count = PickPnt.Count - 1 Then Exit Sub
        Dim PntNew As New List(Of Point2D)
        Dim CodeNew, ExtNew As New List(Of String)
        Dim ListSNew As New List(Of Integer)
        Dim IncHNew, IncVNew As New List(Of Boolean)
        Dim PntTemp As New List(Of Point2D)
        Dim CodeTemp As New List(Of String)
        Dim ListSTemp As New List(Of Integer)
        For indexNow As Integer = 0 To PickPnt.Count - 1
            If indexNow < count Then
                PntNew.Add(PickPnt(indexNow))
                CodeNew.Add(PathCode(indexNow))
                ListSNew.Add(PathCodeSelect(indexNow))
                IncHNew.Add(IncH(indexNow))
                IncVNew.Add(IncV(indexNow))
                ExtNew.Add(ExtPathCode(indexNow))
            Else
                PntTemp.Add(PickPnt(indexNow))
                CodeTemp.Add(PathCode(indexNow))
                ListSTemp.Add(PathCodeSelect(indexNow))
            End If
        Next
        Dim ShiftH, ShiftV As Single
        ShiftH = 0 : ShiftV = 0
        Dim DlgSelect As New NinePanel
        DlgSelect.PanelCaptArray = New String() {"↙", "↓", "↘",
                                                 "←", "○", "→",
                                                 "↖", "↑", "↗"}
        DlgSelect.Text = "切刃方向を選択"
        DlgSelect.ShowDialog()
        ' Reads the nine cells as a 3-by-3 grid. The left column (0, 3, 6) shifts X by minus the
        ' offset and the right column by plus; the first row (0, 1, 2) shifts Y by minus and the
        ' last row by plus; the centre row and column leave that axis alone. An offset of 0.5 with
        ' cell 8 moves an offset result (10, 4) to (10.5, 4.5).
        Select Case DlgSelect.RetIndex
            Case 0, 3, 6
                ShiftH = -Abs(VarOffset)
            Case 2, 5, 8
                ShiftH = Abs(VarOffset)
            Case Else
        End Select
        Select Case DlgSelect.RetIndex
            Case 0, 1, 2
                ShiftV = -Abs(VarOffset)
            Case 6, 7, 8
                ShiftV = Abs(VarOffset)
            Case Else
        End Select
        DlgSelect.Dispose()
        Dim StrTemp As String = XacConvert(PntTemp, CodeTemp, ListSTemp)
        ' OffSetLeftXac gets the signed VarOffset, while the grid shift uses its absolute value.
        StrTemp = OffSetLeftXac(StrTemp, VarOffset)
        Dim data As String() = Split(StrTemp, vbCrLf)
        For Each dataSingle As String In data
            Dim Coord As String() = Split(dataSingle, vbTab)
            Dim PosXY As Point2D = CreatePosXY(Val(Coord(0)) + ShiftH, Val(Coord(1)) + ShiftV)
            ' A point that falls on the last kept point, such as the first offset point meeting
            ' the untouched part, is dropped rather than duplicated.
            If PntNew.Count > 0 Then
                Dim PosHit As Point2D = PntNew(PntNew.Count - 1).Clone
                If ChkOnXY(PosHit, PosXY) = True Then
                    Continue For
                End If
            End If
            PntNew.Add(PosXY)
            CodeNew.Add(Coord(2))
            ListSNew.Add(0)
            ' Offset points lose their increment flags and extensions and restart at code column
            ' 0.
            IncHNew.Add(False)
            IncVNew.Add(False)
            ExtNew.Add("")
        Next
        SetOld()
        PickPnt = PntNew
        IncH = IncHNew
        IncV = IncVNew
        PathCode = CodeNew
        PathCodeSelect = ListSNew
        ExtPathCode = ExtNew
        RefreshOutPut()
        PntList.RichTextBox1.SelectionStart = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()
    End Sub
End Class
