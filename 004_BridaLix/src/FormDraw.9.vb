' Builds grid-style machining routes over the entities reached through PickPnt, in one of four
' directions. Each generator reads a start position, a boundary and two pitches through NumInput.
' It lays a boundary line across the picked shape's bounding box and casts a ray from each point
' GetDotList places along that line until the ray meets the shape. The ray segments and the shape
' itself are collected in one list, and offset copies of the boundary line are crossed with that
' list row by row to give the route points. The D_Gen variants also apply a clearance and append a
' finishing zigzag built from the first and last pick points; every result goes to SetRouteData
' after PntList.TgrPath is cleared.
Partial Public Class FormDraw
    Inherits Form

    Public Sub ActGridUp()
        ' Needs at least one pick point, since GetEntFromPickPnt works from them and every later
        ' step uses the bounding box of its result.
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim s_ = GetEntFromPickPnt()
        Dim x1 = (GetMaxX(s_) + GetMinX(s_)) * 0.5
        Dim y2 = GetMaxY(s_)
        Dim y1 = GetMinY(s_)
        ' Start X defaults to the box's horizontal centre and the boundary to the box bottom. Each
        ' default passes through NcdPosX or NcdPosY and NumNC for the prompt, and the typed value
        ' goes back through PicPosX or PicPosY before use.
        Dim x = PicPosX(Val(NumInput("ヨコ始点を設定", NumNC(NcdPosX(x1)), 1)))
        Dim y = PicPosY(Val(NumInput("タテ-加工境界を指定", NumNC(NcdPosY(GetMinY(s_))), 1)))
        Dim xy = CreatePosXY(x, y)
        ' The boundary line spans the full box width at the boundary height, and every row line is
        ' an offset copy of it.
        Dim xySftEnt = {XY_Line(GetMinX(s_), y, GetMaxX(s_), y)}.ToList
        ' Both pitches default to a tenth of the box size, so a 40 by 20 box offers 4 across and 2
        ' deep.
        Dim spX As Single = Val(NumInput("隣接ピッチ(ヨコ方向)を設定", NumNC((GetMaxX(s_) - GetMinX(s_)) * 0.1), 1))
        Dim spY As Single = Val(NumInput("深さピッチ(タテ方向)を設定", NumNC((GetMaxY(s_) - GetMinY(s_)) * 0.1), 1))

        ' Val returns 0 for text it cannot read as a number, so such an answer, or an explicit 0,
        ' ends the command here. With a zero depth pitch every pass of the row loop would produce
        ' the same row.
        If spX = 0 Or spY = 0 Then Exit Sub

        Dim hzList As New List(Of EntDraw)

        ' GetDotList yields points along the boundary at spacing spX, and each point gets a
        ' vertical ray up to the box top that is crossed with the shape.
        For Each v In GetDotList(xy, xySftEnt, spX)
            Dim tle = XY_Line(v.X, v.Y, v.X, GetMaxY(s_))
            Dim enx = EntCrossByList(tle, s_, False)
            If enx IsNot Nothing Then
                ' Crossings are cleaned and sorted nearest-first from v. The first one that
                ' ChkOnXY does not match against v ends a segment from v, and Exit For keeps only
                ' that one. A point whose ray meets nothing adds no segment.
                RefCleanListXY(enx)
                RefDistSortXY(enx, v)
                For Each r In enx
                    If ChkOnXY(r, v) Then
                    Else
                        hzList.Add(XY_Line(v.X, v.Y, v.X, r.Y))
                        Exit For
                    End If
                Next
            End If
        Next
        ' The shape's own entities join the rays, so each row also collects its crossings with the
        ' outline.
        hzList.AddRange(s_)
        Dim xyList As New List(Of Point2D)
        ' Row j lies j*spY above the boundary, and rows stop at the first one that meets nothing
        ' or after 256 rows. With the boundary at y=0 and spY=2, rows sit at 0, 2, 4 and so on
        ' until one clears both rays and shape.
        For j = 0 To 255
            Dim dst = j * spY
            Dim w = ListListCross(GetDiffEntList(xySftEnt, 0, dst), hzList)
            If w.Count = 0 Then Exit For
            ' Each row's crossings are ordered by distance from the start X on that row before
            ' being appended, so the route runs row by row, nearest points first.
            RefDistSortXY(w, CreatePosXY(x, y + dst))
            xyList.AddRange(w)
        Next
        ' TgrPath is cleared before every SetRouteData call in this class.
        PntList.TgrPath = False
        Dim types As New List(Of String)
        ' One type "0" is added per point, which keeps the type list the same length as the point
        ' list.
        For c = 0 To xyList.Count - 1
            types.Add("0")
        Next
        SetRouteData(xyList, types.ToList, Nothing)
    End Sub

    Public Sub D_GenDown()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        ' Clearance defaults to 0.5. The boundary is moved down by it, and every roughing point is
        ' later moved back up by the same amount.
        Dim clear As Single = Val(NumInput("仕上クリアランスを設定", "0.5", 1))
        Dim s_ = GetEntFromPickPnt()
        Dim x1 = (GetMaxX(s_) + GetMinX(s_)) * 0.5
        Dim y1 = GetMaxY(s_)
        Dim his = GetMinY(s_)
        Dim x = PicPosX(Val(NumInput("ヨコ始点を設定", NumNC(NcdPosX(x1)), 1)))
        ' The boundary defaults to the box top, the rays run down to GetMinY, and the rows step
        ' downward.
        Dim y = PicPosY(Val(NumInput("タテ-加工境界を指定", NumNC(NcdPosY(GetMaxY(s_))), 1)))
        y -= clear
        Dim xy = CreatePosXY(x, y)
        Dim xySftEnt = {XY_Line(GetMinX(s_), y, GetMaxX(s_), y)}.ToList
        Dim spX As Single = Val(NumInput("隣接ピッチ(ヨコ方向)を設定", NumNC((GetMaxX(s_) - GetMinX(s_)) * 0.1), 1))
        Dim spY As Single = Val(NumInput("深さピッチ(タテ方向)を設定", NumNC((GetMaxY(s_) - GetMinY(s_)) * 0.1), 1))

        If spX = 0 Or spY = 0 Then Exit Sub

        Dim hzList As New List(Of EntDraw)

        For Each v In GetDotList(xy, xySftEnt, spX)
            Dim tle = XY_Line(v.X, v.Y, v.X, GetMinY(s_))
            Dim enx = EntCrossByList(tle, s_, False)
            If enx IsNot Nothing Then
                RefCleanListXY(enx)
                RefDistSortXY(enx, v)
                For Each r In enx
                    If ChkOnXY(r, v) Then
                    Else
                        hzList.Add(XY_Line(v.X, v.Y, v.X, r.Y))
                        Exit For
                    End If
                Next
            End If
        Next
        hzList.AddRange(s_)
        Dim xyList As New List(Of Point2D)
        For j = 0 To 255
            Dim dst = j * spY
            ' A negative Y offset puts row j at y - j*spY below the lowered boundary, and that row
            ' is sorted from (x, y - dst).
            Dim w = ListListCross(GetDiffEntList(xySftEnt, 0, -dst), hzList)
            If w.Count = 0 Then Exit For
            RefDistSortXY(w, CreatePosXY(x, y - dst))
            xyList.AddRange(w)
        Next

        ' ShiftPnt(0, clear) undoes the downward move, so a crossing found at y - dst ends up at y
        ' - dst + clear.
        Dim xyl2 As New List(Of Point2D)
        For Each v In xyList
            xyl2.Add(v.ShiftPnt(0, clear))
        Next
        PntList.TgrPath = False

        ' The finishing pass follows the picked entities from both ends, with strP and endP copied
        ' from the first and last pick points.
        Dim PickEnts = GetEntFromPickPnt()
        Dim strP As Point2D = PickPnt(0).Clone
        Dim endP As Point2D = PickPnt(PickPnt.Count - 1).Clone
        ' The pitch typed here goes through EvaluateFormula before Val, and Math.Abs makes a
        ' negative entry act as its size.
        Dim pitchSp = Val(EvaluateFormula(NumInput("仕上の隣接ピッチを設定", "1", 1)))

        pitchSp = Math.Abs(pitchSp)
        ' Two point lists are walked along PickEnts by GetDotList at that pitch, one from each
        ' end, and the loop below reads both at the same index.
        Dim xyl_1 = GetDotList(strP, PickEnts, pitchSp)
        Dim xyl_2 = GetDotList(endP, PickEnts, pitchSp)
        Dim xyl_3 As New List(Of Point2D)
        ' Points are added in pairs, start side then end side, forming a zigzag that closes in
        ' from both ends. The pair whose points lie within pitchSp of each other is the last one
        ' added: with pitch 1, a pair 0.8 apart is appended and then the loop stops.
        For i = 0 To xyl_1.Count - 1
            Dim lnP1 = xyl_1(i)
            Dim lnP2 = xyl_2(i)
            xyl_3.Add(lnP1)
            xyl_3.Add(lnP2)
            If lnP1.Distance(lnP2) <= pitchSp Then Exit For
        Next

        ' Finishing points follow all roughing points in the same route.
        xyl2.AddRange(xyl_3)

        Dim types2 As New List(Of String)
        For c = 0 To xyl2.Count - 1
            types2.Add("0")
        Next
        SetRouteData(xyl2, types2.ToList, Nothing)
    End Sub

    ''' <summary>
    ''' Mirrors ActGridUp vertically: the boundary defaults to the box top, rays run down to the box
    ''' bottom, and rows step downward, with no clearance or finishing pass.
    ''' </summary>
    Public Sub ActGridDown()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim s_ = GetEntFromPickPnt()
        Dim x1 = (GetMaxX(s_) + GetMinX(s_)) * 0.5
        Dim y1 = GetMaxY(s_)
        Dim his = GetMinY(s_)
        Dim x = PicPosX(Val(NumInput("ヨコ始点を設定", NumNC(NcdPosX(x1)), 1)))
        Dim y = PicPosY(Val(NumInput("タテ-加工境界を指定", NumNC(NcdPosY(GetMaxY(s_))), 1)))
        Dim xy = CreatePosXY(x, y)
        Dim xySftEnt = {XY_Line(GetMinX(s_), y, GetMaxX(s_), y)}.ToList
        Dim spX As Single = Val(NumInput("隣接ピッチ(ヨコ方向)を設定", NumNC((GetMaxX(s_) - GetMinX(s_)) * 0.1), 1))
        Dim spY As Single = Val(NumInput("深さピッチ(タテ方向)を設定", NumNC((GetMaxY(s_) - GetMinY(s_)) * 0.1), 1))

        If spX = 0 Or spY = 0 Then Exit Sub

        Dim hzList As New List(Of EntDraw)

        For Each v In GetDotList(xy, xySftEnt, spX)
            Dim tle = XY_Line(v.X, v.Y, v.X, GetMinY(s_))
            Dim enx = EntCrossByList(tle, s_, False)
            If enx IsNot Nothing Then
                RefCleanListXY(enx)
                RefDistSortXY(enx, v)
                For Each r In enx
                    If ChkOnXY(r, v) Then
                    Else
                        hzList.Add(XY_Line(v.X, v.Y, v.X, r.Y))
                        Exit For
                    End If
                Next
            End If
        Next
        hzList.AddRange(s_)
        Dim xyList As New List(Of Point2D)
        For j = 0 To 255
            Dim dst = j * spY
            ' A negative Y offset places row j at y - j*spY, and the row stops when it no longer
            ' crosses any ray or outline.
            Dim w = ListListCross(GetDiffEntList(xySftEnt, 0, -dst), hzList)
            If w.Count = 0 Then Exit For
            RefDistSortXY(w, CreatePosXY(x, y - dst))
            xyList.AddRange(w)
        Next
        PntList.TgrPath = False
        Dim types As New List(Of String)
        For c = 0 To xyList.Count - 1
            types.Add("0")
        Next
        SetRouteData(xyList, types.ToList, Nothing)
    End Sub


    ''' <summary>
    ''' Sideways roughing plus finishing.
    ''' </summary>
    Public Sub D_GenRight()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        ' Clearance defaults to 0.5 and is applied along X here: it is added to the boundary, then
        ' subtracted from every roughing point.
        Dim clear As Single = Val(NumInput("仕上クリアランスを設定", "0.5", 1))
        Dim s_ = GetEntFromPickPnt()
        Dim x2 = GetMaxX(s_)
        Dim x1 = GetMinX(s_)
        Dim y1 = (GetMaxY(s_) + GetMinY(s_)) * 0.5
        ' The axes are swapped: the start is a Y defaulting to the box's mid-height, and the
        ' boundary is an X defaulting to the box's left edge.
        Dim y = PicPosY(Val(NumInput("タテ始点を設定", NumNC(NcdPosY(y1)), 1)))
        Dim x = PicPosX(Val(NumInput("ヨコ-加工境界を指定", NumNC(NcdPosX(GetMinX(s_))), 1)))
        x += clear
        Dim xy As Point2D = CreatePosXY(x, y)
        ' The boundary line is vertical through the full box height. spY spaces the ray points
        ' along it and spX steps the columns.
        Dim xySftEnt = {XY_Line(x, GetMinY(s_), x, GetMaxY(s_))}.ToList
        Dim spY As Single = Val(NumInput("隣接ピッチ(タテ方向)を設定", NumNC((GetMaxY(s_) - GetMinY(s_)) * 0.1), 1))
        Dim spX As Single = Val(NumInput("深さピッチ(ヨコ方向)を設定", NumNC((GetMaxX(s_) - GetMinX(s_)) * 0.1), 1))

        If spX = 0 Or spY = 0 Then Exit Sub

        Dim hzList As New List(Of EntDraw)

        For Each v In GetDotList(xy, xySftEnt, spY)
            ' Rays run right to GetMaxX, and the nearest crossing that ChkOnXY does not match
            ' against v gives a horizontal segment from v.
            Dim tle = XY_Line(v.X, v.Y, GetMaxX(s_), v.Y)
            Dim enx = EntCrossByList(tle, s_, False)
            If enx IsNot Nothing Then
                RefCleanListXY(enx)
                RefDistSortXY(enx, v)
                For Each r In enx
                    If ChkOnXY(r, v) Then
                    Else
                        hzList.Add(XY_Line(v.X, v.Y, r.X, v.Y))
                        Exit For
                    End If
                Next
            End If
        Next
        hzList.AddRange(s_)
        Dim xyList As New List(Of Point2D)
        ' Column j sits j*spX right of the boundary and is sorted by distance from (x + dst, y),
        ' for up to 256 columns.
        For j = 0 To 255
            Dim dst = j * spX
            Dim w = ListListCross(GetDiffEntList(xySftEnt, dst, 0), hzList)
            If w.Count = 0 Then Exit For
            RefDistSortXY(w, CreatePosXY(x + dst, y))
            xyList.AddRange(w)
        Next
        Dim xyl2 As New List(Of Point2D)
        For Each v In xyList
            ' ShiftPnt(-clear, 0) reverses the x += clear applied to the boundary.
            xyl2.Add(v.ShiftPnt(-clear, 0))
        Next
        PntList.TgrPath = False
        Dim PickEnts = GetEntFromPickPnt()
        Dim strP As Point2D = PickPnt(0).Clone
        Dim endP As Point2D = PickPnt(PickPnt.Count - 1).Clone
        Dim pitchSp = Val(EvaluateFormula(NumInput("仕上の隣接ピッチを設定", "1", 1)))
        pitchSp = Math.Abs(pitchSp)
        ' The finishing pairs are built exactly as in D_GenDown and are appended after the
        ' roughing columns.
        Dim xyl_1 = GetDotList(strP, PickEnts, pitchSp)
        Dim xyl_2 = GetDotList(endP, PickEnts, pitchSp)
        Dim xyl_3 As New List(Of Point2D)
        For i = 0 To xyl_1.Count - 1
            Dim lnP1 = xyl_1(i)
            Dim lnP2 = xyl_2(i)
            xyl_3.Add(lnP1)
            xyl_3.Add(lnP2)
            If lnP1.Distance(lnP2) <= pitchSp Then Exit For
        Next
        xyl2.AddRange(xyl_3)

        Dim types2 As New List(Of String)
        For c = 0 To xyl2.Count - 1
            types2.Add("0")
        Next
        SetRouteData(xyl2, types2.ToList, Nothing)
    End Sub

    ''' <summary>
    ''' Runs only the roughing part of D_GenRight, with no clearance prompt, so the columns step
    ''' right from the boundary exactly as entered.
    ''' </summary>
    Public Sub ActGridRight()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim s_ = GetEntFromPickPnt()
        Dim x2 = GetMaxX(s_)
        Dim x1 = GetMinX(s_)
        Dim y1 = (GetMaxY(s_) + GetMinY(s_)) * 0.5
        Dim y = PicPosY(Val(NumInput("タテ始点を設定", NumNC(NcdPosY(y1)), 1)))
        Dim x = PicPosX(Val(NumInput("ヨコ-加工境界を指定", NumNC(NcdPosX(GetMinX(s_))), 1)))
        Dim xy As Point2D = CreatePosXY(x, y)
        Dim xySftEnt = {XY_Line(x, GetMinY(s_), x, GetMaxY(s_))}.ToList
        Dim spY As Single = Val(NumInput("隣接ピッチ(タテ方向)を設定", NumNC((GetMaxY(s_) - GetMinY(s_)) * 0.1), 1))
        Dim spX As Single = Val(NumInput("深さピッチ(ヨコ方向)を設定", NumNC((GetMaxX(s_) - GetMinX(s_)) * 0.1), 1))
        ' Any pitch that Val reads as zero ends the command before any rays are cast.
        If spX = 0 Or spY = 0 Then Exit Sub
        Dim hzList As New List(Of EntDraw)
        For Each v In GetDotList(xy, xySftEnt, spY)
            Dim tle = XY_Line(v.X, v.Y, GetMaxX(s_), v.Y)
            Dim enx = EntCrossByList(tle, s_, False)
            If enx IsNot Nothing Then
                RefCleanListXY(enx)
                RefDistSortXY(enx, v)
                For Each r In enx
                    If ChkOnXY(r, v) Then
                    Else
                        hzList.Add(XY_Line(v.X, v.Y, r.X, v.Y))
                        Exit For
                    End If
                Next
            End If
        Next
        hzList.AddRange(s_)
        Dim xyList As New List(Of Point2D)
        For j = 0 To 255
            Dim dst = j * spX
            Dim w = ListListCross(GetDiffEntList(xySftEnt, dst, 0), hzList)
            If w.Count = 0 Then Exit For
            RefDistSortXY(w, CreatePosXY(x + dst, y))
            xyList.AddRange(w)
        Next
        PntList.TgrPath = False
        Dim types As New List(Of String)
        For c = 0 To xyList.Count - 1
            types.Add("0")
        Next
        SetRouteData(xyList, types.ToList, Nothing)
    End Sub

    ''' <summary>
    ''' Mirrors D_GenRight: the boundary defaults to the box's right edge and moves left by clear,
    ''' rays run to GetMinX, and columns step left.
    ''' </summary>
    Public Sub D_GenLeft()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        Dim clear As Single = Val(NumInput("仕上クリアランスを設定", "0.5", 1))
        Dim s_ = GetEntFromPickPnt()
        Dim x2 = GetMaxX(s_)
        Dim x1 = GetMinX(s_)
        Dim y1 = (GetMaxY(s_) + GetMinY(s_)) * 0.5
        Dim y = PicPosY(Val(NumInput("タテ始点を設定", NumNC(NcdPosY(y1)), 1)))
        Dim x = PicPosX(Val(NumInput("ヨコ-加工境界を指定", NumNC(NcdPosX(GetMaxX(s_))), 1)))
        x -= clear
        Dim xy As Point2D = CreatePosXY(x, y)
        Dim xySftEnt = {XY_Line(x, GetMinY(s_), x, GetMaxY(s_))}.ToList
        Dim spY As Single = Val(NumInput("隣接ピッチ(タテ方向)を設定", NumNC((GetMaxY(s_) - GetMinY(s_)) * 0.1), 1))
        Dim spX As Single = Val(NumInput("深さピッチ(ヨコ方向)を設定", NumNC((GetMaxX(s_) - GetMinX(s_)) * 0.1), 1))
        If spX = 0 Or spY = 0 Then Exit Sub
        Dim hzList As New List(Of EntDraw)
        For Each v In GetDotList(xy, xySftEnt, spY)
            Dim tle = XY_Line(v.X, v.Y, GetMinX(s_), v.Y)
            Dim enx = EntCrossByList(tle, s_, False)
            If enx IsNot Nothing Then
                RefCleanListXY(enx)
                RefDistSortXY(enx, v)
                For Each r In enx
                    If ChkOnXY(r, v) Then
                    Else
                        hzList.Add(XY_Line(v.X, v.Y, r.X, v.Y))
                        Exit For
                    End If
                Next
            End If
        Next
        hzList.AddRange(s_)
        Dim xyList As New List(Of Point2D)
        For j = 0 To 255
            Dim dst = j * spX
            ' A negative X offset places column j at x - j*spX.
            Dim w = ListListCross(GetDiffEntList(xySftEnt, -dst, 0), hzList)
            If w.Count = 0 Then Exit For
            RefDistSortXY(w, CreatePosXY(x - dst, y))
            xyList.AddRange(w)
        Next

        Dim xyl2 As New List(Of Point2D)
        For Each v In xyList
            ' ShiftPnt(clear, 0) reverses the x -= clear applied to the boundary.
            xyl2.Add(v.ShiftPnt(clear, 0))
        Next
        PntList.TgrPath = False
        Dim PickEnts = GetEntFromPickPnt()
        Dim strP As Point2D = PickPnt(0).Clone
        Dim endP As Point2D = PickPnt(PickPnt.Count - 1).Clone
        Dim pitchSp = Val(EvaluateFormula(NumInput("仕上の隣接ピッチを設定", "1", 1)))
        pitchSp = Math.Abs(pitchSp)
        ' Each end list is walked at the absolute finishing pitch, and the pairs stop after the
        ' first pair whose points are within pitchSp of each other.
        Dim xyl_1 = GetDotList(strP, PickEnts, pitchSp)
        Dim xyl_2 = GetDotList(endP, PickEnts, pitchSp)
        Dim xyl_3 As New List(Of Point2D)
        For i = 0 To xyl_1.Count - 1
            Dim lnP1 = xyl_1(i)
            Dim lnP2 = xyl_2(i)
            xyl_3.Add(lnP1)
            xyl_3.Add(lnP2)
            If lnP1.Distance(lnP2) <= pitchSp Then Exit For
        Next
        xyl2.AddRange(xyl_3)
        Dim types2 As New List(Of String)
        For c = 0 To xyl2.Count - 1
            types2.Add("0")
        Next
        ' Roughing and finishing points go to SetRouteData as one route, with one "0" type per
        ' point.
        SetRouteData(xyl2, types2.ToList, Nothing)

    End Sub

End Class
