' Offers three kinds of path editing: inserting a joined arc into the point path, tooltip timing
' and companion-form housekeeping, and an exchange with external add-on tools. The point path is
' held as parallel lists (PickPnt, PathCode, PathCodeSelect, IncH, IncV, ExtPathCode), so every
' insertion or replacement touches all of them together. JCT_CW and JCT_CCW run in the same order:
' check the selection and its path type, prompt for radius and clearance, compute the arc points,
' insert them, optionally move the section-break marker, then call RefreshOutPut. The add-on
' exchange hands the path to the tool through the clipboard and reads it back the same way,
' restoring the clipboard afterwards.
Partial Public Class FormPntList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Radius and clearance remembered between JCT_CW calls. They are set straight from the prompt,
    ''' so a rejected zero is also kept as the next default.
    ''' </summary>
    Dim _radius As Double
    Dim _clearance As Double
    ''' <summary>
    ''' Defaults for JCT_CCW, kept apart from the JCT_CW values. They are updated only after both
    ''' inputs pass the zero check.
    ''' </summary>
    Dim _lastRadius As Double
    Dim _lastClearance As Double
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

#Region "図形"
    ' # 図形 #
    Public Sub JCT_CW(Optional TgrSet As Boolean = True)
        ' A selection at index 0 has no previous point, so the method exits there.
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim n_ As Integer = GetIndex()
        If n_ = 0 Then Exit Sub
        ' The last index has no next point to read at n_ + 1.
        If n_ >= PickPnt.Count - 1 Then Exit Sub
        ' Reads the first comma field of the alternative chosen by PathCodeSelect within the
        ' tab-separated PathCode entry. Only type 0 or 1 goes on, and every other type leaves the
        ' path unchanged.
        Select Case CInt(Val(Split(Split(PathCode(n_), vbTab)(PathCodeSelect(n_)), ",")(0)))
            Case 0, 1
            Case Else
                Exit Sub
        End Select
        _radius = Val(NumInput("半径", NumNC(_radius), 1))

        If ChkZero(_radius) Then Exit Sub
        ' A zero clearance, as on first use, defaults to the diameter. Example: radius 5 gives
        ' clearance 10.
        If _clearance = 0 Then _clearance = 2 * _radius

        _clearance = Val(NumInput("クリアランス", NumNC(_clearance), 1))

        If ChkZero(_clearance) Then Exit Sub
        ' When the clearance is below the diameter, ry works out equal to the clearance and rx to
        ' sqrt(r² − (r − c)²). Example: r = 10, c = 10 gives θ = π/2, rx = 10, ry = 10. At c ≥ 2r,
        ' θ stays π, so rx is about 0 and ry = 2r.
        Dim theta As Double = Math.PI
        If _clearance < _radius * 2 Then theta = Math.Acos((_radius - _clearance) / _radius)
        Dim rx As Double = Math.Sin(theta) * _radius
        Dim ry As Double = _radius - Math.Cos(theta) * _radius
        Dim str_ As String = "2,R" & _radius
        Dim ang_ As Double
        Dim AddPnt As Point2D
        ang_ = GetExAng(n_ - 1)
        ' The first arc point is offset from the previous point by (rx, −ry), turned by that
        ' point's exit angle. The negative ry is what makes this the clockwise variant, where
        ' JCT_CCW uses +ry.
        AddPnt = PickPnt(n_ - 1).ShiftPnt(SpinX(rx, -ry, ang_), SpinY(rx, -ry, ang_))
        SetPickPntAndPathCode(AddPnt, str_, n_, 0)
        ang_ = GetInAng(n_ + 1)
        ' The second point is offset from the following point by (−rx, −ry), turned by its entry
        ' angle. It goes into PickPnt at n_ + 1, while its path code and flags are inserted at n_
        ' + 2 with selection 0 and no incremental flags.
        AddPnt = PickPnt(n_ + 1).ShiftPnt(SpinX(-rx, -ry, ang_), SpinY(-rx, -ry, ang_))
        PickPnt.Insert(n_ + 1, AddPnt)
        PathCode.Insert(n_ + 2, str_)
        PathCodeSelect.Insert(n_ + 2, 0)
        IncH.Insert(n_ + 2, False)
        IncV.Insert(n_ + 2, False)
        ExtPathCode.Insert(n_ + 2, "")
        ' Moves the section-break marker onto entry n_ and strips it from n_ − 1. A leading space
        ' separates the marker from any existing text, and both spellings are removed.
        If TgrSet Then
            Dim Kugiri As String = "(----SectionBreak----)"

            If Not ExtPathCode(n_) = "" Then Kugiri = " (----SectionBreak----)"
            ExtPathCode(n_) += Kugiri
            ExtPathCode(n_ - 1) = Replace(ExtPathCode(n_ - 1), " (----SectionBreak----)", "")
            ExtPathCode(n_ - 1) = Replace(ExtPathCode(n_ - 1), "(----SectionBreak----)", "")
        End If
        RefreshOutPut()
    End Sub

    Private Sub JCTCCWToolStripMenuItem_Click(sender As Object, e As EventArgs)
        JCT_CCW()
    End Sub

    Public Sub JCT_CCW(Optional TgrSet As Boolean = True)
        ' A single point can never pass the later index checks, so this exits early.
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        Dim n_ As Integer = GetIndex()
        If n_ = 0 Then Exit Sub
        If n_ >= PickPnt.Count - 1 Then Exit Sub
        Select Case CInt(Val(Split(Split(PathCode(n_), vbTab)(PathCodeSelect(n_)), ",")(0)))
            Case 0, 1
            Case Else
                Exit Sub
        End Select
        Dim prm_r As Double = Val(NumInput("半径", NumNC(_lastRadius), 1))

        If ChkZero(prm_r) Then Exit Sub
        If _lastClearance = 0 Then _lastClearance = prm_r * 2
        Dim prmgap As Double = Val(NumInput("クリアランス", NumNC(_lastClearance), 1))
        If ChkZero(prmgap) Then Exit Sub
        _lastRadius = prm_r
        _lastClearance = prmgap
        Dim theta As Double = Math.PI


        ' Same geometry as JCT_CW, but ry keeps its positive sign so the arc bends the other way,
        ' and the code prefix is "3" rather than "2".
        If prmgap < prm_r * 2 Then theta = Math.Acos((prm_r - prmgap) / prm_r)
        Dim rx As Double = Math.Sin(theta) * prm_r
        Dim ry As Double = prm_r - Math.Cos(theta) * prm_r
        Dim str_ As String = "3,R" & prm_r
        Dim ang_ As Double
        Dim AddPnt As Point2D
        ang_ = GetExAng(n_ - 1)
        AddPnt = PickPnt(n_ - 1).ShiftPnt(SpinX(rx, ry, ang_), SpinY(rx, ry, ang_))
        SetPickPntAndPathCode(AddPnt, str_, n_, 0)
        ang_ = GetInAng(n_ + 1)
        AddPnt = PickPnt(n_ + 1).ShiftPnt(SpinX(-rx, ry, ang_), SpinY(-rx, ry, ang_))
        PickPnt.Insert(n_ + 1, AddPnt)
        PathCode.Insert(n_ + 2, str_)
        PathCodeSelect.Insert(n_ + 2, 0)
        IncH.Insert(n_ + 2, False)
        IncV.Insert(n_ + 2, False)
        ExtPathCode.Insert(n_ + 2, "")
        If TgrSet Then
            Dim Kugiri As String = "(----SectionBreak----)"
            If Not ExtPathCode(n_) = "" Then Kugiri = " (----SectionBreak----)"
            ExtPathCode(n_) += Kugiri
            ExtPathCode(n_ - 1) = Replace(ExtPathCode(n_ - 1), " (----SectionBreak----)", "")
            ExtPathCode(n_ - 1) = Replace(ExtPathCode(n_ - 1), "(----SectionBreak----)", "")
        End If
        RefreshOutPut()
    End Sub
#End Region

    ''' <summary>
    ''' Hiding this form also hides the edit form, so the edit form never stays on screen alone.
    ''' </summary>
    Private Sub FormPntList_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then
            If fEdit IsNot Nothing Then If fEdit.Visible Then fEdit.Visible = False
        End If
    End Sub

    Dim S_count As Integer

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        ' At a 10 ms interval, 300 ticks give about 3 s before every tooltip is removed. Each new
        ' popup restarts the count.
        S_count = 300
        Timer1.Interval = 10
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        S_count -= 1
        If S_count <= 0 Then
            ToolTip1.RemoveAll()
            Timer1.Enabled = False
        End If
    End Sub

    Private Sub FormPntList_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If fEdit IsNot Nothing Then fEdit.Dispose()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Both buttons open menus owned by fEdit at the cursor, so fEdit must already exist here.
        fEdit.ContextMenuStrip2.Show(Cursor.Position)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        fEdit.ContextMenuStrip3.Show(Cursor.Position)
    End Sub

    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        ' Clears the focus at once, so TextBox1 can never keep the keyboard focus.
        Me.ActiveControl = Nothing
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        Dim ListMenu() As String = ToolsAddOn.ToArray
        Dim i, c As Integer
        Dim tmpStr, hitStr As String
        ' Builds display names from the add-on file names. The loop drops the longest leading run
        ' that IsNumeric accepts, then cuts as many characters from the end as "Xac.exe" has.
        ' Example: "02PathToolXac.exe" becomes "PathTool".
        For i = 0 To UBound(ListMenu)
            tmpStr = ""
            hitStr = System.IO.Path.GetFileName(ListMenu(i))
            For c = 0 To Len(hitStr)
                Dim mychar = hitStr.Substring(c, 1)
                If IsNumeric(tmpStr & mychar) Then
                    tmpStr &= mychar
                Else
                    Exit For
                End If
            Next
            hitStr = hitStr.Substring(Len(tmpStr))
            Dim EndStr As String = "Xac.exe"
            hitStr = StrReverse(StrReverse(hitStr).Substring(Len(EndStr)))
            ListMenu(i) = hitStr
        Next

        Dim fSelect As FormSelect = New FormSelect
        fSelect.Text = "拡張ツールを選択(AddOnTools)"
        ' The form is widened by 10% and the list is stretched to 20 px from its right edge.
        ' ReturnIndex gives −1 for cancel, so a real choice indexes ToolsAddOn directly.
        fSelect.Width *= 1.1
        fSelect.ListBox1.Width = fSelect.Width - (fSelect.ListBox1.Left + 20)
        Dim ID As Integer = fSelect.ReturnIndex(ListMenu, -1)

        If ID <> -1 Then
            Dim myPath As String = ToolsAddOn(ID)
            Dim p As New System.Diagnostics.Process
            p.StartInfo.FileName = myPath '貼り付けたいアプリケーション

            Dim AxisRng() As Single = Geom.AxisRngArr
            Dim OrgX As Double = Val(MyConsole.TextBox1.Text) / AxisRng(0)
            Dim OrgY As Double = Val(MyConsole.TextBox2.Text) / AxisRng(1)
            ' The arguments take the form "OrgX,OrgY/rangeX,rangeY/keys". With TextBox1 = 100 and
            ' AxisRng(0) = 50, OrgX is 2.
            Dim strArgv As String = OrgX & "," & OrgY & "/" & AxisRng(0) & "," & AxisRng(1) & "/" & Join(Geom.KeyAbsArray, ",")
            p.StartInfo.Arguments = strArgv


            'クリップボードのデータを取得する
            Dim data As IDataObject = Clipboard.GetDataObject()

            Clipboard.SetText(GetOrgXac)

            'アプリケーションを起動する
            p.Start()
            ' Blocks this form until the tool exits, because the result is read from the clipboard
            ' only afterwards.
            p.WaitForExit()
            p.Dispose()

            Dim tgt As String = Clipboard.GetText
            ' An empty clipboard, or one that still holds the text that was sent, counts as no
            ' result.
            If Not tgt = "" AndAlso Not tgt = GetOrgXac() Then
                Dim strArray() As String = Split(Replace(tgt, vbCrLf, vbLf), vbLf)
                Dim NewPickPnt As New List(Of Point2D)
                Dim NewIncH As New List(Of Boolean)
                Dim NewIncV As New List(Of Boolean)
                Dim NewPathCode As New List(Of String)
                Dim NewPathCodeSelect As New List(Of Integer)
                Dim NewExtPathCode As New List(Of String)
                For Each myv In strArray
                    If Not Trim(myv) = "" Then
                        Dim tmpArr() As String = Split(myv, vbTab)
                        ' Each result line needs at least X, Y and path code separated by tabs.
                        ' Shorter lines are skipped.
                        If UBound(tmpArr) < 2 Then Continue For
                        Dim X_ As Double = Val(tmpArr(0))
                        Dim Y_ As Double = Val(tmpArr(1))
                        NewPickPnt.Add(CreatePosXY(X_, Y_))
                        ' A coordinate whose last character is "i" sets the matching incremental
                        ' flag. Val still reads its leading number.
                        NewIncH.Add(StrReverse(tmpArr(0)).Substring(0, 1) = "i")
                        NewIncV.Add(StrReverse(tmpArr(1)).Substring(0, 1) = "i")
                        ' A backslash in the returned code stands for the tab that separates
                        ' path-code alternatives, and the selection is reset to the first
                        ' alternative.
                        NewPathCode.Add(Replace(tmpArr(2), "\", vbTab))
                        NewPathCodeSelect.Add(0)
                        If UBound(tmpArr) >= 3 Then
                            NewExtPathCode.Add(tmpArr(3))
                        Else
                            NewExtPathCode.Add("")
                        End If
                    End If
                Next
                ' Text with no point line leaves the path as it is. SetOld runs while the old lists are
                ' still in place.
                If NewPickPnt.Count > 0 Then
                    SetOld()
                    PickPnt = NewPickPnt
                    IncH = NewIncH
                    IncV = NewIncV
                    PathCode = NewPathCode
                    PathCodeSelect = NewPathCodeSelect
                    ExtPathCode = NewExtPathCode
                    RefreshOutPut()
                End If
            End If

            ' Puts the saved clipboard content back whether or not a result was taken.
            If Not data Is Nothing Then Clipboard.SetDataObject(data)




        End If
    End Sub


End Class
