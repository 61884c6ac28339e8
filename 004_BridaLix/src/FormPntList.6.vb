' Geometry and point-list helpers for the form. They find where two arcs or circles cross or
' touch, and test whether a point lies on a line, arc or circle within the shared tolerance
' ErrRng. They also offset and move entities, build a line or arc between two points from a path
' code, export picked points as tab-separated text, and insert or shift points. The point data is
' held in PickPnt and its companion lists IncH, IncV, PathCode, PathCodeSelect and ExtPathCode,
' which are read at the same index. The editing commands call SetOld before changing these lists
' and RefreshOutPut afterwards.
Option Strict Off
Option Explicit On

Partial Public Class FormPntList
    Inherits Form

    ''' <summary>
    ''' Returns the points where two arcs or circles meet. Each point is tagged as a crossing or a
    ''' tangent point and carries both layers joined by a tab. The case is chosen by comparing the
    ''' centre distance with the sum and difference of the radii, within ErrRng. Concentric equal
    ''' circles, circles too far apart and one circle nested inside the other return an empty list.
    ''' With NotSrcTan set, every tangent case returns empty, so only true crossings come back.
    ''' </summary>
    Private Function ArcArcCross(VarArc As EntDraw, TgtArc As EntDraw, Optional NotSrcTan As Boolean = False) As List(Of Point2D)
        Dim PosSrc As Point2D = VarArc.Pos(0)
        Dim PosTgt As Point2D = TgtArc.Pos(0)
        Dim DistBetPnt As Double = PosSrc.Distance(PosTgt)
        Dim RadSrc As Double = VarArc.Radius
        Dim RadTgt As Double = TgtArc.Radius
        Dim Ret As New List(Of Point2D)

        ' EntCount counts how many of the two entities are full circles (0, 1 or 2) and selects
        ' the matching variant of the tag text.
        Dim EntCount As Integer = 0
        If VarArc.EntType = "CIRCLE" Then EntCount += 1
        If TgtArc.EntType = "CIRCLE" Then EntCount += 1
        Dim RetTag As String = "弧/弧"
        If EntCount = 1 Then RetTag = RetTag.Replace("弧/弧", "弧/環")
        If EntCount = 2 Then RetTag = RetTag.Replace("弧/弧", "環/環")

        ' The Not HoboEq guards keep near-tangent distances out of the "apart" and "nested"
        ' rejections, so they fall through to the tangent branches below.
        If DistBetPnt <= ErrRng And HoboEq(RadSrc, RadTgt) Then  '同質同心円
            Return New List(Of Point2D)
        ElseIf Not HoboEq(DistBetPnt, RadSrc + RadTgt) And DistBetPnt > RadSrc + RadTgt Then '離れすぎ
            Return New List(Of Point2D)
        ElseIf Not HoboEq(DistBetPnt, Math.Abs(RadSrc - RadTgt)) And DistBetPnt < Math.Abs(RadSrc - RadTgt) Then '重なっている
            Return New List(Of Point2D)
        ElseIf HoboEq(DistBetPnt, RadSrc + RadTgt) Then '外側接点
            If NotSrcTan Then
                Return New List(Of Point2D)
            Else
                Dim StRate As Double = RadSrc / DistBetPnt
                Dim DiffX As Double = (PosTgt.X - PosSrc.X) * StRate
                Dim DiffY As Double = (PosTgt.Y - PosSrc.Y) * StRate
                Dim PosTan As Point2D = PosSrc.ShiftPnt(DiffX, DiffY)
                ' The arc extent is tested here by angle directly rather than through CheckEntOn.
                ' When StartAngle exceeds EndAngle the arc wraps past zero, so only angles
                ' strictly between EndAngle and StartAngle are outside it.
                If UCase(VarArc.EntType) = "ARC" Then
                    Dim Ang As Double = GetAng(PosTan.X - PosSrc.X, PosTan.Y - PosSrc.Y)
                    If VarArc.StartAngle < VarArc.EndAngle Then
                        If (Ang < VarArc.StartAngle) Or Ang > VarArc.EndAngle Then Return New List(Of Point2D)
                    Else
                        If (Ang > VarArc.EndAngle) And (Ang < VarArc.StartAngle) Then Return New List(Of Point2D)
                    End If
                End If
                If UCase(TgtArc.EntType) = "ARC" Then
                    Dim Ang As Double = GetAng(PosTan.X - PosTgt.X, PosTan.Y - PosTgt.Y)
                    If TgtArc.StartAngle < TgtArc.EndAngle Then
                        If (Ang < TgtArc.StartAngle) Or Ang > TgtArc.EndAngle Then Return New List(Of Point2D)
                    Else
                        If (Ang > TgtArc.EndAngle) And (Ang < TgtArc.StartAngle) Then Return New List(Of Point2D)
                    End If
                End If
                PosTan.Tag = "接点 " & RetTag
                PosTan.Layer = VarArc.Layer & vbTab & TgtArc.Layer
                Ret.Add(PosTan)
                Return Ret
            End If
        ElseIf HoboEq(DistBetPnt, RadSrc - RadTgt) Then '内部接点
            If NotSrcTan Then
                Return New List(Of Point2D)
            Else
                Dim StRate As Double = RadSrc / DistBetPnt
                Dim DiffX As Double = (PosTgt.X - PosSrc.X) * StRate
                Dim DiffY As Double = (PosTgt.Y - PosSrc.Y) * StRate
                Dim PosTan As Point2D = PosSrc.ShiftPnt(DiffX, DiffY)
                If Not CheckEntOn(VarArc, PosTan) Then Return New List(Of Point2D)
                If Not CheckEntOn(TgtArc, PosTan) Then Return New List(Of Point2D)
                PosTan.Tag = "接点 " & RetTag
                PosTan.Layer = VarArc.Layer & vbTab & TgtArc.Layer
                Ret.Add(PosTan)
                Return Ret
            End If
        ElseIf HoboEq(DistBetPnt, RadTgt - RadSrc) Then '内部ゼロ接点
            If NotSrcTan Then
                Return New List(Of Point2D)
            Else
                Dim StRate As Double = RadTgt / DistBetPnt
                Dim DiffX As Double = (PosSrc.X - PosTgt.X) * StRate
                Dim DiffY As Double = (PosSrc.Y - PosTgt.Y) * StRate
                Dim PosTan As Point2D = PosTgt.ShiftPnt(DiffX, DiffY)
                If Not CheckEntOn(VarArc, PosTan) Then Return New List(Of Point2D)
                If Not CheckEntOn(TgtArc, PosTan) Then Return New List(Of Point2D)
                PosTan.Tag = "接点 " & RetTag
                PosTan.Layer = VarArc.Layer & vbTab & TgtArc.Layer
                Ret.Add(PosTan)
                Return Ret
            End If
        Else
            ' Law of cosines at the source centre: AlongLen is the distance along the centre line to
            ' the common chord and Ht2 is half that chord. Source (0,0) r5 and target (6,0) r5
            ' give cos 0.6, AlongLen 3, Ht2 4, so the candidates are (3,4) and (3,-4).
            Dim CosKakudo As Double = (Math.Pow(DistBetPnt, 2) + Math.Pow(RadSrc, 2) - Math.Pow(RadTgt, 2)) / (2 * DistBetPnt * RadSrc)
            Dim AlongLen As Double = RadSrc * CosKakudo
            Dim Ht2 As Double = Math.Pow(Math.Pow(RadSrc, 2) - Math.Pow(AlongLen, 2), 0.5)
            ' AngS is the direction of the centre line. Both candidates are built with that line
            ' as the X axis, then passed through SpinXY with AngS and moved to the source centre.
            Dim AngS As Double = GetAng(PosTgt.X - PosSrc.X, PosTgt.Y - PosSrc.Y)

            Dim Ary As New List(Of Point2D)
            Dim PosIsc1 As New Point2D
            PosIsc1.X = AlongLen
            PosIsc1.Y = Ht2
            PosIsc1 = SpinXY(PosIsc1, AngS)
            PosIsc1 = PosIsc1.ShiftPnt(PosSrc.X, PosSrc.Y)
            PosIsc1.Tag = "交点 " & RetTag
            PosIsc1.Layer = VarArc.Layer & vbTab & TgtArc.Layer
            Ary.Add(PosIsc1)

            Dim PosIsc2 As New Point2D
            PosIsc2.X = AlongLen
            PosIsc2.Y = -Ht2
            PosIsc2 = SpinXY(PosIsc2, AngS)
            PosIsc2 = PosIsc2.ShiftPnt(PosSrc.X, PosSrc.Y)
            PosIsc2.Tag = "交点 " & RetTag
            PosIsc2.Layer = VarArc.Layer & vbTab & TgtArc.Layer
            Ary.Add(PosIsc2)

            ' Each candidate must lie on both entities, so for arcs only the points inside both
            ' angular extents survive; two circles normally keep both points.
            For Each P In Ary
                If Not CheckEntOn(VarArc, P) Then Continue For
                If Not CheckEntOn(TgtArc, P) Then Continue For
                Ret.Add(P)
            Next

            Return Ret
        End If
    End Function
    ''' <summary>
    ''' Two values count as equal when they differ by at most ErrRng, the same tolerance used for
    ''' point distances elsewhere in this code.
    ''' </summary>
    Private Function HoboEq(Var1 As Double, Var2 As Double) As Boolean
        Return Math.Abs(Var1 - Var2) <= ErrRng
    End Function
    ''' <summary>
    ''' Returns {slope, intercept} of the line through two points. From (0,1) to (2,5) this gives
    ''' slope 2 and intercept 1.
    ''' </summary>
    Private Function GetAB(PosS As Point2D, PosE As Point2D) As Double()
        Dim DiffX As Double = PosE.X - PosS.X
        Dim DiffY As Double = PosE.Y - PosS.Y
        Dim Slope As Double = DiffY / DiffX
        Dim IntP As Double = PosS.Y - Slope * PosS.X
        Return {Slope, IntP}
    End Function
    ''' <summary>
    ''' Tests whether a point lies on a line segment, arc or circle within ErrRng. An entity of any
    ''' other type keeps FlagIn True and passes.
    ''' </summary>
    Private Function CheckEntOn(VarEnt As EntDraw, Tgt As Point2D) As Boolean
        Dim FlagIn As Boolean = True
        Select Case UCase(VarEnt.EntType)
            Case "LINE"
                Dim P As Point2D = VarEnt.PosStart
                Dim Q As Point2D = VarEnt.PosEnd
                ' A point is on the segment when its distances to the two ends add up to the
                ' segment length. With P(0,0), Q(4,0) and the point (1,0), the sum is 1+3 = 4.
                If Math.Abs(P.Distance(Tgt) + Q.Distance(Tgt) - P.Distance(Q)) > ErrRng Then FlagIn = False
            Case "ARC"
                Dim CenterPnt As Point2D = VarEnt.Pos(0)
                Dim AngToTgt As Double = GetAng(Tgt.X - CenterPnt.X, Tgt.Y - CenterPnt.Y)
                ' The end points are accepted before the angle test, so a point at either end is
                ' not lost to rounding in the angles.
                If Tgt.Distance(VarEnt.PosStart) <= ErrRng Then Return True
                If Tgt.Distance(VarEnt.PosEnd) <= ErrRng Then Return True
                ' Both bounds are normalised with AngMod before comparing. When the start is the
                ' larger bound the arc crosses angle zero, and only the gap between end and start
                ' lies outside.
                If AngMod(VarEnt.StartAngle) < AngMod(VarEnt.EndAngle) Then
                    If AngToTgt < AngMod(VarEnt.StartAngle) Or AngToTgt > AngMod(VarEnt.EndAngle) Then FlagIn = False
                Else
                    If AngToTgt > AngMod(VarEnt.EndAngle) And AngToTgt < AngMod(VarEnt.StartAngle) Then FlagIn = False
                End If
                ' The radius check runs only after the angle test has passed.
                If FlagIn Then If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > ErrRng Then FlagIn = False
            Case "CIRCLE"
                If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > ErrRng Then FlagIn = False
        End Select
        Return FlagIn
    End Function
    ''' <summary>
    ''' Builds X and Y each followed by the letter a and a tab, all joined with spaces. This is the
    ''' same a suffix that GetXac writes when IncH or IncV is False.
    ''' </summary>
    Private Function GetGeomXac(VarX As Double, VarY As Double) As String
        Return Join({CStr(VarX), "a", vbTab, CStr(VarY), "a", vbTab}, " ")
    End Function
    ''' <summary>
    ''' Val reads the leading number and stops at the a or i suffix, so a first field of "12.5a"
    ''' gives X 12.5.
    ''' </summary>
    Private Function GetXacXY(Str As String) As Point2D
        Dim RowData() As String = Split(Str, vbTab)
        Return CreatePosXY(Val(RowData(0)), Val(RowData(1)))
    End Function
    ''' <summary>
    ''' Returns an offset copy made with Clone. An arc's radius grows by VarOS when PosStart matches
    ''' the arc's end point and shrinks otherwise; Pos(1) and Pos(2) are then reassigned from the
    ''' clone's PosStart and PosEnd. A line shifts perpendicular to LineAng, so LineAng 0 with VarOS
    ''' 2 moves it by (0,2).
    ''' </summary>
    Private Function GetEntOffSet(VarEnt As EntDraw, VarOS As Double, PosStart As Point2D) As EntDraw
        Dim Ret As EntDraw = VarEnt.Clone
        Select Case Ret.EntType
            Case "ARC"
                Dim FlagSide As Boolean = IsSamePoint(Ret.PosEnd, PosStart)
                Ret.Radius += IIf(FlagSide, VarOS, -VarOS)
                Ret.Pos(1) = Ret.PosStart
                Ret.Pos(2) = Ret.PosEnd
            Case "LINE"
                Dim RadAng = VarEnt.LineAng + Math.PI / 2
                Dim DiffX As Double = Math.Cos(RadAng) * VarOS
                Dim DiffY As Double = Math.Sin(RadAng) * VarOS
                RefEntMove(Ret, DiffX, DiffY)
        End Select
        Return Ret
    End Function
    Private Function IsSamePoint(VarXY1 As Point2D, VarXY2 As Point2D) As Boolean
        If VarXY1.Distance(VarXY2) <= ErrRng Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Parses a row the same way as GetXacXY.
    ''' </summary>
    Private Function GetPosRowXac(Var As String) As Point2D
        Dim RowData() As String = Split(Var, vbTab)
        Return CreatePosXY(Val(RowData(0)), Val(RowData(1)))
    End Function
    ''' <summary>
    ''' Adds the same offset to every point in Pos, then assigns the array back to Pos as a new
    ''' list.
    ''' </summary>
    Private Sub RefEntMove(ByRef VarEnt As EntDraw, DiffX As Double, DiffY As Double)
        Dim Ary() As Point2D = VarEnt.Pos.ToArray
        For N As Integer = 0 To UBound(Ary)
            Ary(N).X += DiffX
            Ary(N).Y += DiffY
        Next
        VarEnt.Pos = Ary.ToList
    End Sub
    ''' <summary>
    ''' Exports the point list as text, one CRLF-separated row per point. Each row holds
    ''' tab-separated X and Y measured from GetOffSetXY, then the path history and the extra path
    ''' code. The X and Y suffixes are i when IncH or IncV is set and a otherwise. A missing or
    ''' empty list gives an empty string.
    ''' </summary>
    Private Function GetXac() As String
        If PickPnt Is Nothing Then
            Return ""
        ElseIf PickPnt.Count = 0 Then
            Return ""
        Else
            Dim RetAry As New List(Of String)
            For K As Integer = 0 To UBound(PickPnt.ToArray)
                Dim PosX As String = PickPnt(K).X - GetOffSetXY.X & IIf(IncH(K), "i", "a")
                Dim PosY As String = PickPnt(K).Y - GetOffSetXY.Y & IIf(IncV(K), "i", "a")
                ' PathCode holds tab-separated alternatives and PathCodeSelect the index of the
                ' chosen one. The chosen one is moved to the front and all are joined with
                ' slashes, so "A", "B", "C" with selection 1 become "B/A/C".
                Dim PathHist As New List(Of String)(Split(PathCode(K), vbTab))
                Dim SaveValue As String = PathHist(PathCodeSelect(K))
                PathHist.Remove(SaveValue)
                PathHist.Insert(0, SaveValue)
                Dim PathStr As String = L_Join(PathHist, "/")
                Dim ExtStr As String = ExtPathCode(K)
                RetAry.Add(Join({PosX, PosY, PathStr, ExtStr}, vbTab))
            Next
            Return L_Join(RetAry, vbCrLf)
        End If
    End Function
    ''' <summary>
    ''' Gives the same rows as GetXac but with the raw coordinates, without subtracting GetOffSetXY.
    ''' </summary>
    Private Function GetOrgXac() As String
        If PickPnt Is Nothing Then
            Return ""
        ElseIf PickPnt.Count = 0 Then
            Return ""
        Else
            Dim RetAry As New List(Of String)
            For K As Integer = 0 To UBound(PickPnt.ToArray)
                Dim PosX As String = PickPnt(K).X & IIf(IncH(K), "i", "a")
                Dim PosY As String = PickPnt(K).Y & IIf(IncV(K), "i", "a")
                Dim PathHist As New List(Of String)(Split(PathCode(K), vbTab))
                Dim SaveValue As String = PathHist(PathCodeSelect(K))
                PathHist.Remove(SaveValue)
                PathHist.Insert(0, SaveValue)
                Dim PathStr As String = L_Join(PathHist, "/")
                Dim ExtStr As String = ExtPathCode(K)
                RetAry.Add(Join({PosX, PosY, PathStr, ExtStr}, vbTab))
            Next
            Return L_Join(RetAry, vbCrLf)
        End If
    End Function
    Private Function L_Join(Var As List(Of String), Dlm As String) As String
        Return Join(Var.ToArray, Dlm)
    End Function
    Private Function CreatePosXY(VarX As Double, VarY As Double) As Point2D
        Dim PosXY As New Point2D
        PosXY.X = VarX
        PosXY.Y = VarY
        Return PosXY
    End Function
    ''' <summary>
    ''' Takes the third tab field of an exported row and picks the SelectID-th slash-separated code
    ''' from it; index 0 is the selected code after GetXac's reordering. It returns the number
    ''' before the first comma, so "2,R5" gives 2.
    ''' </summary>
    Private Function GetRowPathCode(VarRow As String, Optional SelectID As Integer = 0) As Integer
        Return Val(Split(Split(Split(VarRow, vbTab)(2), "/")(SelectID), ",")(0))
    End Function
    ''' <summary>
    ''' Builds a line or arc between two points from the first slash-separated path code, whose
    ''' first comma field is the kind. An empty kind, 0 or 1 gives a line, and 0 also sets L_Width
    ''' to -1; kinds 2 and 3 give an arc. Any other kind returns the entity with neither branch
    ''' applied.
    ''' </summary>
    Private Function CreateEnt(PntStart As Point2D, PntEnd As Point2D, Inf As String) As EntDraw
        Dim Ary() As String = Split(Split(Inf, "/")(0), ",")
        Dim Ret As New EntDraw
        Select Case Ary(0)
            Case "", "0", "1"
                Ret.EntType = "LINE"
                Ret.Pos = New List(Of Point2D)
                Ret.Pos.Add(PntStart)
                Ret.Pos.Add(PntEnd)
                If Ary(0) = "0" Then Ret.L_Width = -1
            Case "2", "3"
                ' Radius form, such as "2,R5": the centre lies on the perpendicular bisector of
                ' the chord, at height sqrt(R² - (chord/2)²) from it. Start (0,0), end (6,0) and
                ' R5 give Xpos 3 and Ypos 4; kind 2 flips Ypos to -4.
                If UBound(Ary) <= 1 Then
                    Dim Radius As Double = Val(Ary(1).Substring(1))
                    Dim AngDir As Double = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))
                    Dim Xpos As Double = PntStart.Distance(PntEnd) * 0.5
                    Dim Ypos As Double = Math.Pow(Math.Pow(Radius, 2) - Math.Pow(Xpos, 2), 0.5)
                    ' Te is a relative tolerance. A radius within 0.001% of half the chord puts
                    ' the centre at the chord midpoint, which makes a half circle.
                    Dim Te As Double = Xpos * 0.00001
                    If Math.Abs(Radius - Xpos) < Te Then Ypos = 0
                    If Ary(0) = "2" Then Ypos *= -1
                    Dim CenterPos As Point2D = CreatePosXY(Xpos, Ypos)
                    CenterPos = SpinXY(CenterPos, AngDir)
                    CenterPos = CenterPos.ShiftPnt(PntStart.X, PntStart.Y)
                    CenterPos.Tag = "中心"
                    Ret.EntType = "ARC"
                    Ret.Radius = Radius
                    Ret.Pos = New List(Of Point2D)
                    Ret.Pos.Add(CenterPos)
                    ' Kind 2 stores PntEnd as the start and PntStart as the end, both in the
                    ' angles and in Pos(1) and Pos(2); kind 3 keeps the given order.
                    If Ary(0) = "2" Then
                        Ret.StartAngle = GetAng(PntEnd.X - CenterPos.X, PntEnd.Y - CenterPos.Y)
                        Ret.EndAngle = GetAng(PntStart.X - CenterPos.X, PntStart.Y - CenterPos.Y)
                        Ret.Pos.Add(PntEnd.Clone)
                        Ret.Pos.Add(PntStart.Clone)
                    Else
                        Ret.StartAngle = GetAng(PntStart.X - CenterPos.X, PntStart.Y - CenterPos.Y)
                        Ret.EndAngle = GetAng(PntEnd.X - CenterPos.X, PntEnd.Y - CenterPos.Y)
                        Ret.Pos.Add(PntStart.Clone)
                        Ret.Pos.Add(PntEnd.Clone)
                    End If
                Else
                    ' Centre-offset form: the field starting with h gives the X offset and the
                    ' field starting with v gives the Y offset from PntStart, in either order. The
                    ' radius is their hypotenuse, so h3 with v4 gives radius 5.
                    Dim Xpos As Double = IIf(LCase(Ary(1).Substring(0, 1)) = "h", Val(Ary(1).Substring(1)), Val(Ary(2).Substring(1)))
                    Dim Ypos As Double = IIf(LCase(Ary(2).Substring(0, 1)) = "v", Val(Ary(2).Substring(1)), Val(Ary(1).Substring(1)))
                    Dim CenterPos As Point2D = PntStart.ShiftPnt(Xpos, Ypos)
                    CenterPos.Tag = "中心"
                    Ret.EntType = "ARC"
                    Ret.Radius = Math.Pow(Math.Pow(Xpos, 2) + Math.Pow(Ypos, 2), 0.5)
                    Ret.Pos = New List(Of Point2D)
                    Ret.Pos.Add(CenterPos)
                    If Ary(0) = "2" Then
                        Ret.StartAngle = GetAng(PntEnd.X - CenterPos.X, PntEnd.Y - CenterPos.Y)
                        Ret.EndAngle = GetAng(PntStart.X - CenterPos.X, PntStart.Y - CenterPos.Y)
                        Ret.Pos.Add(PntEnd.Clone)
                        Ret.Pos.Add(PntStart.Clone)
                    Else
                        Ret.StartAngle = GetAng(PntStart.X - CenterPos.X, PntStart.Y - CenterPos.Y)
                        Ret.EndAngle = GetAng(PntEnd.X - CenterPos.X, PntEnd.Y - CenterPos.Y)
                        Ret.Pos.Add(PntStart.Clone)
                        Ret.Pos.Add(PntEnd.Clone)
                    End If
                End If
        End Select
        Return Ret
    End Function
    ''' <summary>
    ''' Moves every picked point by the entered distance in the direction chosen on a nine-button
    ''' panel. The panel indices run from the bottom row (0-2) through the middle row (3-5) to the
    ''' top row (6-8). Index 6 therefore moves by (-d, +d), and 4, the centre, leaves the points in
    ''' place. The sign of the entered value is ignored, and the StandardOffSet setting only fills
    ''' in the default.
    ''' </summary>
    Public Sub NP_Shift()
        If ModuleOutPut.PickPnt Is Nothing Then Return
        If ModuleOutPut.PickPnt.Count = 0 Then Return
        Dim StandardOffSet As String = GetCnf("StandardOffSet", "0")
        Dim OffSetVal As Single = Val(NumInput("オフセット値", StandardOffSet, 1))
        Dim DiffX As Single = 0
        Dim DiffY As Single = 0
        Dim CH As New NinePanel
        CH.PanelCaptArray = {"↙", "↓", "↘", "←", "○", "→", "↖", "↑", "↗"}
        CH.Text = "方向を選択"
        CH.ShowDialog()
        Select Case CH.RetIndex
            Case 0, 3, 6
                DiffX = -Math.Abs(OffSetVal)
            Case 2, 5, 8
                DiffX = Math.Abs(OffSetVal)
        End Select
        Select Case CH.RetIndex
            Case 0, 1, 2
                DiffY = -Math.Abs(OffSetVal)
            Case 6, 7, 8
                DiffY = Math.Abs(OffSetVal)
        End Select
        CH.Dispose()
        Call ModuleOutPut.SetOld()
        For N As Integer = 0 To ModuleOutPut.PickPnt.Count - 1
            ModuleOutPut.PickPnt(N) = ModuleOutPut.PickPnt(N).ShiftPnt(DiffX, DiffY)
        Next
        Call ModuleOutPut.RefreshOutPut()
        Call PntList.IndexChange()
    End Sub
    ''' <summary>
    ''' Adds one point before the first point and one after the last, using a circle of radius
    ''' RadVal and a rise of DiffVal. A zero for either input stops before any change. KakuAng is
    ''' the arc angle at which the circle has risen DiffVal, so DiffY equals DiffVal. R5 with
    ''' clearance 5 gives KakuAng π/2 and offsets (5,5). A clearance of at least twice the radius
    ''' uses a half turn, which gives DiffY = 2R.
    ''' </summary>
    Public Sub IC_Right()
        If ModuleOutPut.PickPnt Is Nothing Then Return
        If ModuleOutPut.PickPnt.Count <= 1 Then Return
        Dim RadVal As Double = Val(NumInput("半径", "0", 1))
        If ChkZero(RadVal) Then Return
        Dim DiffVal As Double = Val(NumInput("クリアランス", NumNC(RadVal * 2), 1))
        If ChkZero(DiffVal) Then Return
        Dim KakuAng As Double = Math.PI
        If DiffVal < RadVal * 2 Then KakuAng = Math.Acos((RadVal - DiffVal) / RadVal)
        Dim DiffX As Double = Math.Sin(KakuAng) * RadVal
        Dim DiffY As Double = RadVal - Math.Cos(KakuAng) * RadVal
        ' The kind-2 radius code is set on the old first point, now at index 1, and on the new
        ' last point.
        Dim InputPath As String = 2 & "," & "R" & RadVal

        ' The new first point is (-DiffX, -DiffY) turned by SpinX and SpinY through GetInAng(0).
        ' IC_Left uses +DiffY here to place it on the other side.
        Dim InAng As Double = GetInAng(0)
        Dim DiffDX As Double = SpinX(-DiffX, -DiffY, InAng)
        Dim DiffDY As Double = SpinY(-DiffX, -DiffY, InAng)
        Dim NewDPnt As Point2D = PickPnt(0).ShiftPnt(DiffDX, DiffDY)
        ' SetOld runs only after both inputs passed their checks and before the first list change.
        Call SetOld()
        PickPnt.Insert(0, NewDPnt)
        IncH.Insert(0, TgrAbsH)
        IncV.Insert(0, TgrAbsV)
        PathCode.Insert(0, "0")
        PathCodeSelect.Insert(0, 0)
        ExtPathCode.Insert(1, "")
        PathCode(1) = InputPath
        PathCodeSelect(1) = 0

        ' EndID is read after the front insert, so it indexes the old last point, and GetExAng is
        ' evaluated there.
        Dim EndID As Integer = PickPnt.Count - 1
        Dim OutAng As Double = GetExAng(EndID)
        Dim ShiftX As Double = SpinX(DiffX, -DiffY, OutAng)
        Dim ShiftY As Double = SpinY(DiffX, -DiffY, OutAng)
        Dim NewPnt As Point2D = PickPnt(EndID).ShiftPnt(ShiftX, ShiftY)
        PickPnt.Insert(EndID + 1, NewPnt)
        IncH.Insert(EndID + 1, TgrAbsH)
        IncV.Insert(EndID + 1, TgrAbsV)
        PathCode.Insert(EndID + 1, InputPath)
        PathCodeSelect.Insert(EndID + 1, 0)
        ExtPathCode.Insert(EndID + 1, "")
        Call RefreshOutPut()
    End Sub
    ''' <summary>
    ''' Works like IC_Right on the opposite side: DiffY keeps its sign for both new points, and the
    ''' path code uses kind 3.
    ''' </summary>
    Public Sub IC_Left()
        If ModuleOutPut.PickPnt Is Nothing Then Return
        If ModuleOutPut.PickPnt.Count <= 1 Then Return
        Dim RadVal As Double = Val(NumInput("半径", "0", 1))
        If ChkZero(RadVal) Then Return
        Dim DiffVal As Double = Val(NumInput("クリアランス", NumNC(RadVal * 2), 1))
        If ChkZero(DiffVal) Then Return
        Dim KakuAng As Double = Math.PI
        If DiffVal < RadVal * 2 Then KakuAng = Math.Acos((RadVal - DiffVal) / RadVal)
        Dim DiffX As Double = Math.Sin(KakuAng) * RadVal
        Dim DiffY As Double = RadVal - Math.Cos(KakuAng) * RadVal
        Dim InputPath As String = 3 & "," & "R" & RadVal

        Dim InAng As Double = GetInAng(0)
        Dim DiffDX As Double = SpinX(-DiffX, DiffY, InAng)
        Dim DiffDY As Double = SpinY(-DiffX, DiffY, InAng)
        Dim NewDPnt As Point2D = PickPnt(0).ShiftPnt(DiffDX, DiffDY)
        Call SetOld()
        PickPnt.Insert(0, NewDPnt)
        IncH.Insert(0, TgrAbsH)
        IncV.Insert(0, TgrAbsV)
        PathCode.Insert(0, "0")
        PathCodeSelect.Insert(0, 0)
        ExtPathCode.Insert(1, "")
        PathCode(1) = InputPath
        PathCodeSelect(1) = 0

        Dim EndID As Integer = PickPnt.Count - 1
        Dim OutAng As Double = GetExAng(EndID)
        Dim ShiftX As Double = SpinX(DiffX, DiffY, OutAng)
        Dim ShiftY As Double = SpinY(DiffX, DiffY, OutAng)
        Dim NewPnt As Point2D = PickPnt(EndID).ShiftPnt(ShiftX, ShiftY)
        PickPnt.Insert(EndID + 1, NewPnt)
        IncH.Insert(EndID + 1, TgrAbsH)
        IncV.Insert(EndID + 1, TgrAbsV)
        PathCode.Insert(EndID + 1, InputPath)
        PathCodeSelect.Insert(EndID + 1, 0)
        ExtPathCode.Insert(EndID + 1, "")
        Call RefreshOutPut()
    End Sub
End Class
