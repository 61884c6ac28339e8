' Context-menu handlers of the edit form that extend, split and re-anchor a tool path. The path is
' held as parallel per-point lists (PickPnt points plus PathCode, PathCodeSelect, IncH, IncV and
' ExtPathCode), and the inserts here keep those lists aligned by index. The arc approach and exit
' handlers derive a chord offset from a radius and a clearance, rotate it by a user-confirmed
' angle and add a point carrying an arc or line code. The division handler inserts evenly spaced
' points along a line or an arc. Every direct list edit here is preceded by SetOld, and several
' dot and shift tools run only after S_ToolsCheck matches a stored key.
Imports System.Runtime.InteropServices

Partial Public Class EditForm
    Inherits Form

#Region "データプロパティ"

    ''' <summary>
    ''' Each menu item pairs a MouseHover handler, which shows a tooltip 50 pixels right of the
    ''' cursor in form client coordinates, with a MouseLeave handler that hides it again.
    ''' </summary>
    Private Sub CW助走ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles CW助走ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub CCW助走ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CCW助走ToolStripMenuItem.Click
        Dim Idx As Integer
        Dim ArcCode As String
        Dim Clearance As Double
        Dim R As Double

        ' A path with fewer than two points has no direction to approach along, so the handler
        ' does nothing.
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        R = Val(NumInput("半径", "0", 1))
        If ChkZero(R) Then Exit Sub
        Clearance = Val(NumInput("クリアランス", NumNC(R * 2), 1))
        If ChkZero(Clearance) Then Exit Sub
        ' Sita is the arc angle needed to rise by Clearance on radius R. For R=10 and Clearance=5,
        ' (R-Clearance)/R=0.5 and Sita=π/3, so Rx≈8.66 along the path and Ry=5 across it. A
        ' clearance of 2R or more keeps π, which gives a half circle with Rx≈0 and Ry=2R.
        Dim Sita As Double = Math.PI
        If Clearance < R * 2 Then
            Sita = Math.Acos((R - Clearance) / R)
        End If
        Dim Rx As Double = Math.Sin(Sita) * R
        Dim Ry As Double = R - Math.Cos(Sita) * R


        ArcCode = "3,R" & R
        ' When ChkZero treats the rise as zero there is no arc to cut, so the new segment falls
        ' back to the plain code "1".
        If ChkZero(Ry) Then
            ArcCode = "1"
        End If

        Idx = NcdIndex

        Select Case Idx
            ' An index of -1, 0 or the point count means no interior point is selected, so the
            ' approach is built in front of the first point, using that point's incoming angle.
            Case -1, 0, PickPnt.Count
                Dim Hoshin_idx As Integer
                Hoshin_idx = 0
                Dim Phi As Double = DegClk(ToDegree(GetInAng(Hoshin_idx)))
                ' The suggested elevation is the incoming angle converted by DegClk for display;
                ' the confirmed value goes back through GrfAng before becoming radians. The local
                ' offset (-Rx, Ry) lies behind the point and to the left side.
                Dim DegAng As Double = ToRadian(GrfAng(Val(NumInput("仰角", NumNC(Phi), 1))))
                Dim X As Double = SpinX(-Rx, Ry, DegAng)
                Dim Y As Double = SpinY(-Rx, Ry, DegAng)
                SetPickPntAndPathCode(PickPnt(Hoshin_idx).ShiftPnt(X, Y), "0", Hoshin_idx, 0)

                ' After the new start point is placed with code "0", the entry at index 1 is given
                ' the arc code, so the segment from the new point onward is the arc.
                PathCode(Hoshin_idx + 1) = ArcCode
                PathCodeSelect(Hoshin_idx + 1) = 0
            Case Else
                Dim Phi As Double = DegClk(ToDegree(GetInAng(Idx)))
                Dim DegAng As Double = ToRadian(GrfAng(Val(NumInput("仰角", NumNC(Phi), 1))))
                Dim X As Double = SpinX(-Rx, Ry, DegAng)
                Dim Y As Double = SpinY(-Rx, Ry, DegAng)
                Dim NewPnt As Point2D = PickPnt(Idx).ShiftPnt(X, Y)
                ' SetOld runs before any list changes, so it sees the path as it was before this
                ' insertion.
                SetOld()
                PickPnt.Insert(Idx, NewPnt)
                ' The new point takes index Idx and keeps the old code at Idx, while the picked
                ' point, now at Idx+1, gets the arc code, so the arc ends on the picked point.
                PathCode.Insert(Idx + 1, ArcCode) '挿入位置では無い
                PathCodeSelect.Insert(Idx + 1, 0)
                IncH.Insert(Idx + 1, False)
                IncV.Insert(Idx + 1, False)
                ExtPathCode.Insert(Idx + 1, "")
        End Select
        RefreshOutPut()
        PntList.IndexChange()
    End Sub

    Private Sub CCW助走ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles CCW助走ToolStripMenuItem.MouseHover
        Dim Msg As String

        Msg = "この座標に左旋回でのアプローチを追加" & vbCrLf & "仰角の修正、助走長さクリアランス指定"
        Dim p As Point = PointToClient(Cursor.Position)
        p.X += 50
        ToolTips.Show(Msg, Me, p)
    End Sub

    Private Sub CCW助走ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles CCW助走ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub ベクトル延長ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ベクトル延長ToolStripMenuItem1.Click
        ' Extending needs a block that has a start and an end point; when nothing past the last
        ' point is selected, the last point is used.
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        Dim ID As Integer
        ID = NcdIndex
        If NcdIndex = PickPnt.Count Then ID -= 1
        ' Index 0 has no preceding point and so no exit vector, so it is rejected.
        If ID < 1 Then Exit Sub
        Dim Ang As Double
        Ang = DegClk(ToDegree(GetExAng(ID)))
        Dim Ang2 As Double = ToRadian(GrfAng(Val(NumInput("仰角", NumNC(Ang), 1))))
        ' The length is read into a Single, and zero cancels. For an angle of 0 and a length of 5,
        ' the shift is X=5, Y=0.
        Dim r As Single = Val(NumInput("長さ", "0", 1))
        If r = 0 Then Exit Sub
        Dim X As Double = r * Math.Cos(Ang2)
        Dim Y As Double = r * Math.Sin(Ang2)

        Dim PP As Point2D = PickPnt(ID).ShiftPnt(X, Y)
        ' PathCode entries hold tab-separated alternatives; PathCodeSelect picks one, and its
        ' first comma field is the move kind.
        Dim Codes() As String = Split(PathCode(ID), vbTab)
        Dim VecD As String = Split(Codes(PathCodeSelect(ID)), ",")(0)
        ' Only kinds 0 and 1 are straight moves, so only those can absorb the extension by moving
        ' the end point instead of adding a new one.
        If (Val(VecD) = 1 Or Val(VecD) = 0) AndAlso MsgBox("ベクトルを統合しますか？", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then
            SetOld()
            PickPnt(ID) = PP
            RefreshOutPut()
            PntList.IndexChange()
            Exit Sub
        End If
        ' Otherwise a new straight point with code "1,0" is placed right after the selected point.
        SetPickPntAndPathCode(PP, "1,0", ID + 1, 0)

    End Sub

    Private Sub ベクトル延長ToolStripMenuItem1_MouseHover(sender As Object, e As EventArgs) Handles ベクトル延長ToolStripMenuItem1.MouseHover
        Dim Msg As String

        Msg = "このブロックの終端ベクトルに延長直線を追加" & vbCrLf & "仰角の修正可能、助走長さ指定"
        Dim p As Point = PointToClient(Cursor.Position)
        p.X += 50
        ToolTips.Show(Msg, Me, p)
    End Sub

    Private Sub ベクトル延長ToolStripMenuItem1_MouseLeave(sender As Object, e As EventArgs) Handles ベクトル延長ToolStripMenuItem1.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub CW延長ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CW延長ToolStripMenuItem.Click
        Dim Idx As Integer
        Dim ArcCode As String
        Dim Clearance As Double
        Dim R As Double

        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        R = Val(NumInput("半径", "0", 1))
        If ChkZero(R) Then Exit Sub
        Clearance = Val(NumInput("クリアランス", NumNC(R * 2), 1))
        If ChkZero(Clearance) Then Exit Sub
        Dim Sita As Double = Math.PI
        ' Same rise geometry as the approach handler; here the arc code 2 is used for the
        ' right-hand turn.
        If Clearance < R * 2 Then
            Sita = Math.Acos((R - Clearance) / R)
        End If
        Dim Rx As Double = Math.Sin(Sita) * R
        Dim Ry As Double = R - Math.Cos(Sita) * R

        ArcCode = "2,R" & R
        If ChkZero(Ry) Then
            ArcCode = "1"
        End If
        Idx = NcdIndex
        If NcdIndex = PickPnt.Count Then Idx -= 1
        If Idx < 1 Then Exit Sub
        Dim PntRad As Double
        PntRad = GetExAng(Idx)
        ' The exit angle is offered in plain degrees, without the DegClk and GrfAng conversions
        ' that the approach and vector handlers use.
        PntRad = ToRadian(Val(NumInput("仰角確認", NumNC(ToDegree(PntRad)), 1)))
        ' The offset (Rx, -Ry) puts the exit end on the right side of the direction. With R=10,
        ' Clearance=5 and an angle of 0, the local offset is (8.66, -5).
        Dim X As Double = SpinX(Rx, -Ry, PntRad)
        Dim Y As Double = SpinY(Rx, -Ry, PntRad)
        SetPickPntAndPathCode(PickPnt(Idx).ShiftPnt(X, Y), ArcCode, Idx + 1, 0)
    End Sub

    Private Sub CW延長ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles CW延長ToolStripMenuItem.MouseHover
        Dim Msg As String

        Msg = "この座標から右旋回での退避を追加" & vbCrLf & "仰角の修正、長さクリアランス指定"
        Dim p As Point = PointToClient(Cursor.Position)
        p.X += 50
        ToolTips.Show(Msg, Me, p)
    End Sub

    Private Sub CW延長ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles CW延長ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub CCW延長ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CCW延長ToolStripMenuItem.Click
        Dim Idx As Integer
        Dim ArcCode As String
        Dim Clearance As Double
        Dim R As Double

        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        R = Val(NumInput("半径", "0", 1))
        If ChkZero(R) Then Exit Sub
        Clearance = Val(NumInput("クリアランス", NumNC(R * 2), 1))
        If ChkZero(Clearance) Then Exit Sub
        Dim Sita As Double = Math.PI
        If Clearance < R * 2 Then
            Sita = Math.Acos((R - Clearance) / R)
        End If
        Dim Rx As Double = Math.Sin(Sita) * R
        Dim Ry As Double = R - Math.Cos(Sita) * R

        ArcCode = "3,R" & R
        If ChkZero(Ry) Then
            ArcCode = "1"
        End If
        Idx = NcdIndex
        If NcdIndex = PickPnt.Count Then Idx -= 1
        If Idx < 1 Then Exit Sub
        Dim PntRad As Double
        PntRad = GetExAng(Idx)
        PntRad = ToRadian(Val(NumInput("仰角確認", NumNC(ToDegree(PntRad)), 1)))
        ' Unlike the CW exit, the rise is positive. With R=10 and Clearance=5, the local offset
        ' (8.66, 5) ends left of the direction and is paired with arc code 3.
        Dim X As Double = SpinX(Rx, Ry, PntRad)
        Dim Y As Double = SpinY(Rx, Ry, PntRad)
        SetPickPntAndPathCode(PickPnt(Idx).ShiftPnt(X, Y), ArcCode, Idx + 1, 0)
    End Sub

    Private Sub CCW延長ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles CCW延長ToolStripMenuItem.MouseHover
        Dim Msg As String

        Msg = "この座標から左旋回での退避を追加" & vbCrLf & "仰角の修正、長さクリアランス指定"
        Dim p As Point = PointToClient(Cursor.Position)
        p.X += 50
        ToolTips.Show(Msg, Me, p)
    End Sub

    Private Sub CCW延長ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles CCW延長ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    ''' <summary>
    ''' When SearchIndex reports -1 for the key, the user is asked once and the answer is stored
    ''' whatever it is, so later calls read the stored value, trimmed, without prompting.
    ''' </summary>
    Private Function S_ToolsCheck() As Boolean
        Dim Key As String = ""
        If CInt(Config.SearchIndex("UnLockCode")) = -1 Then
            Key = InputBox("Keyをセットしてください", "Key確認")
            Config.AddData("UnLockCode", Key, "")
        Else
            Key = Trim(CStr(GetCnf("UnLockCode", "")))
        End If
        ' The tools are enabled only on an exact match with this fixed string; any other value,
        ' including an empty answer, returns False.
        If Key = "UNLOCK_CODE_PLACEHOLDER" Then
            S_ToolsCheck = True
        Else
            S_ToolsCheck = False
        End If
    End Function

    Private Sub DotLineToolStripMenuItem1_Click_1(sender As Object, e As EventArgs) Handles DotLineToolStripMenuItem1.Click
        If S_ToolsCheck() Then
            MyPict.ActBothDotPath()
        End If
    End Sub
    Private Sub DotPathToolStripMenuItem1_Click_1(sender As Object, e As EventArgs) Handles DotPathToolStripMenuItem1.Click
        If S_ToolsCheck() Then
            MyPict.ActSideDotPath()
        End If
    End Sub
    Private Sub FillDotToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles FillDotToolStripMenuItem.Click
        If S_ToolsCheck() Then
            Dim NP As New NinePanel
            ' The nine captions follow a keypad layout; only the four orthogonal arrows and the
            ' centre cross are enabled.
            NP.PanelCaptArray = "↙,↓,↘,←,✖,→,↖,↑,↗".Split(",")
            NP.ButtonActiveArray = New Boolean() {False, True, False, True, True, True, False, True, False}

            Dim msg As String
            msg = "方向を選択"
            NP.Text = msg
            NP.ShowDialog()
            Dim ID As Integer
            ID = NP.RetIndex
            NP.Dispose()

            ' RetIndex is zero-based, so adding 1 gives keypad numbers. Choosing "→" returns 5,
            ' which becomes 6 and means right. The centre button (5) and any other result fall to
            ' Case Else and do nothing.
            Select Case ID + 1
                Case 2
                    MyPict.ActGridDown()
                Case 4
                    MyPict.ActGridLeft()
                Case 6
                    MyPict.ActGridRight()
                Case 8
                    MyPict.ActGridUp()
                Case Else
                    Exit Sub
            End Select
        End If

    End Sub
    Private Sub DGenDotToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles DGenDotToolStripMenuItem.Click
        If S_ToolsCheck() Then
            Dim NP As New NinePanel
            NP.PanelCaptArray = "↙,↓,↘,←,✖,→,↖,↑,↗".Split(",")
            NP.ButtonActiveArray = New Boolean() {False, True, False, True, True, True, False, True, False}

            Dim msg As String
            msg = "方向を選択"
            NP.Text = msg
            NP.ShowDialog()
            Dim ID As Integer
            ID = NP.RetIndex
            NP.Dispose()

            ' Same keypad mapping as the fill tool, dispatching to the D_Gen direction calls
            ' instead.
            Select Case ID + 1
                Case 2
                    MyPict.D_GenDown()
                Case 4
                    MyPict.D_GenLeft()
                Case 6
                    MyPict.D_GenRight()
                Case 8
                    MyPict.D_GenUp()
                Case Else
                    Exit Sub
            End Select
        End If
    End Sub
    Private Sub オフセット定義ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles オフセット定義ToolStripMenuItem1.Click
        '選択されたブロックの基準座標を再定義する
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        Dim ID As Integer
        Dim xy0 As Point2D
        Dim KeyX As String, KeyY As String
        Dim PtrX As Double, PtrY As Double
        Dim KeyMsg1 As String, KeyMsg2 As String
        Dim Srt_X As Double, Srt_Y As Double
        Dim FromNewPosXY As Point2D
        Dim NewCnd As String

        ' The point comes from the point list's own selection, not from NcdIndex.
        ID = PntList.GetIndex
        xy0 = PickPnt(ID).Clone
        KeyX = Geom.KeyAbsArray()(0)
        KeyY = Geom.KeyAbsArray()(1)
        PtrX = NcdPosX(xy0.X)
        PtrY = NcdPosY(xy0.Y)
        KeyMsg1 = "ID = " & ID & " の " & KeyX & " 座標" & vbCrLf & "元値 " & KeyX & "=" & NumNC(PtrX) & " を再定義"
        KeyMsg2 = "ID = " & ID & " の " & KeyY & " 座標" & vbCrLf & "元値 " & KeyY & "=" & NumNC(PtrY) & " を再定義"

        ' Geom.Order decides whether the first-axis value is asked before or after the second-axis
        ' value; both prompts show the current displayed value as the default.
        If Geom.Order Then
            PtrX = Val(NumInput(KeyMsg1, NumNC(PtrX), 1))
        End If
        PtrY = Val(NumInput(KeyMsg2, NumNC(PtrY), 1))
        If Geom.Order = False Then
            PtrX = Val(NumInput(KeyMsg1, NumNC(PtrX), 1))
        End If

        ' Dividing by the axis ranges brings the entered values back to the internal scale used by
        ' PickPnt.
        PtrX /= Geom.AxisRngArr()(0)
        PtrY /= Geom.AxisRngArr()(1)

        Srt_X = PtrX - xy0.X '+-逆(-)
        Srt_Y = PtrY - xy0.Y '+-逆(-)
        ' The new origin is the old point minus the wanted coordinates. With axis ranges of 1 and
        ' NcdPosX returning the stored X, a point at X=30 entered as 10 gives Srt_X=-20 and an
        ' origin X of 20.
        FromNewPosXY = CreatePosXY(-Srt_X, -Srt_Y)
        ' If an origin at practically the same place already exists, it is just selected, and
        ' nothing is added or refreshed.
        For Each wk As Point2D In PictUCS
            If HoboEq(wk.Distance(FromNewPosXY), 0) Then
                Dim SelIdx As Integer = PictUCS.IndexOf(wk)
                MyConsole.ComboBox1.SelectedIndex = SelIdx
                Exit Sub
            End If
        Next
        NewCnd = ""
        ' The first unused four-digit name, starting at "0001", labels the new origin.
        For I As Integer = 1 To 999999
            NewCnd = I.ToString("0000")
            Dim Flg As Boolean = False
            For Each st As String In MyConsole.ComboBox1.Items
                If st = NewCnd Then
                    Flg = True
                    Exit For
                End If
            Next
            If Flg = False Then
                Exit For
            End If
        Next
        MyConsole.ComboBox1.Items.Add(NewCnd)
        PictUCS.Add(FromNewPosXY)
        ' Selecting the last index relies on the combo box items and PictUCS staying
        ' index-aligned, since both were appended together.
        MyConsole.ComboBox1.SelectedIndex = PictUCS.Count - 1
        RefreshOutPut()
    End Sub
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        If S_ToolsCheck() = False Then Exit Sub
        B_Up()
    End Sub
    Private Sub ToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem9.Click
        If S_ToolsCheck() = False Then Exit Sub
        B_Down()
    End Sub
    Private Sub ToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem10.Click
        If S_ToolsCheck() = False Then Exit Sub
        B_Right()
    End Sub
    Private Sub ToolStripMenuItem11_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem11.Click
        If S_ToolsCheck() = False Then Exit Sub
        B_Left()
    End Sub

    Private Sub 等分分割ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 等分分割ToolStripMenuItem.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        Dim ID As Integer = NcdIndex
        ' Division needs a segment that ends at ID and starts at ID-1, so the first point and the
        ' past-the-end index are rejected.
        If ID = PickPnt.Count Or ID = 0 Then Exit Sub
        Dim Da() As String
        Dim Codes() As String = Split(PathCode(ID), vbTab)
        Da = Split(Codes(PathCodeSelect(ID)), ",")
        Dim Num As Integer = Val(NumInput("分割数をセット", 1, 1))
        If Num <= 1 Then Exit Sub
        Dim PX As Point2D, Dbl_X As Double, Dbl_Y As Double, NewCond As String
        Select Case Val(Da(0))
            ' For straight moves, Num-1 points are inserted at ID_2, which advances each time, so
            ' they land in order before the end point. From (0,0) to (10,0) with Num=4, the points
            ' (2.5,0), (5,0) and (7.5,0) are added and the end point moves to ID+3.
            Case 0, 1
                PX = PickPnt(ID - 1).Clone
                Dbl_X = (PickPnt(ID).X - PickPnt(ID - 1).X) / Num
                Dbl_Y = (PickPnt(ID).Y - PickPnt(ID - 1).Y) / Num
                ' The new codes list the current kind first, with the other straight kind as the
                ' alternative, and PathCodeSelect 0 picks the first.
                NewCond = "0" & vbTab & "1"
                If Val(Da(0)) = 1 Then
                    NewCond = "1" & vbTab & "0"
                End If
                Dim ID_2 As Integer = ID
                Dim H As Boolean = IncH(ID)
                Dim V As Boolean = IncV(ID)
                SetOld()
                For I As Integer = 1 To Num - 1
                    PickPnt.Insert(ID_2, PX.ShiftPnt(Dbl_X * I, Dbl_Y * I))
                    IncH.Insert(ID_2, H)
                    IncV.Insert(ID_2, V)
                    PathCode.Insert(ID_2, NewCond)
                    PathCodeSelect.Insert(ID_2, 0)
                    ExtPathCode.Insert(ID_2, "")
                    ID_2 += 1
                Next
            Case 2, 3
                Dim SpX As Point2D = Nothing
                Dim X As Double = -1
                Dim Y As Double = -1
                Dim R As Double = -1
                ' The R field is read into X, H into Y and V into R; reaching R ends the scan, so
                ' an R field takes precedence over the H and V offsets.
                For Each st As String In Da
                    Select Case UCase(st.Substring(0, 1))
                        Case "R"
                            X = Val(st.Substring(1))
                            Exit For
                        Case "H"
                            Y = Val(st.Substring(1))
                        Case "V"
                            R = Val(st.Substring(1))
                    End Select
                Next
                ' With a radius, the centre lies R2 from the chord midpoint, perpendicular to the
                ' chord. For a chord from (0,0) to (10,0) and a radius of 13, R1=5 and R2=12, so
                ' kind 2 places the centre at the local point (5,-12) and kind 3 at (5,12).
                If X > 0 Then
                    PX = PickPnt(ID - 1).Clone
                    Dim PX2 As Point2D = PickPnt(ID).Clone
                    Dim ChordRad As Double = AngMod(GetAng(PX2.X - PX.X, PX2.Y - PX.Y))
                    Dim R1 As Double = PX.Distance(PX2) * 0.5
                    Dim R2 As Double = (X ^ 2 - R1 ^ 2) ^ 0.5

                    Dim PxRel As Point2D
                    If Val(Da(0)) = 2 Then
                        PxRel = CreatePosXY(R1, -R2)
                    Else
                        PxRel = CreatePosXY(R1, R2)
                    End If

                    SpX = SpinXY(PxRel, ChordRad).ShiftPnt(PX.X, PX.Y)
                Else
                    ' Without a radius, the H and V values are taken as the centre offset from the
                    ' start point.
                    SpX = PickPnt(ID - 1).ShiftPnt(Y, R)
                End If
                Dim DX1 As Double = PickPnt(ID - 1).X - SpX.X '補正点(id-1)とスライダー中心点(Spx)距離 -＞基準AxisX座標
                Dim DY1 As Double = PickPnt(ID - 1).Y - SpX.Y '補正点(id-1)とスライダー中心点(Spx)距離 -＞基準AxisY座標
                Dim Rad3 As Double = GetAng(DX1, DY1)
                Dim DX2 As Double = PickPnt(ID).X - SpX.X '補正点(id)とスライダー中心点(Spx)距離
                Dim DY2 As Double = PickPnt(ID).Y - SpX.Y '補正点(id)とスライダー中心点(Spx)距離
                Dim Rad6 As Double = GetAng(DX2, DY2)
                Dim Rad7 As Double = 0

                PX = PickPnt(ID)
                ' The radius used for the new points is measured from the end point to the centre.
                Dim R8 As Double = PX.Distance(SpX)
                Dim ID_2 As Integer = ID
                Dim H As Boolean = IncH(ID)
                Dim V As Boolean = IncV(ID)
                Dim cnd As String = vbTab & "0" & vbTab & "1"
                SetOld()
                ' Adding 2π fixes the sweep direction: kind 2 always steps negatively (clockwise),
                ' kind 3 positively. For a centre at the origin with a start angle of 0 and an end
                ' angle of π/2, Num=2 gives a new point at π/4 for kind 3 and at 5π/4 for kind 2.
                If Val(Da(0)) = 2 Then
                    If Rad3 < Rad6 Then Rad3 += Math.PI * 2
                    Rad7 = (Rad6 - Rad3) / Num
                Else
                    If Rad3 > Rad6 Then Rad6 += Math.PI * 2
                    Rad7 = (Rad6 - Rad3) / Num
                End If

                For I As Integer = 1 To Num - 1
                    Dim Rad8 As Double = I * Rad7 + Rad3
                    Dim np As Point2D = CreatePosXY(R8 * Math.Cos(Rad8) + SpX.X, R8 * Math.Sin(Rad8) + SpX.Y)
                    PickPnt.Insert(ID_2, np)
                    IncH.Insert(ID_2, H)
                    IncV.Insert(ID_2, V)
                    PathCode.Insert(ID_2, Da(0) & ",R" & R8 & cnd)
                    PathCodeSelect.Insert(ID_2, 0)
                    ExtPathCode.Insert(ID_2, "")
                    ID_2 += 1
                Next
                ' When the centre came from H and V, the end point's code is also rewritten to the
                ' R form, so every piece of the split arc has the same kind of code.
                If X < 0 Then
                    PathCode(ID_2) = Da(0) & ",R" & R8 & cnd
                End If

            ' Other move kinds cannot be divided and are left untouched, before SetOld runs.
            Case Else
                Exit Sub
        End Select
        RefreshOutPut()
    End Sub
#End Region

End Class
