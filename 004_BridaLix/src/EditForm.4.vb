' Builds line and arc drawing entities from a pair of points and a text code, offsets lines and
' arcs sideways, and finds the points where lines, arcs and circles meet. CreateEnt and
' GetEntOffSet produce EntDraw objects. EntCrossByEnt sends each pair to LineLineCross,
' LineArcCross or ArcArcCross according to entity type, then adds any endpoints the two entities
' share. The intersection routines follow one pattern: they find candidate points either with
' slope-intercept algebra or in a local frame that SpinXY rotates and ShiftPnt moves to the real
' centre. They then keep only the candidates that CheckEntOn accepts on both entities. Most
' closeness tests go through IsOnPoint and HoboEq, which share the ErrRng bound, and GetAng gives
' every angle in the range 0 up to but not including 2π.
Option Strict On


Partial Public Class EditForm
    Inherits Form

    Private LastRadL As Double

#Region "輪郭オフセット処理"

    ''' <summary>
    ''' Only the text before the first "/" in Inf is read, split on commas, and its first field
    ''' picks the shape: "", "0" or "1" make a LINE, "2" or "3" an ARC, and any other code returns
    ''' an EntDraw with no type or points set. Code "3" gives the arc turning counter-clockwise from
    ''' PntStart to PntEnd and "2" the clockwise one, but both are stored as counter-clockwise arcs.
    ''' </summary>
    Private Function CreateEnt(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Inf As String) As EntDraw
        '指定された情報からEntDrawクラスを作成する
        Dim MySplit As String() = Split(Split(Inf, "/")(0), ",")
        Dim WkEnt As New EntDraw
        Select Case MySplit(0)
            Case "", "0", "1"
                '直線を作成
                WkEnt.EntType = "LINE"
                WkEnt.Pos = New List(Of Point2D)
                WkEnt.Pos.Add(PntStart)
                WkEnt.Pos.Add(PntEnd)
                ' Val of "" and of "0" is 0, so those two codes set L_Width to -1, while "1"
                ' leaves the width unchanged.
                If Val(MySplit(0)) = 0 Then WkEnt.L_Width = -1
            Case "2", "3"
                '円弧を作成
                Dim ArcR As Double
                Dim ArcSpin As Double, tmpX As Double, tmpY As Double, tmpHosei As Double
                Dim WkCenterPos As Point2D
                ' One field after the code selects the radius form, where the first character of
                ' that field is skipped and the rest is the radius. Two or more fields select the
                ' centre-offset form below.
                If UBound(MySplit) <= 1 Then
                    '移動方式
                    '半径のみ指定の場合
                    ArcR = Val(MySplit(1).Substring(1))
                    '仮に始点をX軸上に仮定した場合の終点の角度を求める
                    ArcSpin = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))
                    '仮に始点をX軸上にした場合の、終点のX座標
                    tmpX = PntStart.Distance(PntEnd) * 0.5
                    'tmpYは左側と右側の場合で符号が異なる。
                    tmpY = ((ArcR ^ 2) - (tmpX ^ 2)) ^ 0.5
                    '誤差修正の補正係数
                    tmpHosei = tmpX * 0.00001
                    ' When the radius matches half the chord to within 1e-5 of tmpX, ArcR² − tmpX²
                    ' can round to a tiny negative number whose square root is NaN. Forcing tmpY
                    ' to 0 puts the centre on the chord midpoint, making a half circle.
                    If Math.Abs(ArcR - tmpX) < tmpHosei Then tmpY = 0
                    ' A negative tmpY places the centre to the right of the start-to-end
                    ' direction, which makes the clockwise arc from start to end the short one.
                    If MySplit(0) = "2" Then tmpY = tmpY * -1
                    '仮座標の中心を計算
                    WkCenterPos = CreatePosXY(tmpX, tmpY)
                    ' The rotation turns about the origin, so it has to come before the shift to
                    ' PntStart.
                    WkCenterPos = SpinXY(WkCenterPos, ArcSpin)
                    WkCenterPos = WkCenterPos.ShiftPnt(PntStart.X, PntStart.Y)
                    WkCenterPos.Tag = "中心"

                    WkEnt.EntType = "ARC"
                    WkEnt.Radius = ArcR
                    WkEnt.Pos = New List(Of Point2D)
                    WkEnt.Pos.Add(WkCenterPos)
                    ' For "2" the ends are swapped so that StartAngle to EndAngle still runs
                    ' counter-clockwise. Pos then holds the centre, the stored start and the
                    ' stored end, in that order.
                    If MySplit(0) = "2" Then
                        WkEnt.StartAngle = GetAng(PntEnd.X - WkCenterPos.X, PntEnd.Y - WkCenterPos.Y)
                        WkEnt.EndAngle = GetAng(PntStart.X - WkCenterPos.X, PntStart.Y - WkCenterPos.Y)
                        WkEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
                        WkEnt.Pos.Add(CType(PntStart.Clone, Point2D))
                    Else
                        WkEnt.StartAngle = GetAng(PntStart.X - WkCenterPos.X, PntStart.Y - WkCenterPos.Y)
                        WkEnt.EndAngle = GetAng(PntEnd.X - WkCenterPos.X, PntEnd.Y - WkCenterPos.Y)
                        WkEnt.Pos.Add(CType(PntStart.Clone, Point2D))
                        WkEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
                    End If
                Else
                    '相対座標方式
                    Dim RelX As Double = CDbl(IIf(LCase(MySplit(1).Substring(0, 1)) = "h", Val(MySplit(1).Substring(1)), Val(MySplit(2).Substring(1))))
                    Dim RelY As Double = CDbl(IIf(LCase(MySplit(2).Substring(0, 1)) = "v", Val(MySplit(2).Substring(1)), Val(MySplit(1).Substring(1))))
                    WkCenterPos = PntStart.ShiftPnt(RelX, RelY)
                    WkCenterPos.Tag = "中心"
                    WkEnt.EntType = "ARC"
                    WkEnt.Radius = ((RelX ^ 2) + (RelY ^ 2)) ^ 0.5
                    WkEnt.Pos = New List(Of Point2D)
                    WkEnt.Pos.Add(WkCenterPos)
                    If MySplit(0) = "2" Then
                        WkEnt.StartAngle = GetAng(PntEnd.X - WkCenterPos.X, PntEnd.Y - WkCenterPos.Y)
                        WkEnt.EndAngle = GetAng(PntStart.X - WkCenterPos.X, PntStart.Y - WkCenterPos.Y)
                        WkEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
                        WkEnt.Pos.Add(CType(PntStart.Clone, Point2D))
                    Else
                        WkEnt.StartAngle = GetAng(PntStart.X - WkCenterPos.X, PntStart.Y - WkCenterPos.Y)
                        WkEnt.EndAngle = GetAng(PntEnd.X - WkCenterPos.X, PntEnd.Y - WkCenterPos.Y)
                        WkEnt.Pos.Add(CType(PntStart.Clone, Point2D))
                        WkEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
                    End If
                End If
        End Select
        Return WkEnt
    End Function
    ''' <summary>
    ''' Rotates counter-clockwise about the origin by VarAng radians. Example: (3,4) turned by π/2
    ''' becomes (-4,3).
    ''' </summary>
    Private Function SpinXY(ByVal VarPos As Point2D, ByVal VarAng As Double) As Point2D
        '指定された座標を原点回りに指定された角度だけ回転させ、新たに作成した座標を返す
        Return New Point2D With {.X = SpinX(VarPos.X, VarPos.Y, VarAng), .Y = SpinY(VarPos.X, VarPos.Y, VarAng)}
    End Function
    Private Function SpinX(ByVal X As Double, ByVal Y As Double, ByVal Ang As Double) As Double
        '指定された座標を原点回りに指定された角度だけ回転させ、回転後のX座標を返す
        Return (X * Math.Cos(Ang)) - (Y * Math.Sin(Ang))
    End Function
    Private Function SpinY(ByVal X As Double, ByVal Y As Double, ByVal Ang As Double) As Double
        '指定された座標を原点回りに指定された角度だけ回転させ、回転後のY座標を返す
        Return (X * Math.Sin(Ang)) + (Y * Math.Cos(Ang))
    End Function
    ''' <summary>
    ''' Atan2 returns values from −π to π, and adding 2π to negative results moves them into 0 to
    ''' 2π. Example: (0,-1) gives 3π/2 rather than −π/2, which keeps the arc angle comparisons in
    ''' ArcArcCross on one scale.
    ''' </summary>
    Private Function GetAng(ByVal VarX As Double, ByVal VarY As Double) As Double
        '指定された座標の極座標角度を求める
        Dim WkData As Double = Math.Atan2(VarY, VarX)
        If WkData < 0 Then WkData += 2 * Math.PI
        Return WkData
    End Function
    ''' <summary>
    ''' A positive VarOS moves the entity to the left of its travel direction. An arc is travelled
    ''' clockwise when its stored end lies at PosStart, and then its radius grows. Otherwise it is
    ''' travelled counter-clockwise and its radius shrinks, because the centre lies on the left. A
    ''' line moves along the left normal of its LineAng, and PosStart is not used.
    ''' </summary>
    Private Function GetEntOffSet(ByVal VarEnt As EntDraw, ByVal VarOS As Double, ByVal PosStart As Point2D) As EntDraw
        '線や弧のオフセット線や弧を求める
        Dim RtEnt As EntDraw = VarEnt.Clone
        Select Case RtEnt.EntType
            Case "ARC"
                Dim ChkRv As Boolean = IsOnPoint(RtEnt.PosEnd, PosStart)
                RtEnt.Radius += CDbl(IIf(ChkRv, VarOS, -VarOS))
                ' After the radius change, the two endpoint entries in Pos are reset from the
                ' PosStart and PosEnd values of the clone.
                RtEnt.Pos(1) = RtEnt.PosStart
                RtEnt.Pos(2) = RtEnt.PosEnd
            Case "LINE"
                ' Example: with LineAng 0 and VarOS 2, DiffX is 0 up to rounding and DiffY is 2,
                ' so a line along y=0 moves to y=2.
                Dim Ang As Double = VarEnt.LineAng + Math.PI / 2
                Dim DiffX As Double = Math.Cos(Ang) * VarOS
                Dim DiffY As Double = Math.Sin(Ang) * VarOS
                RefEntMove(RtEnt, DiffX, DiffY)
        End Select
        Return RtEnt
    End Function

    ''' <summary>
    ''' Two points count as the same when they are no farther apart than ErrRng, the same bound
    ''' HoboEq uses for plain numbers.
    ''' </summary>
    Private Function IsOnPoint(ByVal VarXY1 As Point2D, ByVal VarXY2 As Point2D) As Boolean
        '指定された座標が同一かを確認する
        If VarXY1.Distance(VarXY2) <= ErrRng Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Points are shifted in an array and written back as a new list. Assigning X and Y through an
    ''' array element changes the stored element even if Point2D is a structure, whereas a List
    ''' indexer would hand back a copy.
    ''' </summary>
    Private Sub RefEntMove(ByRef VarEnt As EntDraw, ByVal DiffX As Double, ByVal DiffY As Double)
        '指定された図形を移動させる
        Dim WkObjPos As Point2D()
        WkObjPos = VarEnt.Pos.ToArray
        For I As Integer = 0 To UBound(WkObjPos)
            WkObjPos(I).X += DiffX
            WkObjPos(I).Y += DiffY
        Next
        VarEnt.Pos = WkObjPos.ToList
    End Sub
#End Region

#Region "作図要素の交点を求める"
    ''' <summary>
    ''' Returns an empty list unless both entities are LINE, ARC or CIRCLE. NotSrcTan is passed on
    ''' to the solvers so they drop tangent points.
    ''' </summary>
    Private Function EntCrossByEnt(ByVal CrtEnt As EntDraw, ByVal VarEnt As EntDraw, Optional ByVal NotSrcTan As Boolean = False) As List(Of Point2D)
        Dim ChkObj As String() = {"LINE", "ARC", "CIRCLE"}
        Dim WkXY As List(Of Point2D)
        If Array.IndexOf(ChkObj, CrtEnt.EntType) = -1 Then Return (New List(Of Point2D))
        If Array.IndexOf(ChkObj, VarEnt.EntType) = -1 Then Return (New List(Of Point2D))
        '交点を求める
        WkXY = New List(Of Point2D)
        ' LineArcCross always receives the line first, so the result does not depend on the order
        ' in which a line and an arc are given.
        If CrtEnt.EntType = "LINE" Then
            If VarEnt.EntType = "LINE" Then
                WkXY = LineLineCross(CrtEnt, VarEnt)
            Else
                WkXY = LineArcCross(CrtEnt, VarEnt, NotSrcTan)
            End If
        Else
            If VarEnt.EntType = "LINE" Then
                WkXY = LineArcCross(VarEnt, CrtEnt, NotSrcTan)
            Else
                WkXY = ArcArcCross(CrtEnt, VarEnt, NotSrcTan)
            End If
        End If
        '端点チェック
        Dim TmpEndXY As New List(Of Point2D)
        If IsOnPoint(CrtEnt.PosStart, VarEnt.PosStart) Then TmpEndXY.Add(CType(CrtEnt.PosStart.Clone, Point2D))
        If IsOnPoint(CrtEnt.PosStart, VarEnt.PosEnd) Then TmpEndXY.Add(CType(CrtEnt.PosStart.Clone, Point2D))
        If IsOnPoint(CrtEnt.PosEnd, VarEnt.PosStart) Then TmpEndXY.Add(CType(CrtEnt.PosEnd.Clone, Point2D))
        If IsOnPoint(CrtEnt.PosEnd, VarEnt.PosEnd) Then TmpEndXY.Add(CType(CrtEnt.PosEnd.Clone, Point2D))
        '重複チェック
        For Each VarXY As Point2D In TmpEndXY
            Dim ChkData As Boolean = True
            For Each TgtXY As Point2D In WkXY
                If IsOnPoint(VarXY, TgtXY) Then ChkData = False
                If ChkData = False Then Exit For
            Next
            If ChkData = True Then WkXY.Add(VarXY)
        Next
        Return WkXY
    End Function
    Private Function LineLineCross(ByVal CrtLine As EntDraw, ByVal TgtLine As EntDraw) As List(Of Point2D)
        'CrtLineがTgtLineと交わる座標があればその座標をポジションとして保持したPoint2DをListして返す
        Dim ChkAng As Double = (GetAng(CrtLine.DeltaX, CrtLine.DeltaY) Mod Math.PI)
        Dim TgtAng As Double = (GetAng(TgtLine.DeltaX, TgtLine.DeltaY) Mod Math.PI)
        If HoboEq(ChkAng * (10 ^ 6), TgtAng * (10 ^ 6)) = True Then Return (New List(Of Point2D))
        Dim PosXY As New Point2D
        ' Dat holds the X and Y deltas of the current line, then of the target line. Vertical and
        ' horizontal cases are handled first so that GetAB is only called on non-vertical lines,
        ' and because parallels are already excluded, no slope used as a divisor is zero.
        Dim Dat As Double() = {CrtLine.DeltaX, CrtLine.DeltaY, TgtLine.DeltaX, TgtLine.DeltaY}
        If (ChkZero(Dat(0)) And ChkZero(Dat(3))) = True Then
            PosXY.X = CrtLine.Pos(0).X
            PosXY.Y = TgtLine.Pos(0).Y
        ElseIf (ChkZero(Dat(0)) And (ChkZero(Dat(3)) = False)) = True Then
            PosXY.X = CrtLine.Pos(0).X
            Dim WkData = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            PosXY.Y = (WkData(0) * PosXY.X) + WkData(1)
        ElseIf (ChkZero(Dat(1)) And ChkZero(Dat(2))) = True Then
            PosXY.X = TgtLine.Pos(0).X
            PosXY.Y = CrtLine.Pos(0).Y
        ElseIf (ChkZero(Dat(1)) And (ChkZero(Dat(2)) = False)) = True Then
            PosXY.Y = CrtLine.Pos(0).Y
            Dim WkData = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            PosXY.X = (PosXY.Y - WkData(1)) / WkData(0)
        ElseIf ChkZero(Dat(2)) = True Then
            PosXY.X = TgtLine.Pos(0).X
            Dim WkData = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            PosXY.Y = (WkData(0) * PosXY.X) + WkData(1)
        ElseIf ChkZero(Dat(3)) = True Then
            PosXY.Y = TgtLine.Pos(0).Y
            Dim WkData = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            PosXY.X = (PosXY.Y - WkData(1)) / WkData(0)
        Else
            Dim ABCrt = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            Dim ACrt As Double = ABCrt(0)
            Dim BCrt As Double = ABCrt(1)
            Dim ABTgt = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            Dim TgtA As Double = ABTgt(0)
            Dim TgtB As Double = ABTgt(1)
            PosXY.X = (BCrt - TgtB) / (TgtA - ACrt)
            PosXY.Y = (ACrt * PosXY.X) + BCrt
        End If
        ' The point lies on both infinite lines, and CheckEntOn decides whether it lies within
        ' each entity.
        If CheckEntOn(CrtLine, PosXY) = False Then Return (New List(Of Point2D))
        If CheckEntOn(TgtLine, PosXY) = False Then Return (New List(Of Point2D))
        PosXY.Tag = "交点 線/線"
        PosXY.Layer = Join({CrtLine.Layer, TgtLine.Layer}, vbTab)
        Return (New List(Of Point2D) From {PosXY})
    End Function
    Private Function LineArcCross(ByVal VarLine As EntDraw, ByVal TgtArc As EntDraw, Optional ByVal NotSrcTan As Boolean = False) As List(Of Point2D)
        '線が弧と交わる座標を求める
        Dim DeltaX As Double = VarLine.DeltaX
        Dim DeltaY As Double = VarLine.DeltaY
        ' A zero-length line has no direction, so no meeting point can be worked out.
        If DeltaX = 0 And DeltaY = 0 Then Return (New List(Of Point2D))
        Dim PosXY As New Point2D
        Dim ChkLen As Double = -1
        Dim ErrChk As Double
        ' Each branch finds the foot of the perpendicular from the arc centre to the infinite
        ' line. Every later case is decided from that foot.
        If ChkZero(DeltaX) = True Then
            '縦線の場合
            PosXY.X = VarLine.Pos(0).X
            PosXY.Y = TgtArc.Pos(0).Y
        ElseIf ChkZero(DeltaY) = True Then
            '横線の場合
            PosXY.Y = VarLine.Pos(0).Y
            PosXY.X = TgtArc.Pos(0).X
        Else
            '斜めの場合
            Dim ChkData As Double() = GetAB(VarLine.PosStart, VarLine.PosEnd)
            ' The perpendicular through the centre has slope −1/a, and a is nonzero here because
            ' horizontal lines took the branch above.
            Dim WkAng As Double = -1 / ChkData(0)
            Dim WkConst As Double = TgtArc.Pos(0).Y - (WkAng * TgtArc.Pos(0).X)
            PosXY.X = (ChkData(1) - WkConst) / (WkAng - ChkData(0))
            PosXY.Y = (ChkData(0) * PosXY.X) + ChkData(1)
        End If
        ' ChkLen is the distance from the centre to the line. The branches below sort it into
        ' clear of the circle, tangent, through the centre, or cutting it.
        ChkLen = TgtArc.Pos(0).Distance(PosXY)
        ErrChk = Math.Abs(ChkLen - TgtArc.Radius)
        If ErrRng < ErrChk AndAlso TgtArc.Radius < ChkLen = True Then
            '交わらない場合
            Return (New List(Of Point2D))
        ElseIf ErrChk <= ErrRng Then
            '接する場合
            If NotSrcTan = True Then Return (New List(Of Point2D))
            If CheckEntOn(VarLine, PosXY) = False Then Return (New List(Of Point2D))
            If CheckEntOn(TgtArc, PosXY) = False Then Return (New List(Of Point2D))
            PosXY.Tag = "接点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then PosXY.Tag = "接点 線/環"
            PosXY.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            Return (New List(Of Point2D) From {PosXY})
        ElseIf ChkLen <= ErrRng Then
            '線が弧の中心を通る場合
            Dim ChkData As Double = ((DeltaX ^ 2) + (DeltaY ^ 2)) ^ 0.5
            Dim WkTani As Double = TgtArc.Radius / ChkData
            Dim SouCnt As New List(Of Point2D)
            Dim SrcPos1 As Point2D
            SrcPos1 = New Point2D
            SrcPos1.X = TgtArc.Pos(0).X + (DeltaX * WkTani)
            SrcPos1.Y = TgtArc.Pos(0).Y + (DeltaY * WkTani)
            SrcPos1.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then SrcPos1.Tag = "交点 線/環"
            SrcPos1.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            SouCnt.Add(SrcPos1)
            Dim SrcPos2 As Point2D
            SrcPos2 = New Point2D
            SrcPos2.X = TgtArc.Pos(0).X - (DeltaX * WkTani)
            SrcPos2.Y = TgtArc.Pos(0).Y - (DeltaY * WkTani)
            SrcPos2.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then SrcPos2.Tag = "交点 線/環"
            SrcPos2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            SouCnt.Add(SrcPos2)
            Dim WkCnt As New List(Of Point2D)
            For Each VarPos As Point2D In SouCnt
                '交点が線上に存在するか？
                If CheckEntOn(VarLine, VarPos) = False Then Continue For
                '交点が弧上に存在するか？
                If CheckEntOn(TgtArc, VarPos) = False Then Continue For
                WkCnt.Add(VarPos)
            Next
            Return WkCnt
        ElseIf ChkLen < TgtArc.Radius Then
            Dim WkCnt As New List(Of Point2D)
            '弧の半径の2乗ー線の脚の2乗の平方根を求める
            Dim ChkData As Double = (((TgtArc.Radius ^ 2) - (ChkLen ^ 2)) ^ 0.5)
            '弧の中心と仮作成した座標の角度を求める
            Dim CenPos As Point2D = TgtArc.Pos(0)
            Dim SpinAng As Double = GetAng((PosXY.X - CenPos.X), (PosXY.Y - CenPos.Y))
            '仮座標の2点を作成する
            Dim SrcPos1 As Point2D
            SrcPos1 = New Point2D
            SrcPos1.X = ChkLen
            SrcPos1.Y = ChkData
            '仮座標の角度分だけスピンさせる
            SrcPos1 = SpinXY(SrcPos1, SpinAng)
            '弧の中心に合わせて座標をシフトする
            SrcPos1 = SrcPos1.ShiftPnt(CenPos.X, CenPos.Y)
            SrcPos1.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then SrcPos1.Tag = "交点 線/環"
            SrcPos1.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            WkCnt.Add(SrcPos1)

            Dim SrcPos2 As Point2D
            SrcPos2 = New Point2D
            SrcPos2.X = ChkLen
            SrcPos2.Y = (-1 * ChkData)
            SrcPos2 = SpinXY(SrcPos2, SpinAng)
            SrcPos2 = SrcPos2.ShiftPnt(CenPos.X, CenPos.Y)
            SrcPos2.Tag = "交点 線/弧"
            If TgtArc.EntType = "CIRCLE" Then SrcPos2.Tag = "交点 線/環"
            SrcPos2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            WkCnt.Add(SrcPos2)

            Dim WkCnt2 As New List(Of Point2D)
            For Each VarPos As Point2D In WkCnt
                If CheckEntOn(VarLine, VarPos) = False Then Continue For
                ' For a full circle only the line has to contain the point.
                Select Case UCase(TgtArc.EntType)
                    Case "CIRCLE" : WkCnt2.Add(VarPos)
                    Case "ARC" : If CheckEntOn(TgtArc, VarPos) Then WkCnt2.Add(VarPos)
                End Select
            Next
            Return WkCnt2
        End If
        ' Reached only when none of the distance cases above holds.
        Return (New List(Of Point2D))
    End Function
    Private Function ArcArcCross(ByVal VarArc As EntDraw, ByVal TgtArc As EntDraw, Optional ByVal NotSrcTan As Boolean = False) As List(Of Point2D)
        '弧が弧と交わる座標があればその座標をポジションとして保持したPoint2DをListして返す
        Dim Pos1 As Point2D = VarArc.Pos(0)
        Dim Pos2 As Point2D = TgtArc.Pos(0)
        Dim ChkData As Double = Pos1.Distance(Pos2)
        Dim swR1 As Double = VarArc.Radius
        Dim swR2 As Double = TgtArc.Radius
        Dim SouCnt As New List(Of Point2D)
        ' EntId counts how many of the two entities are full circles and chooses the label used in
        ' each point's Tag.
        Dim EntId As Integer = 0
        If VarArc.EntType = "CIRCLE" Then EntId += 1
        If TgtArc.EntType = "CIRCLE" Then EntId += 1
        Dim EntInf As String = "弧/弧"
        If EntId = 1 Then EntInf = "弧/環"
        If EntId = 2 Then EntInf = "環/環"
        ' The same circle has no separate crossing points, so an empty list is returned.
        ' Concentric circles with different radii fall into the third test, since 0 is less than
        ' |r1−r2|.
        If ChkData <= ErrRng And HoboEq(swR1, swR2) Then
            '2つの弧が同一円上にある
            Return (New List(Of Point2D))
        ElseIf (HoboEq(ChkData, (swR1 + swR2)) = False And swR1 + swR2 < ChkData) Then
            'ChkLenがR1+R2より長い場合
            Return (New List(Of Point2D))
        ElseIf (HoboEq(ChkData, (Math.Abs(swR1 - swR2))) = False And ChkData < Math.Abs(swR1 - swR2)) Then
            'ChkLenがR1-R2より短い場合
            Return (New List(Of Point2D))
        End If
        ' External tangency: the point lies r1 along the line from Pos1 toward Pos2. Example:
        ' centres (0,0) and (5,0) with radii 2 and 3 give (2,0). Arc angle limits are tested
        ' inline here rather than with CheckEntOn.
        If HoboEq(ChkData, (swR1 + swR2)) Then
            '2つの弧が外部で接するので交点は1つ
            If NotSrcTan = True Then Return (New List(Of Point2D))
            Dim WkTani As Double = (swR1 / ChkData)
            Dim WkAdd1 As Double = ((Pos2.X - Pos1.X) * WkTani)
            Dim WkAdd2 As Double = ((Pos2.Y - Pos1.Y) * WkTani)
            Dim WkPos As Point2D = Pos1.ShiftPnt(WkAdd1, WkAdd2)
            If UCase(VarArc.EntType) = "ARC" Then
                Dim WkAng As Double = GetAng(WkPos.X - Pos1.X, WkPos.Y - Pos1.Y)
                ' When StartAngle < EndAngle the point must lie between them. Otherwise the arc
                ' wraps through angle 0 and rejects only points strictly between EndAngle and
                ' StartAngle. Example: with StartAngle 5.5 and EndAngle 0.5, an angle of 0.2 is
                ' kept.
                If VarArc.StartAngle < VarArc.EndAngle Then
                    If WkAng < VarArc.StartAngle Or VarArc.EndAngle < WkAng Then Return (New List(Of Point2D))
                Else
                    If VarArc.EndAngle < WkAng And WkAng < VarArc.StartAngle Then Return (New List(Of Point2D))
                End If
            End If
            If UCase(TgtArc.EntType) = "ARC" Then
                Dim WkAng As Double = GetAng(WkPos.X - Pos2.X, WkPos.Y - Pos2.Y)
                If TgtArc.StartAngle < TgtArc.EndAngle Then
                    If WkAng < TgtArc.StartAngle Or TgtArc.EndAngle < WkAng Then Return (New List(Of Point2D))
                Else
                    If TgtArc.EndAngle < WkAng And WkAng < TgtArc.StartAngle Then Return (New List(Of Point2D))
                End If
            End If
            WkPos.Tag = "接点 " & EntInf
            WkPos.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            SouCnt.Add(WkPos)
            Return SouCnt
        ElseIf HoboEq(ChkData, (swR1 - swR2)) Then
            '2つの弧が内部で接するので交点は1つ
            If NotSrcTan = True Then Return (New List(Of Point2D))
            Dim WkTani As Double = (swR1 / ChkData)
            Dim WkAdd1 As Double = ((Pos2.X - Pos1.X) * WkTani)
            Dim WkAdd2 As Double = ((Pos2.Y - Pos1.Y) * WkTani)
            Dim WkPos As Point2D = Pos1.ShiftPnt(WkAdd1, WkAdd2)
            If CheckEntOn(VarArc, WkPos) = False Then Return (New List(Of Point2D))
            If CheckEntOn(TgtArc, WkPos) = False Then Return (New List(Of Point2D))
            WkPos.Tag = "接点 " & EntInf
            WkPos.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            SouCnt.Add(WkPos)
            Return SouCnt
        ElseIf HoboEq(ChkData, (swR2 - swR1)) Then
            '2つの弧が内部で接するので交点は1つ
            If NotSrcTan = True Then Return (New List(Of Point2D))
            Dim WkTani As Double = (swR2 / ChkData)
            Dim WkAdd1 As Double = ((Pos1.X - Pos2.X) * WkTani)
            Dim WkAdd2 As Double = ((Pos1.Y - Pos2.Y) * WkTani)
            Dim WkPos As Point2D = Pos2.ShiftPnt(WkAdd1, WkAdd2)
            If CheckEntOn(VarArc, WkPos) = False Then Return (New List(Of Point2D))
            If CheckEntOn(TgtArc, WkPos) = False Then Return (New List(Of Point2D))
            WkPos.Tag = "接点 " & EntInf
            WkPos.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            SouCnt.Add(WkPos)
            Return SouCnt
        End If
        '2つの円の半径をそれぞれr1、r2とする
        'cos A= (b^2+c^2-a^2) / 2bc
        Dim CosA As Double = (((ChkData ^ 2) + (swR1 ^ 2) - (swR2 ^ 2)) / (2 * ChkData * swR1))
        Dim mX As Double = (swR1 * CosA)
        Dim mY As Double = (((swR1 ^ 2) - (mX ^ 2)) ^ 0.5)
        Dim SpinAng As Double = GetAng(Pos2.X - Pos1.X, Pos2.Y - Pos1.Y)
        '交点の仮座標を作成する
        Dim SrcPos1 As Point2D
        SrcPos1 = New Point2D
        SrcPos1.X = mX
        SrcPos1.Y = mY
        '仮座標の角度分だけスピンさせる
        SrcPos1 = SpinXY(SrcPos1, SpinAng)
        '第一の円の中心に合わせて座標をシフトする
        SrcPos1 = SrcPos1.ShiftPnt(Pos1.X, Pos1.Y)
        SrcPos1.Tag = "交点 " & EntInf
        SrcPos1.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
        SouCnt.Add(SrcPos1)
        Dim SrcPos2 As Point2D
        SrcPos2 = New Point2D
        SrcPos2.X = mX
        SrcPos2.Y = (-mY)
        SrcPos2 = SpinXY(SrcPos2, SpinAng)
        SrcPos2 = SrcPos2.ShiftPnt(Pos1.X, Pos1.Y)
        SrcPos2.Tag = "交点 " & EntInf
        SrcPos2.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
        SouCnt.Add(SrcPos2)
        Dim WkCnt As New List(Of Point2D)
        For Each VarPos As Point2D In SouCnt
            If CheckEntOn(VarArc, VarPos) = False Then Continue For
            If CheckEntOn(TgtArc, VarPos) = False Then Continue For
            WkCnt.Add(VarPos)
        Next
        Return WkCnt
    End Function
    ''' <summary>
    ''' Numbers within ErrRng of each other count as equal. This is the bound that IsOnPoint applies
    ''' to distances.
    ''' </summary>
    Private Function HoboEq(ByVal Var1 As Double, ByVal Var2 As Double) As Boolean
        '値が同一かを確認する
        If Math.Abs(Var1 - Var2) <= ErrRng Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the slope a and intercept b of y = a·x + b through the two points. Example: (1,1)
    ''' and (3,5) give a 2 and b −1. Callers must keep vertical lines away from this method, since
    ''' DeltaX is the divisor.
    ''' </summary>
    Private Function GetAB(ByVal PosS As Point2D, ByVal PosE As Point2D) As Double()
        Dim DeltaX As Double = (PosE.X - PosS.X)
        Dim A As Double = ((PosE.Y - PosS.Y) / DeltaX)
        Dim B As Double = PosS.Y - (A * PosS.X)
        Return {A, B}
    End Function
#End Region

End Class
