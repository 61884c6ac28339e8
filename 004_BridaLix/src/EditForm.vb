' Shows and edits the settings of the block at Common.PntList.GetIndex within the PickPnt point
' list. ActHyouji rebuilds the whole view from the per-index arrays IncH, IncV, PathCode and
' PathCodeSelect and from the point coordinates. The previous and next buttons change the index
' and then call ActHyouji again. The mode buttons, the combo box, the marker item and ExtCodeSet
' write back into those shared arrays and finish with RefreshOutPut, and all but the combo box
' call SetOld before changing block data. Button colour also holds state: a LightGreen button
' marks the current mode, and clicking it again applies that mode to the later blocks instead of
' the current one.
Partial Public Class EditForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents 区切りマーカーBToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Width given to Button1 to Button4 when Common.Geom.FlgTurn is set and two button pairs share
    ''' the row.
    ''' </summary>
    Dim BlockWidthTurn As Integer 'BoxWidthSmall,Normal
    ''' <summary>
    ''' Width given to Button1 and Button3 when FlgTurn is off and only the G90/G91 pair is shown.
    ''' </summary>
    Dim BlockWidthLinear As Integer 'BoxWidthLarge,Large
    Public ToolTips As ToolTip
    ''' <summary>
    ''' Set just before ActHyouji changes ComboBox1.SelectedIndex in code, so the next
    ''' SelectedIndexChanged event returns without writing PathCodeSelect or calling RefreshOutPut.
    ''' </summary>
    Private TgrRefCancel As Boolean
    Private LastRadR As Double
    Private LastClrR As Double

    ''' <summary>
    ''' Rebuilds the buttons, combo box and text box for the current index and is called again after
    ''' each navigation step.
    ''' </summary>
    Public Sub ActHyouji()

        ' Remembers the form that was active on entry so it can be reactivated at the end, after
        ' the control updates.
        Dim vForm As Form = Form.ActiveForm
        Dim n = Common.PntList.GetIndex

        '全てのボタンを押し色をニュートラルに                
        For Each Btx In {Button1, Button2, Button3, Button4}
            ' Every button starts neutral. The click handlers treat a button whose colour equals
            ' the form's BackColor as "not current" and use that to choose between setting this
            ' block and propagating to later blocks.
            Btx.BackColor = Me.BackColor
        Next

        Dim ActBtmList As New List(Of Button)

        ' In turn mode there are two absolute/incremental pairs: Button1/Button3 and
        ' Button2/Button4. Order decides which pair gets index 0 of the key arrays and is tied to
        ' IncH; the other pair is tied to IncV.
        If Common.Geom.FlgTurn Then
            Button1.Width = BlockWidthTurn
            Button3.Width = BlockWidthTurn
            Button2.Visible = True
            Button2.Width = BlockWidthTurn
            Button4.Visible = True
            Button4.Width = BlockWidthTurn

            If Common.Geom.Order Then
                Button1.Text = Common.Geom.KeyAbsArray(0)
                Button3.Text = Common.Geom.KeyIncArray(0)
                ' The incremental button of the pair is highlighted when the flag for this index
                ' is True, and the absolute button when it is False.
                ActBtmList.Add(IIf(IncH(n), Button3, Button1))
                Button2.Text = Common.Geom.KeyAbsArray(1)
                Button4.Text = Common.Geom.KeyIncArray(1)
                ActBtmList.Add(IIf(IncV(n), Button4, Button2))
            Else
                Button2.Text = Common.Geom.KeyAbsArray(0)
                Button4.Text = Common.Geom.KeyIncArray(0)
                ActBtmList.Add(IIf(IncH(n), Button4, Button2))
                Button1.Text = Common.Geom.KeyAbsArray(1)
                Button3.Text = Common.Geom.KeyIncArray(1)
                ActBtmList.Add(IIf(IncV(n), Button3, Button1))
            End If

            ToolTips.SetToolTip(Button1, "このブロックを" & Button1.Text & "に設定します")
            ToolTips.SetToolTip(Button3, "このブロックを" & Button3.Text & "に設定します")
            ToolTips.SetToolTip(Button2, "このブロックを" & Button2.Text & "に設定します")
            ToolTips.SetToolTip(Button4, "このブロックを" & Button4.Text & "に設定します")
        Else

            ' In linear mode one G90/G91 pair stands for both axes. Only IncH picks the
            ' highlighted button here, while the click handlers set IncH and IncV together.
            Button1.Width = BlockWidthLinear
            Button1.Text = "G90"
            Button3.Width = BlockWidthLinear
            Button3.Text = "G91"
            Button2.Visible = False
            Button4.Visible = False
            ActBtmList.Add(IIf(IncH(n), Button3, Button1))

            ToolTips.SetToolTip(Button1, "このブロックを" & Button1.Text & "に設定します")
            ToolTips.SetToolTip(Button3, "このブロックを" & Button3.Text & "に設定します")

        End If

        ' A highlighted button gets the "unify following blocks" tooltip because clicking it again
        ' propagates its mode.
        For Each Btx In ActBtmList
            Btx.BackColor = Color.LightGreen
            ToolTips.SetToolTip(Btx, "以降のブロックを" & Btx.Text & "に統一します")
        Next
        ComboBox1.Items.Clear()

        '╔══════════════════════════════════════╗
        '║テキストボックス書き換え              ║
        '╚══════════════════════════════════════╝
        TextBox1.Clear()
        ' The total is given as the last valid index: with 10 points and n = 3 this reads "Index :
        ' 3 of 9".
        TextBox1.Text = " Index : " & n & " of " & PickPnt.Count - 1
        ' PathCode(n) holds tab-separated entries. In each entry the first comma field is a
        ' numeric id into CrtPathCodeArray and the remaining fields are letter-plus-number tokens.
        Dim vPath = Split(PathCode(n), vbTab)

        Dim vPathCodeView As New List(Of String)
        For Each Var In vPath
            Dim vPathSpc = Split(Var, ",")
            vPathSpc(0) = Common.Geom.CrtPathCodeArray(Val(vPathSpc(0)))
            vPathCodeView.Add(vPathSpc(0))
            If UBound(vPathSpc) > 0 Then
                For i = 1 To UBound(vPathSpc)
                    ' SplitTrailingNumber puts a space before the trailing number, so "H12.5"
                    ' becomes "H 12.5". H and V are then renamed through KeyExtArray and the
                    ' number is formatted with NumNC.
                    Dim vPointSprt = Split(SplitTrailingNumber(vPathSpc(i)), " ")
                    vPathSpc(i) = Replace(Replace(vPointSprt(0), "H", Common.Geom.KeyExtArray(0)), "V", Common.Geom.KeyExtArray(1))
                    vPathSpc(i) &= NumNC(vPointSprt(1))
                Next
            End If
            ' One combo item per tab-separated entry, so an item's index matches the entry
            ' position that PathCodeSelect stores.
            ComboBox1.Items.Add(Join(vPathSpc, " "))
        Next
        '選択を変更する
        TgrRefCancel = True
        ' Assigning SelectedIndex here raises SelectedIndexChanged, which consumes the flag set
        ' just above.
        ComboBox1.SelectedIndex = PathCodeSelect(n)
        Dim shText As New List(Of String)
        shText.Add(vbCrLf & "  Code : " & Join(vPathCodeView.ToArray, ","))
        shText.Add("CodeID : " & PathCodeSelect(n))
        ' The first point has no predecessor, so no axis deltas or distance are shown for it.
        If n <> 0 Then
            Dim Xdlt = PickPnt(n).X - PickPnt(n - 1).X
            ' The delta is scaled by AxisRngArr. When the scale is not 1, the raw delta is added
            ' in parentheses: Xdlt 2 with scale 0.5 shows the NumNC forms of 1 and then (2).
            Dim ShowX As String = " Axis" & Common.Geom.KeyAbsArray(0) & " : " & NumNC(Xdlt * Common.Geom.AxisRngArr(0))
            If Common.Geom.AxisRngArr(0) <> 1 Then ShowX &= "(" & NumNC(Xdlt) & ")"

            Dim Ydlt = PickPnt(n).Y - PickPnt(n - 1).Y
            Dim ShowY As String = " Axis" & Common.Geom.KeyAbsArray(1) & " : " & NumNC(Ydlt * Common.Geom.AxisRngArr(1))
            If Common.Geom.AxisRngArr(1) <> 1 Then ShowY &= "(" & NumNC(Ydlt) & ")"

            ' Order decides whether the X line is printed before or after the Y line.
            If Common.Geom.Order Then shText.Add(ShowX)
            shText.Add(ShowY)
            If Common.Geom.Order = False Then shText.Add(ShowX)
            shText.Add("Distance : " & NumNC(PickPnt(n - 1).Distance(PickPnt(n))))
        End If
        TextBox1.AppendText(Join(shText.ToArray, vbCrLf))

        ' The null-conditional call skips reactivation when no form was active on entry.
        vForm?.Activate()

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Skips exactly one event after a change made in code and clears the flag, so the next
        ' user change is handled.
        If TgrRefCancel Then TgrRefCancel = False : Exit Sub
        Dim n = Common.PntList.GetIndex
        PathCodeSelect(n) = ComboBox1.SelectedIndex
        RefreshOutPut()
    End Sub

    ''' <summary>
    ''' Scans suffixes from the empty one up to the whole string, and each numeric suffix overwrites
    ''' the last, so the longest numeric suffix wins. For "X-3.5" the suffix "-3.5" is numeric and
    ''' "X-3.5" is not, so the result is "X -3.5". With no numeric suffix the delimiter is simply
    ''' appended.
    ''' </summary>
    Private Function SplitTrailingNumber(Var As String, Optional Dlm As String = " ") As String
        Dim vPointNum As String = ""
        Dim vLen = Len(Var)
        For i = 0 To vLen
            Dim vAt = Len(Var) - i
            Dim vText = Var.Substring(vAt)
            If IsNumeric(vText) Then vPointNum = vText
        Next
        Return Var.Substring(0, Len(Var) - Len(vPointNum)) & Dlm & vPointNum
    End Function

    Private Sub EditForm_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
    End Sub

    Private Sub EditForm_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter
    End Sub

    Private Sub EditForm_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        ' Hides on mouse leave only when TgrHide is set and CheckFormOn(Me) returns False.
        If TgrHide = False Then Exit Sub
        If CheckFormOn(Me) = False Then
            ActHide()
        End If

    End Sub

    Private Sub EditForm_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        If TgrHide Then ActHide()
    End Sub

    ''' <summary>
    ''' Closes all three context menus before hiding the form so none stays open over the hidden
    ''' form.
    ''' </summary>
    Private Sub ActHide()
        ContextMenuStrip1.Hide()
        ContextMenuStrip2.Hide()
        ContextMenuStrip3.Hide()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' If the button is neutral, it sets the current block to absolute on this pair's axis and
    ''' highlights the button. If the button is already highlighted, it sets absolute on every block
    ''' after the current one and leaves the current block as it is.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim n = Common.PntList.GetIndex
        If Button1.BackColor = Me.BackColor Then
            SetOld()
            ' Button1 is tied to IncH when Order is set and to IncV otherwise. In linear mode it
            ' covers both flags.
            If Common.Geom.FlgTurn Then
                If Common.Geom.Order Then
                    IncH(n) = False
                Else
                    IncV(n) = False
                End If
            Else
                IncH(n) = False
                IncV(n) = False
            End If

            Button1.BackColor = Color.LightGreen
            Button3.BackColor = Me.BackColor
            ToolTips.SetToolTip(Button1, "以降のブロックを" & Button1.Text & "統一します")
            ToolTips.SetToolTip(Button3, "このブロックを" & Button3.Text & "に設定します")
            ' The pop-up tooltip appears only when the call came from Button1 itself.
            If sender Is Button1 Then ToolTips.Show("以降のブロックを" & Button1.Text & "統一します", Button1)

            RefreshOutPut()

        Else
            SetOld()
            ' The loop is empty when n is the last point, so nothing changes.
            For i = n + 1 To PickPnt.Count - 1
                If Common.Geom.FlgTurn And Common.Geom.Order Then
                    IncH(i) = False
                ElseIf Common.Geom.FlgTurn Then
                    IncV(i) = False
                Else
                    IncH(i) = False
                    IncV(i) = False
                End If
            Next

            RefreshOutPut()
        End If
        Me.ActiveControl = TextBox1
    End Sub

    ''' <summary>
    ''' Mirrors Button1_Click with True, meaning incremental. RefreshOutPut runs once after either
    ''' branch.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim n = Common.PntList.GetIndex
        If Button3.BackColor = Me.BackColor Then
            SetOld()
            If Common.Geom.FlgTurn Then
                If Common.Geom.Order Then
                    IncH(n) = True
                Else
                    IncV(n) = True
                End If
            Else
                IncH(n) = True
                IncV(n) = True
            End If

            Button3.BackColor = Color.LightGreen
            Button1.BackColor = Me.BackColor
            ToolTips.SetToolTip(Button3, "以降のブロックを" & Button3.Text & "統一します")
            ToolTips.SetToolTip(Button1, "このブロックを" & Button1.Text & "に設定します")
            If sender Is Button3 Then ToolTips.Show("以降のブロックを" & Button3.Text & "統一します", Button3)

        Else
            SetOld()
            For i = n + 1 To PickPnt.Count - 1
                If Common.Geom.FlgTurn And Common.Geom.Order Then
                    IncH(i) = True
                ElseIf Common.Geom.FlgTurn Then
                    IncV(i) = True
                Else
                    IncH(i) = True
                    IncV(i) = True
                End If
            Next
        End If
        RefreshOutPut()
        Me.ActiveControl = TextBox1
    End Sub

    ''' <summary>
    ''' Button2 is visible only in turn mode, so FlgTurn is not checked here. It is tied to IncV
    ''' when Order is set and to IncH otherwise, the opposite axis from Button1.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim n = Common.PntList.GetIndex
        If Button2.BackColor = Me.BackColor Then
            SetOld()
            If Common.Geom.Order Then
                IncV(n) = False
            Else
                IncH(n) = False
            End If
            Button2.BackColor = Color.LightGreen
            Button4.BackColor = Me.BackColor
            ToolTips.SetToolTip(Button2, "以降のブロックを" & Button2.Text & "統一します")
            ToolTips.SetToolTip(Button4, "このブロックを" & Button4.Text & "に設定します")
            If sender Is Button2 Then ToolTips.Show("以降のブロックを" & Button2.Text & "統一します", Button2)

        Else
            SetOld()
            For i = n + 1 To PickPnt.Count - 1
                If Common.Geom.Order Then
                    IncV(i) = False
                Else
                    IncH(i) = False
                End If
            Next

        End If
        RefreshOutPut()
        Me.ActiveControl = TextBox1
    End Sub

    ''' <summary>
    ''' Mirrors Button2_Click with True, meaning incremental, on the same axis as Button2.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim n = Common.PntList.GetIndex
        If Button4.BackColor = Me.BackColor Then
            SetOld()
            If Common.Geom.Order Then
                IncV(n) = True
            Else
                IncH(n) = True
            End If
            Button4.BackColor = Color.LightGreen
            Button2.BackColor = Me.BackColor
            ToolTips.SetToolTip(Button4, "以降のブロックを" & Button4.Text & "統一します")
            ToolTips.SetToolTip(Button2, "このブロックを" & Button2.Text & "に設定します")

            If sender Is Button4 Then ToolTips.Show("以降のブロックを" & Button4.Text & "統一します", Button4)
        Else
            SetOld()
            For i = n + 1 To PickPnt.Count - 1
                If Common.Geom.Order Then
                    IncV(i) = True
                Else
                    IncH(i) = True
                End If
            Next

        End If
        RefreshOutPut()
        Me.ActiveControl = TextBox1
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ContextMenuStrip1.Show(Cursor.Position)
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ContextMenuStrip2.Show(Cursor.Position)
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ContextMenuStrip3.Show(Cursor.Position)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        ' Steps back with wrap-around: from index 0 with 5 points it moves to index 4.
        Dim gid As Integer = Common.PntList.GetIndex - 1
        If gid = -1 Then gid = PickPnt.Count - 1
        Common.PntList.SetIndex(gid)
        ActHyouji()

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        ' Steps forward with wrap-around: from the last index it moves back to 0.
        Dim gid As Integer = Common.PntList.GetIndex + 1
        If gid >= PickPnt.Count Then gid = 0
        Common.PntList.SetIndex(gid)
        ActHyouji()

    End Sub

    ''' <summary>
    ''' Opens a modal VolConsole with the default text and step and reads ResultCstr after it
    ''' closes. The dialog is disposed only after the result has been read. An empty title is
    ''' replaced by a generic prompt.
    ''' </summary>
    Private Function NumInput(VarTitle As String, VarDeffalt As String, Optional VarStep As Single = 1) As String
        Dim f As New VolConsole
        With f
            If VarTitle = "" Then VarTitle = "数値を入力してください"
            .Title = VarTitle
            .TopMost = True
            .TextBox1.Text = VarDeffalt

            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With
        Dim D_Result As String = f.ResultCstr
        f.Dispose()
        Return D_Result
    End Function

    ''' <summary>
    ''' Same dialog flow as NumInput, but it returns ThroughReturn instead of ResultCstr.
    ''' </summary>
    Private Function NumInputThrough(Title As String, Deff As String, Optional VarStep As Single = 1) As String
        Dim f As New VolConsole
        If Title = "" Then Title = "数値を入力してください"
        f.Title = Title
        f.TopMost = True
        f.TextBox1.Text = Deff

        f.VolStep = Val(VarStep)
        f.ShowDialog(Me)
        Dim D_Result As String = f.ThroughReturn
        f.Dispose()
        Return D_Result
    End Function

    Private Sub 削除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 削除ToolStripMenuItem.Click
        RemoveBlock(-1)
    End Sub

    Private Sub 削除ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles 削除ToolStripMenuItem.MouseHover
        Dim VoText As String = "このブロックを削除"
        Dim VoPoint As Point = PointToClient(Cursor.Position)
        ' The tooltip is placed 50 pixels to the right of the cursor, in form client coordinates,
        ' so it does not cover the menu item.
        VoPoint.X += 50
        ToolTips.Show(VoText, Me, VoPoint)
    End Sub

    Private Sub 削除ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles 削除ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        Common.PntList.ActOrderUp()
    End Sub

    Private Sub ToolStripMenuItem2_MouseHover(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.MouseHover
        Dim VoText As String = "ブロックの順位を上げる"
        Dim VoPoint As Point = PointToClient(Cursor.Position)
        VoPoint.X += 50
        ToolTips.Show(VoText, Me, VoPoint)
    End Sub

    Private Sub ToolStripMenuItem2_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        Common.PntList.ActOrderDown()
    End Sub

    Private Sub ToolStripMenuItem3_MouseHover(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.MouseHover
        Dim VoText As String = "ブロックの順位を下げる"
        Dim VoPoint As Point = PointToClient(Cursor.Position)
        VoPoint.X += 50
        ToolTips.Show(VoText, Me, VoPoint)
    End Sub

    Private Sub ToolStripMenuItem3_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub タテヨコ分解ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles タテヨコ分解ToolStripMenuItem1.Click
        Common.PntList.TateYokoAct()
    End Sub

    Private Sub ヨコタテ分解ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ヨコタテ分解ToolStripMenuItem1.Click
        Common.PntList.YokoTateAct()
    End Sub

    ''' <summary>
    ''' Asks for a new value for Key, offering the nearest earlier value as the default, and writes
    ''' it into ExtPathCode for the current block. After SeparateClm, the items are separated by "_"
    ''' and each item holds key and value separated by "\".
    ''' </summary>
    Private Sub ExtCodeSet(Key As String, Optional VarUnit As Single = 100)
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim n = Math.Min(Common.PntList.GetIndex, PickPnt.Count - 1) ' the append line takes the last point
        Dim StmpStr As String = ""
        ' Walks back from the current block toward block 0 and stops at the first block whose
        ' extended code has Key. Inside one block a later match overwrites an earlier one.
        For i = 0 To n
            Dim Id = n - i
            Dim vPath = Split(Common.SeparateClm(Replace(ExtPathCode(Id), "<_", "<")), "_")
            For Each Var In vPath
                Dim vSpc = Split(Var, "\")
                If vSpc(0) = Key Then StmpStr = vSpc(1)
            Next
            If StmpStr <> "" Then Exit For
        Next
        If StmpStr = "" Then StmpStr = "0"

        ' Val turns non-numeric input into 0, which then triggers the exit below. The number is
        ' stored as a String so it can be compared with the default text.
        Dim vInput As String = Val(NumInput(Key & "値をセットしてください", StmpStr, VarUnit))
        ' Nothing is changed when the input is zero or the same as the offered default, and in
        ' that case SetOld is not called.
        If vInput = 0 Or vInput = StmpStr Then Exit Sub

        Dim vOutput As String = Key & vInput

        SetOld()

        Dim vTmpStr As New List(Of String)
        Dim vTgr As Boolean = False
        For Each str As String In Split(Common.SeparateClm(Replace(ExtPathCode(n), "<_", "<")), "_")
            If str <> "" Then
                Dim vSpr = Split(str, "\")
                If vSpr(0) = Key Then
                    vTmpStr.Add(vOutput)
                    vTgr = True
                Else
                    ' Joining with "" removes the "\" separator, so "F\100" is written back as
                    ' "F100".
                    vTmpStr.Add(Join(vSpr, ""))
                End If
            End If
        Next
        ' If Key was not present in this block, the new token is appended at the end.
        If vTgr = False Then vTmpStr.Add(vOutput)
        ' The rebuilt block is stored as space-separated tokens such as "F100 S2000".
        ExtPathCode(n) = Join(vTmpStr.ToArray, " ")
        RefreshOutPut()
    End Sub

    ''' <summary>
    ''' Toggles the section-break marker in ExtPathCode of the previous block, index minus 1, which
    ''' marks a break between that block and this one. At index 0 there is no previous block, so it
    ''' exits.
    ''' </summary>
    Private Sub 区切りマーカーBToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 区切りマーカーBToolStripMenuItem.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        If Common.PntList.GetIndex <= 0 Then Exit Sub
        SetOld()
        Dim n = Common.PntList.GetIndex - 1
        Dim Marker As String = "(----SectionBreak----)"

        If ExtPathCode(n).IndexOf(Marker) <> -1 Then
            ' The space-prefixed form is removed first so no separator space is left behind. Then
            ' the bare marker is removed, which covers a marker at the start of the string.
            ExtPathCode(n) = Replace(ExtPathCode(n), " " & Marker, "")
            ExtPathCode(n) = Replace(ExtPathCode(n), Marker, "")
        Else
            ' A leading space is added only when the string already has content, so an empty entry
            ' holds just the marker.
            If ExtPathCode(n) <> "" Then
                Marker = " " & Marker
            End If
            ExtPathCode(n) &= Marker
        End If


        RefreshOutPut()

    End Sub

    Private Sub 区切りマーカーBToolStripMenuItem_MouseEnter(sender As Object, e As EventArgs) Handles 区切りマーカーBToolStripMenuItem.MouseEnter
        区切りマーカーBToolStripMenuItem.ToolTipText = "前のブロックとこのブロックの間に区切りを挿入" & vbCrLf & "既に挿入されている場合は削除" & vbCrLf & "NCデータで区切りエフェクトが挿入される"
    End Sub

    ''' <summary>
    ''' Performs the same marker toggle on block index minus 1 as the 区切りマーカーB handler above.
    ''' </summary>
    Private Sub 区切り挿入ToolStripMenuItem1_Click(sender As Object, e As EventArgs)
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        If Common.PntList.GetIndex <= 0 Then Exit Sub
        SetOld()

        Dim n = Common.PntList.GetIndex - 1
        Dim Marker As String = "(----SectionBreak----)"

        If ExtPathCode(n).IndexOf(Marker) <> -1 Then
            ExtPathCode(n) = Replace(ExtPathCode(n), " " & Marker, "")
            ExtPathCode(n) = Replace(ExtPathCode(n), Marker, "")
        Else
            If ExtPathCode(n) <> "" Then
                Marker = " " & Marker
            End If
            ExtPathCode(n) &= Marker
        End If

        RefreshOutPut()

    End Sub

    Private Sub 区切り挿入ToolStripMenuItem1_MouseHover(sender As Object, e As EventArgs)
        Dim VoText As String = "前のブロックとこのブロックの間に区切りを挿入" & vbCrLf & "既に挿入されている場合は削除" & vbCrLf & "NCデータで区切りエフェクトが挿入されます"
        Dim VoPoint As Point = PointToClient(Cursor.Position)
        VoPoint.X += 50
        ToolTips.Show(VoText, Me, VoPoint)
    End Sub

    Private Sub 区切り挿入ToolStripMenuItem1_MouseLeave(sender As Object, e As EventArgs)
        ToolTips.Hide(Me)
    End Sub

End Class
