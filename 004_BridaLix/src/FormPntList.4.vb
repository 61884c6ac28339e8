' Partial form class behind the point-list text box: mouse and key handlers turn the caret line
' into a point index through GetIndex, then select, edit, reorder, delete or annotate points. The
' shared state is PickPnt plus per-point lists (IncH, IncV, PathCode, PathCodeSelect, ExtPathCode)
' that ActOrderBara rebuilds with one entry per point. An index equal to PickPnt.Count means the
' line after the last point, which several handlers skip or clamp. Edits such as reordering, path
' cycling, section breaks and F/S values call SetOld before changing data, then RefreshOutPut to
' redraw the list. The private helpers convert coordinates between the picture and NC scales using
' the current dimension's axis ratios and the console offsets.
Partial Public Class FormPntList
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    Public Sub ActOrderBara()
        ' With zero or one point there is nothing to order; with two or more, the remaining list
        ' below is never empty, so PckPnt(0) after the loop always exists.
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        ' Turning TgrPath off makes the Left/Right handler in KeyDown return early, so path
        ' choices cannot be cycled on the freshly reset codes.
        TgrPath = False
        SetOld() '処理が実行される場合はリドゥ、アンドゥを初期化

        ' The current point becomes the first point of the new order; -1 or an out-of-range index
        ' falls back to the first point.
        Dim StrtPnt As Integer = NcdIndex
        If StrtPnt = -1 Then StrtPnt = 0
        If StrtPnt >= PickPnt.Count Then StrtPnt = 0

        ' Works on a separate list, so PickPnt is only replaced once ordering is complete.
        Dim PckPnt As List(Of Point2D) = PickPnt.ToArray.ToList
        Dim Ordered As New List(Of Point2D)
        Ordered.Add(PckPnt(StrtPnt))
        PckPnt.RemoveAt(StrtPnt)

        Dim DistMax As Double = 0
        For Each PntA As Point2D In PckPnt
            Dim Dist As Double = Ordered.Item(0).Distance(PntA)
            If Dist > DistMax Then DistMax = Dist
        Next
        ' The tie tolerance scales with the spread of the points: ErrRng percent of the largest
        ' distance from the start point, e.g. a spread of 200 gives ErrRng * 2.
        Dim LocalTol As Double = Common.ErrRng * (DistMax / 100)
        ' Greedy spread ordering: each step takes the remaining point whose summed distance to all
        ' placed points is largest. Sums closer than LocalTol per placed point count as a tie, and
        ' the tie goes to the point farthest from the last placed one.
        Do While PckPnt.Count > 1
            Dim MaxDist As Double = 0
            Dim NxtIndex As Integer = -1
            For ii As Integer = 0 To PckPnt.Count - 1
                Dim SumDist As Double = 0
                For Each PntB As Point2D In Ordered
                    SumDist += PckPnt(ii).Distance(PntB)
                Next
                ' The sum gap is divided by the number of placed points, so the tolerance applies
                ' per point. Inside the tolerance only the distance to the last placed point
                ' decides, even when the new sum is larger.
                If NxtIndex <> -1 AndAlso (Math.Abs(MaxDist - SumDist) / Ordered.Count) <= LocalTol Then
                    Dim PntLast As Point2D = Ordered.Item(Ordered.Count - 1)
                    Dim DistLast As Double = PntLast.Distance(PckPnt(NxtIndex))
                    Dim DistNext As Double = PntLast.Distance(PckPnt(ii))
                    If DistNext > DistLast Then
                        NxtIndex = ii
                        MaxDist = SumDist
                    End If
                ElseIf NxtIndex = -1 OrElse SumDist > MaxDist Then
                    NxtIndex = ii
                    MaxDist = SumDist
                End If
            Next
            Ordered.Add(PckPnt(NxtIndex))
            PckPnt.RemoveAt(NxtIndex)
        Loop
        ' The last remaining point needs no comparison and is appended directly. E.g. start (0,0)
        ' with (10,0) and (0,5): sums 10 and 5 differ by more than a small tolerance, so (10,0) is
        ' taken and (0,5) comes last.
        Ordered.Add(PckPnt(0))

        ' Reordering discards every per-point setting: each point gets no increment flags, the
        ' two-choice path code "0" tab "1" with choice 0 selected, and an empty extra code.
        Dim NewIncH As New List(Of Boolean)
        Dim NewIncV As New List(Of Boolean)
        Dim NewPathCode As New List(Of String)
        Dim NewPathCodeSelect As New List(Of Integer)
        Dim NewExtPathCode As New List(Of String)
        For Each pntA As Point2D In Ordered
            NewIncH.Add(False)
            NewIncV.Add(False)
            NewPathCode.Add("0" & vbTab & "1")
            NewPathCodeSelect.Add(0)
            NewExtPathCode.Add("")
        Next
        PickPnt = Ordered
        ModuleOutPut.IncH = NewIncH
        ModuleOutPut.IncV = NewIncV
        ModuleOutPut.PathCode = NewPathCode
        ModuleOutPut.PathCodeSelect = NewPathCodeSelect
        ModuleOutPut.ExtPathCode = NewExtPathCode
        RefreshOutPut()

        PntList.IndexChange()
    End Sub

    Private Sub RichTextBox1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox1.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Right
                OpenfEdit()
            Case Windows.Forms.MouseButtons.Middle
                TgrInsert = Not TgrInsert
                Me.ActiveControl = Nothing
        End Select
    End Sub

    Private Sub RichTextBox1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox1.MouseClick
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                ' A click that lands on the already current line opens the editor; a click on
                ' another line only changes the selection.
                Dim OldIndex As Integer = CrtIndex
                Dim NowIndex As Integer = GetIndex()
                If OldIndex <> NowIndex Then
                    IndexChange()
                Else
                    ' The line after the last point has no point to edit.
                    If NowIndex <> PickPnt.Count() Then
                        OpenfEdit()
                    End If
                End If
        End Select
    End Sub

    Private Sub OpenfEdit()
        ' The editor form is created on first use and then reused.
        If fEdit Is Nothing Then fEdit = New EditForm()
        If PickPnt Is Nothing Then Exit Sub

        ' On the line after the last point the editor is not opened, but an editor already shown
        ' is still repositioned and activated.
        If GetIndex() = PickPnt.Count And Not fEdit.Visible Then Exit Sub 'v1.23.21

        With fEdit
            .StartPosition = FormStartPosition.Manual
            ' Places the editor just left of this form at the cursor height, kept within the
            ' bottom of the primary screen's working area and at x = 5 when it would go off the
            ' left edge.
            .Left = Me.Left - .Width
            .Top = Cursor.Position.Y - 10
            If .Top + .Height > Screen.PrimaryScreen.WorkingArea.Height Then
                .Top = Screen.PrimaryScreen.WorkingArea.Height - .Height
            End If

            If .Left < 0 Then
                .Left = 5
            End If
            If Not .Visible Then
                .Show(Me)
            End If

            ' Moves the mouse pointer into the editor, 20 px in from its right edge and 30 px
            ' below its top, so the editor's input box is ready for typing.
            Cursor.Position = New Point With {.X = fEdit.Left + fEdit.Width - 20, .Y = fEdit.Top + 30}
            .ActiveControl = .TextBox1
        End With
        fEdit.Activate()

    End Sub

    Private Sub RichTextBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox1.MouseDoubleClick

        ' Drops the word selection the double-click makes in the text box.
        RichTextBox1.SelectionLength = 0
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                OpenfEdit()
        End Select
    End Sub

    Private Sub RichTextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox1.KeyDown

        Select Case e.KeyCode
            Case Keys.Right, Keys.Left
                If Not TgrPath Then
                    e.Handled = True
                    Exit Sub
                End If

                SetOld() '処理が実行される場合はリドゥ、アンドゥを初期化

                Dim NodeIndex As Integer = GetIndex() '現在のカーソル位置を取得

                Dim PathDiv As Integer = 0 'v0015

                ' The line after the last point has no PathCodeSelect entry; the exception leaves
                ' the key unhandled, so the caret moves normally.
                Try
                    PathDiv = PathCodeSelect.Item(NodeIndex)
                Catch ex As Exception
                    Exit Sub
                End Try


                ' The choice index wraps within the tab-separated options of the node's PathCode.
                ' E.g. with "0" tab "1" tab "2", Left on choice 0 goes to 2 and Right on choice 2
                ' goes back to 0.
                If e.KeyCode = Keys.Left Then '左矢印が押された
                    If PathDiv = 0 Or PathDiv = -1 Then '一番目の値なら
                        PathCodeSelect.Item(NodeIndex) = UBound(Split(PathCode.Item(NodeIndex), vbTab, , vbBinaryCompare),
                                                                1) '一番後ろの値
                    Else
                        PathCodeSelect.Item(NodeIndex) -= 1 '1つ前の値にする
                    End If
                Else '右矢印が押された
                    If PathDiv = UBound(Split(PathCode.Item(NodeIndex), vbTab, , vbBinaryCompare), 1) Then '一番後ろの値なら
                        PathCodeSelect.Item(NodeIndex) = 0 '一番前の値
                    Else
                        PathCodeSelect.Item(NodeIndex) += 1 '1つ後ろの値にする
                    End If
                End If
                RefreshOutPut()

                PictRevAct(Nothing)  'v1.24.17

                ' Marks the key handled so the caret stays on the same line.
                e.Handled = True
            Case Keys.PageUp
                ActOrderUp() 'v1.19.28

                e.Handled = True
            Case Keys.PageDown
                ActOrderDown() 'v1.19.28

                e.Handled = True
            Case Keys.Back
                UndoAct()

                e.Handled = True
            Case Keys.B, Keys.NumPad2
                ' Toggles a section-break marker in the extra code of the point just before the
                ' caret line; nothing happens on the first line.
                If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
                If GetIndex() <= 0 Then Exit Sub
                SetOld() '処理が実行される場合はリドゥ、アンドゥを初期化

                Dim CrtIndex As Integer = PntList.GetIndex - 1
                Dim Sprt As String = "(----SectionBreak----)"

                If ExtPathCode.Item(CrtIndex).IndexOf(Sprt) <> -1 Then
                    ' The marker is removed together with its leading space first, then on its
                    ' own, so no stray space is left behind.
                    ExtPathCode.Item(CrtIndex) = Replace(ExtPathCode.Item(CrtIndex), " " & Sprt, "")
                    ExtPathCode.Item(CrtIndex) = Replace(ExtPathCode.Item(CrtIndex), Sprt, "")
                Else
                    ' A space separates the marker from existing codes: "F100" becomes "F100
                    ' (----SectionBreak----)", and a second press restores "F100".
                    If ExtPathCode.Item(CrtIndex) <> "" Then Sprt = " " & Sprt
                    ExtPathCode.Item(CrtIndex) &= Sprt
                End If

                RefreshOutPut()

                e.Handled = True
            ' These keys fall through unchanged here; Up is handled in KeyUp.
            Case Keys.Up, Keys.End, Keys.Home
        End Select
    End Sub

    Public Sub TateYokoAct()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        ' The corner point is built from the current point and the one before it, or GetOffSetXY()
        ' for the first point. Nothing is made when either coordinate already matches. E.g.
        ' previous (0,0) and current (10,5) give (0,5), so the path changes Y first, then X.
        Dim crt As Integer = NcdIndex
        If crt > PickPnt.Count - 1 Then Exit Sub
        Dim PntA As Point2D = PickPnt(crt)
        Dim PntB As Point2D = GetOffSetXY()
        If crt <> 0 Then
            PntB = PickPnt(crt - 1)
        End If
        If EqCheck(PntA.X - PntB.X, 0) Then Exit Sub
        If EqCheck(PntA.Y - PntB.Y, 0) Then Exit Sub
        SetPickPnt(New Point2D With {.X = PntB.X, .Y = PntA.Y})
    End Sub

    Public Sub YokoTateAct()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        ' Same as TateYokoAct but takes the corner on the other side: previous (0,0) and current
        ' (10,5) give (10,0), so X changes first, then Y.
        Dim crt As Integer = NcdIndex
        If crt > PickPnt.Count - 1 Then Exit Sub
        Dim PntA As Point2D = PickPnt(crt)
        Dim PntB As Point2D = GetOffSetXY()
        If crt <> 0 Then
            PntB = PickPnt(crt - 1)
        End If
        If EqCheck(PntA.X - PntB.X, 0) Then Exit Sub
        If EqCheck(PntA.Y - PntB.Y, 0) Then Exit Sub
        SetPickPnt(New Point2D With {.X = PntA.X, .Y = PntB.Y})
    End Sub

    Private Sub RichTextBox1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox1.KeyUp

        Dim KeyAbs As String() = Geom.KeyAbsArray()
        ' When Geom.Order is False the first and second keys are swapped, so the same letters
        ' drive the other command.
        If Geom.Order = False Then KeyAbs = {KeyAbs(1), KeyAbs(0)}
        Dim KeyInc As String() = Geom.KeyIncArray()
        If Geom.Order = False Then KeyInc = {KeyInc(1), KeyInc(0)}

        Select Case e.KeyCode
            Case Keys.ShiftKey
                Dim CrtIndex As Integer = GetIndex()
                If CrtIndex <> PickPnt.Count Then
                    ' The edited code is uppercased, backslashes are removed and underscores
                    ' become spaces. The line after the last point is skipped because it has no
                    ' entry.
                    ExtPathCode.Item(CrtIndex) = UCase(Replace(Replace(SeparateClm(InputStr("コード編集してください", ExtPathCode.Item(CrtIndex), ImeMode.NoControl)), "\", ""), "_", " "))

                    RefreshOutPut()
                End If
            Case Keys.ControlKey, Keys.Apps
                OpenfEdit()
            Case Keys.Up, Keys.Down
                ' When Up or Down left the caret index unchanged at the bottom or top line, the
                ' caret jumps to the other end, so the list wraps around.
                If GetIndex() = CrtIndex And GetIndex() = PickPnt.Count Then RichTextBox1.SelectionStart = 0
                If GetIndex() = CrtIndex And GetIndex() = 0 Then RichTextBox1.SelectionStart = Len(RichTextBox1.Text)

                IndexChange()
            Case Keys.Delete
                Dim CrtIndex As Integer = GetIndex()
                If CrtIndex > -1 And CrtIndex < PickPnt.Count Then
                    RemoveBlock(-1)
                End If

            Case Keys.F11
                TateYokoAct()
            Case Keys.F12
                YokoTateAct()
            Case Keys.A
                ActAbs()
            Case Keys.I
                ActInc()
            ' Key letters are compared by the character code of their uppercase letter, which
            ' matches the Keys value of that letter key.
            Case Asc(UCase(KeyAbs(0)))
                ActAbs()
            Case Asc(UCase(KeyAbs(1)))
                ActAbs2nd()
            Case Asc(UCase(KeyInc(0)))
                ActInc()
            Case Asc(UCase(KeyInc(1)))
                ActInc2nd()
            Case Keys.F 'V1.23.36
                ExtCodeSet("F")
            Case Keys.S 'V1.23.36
                ExtCodeSet("S")
        End Select
    End Sub

    Private Sub ExtCodeSet(Key As String, Optional VarUnit As Single = 100)

        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        ' The search walks backwards from the current point and takes the most recent value of
        ' this key as the input default. Columns are split on "_" and key from value on "\".
        ' Within one entry the last matching column wins.
        Dim CrtIndex As Integer = Math.Min(PntList.GetIndex, PickPnt.Count - 1) ' the append line takes the last point
        Dim OldVal As String = ""
        For ii As Integer = 0 To CrtIndex
            Dim SprtInd As Integer = CrtIndex - ii


            Dim StrAry As String() =
                Split(SeparateClm(Replace(ExtPathCode.Item(SprtInd), "<_", "<")), "_")

            For jj As Integer = 0 To StrAry.Length - 1
                Dim StrAryA As String() = Split(StrAry(jj), "\")
                If StrAryA(0) = Key Then
                    OldVal = StrAryA(1)
                End If
            Next
            If OldVal <> "" Then Exit For
        Next
        Dim NewVal As String
        If OldVal = "" Then
            OldVal = "0"
        End If
        NewVal = Val(NumInput(Key & "値をセットしてください", OldVal, VarUnit))
        ' An unchanged or zero input leaves the codes and the undo state untouched, because SetOld
        ' comes later.
        If NewVal = 0 Or NewVal = OldVal Then Exit Sub
        Dim Setval As String = Key & NewVal

        SetOld()
        Dim StrWk As New List(Of String)
        Dim tgr As Boolean = False
        ' Only the current point's entry is rewritten: the key's column is replaced and other
        ' columns are rejoined without "\". E.g. columns "S\200" and "F\100" with input 150 give
        ' "S200 F150"; the value is appended when the key is absent.
        For Each Clm As String In Split(SeparateClm(Replace(ExtPathCode.Item(CrtIndex), "<_", "<")), "_")
            If Clm <> "" Then
                Dim StrAryA As String() = Split(Clm, "\")

                If StrAryA(0) = Key Then
                    StrWk.Add(Setval)
                    tgr = True
                Else
                    StrWk.Add(Join(StrAryA, ""))
                End If
            End If
        Next
        If tgr = False Then
            StrWk.Add(Setval)
        End If
        ExtPathCode.Item(CrtIndex) = Join(StrWk.ToArray, " ")

        RefreshOutPut()

    End Sub

    Private Sub ToolStripMenuItem3_MouseEnter(sender As Object, e As System.EventArgs)
        Me.ActiveControl = RichTextBox1
    End Sub

    Private Sub RichTextBox1_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox1.MouseWheel

        If RichTextBox1.Text = "" Then Exit Sub
        ' Each wheel event moves one line regardless of the size of Delta; rolling up (positive
        ' Delta) moves to the previous point.
        Dim MouseWheelValue As Integer = Math.Sign(e.Delta)
        NcdIndex -= MouseWheelValue

        IndexChange()

        ' Marking the event handled stops the text box from scrolling on its own, so the
        ' highlighted line follows the index.
        DirectCast(e, Windows.Forms.HandledMouseEventArgs).Handled = True
    End Sub

    Private Sub Button7_Click(sender As Object, e As System.EventArgs) Handles Button7.Click
        TgrInsert = Not TgrInsert
        Me.ActiveControl = Nothing
    End Sub

    Private Sub FormPntList_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Dim crt As Integer = Me.Height
        ' Keeps the list 60 px shorter than the form.
        RichTextBox1.Height = crt - 60
    End Sub

    ''' <summary>
    ''' Converts with the current dimension's ratio and console offset; it is the inverse of
    ''' PicPosX. E.g. ratio 2 and offset 10: PicPosX(0) = 0/2 + 5 = 5 and NcdPositionX(5) = (5 - 5)
    ''' * 2 = 0.
    ''' </summary>
    Private Function NcdPositionX(Var As Double) As Double

        Dim index As Integer = Geom.Crt
        Dim Ratio As Double = Geom.Dimension.Item(index).AxisH.Ratio
        Dim startPosX As Double = Val(MyConsole.TextBox1.Text) / Ratio

        Return ((Var) - startPosX) * Ratio
    End Function
    ''' <summary>
    ''' Same conversion as NcdPositionX on the vertical axis, the inverse of PicPosY.
    ''' </summary>
    Private Function NcdPosY(Var As Double) As Double

        Dim index As Integer = Geom.Crt
        Dim Ratio As Double = Geom.Dimension.Item(index).AxisV.Ratio
        Dim startPosY As Double = Val(MyConsole.TextBox2.Text) / Ratio

        Return ((Var) - startPosY) * Ratio
    End Function

    Private Function PicPosX(Var As Double) As Double

        Dim index As Integer = Geom.Crt
        Dim Ratio As Double = Geom.Dimension.Item(index).AxisH.Ratio
        Dim startPosX As Double = Val(MyConsole.TextBox1.Text) / Ratio

        Return (Var / Ratio) + startPosX
    End Function
    Private Function PicPosY(Var As Double) As Double

        Dim index As Integer = Geom.Crt
        Dim Ratio As Double = Geom.Dimension.Item(index).AxisV.Ratio
        Dim startPosY As Double = Val(MyConsole.TextBox2.Text) / Ratio

        Return (Var / Ratio) + startPosY
    End Function

    ''' <summary>
    ''' Reads the number before the first "," of the part before the first "/" in the third tab
    ''' field. E.g. "a" tab "b" tab "3,4/5" gives 3. The row needs at least three tab-separated
    ''' fields.
    ''' </summary>
    Private Function Get1stPathCode(VarRowXac As String) As Integer
        Return CInt(Val(Split(Split(Split(VarRowXac, vbTab)(2), "/")(0), ",")(0)))
    End Function

End Class
