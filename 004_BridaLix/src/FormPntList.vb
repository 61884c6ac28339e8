' Lists the point/path data as text, highlights the block for the current index, and keeps a
' floating EditForm and balloon tip next to that block. It also scales, rotates or mirrors all of
' the data at once. The code shares module-level state with the rest of the program: PickPnt holds
' the points, PathCode holds each segment's code, PathCodeSelect picks which code alternative is
' active, and SrcRowHead gives the first text character of each block. Each PathCode entry holds
' tab-separated alternatives of comma-separated fields, and the first field is the segment type.
' Each transform calls SetOld before it changes any point, then calls RefreshOutPut and
' PntList.IndexChange so the text and the highlight are rebuilt from the new data.
Option Explicit On
Imports System.Runtime.InteropServices
Partial Public Class FormPntList
    Inherits System.Windows.Forms.Form

    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button

#Region "変数定義"
    ''' <summary>
    ''' Created once in Load and reused. IndexChange shows, hides and positions it beside the
    ''' highlighted block.
    ''' </summary>
    Dim fEdit As EditForm

    Dim _buttonToolTip As ToolTip
    Dim _richTextToolTip As ToolTip
    Dim CrtIndex As Integer
    ''' <summary>
    ''' Win32 vertical-scroll message. A wParam of 0 scrolls up one line and a wParam of 1 scrolls
    ''' down one line.
    ''' </summary>
    Const WM_VSCROLL As Integer = &H115

    ''' <summary>
    ''' Returns the direction of segment ID at its end point PickPnt(ID), or NaN for a type other
    ''' than 0-3. ID must be at least 1, because the segment starts at PickPnt(ID - 1).
    ''' </summary>
    Private Function GetExAng(ByVal ID As Integer) As Double
        Dim Spl() As String
        Dim C As Point2D
        ' Takes the active alternative of segment ID's code and splits it into fields. A
        ' non-numeric type field becomes 0 through Val, so it is treated as a line.
        Spl = Split(Split(PathCode(ID), vbTab)(PathCodeSelect(ID)), ",")
        GetExAng = Double.NaN
        Select Case Val(Spl(0))
            Case 0, 1
                GetExAng = GetAng(PickPnt(ID).X - PickPnt(ID - 1).X, PickPnt(ID).Y - PickPnt(ID - 1).Y)
            Case 2
                If Spl(1).Substring(0, 1) = "R" Then
                    ' With an "R" field, the arc center comes from the two end points and the
                    ' radius. The tangent is the radius vector at the end turned a quarter turn:
                    ' minus for type 2 and plus for type 3.
                    C = GetCenterCW(PickPnt(ID - 1), PickPnt(ID), Val(Spl(1).Substring(1)))
                    GetExAng = AngMod(GetAng(PickPnt(ID).X - C.X, PickPnt(ID).Y - C.Y) - Math.PI / 2)
                Else
                    ' Here the offset fields are measured from the start point, so D1 and D2 give
                    ' the center minus the end. Example: start (0,0), end (10,0), offsets 5 and 0
                    ' give D1 = -5, so the radius vector (-D1,-D2) is (5,0).
                    Dim D1 As Double = PickPnt(ID - 1).X + Val(Spl(1).Substring(1)) - PickPnt(ID).X
                    Dim D2 As Double = PickPnt(ID - 1).Y + Val(Spl(2).Substring(1)) - PickPnt(ID).Y
                    GetExAng = AngMod(GetAng(-D1, -D2) - Math.PI / 2)
                End If
            Case 3
                If Spl(1).Substring(0, 1) = "R" Then
                    C = GetCenterCCW(PickPnt(ID - 1), PickPnt(ID), Val(Spl(1).Substring(1)))
                    GetExAng = AngMod(GetAng(PickPnt(ID).X - C.X, PickPnt(ID).Y - C.Y) + Math.PI / 2)
                Else
                    Dim D1 As Double = PickPnt(ID - 1).X + Val(Spl(1).Substring(1)) - PickPnt(ID).X
                    Dim D2 As Double = PickPnt(ID - 1).Y + Val(Spl(2).Substring(1)) - PickPnt(ID).Y
                    GetExAng = AngMod(GetAng(-D1, -D2) + Math.PI / 2)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Returns the direction of segment ID + 1 at its start point PickPnt(ID). It is the
    ''' counterpart of GetExAng, so the two can be compared at a shared vertex.
    ''' </summary>
    Private Function GetInAng(ByVal ID As Integer) As Double
        Dim Spl() As String
        Dim C As Point2D
        Spl = Split(Split(PathCode(ID + 1), vbTab)(PathCodeSelect(ID + 1)), ",")
        GetInAng = Double.NaN
        Select Case Val(Spl(0))
            Case 0, 1
                GetInAng = GetAng(PickPnt(ID + 1).X - PickPnt(ID).X, PickPnt(ID + 1).Y - PickPnt(ID).Y)
            Case 2
                If Spl(1).Substring(0, 1) = "R" Then
                    C = GetCenterCW(PickPnt(ID), PickPnt(ID + 1), Val(Spl(1).Substring(1)))
                    GetInAng = AngMod(GetAng(PickPnt(ID).X - C.X, PickPnt(ID).Y - C.Y) - Math.PI / 2)
                Else
                    ' The offsets are already the center minus the start point, so negating them
                    ' gives the radius vector at the start with no subtraction.
                    GetInAng = AngMod(GetAng(-Val(Spl(1).Substring(1)), -Val(Spl(2).Substring(1))) - Math.PI / 2)
                End If
            Case 3
                If Spl(1).Substring(0, 1) = "R" Then
                    C = GetCenterCCW(PickPnt(ID), PickPnt(ID + 1), Val(Spl(1).Substring(1)))
                    GetInAng = AngMod(GetAng(PickPnt(ID).X - C.X, PickPnt(ID).Y - C.Y) + Math.PI / 2)
                Else
                    GetInAng = AngMod(GetAng(-Val(Spl(1).Substring(1)), -Val(Spl(2).Substring(1))) + Math.PI / 2)
                End If
        End Select
    End Function

    Public Sub SetParameter()

    End Sub
    ''' <summary>
    ''' Reads the current index, highlights its text block, updates the append/insert button, and
    ''' shows, moves or hides the edit form. It ends by showing a balloon tip near the block.
    ''' </summary>
    Public Sub IndexChange()

        Dim ID As Integer = GetIndex()
        CrtIndex = ID
        Caption = "Index=" & ID.ToString
        If _richTextToolTip IsNot Nothing Then _richTextToolTip.Active = False

        With RichTextBox1
            ' Redraw stays suspended while the whole text is reset to the plain background. Every
            ' exit path below must reach ResumeRedraw.
            SuspendRedraw(CType(RichTextBox1, Control))
            .SelectAll()
            .SelectionBackColor = .BackColor

            Dim i1 As Integer
            Dim i2 As Integer
            Dim i2b As Integer
            ' A block runs from its own head up to the character before the next head. Example:
            ' heads 10 and 25 give i2 = 24 and a length of 14. A negative length means there is no
            ' text for this index.
            i1 = SrcRowHead(ID)
            i2 = SrcRowHead(ID + 1) - 1
            i2b = i2 - i1

            If i2b >= 0 Then
                .SelectionStart = i1
                .SelectionLength = i2b
                .SelectionBackColor = Color.DarkGreen
                .SelectionLength = 0
                ' Scrolls the block into view, then moves it three lines down from the top for
                ' context. If that pushes it below the form's visible height, it scrolls back to
                ' the caret.
                .ScrollToCaret()
                ScrollRichTextBoxUp(CType(RichTextBox1, RichTextBox), 3)
                If .GetPositionFromCharIndex(i1).Y > Me.Height - 70 Then
                    .ScrollToCaret()
                End If

                ' Redraw resumes before PictRevAct and before any other form is shown.
                ResumeRedraw(CType(RichTextBox1, Control))
                If PickPnt IsNot Nothing Then
                    PictRevAct(Nothing)
                    ' The caret sits at i1 after the selection collapses. At the end of the text,
                    ' new data is appended; anywhere else it is inserted.
                    If RichTextBox1.SelectionStart = Len(RichTextBox1.Text) Then
                        Button7.BackColor = Color.DarkCyan
                        Button7.Text = "追加"
                    Else
                        Button7.BackColor = Color.DarkGoldenrod
                        Button7.Text = "挿入"
                    End If

                    If fEdit IsNot Nothing Then
                        If Not fEdit.TgrHide Then
                            If fEdit.Visible Then
                                If PickPnt Is Nothing Then
                                    fEdit.Hide()
                                ElseIf PickPnt.Count = 0 Or PickPnt.Count = ID Then
                                    fEdit.Hide()
                                End If
                            Else
                                If PickPnt IsNot Nothing Then
                                    If PickPnt.Count <> 0 And PickPnt.Count <> ID Then
                                        ' Records the active form before showing fEdit and
                                        ' reactivates it afterward, so showing the editor does not
                                        ' take focus.
                                        Dim ActF As Form = Form.ActiveForm
                                        fEdit.StartPosition = FormStartPosition.Manual
                                        fEdit.Width = MyConsole.Width

                                        Dim tVar As Point = RichTextBox1.GetPositionFromCharIndex(i1)
                                        tVar = RichTextBox1.PointToScreen(tVar)

                                        Dim ScrH As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
                                        ' The editor goes to the left of this form at the block's
                                        ' screen height. If there is no room on the left, it goes
                                        ' at this form's left edge at the bottom of the screen,
                                        ' and this form shrinks so the two do not overlap.
                                        Dim tX As Integer = Me.Left - MyConsole.Width
                                        Dim tY As Integer = tVar.Y
                                        If tX < 0 Then
                                            tX = Me.Left
                                            tY = ScrH - fEdit.Height
                                            Me.Height = ScrH - Me.Top - fEdit.Height
                                        End If
                                        ' Keeps the editor's bottom edge inside the primary
                                        ' screen's working area.
                                        If tY + fEdit.Height > ScrH Then tY = ScrH - fEdit.Height
                                        fEdit.Top = tY
                                        fEdit.Left = tX
                                        fEdit.Show(Me)
                                        ActF?.Activate()
                                    End If
                                End If

                            End If
                        End If
                        If fEdit.Visible Then
                            ' Hides the editor and returns without a tooltip when no point is
                            ' selected.
                            If ID = PickPnt.Count Then
                                fEdit.Visible = False
                                Exit Sub
                            Else
                                If CheckFormOn(PntList) Or CheckFormOn(MyPict) Then

                                    Dim tVar As Point = RichTextBox1.GetPositionFromCharIndex(i1)
                                    tVar = RichTextBox1.PointToScreen(tVar)
                                    fEdit.Top = tVar.Y

                                    Dim ScrH As Integer = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
                                    Dim tX As Integer = Me.Left - MyConsole.Width
                                    Dim tY As Integer = tVar.Y
                                    If tX < 0 Then
                                        tX = Me.Left
                                        tY = ScrH - fEdit.Height
                                        Me.Height = ScrH - Me.Top - fEdit.Height
                                    End If
                                    ' fEdit.Top was just set to tVar.Y, so this check clamps the
                                    ' same way the branch above does.
                                    If fEdit.Top + fEdit.Height > ScrH Then tY = ScrH - fEdit.Height
                                    fEdit.Top = tY
                                    fEdit.Left = tX

                                End If
                                fEdit.ActHyouji()

                            End If
                        End If
                        Dim msg As String
                        ToolTip1.Hide(RichTextBox1)
                        msg = "ブロック " & ID & " が選択されています" & vbCrLf & "再度クリックするとカーソルがメニューに移動します"
                        ' When no block is selected, the tip explains that selecting a block
                        ' brings up the menu.
                        If ID = PickPnt.Count Then msg = "ブロックが選択されていません" & vbCrLf & "ブロックを選択するとメニューが表示されます"

                        ' Anchors the tip near the end of the block: 20 px left and 70 px up. If
                        ' the position is past the right edge, X is pulled back to the width minus
                        ' 20.
                        Dim tVar2 As Point = RichTextBox1.GetPositionFromCharIndex(i2)
                        tVar2.X -= 20
                        If tVar2.X > RichTextBox1.Width Then tVar2.X = RichTextBox1.Width - 20
                        tVar2.Y -= 70
                        ToolTip1.Show(msg, RichTextBox1, tVar2)
                    End If

                End If
            Else
                ResumeRedraw(CType(RichTextBox1, Control))
            End If

        End With
    End Sub
    ''' <summary>
    ''' Sends one line-up scroll message per line. The Down variant sends line-down messages.
    ''' </summary>
    Private Sub ScrollRichTextBoxUp(ByVal rtb As RichTextBox, ByVal lines As Integer)
        For x As Integer = 1 To lines
            SendMessage(rtb.Handle, WM_VSCROLL, 0, 0)
        Next
    End Sub

    Private Sub ScrollRichTextBoxDown(ByVal RTB As RichTextBox, ByVal Lines As Integer)
        For i As Integer = 1 To Lines
            SendMessage(RTB.Handle, WM_VSCROLL, 1, 0)
        Next
    End Sub

    ''' <summary>
    ''' Moves the mouse pointer to the center of the edit form, but only while that form is visible.
    ''' </summary>
    Public Sub CursorJump()
        If fEdit IsNot Nothing Then
            If fEdit.Visible Then
                Dim PJ As Point = fEdit.Location
                PJ.X += fEdit.Width / 2
                PJ.Y += fEdit.Height / 2
                Cursor.Position = PJ
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits off the longest suffix that IsNumeric accepts and joins it to the rest with Dlm.
    ''' Example: "AB12" gives "AB 12". A suffix is kept even if a shorter one is not numeric, and
    ''' with no numeric suffix the result is Var &amp; Dlm.
    ''' </summary>
    Private Function SplitTrailingNumber(ByVal Var As String, Optional ByVal Dlm As String = " ") As String
        SplitTrailingNumber = ""
        For i As Integer = 0 To Len(Var)
            Dim j As Integer = Len(Var) - i
            Dim t1 As String = Var.Substring(j)
            If IsNumeric(t1) Then SplitTrailingNumber = t1
        Next
        SplitTrailingNumber = Var.Substring(0, Len(Var) - Len(SplitTrailingNumber)) & Dlm & SplitTrailingNumber
    End Function
#End Region

    Private Sub FormPntList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RichTextBox1.Clear()

        ' The PathEdit setting is compared without regard to case, and the default "OFF" leaves
        ' TgrPath False.
        TgrPath = LCase(GetCnf("PathEdit", "OFF")) = "on"
        TgrInsert = False
        _buttonToolTip = New ToolTip()
        _buttonToolTip.InitialDelay = 100
        _buttonToolTip.SetToolTip(Button1, "データ表示のPath/Pointを切り替えます")
        _buttonToolTip.SetToolTip(Button3, "データ全体を変形、編集します")
        _buttonToolTip.SetToolTip(Button4, "保存などデータの操作を行います")
        _buttonToolTip.SetToolTip(Button2, "外部のツールを呼び出し実行します")
        _buttonToolTip.SetToolTip(Button7, "追加/挿入の切換え")

        _richTextToolTip = New ToolTip()
        _richTextToolTip.InitialDelay = 1
        Dim s As String = "左クリック→ブロック選択,-ブロック選択でメニューが表示されます,中クリック→挿入/追加切替,右クリック→メニュー表示,コロコロ→選択切り替え"
        _richTextToolTip.SetToolTip(RichTextBox1, Replace(s, ",", vbCrLf))
        ' Guarded so a second Load reuses the existing editor instead of replacing it.
        If fEdit Is Nothing Then
            fEdit = New EditForm
        End If
        fEdit.TgrHide = UCase(GetCnf("HideEditConsole", "OFF")) = "ON"

        Me.ToolTip1.InitialDelay = 10
        Me.ToolTip1.IsBalloon = True

        ' The tools button is shown only when at least one add-on tool is registered.
        If ToolsAddOn Is Nothing OrElse ToolsAddOn.Count = 0 Then
            Button2.Visible = False
        Else
            Button2.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' The form widens to 400 px while in use and drops back to 240 px when deactivated. ActWidth
    ''' keeps the text box in step each time.
    ''' </summary>
    Private Sub FormPntList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Width = 400

        ActWidth()
        Activate()
    End Sub

    Private Sub FormPntList_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Width = 240
        ActWidth()
    End Sub

    Private Sub GroupBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Width = 400
        ActWidth()
    End Sub

    Private Sub RichTextBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.MouseEnter
        Activate()
        Width = 400
        ActWidth()
        ActiveControl = RichTextBox1
        _richTextToolTip.Active = True
    End Sub
    Private Sub ActWidth()
        ' Keeps the text box 10 px narrower than the form.
        RichTextBox1.Width = Width - 10
    End Sub

    Private Sub FormPntList_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' After every move, the form stretches down to the bottom of the primary screen's working
        ' area.
        Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Top
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Switches the text between the Path and Point views, then rebuilds the text and refreshes
        ' the picture.
        TgrPath = Not (TgrPath)
        RefreshOutPut()
        PictRevAct(Nothing)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        TgrPath = True
        RefreshOutPut()
        PictRevAct(Nothing)
    End Sub

    ''' <summary>
    ''' Scales every point about a chosen center, with a separate percentage for each axis, after a
    ''' confirmation dialog.
    ''' </summary>
    Sub ActZoom()
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        Dim K1 As String = Geom.KeyAbsArray(0)
        Dim K2 As String = Geom.KeyAbsArray(1)

        Dim D1 As Double = Val(NumInput(K1 & "軸の倍率(%)", "100.", 1))
        ' The second axis defaults to the reciprocal of the first. Example: 200% suggests 50%,
        ' which keeps the area unchanged.
        Dim D2 As Double = Val(NumInput(K2 & "軸の倍率(%)", CStr(Math.Round(10000 / D1, 6)), 1))

        ' A zero factor on either axis aborts the operation, which also covers an empty or
        ' non-numeric entry.
        If D1 = 0 Or D2 = 0 Then Exit Sub
        Dim P1 As Double = Val(NumInput(K1 & "軸 拡縮中心", "0", 1))
        Dim P2 As Double = Val(NumInput(K2 & "軸 拡縮中心", "0", 1))

        Dim SL As New List(Of String)
        SL.Add(Join({K1, "軸倍率=", NumNC(D1), "%"}, ""))
        SL.Add(Join({K1, "軸 拡縮基準座標=", NumNC(P1)}, ""))
        SL.Add(Join({K2, "軸倍率=", NumNC(D2), "%"}, ""))
        SL.Add(Join({K2, "軸 拡縮基準座標=", NumNC(P2)}, ""))
        Dim msg As String = Join(SL.ToArray(), vbCrLf)
        If MsgBox(msg, vbOKCancel, "確認") = vbCancel Then Exit Sub

        D1 /= 100
        D2 /= 100

        ' The center is entered in display coordinates and converted to the coordinates that
        ' PickPnt uses.
        P1 = PicPosX(P1)
        P2 = PicPosY(P2)
        SetOld()
        For i As Integer = 0 To PickPnt.Count - 1
            ' Example: X = 30, center 10, 150% gives (30 - 10) * 1.5 + 10 = 40. The path codes are
            ' left as they are.
            Dim X1 As Double = (PickPnt(i).X - P1) * D1
            Dim Y1 As Double = (PickPnt(i).Y - P2) * D2
            Dim Tmp As Point2D = Nothing
            Tmp.SetXY(X1 + P1, Y1 + P2)
            PickPnt(i) = Tmp
        Next

        RefreshOutPut()
        PntList.IndexChange()
    End Sub
    Sub ActSpin()
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        ' Positive entries turn in the configured direction. For CW the sign is flipped before
        ' SpinXY is called.
        Dim TgrCCW As Boolean = (UCase(GetCnf("TurningDirection", "CW")) = "CCW")
        Dim msg1 As String = "回転角度指定(時計回り)"
        If TgrCCW Then msg1 = "回転角度指定(反時計回り)"
        Dim Ang0 As Double = Val(NumInput(msg1, "0", 1))
        If Ang0 = 0 Then Exit Sub        'キャンセル
        If Not TgrCCW Then Ang0 *= -1
        Ang0 = ToRadian(Ang0)

        Dim K1 As String = Geom.KeyAbsArray(0)
        Dim K2 As String = Geom.KeyAbsArray(1)
        Dim X1 As Double = Val(NumInput(K1 & "軸中心", "0", 1))
        Dim Y1 As Double = Val(NumInput(K2 & "軸中心", "0", 1))
        Dim SL As New List(Of String)
        SL.Add(IIf(TgrCCW, "反時計回り", "時計回り"))
        SL.Add("角度=" & NumNC(ToDegree(Math.Abs(Ang0))) & "゜")
        SL.Add("回転中心座標 " & K1 & NumNC(X1) & " " & K2 & NumNC(Y1))
        Dim msg As String = Join(SL.ToArray(), vbCrLf)
        If MsgBox(msg, vbOKCancel, "確認") = vbCancel Then Exit Sub

        X1 = PicPosX(X1)
        Y1 = PicPosY(Y1)
        SetOld()
        ' Each point is moved so the center is at the origin, rotated, and moved back.
        For i As Integer = 0 To PickPnt.Count - 1
            Dim Tmp As Point2D = Nothing
            Tmp = PickPnt(i).ShiftPnt(-X1, -Y1)
            Tmp = SpinXY(Tmp, Ang0)
            PickPnt(i) = Tmp.ShiftPnt(X1, Y1)
            Dim Spl() As String = Split(PathCode(i), vbTab)
            For i1 As Integer = 0 To UBound(Spl)
                Dim sp() As String = Split(Spl(i1), ",")
                If Val(sp(0)) = 2 Or Val(sp(0)) = 3 Then
                    ' Arcs given by a radius need no change. Arcs given by H/V center offsets must
                    ' have those offsets rotated with the points.
                    If sp(1).Substring(0, 1) <> "R" Then

                        Dim H As Double = 0
                        Dim V As Double = 0
                        ' Bit 1 marks an H field and bit 2 a V field. The offsets are rewritten
                        ' only when both are present (3), because the rotation needs the pair.
                        Dim MagFlg As Integer = 0
                        For i2 As Integer = 1 To UBound(sp)
                            Dim sp2() As String = Split(NumSpl(sp(i2)))
                            If sp2(0) = "H" Then H = Val(sp2(1))
                            If sp2(0) = "H" Then MagFlg += 1
                            If sp2(0) = "V" Then V = Val(sp2(1))
                            If sp2(0) = "V" Then MagFlg += 2
                        Next
                        If MagFlg = 3 Then
                            For i2 As Integer = 1 To UBound(sp)
                                Dim C01 As String = Split(NumSpl(sp(i2)))(0)
                                If C01 = "H" Then sp(i2) = "H" & SpinX(H, V, Ang0)
                                If C01 = "V" Then sp(i2) = "V" & SpinY(H, V, Ang0)
                            Next
                        End If
                        Spl(i1) = Join(sp, ",")
                    End If
                End If
            Next
            PathCode(i) = Join(Spl, vbTab)
        Next

        RefreshOutPut()
        PntList.IndexChange()
    End Sub
    ''' <summary>
    ''' Splits a field into its text prefix and its trailing number, joined by a space. Example:
    ''' "H-12.5" becomes "H -12.5". An empty string gives " ".
    ''' </summary>
    Private Function NumSpl(ByVal Var As String) As String
        Dim Ans1 As String = StrReverse(Var)
        Dim Ans2 As String = ""
        For i As Integer = 1 To Len(Var)
            Dim Ans3 As String = Ans1.Substring(0, 1) & Ans2
            ' Stops at the first character that makes the suffix non-numeric, so only a contiguous
            ' numeric tail is taken.
            If Not IsNumeric(Ans3) Then Exit For
            Ans2 = Ans3
            Ans1 = Ans1.Substring(1)
        Next
        NumSpl = StrReverse(Ans1) & " " & Ans2
    End Function

    Sub ActMirror()
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        Dim SFS As New FormSelect With {.Text = "反転方向指定してください"}
        ' Index 0 flips top to bottom and index 1 flips left to right. A return of -1 cancels
        ' before any data changes.
        Dim Idx As Integer = SFS.ReturnIndex({"上下", "左右"}, -1)
        If Idx = -1 Then Exit Sub
        SetOld()
        GetOffSetXY()
        If Idx = 0 Then
            Dim D1 As Double = Val(NumInput("反転軸の" & Geom.KeyAbsArray(1) & "値をSetしてください", "0", 1))
            D1 = PicPosY(D1)
            For i As Integer = 0 To PickPnt.Count - 1
                Dim Tmp As Point2D = PickPnt(i).Clone()
                ' Reflects about the line Y = D1. Example: Y = 3 with D1 = 1 gives (3 - 1) * -1 +
                ' 1 = -1.
                Tmp.Y -= D1
                Tmp.Y *= -1
                Tmp.Y += D1

                PickPnt(i) = Tmp
                Dim Spl() As String = Split(PathCode(i), vbTab)
                For i1 As Integer = 0 To UBound(Spl)
                    ' A mirror reverses the turning sense, so arc type 2 becomes 3 and 3 becomes
                    ' 2. Other segment types are skipped.
                    Dim tSpl As String = Spl(i1).Substring(0, 1)
                    Select Case tSpl
                        Case "2"
                            Spl(i1) = "3" & Spl(i1).Substring(1)
                        Case "3"
                            Spl(i1) = "2" & Spl(i1).Substring(1)
                        Case Else
                            Continue For
                    End Select
                    Dim CSpl() As String = Split(Spl(i1), ",")
                    For i2 As Integer = 0 To UBound(CSpl)
                        ' Only the V offset is negated on this flip, because the center's
                        ' horizontal offset is unaffected. Radius fields keep their values.
                        Dim sp3() As String = Split(SeparateClm(CSpl(i2)), "\")
                        If sp3(0) = "V" Then sp3(1) = -1 * Val(sp3(1))
                        CSpl(i2) = Join(sp3, "")
                    Next
                    Spl(i1) = Join(CSpl, ",")
                Next
                PathCode(i) = Join(Spl, vbTab)
            Next
        ElseIf Idx = 1 Then
            ' Same steps mirrored on the X axis. The flip is about X = D1, and the H offset is
            ' negated instead of V.
            Dim D1 As Double = Val(NumInput("反転軸の" & Geom.KeyAbsArray(0) & "値をSetしてください", "0", 1))
            D1 = PicPosX(D1)
            For i As Integer = 0 To PickPnt.Count - 1
                Dim Tmp As Point2D = PickPnt(i).Clone()
                Tmp.X -= D1
                Tmp.X *= -1
                Tmp.X += D1

                PickPnt(i) = Tmp
                Dim Spl() As String = Split(PathCode(i), vbTab)
                For i1 As Integer = 0 To UBound(Spl)
                    Dim tSpl As String = Spl(i1).Substring(0, 1)
                    Select Case tSpl
                        Case "2"
                            Spl(i1) = "3" & Spl(i1).Substring(1)
                        Case "3"
                            Spl(i1) = "2" & Spl(i1).Substring(1)
                        Case Else
                            Continue For
                    End Select
                    Dim CSpl() As String = Split(Spl(i1), ",")
                    For i2 As Integer = 0 To UBound(CSpl)
                        Dim sp3() As String = Split(SeparateClm(CSpl(i2)), "\")
                        If sp3(0) = "H" Then sp3(1) = -1 * Val(sp3(1))
                        CSpl(i2) = Join(sp3, "")
                    Next
                    Spl(i1) = Join(CSpl, ",")
                Next
                PathCode(i) = Join(Spl, vbTab)
            Next
        End If
        ' Rebuilds the text from the changed data, then reapplies the highlight and the editor
        ' position for the current index.
        RefreshOutPut()
        PntList.IndexChange()
    End Sub

End Class
