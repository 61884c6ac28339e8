' Generates leftover-cutting routes on one side of a vertical X threshold, and appends rotated
' copies of the picked path. The right and left handlers are mirror images. Each gathers settings
' through dialogs, then offsets the picked entities by a growing X pitch to make one pass per
' layer. Each pass is clipped against the threshold line with a retract margin. The passes are
' then reversed and flattened into parallel point, command and extra lists for SetRouteData, with
' every pass start tagged "(----SectionBreak----)". The rotation-copy handler snapshots PickPnt,
' IncH, IncV, PathCode, PathCodeSelect and ExtPathCode, appends rotated copies to all six in step
' so their indices stay aligned, and then refreshes the output.
Imports BridaLix
Partial Public Class EditForm
    Inherits System.Windows.Forms.Form

    '切り残し加工右
    Private Sub 右ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 右ToolStripMenuItem.Click
        ' At least one picked point is needed, because PickPnt(0) supplies both the start point
        ' and the pass Y used below.
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        Dim ChkDpthApp As Boolean = MsgBox("深さアプローチで切削を行いますか？", vbYesNo, "谷・崖確認") = vbYes
        Dim FinThrough As Boolean = MsgBox("切上がりを行いますか？", vbYesNo, "切上がり確認") = vbYes
        Dim AllEnt As List(Of EntDraw) = GetEntFromPickPnt()

        ' The default is the smallest entity X shown as an NC value. The entry is converted back
        ' to internal units by dividing by the first axis range factor and adding the first
        ' offset, e.g. input 10 with factor 2 and offset 5 gives 10*(1/2)+5 = 10.
        Dim thMax As Double = Val(NumInput(Geom.KeyAbsArray()(0) & "軸しきい値を設定してください(ワーク境界面)", NcdPosX(GetMinX(AllEnt)), 1))
        thMax *= 1 / Geom.AxisRngArr()(0)
        thMax += GetOffSet()(0)

        ' Val yields 0 for non-numeric input, which means no retract clearance; Mgn is the X
        ' distance kept outside the threshold when leaving or entering the region.
        Dim Mgn As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))

        ' Rebuilds each segment between consecutive picked points from the tab-separated
        ' alternative chosen by PathCodeSelect; these entities are used only for the Y extent of
        ' the threshold line.
        Dim NewPickEnt As New List(Of EntDraw)
        For i As Integer = 1 To UBound(PickPnt.ToArray)
            Dim comp() As String = Split(PathCode(i), vbTab)
            Dim usecomp As String = comp(PathCodeSelect(i))
            NewPickEnt.Add(CreateEnt(PickPnt(i - 1), PickPnt(i), usecomp))
        Next
        ' The vertical line at X = thMax spans the picked path's Y range; every shifted entity is
        ' intersected with it.
        Dim th As EntDraw = XY_Line(thMax, GetMaxY(NewPickEnt), thMax, GetMinY(NewPickEnt))

        Dim Y As Double = PickPnt(0).Y

        ' A negative pitch is used as its magnitude; a zero pitch would never move the passes, so
        ' the handler exits.
        Dim PitchX As Single = Math.Abs(Val(NumInput("Input Pitch", "1", 1)))
        If PitchX = 0 Then Exit Sub
        Dim AllXY As New List(Of List(Of Point2D))
        Dim AllCMD As New List(Of List(Of String))

        ' Pass ly uses the contour shifted by -ly*PitchX, e.g. pitch 0.5 on pass 3 shifts by -1.5.
        Dim ly As Integer = 0
        Do
            Dim XY As New List(Of Point2D)
            Dim CMD As New List(Of String)

            Dim shiftX As Single = -(ly * PitchX)
            Dim shiftY As Single = 0

            Dim CopyPt As Point2D = PickPnt(0).ShiftPnt(shiftX, shiftY)
            Dim NextX As Double = PickPnt(0).X + shiftX

            Dim CopyEnt As List(Of EntDraw) = DiffEntList(AllEnt, shiftX, shiftY)

            ' Set to False once any entity crosses the threshold; together with NextX it decides
            ' when passes stop.
            Dim ChkStData As Boolean = True
            ' Every pass starts with a rapid move to the retract X, Mgn outside the threshold, at
            ' the start Y.
            XY.Add(CreatePosXY(thMax - Mgn, Y))
            CMD.Add("0") 'Rapid
            ' The right-side region is X greater than thMax minus ErrRng, so points lying on the
            ' threshold count as inside.
            If CopyPt.X > thMax - ErrRng Then 'スタート点がしきい値内ならば
                XY.Add(CopyPt)
                CMD.Add(IIf(ChkDpthApp, "1", "0"))
            End If

            For Each Eo As EntDraw In CopyEnt
                Dim EoCL As List(Of Point2D) = EntCrossByEnt(Eo, th, False) '図形　交点算出
                If EoCL Is Nothing Then EoCL = New List(Of Point2D)
                If EoCL.Count Then ChkStData = False
                ' CopyPt, the end the entity is entered from, is passed as reference. The cases
                ' below treat EoCL(0) as the first crossing and EoCL(1) as the second.
                EoCL = SortArcOnPnt(Eo, EoCL, CopyPt) '交点を開始と終了点に対する角度でソート

                ' The move is a feed "1" unless L_Width is -1 (rapid "0"). Arcs use "2,R" plus the
                ' radius when CopyPt coincides with PosEnd, otherwise "3,R".
                Dim EntCmd As String = IIf(Eo.L_Width <> -1, "1", "0")
                If Eo.EntType = "ARC" Then EntCmd = IIf(IsOnPoint(Eo.PosEnd, CopyPt), "2,R" & Eo.Radius, "3,R" & Eo.Radius)

                ' One crossing while leaving: cut to it, then retract by Mgn, or on the last
                ' entity with FinThrough go on to the end and return to the start Y. One crossing
                ' while entering: approach from the retract point. Two crossings from inside: cut,
                ' retract, skip across and re-enter. Two crossings from outside: enter, cut, then
                ' retract or finish. Other counts add nothing here.
                Dim Chk2Rng As Boolean = (CopyPt.X > thMax - ErrRng) '前点がしきい値と同じかそれ以内
                Dim ChkO2Rng As Boolean = (GetOtherEdge(Eo, CopyPt).X > thMax - ErrRng) 'もう一方の点がしきい値と同じかそれ以内
                Dim IsLastEnt As Boolean = CopyEnt.IndexOf(Eo) = CopyEnt.Count - 1 '最後のエンティティ
                If EoCL.Count = 1 And Chk2Rng = True And ChkO2Rng = False Then '1個でその前の点がしきい値内
                    XY.Add(EoCL(0)) '交点
                    CMD.Add(EntCmd)
                    ' Cuts through to the entity's far end, then moves rapidly at that X back to
                    ' the start Y.
                    If IsLastEnt And FinThrough Then
                        XY.Add(GetOtherEdge(Eo, CopyPt)) '終点
                        CMD.Add(EntCmd)
                        XY.Add(CreatePosXY(GetAftXY(XY).X, Y))
                        CMD.Add("0")
                    Else
                        XY.Add(EoCL(0).ShiftPnt(-Mgn, 0))
                        CMD.Add(IIf(Eo.L_Width >= 0, "1", "0"))
                    End If
                ElseIf EoCL.Count = 1 And Chk2Rng = False And ChkO2Rng = True Then '1個でそのあとのもう一方はしきい値内
                    XY.Add(EoCL(0).ShiftPnt(-Mgn, 0))
                    CMD.Add(0)
                    XY.Add(EoCL(0)) '交点
                    CMD.Add(IIf(Eo.L_Width >= 0, "1", "0"))
                ElseIf EoCL.Count = 2 And Chk2Rng = True Then '2個でその前の点がしきい値内
                    XY.Add(EoCL(0)) '交点1
                    CMD.Add(EntCmd)
                    XY.Add(EoCL(0).ShiftPnt(-Mgn, 0))
                    CMD.Add("1")
                    XY.Add(EoCL(1).ShiftPnt(-Mgn, 0))
                    CMD.Add(0)
                    XY.Add(EoCL(1)) '交点2
                    CMD.Add("1")
                ElseIf EoCL.Count = 2 And Chk2Rng = False Then '2個でその前の点がしきい値内ではない
                    XY.Add(EoCL(0).ShiftPnt(-Mgn, 0))
                    CMD.Add(0)
                    XY.Add(EoCL(0)) '交点1
                    CMD.Add("1")
                    XY.Add(EoCL(1)) '交点2
                    CMD.Add(EntCmd)
                    If IsLastEnt And FinThrough Then
                        XY.Add(GetOtherEdge(Eo, CopyPt)) '終点
                        CMD.Add(EntCmd)
                        XY.Add(CreatePosXY(GetAftXY(XY).X, Y))
                        CMD.Add("0")
                    Else
                        XY.Add(EoCL(1).ShiftPnt(-Mgn, 0))
                        CMD.Add(1)
                    End If
                End If
                ' Advances to the far end. It is added only when inside, so stretches outside are
                ' replaced by the retract moves above.
                CopyPt = GetOtherEdge(Eo, CopyPt) 'エンティティの点のうち始点に近い方
                If CopyPt.X > thMax - ErrRng Then
                    XY.Add(CopyPt)
                    CMD.Add(EntCmd)
                End If
            Next
            ' A pass with no feed "1" and no arc command cuts nothing, so it is treated as having
            ' no threshold data.
            If CMD.IndexOf("1") = -1 And CMD.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then ChkStData = True
            ' Stops once a pass cuts nothing and its shifted start lies beyond the threshold;
            ' passes that cut nothing but still start inside continue.
            If ChkStData And NextX < thMax - ErrRng Then Exit Do
            ' A pass ending at a Y other than its start gets an Mgn step if it ends past the
            ' threshold, then a rapid move to the retract X at that Y.
            If GetAftXY(XY).Y <> Y Then
                If GetAftXY(XY).X > thMax + ErrRng Then
                    XY.Add(GetAftXY(XY).ShiftPnt(-Mgn, 0))
                    CMD.Add("1")
                End If
                XY.Add(CreatePosXY(thMax - Mgn, GetAftXY(XY).Y))
                CMD.Add("0")
            End If
            AllXY.Add(XY)
            AllCMD.Add(CMD)
            ly += 1
            ' Hard cap: at most 301 passes are kept when the stop condition is never met.
            If ly > 300 Then Exit Do
        Loop
        ' Reversal puts the most shifted pass first, so the route works back toward the unshifted
        ' contour.
        AllXY.Reverse()
        AllCMD.Reverse()

        ' Each pass start is always kept and tagged with the section break. Later points
        ' coinciding with the last kept point are dropped together with their command, so the
        ' three lists stay the same length.
        Dim NewXY As New List(Of Point2D)
        Dim NewMem As New List(Of String)
        Dim NewExt As New List(Of String)
        For lv As Integer = 0 To AllXY.Count - 1
            Dim XY As List(Of Point2D) = AllXY(lv)
            Dim CMD As List(Of String) = AllCMD(lv)
            For i As Integer = 0 To XY.Count - 1
                If i = 0 Then
                    NewXY.Add(XY(i))
                    NewMem.Add(CMD(i))
                    NewExt.Add("(----SectionBreak----)")
                Else
                    If IsOnPoint(GetAftXY(NewXY), XY(i)) = False Then
                        NewXY.Add(XY(i))
                        NewMem.Add(CMD(i))
                        NewExt.Add("")
                    End If
                End If
            Next
        Next
        SetRouteData(NewXY, NewMem, NewExt)
    End Sub

    '切り残し加工左
    Private Sub 左ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        Dim ChkDpthApp As Boolean = MsgBox("深さアプローチで切削を行いますか？", vbYesNo, "谷・崖確認") = vbYes
        Dim FinThrough As Boolean = MsgBox("切上がりを行いますか？", vbYesNo, "切上がり確認") = vbYes
        Dim AllEnt As List(Of EntDraw) = GetEntFromPickPnt()

        ' Mirror of the right handler: the default is the largest entity X, inside means X < thMax
        ' + ErrRng, passes shift by +ly*PitchX, and retracts use +Mgn.
        Dim thMax As Double = Val(NumInput(Geom.KeyAbsArray()(0) & "軸しきい値を設定してください(ワーク境界面)", NcdPosX(GetMaxX(AllEnt)), 1))
        thMax *= 1 / Geom.AxisRngArr()(0)
        thMax += GetOffSet()(0)

        Dim Mgn As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))

        Dim NewPickEnt As New List(Of EntDraw)
        For i As Integer = 1 To UBound(PickPnt.ToArray)
            Dim comp() As String = Split(PathCode(i), vbTab)
            Dim usecomp As String = comp(PathCodeSelect(i))
            NewPickEnt.Add(CreateEnt(PickPnt(i - 1), PickPnt(i), usecomp))
        Next
        Dim th As EntDraw = XY_Line(thMax, GetMaxY(NewPickEnt), thMax, GetMinY(NewPickEnt))

        Dim Y As Double = PickPnt(0).Y

        Dim PitchX As Single = Math.Abs(Val(NumInput("Input Pitch", "1", 1)))
        If PitchX = 0 Then Exit Sub
        Dim AllXY As New List(Of List(Of Point2D))
        Dim AllCMD As New List(Of List(Of String))

        Dim ly As Integer = 0
        Do
            Dim XY As New List(Of Point2D)
            Dim CMD As New List(Of String)

            ' Pitch 0.5 on pass 3 shifts the contour by +1.5.
            Dim shiftX As Single = (ly * PitchX)
            Dim shiftY As Single = 0

            Dim CopyPt As Point2D = PickPnt(0).ShiftPnt(shiftX, shiftY)
            Dim NextX As Double = PickPnt(0).X + shiftX

            Dim CopyEnt As List(Of EntDraw) = DiffEntList(AllEnt, shiftX, shiftY)

            Dim ChkStData As Boolean = True
            XY.Add(CreatePosXY(thMax + Mgn, Y))
            CMD.Add("0") 'Rapid
            If CopyPt.X < thMax + ErrRng Then 'スタート点がしきい値内ならば
                XY.Add(CopyPt)
                CMD.Add(IIf(ChkDpthApp, "1", "0"))
            End If

            For Each Eo As EntDraw In CopyEnt
                Dim EoCL As List(Of Point2D) = EntCrossByEnt(Eo, th, False) '図形　交点算出
                If EoCL Is Nothing Then EoCL = New List(Of Point2D)
                If EoCL.Count Then ChkStData = False
                EoCL = SortArcOnPnt(Eo, EoCL, CopyPt) '交点を開始と終了点に対する角度でソート

                Dim EntCmd As String = IIf(Eo.L_Width <> -1, "1", "0")
                If Eo.EntType = "ARC" Then EntCmd = IIf(IsOnPoint(Eo.PosEnd, CopyPt), "2,R" & Eo.Radius, "3,R" & Eo.Radius)

                Dim Chk2Rng As Boolean = (CopyPt.X < thMax + ErrRng) '前点がしきい値と同じかそれ以内
                Dim ChkO2Rng As Boolean = (GetOtherEdge(Eo, CopyPt).X < thMax + ErrRng) 'もう一方の点がしきい値と同じかそれ以内
                Dim IsLastEnt As Boolean = CopyEnt.IndexOf(Eo) = CopyEnt.Count - 1 '最後のエンティティ
                If EoCL.Count = 1 And Chk2Rng = True And ChkO2Rng = False Then '1個でその前の点がしきい値内
                    XY.Add(EoCL(0)) '交点
                    CMD.Add(EntCmd)
                    If IsLastEnt And FinThrough Then
                        XY.Add(GetOtherEdge(Eo, CopyPt)) '終点
                        CMD.Add(EntCmd)
                        XY.Add(CreatePosXY(GetAftXY(XY).X, Y))
                        CMD.Add("0")
                    Else
                        XY.Add(EoCL(0).ShiftPnt(Mgn, 0))
                        CMD.Add(IIf(Eo.L_Width >= 0, "1", "0"))
                    End If
                ElseIf EoCL.Count = 1 And Chk2Rng = False And ChkO2Rng = True Then '1個でそのあとのもう一方はしきい値内
                    XY.Add(EoCL(0).ShiftPnt(Mgn, 0))
                    CMD.Add(0)
                    XY.Add(EoCL(0)) '交点
                    CMD.Add(IIf(Eo.L_Width >= 0, "1", "0"))
                ElseIf EoCL.Count = 2 And Chk2Rng = True Then '2個でその前の点がしきい値内
                    XY.Add(EoCL(0)) '交点1
                    CMD.Add(EntCmd)
                    XY.Add(EoCL(0).ShiftPnt(Mgn, 0))
                    CMD.Add("1")
                    XY.Add(EoCL(1).ShiftPnt(Mgn, 0))
                    CMD.Add(0)
                    XY.Add(EoCL(1)) '交点2
                    CMD.Add("1")
                ElseIf EoCL.Count = 2 And Chk2Rng = False Then '2個でその前の点がしきい値内ではない
                    XY.Add(EoCL(0).ShiftPnt(Mgn, 0))
                    CMD.Add(0)
                    XY.Add(EoCL(0)) '交点1
                    CMD.Add("1")
                    XY.Add(EoCL(1)) '交点2
                    CMD.Add(EntCmd)
                    If IsLastEnt And FinThrough Then
                        XY.Add(GetOtherEdge(Eo, CopyPt)) '終点
                        CMD.Add(EntCmd)
                        XY.Add(CreatePosXY(GetAftXY(XY).X, Y))
                        CMD.Add("0")
                    Else
                        XY.Add(EoCL(1).ShiftPnt(Mgn, 0))
                        CMD.Add("1")
                    End If
                End If
                CopyPt = GetOtherEdge(Eo, CopyPt) 'エンティティの点のうち始点に近い方
                If CopyPt.X < thMax + ErrRng Then
                    XY.Add(CopyPt)
                    CMD.Add(EntCmd)
                End If
            Next
            If CMD.IndexOf("1") = -1 And CMD.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then ChkStData = True
            ' Stops when nothing was cut and the shifted start has passed the threshold toward
            ' larger X.
            If ChkStData And NextX > thMax + ErrRng Then Exit Do
            If GetAftXY(XY).Y <> Y Then
                If GetAftXY(XY).X < thMax - ErrRng Then
                    XY.Add(GetAftXY(XY).ShiftPnt(Mgn, 0))
                    CMD.Add("1")
                End If
                XY.Add(CreatePosXY(thMax + Mgn, GetAftXY(XY).Y))
                CMD.Add("0")
            End If
            AllXY.Add(XY)
            AllCMD.Add(CMD)
            ly += 1
            If ly > 300 Then Exit Do
        Loop
        AllXY.Reverse()
        AllCMD.Reverse()

        Dim NewXY As New List(Of Point2D)
        Dim NewMem As New List(Of String)
        Dim NewExt As New List(Of String)
        For lv As Integer = 0 To AllXY.Count - 1
            Dim XY As List(Of Point2D) = AllXY(lv)
            Dim CMD As List(Of String) = AllCMD(lv)
            For i As Integer = 0 To XY.Count - 1
                If i = 0 Then
                    NewXY.Add(XY(i))
                    NewMem.Add(CMD(i))
                    NewExt.Add("(----SectionBreak----)")
                Else
                    If IsOnPoint(GetAftXY(NewXY), XY(i)) = False Then
                        NewXY.Add(XY(i))
                        NewMem.Add(CMD(i))
                        NewExt.Add("")
                    End If
                End If
            Next
        Next
        SetRouteData(NewXY, NewMem, NewExt)
    End Sub

    Private Sub 旋回移動ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 旋回移動ToolStripMenuItem.Click
        PntList.ActSpin()
    End Sub

    '回転複写
    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        ' The config key "TurningDirection" defaults to "CW" and is compared case-insensitively.
        ' Clockwise entries are negated, so 30 becomes -30.
        Dim bCCW As Boolean = UCase(GetCnf("TurningDirection", "CW")) = "CCW"

        Dim MsgStr As String = "一回あたりの回転角度指定(時計回り)"
        If bCCW Then MsgStr = "一回あたりの回転角度指定(反時計回り)"
        Dim SpAngle As Double = Val(NumInput(MsgStr, "0", 1))
        If SpAngle = 0 Then Exit Sub
        If bCCW = False Then SpAngle *= -1
        ' Zero exits; a negative count leaves the copy loop with no iterations.
        Dim Repeats As Integer = Val(NumInput("複写回数を指定してください", "1", 1))
        If Repeats = 0 Then Exit Sub

        Dim StrH As String = Geom.KeyAbsArray()(0)
        Dim StrV As String = Geom.KeyAbsArray()(1)
        Dim cX As Double = Val(NumInput(StrH & "軸中心", "0", 1))
        Dim cY As Double = Val(NumInput(StrV & "軸中心", "0", 1))
        Dim MsgSt As New List(Of String)
        MsgSt.Add(IIf(bCCW, "反時計回り", "時計回り"))
        MsgSt.Add("角度=" & NumNC(Math.Abs(SpAngle)) & "゜")
        MsgSt.Add("回転中心座標 " & StrH & NumNC(cX) & " " & StrV & NumNC(cY))
        MsgSt.Add("複写回数=" & Repeats)
        ' Cancelling the summary leaves all data untouched, since SetOld and every modification
        ' come after it.
        If MsgBox(Join(MsgSt.ToArray, vbCrLf), MsgBoxStyle.OkCancel, "確認") = vbCancel Then Exit Sub

        '選択されているエンティティを変形しコピーしていく
        SetOld()

        '現在のデータをバックアップ
        Dim BkPickPnt() As Point2D = PickPnt.ToArray
        ' These snapshots are taken before the loop, so each repeat copies the original selection
        ' and not copies appended by earlier repeats.
        Dim BkIncH() As Boolean = IncH.ToArray
        Dim BkIncV() As Boolean = IncV.ToArray
        Dim BkMem() As String = PathCode.ToArray
        Dim BkMemSl() As Integer = PathCodeSelect.ToArray
        Dim BkExt() As String = ExtPathCode.ToArray

        '中心座標を相対に
        Dim cXY As New Point2D
        ' The center is entered in NC coordinates and converted into the same internal space as
        ' PickPnt.
        cXY.SetXY(PicPosX(cX), PicPosY(cY))
        For i As Integer = 1 To Repeats
            ' Makes the current last block end with the section-break marker, joined with a space
            ' when the entry already has text, so each copy starts a new section.
            If ExtPathCode(ExtPathCode.Count - 1).IndexOf("(----SectionBreak----)") = -1 Then
                If ExtPathCode(ExtPathCode.Count - 1) <> "" Then ExtPathCode(ExtPathCode.Count - 1) &= " "
                ExtPathCode(ExtPathCode.Count - 1) &= "(----SectionBreak----)"
            End If

            ' Copy i uses the cumulative angle i*SpAngle, e.g. 30 degrees with 3 repeats gives 30,
            ' 60 and 90.
            Dim CopyAngle As Double = ToRadian(i * SpAngle)
            For Each PntXY As Point2D In BkPickPnt
                ' Each point is rotated about cXY by translating it to the origin, rotating, and
                ' translating back.
                Dim pt As Point2D = CreatePosXY(PntXY.X - cXY.X, PntXY.Y - cXY.Y)
                PickPnt.Add(SpinXY(pt, CopyAngle).ShiftPnt(cXY.X, cXY.Y))
            Next
            For Each PntPathCode As String In BkMem
                Dim spPntPathCode() As String = Split(PntPathCode, vbTab)
                For j As Integer = 0 To UBound(spPntPathCode)
                    Dim spCode() As String = Split(spPntPathCode(j), ",")
                    Dim icmd As Integer = Val(Trim(spCode(0)))
                    ' Only codes 2 and 3 have their H and V fields rotated; all other components
                    ' are copied unchanged.
                    If icmd = 2 Or icmd = 3 Then
                        ' H adds 1 and V adds 2, so 3 means exactly one of each was found. With
                        ' only one present, the component keeps its original text.
                        Dim cntH As Integer = 0
                        Dim posXY As New Point2D
                        For k As Integer = 1 To UBound(spCode)
                            Dim Def() As String = Split(SplitTrailingNumber(spCode(k), " "), " ")
                            Select Case Def(0)
                                Case "H"
                                    posXY.X = Val(Def(1))
                                    cntH += 1
                                Case "V"
                                    posXY.Y = Val(Def(1))
                                    cntH += 2
                            End Select
                        Next
                        If cntH = 3 Then
                            ' The H/V pair is rotated about the origin with no center translation,
                            ' unlike the points.
                            posXY = SpinXY(posXY, CopyAngle)
                            For k As Integer = 1 To UBound(spCode)
                                Dim Def() As String = Split(SplitTrailingNumber(spCode(k), " "), " ")
                                Select Case Def(0)
                                    Case "H"
                                        ' Only the H and V fields are rebuilt, as the letter
                                        ' followed by the rotated value in default number
                                        ' formatting; the other fields keep their text.
                                        spCode(k) = "H" & posXY.X
                                    Case "V"
                                        spCode(k) = "V" & posXY.Y
                                End Select
                            Next
                            spPntPathCode(j) = Join(spCode, ",")
                        End If
                    End If
                Next
                PathCode.Add(Join(spPntPathCode, vbTab))
            Next
            ' Flags, selections and extras are appended unchanged in the same order as the points
            ' and codes, keeping all six lists aligned by index.
            IncH.AddRange(BkIncH.ToList)
            IncV.AddRange(BkIncV.ToList)
            PathCodeSelect.AddRange(BkMemSl.ToList)
            ExtPathCode.AddRange(BkExt.ToList)
        Next

        RefreshOutPut()

        ' After the refresh, the caret is placed at the end of the list text before IndexChange is
        ' called.
        Dim RPos As Integer = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionStart = RPos
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()

    End Sub

    '回転複写 逆方向
    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        ' The reverse-direction copy is handled entirely by PntList.ActInvSpinCopy.
        PntList.ActInvSpinCopy()
    End Sub

    '回転複写の説明
    Private Sub 説明ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 説明ToolStripMenuItem1.Click
        MsgBox(My.Resources.SetumeiSpinCopy)
    End Sub

End Class
