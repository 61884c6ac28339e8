' Edit commands for the path editor form. One routine cuts the picked tool path at an X boundary
' that the user enters. Others handle keyboard and mouse-wheel navigation over the picked points,
' and menu actions move a point or insert straight or arc approach moves. The points live in
' PickPnt. PathCode, PathCodeSelect, IncH, IncV and ExtPathCode run alongside it, with code i
' describing the move that ends at point i, so any insertion must touch every list to keep them
' aligned. The point-editing menu handlers call SetOld before changing the lists, then redraw
' through RefreshOutPut and PntList. Both approach commands treat index -1, 0 and PickPnt.Count
' alike as the start of the path.
Imports BridaLix

Partial Public Class EditForm
    Inherits System.Windows.Forms.Form

    Private Sub B_Left()

        If PickPnt IsNot Nothing Then

            If PickPnt.Count Then

                ' VarEnt holds one drawable entity per move, so VarEnt(i - 1) below is the move
                ' from point i-1 to point i.
                Dim VarEnt As List(Of EntDraw) = GetEntFromPickPnt()

                ' The default offered is the path's largest X in display units. The entry is
                ' converted back by dividing by the axis scale and adding the X offset, e.g. scale
                ' 2 and offset 0 turn an entry of 10 into 5.
                Dim PosOnX As Double = Val(NumInput(Geom.KeyAbsArray()(0) & "軸しきい値を設定してください(ワーク境界面)", NcdPosX(GetMaxX(VarEnt)), 1))
                PosOnX *= 1 / Geom.AxisRngArr()(0)
                PosOnX += GetOffSet()(0)
                ' The margin is the X distance by which every retreat point is shifted from its
                ' crossing point.
                Dim EscMargin As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0.5", 1))

                ' A vertical line at the boundary spanning the path's Y range, used both for
                ' intersections and for the on-line tests.
                Dim BorderLine As EntDraw = XY_Line(PosOnX, GetMinY(VarEnt), PosOnX, GetMaxY(VarEnt))

                Dim newPickPnt As List(Of Point2D) = New List(Of Point2D)
                Dim newPathCode As List(Of String) = New List(Of String)
                ' PreAddBolder tracks whether the last point handled lies on the side CheckBorder
                ' accepts. If the start point does, it is kept as a plain code "0" point.
                Dim PreAddBolder As Boolean = CheckBorder(PickPnt(0).X, PosOnX, False)

                ' These hold the rewritten H and V values for the two places where a move's start
                ' is moved to a crossing point.
                Dim ArcH As Double, ArcV As Double, BlkArcH As Double, BlkArcV As Double

                If PreAddBolder = True Then
                    newPickPnt.Add(PickPnt(0))
                    newPathCode.Add("0")
                End If

                ' Each pass handles the move from point i-1 to point i and appends zero to five
                ' points. newPickPnt and newPathCode are always appended together, so their counts
                ' stay equal.
                For i = 1 To PickPnt.ToArray.Length - 1
                    Dim ent As EntDraw = VarEnt(i - 1)
                    ' Crossings that coincide with either end of the move are dropped, so a move
                    ' that only starts or ends on the boundary does not count as crossing it.
                    Dim CrossPnt As List(Of Point2D) = EntCrossByEnt(ent, BorderLine, True)
                    ' The loop runs over a copy because items are removed from CrossPnt inside it.
                    Dim CrossPntGrid As List(Of Point2D) = CrossPnt.ToArray().ToList()
                    For Each ept As Point2D In CrossPntGrid
                        If IsOnPoint(ept, PickPnt(i - 1)) Then
                            CrossPnt.Remove(ept)
                        End If
                        If IsOnPoint(ept, PickPnt(i)) Then
                            CrossPnt.Remove(ept)
                        End If
                    Next

                    ' Two crossings at the same spot, where a move only touches the line, are
                    ' treated as no crossing.
                    If CrossPnt.Count = 2 Then
                        If ChkZero(CrossPnt(0).Distance(CrossPnt(1))) Then
                            CrossPnt = New List(Of Point2D)
                        End If
                    End If

                    '選択されてるブロックのパスコードを取得
                    Dim Selector As String = Split(PathCode(i), vbTab)(PathCodeSelect(i))
                    Dim prevPnt As Point2D = PickPnt(i - 1)
                    Dim currentPnt As Point2D = PickPnt(i)
                    Dim chk_preEscape As Boolean = CheckEntOn(BorderLine, prevPnt)
                    Dim chk_postEscape As Boolean = CheckEntOn(BorderLine, currentPnt)
                    Dim flg_entryBorder As Boolean = False
                    Dim flg_escape As Boolean = False
                    ' When both ends lie on the boundary line, the side of the move's midpoint
                    ' decides whether it counts as running along the kept side.
                    If chk_preEscape And chk_postEscape Then
                        flg_entryBorder = CheckBorder(ent.MidWay.X, PosOnX, False)
                    End If
                    ' flg_escape is true when the previous point was itself the last point kept.
                    If newPickPnt.Count Then flg_escape = IsOnPoint(prevPnt, newPickPnt.Last)

                    'ボーダーをまたがらないとき
                    If flg_entryBorder And flg_escape And CrossPnt.Count = 0 Then
                        ' A move along the boundary that starts from a kept point is kept whole
                        ' with its own code.
                        newPickPnt.Add(PickPnt(i))
                        newPathCode.Add(Selector)
                        PreAddBolder = True
                    Else
                        ' Otherwise the move is cut according to the number of crossings and
                        ' whether it started on the kept side. A move with no crossings adds
                        ' nothing here, so one wholly outside is dropped and one wholly inside is
                        ' kept only through the end-point check further down.
                        If CrossPnt.Count = 1 And PreAddBolder Then
                            '境から内側へ入る場合(終点) | 境から外側へ出る場合(基点)の時
                            newPickPnt.Add(CrossPnt(0))
                            newPathCode.Add(Selector)
                            ' The retreat point is the crossing shifted by EscMargin in X. Its
                            ' code is "0" when the move was "0" and "1" otherwise.
                            newPickPnt.Add(CrossPnt(0).ShiftPnt(EscMargin, 0))
                            newPathCode.Add(IIf(Selector = "0", "0", "1"))
                        ElseIf CrossPnt.Count = 1 And PreAddBolder = False Then
                            ' Coming from outside, the path first goes to the shifted retreat
                            ' point with code "0", then onto the crossing.
                            newPickPnt.Add(CrossPnt(0).ShiftPnt(EscMargin, 0))
                            newPathCode.Add("0")
                            newPickPnt.Add(CrossPnt(0))
                            newPathCode.Add(IIf(Selector = "0", "0", "1"))
                        ElseIf CrossPnt.Count = 2 And PreAddBolder Then
                            '一つのウェイを境界が2回またぐ場合
                            newPickPnt.Add(CrossPnt(0))
                            newPathCode.Add(Selector)
                            newPickPnt.Add(CrossPnt(0).ShiftPnt(EscMargin, 0))
                            newPathCode.Add(IIf(Selector = "0", "0", "1"))
                            '新しい折り返し
                            newPickPnt.Add(CrossPnt(1).ShiftPnt(EscMargin, 0))
                            newPathCode.Add("0")
                            newPickPnt.Add(CrossPnt(1))
                            newPathCode.Add(IIf(Selector = "0", "0", "1"))
                        ElseIf CrossPnt.Count = 2 And PreAddBolder = False Then
                            newPickPnt.Add(CrossPnt(0).ShiftPnt(EscMargin, 0))
                            newPathCode.Add("0")
                            newPickPnt.Add(CrossPnt(0))
                            newPathCode.Add(IIf(Selector = "0", "0", "1"))
                            ' Decides whether the selected code can be reused for the piece ending
                            ' at CrossPnt(1). Any R, 0 or 1 item keeps it as is, while H and V
                            ' values are re-based to that crossing.
                            Dim ItemArr As String() = Split(Selector, ",")
                            Dim flg_regNewAdd As Boolean = False
                            For Each itm In ItemArr
                                ' SeparateClm's result is split on a backslash: part 0 selects the
                                ' case and part 1 is read as the number.
                                Dim Opt_Category As String() = Split(SeparateClm(itm), "\")
                                Select Case Opt_Category(0)
                                    Case "R", "0", "1"
                                        flg_regNewAdd = True
                                        Exit For
                                    Case "H"
                                        ' Example: previous X 10, crossing X 7 and H 5 give ArcR 3
                                        ' and a new H value of 2.
                                        Dim ArcR As Double = PickPnt(i - 1).X - CrossPnt(1).X
                                        ArcH = Val(Opt_Category(1)) - ArcR
                                    Case "V"
                                        Dim ArcR As Double = PickPnt(i - 1).Y - CrossPnt(1).Y
                                        ArcV = Val(Opt_Category(1)) - ArcR
                                End Select
                            Next

                            If flg_regNewAdd Then
                                'opt内部に変数がない場合
                                newPickPnt.Add(CrossPnt(1))
                                newPathCode.Add(Selector)
                            Else
                                'opt内部に変数がある場合
                                newPickPnt.Add(CrossPnt(1))
                                ' The rebuilt code is the first item followed by both H and V with
                                ' the re-based values, so an absent H or V item is still written
                                ' out.
                                newPathCode.Add(Join({ItemArr(0), "H" & ArcH, "V" & ArcV}, ","))
                            End If
                            newPickPnt.Add(CrossPnt(1).ShiftPnt(EscMargin, 0))
                            newPathCode.Add(IIf(Selector = "0", "0", "1"))

                        End If

                        ' The current end point is re-tested, and it is added only when it is on
                        ' the kept side. Its code may be re-based to start at the last crossing.
                        PreAddBolder = CheckBorder(PickPnt(i).X, PosOnX, False)
                        If PreAddBolder Then
                            Dim ItemArr As String() = Split(Selector, ",")

                            Dim flg_leaveCurrentINO As Boolean = False
                            ' Same rule as above: a straight or R code is kept, and an H/V code is
                            ' rewritten relative to the last crossing, or kept as is with none.
                            Dim ArcStart As Point2D = If(CrossPnt.Count > 0, CrossPnt.Last, PickPnt(i - 1))
                            For j As Integer = 0 To UBound(ItemArr)
                                Dim itm As String = ItemArr(j)
                                If itm = "0" Or itm = "1" Then
                                    flg_leaveCurrentINO = True
                                    Exit For
                                End If
                                Dim Opt_Category As String() = Split(SeparateClm(itm), "\")
                                Select Case Opt_Category(0)
                                    Case "R"
                                        flg_leaveCurrentINO = True
                                        Exit For
                                    Case "H"
                                        ' Example: previous X 4, last crossing X 6 and H -3 give
                                        ' ArcR -2 and BlkArcH -1.
                                        Dim ArcR As Double = PickPnt(i - 1).X - ArcStart.X
                                        BlkArcH = Val(Opt_Category(1)) - ArcR
                                    Case "V"
                                        Dim ArcR As Double = PickPnt(i - 1).Y - ArcStart.Y
                                        BlkArcV = Val(Opt_Category(1)) - ArcR
                                End Select
                            Next

                            If flg_leaveCurrentINO Then
                                newPickPnt.Add(PickPnt(i))
                                newPathCode.Add(Selector)
                            Else
                                newPickPnt.Add(PickPnt(i))
                                newPathCode.Add(Join({ItemArr(0), "H" & BlkArcH, "V" & BlkArcV}, ","))
                            End If
                        End If
                    End If
                Next

                ' One unset string per new point, passed as the third list so it matches the point
                ' count. When no point was kept, the array has zero length.
                Dim CngStr(newPickPnt.Count - 1) As String

                ' The rebuilt points and codes replace the route together in one call.
                SetRouteData(newPickPnt, newPathCode, CngStr.ToList)
            End If
        End If

    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Dim keyCode As Keys = e.KeyCode
        e.Handled = True

        Select Case True
            Case keyCode = Keys.Down
                ' Down and Up step the list index with wrap-around: past the last point goes to 0,
                ' and before 0 goes to the last point.
                Dim ndx As Integer = PntList.GetIndex() + 1
                If ndx >= PickPnt.Count Then ndx = 0
                PntList.SetIndex(ndx)
                ActHyouji()
            Case keyCode = Keys.Up
                Dim ndx As Integer = PntList.GetIndex() - 1
                If ndx = -1 Then ndx = PickPnt.Count - 1
                PntList.SetIndex(ndx)
                ActHyouji()
            Case keyCode = Keys.Left
                ' Left and Right cycle ComboBox1 with the same wrap-around.
                Dim idx As Integer = ComboBox1.SelectedIndex - 1
                If idx = -1 Then
                    ComboBox1.SelectedIndex = ComboBox1.Items.Count - 1
                Else
                    ComboBox1.SelectedIndex = idx
                End If
            Case keyCode = Keys.Right
                Dim idx As Integer = ComboBox1.SelectedIndex + 1
                If idx = ComboBox1.Items.Count Then
                    ComboBox1.SelectedIndex = 0
                Else
                    ComboBox1.SelectedIndex = idx
                End If
            Case keyCode = Keys.Delete
                Dim ndx As Integer = PntList.GetIndex
                ' Delete acts only when the list index names an existing point.
                If Not (ndx <= -1 Or ndx >= PickPnt.Count) Then RemoveBlock(-1)
            Case keyCode = Keys.F11
                '直交軸補助座標(縦)
                If PickPnt IsNot Nothing Then
                    If PickPnt.Count Then
                        ' F11 and F12 add a helper point that turns a diagonal move into two
                        ' axis-parallel ones, e.g. from prev (0,0) to this (3,4) F11 uses (0,4)
                        ' and F12 uses (3,0). For point 0 the previous point is the offset origin
                        ' from GetOffSetXY, because If Idx is false only for 0.
                        Dim Idx As Integer = Common.NcdIndex
                        If Idx <= PickPnt.Count - 1 Then
                            Dim thispt As Point2D = PickPnt(Idx)
                            Dim prevpt As Point2D = GetOffSetXY()
                            If Idx Then prevpt = PickPnt(Idx - 1)
                            ' Nothing is added when the move is already horizontal or vertical.
                            If EqCheck(thispt.X - prevpt.X, 0) = False AndAlso EqCheck(thispt.Y - prevpt.Y, 0) = False Then
                                SetPickPnt(New Point2D With {.X = prevpt.X, .Y = thispt.Y})
                            End If
                        End If
                    End If
                End If
            Case keyCode = Keys.F12
                '直交軸補助座標(横)
                If PickPnt IsNot Nothing Then
                    If PickPnt.Count Then
                        Dim Idx As Integer = Common.NcdIndex
                        If Idx <= PickPnt.Count - 1 Then
                            Dim thispt As Point2D = PickPnt(Idx)
                            Dim prevpt As Point2D = GetOffSetXY()
                            If Idx Then prevpt = PickPnt(Idx - 1)
                            If EqCheck(thispt.X - prevpt.X, 0) = False AndAlso EqCheck(thispt.Y - prevpt.Y, 0) = False Then
                                SetPickPnt(New Point2D With {.X = thispt.X, .Y = prevpt.Y})
                            End If
                        End If
                    End If
                End If
            Case keyCode = Keys.PageUp
                PntList.ActOrderUp()
            Case keyCode = Keys.PageDown
                PntList.ActOrderDown()
            Case keyCode = Keys.Back
                UndoAct()
            ' Asc("B") equals the B key code. This toggles the section-break marker on the block
            ' before the current one, which is why index 0 is excluded.
            Case keyCode = Asc("B") Or keyCode = Keys.NumPad2
                If PickPnt IsNot Nothing Then
                    If PickPnt.Count AndAlso PntList.GetIndex() > 0 Then
                        SetOld()
                        Dim ndx As Integer = PntList.GetIndex() - 1
                        Dim addStr As String = "(----SectionBreak----)"
                        ' Removal tries the space-prefixed form first so no stray space is left
                        ' behind. Adding prefixes a space only when text is already there.
                        If ExtPathCode(ndx).IndexOf(addStr) <> -1 Then
                            ExtPathCode(ndx) = Replace(ExtPathCode(ndx), " " & addStr, "")
                            ExtPathCode(ndx) = Replace(ExtPathCode(ndx), addStr, "")
                        Else
                            If ExtPathCode(ndx) <> "" Then addStr = " " & addStr
                            ExtPathCode(ndx) &= addStr
                        End If
                        RefreshOutPut()
                    End If
                End If
            Case keyCode = Keys.A Or keyCode = Keys.NumPad1
                If Geom.FlgTurn = False Then Call Button1_Click(sender, e)
            Case keyCode = Keys.I Or keyCode = Keys.NumPad9
                If Geom.FlgTurn = False Then Call Button3_Click(sender, e)
            ' Asc reads the first character of each axis key. With FlgTurn on and Order true, the
            ' first axis drives Button1 (absolute) and Button3 (incremental) and the second axis
            ' drives Button2 and Button4. Order false swaps the two axes.
            Case keyCode = Asc(LCase(Geom.KeyAbsArray()(0))) Or keyCode = Asc(UCase(Geom.KeyAbsArray()(0)))
                With Geom
                    If .FlgTurn And .Order = True Then Call Button1_Click(sender, e)
                    If .FlgTurn And .Order = False Then Call Button2_Click(sender, e)
                End With
            Case keyCode = Asc(LCase(Geom.KeyIncArray()(0))) Or keyCode = Asc(UCase(Geom.KeyIncArray()(0)))
                With Geom
                    If .FlgTurn And .Order = True Then Call Button3_Click(sender, e)
                    If .FlgTurn And .Order = False Then Call Button4_Click(sender, e)
                End With
            Case keyCode = Asc(LCase(Geom.KeyAbsArray()(1))) Or keyCode = Asc(UCase(Geom.KeyAbsArray()(1)))
                With Geom
                    If .FlgTurn And .Order = True Then Call Button2_Click(sender, e)
                    If .FlgTurn And .Order = False Then Call Button1_Click(sender, e)
                End With
            Case keyCode = Asc(LCase(Geom.KeyIncArray()(1))) Or keyCode = Asc(UCase(Geom.KeyIncArray()(1)))
                With Geom
                    If .FlgTurn And .Order = True Then Call Button4_Click(sender, e)
                    If .FlgTurn And .Order = False Then Call Button3_Click(sender, e)
                End With
        End Select
    End Sub

    Private Sub TextBox1_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TextBox1.MouseWheel
        ' The raw delta is passed on, and WheelScroll reduces it to its sign.
        WheelScroll(e.Delta)
    End Sub

    Private Sub TextBox1_MouseEnter(sender As Object, e As EventArgs) Handles TextBox1.MouseEnter
        ' Taking focus on hover lets the key shortcuts work without a click.
        Me.ActiveControl = TextBox1
    End Sub

    Private Sub EditForm_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        WheelScroll(Math.Sign(e.Delta))
    End Sub

    Private Sub WheelScroll(VarSign As Integer)
        ' Ad is +1 or -1 from the delta's sign, so scrolling up moves to the previous point. The
        ' index wraps like the arrow keys, and from PickPnt.Count, as set by Button11, scrolling
        ' down gives Count + 1 and wraps to 0.
        Dim Ad As Integer = VarSign / Math.Abs(VarSign)
        Dim Nxt As Integer = NcdIndex - Ad
        If Nxt = -1 Then Nxt = PickPnt.Count - 1
        If Nxt >= PickPnt.Count Then Nxt = 0
        NcdIndex = Nxt
        PntList.IndexChange()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        NcdIndex = 0
        PntList.IndexChange()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The index one past the last point, which both approach commands treat like the start.
        NcdIndex = PickPnt.Count
        PntList.IndexChange()
    End Sub

    Private Sub 座標系ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 座標系ToolStripMenuItem.Click
        Dim FS As FormSelect = New FormSelect
        FS.Text = "座標系を選択"
        ' The picker opens 30 pixels above the cursor, with its top kept at 0 or below, and is
        ' centred horizontally on the cursor.
        FS.Location = Cursor.Position
        With FS
            .Top -= 30
        End With
        If FS.Top < 0 Then FS.Top = 0
        With FS
            .Left -= FS.Width / 2
        End With
        Dim list As List(Of String) = New List(Of String)
        For Each s As String In MyConsole.ComboBox3.Items
            list.Add(s)
        Next
        ' The choices are copied from MyConsole.ComboBox3, and a return of -1 leaves its selection
        ' as it was.
        Dim ndx As Integer = FS.ReturnIndex(list.ToArray(), MyConsole.ComboBox3.SelectedIndex)
        If ndx <> -1 Then
            MyConsole.ComboBox3.SelectedIndex = ndx
        End If
    End Sub

    Private Sub 移動修正ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 移動修正ToolStripMenuItem.Click
        If PickPnt IsNot Nothing Then
            ' Moving a point requires at least two points.
            If PickPnt.Count > 1 Then
                Dim ndx As Integer = PntList.GetIndex
                Dim modifyingPnt As Point2D = CType(PickPnt(ndx).Clone, Point2D)
                Dim AxisX As String = Geom.KeyAbsArray()(0)
                Dim AxisY As String = Geom.KeyAbsArray()(1)
                Dim PosX As Double = NcdPosX(modifyingPnt.X)
                Dim PosY As Double = NcdPosY(modifyingPnt.Y)
                ' Geom.Order sets the prompt order: X then Y when true, Y then X otherwise.
                If Geom.Order Then
                    PosX = Val(NumInput(AxisX & "座標を定義", NumNC(PosX), 1))
                End If
                PosY = Val(NumInput(AxisY & "座標を定義", NumNC(PosY), 1))
                If Geom.Order = False Then
                    PosX = Val(NumInput(AxisX & "座標を定義", NumNC(PosX), 1))
                End If

                ' The entries are converted back as in B_Left, by dividing by each axis scale and
                ' adding its offset.
                PosX = PosX / Geom.AxisRngArr()(0) + GetOffSet()(0)
                PosY = PosY / Geom.AxisRngArr()(1) + GetOffSet()(1)
                ' SetOld runs after all prompts and before the point is replaced.
                SetOld()
                Dim newPnt As Point2D = CreatePosXY(PosX, PosY)
                PickPnt(ndx) = newPnt
                RefreshOutPut()
                PictRevAct(Nothing)
            End If
        End If

    End Sub

    Private Sub 移動修正ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles 移動修正ToolStripMenuItem.MouseHover
        Dim TipText As String = "この座標を修正する" & vbCrLf &
            Geom.KeyAbsArray()(0) & "軸、" & Geom.KeyAbsArray()(1) & "軸の座標値を再定義"

        ' The tip is placed 50 pixels right of the cursor, in form client coordinates.
        Dim ScrPos As Point = Me.PointToClient(Cursor.Position)
        ScrPos.X += 50
        ToolTips.Show(TipText, Me, ScrPos)
    End Sub

    Private Sub 移動修正ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles 移動修正ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub ベクトル助走ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ベクトル助走ToolStripMenuItem1.Click
        If PickPnt IsNot Nothing Then
            If PickPnt.Count > 1 Then
                Dim ndx As Integer = NcdIndex
                ' The last point gets no approach move.
                If ndx <> PickPnt.Count - 1 Then
                    Select Case ndx
                        Case -1, 0, PickPnt.Count
                            SetOld()
                            ' The default angle offered comes from the first block's incoming
                            ' angle turned by a half turn. The entered angle is mapped back the
                            ' same way, ending a half turn from the mapped value.
                            Dim Phi As Double = DegClk(ToDegree(GetInAng(0) + Math.PI))
                            Phi = AngDigMod(Phi + 180)
                            Dim DegAng As Double = ToRadian(AngDigMod(GrfAng(Val(NumInput("進入仰角", NumNC(Phi), 1)) + 180))) - Math.PI
                            Dim VecLen As Single = Val(NumInput("助走長さ", "0", 1))
                            ' The shift is minus VecLen along DegAng, e.g. DegAng 0 and length 5
                            ' give (-5, 0). The default length of 0 puts the new point on the
                            ' original one.
                            Dim shiftX As Double = -VecLen * Math.Cos(DegAng)
                            Dim shiftY As Double = -VecLen * Math.Sin(DegAng)
                            Dim newPnt2 As Point2D = PickPnt(0).ShiftPnt(shiftX, shiftY)
                            ' The new point gets code "0", and the code at index 1 becomes a
                            ' straight "1,0" with selection 0.
                            SetPickPntAndPathCode(newPnt2, "0", 0, 0)
                            PathCode(1) = "1,0"
                            PathCodeSelect(1) = 0
                            RefreshOutPut()
                            PntList.IndexChange()
                        Case Else
                            Dim Phi As Double = DegClk(ToDegree(GetInAng(ndx) + Math.PI))
                            Phi = AngDigMod(Phi + 180)
                            Dim DegAng As Double = ToRadian(AngDigMod(GrfAng(Val(NumInput("進入仰角", NumNC(Phi), 1)) + 180))) - Math.PI
                            Dim VecLen As Single = Val(NumInput("助走長さ", "0", 1))
                            Dim shiftX As Double = -VecLen * Math.Cos(DegAng)
                            Dim shiftY As Double = -VecLen * Math.Sin(DegAng)
                            Dim newPnt2 As Point2D = PickPnt(ndx).ShiftPnt(shiftX, shiftY)
                            ' In this branch SetOld runs only after both prompts.
                            SetOld()
                            Dim ReadPathCode As String = Split(PathCode(ndx), vbTab)(PathCodeSelect(ndx))
                            ' Only the first comma item is tested. Val gives 0 for text that is
                            ' not a number, so such codes also qualify for merging.
                            ReadPathCode = Split(ReadPathCode, ",")(0)
                            If Val(ReadPathCode) = 1 Or Val(ReadPathCode) = 0 Then
                                If MsgBox("ベクトルを統合しますか？", vbYesNo, "確認") = MsgBoxResult.Yes Then
                                    ' Merging moves the existing point instead of adding a new
                                    ' one, and skips the insert below.
                                    PickPnt(ndx) = newPnt2
                                    RefreshOutPut()
                                    PntList.IndexChange()
                                    Exit Sub
                                End If
                            End If
                            SetPickPnt(newPnt2)
                            RefreshOutPut()
                            PntList.IndexChange()
                    End Select
                End If
            End If
        End If
    End Sub

    Private Sub ベクトル助走ToolStripMenuItem1_MouseHover(sender As Object, e As EventArgs) Handles ベクトル助走ToolStripMenuItem1.MouseHover
        Dim TipText As String = "この座標の前(次のブロックの前)に直線助走を追加" & vbCrLf &
            "仰角の修正可能、助走長さ指定"

        Dim ScrPos As Point = Me.PointToClient(Cursor.Position)
        ScrPos.X += 50
        ToolTips.Show(TipText, Me, ScrPos)
    End Sub
    Private Sub ベクトル助走ToolStripMenuItem1_MouseLeave(sender As Object, e As EventArgs) Handles ベクトル助走ToolStripMenuItem1.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub CW助走ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CW助走ToolStripMenuItem.Click
        If Not PickPnt Is Nothing Then
            If PickPnt.Count > 1 Then
                Dim RR As Double = Val(NumInput("半径", "0", 1))       '半径(R)
                ' A zero radius or a zero clearance ends the command without changes.
                If ChkZero(RR) = False Then
                    Dim CL As Double = Val(NumInput("クリアランス", NumNC(RR * 2), 1))    'クリアランス
                    If ChkZero(CL) = False Then
                        ' theta is a half turn unless the clearance is below the diameter, in
                        ' which case it is acos((R - CL) / R). jogY then works out to CL, or 2R
                        ' for a half turn. Example: R 5 and CL 5 give 90°, jogX 5, jogY 5, while
                        ' CL 10 gives 180°, jogX about 0, jogY 10.
                        Dim theta As Double = Math.PI
                        If (CL < RR * 2) Then
                            theta = Math.Acos((RR - CL) / RR)
                        End If
                        Dim jogX As Double = Math.Sin(theta) * RR
                        Dim jogY As Double = RR - (Math.Cos(theta) * RR)
                        ' The approach move is an arc of radius RR, or a straight "1" when jogY is
                        ' effectively zero.
                        Dim PC As String = "2,R" & RR
                        If ChkZero(jogY) Then PC = "1"
                        Dim ndx As Integer = NcdIndex
                        Select Case ndx
                            Case -1, 0, PickPnt.Count
                                ' At the start, the new point goes through SetPickPntAndPathCode
                                ' with code "0", and the arc code is written at index 1.
                                ndx = 0
                                Dim Phi As Double = DegClk(ToDegree(GetInAng(ndx)))
                                Dim DegAng As Double = ToRadian(GrfAng(Val(NumInput("仰角", NumNC(Phi), 1))))
                                ' The offset (-jogX, -jogY) goes through SpinX and SpinY with the
                                ' entered angle, and the result shifts the current point.
                                Dim PntNewX As Double = SpinX(-jogX, -jogY, DegAng)
                                Dim PntNewY As Double = SpinY(-jogX, -jogY, DegAng)
                                Dim NewPnt As Point2D = PickPnt(ndx).ShiftPnt(PntNewX, PntNewY)
                                SetOld()
                                SetPickPntAndPathCode(NewPnt, "0", ndx, 0)
                                PathCode(ndx + 1) = PC
                                PathCodeSelect(ndx + 1) = 0
                            Case Else
                                Dim Phi As Double = DegClk(ToDegree(GetInAng(ndx)))
                                Dim DegAng As Double = ToRadian(GrfAng(Val(NumInput("仰角", NumNC(Phi), 1))))
                                Dim PntNewX As Double = SpinX(-jogX, -jogY, DegAng)
                                Dim PntNewY As Double = SpinY(-jogX, -jogY, DegAng)
                                Dim NewPnt As Point2D = PickPnt(ndx).ShiftPnt(PntNewX, PntNewY)
                                SetOld()
                                ' Elsewhere the new point takes index ndx and the current point
                                ' moves to ndx + 1. The parallel lists grow at ndx + 1, so the
                                ' existing code at ndx now leads to the new point and the arc code
                                ' describes the move on to the original point.
                                PickPnt.Insert(ndx, NewPnt)
                                PathCode.Insert(ndx + 1, PC)
                                PathCodeSelect.Insert(ndx + 1, 0)
                                IncH.Insert(ndx + 1, False)
                                IncV.Insert(ndx + 1, False)
                                ExtPathCode.Insert(ndx + 1, "")
                        End Select

                        ' Both branches end by refreshing the output and the point list.
                        RefreshOutPut()
                        PntList.IndexChange()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub CW助走ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles CW助走ToolStripMenuItem.MouseHover
        Dim TipText As String = "この座標に右旋回でのアプローチを追加" & vbCrLf &
            "仰角の修正、助走長さクリアランス指定"

        ' The tip is shown 50 pixels right of the cursor, like the other menu tips.
        Dim ScrPos As Point = Me.PointToClient(Cursor.Position)
        ScrPos.X += 50
        ToolTips.Show(TipText, Me, ScrPos)
    End Sub
End Class
