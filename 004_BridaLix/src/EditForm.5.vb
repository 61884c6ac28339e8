' Geometry helpers and menu handlers for the edit form, sharing the form's six parallel lists
' PickPnt, IncH, IncV, PathCode, PathCodeSelect and ExtPathCode, where each index describes one
' picked point. The helpers test whether a point lies on a line, arc or circle entity, read
' tab-separated path-code strings, work out tangent angles and arc centers for straight, CW and
' CCW moves, and convert between model, picture and clock-angle values. Handlers that rebuild the
' lists call SetOld before replacing them, so Undo can restore the previous state, and then call
' RefreshOutPut and PntList.IndexChange. Most other menu items pass straight to PntList. Stock,
' save and clipboard use MenuConsole.PathData or PointData, chosen by PntList.TgrPath.
Option Explicit On

Partial Public Class EditForm
    Inherits System.Windows.Forms.Form

    '点とパスの判別(オンならTrue)
    Private Function CheckEntOn(VarEnt As EntDraw, Tgt As Point2D) As Boolean
        ' Starts as True and is cleared by each failed test, so an EntType other than LINE, ARC or
        ' CIRCLE always counts as on.
        Dim TgrOn As Boolean = True
        Select Case UCase(VarEnt.EntType)
            Case "LINE"
                Dim SP As Point2D = VarEnt.PosStart
                Dim EP As Point2D = VarEnt.PosEnd
                ' Triangle test: the two distances to Tgt add up to the segment length only when
                ' Tgt lies on it. For SP(0,0), EP(10,0) and Tgt(5,0) the result is 5+5-10=0.
                If Math.Abs(SP.Distance(Tgt) + EP.Distance(Tgt) - SP.Distance(EP)) > ErrRng Then '頂点とTgtの距離がStart,Endの距離より長かったら、線上に点は存在しない-->なので無効！
                    TgrOn = False
                End If
            Case "ARC"
                Dim Cen As Point2D = VarEnt.Pos(0)
                Dim DgrTgt As Double = GetAng(Tgt.X - Cen.X, Tgt.Y - Cen.Y)
                ' An arc's end points count as on before any angle test, so angle rounding cannot
                ' reject them.
                If Tgt.Distance(VarEnt.PosStart) <= ErrRng Then Return True
                If Tgt.Distance(VarEnt.PosEnd) <= ErrRng Then Return True
                ' When the start angle is below the end angle, the arc's span is the plain range
                ' between them. Otherwise the arc wraps through zero, and only angles strictly
                ' between end and start lie outside it.
                If AngMod(VarEnt.StartAngle) < AngMod(VarEnt.EndAngle) Then
                    If DgrTgt < AngMod(VarEnt.StartAngle) Or DgrTgt > AngMod(VarEnt.EndAngle) Then
                        TgrOn = False
                    End If
                Else
                    If DgrTgt > AngMod(VarEnt.EndAngle) And DgrTgt < AngMod(VarEnt.StartAngle) Then
                        TgrOn = False
                    End If
                End If

                '半径判定
                If Not TgrOn Then GoTo SKIP
                Dim VarDnc As Double = VarEnt.Pos(0).Distance(Tgt)

                ' A point fails only if both the HoboEq test and the ErrRng tolerance reject the
                ' gap between its distance and the radius.
                If Not HoboEq(Math.Abs(VarDnc), VarEnt.Radius) And Math.Abs(VarDnc - VarEnt.Radius) > ErrRng Then TgrOn = False
            Case "CIRCLE"
                ' A full circle needs only the distance-to-center test.
                If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > ErrRng Then TgrOn = False
        End Select
SKIP:
        Return TgrOn
    End Function

    Private Function Get1stPathCode(VarRowXac As String) As Integer
        ' Takes the third tab field, cuts it at the first "/" and then at the first ",", and
        ' converts the leading number. For example, a third field of "2,R5/3" gives 2.
        Get1stPathCode = CInt(Val(Split((Split((Split(VarRowXac, vbTab)(2)), "/")(0)), ",")(0)))
    End Function

    Private Function GetGeomXac(VarX As Double, VarY As Double) As String
        Dim VarGeom As String = vbNullString
        ' Join puts a space between every element, so X=1.5 and Y=2 give "1.5 a <tab> 2 a <tab>".
        ' GetXacXY reads this back.
        VarGeom = Join({CStr(VarX), "a", vbTab, CStr(VarY), "a", vbTab}, " ")
        Return VarGeom
    End Function

    Private Function GetXacXY(Str As String) As Point2D
        Dim StrArray As String() = Split(Str, vbTab)
        ' Val stops at the first non-numeric character, so the trailing " a" in each tab field is
        ' ignored.
        GetXacXY = CreatePosXY(Val(StrArray(0)), Val(StrArray(1)))
    End Function

    ''' <summary>
    ''' For example, 90 gives Math.PI/2.
    ''' </summary>
    Private Shared Function ToRadian(Degrees As Double) As Double
        ' 度をラジアンに変換するには 360 度で割り、2πラジアンを乗じます。
        Return Degrees * (Math.PI / 180)
    End Function
    Private Shared Function ToDegree(Radian As Double) As Double
        ' ラジアンを度に変換するには 2πラジアンで割り、360 度を乗じます。
        Return Radian * (180.0 / Math.PI)
    End Function

    Private Function GetExAng(ID As Integer) As Double
        ' Uses the alternative chosen by PathCodeSelect(ID) from the tab-separated codes of point
        ' ID, split on commas. Field 0 is the move code: 0 or 1 is straight, 2 is CW, 3 is CCW. ID
        ' must be at least 1, because the move starts at PickPnt(ID-1).
        Dim StrArr As String() = Split(Split(PathCode(ID), vbTab)(PathCodeSelect(ID)), ",")
        ' Any other move code leaves the result as NaN.
        GetExAng = Double.NaN
        Select Case Val(StrArr(0))
            Case 0, 1
                ' For a straight move, the exit direction is the chord direction from the previous
                ' point.
                GetExAng = GetAng(PickPnt(ID).X - PickPnt(ID - 1).X, PickPnt(ID).Y - PickPnt(ID - 1).Y)
            Case 2 'CW
                If StrArr(1).Substring(0, 1) = "R" Then
                    'R形状
                    Dim CenPnt As Point2D = GetCenterCW(PickPnt(ID - 1), PickPnt(ID), Val(StrArr(1).Substring(1)))
                    Dim PstAx As Double = PickPnt(ID).X
                    Dim PstAy As Double = PickPnt(ID).Y
                    ' The radius runs from the center to the end point. Subtracting a quarter turn
                    ' gives the direction of travel on a clockwise arc.
                    GetExAng = AngMod(GetAng(PstAx - CenPnt.X, PstAy - CenPnt.Y) - (Math.PI / 2))
                Else
                    '計算
                    'C
                    Dim TgtAx As Double = PickPnt(ID - 1).X + Val((StrArr(1).Substring(1))) - PickPnt(ID).X
                    Dim TgtAy As Double = PickPnt(ID - 1).Y + Val((StrArr(2).Substring(1))) - PickPnt(ID).Y

                    GetExAng = AngMod(GetAng(-TgtAx, -TgtAy) - (Math.PI / 2))

                End If
            Case 3 'CCW
                If StrArr(1).Substring(0, 1) = "R" Then
                    'R形状
                    Dim CenPnt As Point2D = GetCenterCCW(PickPnt(ID - 1), PickPnt(ID), Val(StrArr(1).Substring(1)))
                    Dim PstAx As Double = PickPnt(ID).X
                    Dim PstAy As Double = PickPnt(ID).Y
                    ' A counterclockwise arc adds the quarter turn instead of subtracting it.
                    GetExAng = AngMod(GetAng(PstAx - CenPnt.X, PstAy - CenPnt.Y) + (Math.PI / 2))
                Else
                    '計算
                    'C
                    Dim TgtAx As Double = PickPnt(ID - 1).X + Val((StrArr(1).Substring(1))) - PickPnt(ID).X
                    Dim TgtAy As Double = PickPnt(ID - 1).Y + Val((StrArr(2).Substring(1))) - PickPnt(ID).Y

                    GetExAng = AngMod(GetAng(-TgtAx, -TgtAy) + (Math.PI / 2))
                End If
        End Select
    End Function
    Private Function GetInAng(ID As Integer) As Double
        ' Mirror of GetExAng: it reads the code of the move that leaves point ID, so ID+1 must
        ' exist in PickPnt and PathCode.
        Dim StrArr As String() = Split(Split(PathCode(ID + 1), vbTab)(PathCodeSelect(ID + 1)), ",")
        GetInAng = Double.NaN
        Select Case Val(StrArr(0))
            Case 0, 1
                GetInAng = GetAng(PickPnt(ID + 1).X - PickPnt(ID).X, PickPnt(ID + 1).Y - PickPnt(ID).Y)
            Case 2 'CW
                If StrArr(1).Substring(0, 1) = "R" Then
                    'R形状
                    Dim CenPnt As Point2D = GetCenterCW(PickPnt(ID), PickPnt(ID + 1), Val(StrArr(1).Substring(1)))
                    ' The tangent is taken at the start of the next move, so the radius runs to
                    ' PickPnt(ID), not PickPnt(ID+1).
                    Dim PstAx As Double = PickPnt(ID).X
                    Dim PstAy As Double = PickPnt(ID).Y
                    GetInAng = AngMod(GetAng(PstAx - CenPnt.X, PstAy - CenPnt.Y) - (Math.PI / 2))
                Else
                    '計算
                    'C
                    Dim TgtAx As Double = -Val((StrArr(1).Substring(1)))
                    Dim TgtAy As Double = -Val((StrArr(2).Substring(1)))

                    GetInAng = AngMod(GetAng(TgtAx, TgtAy) - (Math.PI / 2))

                End If
            Case 3 'CCW
                If StrArr(1).Substring(0, 1) = "R" Then
                    'R形状
                    Dim CenPnt As Point2D = GetCenterCCW(PickPnt(ID), PickPnt(ID + 1), Val(StrArr(1).Substring(1)))
                    Dim PstAx As Double = PickPnt(ID).X
                    Dim PstAy As Double = PickPnt(ID).Y
                    GetInAng = AngMod(GetAng(PstAx - CenPnt.X, PstAy - CenPnt.Y) + (Math.PI / 2))
                Else
                    '計算
                    'C
                    Dim TgtAx As Double = -Val((StrArr(1).Substring(1)))
                    Dim TgtAy As Double = -Val((StrArr(2).Substring(1)))

                    GetInAng = AngMod(GetAng(TgtAx, TgtAy) + (Math.PI / 2))
                End If
        End Select
    End Function

    Private Function GetCenterCCW(PntStart As Point2D, PntEnd As Point2D, Radius As Double) As Point2D
        ' Builds the center in a frame where the chord runs along +X from PntStart, then rotates
        ' it by the chord angle and moves it to PntStart.
        Dim Ang As Double = GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y)
        '中心座標 CCW
        Dim VarDisX As Double = PntStart.Distance(PntEnd) * 0.5
        ' Clamping the half chord to the radius keeps the square root real when the points are
        ' more than a diameter apart. Then the center sits at distance Radius along the chord.
        If VarDisX > Radius Then VarDisX = Radius
        Dim VarDisY As Double = (Radius ^ 2 - VarDisX ^ 2) ^ 0.5
        ' The CCW center is on the +Y side of the chord. From (0,0) to (10,0) with Radius 13, the
        ' half chord is 5 and the height is 12, giving (5,12). GetCenterCW gives (5,-12).
        Dim CenPnt As Point2D = CreatePosXY(VarDisX, VarDisY)
        '回転
        Return SpinXY(CenPnt, Ang).ShiftPnt(PntStart.X, PntStart.Y)

    End Function

    Private Function GetCenterCW(PntStart As Point2D, PntEnd As Point2D, Radius As Double) As Point2D
        Dim Ang As Double = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))
        '中心座標 CW
        Dim VarDisX As Double = PntStart.Distance(PntEnd) * 0.5
        If VarDisX > Radius Then VarDisX = Radius
        Dim VarDisY As Double = (Radius ^ 2 - VarDisX ^ 2) ^ 0.5
        ' The same construction as GetCenterCCW, with the center placed on the -Y side of the
        ' chord.
        Dim CenPnt As Point2D = CreatePosXY(VarDisX, -VarDisY)
        '回転
        Return SpinXY(CenPnt, Ang).ShiftPnt(PntStart.X, PntStart.Y)

    End Function

    Private Function PicPosX(Var As Double) As Double
        Dim VarIndex As Integer = Geom.Crt
        ' Scales by the horizontal ratio of the current dimension, Geom.Crt. The offset typed in
        ' TextBox1 is divided by the same ratio. With Var=10, ratio 2 and offset "4", the result
        ' is 5+2=7.
        Dim VarRatio As Double = Geom.Dimension(VarIndex).AxisH.Ratio
        Dim VarPict As Double = Val(MyConsole.TextBox1.Text) / VarRatio
        Return (Var / VarRatio) + VarPict
    End Function
    Private Function PicPosY(Var As Double) As Double
        Dim VarIndex As Integer = Geom.Crt
        Dim VarRatio As Double = Geom.Dimension(VarIndex).AxisV.Ratio
        Dim VarPict As Double = Val(MyConsole.TextBox2.Text) / VarRatio
        Return (Var / VarRatio) + VarPict
    End Function

    Private Function GrfAng(VarClkAng As Double) As Double
        Dim IsCW As Boolean = (LCase(GetCnf("TurningDirection", "")) = "cw")
        ' Clock base angle in degrees: DefaultClock 0 gives 90 and DefaultClock 3 gives 0. Each
        ' clock step is 30 degrees.
        Dim VarClkBse As Double = (-30 * Val(GetCnf("DefaultClock", "0")) + 90)
        Dim VarAng As Double = VarClkAng
        ' Under the CW setting, clock angles run opposite to graph angles, so the sign is flipped
        ' before the base is added.
        If IsCW Then VarAng = -VarClkAng
        VarAng += VarClkBse
        Return DegMod(VarAng)
    End Function
    Private Function DegClk(VarAng As Double) As Double
        '時計の角度
        Dim VarClkBse As Double = (-30 * Val(GetCnf("DefaultClock", "0")) + 90)
        ' Inverse of GrfAng: with CW and base 90, GrfAng(30) is 60 and DegClk(60) is 30 again.
        Dim VarClkAng As Double = VarAng - VarClkBse
        If LCase(GetCnf("TurningDirection", "")) = "cw" Then VarClkAng *= -1
        Return DegMod(VarClkAng)

    End Function
    Private Function DegMod(ByVal VarDeg As Double) As Double
        '0～360°の範囲に修正する
        '_____________________________________________
        'ARG1   :角度値
        '_____________________________________________

        Do
            ' Adds 360 until the value is positive, then applies Mod. So -30 gives 330, 0 gives 0,
            ' and 720 gives 0.
            If VarDeg > 0 Then Exit Do
            VarDeg += 360
        Loop

        Return (VarDeg Mod 360)

    End Function
    Private Sub UndoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem1.Click
        UndoAct()
    End Sub

    Private Sub クリアToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles クリアToolStripMenuItem.Click
        'UndoListに記録
        SetOld()
        PickPnt = New List(Of Point2D)
        IncH = New List(Of Boolean)
        IncV = New List(Of Boolean)
        PathCode = New List(Of String)
        PathCodeSelect = New List(Of Integer)
        ExtPathCode = New List(Of String)


        RefreshOutPut()
        PntList.IndexChange()
    End Sub

    Private Sub ストックしてクリアToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ストックしてクリアToolStripMenuItem.Click
        ' An empty point list stores nothing and leaves the lists untouched.
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then GoTo SKIP
        '表題追加
        Dim Capt As String = MenuConsole.Capt
        If Capt = "" Then
            ' Without a caption, the stock title falls back to "Path" or "Point" to match the
            ' output currently shown.
            Capt = CStr(IIf(PntList.TgrPath, "Path", "Point"))
        End If
        If MenuConsole.StockTitle Is Nothing Then MenuConsole.StockTitle = New List(Of String)
        If MenuConsole.StockData Is Nothing Then MenuConsole.StockData = New List(Of String)
        '現在のデータをストック
        Dim StrTitle As String = Capt
        Dim Ct As Integer = 1
        ' The user is asked for a title only when the StockDataSplit format contains the
        ' "[DataCaption]" placeholder and SetStockTitle is "on".
        If Not CStr(GetCnf("StockDataSplit", "\n\n\n[DataCaption]\n")).IndexOf("[DataCaption]") = -1 And LCase(GetCnf("SetStockTitle", "OFF")) = "on" Then
            StrTitle = InputStr("表題を入力してください" & vbCrLf & "(ストックリスト表示のみ)", StrTitle, ImeMode.NoControl)
        End If
        ' Keeps the title non-empty and not already in StockTitle. A clash tries Capt01, Capt02
        ' and so on, so an existing "Path" becomes "Path01".
        Do
            If MenuConsole.StockTitle.IndexOf(StrTitle) = -1 And StrTitle <> "" Then
            Else
                StrTitle = Capt & Ct.ToString("00")
                Ct += 1
            End If
        Loop Until MenuConsole.StockTitle.IndexOf(StrTitle) = -1 And StrTitle <> ""
        ' StockTitle and StockData are appended together, so the same index pairs a title with its
        ' data.
        MenuConsole.StockTitle.Add(StrTitle)
        Dim StrStockData As String = vbNullString
        If PntList.TgrPath Then
            StrStockData = MenuConsole.PathData
        Else
            StrStockData = MenuConsole.PointData
        End If
        MenuConsole.StockData.Add(StrStockData)
        'データのクリア
        SetOld()
        PickPnt = New List(Of Point2D)
        IncH = New List(Of Boolean)
        IncV = New List(Of Boolean)
        PathCode = New List(Of String)
        PathCodeSelect = New List(Of Integer)
        ExtPathCode = New List(Of String)


        RefreshOutPut()
        PntList.IndexChange()

SKIP:
    End Sub

    Private Sub 保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存ToolStripMenuItem.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        If PntList.TgrPath Then
            MenuConsole.SaveNCD(MenuConsole.PathData, MenuConsole.Capt)
        Else
            MenuConsole.SaveNCD(MenuConsole.PointData, MenuConsole.Capt)
        End If
        ' The caption is reset after saving, so the next save or stock does not reuse it.
        MenuConsole.Capt = ""
    End Sub

    Private Sub クリップボードにコピーToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles クリップボードにコピーToolStripMenuItem.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim VarStr As String = ""
        If PntList.TgrPath Then
            VarStr = MenuConsole.PathData
        Else
            VarStr = MenuConsole.PointData
        End If
        ' The clipboard and caption are changed only when there is output text. The notice shows
        ' for the InfoTime setting, default "2".
        If VarStr <> "" Then
            Clipboard.Clear()
            MenuConsole.Capt = ""
            Clipboard.SetText(VarStr)
            mInfo("データをクリップしました", "Information", CSng(Val(GetCnf("InfoTime", "2"))))
        End If

    End Sub

    Private Sub Button1_MouseEnter(sender As Object, e As EventArgs) Handles Button1.MouseEnter
        ' Activates the form when the pointer enters a button, so a single click reaches the
        ' button.
        Activate()
    End Sub
    Private Sub Button2_MouseEnter(sender As Object, e As EventArgs) Handles Button2.MouseEnter
        Activate()
    End Sub
    Private Sub Button3_MouseEnter(sender As Object, e As EventArgs) Handles Button3.MouseEnter
        Activate()
    End Sub
    Private Sub Button4_MouseEnter(sender As Object, e As EventArgs) Handles Button4.MouseEnter
        Activate()
    End Sub

    Private Sub 逆順ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 逆順ToolStripMenuItem1.Click
        PntList.ActOrderReverse()
    End Sub

    Private Sub バラ順ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles バラ順ToolStripMenuItem1.Click
        PntList.ActOrderBara()
    End Sub

    Private Sub ループ閉じToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ループ閉じToolStripMenuItem1.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim VarCt As Integer = PickPnt.Count
        ' A path whose last point already matches its first is left as it is.
        If EqCheck(PickPnt(VarCt - 1).Distance(PickPnt(0)), 0) Then GoTo SKIP
        ' The list index is moved past the last point before the first point is given to
        ' SetPickPnt.
        PntList.SetIndex(VarCt)

        SetPickPnt(PickPnt(0))

SKIP:
    End Sub

    Private Sub 右InOutToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 右InOutToolStripMenuItem1.Click
        PntList.IC_Right()
    End Sub

    Private Sub 左InOutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左InOutToolStripMenuItem.Click
        PntList.IC_Left()
    End Sub

    Private Sub 拡縮ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 拡縮ToolStripMenuItem1.Click
        PntList.ActZoom()
    End Sub

    Private Sub 鏡像反転正順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 鏡像反転正順ToolStripMenuItem.Click
        PntList.ActMirror()
    End Sub

    Private Sub 鏡像反転逆順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 鏡像反転逆順ToolStripMenuItem.Click
        PntList.ActMirrorBack()
    End Sub

    Private Sub 現データを複写正順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現データを複写正順ToolStripMenuItem.Click
        PntList.MirrorCopyAft(False)
    End Sub

    Private Sub 現データを複写逆順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現データを複写逆順ToolStripMenuItem.Click
        PntList.MirrorCopyAft(True)
    End Sub

    Private Sub 現データに複写正順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現データに複写正順ToolStripMenuItem.Click
        PntList.ActMirrorCopy()
    End Sub

    Private Sub 現データに複写逆順ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現データに複写逆順ToolStripMenuItem.Click
        PntList.ActMirrorCopyBack()
    End Sub

    Private Sub 移動量ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 移動量ToolStripMenuItem.Click
        PntList.NP_Shift()
    End Sub

    Private Sub 現在位置定義ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現在位置定義ToolStripMenuItem.Click
        ' Needs at least two points.
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 Then Exit Sub
        Dim VarID As Integer = PntList.GetIndex
        Dim PstPnt As Point2D = PickPnt(VarID).Clone
        Dim StrAbsA As String = Geom.KeyAbsArray(0)
        Dim StrAbsB As String = Geom.KeyAbsArray(1)
        Dim VarAbsA As Double = NcdPosX(PstPnt.X)
        Dim VarAbsB As Double = NcdPosY(PstPnt.Y)
        Dim StrInfA As String = "ID = " & VarID & " の " & StrAbsA & " 座標" & vbCrLf & "元値 " & StrAbsA & "=" & NumNC(VarAbsA) & " を再定義"
        Dim StrInfB As String = "ID = " & VarID & " の " & StrAbsB & " 座標" & vbCrLf & "元値 " & StrAbsB & "=" & NumNC(VarAbsB) & " を再定義"
        ' Geom.Order sets which axis is asked for first. Only the prompt order changes.
        If Geom.Order Then VarAbsA = Val(NumInput(StrInfA, NumNC(VarAbsA), 1.0F))
        VarAbsB = Val(NumInput(StrInfB, NumNC(VarAbsB), 1.0F))
        If Not Geom.Order Then VarAbsA = Val(NumInput(StrInfA, NumNC(VarAbsA), 1.0F))
        ' Converts the entered values back into model units with the axis range and offset.
        VarAbsA = VarAbsA / Geom.AxisRngArr(0) + GetOffSet(0)
        VarAbsB = VarAbsB / Geom.AxisRngArr(1) + GetOffSet(1)
        Dim ShiftX As Double = VarAbsA - PstPnt.X
        Dim ShiftY As Double = VarAbsB - PstPnt.Y
        ' If nothing changes, the handler exits before SetOld, so no undo step is recorded.
        If HoboEq(ShiftX, 0) And HoboEq(ShiftY, 0) Then Exit Sub
        SetOld()

        Dim MoveArr As New List(Of Point2D)
        ' Every point gets the same shift, so the whole path moves and the selected point lands on
        ' the entered coordinate. A shift of 2 in X moves all points 2 in X.
        For I = 0 To UBound(PickPnt.ToArray)
            MoveArr.Add(PickPnt(I).ShiftPnt(ShiftX, ShiftY))
        Next
        PickPnt = MoveArr
        RefreshOutPut()
        PictRevAct(Nothing)
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        '指定移動量で,スライド位置・一回のスライド量を指定してコビーパスを生成
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then GoTo SKIP
        '元データの取得
        Dim PstPath() As Point2D = PickPnt.ToArray
        Dim PickPntNw As New List(Of Point2D)
        Dim PstIH() As Boolean = IncH.ToArray
        Dim IncHNw As New List(Of Boolean)
        Dim PstIV() As Boolean = IncV.ToArray
        Dim IncVNw As New List(Of Boolean)
        Dim PstPC() As String = PathCode.ToArray
        Dim PathCodeNw As New List(Of String)
        Dim PstPS() As Integer = PathCodeSelect.ToArray
        Dim PathCodeSelectNw As New List(Of Integer)
        Dim PstEP() As String = ExtPathCode.ToArray
        Dim ExtPathCodeNw As New List(Of String)

        '変位量の要求
        Dim VarShiftX As Double = 0
        Dim VarShiftY As Double = 0
        If Geom.Order Then
            VarShiftX = Val(NumInput(Geom.KeyAbsArray(0) & "軸の変位量(全体)", "0", 1.0F))
            VarShiftY = Val(NumInput(Geom.KeyAbsArray(1) & "軸の変位量(全体)", "0", 1.0F))
        Else
            VarShiftY = Val(NumInput(Geom.KeyAbsArray(1) & "軸の変位量(全体)", "0", 1.0F))
            VarShiftX = Val(NumInput(Geom.KeyAbsArray(0) & "軸の変位量(全体)", "0", 1.0F))
        End If
        ' Totals are entered in display units and divided by the axis ranges into model units, the
        ' same conversion as the position redefine.
        VarShiftX = VarShiftX / Geom.AxisRngArr(0)
        VarShiftY = VarShiftY / Geom.AxisRngArr(1)
        If VarShiftX = 0 And VarShiftY = 0 Then GoTo SKIP
        'パスの幅
        Dim VarWid As Double = (VarShiftX ^ 2 + VarShiftY ^ 2) ^ 0.5
        '一回のシフト量の要求
        Dim VarShift As Double = Val(NumInput("スライド量(一回の)", "0", 1.0F))
        If VarShift = 0 Then GoTo SKIP
        ' A negative step uses its absolute value. The direction comes only from the total shift.
        VarShift = Math.Abs(VarShift)


        Dim VarSx As Double = 0
        Dim VarSy As Double = 0
        Dim TgtDp As Boolean = MsgBox("区切りを挿入しますか？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes
        Do
            Dim dblMoveArr As New List(Of Point2D)
            For I = 0 To UBound(PstPath)
                Dim MovedPnt As New Point2D
                MovedPnt.X = PstPath(I).X + VarSx
                MovedPnt.Y = PstPath(I).Y + VarSy
                dblMoveArr.Add(MovedPnt)
            Next
            PickPntNw.AddRange(dblMoveArr.ToArray.ToList)
            IncHNw.AddRange(PstIH.ToList)
            IncVNw.AddRange(PstIV.ToList)
            PathCodeNw.AddRange(PstPC.ToList)
            PathCodeSelectNw.AddRange(PstPS.ToList)
            ExtPathCodeNw.AddRange(PstEP.ToList)
            ' The last offset is assigned exactly from the totals, so this equality ends the loop
            ' after the final copy.
            If VarSx = VarShiftX And VarSy = VarShiftY Then Exit Do

            '終点判定 かつ スライド量の更新
            If ((VarSx ^ 2 + VarSy ^ 2) ^ 0.5) + VarShift >= VarWid Then
                VarSx = VarShiftX : VarSy = VarShiftY
            Else
                VarSx += (VarShift * VarShiftX / VarWid)
                VarSy += (VarShift * VarShiftY / VarWid)
            End If
            ' A break is added after every copy except the last, because the loop exits before
            ' reaching here on the final pass. The marker is appended to the copy's last
            ' ExtPathCode entry, at most once.
            If TgtDp Then
                With ExtPathCodeNw
                    Dim I As Integer = .Count - 1
                    If .Item(I).IndexOf("(----SectionBreak----)") = -1 Then
                        If .Item(I) <> "" Then .Item(I) &= " "
                        '区切りの挿入
                        .Item(I) &= "(----SectionBreak----)"
                    End If
                End With
            End If
        Loop
        'スライド後のパスをコピー反映
        SetOld()
        PickPnt = PickPntNw
        IncH = IncHNw
        IncV = IncVNw
        PathCode = PathCodeNw
        PathCodeSelect = PathCodeSelectNw
        ExtPathCode = ExtPathCodeNw
        RefreshOutPut()
        ' Moves the caret to the end of the refreshed list text.
        Dim VarSt As Integer = Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionStart = VarSt
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()
SKIP:
    End Sub


End Class
