' Provides three menu actions that rebuild the picked point path and its parallel lists (PickPnt,
' IncH, IncV, PathCode, PathCodeSelect, ExtPathCode). The slide-copy action repeats the whole path
' at offsets that shrink step by step toward zero, and replaces the lists with the joined copies.
' The two layering actions turn the picked profile into entities and shift them by a fixed pitch,
' slice after slice, downward or upward. Each slice is clipped against a horizontal threshold line
' and given retract moves. The slices go to SetRouteData deepest first, with a section-break
' marker at each slice start. Every action asks for its parameters through NumInput and MsgBox
' before building anything.
Partial Public Class EditForm
    Inherits Form

    ''' <summary>
    ''' Builds a new path from repeated copies of the picked path. The t_ arrays snapshot the
    ''' current lists and the n_ lists collect the copies, so the fields stay unchanged until every
    ''' copy is built.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        If (PickPnt Is Nothing) Then Exit Sub
        If (PickPnt.Count = 0) Then Exit Sub
        Dim t_PickPnt() As Point2D = PickPnt.ToArray
        Dim n_PickPnt As New List(Of Point2D)

        Dim t_IncH() As Boolean = IncH.ToArray
        Dim n_IncH As New List(Of Boolean)
        Dim t_IncV() As Boolean = IncV.ToArray
        Dim n_IncV As New List(Of Boolean)

        Dim t_PathCode() As String = PathCode.ToArray
        Dim n_PathCode As New List(Of String)

        Dim t_PathCodeSelect() As Integer = PathCodeSelect.ToArray
        Dim n_PathCodeSelect As New List(Of Integer)
        Dim t_ExtPathCode() As String = ExtPathCode.ToArray
        Dim n_ExtPathCode As New List(Of String)

        Dim D_Move As Double = 0
        Dim R_Move As Double = 0
        ' Geom.Order only changes the order of the two prompts. The entry for KeyAbsArray(0)
        ' always goes to D_Move, which moves X, and the other always goes to R_Move, which moves
        ' Y.
        If Geom.Order Then
            D_Move = Val(NumInput(Geom.KeyAbsArray(0) & "軸の変位量(全体)", "0", 1))
            R_Move = Val(NumInput(Geom.KeyAbsArray(1) & "軸の変位量(全体)", "0", 1))
        Else
            R_Move = Val(NumInput(Geom.KeyAbsArray(1) & "軸の変位量(全体)", "0", 1))
            D_Move = Val(NumInput(Geom.KeyAbsArray(0) & "軸の変位量(全体)", "0", 1))
        End If
        ' The entered amounts are divided into internal units before use; SlideStep is not divided.
        D_Move /= Geom.AxisRngArr(0)
        R_Move /= Geom.AxisRngArr(1)
        ' A zero total offset leaves nothing to slide, so the command ends before it asks for the
        ' step.
        If D_Move = 0 And R_Move = 0 Then Exit Sub
        Dim SlideStep As Double = Val(NumInput("スライド量(一回の)", "0", 1))
        If (SlideStep = 0) Then Exit Sub
        ' A negative step is taken as its size, because the loop below always moves the offset
        ' toward zero.
        SlideStep = Math.Abs(SlideStep)

        Dim B_Kugiri As Boolean = MsgBox("区切りを挿入しますか？", vbYesNo + vbDefaultButton2, "確認") = vbYes


        Do
            Dim B_PickPnt As New List(Of Point2D)
            For i = 0 To UBound(t_PickPnt)
                Dim N_P As New Point2D
                ' Each copy is the picked path minus the current offset. The parallel lists are
                ' appended unchanged, so their indices stay aligned with the new points.
                N_P.X = t_PickPnt(i).X - D_Move
                N_P.Y = t_PickPnt(i).Y - R_Move
                B_PickPnt.Add(N_P)
            Next
            n_PickPnt.AddRange(B_PickPnt.ToArray.ToList)
            n_IncH.AddRange(t_IncH.ToList)
            n_IncV.AddRange(t_IncV.ToList)
            n_PathCode.AddRange(t_PathCode.ToList)
            n_PathCodeSelect.AddRange(t_PathCodeSelect.ToList)
            n_ExtPathCode.AddRange(t_ExtPathCode.ToList)

            ' The loop exits only after the zero-offset copy is added, so the last copy always
            ' sits at the picked position. The offset shrinks by SlideStep along its own direction
            ' each pass. Example: offset 10,0 and step 3 give copies shifted by 10, 7, 4, 1 and 0.
            If D_Move = 0 And R_Move = 0 Then Exit Do
            Dim d_dst As Double = (D_Move ^ 2 + R_Move ^ 2) ^ 0.5

            ' When the remaining distance is within ErrRng of one step, the offset snaps to zero
            ' instead of passing it. This guarantees that the next pass adds the final copy and
            ' leaves the loop.
            If d_dst - SlideStep <= ErrRng Then
                D_Move = 0 : R_Move = 0
            Else
                D_Move = D_Move - (D_Move / d_dst) * SlideStep
                R_Move = R_Move - (R_Move / d_dst) * SlideStep
            End If

            ' The marker goes on the last entry of the copy just added, and only if that entry
            ' does not already hold it. The final zero-offset copy never gets one, because the
            ' loop exits before this point.
            If B_Kugiri Then
                Dim i = n_ExtPathCode.Count - 1
                If n_ExtPathCode(i).IndexOf("(----SectionBreak----)") = -1 Then
                    If n_ExtPathCode(i) <> "" Then n_ExtPathCode(i) &= " "
                    n_ExtPathCode(i) &= "(----SectionBreak----)"
                End If
            End If
        Loop
        ' SetOld runs while the fields still hold the original path, before the new lists replace
        ' them.
        SetOld()
        PickPnt = n_PickPnt
        IncH = n_IncH
        IncV = n_IncV
        PathCode = n_PathCode
        PathCodeSelect = n_PathCodeSelect
        ExtPathCode = n_ExtPathCode

        RefreshOutPut()
        ' After the output is refreshed, the caret in PntList's text box is moved to the end of
        ' the text with no selection, and then IndexChange is called.
        Dim pos = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionStart = pos
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()
    End Sub

    Private Sub 説明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 説明ToolStripMenuItem.Click
        MsgBox(My.Resources.SetumeiSlideCopy)
    End Sub

    ''' <summary>
    ''' Builds a layered path that cuts the picked profile in slices, each shifted down by one more
    ''' pitch than the last, and clipped at a horizontal threshold line. B_Search sets the code of
    ''' the slice's start point, and B_Agari lets the last entity be followed past the line.
    ''' </summary>
    Private Sub 上ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 上ToolStripMenuItem.Click
        If (PickPnt Is Nothing) Then Exit Sub
        If (PickPnt.Count = 0) Then Exit Sub
        Dim B_Search As Boolean = MsgBox("深さアプローチで切削を行いますか？", MsgBoxStyle.YesNo, "谷・崖確認") = vbYes
        Dim B_Agari As Boolean = MsgBox("切上がりを行いますか？", MsgBoxStyle.YesNo, "切上がり確認") = vbYes
        Dim b_EntList As List(Of EntDraw) = GetEntFromPickPnt()
        ' The default threshold is NcdPosY of the lowest Y among the picked entities. The entered
        ' value is scaled by 1/AxisRngArr(1) and shifted by GetOffSet(1) to match the entity
        ' coordinates, while the margin and pitch are used as entered.
        Dim d_LmtY As Double = Val(NumInput(Geom.KeyAbsArray(1) & "軸しきい値を設定してください(ワーク境界面)", NcdPosY(GetMinY(b_EntList)), 1))
        d_LmtY *= 1 / Geom.AxisRngArr(1)
        d_LmtY += GetOffSet(1)
        Dim d_R_Taihi As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))

        Dim tEnts As New List(Of EntDraw)
        ' Entities are built from consecutive picked points, using the path code chosen by
        ' PathCodeSelect. Here they serve only to size the threshold line.
        For i = 1 To UBound(PickPnt.ToArray)
            Dim pcode As String = Split(PathCode(i), vbTab)(PathCodeSelect(i))
            tEnts.Add(CreateEnt(PickPnt(i - 1), PickPnt(i), pcode))
        Next

        ' Slices move only in Y, so a line spanning the X range of the unshifted path stays wide
        ' enough for every slice.
        Dim b_xline As EntDraw = XY_Line(GetMinX(tEnts), d_LmtY, GetMaxX(tEnts), d_LmtY)
        Dim d_X_Home As Double = PickPnt(0).X

        Dim d_Pitch As Single = Math.Abs(Val(NumInput("Input Vc-Pitch", "1", 1)))
        If d_Pitch = 0 Then Exit Sub
        Dim m_BaseArray As New List(Of List(Of Point2D))
        Dim m_BasePntCode As New List(Of List(Of String))
        ' There are at most 301 slices, and slice S_Cnt is the profile shifted by S_Cnt times the
        ' pitch. For example, pitch 2 gives offsets 0, -2, -4 and so on.
        For S_Cnt = 0 To 300
            Dim m_Slice As New List(Of Point2D)
            Dim m_PntCode As New List(Of String)
            Dim d_Start_X As Single = 0
            Dim d_Start_Y As Single = -(S_Cnt * d_Pitch)
            Dim L_S_XY As Point2D = PickPnt(0)
            Dim s_xy As Point2D = L_S_XY.ShiftPnt(d_Start_X, d_Start_Y)
            Dim d_W_Y As Double = PickPnt(0).Y + d_Start_Y
            Dim b_Diff As List(Of EntDraw) = DiffEntList(b_EntList, d_Start_X, d_Start_Y)
            Dim b_End As Boolean = True
            ' Every slice starts at the home X on the retract level d_LmtY - d_R_Taihi with code
            ' "0". The shifted start point follows only if it lies above the line, within ErrRng.
            m_Slice.Add(CreatePosXY(d_X_Home, d_LmtY - d_R_Taihi))
            m_PntCode.Add("0")
            If s_xy.Y > d_LmtY - ErrRng Then
                m_Slice.Add(s_xy)
                m_PntCode.Add(IIf(B_Search, "1", "0"))
            End If
            For Each b As EntDraw In b_Diff
                ' A Nothing result counts as no crossings. Any crossing in the slice clears b_End.
                Dim cp As List(Of Point2D) = EntCrossByEnt(b, b_xline, False)
                If cp Is Nothing Then cp = New List(Of Point2D)
                If cp.Count <> 0 Then b_End = False
                ' Two or more arc crossings are passed to SortArcOnPnt together with the current
                ' point, and the four cases below take the result's first entry as cp(0).
                If b.EntType = "ARC" And cp.Count >= 2 Then
                    cp = SortArcOnPnt(b, cp, s_xy)
                End If
                Dim pcstr As String = "0"
                ' A line gets "1" unless its L_Width is -1. An arc gets "2,R" or "3,R" plus its
                ' radius, chosen by whether its PosEnd coincides with the current point, that is,
                ' by the direction in which it is walked.
                If b.EntType = "LINE" Then pcstr = IIf(b.L_Width <> -1, "1", "0")
                If b.EntType = "ARC" Then pcstr = IIf(IsOnPoint(b.PosEnd, s_xy), "2,R" & b.Radius, "3,R" & b.Radius)
                ' Chk_S and Chk_E tell whether the entity's current end and far end lie above the
                ' line. Together with the crossing count they pick one of the four cases below; an
                ' entity that matches none of them adds only its far end.
                Dim Chk_S As Boolean = s_xy.Y > d_LmtY - ErrRng
                Dim Chk_E As Boolean = GetOtherEdge(b, s_xy).Y > d_LmtY - ErrRng
                Dim IsLastEnt As Boolean = b_Diff.IndexOf(b) = b_Diff.Count - 1

                If cp.Count = 1 And Chk_S And Not Chk_E Then
                    ''         /  \  /
                    ''--------/----\/-------
                    ''       /      /
                    m_Slice.Add(cp(0))
                    m_PntCode.Add(pcstr)
                    ' With B_Agari set on the last entity, the path follows that entity to its far
                    ' end and then returns to the home X at that height. Otherwise it retracts
                    ' from the crossing by the margin.
                    If IsLastEnt And B_Agari Then
                        'End Cut
                        m_Slice.Add(GetOtherEdge(b, s_xy))
                        m_PntCode.Add(pcstr)
                        m_Slice.Add(CreatePosXY(d_X_Home, GetAftXY(m_Slice).Y))
                        m_PntCode.Add("0")
                    Else
                        m_Slice.Add(cp(0).ShiftPnt(0, -d_R_Taihi))
                        m_PntCode.Add(IIf(b.L_Width >= 0, "1", "0"))
                    End If
                ElseIf cp.Count = 1 And Not Chk_S And Chk_E Then
                    ''                 /
                    ''--------         /
                    ''         \  /
                    ''          \/
                    m_Slice.Add(cp(0).ShiftPnt(0, -d_R_Taihi))
                    ' The Integer 0 is stored in the string list as "0".
                    m_PntCode.Add(0)
                    m_Slice.Add(cp(0))
                    m_PntCode.Add(IIf(b.L_Width >= 0, "1", "0"))
                ElseIf cp.Count = 2 And Chk_S Then
                    ''      \  /
                    ''-------\/-------
                    ''        \      /
                    ''         \    /
                    ''          \  /
                    ''           \/
                    m_Slice.Add(cp(0))
                    m_PntCode.Add(pcstr)
                    m_Slice.Add(cp(0).ShiftPnt(0, -d_R_Taihi))
                    m_PntCode.Add("1")
                    m_Slice.Add(cp(1).ShiftPnt(0, -d_R_Taihi))
                    m_PntCode.Add(0)
                    m_Slice.Add(cp(1))
                    m_PntCode.Add("1")
                ElseIf cp.Count = 2 And Not Chk_S Then
                    ''      /
                    ''----- /            /
                    ''       \  /       /
                    ''        \/-------/--------
                    m_Slice.Add(cp(0).ShiftPnt(0, -d_R_Taihi))
                    m_PntCode.Add(0)
                    m_Slice.Add(cp(0))
                    m_PntCode.Add("1")
                    m_Slice.Add(cp(1))
                    m_PntCode.Add(pcstr)
                    If IsLastEnt And B_Agari Then
                        'End Cut
                        m_Slice.Add(GetOtherEdge(b, s_xy))
                        m_PntCode.Add(pcstr)
                        m_Slice.Add(CreatePosXY(d_X_Home, GetAftXY(m_Slice).Y))
                        m_PntCode.Add("0")
                    Else
                        m_Slice.Add(cp(1).ShiftPnt(0, -d_R_Taihi))
                        m_PntCode.Add("1")
                    End If
                End If
                ' The walk moves on to the entity's far end, which becomes the start for the next
                ' entity. That point is kept only when it lies above the line.
                s_xy = GetOtherEdge(b, s_xy)
                If s_xy.Y > d_LmtY - ErrRng Then
                    m_Slice.Add(s_xy)
                    m_PntCode.Add(pcstr)
                End If
            Next
            ' The Integer argument is converted to a string, so a feed counts when exactly "1"; an
            ' arc counts by its leading 2 or 3. A slice holding none of them is treated as having
            ' no cut, even if the line was crossed.
            If m_PntCode.IndexOf(1) = -1 And m_PntCode.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then b_End = True
            'No Need To Clean Up
            If b_End And d_W_Y < d_LmtY - ErrRng Then
                Exit For
            End If

            ' A slice that does not end at the home X retracts before the next slice. It first
            ' drops by the margin if it is still above the line, then goes to the retract level at
            ' the same X with code "0".
            If GetAftXY(m_Slice).X <> d_X_Home Then
                If GetAftXY(m_Slice).Y > d_LmtY - ErrRng Then
                    m_Slice.Add(GetAftXY(m_Slice).ShiftPnt(0, -d_R_Taihi))
                    m_PntCode.Add("1")
                End If
                m_Slice.Add(CreatePosXY(GetAftXY(m_Slice).X, d_LmtY - d_R_Taihi))
                m_PntCode.Add("0")
            End If
            m_BaseArray.Add(m_Slice)
            m_BasePntCode.Add(m_PntCode)
        Next
        ' Reversing puts the deepest slice first and the unshifted slice last.
        m_BaseArray.Reverse()
        m_BasePntCode.Reverse()
        Dim m_ResultXY As New List(Of Point2D)
        Dim m_ResultStrOpe As New List(Of String)
        Dim m_ResultDigStr As New List(Of String)
        For m = 0 To m_BaseArray.Count - 1
            Dim tmp_XY = m_BaseArray(m)
            Dim tmp_ope = m_BasePntCode(m)
            For n = 0 To tmp_XY.Count - 1
                ' The first point of each slice carries the section-break marker in the third
                ' list. Later points that IsOnPoint matches with the previous result point are
                ' dropped along with their codes, which keeps the three lists aligned.
                If n = 0 Then
                    m_ResultXY.Add(tmp_XY(n))
                    m_ResultStrOpe.Add(tmp_ope(n))
                    m_ResultDigStr.Add("(----SectionBreak----)")
                Else
                    If IsOnPoint(GetAftXY(m_ResultXY), tmp_XY(n)) = False Then
                        m_ResultXY.Add(tmp_XY(n))
                        m_ResultStrOpe.Add(tmp_ope(n))
                        m_ResultDigStr.Add("")
                    End If
                End If
            Next
        Next
        SetRouteData(m_ResultXY, m_ResultStrOpe, m_ResultDigStr)
    End Sub
    ''' <summary>
    ''' Mirrors the previous handler for cutting from below. Slices shift upward by the pitch, the
    ''' default threshold comes from the highest Y, points count when they lie below the line, and
    ''' retract moves go up by d_R_Taihi.
    ''' </summary>
    Private Sub 下ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 下ToolStripMenuItem.Click
        If (PickPnt Is Nothing) Then Exit Sub
        If (PickPnt.Count = 0) Then Exit Sub
        Dim B_Search As Boolean = MsgBox("深さアプローチで切削を行いますか？", MsgBoxStyle.YesNo, "谷・崖確認") = vbYes
        Dim B_Agari As Boolean = MsgBox("切上がりを行いますか？", MsgBoxStyle.YesNo, "切上がり確認") = vbYes
        Dim b_EntList As List(Of EntDraw) = GetEntFromPickPnt()

        Dim d_LmtY As Double = Val(NumInput(Geom.KeyAbsArray(1) & "軸しきい値を設定してください(ワーク境界面)", NcdPosY(GetMaxY(b_EntList)), 1))
        d_LmtY *= 1 / Geom.AxisRngArr(1)
        d_LmtY += GetOffSet(1)
        Dim d_R_Taihi As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))

        Dim tEnts As New List(Of EntDraw)
        For i = 1 To UBound(PickPnt.ToArray)
            Dim pcode As String = Split(PathCode(i), vbTab)(PathCodeSelect(i))
            tEnts.Add(CreateEnt(PickPnt(i - 1), PickPnt(i), pcode))
        Next
        Dim b_xline As EntDraw = XY_Line(GetMinX(tEnts), d_LmtY, GetMaxX(tEnts), d_LmtY)
        Dim d_X_Home As Double = PickPnt(0).X

        Dim d_Pitch As Single = Math.Abs(Val(NumInput("Input Vc-Pitch", "1", 1)))
        If d_Pitch = 0 Then Exit Sub
        Dim m_BaseArray As New List(Of List(Of Point2D))
        Dim m_BasePntCode As New List(Of List(Of String))
        For S_Cnt = 0 To 300
            Dim m_Slice As New List(Of Point2D)
            Dim m_PntCode As New List(Of String)
            Dim d_Start_X As Single = 0
            ' The offsets grow upward; for example, pitch 1.5 gives 0, 1.5, 3 and so on.
            Dim d_Start_Y As Single = S_Cnt * d_Pitch
            Dim L_S_XY As Point2D = PickPnt(0)
            Dim s_xy As Point2D = L_S_XY.ShiftPnt(d_Start_X, d_Start_Y)
            Dim d_W_Y As Double = PickPnt(0).Y + d_Start_Y
            Dim b_Diff As List(Of EntDraw) = DiffEntList(b_EntList, d_Start_X, d_Start_Y)
            Dim b_End As Boolean = True
            ' Every slice starts at the home X on the retract level d_LmtY + d_R_Taihi. The
            ' shifted start point is added only when it lies below the line, within ErrRng.
            m_Slice.Add(CreatePosXY(d_X_Home, d_LmtY + d_R_Taihi))
            m_PntCode.Add("0")
            If s_xy.Y < d_LmtY + ErrRng Then
                m_Slice.Add(s_xy)
                m_PntCode.Add(IIf(B_Search, "1", "0"))
            End If
            For Each b As EntDraw In b_Diff
                Dim cp As List(Of Point2D) = EntCrossByEnt(b, b_xline, False)
                If cp Is Nothing Then cp = New List(Of Point2D)
                If cp.Count <> 0 Then b_End = False
                If b.EntType = "ARC" And cp.Count >= 2 Then
                    cp = SortArcOnPnt(b, cp, s_xy)
                End If
                Dim pcstr As String = "0"
                If b.EntType = "LINE" Then pcstr = IIf(b.L_Width <> -1, "1", "0")
                If b.EntType = "ARC" Then pcstr = IIf(IsOnPoint(b.PosEnd, s_xy), "2,R" & b.Radius, "3,R" & b.Radius)
                Dim Chk_S As Boolean = s_xy.Y < d_LmtY + ErrRng
                Dim Chk_E As Boolean = GetOtherEdge(b, s_xy).Y < d_LmtY + ErrRng
                Dim IsLastEnt As Boolean = b_Diff.IndexOf(b) = b_Diff.Count - 1
                ' These are the same four crossing cases as in the downward handler, with below
                ' and above swapped and the retract offsets taken upward.
                If cp.Count = 1 And Chk_S And Not Chk_E Then
                    m_Slice.Add(cp(0))
                    m_PntCode.Add(pcstr)
                    If IsLastEnt And B_Agari Then
                        'End Cut
                        m_Slice.Add(GetOtherEdge(b, s_xy))
                        m_PntCode.Add(pcstr)
                        m_Slice.Add(CreatePosXY(d_X_Home, GetAftXY(m_Slice).Y))
                        m_PntCode.Add("0")
                    Else
                        m_Slice.Add(cp(0).ShiftPnt(0, d_R_Taihi))
                        m_PntCode.Add(IIf(b.L_Width >= 0, "1", "0"))
                    End If
                ElseIf cp.Count = 1 And Not Chk_S And Chk_E Then
                    m_Slice.Add(cp(0).ShiftPnt(0, d_R_Taihi))
                    m_PntCode.Add(0)
                    m_Slice.Add(cp(0))
                    m_PntCode.Add(IIf(b.L_Width >= 0, "1", "0"))
                ElseIf cp.Count = 2 And Chk_S Then
                    m_Slice.Add(cp(0))
                    m_PntCode.Add(pcstr)
                    m_Slice.Add(cp(0).ShiftPnt(0, d_R_Taihi))
                    m_PntCode.Add("1")
                    m_Slice.Add(cp(1).ShiftPnt(0, d_R_Taihi))
                    m_PntCode.Add(0)
                    m_Slice.Add(cp(1))
                    m_PntCode.Add("1")
                ElseIf cp.Count = 2 And Not Chk_S Then
                    m_Slice.Add(cp(0).ShiftPnt(0, d_R_Taihi))
                    m_PntCode.Add(0)
                    m_Slice.Add(cp(0))
                    m_PntCode.Add("1")
                    m_Slice.Add(cp(1))
                    m_PntCode.Add(pcstr)
                    If IsLastEnt And B_Agari Then
                        'End Cut
                        m_Slice.Add(GetOtherEdge(b, s_xy))
                        m_PntCode.Add(pcstr)
                        m_Slice.Add(CreatePosXY(d_X_Home, GetAftXY(m_Slice).Y))
                        m_PntCode.Add("0")
                    Else
                        m_Slice.Add(cp(1).ShiftPnt(0, d_R_Taihi))
                        m_PntCode.Add("1")
                    End If
                End If
                s_xy = GetOtherEdge(b, s_xy)
                If s_xy.Y < d_LmtY + ErrRng Then
                    m_Slice.Add(s_xy)
                    m_PntCode.Add(pcstr)
                End If
            Next
            ' This uses the same cut test as the downward handler. A slice whose codes hold no "1"
            ' and no arc code is treated as having no cut.
            If m_PntCode.IndexOf(1) = -1 And m_PntCode.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then b_End = True
            'No Need To Clean Up
            If b_End And d_W_Y > d_LmtY + ErrRng Then
                Exit For
            End If

            ' A slice that does not end at the home X first rises by the margin if it is still
            ' below the line. It then goes to the retract level at its X with code "0".
            If GetAftXY(m_Slice).X <> d_X_Home Then
                If GetAftXY(m_Slice).Y < d_LmtY + ErrRng Then
                    m_Slice.Add(GetAftXY(m_Slice).ShiftPnt(0, d_R_Taihi))
                    m_PntCode.Add("1")
                End If
                m_Slice.Add(CreatePosXY(GetAftXY(m_Slice).X, d_LmtY + d_R_Taihi))
                m_PntCode.Add("0")
            End If
            m_BaseArray.Add(m_Slice)
            m_BasePntCode.Add(m_PntCode)
        Next
        ' Reversing puts the slice with the largest upward shift first.
        m_BaseArray.Reverse()
        m_BasePntCode.Reverse()
        Dim m_ResultXY As New List(Of Point2D)
        Dim m_ResultStrOpe As New List(Of String)
        Dim m_ResultDigStr As New List(Of String)
        For m = 0 To m_BaseArray.Count - 1
            Dim tmp_XY = m_BaseArray(m)
            Dim tmp_ope = m_BasePntCode(m)
            For n = 0 To tmp_XY.Count - 1
                If n = 0 Then
                    m_ResultXY.Add(tmp_XY(n))
                    m_ResultStrOpe.Add(tmp_ope(n))
                    m_ResultDigStr.Add("(----SectionBreak----)")
                Else
                    If IsOnPoint(GetAftXY(m_ResultXY), tmp_XY(n)) = False Then
                        m_ResultXY.Add(tmp_XY(n))
                        m_ResultStrOpe.Add(tmp_ope(n))
                        m_ResultDigStr.Add("")
                    End If
                End If
            Next
        Next
        ' The points, the codes and the section-break markers are passed as three parallel lists
        ' of equal length.
        SetRouteData(m_ResultXY, m_ResultStrOpe, m_ResultDigStr)
    End Sub
End Class
