' Adds rotation-copy and offset commands to the edit form's menu and turns the point path into
' drawable line and arc entities. The rotation command snapshots PickPnt, IncH, IncV, PathCode,
' PathCodeSelect and ExtPathCode, then appends one rotated copy of all of them for each angle
' entered. These lists grow in step, which keeps PickPnt, PathCode and PathCodeSelect
' index-aligned, as GetEntFromPickPnt reads them by the same index. The offset handlers read a
' pitch (and a count for copies), choose the side by sign, and pass the work to PntList.ActOffset,
' ActOffsetCopy or ActInvOffSetCopy. SortArcOnPnt orders points lying on an arc by walking along
' it from an edge point, using the circle and tolerance helpers at the end.
Partial Public Class EditForm
    Inherits Form

#Region "旋回複写"
    Private Sub 相対旋回複写ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 相対旋回複写ToolStripMenuItem1.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        ' The TurningDirection setting defaults to CW and is compared in upper case, so "cw" also
        ' counts; it changes only the prompt text and the sign applied to each entered angle.
        Dim CW As Boolean = (UCase(GetCnf("TurningDirection", "CW")) = "CW")
        Dim AngPrompt As String = "回転角度指定(反時計回り)"
        If CW = True Then AngPrompt = "回転角度指定(時計回り)"

        ' The first axis name labels the horizontal center prompt and the second labels the
        ' vertical one.
        Dim H_Axis = Geom.KeyAbsArray()(0)
        Dim V_Axis = Geom.KeyAbsArray()(1)

        Dim BaseX As Double = Val(NumInput(H_Axis & "軸中心", "0", 1))
        Dim BaseY As Double = Val(NumInput(V_Axis & "軸中心", "0", 1))

        ' These snapshots are taken before the loop, so every pass rotates the originals rather
        ' than copies already appended, and each pass adds exactly one full copy.
        Dim PickPntCopy() = PickPnt.ToArray
        Dim IncHC() = IncH.ToArray
        Dim IncVC() = IncV.ToArray
        Dim PathCodeCopy() As String = PathCode.ToArray
        Dim PathSel() As Integer = PathCodeSelect.ToArray
        Dim ExtPathCodeCopy() As String = ExtPathCode.ToArray


        Dim CenterXY As New Point2D
        ' The center, entered in input units, is converted with PicPosX and PicPosY into the
        ' coordinates PickPnt holds before points are measured from it.
        CenterXY.SetXY(PicPosX(BaseX), PicPosY(BaseY))

        ' CurrentAng is a running total, so each copy is rotated from the original by the sum so
        ' far: entering 90 and then 90 counterclockwise gives copies at 90 and 180 degrees, or -90
        ' and -180 in CW mode.
        Dim CurrentAng As Double = 0.0
        Dim RotationVal As Double = 0.0
        Do
            ' The previous angle is offered as the default for the next prompt, so repeated equal
            ' steps need only confirmation.
            RotationVal = Val(NumInput("旋回角度を指定してください" & vbCrLf & AngPrompt & "角度=0 で終了", RotationVal, 1))
            If RotationVal = 0 Then Exit Do
            CurrentAng += IIf(CW = True, -RotationVal, RotationVal)
            ' The loop ends once the total reaches a full turn; for example 120+120+120 = 360
            ' stops before a third copy that would lie on the original.
            If Math.Abs(CurrentAng) >= 360.0 Then Exit Do


            Call SetOld()

            '最終行が最区切りセパレータか？
            Dim MaxC As Integer = ExtPathCode.Count - 1
            ' The section-break marker is appended to the last ExtPathCode line only if it is
            ' missing, after a space when that line already has text, so each copied block begins
            ' after a break.
            If ExtPathCode(MaxC).IndexOf("(----SectionBreak----)") = -1 Then
                'セパレータ未存在につき新規追加
                If ExtPathCode(MaxC) <> "" Then ExtPathCode(MaxC) &= " "
                ExtPathCode(MaxC) &= "(----SectionBreak----)"
            End If

            For Each XY In PickPntCopy
                ' Each point is shifted so the center becomes the origin, rotated by the total
                ' angle in radians, then shifted back.
                Dim WorkXY As Point2D = CreatePosXY(XY.X - CenterXY.X, XY.Y - CenterXY.Y)
                Dim RetXY As Point2D = SpinXY(WorkXY, ToRadian(CurrentAng))

                PickPnt.Add(RetXY.ShiftPnt(CenterXY.X, CenterXY.Y))
            Next

            ' A path code may hold several tab-separated alternatives; every one is processed,
            ' because the chosen alternative is copied separately from PathSel.
            For Each CDC As String In PathCodeCopy
                Dim StArr() As String = Split(CDC, vbTab)
                For m As Integer = 0 To UBound(StArr)

                    Dim ArcArr() = Split(StArr(m), ",")
                    ' Only arc codes 2 and 3 are changed; words of any other code are copied as
                    ' they are.
                    Dim ArcCode As Integer = Val(Trim(ArcArr(0)))

                    If ArcCode = 2 Or ArcCode = 3 Then
                        ' H adds 1 and V adds 2, so the total is 3 only with exactly one H and one
                        ' V; arcs with no H/V pair, or with a repeated letter (H,H,V gives 4),
                        ' keep their words unrotated.
                        Dim GrpCount As Integer = 0
                        Dim SpinXY1 As New Point2D
                        For k1 As Integer = 1 To UBound(ArcArr)
                            Dim WorkVar() As String = Split(SplitTrailingNumber(ArcArr(k1), " "), " ")
                            Select Case WorkVar(0)
                                Case "H"
                                    SpinXY1.X = Val(WorkVar(1))
                                    GrpCount += 1
                                Case "V"
                                    SpinXY1.Y = Val(WorkVar(1))
                                    GrpCount += 2
                            End Select
                        Next
                        If GrpCount = 3 Then

                            'リスト再編集
                            SpinXY1 = SpinXY(SpinXY1, ToRadian(CurrentAng))
                            For k2 As Integer = 1 To UBound(ArcArr)
                                Dim WorkVar() As String = Split(SplitTrailingNumber(ArcArr(k2), " "), " ")
                                If WorkVar(0) = "H" Then
                                    ' The rewritten word drops any spacing and uses the default
                                    ' Double text, so results can carry tiny residues such as
                                    ' about 6.1E-16 instead of 0.
                                    ArcArr(k2) = "H" & SpinXY1.X
                                End If
                                If WorkVar(0) = "V" Then
                                    ArcArr(k2) = "V" & SpinXY1.Y
                                End If
                            Next
                            StArr(m) = Join(ArcArr, ",")

                        End If
                    End If

                Next
                PathCode.Add(Join(StArr, vbTab))
            Next

            ' Increments, selections and extra codes are appended unchanged and in the same order,
            ' keeping them aligned with the new points and path codes.
            IncH.AddRange(IncHC.ToList)
            IncV.AddRange(IncVC.ToList)
            PathCodeSelect.AddRange(PathSel.ToList)

            ExtPathCode.AddRange(ExtPathCodeCopy.ToList)

            ' The output is refreshed after each pass, so each copy is shown before the next angle
            ' is asked for.
            Call RefreshOutPut()
            PntList.RichTextBox1.SelectionStart = Len(PntList.RichTextBox1.Text)
            PntList.RichTextBox1.SelectionLength = 0
            PntList.IndexChange()
        Loop


    End Sub
#End Region

#Region "オフセット処理"
    Private Sub 右lにオフセットToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 右lにオフセットToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        ' An offset needs at least two points, that is, one segment.
        If PickPnt.Count < 2 Then Exit Sub

        Dim StandardStr As String = GetCnf("StandardOffSet", "0")
        Dim OffSetPitch As String = GetCnf("OffSetPitch", "")
        ' The sign picks the side: the right-hand commands take the absolute value and negate it,
        ' while the left-hand commands pass a positive value.
        Dim OffSetVal As Single = Math.Abs(Val(NumInput("オフセット値", StandardStr, OffSetPitch)))

        PntList.ActOffset(-OffSetVal)
    End Sub

    Private Sub 現パスから右にオフセット複写ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現パスから右にオフセット複写ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count < 2 Then Exit Sub

        Dim OffSetVal As Double = Math.Abs(Val(NumInput("オフセットピッチ", 0, 1)))
        ' A zero or non-numeric pitch exits without copying.
        If OffSetVal = 0 Then Exit Sub

        ' The count is made absolute, so -3 gives 3 copies; assigning the Double to Integer rounds
        ' to even, so 2.5 gives 2.
        Dim CopyCount As Integer = Math.Abs(Val(NumInput("複写回数", 1, 1)))
        ' The two right-hand copy commands differ only in calling ActOffsetCopy or
        ' ActInvOffSetCopy; both pass a negative pitch.
        ActOffsetCopy(-OffSetVal, CopyCount)

    End Sub

    Private Sub 現パスに右オフセット複写ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 現パスに右オフセット複写ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count < 2 Then Exit Sub

        Dim OffSetVal As Double = Math.Abs(Val(NumInput("オフセットピッチ", 0, 1)))
        If OffSetVal = 0 Then Exit Sub

        Dim CopyCount As Integer = Math.Abs(Val(NumInput("複写回数", 1, 1)))
        ActInvOffSetCopy(-OffSetVal, CopyCount)

    End Sub

    Private Sub 左にオフセット移動ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左にオフセット移動ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count < 2 Then Exit Sub


        Dim StandardStr As String = GetCnf("StandardOffSet", "0")
        Dim OffSetPitch As String = GetCnf("OffSetPitch", "")
        ' Here the value is not made absolute, so a negative entry passes a negative offset, the
        ' sign the right-hand commands use.
        Dim OffSetVal As Single = Val(NumInput("オフセット値", StandardStr, OffSetPitch))

        PntList.ActOffset(OffSetVal)
    End Sub

    Private Sub パスから左オフセット複写ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles パスから左オフセット複写ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count < 2 Then Exit Sub

        Dim OffSetVal As Double = Math.Abs(Val(NumInput("オフセットピッチ", 0, 1)))
        If OffSetVal = 0 Then Exit Sub

        Dim CopyCount As Integer = Math.Abs(Val(NumInput("複写回数", 1, 1)))

        ' Same as the right-hand copy, but with a positive pitch.
        ActOffsetCopy(OffSetVal, CopyCount)

    End Sub

    Private Sub パスに左オフセット複写ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles パスに左オフセット複写ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count < 2 Then Exit Sub

        Dim OffSetVal As Double = Math.Abs(Val(NumInput("オフセットピッチ", 0, 1)))
        If OffSetVal = 0 Then Exit Sub

        Dim CopyCount As Integer = Math.Abs(Val(NumInput("複写回数", 1, 1)))

        ActInvOffSetCopy(OffSetVal, CopyCount)

    End Sub
#End Region

    ''' <summary>
    ''' Builds one entity per segment from point i-1 to point i, starting at 1 because point 0 has
    ''' no predecessor, so PathCode(0) is never read.
    ''' </summary>
    Private Function GetEntFromPickPnt() As List(Of EntDraw)

        ' Collects the last numeric R, H and V words and returns {R} when only R is given, {H,V}
        ' when both are given without R, and an empty array otherwise; "R10" gives {10},
        ' "H5","V-3" gives {5,-3}, "R10","H5" gives {}.
        Dim MakeCodeArrayLam =
        Function(Arr As String()) As Double()
            Dim rVar As Double() = Nothing
            Dim R1 As String = "", H1 As String = "", V1 As String = ""

            For Each C1 In Arr
                Select Case C1.Substring(0, 1)
                    Case "R"
                        Dim WVal As String = C1.Substring(1)
                        If IsNumeric(WVal) Then
                            R1 = WVal
                        End If
                    Case "H"
                        Dim WVal As String = C1.Substring(1)
                        If IsNumeric(WVal) Then
                            H1 = WVal
                        End If
                    Case "V"
                        Dim WVal As String = C1.Substring(1)
                        If IsNumeric(WVal) Then
                            V1 = WVal
                        End If
                End Select
            Next

            If R1 <> "" And H1 = "" And V1 = "" Then 'Rのみ
                rVar = {Val(R1)}
            ElseIf R1 = "" And H1 <> "" And V1 <> "" Then 'H&Vのみ
                rVar = {Val(H1), Val(V1)}
            Else : rVar = {}
            End If

            Return rVar
        End Function


        Dim EntArr As New List(Of EntDraw)


        For i As Integer = 1 To UBound(PathCode.ToArray)

            ' The selected tab-separated alternative is split on commas; for example "1" & vbTab &
            ' "2,R10" with selection 1 gives {"2","R10"}.
            Dim StArr() As String = Split(Split(PathCode(i), vbTab)(PathCodeSelect(i)), ",")


            Select Case StArr(0)
                ' Codes 0 and 1 both make a straight segment; code 0 is marked with L_Width -1.
                Case "1", "0"


                    Dim LineEnt As EntDraw = GetLineXY(PickPnt(i - 1), PickPnt(i))
                    If StArr(0) = "0" Then LineEnt.L_Width = -1
                    EntArr.Add(LineEnt)


                Case "2"

                    Dim Arr = MakeCodeArrayLam(StArr)
                    ' One value selects the radius form and two the center-offset form; an empty
                    ' result adds nothing, so the list can be shorter than the number of segments.
                    Select Case Arr.Count
                        Case 1
                            EntArr.Add(CreateArcCW(PickPnt(i - 1), PickPnt(i), Arr(0)))

                        Case 2
                            EntArr.Add(IJK_ArcCW(PickPnt(i - 1), PickPnt(i), Arr(0), Arr(1)))

                    End Select

                Case "3"
                    Dim Arr = MakeCodeArrayLam(StArr)
                    Select Case Arr.Count
                        Case 1
                            EntArr.Add(CreateArcCCW(PickPnt(i - 1), PickPnt(i), Arr(0)))

                        Case 2
                            EntArr.Add(IJK_ArcCCW(PickPnt(i - 1), PickPnt(i), Arr(0), Arr(1)))

                    End Select

            End Select

        Next

        Return EntArr

    End Function

    Private Function XY_Line(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double) As EntDraw
        Dim NewEnt As New EntDraw
        NewEnt.EntType = "LINE"
        NewEnt.Pos = New List(Of Point2D)
        Dim P As New Point2D
        P.SetXY(X1, Y1)
        NewEnt.Pos.Add(P)
        Dim P1 As New Point2D
        P1.SetXY(X2, Y2)
        NewEnt.Pos.Add(P1)

        Return NewEnt

    End Function

    Private Function GetLineXY(Pos1 As Point2D, Pos2 As Point2D) As EntDraw
        Dim NewEnt As New EntDraw
        NewEnt.EntType = "LINE"
        NewEnt.Pos = New List(Of Point2D)

        NewEnt.Pos.Add(Pos1)
        NewEnt.Pos.Add(Pos2)

        Return NewEnt
    End Function

    Private Function CreateArcCCW(PntStart As Point2D, PntEnd As Point2D, Radius As Double) As EntDraw
        Dim rEnt As New EntDraw

        Dim CenterAng As Double = GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y)
        Dim S_L As Double = PntStart.Distance(PntEnd) * 0.5
        ' The height from the chord's midpoint to the center needs a radius of at least half the
        ' chord; a smaller radius makes the root NaN.
        Dim H1 As Double = (Radius ^ 2.0 - S_L ^ 2.0) ^ 0.5
        Dim WorkXY As Point2D = CreatePosXY(S_L, H1)
        ' The center is built in a frame along the chord and turned to the chord's direction; the
        ' positive height puts it left of travel. Start (0,0), end (6,0), R=5 gives S_L 3, H1 4,
        ' center (3,4).
        Dim ArcPnt As Point2D = SpinXY(WorkXY, CenterAng).ShiftPnt(PntStart.X, PntStart.Y)
        ArcPnt.Tag = "中心"

        With rEnt
            .EntType = "ARC"
            .Radius = Radius
            ' Both angles are measured from the center, giving a counterclockwise arc from start
            ' to end.
            .StartAngle = GetAng(PntStart.X - ArcPnt.X, PntStart.Y - ArcPnt.Y)
            .EndAngle = GetAng(PntEnd.X - ArcPnt.X, PntEnd.Y - ArcPnt.Y)
            .Pos = New List(Of Point2D)
            .Pos.Add(ArcPnt)

            .Pos.Add(PntStart.Clone)
            .Pos.Add(PntEnd.Clone)

        End With

        Return rEnt
    End Function

    Private Function IJK_ArcCCW(PntStart As Point2D, PntEnd As Point2D, C_DiffH As Double, C_DiffV As Double) As EntDraw
        ' H and V are the center's offset from the start point, so the start angle comes from the
        ' reversed offset; start (0,0) with H3,V4 gives center (3,4) and radius 5.
        Dim ArcPnt As Point2D = PntStart.ShiftPnt(C_DiffH, C_DiffV)
        ArcPnt.Tag = "中心"
        Dim rEnt As New EntDraw
        With rEnt
            .EntType = "ARC"
            .Radius = ArcPnt.Distance(PntStart)
            .StartAngle = GetAng(-C_DiffH, -C_DiffV)
            .EndAngle = GetAng(PntEnd.X - ArcPnt.X, PntEnd.Y - ArcPnt.Y)
            .Pos = New List(Of Point2D)
            .Pos.Add(ArcPnt)

            .Pos.Add(PntStart.Clone)
            .Pos.Add(PntEnd.Clone)

        End With

        Return rEnt
    End Function


    Private Function CreateArcCW(PntStart As Point2D, PntEnd As Point2D, Radius As Double) As EntDraw
        Dim rEnt As New EntDraw

        Dim CenterAng As Double = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))
        Dim S_L As Double = PntStart.Distance(PntEnd) * 0.5
        Dim H1 As Double = (Radius ^ 2.0 - S_L ^ 2.0) ^ 0.5
        ' The negative height puts the center right of travel; the earlier example gives (3,-4).
        Dim WorkXY As Point2D = CreatePosXY(S_L, -H1)
        Dim ArcPnt As Point2D = SpinXY(WorkXY, CenterAng).ShiftPnt(PntStart.X, PntStart.Y)
        ArcPnt.Tag = "中心"

        With rEnt
            .EntType = "ARC"
            .Radius = Radius
            ' Start and end are swapped, and Pos lists the end before the start, so the stored arc
            ' runs counterclockwise from the end point back to the start point.
            .StartAngle = GetAng(PntEnd.X - ArcPnt.X, PntEnd.Y - ArcPnt.Y)
            .EndAngle = GetAng(PntStart.X - ArcPnt.X, PntStart.Y - ArcPnt.Y)
            .Pos = New List(Of Point2D)
            .Pos.Add(ArcPnt)

            .Pos.Add(PntEnd.Clone)
            .Pos.Add(PntStart.Clone)

        End With

        Return rEnt
    End Function

    Private Function IJK_ArcCW(PntStart As Point2D, PntEnd As Point2D, C_diffH As Double, C_DiffV As Double) As EntDraw
        Dim ArcPnt As Point2D = PntStart.ShiftPnt(C_diffH, C_DiffV)
        ArcPnt.Tag = "中心"
        Dim rEnt As New EntDraw
        With rEnt
            .EntType = "ARC"
            .Radius = ArcPnt.Distance(PntStart)
            ' The angles are swapped as in CreateArcCW, but Pos keeps the start point before the
            ' end point.
            .EndAngle = GetAng(-C_diffH, -C_DiffV)
            .StartAngle = GetAng(PntEnd.X - ArcPnt.X, PntEnd.Y - ArcPnt.Y)
            .Pos = New List(Of Point2D)
            .Pos.Add(ArcPnt)

            .Pos.Add(PntStart.Clone)
            .Pos.Add(PntEnd.Clone)

        End With

        Return rEnt

    End Function

    ''' <summary>
    ''' Equal to Var times the horizontal ratio minus the value in TextBox1; with ratio 2 and 10
    ''' entered, Var 7 gives (7-5)*2 = 4.
    ''' </summary>
    Private Function NcdPosX(Var As Double) As Double
        Dim Crt As Integer = Geom.Crt
        Dim PicAxRatio As Double = Geom.Dimension(Crt).AxisH.Ratio
        Dim AxPointVal As Double = Val(MyConsole.TextBox1.Text) / PicAxRatio
        Return (Var - AxPointVal) * PicAxRatio
    End Function
    ''' <summary>
    ''' Same conversion for the vertical axis, using its ratio and TextBox2.
    ''' </summary>
    Private Function NcdPosY(Var As Double) As Double
        Dim Crt As Integer = Geom.Crt
        Dim PicAxRatio As Double = Geom.Dimension(Crt).AxisV.Ratio
        Dim AxPointVal As Double = Val(MyConsole.TextBox2.Text) / PicAxRatio
        Return (Var - AxPointVal) * PicAxRatio
    End Function

    Private Function GetMinX(VarList As List(Of EntDraw)) As Double
        ' Seeded from the first entity's extent, so the list must not be empty.
        Dim ReVar As Double = VarList(0).MinX

        For Each EN1 In VarList
            If EN1.MinX < ReVar Then ReVar = EN1.MinX
        Next
        Return ReVar
    End Function
    ''' <summary>
    ''' Like GetMinX, this reads VarList(0) before the loop, with the comparison reversed to keep
    ''' the largest value.
    ''' </summary>
    Private Function GetMaxX(VarList As List(Of EntDraw)) As Double
        Dim ReVar As Double = VarList(0).MaxX

        For Each EN1 In VarList
            If EN1.MaxX > ReVar Then ReVar = EN1.MaxX
        Next
        Return ReVar
    End Function

    Private Function GetMinY(VarList As List(Of EntDraw)) As Double
        Dim ReVar As Double = VarList(0).MinY

        For Each EN1 In VarList
            If EN1.MinY < ReVar Then ReVar = EN1.MinY
        Next
        Return ReVar
    End Function
    Private Function GetMaxY(VarList As List(Of EntDraw)) As Double
        Dim ReVar As Double = VarList(0).MaxY

        For Each EN1 In VarList
            If EN1.MaxY > ReVar Then ReVar = EN1.MaxY
        Next
        Return ReVar
    End Function

    ''' <summary>
    ''' Keeps LINE and ARC entities whose layer is in EnhLayer; the returned list holds the same
    ''' objects as PictEnt, not copies.
    ''' </summary>
    Private Function EnhanceLineArc() As List(Of EntDraw)
        Dim NewList As New List(Of EntDraw)
        For Each EN1 In PictEnt
            If EnhLayer.IndexOf(EN1.Layer) <> -1 Then
                If EN1.EntType = "LINE" Or EN1.EntType = "ARC" Then
                    NewList.Add(EN1)
                End If
            End If
        Next

        Return NewList
    End Function

    ''' <summary>
    ''' Each entity is cloned and given a new Pos list of shifted points, so the source entity's Pos
    ''' list is not changed.
    ''' </summary>
    Private Function DiffEntList(VarList As List(Of EntDraw), DiffX As Double, DiffY As Double) As List(Of EntDraw)
        Dim NewList As New List(Of EntDraw)
        For Each EN1 In VarList
            Dim NewPosList As New List(Of Point2D)
            For Each Pnt In EN1.Pos
                NewPosList.Add(Pnt.ShiftPnt(DiffX, DiffY))
            Next
            Dim NewEn As EntDraw = EN1.Clone
            NewEn.Pos = NewPosList
            NewList.Add(NewEn)
        Next
        Return NewList
    End Function

    ''' <summary>
    ''' Returns the distinct points in the order met when walking along the arc from VarEdge in
    ''' small steps.
    ''' </summary>
    Private Function SortArcOnPnt(VarArc As EntDraw, VarList As List(Of Point2D), VarEdge As Point2D) As List(Of Point2D)
        Dim wList As New List(Of Point2D)
        For Each W_Xy In VarList
            If ChkExistListXY(W_Xy, wList) = False Then
                wList.Add(W_Xy)
            End If
        Next

        ' With one distinct point or none, the deduplicated list is returned.
        If wList.Count <= 1 Then
            Return wList
        End If

        Dim SearchRadius As Double = VarArc.Radius


        ' The step is the smallest distance between any two distinct points, capped at the arc
        ' radius; radius 10 and closest pair 4 give 4, halved below to 2.
        For RC1 As Integer = 0 To wList.Count - 1
            For RC2 As Integer = 0 To wList.Count - 1
                If RC1 <> RC2 Then
                    Dim W_Rng As Double = wList(RC1).Distance(wList(RC2))
                    If W_Rng < SearchRadius Then
                        SearchRadius = W_Rng
                    End If
                End If
            Next
        Next
        ' At half the closest spacing two points rarely fall in one probe circle; if they do, the
        ' first in list order is taken.
        SearchRadius /= 2.0
        If SearchRadius < ErrRng Then SearchRadius = ErrRng

        Dim I_List As New List(Of Point2D)
        I_List.Add(VarEdge)

        Dim E_List As New List(Of Point2D)


        Do
            Dim ChkC As EntDraw = CreateCircle(GetAftXY(I_List), SearchRadius)
            For Each ChkXY In wList.ToArray
                If CheckInCircle(ChkC, ChkXY) = True Then
                    E_List.Add(ChkXY)
                    wList.Remove(ChkXY)
                    Exit For
                End If
            Next
            ' The last remaining point is appended without more walking, so it always ends the
            ' result.
            If wList.Count = 1 Then
                E_List.Add(wList(0))
                Exit Do
            End If
            ' The next walk point is an intersection of the probe circle with the arc that was not
            ' visited before; the loop assumes one always remains.
            Dim CrosList As List(Of Point2D) = EntCrossByEnt(ChkC, VarArc, False)
            For Each CrosXY In CrosList.ToArray
                If ChkExistListXY(CrosXY, I_List) = True Then
                    CrosList.Remove(CrosXY)
                End If
            Next
            I_List.Add(CrosList(0))
        Loop
        Return E_List
    End Function

    Private Function ChkExistListXY(ChkXY As Point2D, VarList As List(Of Point2D)) As Boolean

        For Each XY1 In VarList
            ' The tolerance test is inclusive, so a point exactly ErrRng away counts as already
            ' present.
            If ChkXY.Distance(XY1) <= ErrRng Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function CreateCircle(PosCenter As Point2D, VarRadius As Double) As EntDraw
        Dim NewEnt As New EntDraw
        With NewEnt
            .EntType = "CIRCLE"
            .Pos = New List(Of Point2D)
            .Pos.Add(PosCenter)
            .Radius = VarRadius
        End With
        Return NewEnt
    End Function

    Private Function GetAftXY(VarListXY As List(Of Point2D)) As Point2D
        ' A clone is returned so the probe circle's center does not share the walk list's point.
        Return VarListXY(VarListXY.Count - 1).Clone
    End Function

    Private Function CheckInCircle(VarCircle As EntDraw, PntChk As Point2D) As Boolean
        Dim Rad As Double = VarCircle.Radius
        ' The radius is widened by ErrRng so points on the boundary count as inside.
        If VarCircle.Pos(0).Distance(PntChk) <= Rad + ErrRng Then Return True Else Return False
    End Function

End Class
