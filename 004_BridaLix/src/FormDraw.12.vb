' Generates stepped routes that slide the picked entities across a straight work boundary, one
' pass per pitch step, and hands the result to SetRouteData. Each Slide routine reads the
' boundary, a retract margin and a pitch through NumInput, and gets the picked entities once with
' GetEntFromPickPnt. For up to 301 offsets it asks DiffEntList for the entities at that offset,
' intersects each one with a boundary line, and appends points together with a parallel list of
' move codes. The passes are collected in order of growing offset, then reversed and flattened
' into three parallel lists: points, per-point codes, and a section-break marker on the first
' point of each pass. The menu handlers ask two Yes/No questions and forward the answers as IniCut
' and FinThrough.
Imports System.Runtime.InteropServices

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one route of passes against a vertical boundary at x1. Each pass walks the picked
    ''' entities from a start shifted ntarget * PitchX along X, cuts on the inside and retracts
    ''' MergeHalf past the boundary. IniCut makes the move to the start a cut. FinThrough lets the
    ''' last entity finish at its far end instead of retracting.
    ''' </summary>
    Private Sub SlideLeftThrough(IniCut As Boolean, FinThrough As Boolean)
        ' Without a picked point there is no start or Y level, so nothing is built and
        ' SetRouteData is not called.
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        ' The typed boundary is divided by the X entry of Geom.AxisRngArr and shifted by
        ' GetOffSet(0), so it can be compared with entity points; the default offered is the X
        ' snap value.
        Dim x1 As Double = Val(NumInput("ヨコ軸しきい値を設定してください(ワーク境界面)", Common.ArraySnapValue(0), 1))
        x1 /= Geom.AxisRngArr(0)
        x1 += GetOffSet(0)

        ' Val returns 0 for non-numeric text, and a zero margin puts every retract point exactly
        ' on its crossing.
        Dim MergeHalf As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))
        ' The test line is vertical, ErrRng to the right of the boundary, and spans the full Y
        ' extent of EnhanceLineArc, so every crossing of the boundary is found.
        Dim LX = XY_Line(x1 + Common.ErrRng, GetMaxY(EnhanceLineArc), x1 + Common.ErrRng, GetMinY(EnhanceLineArc))

        ' Every pass starts at (x1 + MergeHalf, RY), and a FinThrough finish returns to this Y.
        Dim RY = PickPnt(0).Y
        Dim PitchX As Single = Math.Abs(Val(NumInput("Input Pitch", "1", 1)))

        ' A zero pitch would produce 301 identical passes, so the routine stops here; Abs makes
        ' negative input step in +X as well.
        If PitchX = 0 Then Exit Sub

        Dim EntSel = GetEntFromPickPnt()

        Dim ListEntities As New List(Of List(Of Point2D)) '' # of Routines
        Dim ListVw As New List(Of List(Of String)) '' # of Routines
        ' The loop normally ends at the Exit For below. Example: PickPnt(0).X = 10, PitchX = 2, x1
        ' = 15 gives RefVal 10, 12, 14, 16, and the pass at 16 ends the scan if it finds no
        ' crossing.
        For ntarget = 0 To 300

            Dim TgtEntity As New List(Of Point2D)
            Dim TgtVw As New List(Of String)
            Dim Xc = ntarget * PitchX
            Dim Yc = CSng(0)
            Dim RefPnt = PickPnt(0).ShiftPnt(Xc, Yc)
            ' RefVal keeps the shifted start X, while RefPnt moves along the entities.
            Dim RefVal = PickPnt(0).X + Xc
            Dim ThisEntSel = DiffEntList(EntSel, Xc, Yc)
            Dim NoEntAtX = True
            ' Each pass opens with a code "0" point outside the boundary, level with the pick;
            ' flattening tags this point as the section break.
            TgtEntity.Add(CreatePosXY(x1 + MergeHalf, RY))
            TgtVw.Add("0")

            ' The start is added only when it lies inside, that is left of x1 + ErrRng; a start
            ' that lies outside is reached through the crossing branches.
            If RefPnt.X < x1 + Common.ErrRng Then
                TgtEntity.Add(RefPnt) '' Add StartPoint
                TgtVw.Add(IIf(IniCut, "1", "0"))
            End If

            ' Entities are walked in list order and RefPnt tracks the end reached so far, so each
            ' entity is taken to start where the previous one ended.
            For Each ent In ThisEntSel
                Dim CrsPnts = EntCrossByEnt(ent, LX, True)
                If CrsPnts Is Nothing Then CrsPnts = New List(Of Point2D)

                '' 排除点リストから単点選択すると交点無し(0,0) 2点選択であればX点有り
                '' PCADの特性なのかなんなのか
                '' 特に軽微な問題にはならないが予防的に除外処理

                For Each pnt In CrsPnts.ToArray
                    ' Iterating over a ToArray copy allows removal. Crossings equal to an entity
                    ' end are dropped, so only interior crossings count; the ends themselves are
                    ' handled by the RefPnt checks.
                    If Double.IsNaN(pnt.X) Or Double.IsNaN(pnt.Y) Then CrsPnts.Remove(pnt)
                    If ChkOnXY(pnt, ent.PosStart) Or ChkOnXY(pnt, ent.PosEnd) Then CrsPnts.Remove(pnt)
                Next

                ' Nothing sets NoEntAtX back to True, so a single crossing anywhere in the pass
                ' keeps the scan going.
                If CrsPnts.Count <> 0 Then NoEntAtX = False '' Or で持つと逆になる事象発生

                ' The branches below treat index 0 as the crossing met first when walking from
                ' RefPnt.
                CrsPnts = SortArcOnPnt(ent, CrsPnts, RefPnt)

                ' Moves along a line get "1" unless L_Width is -1. An arc gets "2,R<radius>" when
                ' its PosEnd is the current point and "3,R<radius>" otherwise, so the arc code
                ' follows the walking direction.
                Dim ShowData = IIf((ent.L_Width <> -1), "1", "0")

                If ent.EntType = "ARC" Then
                    ShowData = IIf(ChkOnXY(ent.PosEnd, RefPnt), "2,R" & ent.Radius, "3,R" & ent.Radius)
                End If

                Dim IsEntStartOnX = RefPnt.X < x1 + Common.ErrRng
                Dim IsLastEnt = ThisEntSel.IndexOf(ent) = ThisEntSel.Count - 1

                ' With one crossing and an inside start, the entity leaves the region. The route
                ' cuts to the crossing, then either runs on to the far end and returns to Y = RY
                ' at that X (FinThrough on the last entity), or steps MergeHalf outward in +X.
                If CrsPnts.Count = 1 And IsEntStartOnX Then
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(ShowData)

                    If IsLastEnt And FinThrough Then
                        TgtEntity.Add(GetOtherEdge(ent, RefPnt))
                        TgtVw.Add(ShowData)
                        TgtEntity.Add(CreatePosXY(GetAftXY(TgtEntity).X, RY))
                        TgtVw.Add("0")
                    Else
                        TgtEntity.Add(CrsPnts(0).ShiftPnt(MergeHalf, 0))
                        TgtVw.Add("1")
                    End If
                ElseIf CrsPnts.Count = 1 And Not (IsEntStartOnX) Then
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(MergeHalf, 0))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add("1")
                ElseIf CrsPnts.Count = 2 And IsEntStartOnX Then
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(ShowData)
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(MergeHalf, 0))
                    TgtVw.Add("1")
                    TgtEntity.Add(CrsPnts(1).ShiftPnt(MergeHalf, 0))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(1))
                    TgtVw.Add("1")
                ElseIf CrsPnts.Count = 2 And Not (IsEntStartOnX) Then
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(MergeHalf, 0))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add("1")
                    TgtEntity.Add(CrsPnts(1))
                    TgtVw.Add(ShowData)
                    If IsLastEnt And FinThrough Then
                        TgtEntity.Add(GetOtherEdge(ent, RefPnt))
                        TgtVw.Add(ShowData)
                        TgtEntity.Add(CreatePosXY(GetAftXY(TgtEntity).X, RY))
                        TgtVw.Add("0")
                    Else
                        TgtEntity.Add(CrsPnts(1).ShiftPnt(MergeHalf, 0))
                        TgtVw.Add("1")
                    End If
                End If

                ' RefPnt advances to the far end, and that end is emitted only when it lies
                ' inside.
                RefPnt = GetOtherEdge(ent, RefPnt) '' ReverseDirected 
                If RefPnt.X < x1 + Common.ErrRng Then
                    TgtEntity.Add(RefPnt) '' FinalEnd Add
                    TgtVw.Add(ShowData) '' FinalEnd Add
                End If

            Next

            ' The first pass with no crossing whose start lies beyond the boundary ends the scan
            ' and is discarded; an empty pass whose start lies inside is still kept.
            If NoEntAtX And RefVal > x1 + Common.ErrRng Then Exit For '' 処理開始点の後方にエンティティ無し=スキャン完了

            ' A pass that ends away from RY leaves through the boundary. It steps MergeHalf in +X
            ' with "1" if the last point is left of x1 - ErrRng, then makes a "0" move to x1 +
            ' MergeHalf at the same Y.
            If Not (GetAftXY(TgtEntity).Y = RY) Then
                If GetAftXY(TgtEntity).X < x1 - Common.ErrRng Then
                    TgtEntity.Add(GetAftXY(TgtEntity).ShiftPnt(MergeHalf, 0))
                    TgtVw.Add("1")
                End If
                TgtEntity.Add(CreatePosXY(x1 + MergeHalf, GetAftXY(TgtEntity).Y))
                TgtVw.Add("0")
            End If
            ListEntities.Add(TgtEntity)
            ListVw.Add(TgtVw)
        Next

        ' Both lists are reversed together so their indices stay paired; afterwards the largest
        ' offset comes first and the pass through the pick point comes last.
        ListEntities.Reverse()
        ListVw.Reverse()

        Dim Rtn_Pnts As New List(Of Point2D)
        Dim Rtn_Micro As New List(Of String)
        Dim Rtn_Macro As New List(Of String)
        ' The first point of each pass is always kept and tagged. Any later point that ChkOnXY
        ' finds equal to the last emitted point is skipped along with its code, so the three lists
        ' stay the same length.
        For j = 0 To ListEntities.Count - 1
            Dim TgtEntities = ListEntities(j)
            Dim TgtVw = ListVw(j)
            For i = 0 To TgtEntities.Count - 1
                If i = 0 Then
                    Rtn_Pnts.Add(TgtEntities(i))
                    Rtn_Micro.Add(TgtVw(i))
                    Rtn_Macro.Add("(----SectionBreak----)")
                Else
                    If Not (ChkOnXY(GetAftXY(Rtn_Pnts), TgtEntities(i))) Then
                        Rtn_Pnts.Add(TgtEntities(i))
                        Rtn_Micro.Add(TgtVw(i))
                        Rtn_Macro.Add("")
                    End If
                End If
            Next
        Next

        SetRouteData(Rtn_Pnts, Rtn_Micro, Rtn_Macro)

    End Sub

    ''' <summary>
    ''' The first answer becomes IniCut, which sets whether the move to the start point is coded
    ''' "1"; the second answer becomes FinThrough.
    ''' </summary>
    Private Sub 上ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 上ToolStripMenuItem.Click
        '' I want write SlideDown as UpThrough, but coordinate is Flipped with... 'Vertical= +thenTop
        Dim result1 = MsgBox("深さアプローチで切削を行いますか？", vbYesNo, "谷・崖確認") = MsgBoxResult.Yes
        Dim result2 = MsgBox("切上がりを行いますか？", vbYesNo, "切上がり確認") = MsgBoxResult.Yes
        Call SlideUpThrough2nd(result1, result2)
    End Sub

    ''' <summary>
    ''' Uses the pass scheme of SlideLeftThrough against a horizontal boundary at y1. Passes step
    ''' downward by PitchY, the inside lies above y1 - ErrRng, and retracts go MergeHalf below the
    ''' boundary.
    ''' </summary>
    Private Sub SlideUpThrough2nd(IniCut As Boolean, FinThrough As Boolean)
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        ' The default is the Y snap value through NcdPosY. The input is only divided by the Y
        ' entry of AxisRngArr; unlike SlideUpThrough, GetOffSet is not added.
        Dim y1 As Double = Val(NumInput(
            Geom.KeyAbsArray(1) & "軸しきい値を設定してください(ワーク境界面)", NcdPosY(Common.SnapPnt.Y), 1
        ))
        y1 *= 1 / Geom.AxisRngArr(1)


        Dim MergeHalf As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))
        ' The test line lies exactly at y1 and spans the X extent of EnhanceLineArc.
        Dim LX = XY_Line(GetMinX(EnhanceLineArc), y1, GetMaxX(EnhanceLineArc), y1)

        ' RX fixes the X of every pass start and of each FinThrough return.
        Dim RX = PickPnt(0).X
        Dim PitchY As Single = Math.Abs(Val(NumInput("Input Vc-Pitch", "1", 1)))
        If PitchY = 0 Then Exit Sub

        Dim EntSel = GetEntFromPickPnt() '' GetSum
        Dim ListEntities As New List(Of List(Of Point2D)) '' # of Routines
        Dim ListVw As New List(Of List(Of String)) '' # of Routines
        For ntarget = 0 To 300

            Dim TgtEntity As New List(Of Point2D)
            Dim TgtVw As New List(Of String)
            Dim Xc = CSng(0)
            ' Pass n starts n * PitchY below the pick. Example: pick Y = 20, PitchY = 5, y1 = 12
            ' gives RefVal 20, 15, 10, and the pass at 10 ends the scan if it is empty.
            Dim Yc = -(ntarget * PitchY)
            Dim RefPnt = PickPnt(0).ShiftPnt(Xc, Yc)
            Dim RefVal = PickPnt(0).Y + Yc
            Dim ThisEntSel = DiffEntList(EntSel, Xc, Yc)
            Dim NoEntAtY = True
            TgtEntity.Add(CreatePosXY(RX, y1 - MergeHalf))
            TgtVw.Add("0")

            If RefPnt.Y > y1 - Common.ErrRng Then
                TgtEntity.Add(RefPnt) '' Add StartPoint
                TgtVw.Add(IIf(IniCut, "1", "0"))
            End If

            For Each ent In ThisEntSel
                ' The last argument is False here, and no NaN or end-point filtering follows, so a
                ' crossing at an entity end counts.
                Dim CrsPnts = EntCrossByEnt(ent, LX, False)

                If CrsPnts Is Nothing Then CrsPnts = New List(Of Point2D)
                If CrsPnts.Count <> 0 Then NoEntAtY = False '' Or で持つと逆になる事象発生

                ' Only arcs with two or more crossings are sorted; the crossings of a line keep
                ' the order EntCrossByEnt returns.
                If ent.EntType = "ARC" And CrsPnts.Count >= 2 Then '' Sort Cross by RefPnt
                    CrsPnts = SortArcOnPnt(ent, CrsPnts, RefPnt)
                End If
                ' Entity types other than LINE and ARC keep the code "0".
                Dim ShowData = "0"
                If ent.EntType = "LINE" Then
                    ShowData = IIf((ent.L_Width <> -1), "1", "0")
                End If
                If ent.EntType = "ARC" Then
                    ShowData = IIf(ChkOnXY(ent.PosEnd, RefPnt), "2,R" & ent.Radius, "3,R" & ent.Radius)
                End If

                Dim IsEntStartOnY = RefPnt.Y > y1 - Common.ErrRng
                ' IsEntEndOnY makes the one-crossing branches require the two ends to lie on
                ' opposite sides; a single crossing with both ends on one side adds no crossing
                ' points.
                Dim IsEntEndOnY = GetOtherEdge(ent, RefPnt).Y > y1 - Common.ErrRng
                Dim IsLastEnt = ThisEntSel.IndexOf(ent) = ThisEntSel.Count - 1
                If CrsPnts.Count = 1 And IsEntStartOnY And Not (IsEntEndOnY) Then
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(ShowData)

                    If IsLastEnt And FinThrough Then
                        TgtEntity.Add(GetOtherEdge(ent, RefPnt))
                        TgtVw.Add(ShowData)
                        TgtEntity.Add(CreatePosXY(RX, GetAftXY(TgtEntity).Y))
                        TgtVw.Add("0")
                    Else
                        TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                        ' The step out after the exit is "1" only when L_Width >= 0, so a negative
                        ' width gives "0".
                        TgtVw.Add(IIf((ent.L_Width >= 0), "1", "0"))
                    End If
                ElseIf CrsPnts.Count = 1 And Not (IsEntStartOnY) And IsEntEndOnY Then
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                    ' The integer 0 is converted on Add and stored in the string list as "0".
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(IIf((ent.L_Width >= 0), "1", "0"))
                ElseIf CrsPnts.Count = 2 And IsEntStartOnY Then
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(ShowData)
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add("1")
                    TgtEntity.Add(CrsPnts(1).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(1))
                    TgtVw.Add("1")
                ElseIf CrsPnts.Count = 2 And Not (IsEntStartOnY) Then
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add("1")
                    TgtEntity.Add(CrsPnts(1))
                    TgtVw.Add(ShowData)
                    If IsLastEnt And FinThrough Then
                        TgtEntity.Add(GetOtherEdge(ent, RefPnt))
                        TgtVw.Add(ShowData)
                        TgtEntity.Add(CreatePosXY(RX, GetAftXY(TgtEntity).Y))
                        TgtVw.Add("0")
                    Else
                        TgtEntity.Add(CrsPnts(1).ShiftPnt(0, -MergeHalf))
                        TgtVw.Add("1")
                    End If
                End If

                ' RefPnt advances to the far end, and that end is emitted only when it lies above
                ' the boundary.
                RefPnt = GetOtherEdge(ent, RefPnt)
                If RefPnt.Y > y1 - Common.ErrRng Then
                    TgtEntity.Add(RefPnt)  '' FinalEnd Add
                    TgtVw.Add(ShowData)
                End If
            Next

            ' A pass with no feed "1" and no arc code starting with 2 or 3 counts as empty even if
            ' crossings were found, so a pass of rapids alone can end the scan below.
            If TgtVw.IndexOf("1") = -1 And TgtVw.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then NoEntAtY = True

            ' The first empty pass that starts below y1 - ErrRng ends the scan and is discarded.
            If NoEntAtY And RefVal < y1 - Common.ErrRng Then Exit For '' 処理開始点の後方にエンティティ無し=スキャン完了

            ' A pass that ends away from RX leaves downward. It steps MergeHalf with "1" if the
            ' last point is still above the boundary, then makes a "0" move to y1 - MergeHalf at
            ' the same X.
            If Not (GetAftXY(TgtEntity).X = RX) Then
                If GetAftXY(TgtEntity).Y > y1 - Common.ErrRng Then
                    TgtEntity.Add(GetAftXY(TgtEntity).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add("1")
                End If
                TgtEntity.Add(CreatePosXY(GetAftXY(TgtEntity).X, y1 - MergeHalf))
                TgtVw.Add("0")
            End If
            ListEntities.Add(TgtEntity)
            ListVw.Add(TgtVw)
        Next

        ' After the reversal, the deepest pass comes first and the pass through the pick point
        ' comes last.
        ListEntities.Reverse()
        ListVw.Reverse()

        Dim Rtn_Pnts As New List(Of Point2D)
        Dim Rtn_Micro As New List(Of String)
        Dim Rtn_Macro As New List(Of String)
        For j = 0 To ListEntities.Count - 1
            Dim TgtEntities = ListEntities(j)
            Dim TgtVw = ListVw(j)
            For i = 0 To TgtEntities.Count - 1
                If i = 0 Then
                    Rtn_Pnts.Add(TgtEntities(i))
                    Rtn_Micro.Add(TgtVw(i))
                    Rtn_Macro.Add("(----SectionBreak----)")
                Else
                    If Not (ChkOnXY(GetAftXY(Rtn_Pnts), TgtEntities(i))) Then
                        Rtn_Pnts.Add(TgtEntities(i))
                        Rtn_Micro.Add(TgtVw(i))
                        Rtn_Macro.Add("")
                    End If
                End If
            Next
        Next

        SetRouteData(Rtn_Pnts, Rtn_Micro, Rtn_Macro)
    End Sub

    ''' <summary>
    ''' Builds the same downward passes as SlideUpThrough2nd, but the boundary gets GetOffSet(1)
    ''' added and NaN or end-point crossings are dropped as in SlideLeftThrough. One-crossing
    ''' entities are classified by their start side alone, and a pass holding only "0" codes is not
    ''' treated as empty.
    ''' </summary>
    Private Sub SlideUpThrough(IniCut As Boolean, FinThrough As Boolean)
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        Dim y1 As Double = Val(NumInput("タテ軸しきい値を設定してください(ワーク境界面)", Common.ArraySnapValue(1), 1))
        y1 /= Geom.AxisRngArr(1)
        y1 += GetOffSet(1)

        Dim MergeHalf As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))
        ' The test line lies ErrRng below y1 and spans the X extent of EnhanceLineArc.
        Dim LX = XY_Line(GetMinX(EnhanceLineArc), y1 - Common.ErrRng, GetMaxX(EnhanceLineArc), y1 - Common.ErrRng)

        Dim RX = PickPnt(0).X
        Dim PitchY As Single = Math.Abs(Val(NumInput("Input Vc-Pitch", "1", 1)))

        If PitchY = 0 Then Exit Sub

        Dim EntSel = GetEntFromPickPnt()
        Dim ListEntities As New List(Of List(Of Point2D)) '' # of Routines
        Dim ListVw As New List(Of List(Of String)) '' # of Routines
        For ntarget = 0 To 300

            Dim TgtEntity As New List(Of Point2D)
            Dim TgtVw As New List(Of String)
            Dim Xc = CSng(0)
            Dim Yc = -(ntarget * PitchY)
            Dim RefPnt = PickPnt(0).ShiftPnt(Xc, Yc)
            Dim RefVal = PickPnt(0).Y + Yc
            Dim ThisEntSel = DiffEntList(EntSel, Xc, Yc)
            Dim NoEntAtY = True
            TgtEntity.Add(CreatePosXY(RX, y1 - MergeHalf))
            TgtVw.Add("0")

            If RefPnt.Y > y1 - Common.ErrRng Then
                TgtEntity.Add(RefPnt) '' Add StartPoint
                TgtVw.Add(IIf(IniCut, "1", "0"))
            End If

            For Each ent In ThisEntSel
                Dim CrsPnts = EntCrossByEnt(ent, LX, True)
                If CrsPnts Is Nothing Then CrsPnts = New List(Of Point2D)

                '' 排除点リストから単点選択すると交点無し(0,0) 2点選択であればX点有り
                '' PCADの特性なのかなんなのか
                '' 特に軽微な問題にはならないが予防的に除外処理

                For Each pnt In CrsPnts.ToArray
                    If Double.IsNaN(pnt.X) Or Double.IsNaN(pnt.Y) Then CrsPnts.Remove(pnt)
                    If ChkOnXY(pnt, ent.PosStart) Or ChkOnXY(pnt, ent.PosEnd) Then CrsPnts.Remove(pnt)
                Next

                If CrsPnts.Count <> 0 Then NoEntAtY = False '' Or で持つと逆になる事象発生

                If ent.EntType = "ARC" And CrsPnts.Count >= 2 Then
                    CrsPnts = SortArcOnPnt(ent, CrsPnts, RefPnt)
                End If

                Dim ShowData = "0"
                If ent.EntType = "LINE" Then
                    ShowData = IIf((ent.L_Width <> -1), "1", "0")
                End If

                If ent.EntType = "ARC" Then
                    ShowData = IIf(ChkOnXY(ent.PosEnd, RefPnt), "2,R" & ent.Radius, "3,R" & ent.Radius)
                End If

                ' Only the start side is tested, so a single crossing is read as an exit when the
                ' start lies above the boundary and as an entry otherwise.
                Dim IsEntStartOnY = RefPnt.Y > y1 - Common.ErrRng
                Dim IsLastEnt = ThisEntSel.IndexOf(ent) = ThisEntSel.Count - 1

                If CrsPnts.Count = 1 And IsEntStartOnY Then
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(ShowData)


                    If IsLastEnt And FinThrough Then
                        TgtEntity.Add(GetOtherEdge(ent, RefPnt))
                        TgtVw.Add(ShowData)

                        TgtEntity.Add(CreatePosXY(RX, GetAftXY(TgtEntity).Y))
                        TgtVw.Add("0")
                    Else
                        TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                        TgtVw.Add("1")
                    End If
                ElseIf CrsPnts.Count = 1 And Not (IsEntStartOnY) Then
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add("1")
                ElseIf CrsPnts.Count = 2 And IsEntStartOnY Then
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add(ShowData)
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add("1")
                    TgtEntity.Add(CrsPnts(1).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(1))
                    TgtVw.Add("1")
                ElseIf CrsPnts.Count = 2 And Not (IsEntStartOnY) Then
                    TgtEntity.Add(CrsPnts(0).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add(0)
                    TgtEntity.Add(CrsPnts(0))
                    TgtVw.Add("1")
                    TgtEntity.Add(CrsPnts(1))
                    TgtVw.Add(ShowData)
                    If IsLastEnt And FinThrough Then
                        TgtEntity.Add(GetOtherEdge(ent, RefPnt))
                        TgtVw.Add(ShowData)

                        TgtEntity.Add(CreatePosXY(RX, GetAftXY(TgtEntity).Y))
                        TgtVw.Add("0")
                    Else
                        TgtEntity.Add(CrsPnts(1).ShiftPnt(0, -MergeHalf))
                        TgtVw.Add("1")
                    End If
                End If

                RefPnt = GetOtherEdge(ent, RefPnt)
                If RefPnt.Y > y1 - Common.ErrRng Then
                    TgtEntity.Add(RefPnt)  '' FinalEnd Add
                    TgtVw.Add(ShowData)
                End If
            Next

            ' The first pass with no crossing whose start lies below the boundary ends the scan
            ' and is discarded.
            If NoEntAtY And RefVal < y1 - Common.ErrRng Then Exit For '' 処理開始点の後方にエンティティ無し=スキャン完了


            ' A pass that ends away from RX steps MergeHalf down with "1" if it is still above the
            ' boundary, then makes a "0" move to y1 - MergeHalf at the same X.
            If Not (GetAftXY(TgtEntity).X = RX) Then
                If GetAftXY(TgtEntity).Y > y1 - Common.ErrRng Then
                    TgtEntity.Add(GetAftXY(TgtEntity).ShiftPnt(0, -MergeHalf))
                    TgtVw.Add("1")
                End If
                TgtEntity.Add(CreatePosXY(GetAftXY(TgtEntity).X, y1 - MergeHalf))
                TgtVw.Add("0")
            End If
            ListEntities.Add(TgtEntity)
            ListVw.Add(TgtVw)
        Next

        ListEntities.Reverse()
        ListVw.Reverse()

        Dim Rtn_Pnts As New List(Of Point2D)
        Dim Rtn_Micro As New List(Of String)
        Dim Rtn_Macro As New List(Of String)
        ' The three output lists stay paired index by index, and a repeated point is dropped only
        ' within a pass, never at a section break.
        For j = 0 To ListEntities.Count - 1
            Dim TgtEntities = ListEntities(j)
            Dim TgtVw = ListVw(j)
            For i = 0 To TgtEntities.Count - 1
                If i = 0 Then
                    Rtn_Pnts.Add(TgtEntities(i))
                    Rtn_Micro.Add(TgtVw(i))
                    Rtn_Macro.Add("(----SectionBreak----)")
                Else
                    If Not (ChkOnXY(GetAftXY(Rtn_Pnts), TgtEntities(i))) Then
                        Rtn_Pnts.Add(TgtEntities(i))
                        Rtn_Micro.Add(TgtVw(i))
                        Rtn_Macro.Add("")
                    End If
                End If
            Next
        Next

        SetRouteData(Rtn_Pnts, Rtn_Micro, Rtn_Macro)

    End Sub

    ''' <summary>
    ''' The same two questions are asked, and the answers are forwarded as IniCut and FinThrough to
    ''' SlideDownThrough2nd.
    ''' </summary>
    Private Sub 下ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 下ToolStripMenuItem.Click
        Dim result1 = MsgBox("深さアプローチで切削を行いますか？", vbYesNo, "谷・崖確認") = MsgBoxResult.Yes
        Dim result2 = MsgBox("切上がりを行いますか？", vbYesNo, "切上がり確認") = MsgBoxResult.Yes
        Call SlideDownThrough2nd(result1, result2)
    End Sub

End Class
