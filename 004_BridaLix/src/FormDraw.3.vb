' Draws the picked path, the picked points and the loaded drawing entities onto a Graphics, and
' holds the geometry helpers they share. Every drawing routine turns world coordinates into pixels
' through CnvX, CnvY and ScaleCnv. It culls against the MinEdge/MaxEdge view box that SetPictRange
' sets, so SetPictRange has to run before the first draw. Curves are drawn as short straight
' segments whose count grows with the on-screen radius. GetArcLineCross, GetAB and CheckLineOn
' find where a line segment meets an arc entity, using ErrRng as the tolerance.
Imports System.Drawing.Drawing2D

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws each path segment from point Index-1 to point Index in the style named by its path
    ''' code. The segment that ends at the focused point (PntList.GetIndex) gets the target colour
    ''' and an arrowhead.
    ''' </summary>
    Private Sub PathDraw(ByRef RefGrp As Graphics)

        'Pathの描画
        Dim FuncAveIndex = Function(Var1 As Integer, Var2 As Integer) CInt((Var1 + Var2) * 0.5)

        ' With no picked points there is nothing to anchor the start marker to, so nothing is
        ' drawn.
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        ' The focused index refers to a point, and segment Index ends at point Index, so the
        ' highlighted segment is the one that leads into the focused point.
        Dim cIndex As Integer = PntList.GetIndex
        Dim FocusColor As Color = Color.LightGreen
        Dim FocusColor2 As Color = Color.HotPink

        Dim DefPen As Pen = CreatePenACI(PickColor)
        Dim DefPenFocus As Pen = CreatePenACI(Val(GetCnf("TargetColor", "10")))
        Dim LinePen As Pen = DefPen

        Dim TgPen As New Pen(New SolidBrush(Color.LightGreen))
        Dim TgSize As Integer = SnapSize
        ' TgX and TgY are the top-left corner of a SnapSize square centred on the first point; the
        ' start marker and its crosshair are drawn in it.
        Dim TgX As Integer = CInt(CnvX(PickPnt(0).X) - (TgSize * 0.5))
        Dim TgY As Integer = CInt(CnvY(PickPnt(0).Y) - (TgSize * 0.5))
        If cIndex = 0 Then
            RefGrp.DrawEllipse(DefPenFocus, TgX, TgY, TgSize, TgSize)
        Else
            RefGrp.DrawEllipse(TgPen, TgX, TgY, TgSize, TgSize)
        End If
        'fontは小さすぎても描画できない
        If TgrShowIndex Then
            ' When TgrPathClose is set, the start label moves above the marker. The end label is
            ' always drawn below its marker, so the two labels do not overlap if the first and
            ' last points coincide.
            If TgrPathClose Then
                RefGrp.DrawString("先頭", TextBox1.Font, New SolidBrush(Color.LightGreen), TgX + TgSize, TgY - TgSize)

            Else
                RefGrp.DrawString("先頭", TextBox1.Font, New SolidBrush(Color.LightGreen), TgX + TgSize, TgY + TgSize)
            End If
        End If

        '先頭の十字線
        Dim TgX2 As Integer = CnvX(PickPnt(0).X)
        Dim TgY2 As Integer = CnvY(PickPnt(0).Y)
        ' The crosshair lines pass through the marker centre (TgX2, TgY2) and span the full marker
        ' square.
        RefGrp.DrawLine(TgPen, TgX2, TgY, TgX2, TgY + TgSize)
        RefGrp.DrawLine(TgPen, TgX, TgY2, TgX + TgSize, TgY2)
        TgPen.Dispose()

        If PickPnt.Count > 1 Then

            ' LinePen is a reference to DefPen or DefPenFocus, not a copy. Any dash or cap set on
            ' it stays on that shared pen into later iterations unless it is reset.
            For Index = 1 To UBound(PickPnt.ToArray)
                Dim FontColor As Color = FocusColor
                Dim cFont As Font = TextBox1.Font
                If Index = cIndex Then
                    LinePen = DefPenFocus
                    FontColor = FocusColor2
                Else
                    LinePen = DefPen
                End If
                ' The last point also gets an end marker, drawn before its own segment.
                If Index = UBound(PickPnt.ToArray) Then
                    TgX = CInt(CnvX(PickPnt(Index).X) - (TgSize * 0.5))
                    TgY = CInt(CnvY(PickPnt(Index).Y) - (TgSize * 0.5))
                    Using EndPen As New Pen(Color.LightGreen)
                        RefGrp.DrawEllipse(EndPen, TgX, TgY, TgSize, TgSize)
                    End Using
                    If TgrShowIndex Then RefGrp.DrawString("末尾", TextBox1.Font, New SolidBrush(Color.LightGreen), TgX + TgSize, TgY + TgSize)
                End If

                ' PathCode(Index) holds tab-separated alternatives, and PathCodeSelect(Index)
                ' picks one of them. The chosen alternative is split on commas: field 0 is the
                ' draw mode, and fields 1 and 2 carry arc parameters, either "R<radius>" or two
                ' prefixed centre offsets from the previous point.
                Dim CodeFld() As String = Split((Split(PathCode(Index), vbTab))(PathCodeSelect(Index)), ",")

                ' Mode 0 leaves a custom dash on the shared pen, so the dash is reset to solid at
                ' the start of every segment.
                LinePen.DashStyle = DashStyle.Solid
                Dim VarXY As Point2D = PickPnt(Index)
                Dim VarXY0 As Point2D = PickPnt(Index - 1)

                Dim CnvX0, CnvY0, CnvX1, CnvY1 As Integer
                CnvX0 = CnvX(VarXY0.X)
                CnvY0 = CnvY(VarXY0.Y)
                CnvX1 = CnvX(VarXY.X)
                CnvY1 = CnvY(VarXY.Y)

                Dim DrawMode As Double = Val(CodeFld(0))

                ' Mode 0 is a dashed straight line, mode 1 a solid line, and modes 2 and 3 are
                ' arcs; any other code falls through to the last branch.
                If DrawMode = 0 Then
                    LinePen.DashStyle = DashStyle.Custom  '点線
                    LinePen.DashPattern = New Single() {10.0F, 4.0F, 10.0F, 4.0F}
                    If Index = cIndex Then LinePen.CustomEndCap = New AdjustableArrowCap(6, 10, False)
                    RefGrp.DrawLine(LinePen, CnvX0, CnvY0, CnvX1, CnvY1)
                    ' The two-digit segment number sits at the integer midpoint of the segment's
                    ' screen endpoints.
                    If TgrShowIndex Then RefGrp.DrawString(Index.ToString("00"), cFont, New SolidBrush(FontColor), FuncAveIndex(CnvX0, CnvX1), FuncAveIndex(CnvY0, CnvY1))

                ElseIf DrawMode = 1 Then
                    If Index = cIndex Then LinePen.CustomEndCap = New AdjustableArrowCap(6, 10, False)
                    RefGrp.DrawLine(LinePen, CnvX0, CnvY0, CnvX1, CnvY1)
                    If TgrShowIndex Then RefGrp.DrawString(Index.ToString("00"), cFont, New SolidBrush(FontColor), FuncAveIndex(CnvX0, CnvX1), FuncAveIndex(CnvY0, CnvY1))

                ElseIf DrawMode = 2 Then     '円弧
                    Dim RotCntXY As New Point2D
                    Dim ArcCirR As Double = 0
                    ' With an "R" radius the centre lies on the perpendicular bisector of the
                    ' chord. Mode 2 goes a quarter turn back from the chord direction and mode 3 a
                    ' quarter turn forward, so the two modes put the centre on opposite sides.
                    If CodeFld(1).Substring(0, 1) = "R" Then
                        ArcCirR = Val(CodeFld(1).Substring(1))
                        ' Radii under 2 pixels on screen are skipped.
                        If Double.IsNaN(ArcCirR) OrElse ScaleCnv(ArcCirR) < 2 Then Continue For

                        Dim Ang As Double = GetAng(VarXY.X - VarXY0.X, VarXY.Y - VarXY0.Y)
                        Ang -= Math.PI * 0.5
                        Dim MidPnt As Point2D = VarXY0.MidPnt(VarXY)
                        Dim ChordLen As Double = VarXY0.Distance(MidPnt)
                        ' Len is the distance from the chord midpoint to the centre. For a chord
                        ' from (0,0) to (10,0) with R=13, the half chord is 5 and Len is 12, so
                        ' the centre is at (5,-12) in mode 2 and (5,12) in mode 3.
                        Dim Len As Double = Math.Sqrt(ArcCirR ^ 2 - ChordLen ^ 2)
                        ' When the radius equals the half chord, rounding could make R²−c²
                        ' slightly negative and the square root NaN, so Len is forced to 0 and the
                        ' centre sits at the midpoint.
                        If EqCheck(ArcCirR, ChordLen) Then Len = 0
                        RotCntXY.ArrayXY = {Len * Math.Cos(Ang), Len * Math.Sin(Ang)}
                        RotCntXY = RotCntXY.ShiftPnt(MidPnt.X, MidPnt.Y)

                    Else
                        Dim VarX As Double = Val(CodeFld(1).Substring(1))
                        Dim VarY As Double = Val(CodeFld(2).Substring(1))
                        ' Without an "R", fields 1 and 2 (first character dropped) are the
                        ' centre's offset from the previous point, and the radius is derived from
                        ' that offset.
                        RotCntXY = VarXY0.ShiftPnt(VarX, VarY)
                        ArcCirR = VarXY0.Distance(RotCntXY)
                        If Double.IsNaN(ArcCirR) OrElse ScaleCnv(ArcCirR) < 2 Then Continue For

                    End If

                    Try
                        ' The segment count starts at the radius in pixels, is scaled by RngDrawC
                        ' when that is set, and is capped at 3600. It is then cut to the fraction
                        ' of a full turn the arc covers; for example, 200 px over half a turn
                        ' gives 100 segments.
                        Dim EntPnt As Integer = ScaleCnv(ArcCirR) * 1
                        If RngDrawC Then EntPnt = CInt(EntPnt * RngDrawC)
                        Dim MaxDrawPnt As Integer = 3600
                        If MaxDrawPnt = 0 Then MaxDrawPnt = 90
                        If EntPnt > MaxDrawPnt Then EntPnt = MaxDrawPnt

                        ' In mode 2 the sweep runs from the current point's angle (Ang1) up to the
                        ' previous point's angle (Ang2), so the arc is traced from the current
                        ' point back toward the previous one.
                        Dim Ang1 As Double = GetAng(VarXY.X - RotCntXY.X, VarXY.Y - RotCntXY.Y)
                        Dim Ang2 As Double = GetAng(VarXY0.X - RotCntXY.X, VarXY0.Y - RotCntXY.Y)

                        ' Subtracting a full turn keeps Ang2 − Ang1 positive. For example, Ang1 =
                        ' 3.0 and Ang2 = 1.0 become −3.28 and 1.0, a sweep of about 4.28.
                        If Ang1 > Ang2 Then Ang1 -= Math.PI * 2

                        EntPnt = CInt(EntPnt * ((Ang2 - Ang1) / (Math.PI * 2)))

                        ' A very short sweep can round to zero segments; one segment is kept so
                        ' that PntAng never divides by zero.
                        If EntPnt = 0 Then EntPnt = 1
                        Dim PntAng As Double = (Ang2 - Ang1) / EntPnt
                        Dim PreX As Double = Math.Cos(Ang1) * ArcCirR + RotCntXY.X
                        Dim PreY As Double = Math.Sin(Ang1) * ArcCirR + RotCntXY.Y
                        Dim CenterPoint As Integer = CInt(0.5 * EntPnt)
                        For Ix = 1 To EntPnt
                            ' The first segment of the focused arc starts at the current point, so
                            ' the arrowhead goes on its start cap and later segments fall back to
                            ' a flat cap.
                            If Index = cIndex Then
                                If Ix = 1 Then
                                    LinePen.CustomStartCap = New AdjustableArrowCap(6, 10, False)
                                Else
                                    LinePen.StartCap = LineCap.Flat
                                End If
                            End If

                            Dim CAng As Double = Ang1 + Ix * PntAng
                            Dim CX As Double = RotCntXY.X + ArcCirR * Math.Cos(CAng)
                            Dim CY As Double = RotCntXY.Y + ArcCirR * Math.Sin(CAng)

                            ' Segments with both ends beyond the same view edge are not drawn, but
                            ' PreX and PreY still advance so the next segment joins correctly.
                            If FrmCheck(PreX, PreY, CX, CY) Then RefGrp.DrawLine(LinePen, CnvX(PreX), CnvY(PreY), CnvX(CX), CnvY(CY))
                            PreX = CX
                            PreY = CY
                            If TgrShowIndex Then
                                ' The number is drawn only on the middle segment. PreX and PreY
                                ' have already been set to CX and CY at this point, so the label
                                ' lands on that segment's end point.
                                If Ix = CenterPoint Then RefGrp.DrawString(Index.ToString("00"), cFont, New SolidBrush(FontColor), FuncAveIndex(CnvX(PreX), CnvX(CX)), FuncAveIndex(CnvY(PreY), CnvY(CY)))
                            End If


                        Next
                        ' The start cap is cleared so the next straight segment drawn with the
                        ' focus pen has no arrow at its start.
                        If Index = cIndex Then LinePen.CustomStartCap = Nothing

                    Catch ex As Exception

                    End Try

                ElseIf DrawMode = 3 Then
                    Dim RotCntXY As New Point2D
                    Dim ArcCirR As Double = 0
                    If CodeFld(1).Substring(0, 1) = "R" Then
                        ArcCirR = Val(CodeFld(1).Substring(1))
                        If Double.IsNaN(ArcCirR) OrElse ScaleCnv(ArcCirR) < 2 Then Continue For
                        Dim ArcVar As Double() = {VarXY.X - VarXY0.X, VarXY.Y - VarXY0.Y}
                        Dim Ang As Double = Math.PI * 0.5 + GetAng(ArcVar(0), ArcVar(1))
                        Dim MidPnt As Point2D = VarXY.MidPnt(VarXY0)
                        Dim ChordLen As Double = VarXY0.Distance(MidPnt)
                        Dim Len As Double = (ArcCirR ^ 2 - ChordLen ^ 2) ^ 0.5
                        If EqCheck(ChordLen, ArcCirR) Then Len = 0
                        RotCntXY.ArrayXY = {Len * Math.Cos(Ang), Len * Math.Sin(Ang)}
                        RotCntXY = RotCntXY.ShiftPnt(MidPnt.X, MidPnt.Y)

                    Else
                        Dim VarX As Double = Val(CodeFld(1).Substring(1))
                        Dim VarY As Double = Val(CodeFld(2).Substring(1))
                        RotCntXY = VarXY0.ShiftPnt(VarX, VarY)
                        ArcCirR = VarXY0.Distance(RotCntXY)
                        If Double.IsNaN(ArcCirR) OrElse ScaleCnv(ArcCirR) < 2 Then Continue For
                    End If

                    Try
                        Dim EntPnt As Integer = ScaleCnv(ArcCirR) * 1
                        If RngDrawC Then EntPnt = CInt(EntPnt * RngDrawC)
                        Dim MaxDrawPnt As Integer = 3600
                        If MaxDrawPnt = 0 Then MaxDrawPnt = 90
                        If EntPnt > MaxDrawPnt Then EntPnt = MaxDrawPnt

                        ' Mode 3 sweeps the other way, from the previous point (Ang1) to the
                        ' current point (Ang2).
                        Dim Ang1 As Double = GetAng(VarXY0.X - RotCntXY.X, VarXY0.Y - RotCntXY.Y)
                        Dim Ang2 As Double = GetAng(VarXY.X - RotCntXY.X, VarXY.Y - RotCntXY.Y)

                        If Ang1 > Ang2 Then Ang1 -= Math.PI * 2

                        EntPnt = CInt(EntPnt * ((Ang2 - Ang1) / (Math.PI * 2)))

                        If EntPnt = 0 Then EntPnt = 1
                        Dim PntAng As Double = (Ang2 - Ang1) / EntPnt
                        Dim PreX As Double = Math.Cos(Ang1) * ArcCirR + RotCntXY.X
                        Dim PreY As Double = Math.Sin(Ang1) * ArcCirR + RotCntXY.Y
                        Dim CenterPoint As Integer = CInt(0.5 * EntPnt)
                        For Ix = 1 To EntPnt
                            Dim CAng As Double = Ang1 + Ix * PntAng
                            Dim CX As Double = RotCntXY.X + ArcCirR * Math.Cos(CAng)
                            Dim CY As Double = RotCntXY.Y + ArcCirR * Math.Sin(CAng)

                            ' Here the arc ends at the current point, so the arrowhead goes on the
                            ' end cap of the last segment.
                            If Ix = EntPnt And Index = cIndex Then LinePen.CustomEndCap = New AdjustableArrowCap(6, 10, False)
                            If FrmCheck(PreX, PreY, CX, CY) Then RefGrp.DrawLine(LinePen, CnvX(PreX), CnvY(PreY), CnvX(CX), CnvY(CY))
                            PreX = CX
                            PreY = CY

                            If TgrShowIndex Then
                                If Ix = CenterPoint Then RefGrp.DrawString(Index.ToString("00"), cFont, New SolidBrush(FontColor), FuncAveIndex(CnvX(PreX), CnvX(CX)), FuncAveIndex(CnvY(PreY), CnvY(CY)))
                            End If

                        Next

                    Catch ex As Exception

                    End Try

                Else
                    ' Codes above 3 are drawn as straight lines in the ExtColor colour, and only
                    ' while the code is within Geom.CrtPathCodeArray.
                    If UBound(Geom.CrtPathCodeArray) < Val(CodeFld(0)) Then Continue For  'Pathの設定変更のときのエラー対策

                    ' For segments that are not focused, a new pen is created and then disposed
                    ' right after the draw. The focused segment keeps the shared focus pen, which
                    ' is disposed at the end.
                    If Index <> cIndex Then LinePen = CreatePenACI(Val(GetCnf("ExtColor", "211")))

                    RefGrp.DrawLine(LinePen, CnvX0, CnvY0, CnvX1, CnvY1)
                    If Index <> cIndex Then LinePen.Dispose()
                End If

            Next

        End If

        ' Both shared pens are disposed only after all segments are drawn, because LinePen may
        ' still point to either one during the loop.
        DefPen.Dispose()
        DefPenFocus.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the picked points as markers joined by dashed lines, with labels numbered from 01
    ''' rather than from 0. The focused point gets a double ring and an arrowhead on its incoming
    ''' line.
    ''' </summary>
    Private Sub PointDraw(ByRef RefGrp As Graphics)
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        Dim cIndex As Integer = PntList.GetIndex

        Dim DefPen As Pen = CreatePenACI(PickColor)
        Dim DefPenFocus As Pen = CreatePenACI(Val(GetCnf("TargetColor", "10")))
        ' Every line drawn with the focus pen carries this larger arrowhead, and only the line
        ' into the focused point uses that pen.
        DefPenFocus.CustomEndCap = New AdjustableArrowCap(9, 15, False)
        Dim LinePen As Pen = DefPen

        Dim TgSize As Integer = SnapSize
        Dim TgX As Integer = CInt(CnvX(PickPnt(0).X) - (TgSize * 0.5))
        Dim TgY As Integer = CInt(CnvY(PickPnt(0).Y) - (TgSize * 0.5))
        If cIndex = 0 Then
            LinePen = DefPenFocus
            ' RingX, RingY: the top-left corner of a ring 1.4 times the marker size,
            ' centered on the first point.
            Dim RingX As Integer = CInt(CnvX(PickPnt(0).X) - (TgSize * 0.7))
            Dim RingY As Integer = CInt(CnvY(PickPnt(0).Y) - (TgSize * 0.7))
            RefGrp.DrawEllipse(LinePen, TgX, TgY, TgSize, TgSize)
            RefGrp.DrawEllipse(LinePen, RingX, RingY, CInt(TgSize * 1.4), CInt(TgSize * 1.4))
        Else
            RefGrp.DrawEllipse(LinePen, TgX, TgY, TgSize, TgSize)
        End If
        If TgrShowIndex Then
            RefGrp.DrawString("01", TextBox1.Font, New SolidBrush(Color.LightGreen), TgX + SnapSize, TgY + SnapSize)
        End If

        ' A single point needs no connecting lines, so both pens are disposed before the early
        ' exit.
        If PickPnt.Count = 1 Then DefPen.Dispose() : DefPenFocus.Dispose() : Exit Sub

        For Index = 1 To UBound(PickPnt.ToArray)
            If Index = cIndex Then
                LinePen = DefPenFocus
            Else
                LinePen = DefPen
            End If

            Dim VarXY As Point2D = PickPnt(Index)
            Dim VarXY2 As Point2D = PickPnt(Index - 1)

            Dim CnvX0, CnvY0, CnvX1, CnvY1 As Integer
            CnvX0 = CnvX(VarXY2.X)
            CnvY0 = CnvY(VarXY2.Y)
            CnvX1 = CnvX(VarXY.X)
            CnvY1 = CnvY(VarXY.Y)

            ' The dash is set for the connecting line and reset to solid right after it, so the
            ' marker circle drawn with the same pen is solid.
            LinePen.DashStyle = DashStyle.Custom  '点線
            LinePen.DashPattern = New Single() {10.0F, 4.0F, 10.0F, 4.0F}
            RefGrp.DrawLine(LinePen, CnvX0, CnvY0, CnvX1, CnvY1)
            LinePen.DashStyle = DashStyle.Solid

            TgX = CInt(CnvX1 - (TgSize * 0.5))
            TgY = CInt(CnvY1 - (TgSize * 0.5))
            RefGrp.DrawEllipse(LinePen, TgX, TgY, TgSize, TgSize)
            If TgrShowIndex Then
                ' The outer ring on a focused point is drawn only while indexes are shown, unlike
                ' the first point's ring, which is always drawn.
                If Index = cIndex Then RefGrp.DrawEllipse(LinePen, CInt(CnvX1 - (TgSize * 0.7)), CInt(CnvY1 - (TgSize * 0.7)), CInt(TgSize * 1.4), CInt(TgSize * 1.4))
                RefGrp.DrawString((Index + 1).ToString("00"), TextBox1.Font, New SolidBrush(Color.LightGreen), TgX + SnapSize, TgY + SnapSize)
            End If


        Next

        DefPen.Dispose()
        DefPenFocus.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a LINE entity in its RGB colour, but only if FrmCheck does not rule it out as lying
    ''' wholly beyond one view edge.
    ''' </summary>
    Private Sub DrawLine(ByRef Grp As Graphics, EntLine As EntDraw)
        If FrmCheck(EntLine.PosStart.X, EntLine.PosStart.Y, EntLine.PosEnd.X, EntLine.PosEnd.Y) = False Then Exit Sub
        Dim LinePen As New Pen(Drawing.Color.FromArgb(EntLine.RGB(0), EntLine.RGB(1), EntLine.RGB(2)))
        Grp.DrawLine(LinePen, CnvX(EntLine.PosStart.X), CnvY(EntLine.PosStart.Y), CnvX(EntLine.PosEnd.X), CnvY(EntLine.PosEnd.Y))
        LinePen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a CIRCLE or ARC entity centred on Pos(0). It first discards shapes that cannot reach
    ''' the view box, then draws either a GDI ellipse or a run of short segments.
    ''' </summary>
    Private Sub DrawArc(ByRef Grp As Graphics, EntArc As EntDraw)
        Dim R As Double = EntArc.Radius
        Dim CenterXY As Point2D = EntArc.Pos(0)
        ' This rejects the shape when its bounding square lies entirely beyond one side of the
        ' view box.
        If CenterXY.X <= MinEdge.X - R OrElse CenterXY.X >= MaxEdge.X + R OrElse
            CenterXY.Y <= MinEdge.Y - R OrElse CenterXY.Y >= MaxEdge.Y + R Then Exit Sub
        ' If all four view corners lie inside the circle, the view sits wholly within it and no
        ' part of the outline is visible. For example, R=100 centred in a view of half-size 10
        ' puts every corner about 14 away, so the shape is skipped.
        Dim EdgePnt(3) As Point2D
        EdgePnt(0).SetXY(MinEdge.X, MinEdge.Y)
        EdgePnt(1).SetXY(MinEdge.X, MaxEdge.Y)
        EdgePnt(2).SetXY(MaxEdge.X, MinEdge.Y)
        EdgePnt(3).SetXY(MaxEdge.X, MaxEdge.Y)
        Dim TgrOut As Boolean = True
        For Each XY In EdgePnt
            If R < CenterXY.Distance(XY) Then
                TgrOut = False
                Exit For
            End If
        Next
        If TgrOut Then Exit Sub

        ' Shapes under one pixel of radius are not drawn.
        Dim CirR As Integer = ScaleCnv(EntArc.Radius)
        If CirR < 1 Then Exit Sub

        Dim ArcPen As New Pen(Drawing.Color.FromArgb(EntArc.RGB(0), EntArc.RGB(1), EntArc.RGB(2)))

        If UCase(EntArc.EntType) = "CIRCLE" Then  '円周
            ' A native ellipse is used unless RngDrawC is positive and the radius exceeds the
            ' primary screen's working-area height. Very large circles are instead split into
            ' segments, so off-view parts can be dropped by FrmCheck.
            If RngDrawC <= 0 Or CirR < Screen.PrimaryScreen.WorkingArea.Height() Then
                Dim CX As Integer = CnvX(CenterXY.X - R)
                ' The top-left corner uses CenterY + R, which relies on CnvY mapping larger world
                ' Y to a smaller screen Y.
                Dim CY As Integer = CnvY(CenterXY.Y + R)
                Dim DiaPx As Integer = ScaleCnv(R * 2)
                Grp.DrawEllipse(ArcPen, CX, CY, DiaPx, DiaPx)
            Else
                Dim EntPnt As Integer = CirR * 1
                If RngDrawC Then EntPnt = CInt(EntPnt * RngDrawC)
                Dim MaxDrawPnt As Integer = 3600
                If EntPnt > MaxDrawPnt Then EntPnt = MaxDrawPnt

                ' The polygon starts at angle 0, at (cx + R, cy), and takes EntPnt equal steps
                ' around the full turn.
                Dim PntAng As Double = (Math.PI * 2) / EntPnt
                Dim PreX As Double = R + CenterXY.X
                Dim PreY As Double = CenterXY.Y
                For Ix = 1 To EntPnt
                    Dim CAng As Double = Ix * PntAng
                    Dim CX As Double = CenterXY.X + R * Math.Cos(CAng)
                    Dim CY As Double = CenterXY.Y + R * Math.Sin(CAng)
                    If FrmCheck(PreX, PreY, CX, CY) Then Grp.DrawLine(ArcPen, CnvX(PreX), CnvY(PreY), CnvX(CX), CnvY(CY))
                    PreX = CX
                    PreY = CY
                Next

            End If
            ArcPen.Dispose()

        Else
            Dim EntPnt As Integer = CirR * 1
            If RngDrawC Then EntPnt = CInt(EntPnt * RngDrawC)
            Dim MaxDrawPnt As Integer = 3600
            If MaxDrawPnt = 0 Then MaxDrawPnt = 90
            If EntPnt > MaxDrawPnt Then EntPnt = MaxDrawPnt

            Dim Ang1 As Double = EntArc.StartAngle
            Dim Ang2 As Double = EntArc.EndAngle

            ' Arc angles are normalised the same way as the path arcs, so that the sweep from
            ' StartAngle to EndAngle is positive.
            If Ang1 > Ang2 Then Ang1 -= Math.PI * 2

            EntPnt = CInt(EntPnt * ((Ang2 - Ang1) / (Math.PI * 2)))

            If EntPnt = 0 Then EntPnt = 1
            Dim PntAng As Double = (Ang2 - Ang1) / EntPnt
            Dim PreX As Double = Math.Cos(Ang1) * R + CenterXY.X
            Dim PreY As Double = Math.Sin(Ang1) * R + CenterXY.Y
            For Ix = 1 To EntPnt
                Dim CAng As Double = Ang1 + Ix * PntAng
                ' The last point is pinned to exactly EndAngle so that accumulated rounding in Ix
                ' * PntAng leaves no gap at the arc end.
                If Ix = EntPnt Then CAng = Ang2
                Dim CX As Double = CenterXY.X + R * Math.Cos(CAng)
                Dim CY As Double = CenterXY.Y + R * Math.Sin(CAng)

                If FrmCheck(PreX, PreY, CX, CY) Then Grp.DrawLine(ArcPen, CnvX(PreX), CnvY(PreY), CnvX(CX), CnvY(CY))
                PreX = CX
                PreY = CY
            Next

            ArcPen.Dispose()

        End If
    End Sub


    ''' <summary>
    ''' A quick rejection test: it returns False only when both points lie beyond the same edge of
    ''' the view box. A segment passing diagonally outside near a corner still returns True. For
    ''' example, (−5,0)–(−1,3) with MinEdge.X = 0 is rejected.
    ''' </summary>
    Private Function FrmCheck(AX As Double, AY As Double, BX As Double, BY As Double) As Boolean
        If AX < MinEdge.X And BX < MinEdge.X Then Return False '表示範囲外
        If AX > MaxEdge.X And BX > MaxEdge.X Then Return False '表示範囲外
        If AY < MinEdge.Y And BY < MinEdge.Y Then Return False '表示範囲外
        If AY > MaxEdge.Y And BY > MaxEdge.Y Then Return False '表示範囲外
        Return True
    End Function
    ''' <summary>
    ''' Draws a polyline through Pos in order; at least two points are needed, and segments are not
    ''' culled against the view.
    ''' </summary>
    Private Sub DrawPoly(ByRef Grp As Graphics, EntPoly As EntDraw)
        If EntPoly.Pos.Count <= 1 Then Exit Sub
        Dim LinePen As New Pen(Drawing.Color.FromArgb(EntPoly.RGB(0), EntPoly.RGB(1), EntPoly.RGB(2)))
        Dim PreX As Integer = CnvX(EntPoly.Pos(0).X)
        Dim PreY As Integer = CnvY(EntPoly.Pos(0).Y)
        For Index = 1 To EntPoly.Pos.Count - 1
            Dim CX As Integer = CnvX(EntPoly.Pos(Index).X)
            Dim CY As Integer = CnvY(EntPoly.Pos(Index).Y)
            Grp.DrawLine(LinePen, PreX, PreY, CX, CY)
            PreX = CX
            PreY = CY
        Next
        LinePen.Dispose()
    End Sub


    ''' <summary>
    ''' Sets the view centre PictCnt and a square view box, from either every entity's coordinates
    ''' or the given AreaXY points. ARC entities add their start and end points as well as Pos.
    ''' </summary>
    Private Sub SetPictRange(Optional AreaXY As List(Of Point2D) = Nothing)
        Dim MinX, MaxX, MinY, MaxY As Double
        Dim PictX As New List(Of Double)
        Dim PictY As New List(Of Double)

        If AreaXY Is Nothing Then
            AreaXY = New List(Of Point2D)
            For Each Ent In PictEnt
                For Each XY In Ent.Pos
                    PictX.Add(XY.X)
                    PictY.Add(XY.Y)
                Next
                If UCase(Ent.EntType) = "ARC" Then
                    Dim PosS As Point2D = Ent.PosStart
                    Dim PosE As Point2D = Ent.PosEnd
                    PictX.Add(PosS.X)
                    PictX.Add(PosE.X)
                    PictY.Add(PosS.Y)
                    PictY.Add(PosE.Y)
                End If
            Next
        Else
            For Each XY In AreaXY
                PictX.Add(XY.X)
                PictY.Add(XY.Y)
            Next
        End If

        ' Min and Max throw on an empty list, so at least one coordinate must be collected.
        MinX = PictX.Min
        MaxX = PictX.Max
        MinY = PictY.Min
        MaxY = PictY.Max
        Dim Wid As Double = (MaxX - MinX)
        Dim Hei As Double = (MaxY - MinY)
        ' The half-size is half of the larger extent, so the box is square. For x in 0..20 and y
        ' in 0..10 the centre is (10,5), the half-size is 10, MinEdge is (0,−5) and MaxEdge is
        ' (20,15).
        Dim DefR As Double = IIf(Wid >= Hei, Wid, Hei) * 0.5
        ' A single point or a zero-size extent would give an empty box, so a half-size of 5 is
        ' used instead.
        If DefR < ErrRng Then DefR = 5

        PictCnt.X = (MinX + MaxX) * 0.5
        PictCnt.Y = (MinY + MaxY) * 0.5
        MinEdge = PictCnt.ShiftPnt(-DefR, -DefR)
        MaxEdge = PictCnt.ShiftPnt(DefR, DefR)
    End Sub

    ''' <summary>
    ''' Returns the points where segment Pnt1–Pnt2 meets the arc entity: one point for a tangent, up
    ''' to two otherwise, and Nothing rather than an empty list when there are none or the segment
    ''' has zero length.
    ''' </summary>
    Private Function GetArcLineCross(Pnt1 As Point2D, Pnt2 As Point2D, VarArc As EntDraw) As List(Of Point2D)
        '円弧と線分または直線の交点を求める
        Dim DrawX As Double = Pnt2.X - Pnt1.X
        Dim DrawY As Double = Pnt2.Y - Pnt1.Y
        If DrawX = 0 And DrawY = 0 Then Return Nothing
        Dim CrossPnt As New Point2D
        ' CrossPnt is the foot of the perpendicular from the arc centre to the line. Vertical and
        ' horizontal lines are handled directly, so GetAB never gets a zero DX.
        If DrawX = 0 Then
            CrossPnt.X = Pnt1.X
            CrossPnt.Y = VarArc.Pos(0).Y

        ElseIf DrawY = 0 Then
            CrossPnt.X = VarArc.Pos(0).X
            CrossPnt.Y = Pnt1.Y

        Else
            Dim AB() As Double = GetAB(Pnt1, Pnt2)
            ' The perpendicular through the centre has slope −1/a. For the line y = x and centre
            ' (2,0), LineB is 2, and intersecting the two lines gives the foot at (1,1).
            Dim LineA As Double = -1 / AB(0)
            Dim LineB As Double = VarArc.Pos(0).Y - LineA * VarArc.Pos(0).X

            CrossPnt.X = (AB(1) - LineB) / (LineA - AB(0))
            CrossPnt.Y = AB(0) * CrossPnt.X + AB(1)

        End If

        Dim CenterCrossDist As Double = VarArc.Pos(0).Distance(CrossPnt)
        Dim Err As Double = Math.Abs(CenterCrossDist - VarArc.Radius)

        ' If the foot lies outside the circle beyond tolerance, the line misses the circle
        ' entirely.
        If Err > ErrRng And VarArc.Radius < CenterCrossDist Then
            '円弧内に交点が存在しない
            Return Nothing

        ElseIf Err <= ErrRng Then '交点があり、垂線の円周上に交点位置がある
            If Not CheckLineOn(Pnt1, Pnt2, CrossPnt) Then Return Nothing '直線上に交点があるか確認
            If Not CheckArcOn(VarArc, CrossPnt) Then Return Nothing '円弧上に交点があるか確認
            Return New List(Of Point2D) From {CrossPnt}

        End If

        '以下は２点のとき
        If CenterCrossDist < VarArc.Radius Then '円弧内に交点が存在する

            Dim Cross_Crs As New List(Of Point2D)
            ' CL is half the chord cut by the line. The two candidates are (d, ±CL) in a frame
            ' turned to the foot's angle, then shifted to the centre. For centre (0,0), R = 5 and
            ' a foot at (3,0), this gives (3,4) and (3,−4).
            Dim CL As Double = (VarArc.Radius ^ 2 - CenterCrossDist ^ 2) ^ 0.5
            Dim CenterXY As Point2D = VarArc.Pos(0)
            Dim CrossAng As Double = GetAng(CrossPnt.X - CenterXY.X, CrossPnt.Y - CenterXY.Y)

            Dim ExtXY As New Point2D
            ExtXY.X = CenterCrossDist
            ExtXY.Y = CL

            ExtXY = SpinXY(ExtXY, CrossAng)
            ExtXY = ExtXY.ShiftPnt(CenterXY.X, CenterXY.Y)
            If CheckLineOn(Pnt1, Pnt2, ExtXY) AndAlso CheckArcOn(VarArc, ExtXY) Then Cross_Crs.Add(ExtXY)

            ExtXY = New Point2D
            ExtXY.X = CenterCrossDist
            ExtXY.Y = CL * -1
            ExtXY = SpinXY(ExtXY, CrossAng)
            ExtXY = ExtXY.ShiftPnt(CenterXY.X, CenterXY.Y)
            If CheckLineOn(Pnt1, Pnt2, ExtXY) AndAlso CheckArcOn(VarArc, ExtXY) Then Cross_Crs.Add(ExtXY)

            ' Each candidate is kept only if it lies on both the segment and the arc, so this may
            ' return one point.
            If Cross_Crs.Count Then Return Cross_Crs

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the slope a and intercept b of y = a·x + b through the two points; callers must not
    ''' pass points with equal X.
    ''' </summary>
    Private Function GetAB(PosS As Point2D, PosE As Point2D) As Double()
        '根元と先端の座標から線分または直線の傾きと係数を求める
        Dim DX As Double = PosE.X - PosS.X
        Dim a As Double = (PosE.Y - PosS.Y) / DX
        Dim b As Double = PosS.Y - a * PosS.X
        Return {a, b}
    End Function

    ''' <summary>
    ''' A point lies on the segment when its distances to the two ends add up to the segment length
    ''' within ErrRng. For ends (0,0) and (10,0), point (4,0) gives 4 + 6 = 10 and passes, while
    ''' (4,3) gives about 11.7 and fails.
    ''' </summary>
    Private Function CheckLineOn(Pnt1 As Point2D, Pnt2 As Point2D, PntChk As Point2D) As Boolean
        '直線上の点かチェック
        Dim PTX1 As Double = Pnt1.Distance(PntChk)
        Dim PTX2 As Double = Pnt2.Distance(PntChk)
        Dim DistSum As Double = PTX1 + PTX2
        Dim SegLen As Double = Pnt1.Distance(Pnt2)
        Return Math.Abs(DistSum - SegLen) <= ErrRng
    End Function

End Class
