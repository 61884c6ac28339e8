' Computes the intersection and tangency points between line, arc and circle drawing entities, and
' supplies geometry, string, temp-file, editor-launch and shortcut helpers for the form. Each of
' the three crossing functions derives candidate points analytically and then passes them through
' CheckEntOn against both entities, so a point is returned only if it lies on both. Every returned
' point carries a tag naming the crossing kind and the two entities' layers joined by a tab.
' Tolerance comes from Common.ErrRng throughout. Arc StartAngle and EndAngle are compared directly
' with GetAng results, which are radians in the range 0 to 2π.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "図形の交点"
    ''' <summary>
    ''' Returns a one-element list holding the crossing of two line segments, or Nothing when they
    ''' are parallel or the crossing of their infinite lines falls off either segment.
    ''' </summary>
    Private Function LineLineCross(CrtLine As EntDraw, TgtLine As EntDraw) As List(Of Point2D)
        '線VS線
        Dim CrtAng As Double = GetAng(CrtLine.DeltaX, CrtLine.DeltaY) Mod (Math.PI)
        ' Taking both directions Mod π makes a line and its reverse direction share one angle, so
        ' lines drawn in opposite directions still count as parallel.
        Dim TgtAng As Double = GetAng(TgtLine.DeltaX, TgtLine.DeltaY) Mod (Math.PI)
        ' Scaling both angles by one million before HoboEq means they must agree within ErrRng
        ' divided by a million radians to be treated as parallel.
        If HoboEq(CrtAng * 1000000, TgtAng * 1000000) = True Then Return Nothing

        Dim RtnXY As New Point2D

        ' D holds the current line's dx and dy, then the target's dx and dy. The branches below
        ' route vertical and horizontal cases around GetAB, so GetAB's division by dx only ever
        ' runs for a line whose dx is nonzero.
        Dim D() As Double = {CrtLine.DeltaX, CrtLine.DeltaY, TgtLine.DeltaX, TgtLine.DeltaY}
        If Common.ChkZero(D(0)) And Common.ChkZero(D(3)) Then
            ' Current line vertical and target horizontal: the crossing is the current line's x
            ' paired with the target's y.
            RtnXY.X = CrtLine.Pos(0).X
            RtnXY.Y = TgtLine.Pos(0).Y
        ElseIf Common.ChkZero(D(0)) And (Not Common.ChkZero(D(3))) Then
            ' Current line vertical and target sloped: evaluate the target's y = a·x + b at the
            ' current line's x.
            RtnXY.X = CrtLine.Pos(0).X
            Dim TgtAB() As Double = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            RtnXY.Y = TgtAB(0) * RtnXY.X + TgtAB(1)
        ElseIf Common.ChkZero(D(1)) And Common.ChkZero(D(2)) Then
            ' Current line horizontal and target vertical: take the target's x and the current
            ' line's y.
            RtnXY.X = TgtLine.Pos(0).X
            RtnXY.Y = CrtLine.Pos(0).Y
        ElseIf Common.ChkZero(D(1)) And (Not Common.ChkZero(D(2))) Then
            ' Current line horizontal and target sloped: invert the target's equation. Its slope
            ' is nonzero here, because a horizontal target would have been rejected as parallel.
            RtnXY.Y = CrtLine.Pos(0).Y
            Dim TgtAB() As Double = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            RtnXY.X = (RtnXY.Y - TgtAB(1)) / TgtAB(0)
        ElseIf Common.ChkZero(D(2)) Then
            ' At this point the current line is not vertical, so only the target can be vertical.
            ' Evaluate the current line's equation at the target's x.
            RtnXY.X = TgtLine.Pos(0).X
            Dim CrtAB() As Double = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            RtnXY.Y = CrtAB(0) * RtnXY.X + CrtAB(1)
        ElseIf Common.ChkZero(D(3)) Then
            ' Target horizontal and current line sloped: invert the current line's equation at the
            ' target's y.
            RtnXY.Y = TgtLine.Pos(0).Y
            Dim CrtAB() As Double = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            RtnXY.X = (RtnXY.Y - CrtAB(1)) / CrtAB(0)
        Else
            ' Both lines are sloped, so solve a1·x + b1 = a2·x + b2. For example, y = x and y = −x
            ' + 2 give x = (0 − 2)/(−1 − 1) = 1 and y = 1.
            Dim CrtAB() As Double = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            Dim a1 As Double = CrtAB(0)
            Dim b1 As Double = CrtAB(1)
            Dim TgtAB() As Double = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            Dim a2 As Double = TgtAB(0)
            Dim b2 As Double = TgtAB(1)
            RtnXY.X = (b1 - b2) / (a2 - a1)
            RtnXY.Y = a1 * RtnXY.X + b1
        End If

        ' The crossing point was found for infinite lines, so it must be confirmed to lie within
        ' both segments.
        If CheckEntOn(CrtLine, RtnXY) = False Then Return Nothing
        If CheckEntOn(TgtLine, RtnXY) = False Then Return Nothing

        RtnXY.Tag = "交点 線/線"
        RtnXY.Layer = Join({CrtLine.Layer, TgtLine.Layer}, vbTab)
        Return New List(Of Point2D)(New Point2D() {RtnXY})
    End Function
    ''' <summary>
    ''' Drops a perpendicular from the arc centre onto the line and compares that distance with the
    ''' radius. Greater means no crossing, equal within tolerance means one tangent point, near zero
    ''' means the line passes through the centre, and smaller means two chord ends.
    ''' </summary>
    Private Function LineArcCross(VarLine As EntDraw, TgtArc As EntDraw) As List(Of Point2D)
        '座標などを計算対象ヘッダーに変換
        Dim LineDeltaX As Double = VarLine.DeltaX
        Dim LineDeltaY As Double = VarLine.DeltaY
        ' A zero-length line has no direction, so there is nothing to intersect.
        If LineDeltaX = 0 And LineDeltaY = 0 Then Return Nothing

        '円弧中心を通る垂線と線の交点を求める
        Dim CrossXY As New Point2D
        Dim FootDist As Double = -1
        ' For a vertical or horizontal line, the foot of the perpendicular takes one coordinate
        ' from the line and the other from the centre, which avoids GetAB's division.
        If Math.Abs(LineDeltaX) <= Common.ErrRng Then
            CrossXY.X = VarLine.Pos(0).X
            CrossXY.Y = TgtArc.Pos(0).Y
        ElseIf Math.Abs(LineDeltaY) <= Common.ErrRng Then
            CrossXY.Y = VarLine.Pos(0).Y
            CrossXY.X = TgtArc.Pos(0).X
        Else
            ' The perpendicular through the centre has slope −1/a; intersecting it with the line
            ' gives the foot. For example, line y = x with centre (2,0) gives VertB = 2 and a foot
            ' at (1,1).
            Dim VarAB() As Double = GetAB(VarLine.PosStart, VarLine.PosEnd)
            Dim VertA As Double = -1 / VarAB(0)
            Dim VertB As Double = TgtArc.Pos(0).Y - VertA * TgtArc.Pos(0).X
            CrossXY.X = (VarAB(1) - VertB) / (VertA - VarAB(0))
            CrossXY.Y = VarAB(0) * CrossXY.X + VarAB(1)
        End If

        '交点と円弧の中心との距離を求める
        FootDist = TgtArc.Pos(0).Distance(CrossXY)
        ' The line passes the centre farther away than the radius plus tolerance, so it misses the
        ' circle entirely.
        If Math.Abs(FootDist - TgtArc.Radius) > Common.ErrRng AndAlso (FootDist > TgtArc.Radius) Then Return Nothing
        ' Checked before the through-centre case, so with a radius no larger than ErrRng a line
        ' through the centre is reported as a single tangent point.
        If Math.Abs(FootDist - TgtArc.Radius) <= Common.ErrRng Then
            '接していると仮定
            If CheckEntOn(VarLine, CrossXY) = False Then Return Nothing
            If CheckEntOn(TgtArc, CrossXY) = False Then Return Nothing
            CrossXY.Tag = "接点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then CrossXY.Tag = "接点 線/環"
            CrossXY.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            Return New List(Of Point2D)(New Point2D() {CrossXY})
        ElseIf FootDist <= Common.ErrRng Then
            '交点に円弧の中心が来る場合）　中心を通る線であり、三平方で交点を計算
            Dim LineLen As Double = (LineDeltaX ^ 2 + LineDeltaY ^ 2) ^ 0.5
            Dim DtsRate As Double = TgtArc.Radius / LineLen
            Dim RtnLst As New List(Of Point2D)
            Dim RtnXY1 As New Point2D
            RtnXY1.X = TgtArc.Pos(0).X + LineDeltaX * DtsRate
            RtnXY1.Y = TgtArc.Pos(0).Y + LineDeltaY * DtsRate
            RtnXY1.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then RtnXY1.Tag = "交点 線/環"
            RtnXY1.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(RtnXY1)
            Dim RtnXY2 As New Point2D
            RtnXY2.X = TgtArc.Pos(0).X - LineDeltaX * DtsRate
            RtnXY2.Y = TgtArc.Pos(0).Y - LineDeltaY * DtsRate
            RtnXY2.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then RtnXY2.Tag = "交点 線/環"
            RtnXY2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(RtnXY2)

            ' Both candidates are kept only if they lie on the segment and, for an arc, within its
            ' sweep.
            Dim RtnOnLst As New List(Of Point2D)
            For Each VarXY As Point2D In RtnLst
                If CheckEntOn(VarLine, VarXY) = False Then Continue For
                If CheckEntOn(TgtArc, VarXY) = False Then Continue For
                RtnOnLst.Add(VarXY)
            Next
            If RtnOnLst.Count = 0 Then Return Nothing
            Return RtnOnLst

        ElseIf FootDist < TgtArc.Radius Then
            '①線上に円弧の中心から垂線を下ろし、座標を求める
            '②その座標と円弧の中心から円弧の半径の長さになる点
            Dim RtnLst As New List(Of Point2D)
            ' Half the chord length comes from Pythagoras. For example, radius 5 and foot distance
            ' 3 give 4.
            Dim OnLineVx As Double = (TgtArc.Radius ^ 2 - FootDist ^ 2) ^ 0.5
            Dim ArcCntr As Point2D = TgtArc.Pos(0)
            Dim ArcCros1 As New Point2D
            ArcCros1.X = FootDist
            ArcCros1.Y = OnLineVx
            ' Both points are first built as (foot distance, ± half chord) in a frame whose x-axis
            ' points from the centre to the foot. They are then rotated by this angle and shifted
            ' by the centre.
            Dim CrtDeg As Double = GetAng(CrossXY.X - ArcCntr.X, CrossXY.Y - ArcCntr.Y)
            ArcCros1 = SpinXY(ArcCros1, CrtDeg)
            ArcCros1 = ArcCros1.ShiftPnt(ArcCntr.X, ArcCntr.Y)
            ArcCros1.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then ArcCros1.Tag = "交点 線/環"
            ArcCros1.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(ArcCros1)
            Dim ArcCros2 As New Point2D
            ArcCros2.X = FootDist
            ArcCros2.Y = -1 * (OnLineVx)
            ArcCros2 = SpinXY(ArcCros2, CrtDeg)
            ArcCros2 = ArcCros2.ShiftPnt(ArcCntr.X, ArcCntr.Y)
            ArcCros2.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then ArcCros2.Tag = "交点 線/環"
            ArcCros2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(ArcCros2)

            Dim RtnOnLst As New List(Of Point2D)
            For Each VarXY As Point2D In RtnLst
                If CheckEntOn(VarLine, VarXY) = False Then Continue For
                ' A circle needs only the segment check. An arc also needs its sweep checked, and
                ' any other entity type is dropped.
                Select Case UCase(TgtArc.EntType)
                    Case "CIRCLE"

                    Case "ARC"
                        If CheckEntOn(TgtArc, VarXY) = False Then Continue For
                    Case Else
                        Continue For
                End Select
                RtnOnLst.Add(VarXY)
            Next
            If RtnOnLst.Count = 0 Then Return Nothing
            Return RtnOnLst
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the crossing or tangency points of two arcs or circles, classified by centre
    ''' distance against the sum and difference of the radii. Returns Nothing for coincident,
    ''' separate or nested shapes.
    ''' </summary>
    Private Function ArcArcCross(VarArc As EntDraw, TgtArc As EntDraw) As List(Of Point2D)

        Dim CrtArc As Point2D = VarArc.Pos(0)
        Dim TgtArcPos As Point2D = TgtArc.Pos(0)
        Dim CenterDist As Double = CrtArc.Distance(TgtArcPos)
        Dim GraRad1 As Double = VarArc.Radius
        Dim GraRad2 As Double = TgtArc.Radius
        Dim RtnLst As New List(Of Point2D)
        ' Counts how many of the two entities are circles to pick the tag suffix: arc/arc,
        ' arc/circle or circle/circle.
        Dim CircleTyp As Integer = 0
        If VarArc.EntType = "CIRCLE" Then CircleTyp += 1
        If TgtArc.EntType = "CIRCLE" Then CircleTyp += 1
        Dim EntCircleType As String = "弧/弧"
        If CircleTyp = 1 Then EntCircleType = "弧/環"
        If CircleTyp = 2 Then EntCircleType = "環/環"
        ' Concentric shapes of equal radius overlap everywhere, so no discrete point is returned.
        If CenterDist <= Common.ErrRng And HoboEq(GraRad1, GraRad2) = True Then
            Return Nothing
        ElseIf HoboEq(CenterDist, GraRad1 + GraRad2) = False And (CenterDist > GraRad1 + GraRad2) Then
            ' The centres are farther apart than the two radii combined, so the shapes cannot
            ' meet.
            Return Nothing
        ElseIf HoboEq(CenterDist, Math.Abs(GraRad1 - GraRad2)) = False And (CenterDist < Math.Abs(GraRad1 - GraRad2)) Then
            ' One shape lies wholly inside the other without touching.
            Return Nothing
        ElseIf HoboEq(CenterDist, GraRad1 + GraRad2) = True Then
            '接している場合の処理
            Dim CalcRate As Double = GraRad1 / CenterDist
            ' External tangency: the touch point lies on the line of centres at GraRad1 from the
            ' first centre. For example, centres (0,0) and (10,0) with radii 4 and 6 give a rate
            ' of 0.4 and a touch point at (4,0).
            Dim TouchX As Double = (TgtArcPos.X - CrtArc.X) * CalcRate
            Dim TouchY As Double = (TgtArcPos.Y - CrtArc.Y) * CalcRate
            Dim TouchXY As Point2D = CrtArc.ShiftPnt(TouchX, TouchY)
            ' Only ARC entities have their sweep tested here, using the same wrap-around rule as
            ' CheckEntOn. A circle passes unchecked.
            Select Case UCase(VarArc.EntType)
                Case "ARC"
                    Dim CircleCrtDeg As Double = GetAng(TouchXY.X - CrtArc.X, TouchXY.Y - CrtArc.Y)
                    If VarArc.StartAngle < VarArc.EndAngle Then
                        If CircleCrtDeg < VarArc.StartAngle Or CircleCrtDeg > VarArc.EndAngle Then Return Nothing
                    Else
                        '通常
                        If CircleCrtDeg > VarArc.EndAngle And CircleCrtDeg < VarArc.StartAngle Then Return Nothing
                    End If
            End Select
            Select Case UCase(TgtArc.EntType)
                Case "ARC"
                    Dim CircleTgtDeg As Double = GetAng(TouchXY.X - TgtArcPos.X, TouchXY.Y - TgtArcPos.Y)
                    If TgtArc.StartAngle < TgtArc.EndAngle Then
                        If CircleTgtDeg < TgtArc.StartAngle Or CircleTgtDeg > TgtArc.EndAngle Then Return Nothing
                    Else
                        If CircleTgtDeg > TgtArc.EndAngle And CircleTgtDeg < TgtArc.StartAngle Then Return Nothing
                    End If
            End Select
            TouchXY.Tag = "接点 " & EntCircleType
            TouchXY.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(TouchXY)
            Return RtnLst
        ElseIf HoboEq(CenterDist, GraRad1 - GraRad2) = True Then
            '接している場合の処理
            Dim CalcRate As Double = GraRad1 / CenterDist
            ' Internal tangency with the first shape larger: the point lies GraRad1 from the first
            ' centre, toward the second. For example, centres (0,0) and (2,0) with radii 5 and 3
            ' give a rate of 2.5 and the point (5,0).
            Dim TouchX As Double = (TgtArcPos.X - CrtArc.X) * CalcRate
            Dim TouchY As Double = (TgtArcPos.Y - CrtArc.Y) * CalcRate
            Dim TouchXY As Point2D = CrtArc.ShiftPnt(TouchX, TouchY)
            If CheckEntOn(VarArc, TouchXY) = False Then Return Nothing
            If CheckEntOn(TgtArc, TouchXY) = False Then Return Nothing
            TouchXY.Tag = "接点 " & EntCircleType
            TouchXY.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(TouchXY)
            Return RtnLst
        ElseIf HoboEq(CenterDist, GraRad2 - GraRad1) = True Then
            ' Internal tangency with the second shape larger: the point is measured from the
            ' second centre, toward the first.
            Dim CalcRate As Double = GraRad2 / CenterDist
            Dim TouchX As Double = (CrtArc.X - TgtArcPos.X) * CalcRate
            Dim TouchY As Double = (CrtArc.Y - TgtArcPos.Y) * CalcRate
            Dim TouchXY As Point2D = TgtArcPos.ShiftPnt(TouchX, TouchY)
            If CheckEntOn(VarArc, TouchXY) = False Then Return Nothing
            If CheckEntOn(TgtArc, TouchXY) = False Then Return Nothing
            TouchXY.Tag = "接点 " & EntCircleType
            TouchXY.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnLst.Add(TouchXY)
            Return RtnLst
        Else
            '三平方がせんみつ、辺CとBの長さが分かった状態
            Dim CalcCosA As Double = (CenterDist ^ 2 + GraRad1 ^ 2 - GraRad2 ^ 2) / (2 * CenterDist * GraRad1)
            ' The law of cosines gives the angle at the first centre. For example, distance 5 with
            ' radii 3 and 4 gives cos 0.6, a base of 1.8 and a height of 2.4, so the points are
            ' (1.8, ±2.4) before they are rotated toward the second centre and shifted.
            Dim BottomVx As Double = GraRad1 * CalcCosA
            Dim AntiLineVx As Double = (GraRad1 ^ 2 - BottomVx ^ 2) ^ 0.5
            Dim Radian As Double = GetAng(TgtArcPos.X - CrtArc.X, TgtArcPos.Y - CrtArc.Y)
            Dim RtnOfAll As New List(Of Point2D)
            Dim CrossXY1 As New Point2D
            CrossXY1.X = BottomVx
            CrossXY1.Y = AntiLineVx
            CrossXY1 = SpinXY(CrossXY1, Radian)
            CrossXY1 = CrossXY1.ShiftPnt(CrtArc.X, CrtArc.Y)
            CrossXY1.Tag = "交点 " & EntCircleType
            CrossXY1.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnOfAll.Add(CrossXY1)
            Dim CrossXY2 As New Point2D
            CrossXY2.X = BottomVx
            CrossXY2.Y = -AntiLineVx
            CrossXY2 = SpinXY(CrossXY2, Radian)
            CrossXY2 = CrossXY2.ShiftPnt(CrtArc.X, CrtArc.Y)
            CrossXY2.Tag = "交点 " & EntCircleType
            CrossXY2.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnOfAll.Add(CrossXY2)

            ' The geometric crossings are kept only where they fall inside the sweep of each arc.
            For Each VarXY As Point2D In RtnOfAll
                If CheckEntOn(VarArc, VarXY) = False Then Continue For
                If CheckEntOn(TgtArc, VarXY) = False Then Continue For
                RtnLst.Add(VarXY)
            Next
            If RtnLst.Count = 0 Then Return Nothing
            Return RtnLst
        End If
    End Function
#End Region
    ''' <summary>
    ''' Shows the VolConsole dialog modally with a title, default text and step, then returns its
    ''' ResultCstr. An empty title is replaced by a default prompt.
    ''' </summary>
    Private Function NumInput(VarTitle As String, VarDeffalt As String, Optional VarStep As Single = 1) As String
        Dim Vc As New VolConsole
        With Vc
            If VarTitle = "" Then VarTitle = "数値を入力してください"
            .Title = VarTitle
            .TextBox1.Text = VarDeffalt
            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With
        ' The result must be read before Dispose releases the dialog.
        Dim D_Result As String = Vc.ResultCstr
        Vc.Dispose()
        Return D_Result
    End Function
    ''' <summary>
    ''' Types other than LINE, ARC and CIRCLE fall through with the initial True.
    ''' </summary>
    Private Function CheckEntOn(VarEnt As EntDraw, Tgt As Point2D) As Boolean
        '指定の点が図形上にあればtrue
        Dim RtnBol As Boolean = True
        '許容誤差
        Select Case UCase(VarEnt.EntType)
            Case "LINE"
                Dim TgtS As Point2D = VarEnt.PosStart
                Dim TgtE As Point2D = VarEnt.PosEnd
                ' A point lies on the segment when its distances to the two ends add up to the
                ' segment length within ErrRng. Any point off the segment makes the sum longer.
                If Math.Abs(TgtS.Distance(Tgt) + TgtE.Distance(Tgt) - TgtS.Distance(TgtE)) > Common.ErrRng Then
                    RtnBol = False
                End If
            Case "ARC"
                Dim TgtPos As Point2D = VarEnt.Pos(0)
                Dim TgtDeg As Double = GetAng(Tgt.X - TgtPos.X, Tgt.Y - TgtPos.Y)

                ' When StartAngle < EndAngle the sweep is the range between them. Otherwise it
                ' wraps through zero. For example, start 5.5 and end 0.5 accept an angle of 6.0
                ' but reject 3.0.
                If VarEnt.StartAngle < VarEnt.EndAngle Then
                    If TgtDeg < VarEnt.StartAngle Or TgtDeg > VarEnt.EndAngle Then RtnBol = False
                Else
                    '通常
                    If TgtDeg > VarEnt.EndAngle And TgtDeg < VarEnt.StartAngle Then RtnBol = False
                End If
                If RtnBol = False Then Return RtnBol
                '始終点を満たすと仮定
                If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > Common.ErrRng Then RtnBol = False
            ' A full circle only needs its distance from the centre to match the radius.
            Case "CIRCLE"
                '円は中心からの距離をチェックすればよい。制限はない
                If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > Common.ErrRng Then RtnBol = False
        End Select
        Return RtnBol
    End Function
    ''' <summary>
    ''' Rotates a point counter-clockwise about the origin by VarAng radians. For example, (1,0)
    ''' rotated by π/2 gives (0,1).
    ''' </summary>
    Private Function SpinXY(VarPos As Point2D, VarAng As Double) As Point2D
        Dim RtnXY As New Point2D
        RtnXY.X = SpinX(VarPos.X, VarPos.Y, VarAng)
        RtnXY.Y = SpinY(VarPos.X, VarPos.Y, VarAng)
        Return RtnXY
    End Function
    Private Function SpinX(X As Double, Y As Double, Ang As Double) As Double
        Return X * Math.Cos(Ang) - Y * Math.Sin(Ang)
    End Function
    Private Function SpinY(X As Double, Y As Double, Ang As Double) As Double
        Return X * Math.Sin(Ang) + Y * Math.Cos(Ang)
    End Function
    ''' <summary>
    ''' Returns the slope and y-intercept of the line through two points. The caller must make sure
    ''' the points differ in X. For example, (0,1) and (2,5) give slope 2 and intercept 1.
    ''' </summary>
    Private Function GetAB(PosS As Point2D, PosE As Point2D) As Double()
        '[0]傾き
        '[1]Y切片
        Dim dX As Double = PosE.X - PosS.X
        Dim AA As Double = (PosE.Y - PosS.Y) / dX
        Return {AA, PosS.Y - AA * PosS.X}
    End Function
    ''' <summary>
    ''' Maps Atan2's range of −π to π into 0 to 2π so that it can be compared with arc start and end
    ''' angles.
    ''' </summary>
    Private Function GetAng(VarX As Double, VarY As Double) As Double
        Dim Rtn As Double = Math.Atan2(VarY, VarX)
        ' For example, the direction (0,−1) gives −π/2, which becomes 3π/2.
        If Rtn < 0 Then Rtn = Rtn + (Math.PI * 2)
        Return Rtn
    End Function
    Private Shared Function ToRadian(ByVal Degrees As Double) As Double
        Return Math.PI / 180 * Degrees
    End Function
    Private Shared Function ToDegree(ByVal Radian As Double) As Double
        Return 180 / Math.PI * Radian
    End Function
    ''' <summary>
    ''' True when the absolute difference is at most ErrRng, with the boundary counted as equal.
    ''' </summary>
    Private Function HoboEq(Var1 As Double, Var2 As Double) As Boolean
        '許容範囲内で等しい
        Return Math.Abs(Var1 - Var2) <= Common.ErrRng
    End Function
    ''' <summary>
    ''' Returns the longest trailing run of characters that IsNumeric accepts, or an empty string.
    ''' For example, "img012" gives "012", and "a1.5" gives "1.5", because ".5" and "1.5" both pass
    ''' IsNumeric.
    ''' </summary>
    Private Function GetNum_R(Var As String) As String
        'グローバル
        Dim Rvs As String = StrReverse(Var)

        '画像番号の逆文字列を取得
        Dim RtnStr As String = ""
        ' Characters are prepended one at a time from the reversed string, so the result keeps the
        ' original order.
        For I As Integer = 0 To Len(Rvs) - 1
            Dim STmp As String = Rvs.Substring(I, 1)
            If IsNumeric(STmp & RtnStr) = True Then
                RtnStr = STmp & RtnStr
            Else
                Return RtnStr
            End If
        Next

        Return RtnStr
    End Function
    ''' <summary>
    ''' Deletes the file, then polls every 50 ms, up to 1001 times, until it no longer exists. If it
    ''' still exists after all polls, a message is shown and the form closes.
    ''' </summary>
    Private Sub TmpFileDelete(VarPath As String)
        IO.File.Delete(VarPath)
        ' The file may stay visible briefly after Delete returns. When it is gone on the first
        ' check the method returns silently; otherwise the number of polls taken is shown.
        For J As Integer = 0 To 1000
            If IO.File.Exists(VarPath) = False Then
                If J = 0 Then Exit Sub
                MsgBox(J.ToString)
                Exit Sub
            End If
            Thread.Sleep(50)
        Next
        MsgBox("オカシイ")
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the first CRLF-separated line with its leading spaces and tabs removed.
    ''' </summary>
    Private Function GetTopClm(Var As String) As String
        '一行目を取得
        Return SpTabClean(Split(Var, vbCrLf)(0))
    End Function
    ''' <summary>
    ''' An empty input returns an empty string rather than VarTopClm alone.
    ''' </summary>
    Private Function ReplaceTopClm(VarStr As String, VarTopClm As String) As String
        '引数の文字列をVarTopClmと差し換える
        If VarStr = "" Then Return ""
        ' Only the first line is replaced; the other lines and their CRLF separators are kept.
        Dim Lsp2() As String = Split(VarStr, vbCrLf)
        Lsp2(0) = VarTopClm
        Return Join(Lsp2, vbCrLf)
    End Function
    ''' <summary>
    ''' Var is passed ByRef, so the caller's variable is trimmed as well. Only leading spaces and
    ''' tabs are removed.
    ''' </summary>
    Private Function SpTabClean(ByRef Var As String) As String
        While True
            If Var = "" Then Exit While
            Select Case Var.Substring(0, 1)
                Case " ", vbTab
                    Var = Var.Substring(1)
                Case Else
                    Exit While
            End Select
        End While
        Return Var
    End Function
    Private Sub ClmClean(ByRef VarStr As String)
        'スペースやタブは除去
        Dim CrtStr As String = Replace(VarStr, vbCrLf, vbLf)
        ' CRLF is first folded to LF so each line break is one character that the single-character
        ' checks can strip. Leading and then trailing LF, space, tab and % characters are removed
        ' before CRLF is restored. For example, "%" CRLF " G01 " CRLF "%" becomes "G01".
        Do
            If CrtStr = "" Then
                VarStr = ""
                Exit Sub
            End If
            Select Case CrtStr.Substring(0, 1)
                Case vbLf, " ", vbTab, "%"
                    CrtStr = CrtStr.Substring(1)
                Case Else
                    Exit Do
            End Select
        Loop
        Do
            If CrtStr = "" Then
                VarStr = ""
                Exit Sub
            End If
            Dim EndStr As String = CrtStr.Substring(Len(CrtStr) - 1)
            Select Case EndStr
                Case vbLf, " ", vbTab, "%"
                    CrtStr = CrtStr.Substring(0, Len(CrtStr) - 1)
                Case Else
                    Exit Do
            End Select
        Loop

        VarStr = Replace(CrtStr, vbLf, vbCrLf)
    End Sub
    ''' <summary>
    ''' Returns the text before the first dot of the file name, so "a.b.txt" gives "a".
    ''' </summary>
    Private Function GetFileName(VarPath As String) As String
        Return Split(IO.Path.GetFileName(VarPath), ".")(0)
    End Function
    ''' <summary>
    ''' Writes the text to the temp file named by the TempFile setting, resolved under \Files\, and
    ''' returns its path. DeleteTemp reads back and removes the same path.
    ''' </summary>
    Private Function CreateTemp(VarTmpStr As String) As String
        Dim TmpPath As String = Common.GetFullPath(Common.GetCnf("TempFile", "Tmp.txt"), "\Files\")
        IO.File.WriteAllText(TmpPath, VarTmpStr)
        Return TmpPath
    End Function
    ''' <summary>
    ''' Returns the temp file's contents and deletes it, or returns an empty string when the file
    ''' does not exist.
    ''' </summary>
    Private Function DeleteTemp() As String
        Dim TmpPath As String = Common.GetFullPath(Common.GetCnf("TempFile", "Tmp.txt"), "\Files\")
        Dim TmpText As String = ""
        If IO.File.Exists(TmpPath) = True Then
            TmpText = IO.File.ReadAllText(TmpPath)
            IO.File.Delete(TmpPath)
        End If
        Return TmpText
    End Function
    Private Sub OpenInTheEditor(VarFileName As String, Optional VarModal As Boolean = False, Optional StrOpt As String = "")
        ' With no editor set, a file type with no registered program (Linux) opens nothing.
        On Error Resume Next
        ' On Error Resume Next lets a failed launch pass without an error reaching the caller.
        Dim EditorPath As String = Common.GetCnf("EditorPath", "None")

        ' The name is wrapped in quotes only when neither end is already quoted, so paths with
        ' spaces reach the program as one argument.
        Dim Fway As Boolean = (VB.Left(VarFileName, 1) = """")
        Dim Bway As Boolean = (VB.Right(VarFileName, 1) = """")
        If Fway = False And Bway = False Then VarFileName = """" & VarFileName & """"

        ' With no editor configured, the file name itself is started as the process. VarModal
        ' decides whether to wait for it to exit.
        If EditorPath = "" OrElse EditorPath = "None" OrElse EditorPath = "-" OrElse EditorPath = "none" Then
            Dim NotePad As New Process
            NotePad.StartInfo.FileName = VarFileName
            If VarModal = True Then
                NotePad.Start()
                NotePad.WaitForExit()
            Else
                NotePad.Start()
            End If
            Exit Sub
        End If
        Dim proc As New Process
        proc.StartInfo.FileName = EditorPath
        ' Without options a fixed " -Y=1" is appended. Given options get a leading space so they
        ' stay separate from the quoted file name.
        If StrOpt = "" Then
            proc.StartInfo.Arguments = VarFileName & " -Y=1"
        Else
            If StrOpt.Substring(0, 1) <> " " Then StrOpt = " " & StrOpt
            proc.StartInfo.Arguments = VarFileName & StrOpt
        End If
        proc.Start()
        If VarModal = True Then proc.WaitForExit() '終了を待つ
    End Sub
    ''' <summary>
    ''' Uses WScript.Shell to look through the desktop's .lnk files. If none points at this
    ''' executable, it asks the user and then creates one.
    ''' </summary>
    Private Sub CreateShortCut()
        'デスクトップのパスを取得
        Dim desktop As String = System.Environment.GetFolderPath(
    System.Environment.SpecialFolder.DesktopDirectory)

        '既にショートカットがあるかどうか調べる
        Dim strFiles() As String = IO.Directory.GetFiles(desktop, "*.lnk")
        ' Any existing shortcut whose target is the running assembly ends the method, so at most
        ' one prompt is shown and no duplicate shortcut is made.
        Dim objShell As Object = CreateObject("WScript.Shell")
        Dim NowPath As String = Reflection.Assembly.GetExecutingAssembly().Location
        For I As Integer = 0 To UBound(strFiles)
            Dim objShortcut As Object = objShell.CreateShortcut(strFiles(I))
            If objShortcut.TargetPath = NowPath Then
                Exit Sub
            End If
        Next
        If MsgBox("デスクトップにショートカットを配置しますか？", MsgBoxStyle.YesNo, "ショートカット配置") = MsgBoxResult.No Then Exit Sub
        Dim AppName As String = NowPath
        AppName = IO.Path.GetFileName(AppName)
        Dim ASsp() As String = Split(AppName, ".")
        ' Drops the part after the last dot, keeping any earlier dots in the application name.
        ReDim Preserve ASsp(UBound(ASsp) - 1)
        AppName = Join(ASsp, ".")
        Dim NewPath As String = desktop & "\" & AppName & ".lnk"
        ' Tries the plain name first, then the suffixes 01 to 99. The failure message appears only
        ' when all of these names already exist.
        For J As Integer = 1 To 100
            If IO.File.Exists(NewPath) = False Then
                Dim objShortcut As Object = objShell.CreateShortcut(NewPath)
                ' リンクに関連付けるプログラムのパスを指定する
                objShortcut.TargetPath = NowPath
                ' ショートカットに保存する
                objShortcut.Save()
                ' Polls every 100 ms until the saved shortcut file can be seen on disk.
                Do
                    If IO.File.Exists(NewPath) = True Then Exit Do
                    Thread.Sleep(100)
                Loop
                Exit Sub
            End If
            NewPath = desktop & "\" & AppName & J.ToString("00") & ".lnk"
        Next
        MsgBox("失敗しました(T_T)", MsgBoxStyle.Critical)
    End Sub


End Class
'1. P1, P2を通る直線を求める
'x軸に平行ではない線分に着目した場合、その傾き A と Y切片 B は以下のとおりになります
'A = (P2.Y - P1.Y) / (P2.X - P1.X)
'B = P1.Y - A * P1.X
'2. (x1,y1)を中心とする半径Rの円の方程式(下記)と、1. の直線の方程式を解いて交点座標を求める
'(x - x1)^2 + (y - y1)^2 = R^2
