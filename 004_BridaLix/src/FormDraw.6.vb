' Geometry helpers for the drawing form: they build arc and circle entities from points, shift
' entities by an offset, test whether a point lies on a line, arc or circle within the tolerance
' ErrRng, and compute crossing and tangent points between lines, arcs and circles. The crossing
' routines first solve the unbounded geometry, then keep only candidates that lie on both
' entities, tagging each point with its kind and the two entities' layers joined by a tab.
' Selection helpers filter the form's PictEnt list by the layers named in EnhLayer, and chaining
' helpers find entities whose end points touch a given point. Point-list helpers drop duplicates
' and matches using the same ErrRng distance.
Partial Public Class FormDraw
    Inherits Form
#Region "旧機能"
#Region "I,J,Kのカーソルを展開"
    ''' <summary>
    ''' Builds an arc from start and end points plus the offset from the start to the center. The
    ''' radius is the center-to-start distance; EndAngle is the direction from the center to
    ''' PntStart and StartAngle the direction to PntEnd, so the stored range runs from the end point
    ''' round to the start point. Pos holds the center first, then copies of start and end, which is
    ''' the order CheckEntOn reads. Start (0,0) with offsets 10,0 gives center (10,0) and radius 10.
    ''' </summary>
    Private Function CreateArc(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal C_diffH As Double, ByVal C_DiffV As Double) As EntDraw
        Dim CirPnt As Point2D = PntStart.ShiftPnt(C_diffH, C_DiffV) '中心点
        CirPnt.Tag = "中心"
        Return New EntDraw With {.EntType = "ARC", .Radius = CirPnt.Distance(PntStart), .EndAngle = GetAng(-C_diffH, -C_DiffV), .StartAngle = GetAng(PntEnd.X - CirPnt.X, PntEnd.Y - CirPnt.Y), .Pos = New List(Of Point2D) From {CirPnt, PntStart.Clone, PntEnd.Clone}}
    End Function
#End Region
#Region "沢山文字列を動かす"
    ''' <summary>
    ''' Returns clones of every entity with each position shifted by DiffX, DiffY; a fresh point
    ''' list is assigned to each clone rather than editing E1.Pos. An entity with points (1,1) and
    ''' (2,3) shifted by 5,0 comes back with (6,1) and (7,3).
    ''' </summary>
    Private Function DiffEntList(ByVal VarList As List(Of EntDraw), ByVal DiffX As Double, ByVal DiffY As Double) As List(Of EntDraw)
        Dim RtnEnt As New List(Of EntDraw)
        For Each E1 As EntDraw In VarList
            '座標XY
            Dim RtnPos As New List(Of Point2D)
            For Each TgtXY As Point2D In E1.Pos
                RtnPos.Add(TgtXY.ShiftPnt(DiffX, DiffY))
            Next
            Dim RtnBox As EntDraw = E1.Clone '文字枠
            RtnBox.Pos = RtnPos
            '追加
            RtnEnt.Add(RtnBox)
        Next
        Return RtnEnt
    End Function
#End Region
#Region "交点計算"
    '360度＝2π
    '角度をラジアンに
    Private Shared Function ToRadian(ByVal Degrees As Double) As Double
        ' 90 degrees gives π/2; ToDegree below is the inverse.
        Return Math.PI / 180 * Degrees
    End Function
#Region "2点を通る直線"
    '角度をラジアンから
    Private Shared Function ToDegree(ByVal Radian As Double) As Double
        Return 180 / Math.PI * Radian
    End Function
    ''' <summary>
    ''' True when the two values differ by no more than ErrRng, boundary included; the on-entity and
    ''' crossing tests in this class share this tolerance.
    ''' </summary>
    Private Function HoboEq(ByVal Var1 As Double, ByVal Var2 As Double) As Boolean
        Return Math.Abs(Var1 - Var2) <= ErrRng
    End Function
#End Region
#Region "物体上チェック"
    '指定座標（Tgt)が図形上ならTrue
    Private Function CheckEntOn(ByVal VarEnt As EntDraw, ByVal Tgt As Point2D) As Boolean
        Dim ChkRes As Boolean = True
        ' Any entity type other than LINE, ARC or CIRCLE falls through with ChkRes still True, so
        ' it counts as containing every point.
        Select Case UCase(VarEnt.EntType)
            Case "LINE"
                Dim FstXY As Point2D = VarEnt.PosStart
                Dim SndXY As Point2D = VarEnt.PosEnd
                ' A point is on the segment when its distances to both ends add up to the segment
                ' length. Ends (0,0) and (10,0) with Tgt (5,0) give 5 + 5 - 10 = 0; Tgt (5,1)
                ' gives about 0.198, so it is rejected unless ErrRng is larger. The accepted
                ' region is a thin ellipse around the segment, allowing more sideways offset near
                ' the middle than near the ends.
                If Math.Abs(FstXY.Distance(Tgt) + SndXY.Distance(Tgt) - FstXY.Distance(SndXY)) > ErrRng Then ChkRes = False
            Case "ARC"
                ' EA is the direction from the arc center in Pos(0) to Tgt; the end points are
                ' accepted first so rounding at the angle limits cannot reject them.
                Dim EA As Double = GetAng(Tgt.X - VarEnt.Pos(0).X, Tgt.Y - VarEnt.Pos(0).Y)
                If Tgt.Distance(VarEnt.PosStart) <= ErrRng Then Return True '始点
                If Tgt.Distance(VarEnt.PosEnd) <= ErrRng Then Return True '終点
                ' When the normalised start angle is below the end angle the range is one plain
                ' interval and EA must lie inside it; otherwise the arc crosses angle zero and
                ' only angles strictly between end and start are outside. The radius check runs
                ' only after the angle test passes.
                If AngMod(VarEnt.StartAngle) < AngMod(VarEnt.EndAngle) Then
                    If EA < AngMod(VarEnt.StartAngle) Or EA > AngMod(VarEnt.EndAngle) Then ChkRes = False
                Else
                    If EA > AngMod(VarEnt.EndAngle) And EA < AngMod(VarEnt.StartAngle) Then ChkRes = False
                End If
                If ChkRes Then
                    If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > ErrRng Then ChkRes = False
                End If
            Case "CIRCLE"
                ' A full circle has no angle limits, so only the distance from the center has to
                ' match the radius.
                If Math.Abs(VarEnt.Pos(0).Distance(Tgt) - VarEnt.Radius) > ErrRng Then ChkRes = False
        End Select
        Return ChkRes
    End Function
    'any点でも一つでもオン
    Private Function CheckEntListOn(ByVal VarList As List(Of EntDraw), ByVal pnt As Point2D) As Boolean
        ' Stops at the first entity that contains the point; an empty list gives False.
        For Each VarEnt As EntDraw In VarList
            If CheckEntOn(VarEnt, pnt) Then Return True '点に接する
        Next
        Return False
    End Function
    ''' <summary>
    ''' Inside or on the circle, with ErrRng added to the radius so points just outside the edge
    ''' still count.
    ''' </summary>
    Private Function CheckInCircle(ByVal VarCircle As EntDraw, ByVal PntChk As Point2D) As Boolean
        Dim CircleRadius As Double = VarCircle.Radius
        '円上か円内
        Return VarCircle.Pos(0).Distance(PntChk) <= CircleRadius + ErrRng
    End Function
#End Region
#Region "線線交差計算"
    '線線交差
    Private Function LineLineCross(ByVal CrtLine As EntDraw, ByVal TgtLine As EntDraw) As List(Of Point2D)
        ' Taking the direction angle Mod π makes a line drawn A to B and one drawn B to A compare
        ' as the same direction.
        Dim CrtAng As Double = GetAng(CrtLine.DeltaX, CrtLine.DeltaY) Mod Math.PI
        ' Both angles are scaled by 1000000 before HoboEq, so directions count as parallel when
        ' they differ by at most ErrRng/1000000; parallel lines, overlapping collinear ones
        ' included, return Nothing.
        Dim TgtAng As Double = GetAng(TgtLine.DeltaX, TgtLine.DeltaY) Mod Math.PI
        '傾き一緒なら並行
        If HoboEq(CrtAng * 1000000, TgtAng * 1000000) Then Return Nothing '誤差１ミクロン以下
        Dim RtnXY As New Point2D
        Dim D As Double() = {CrtLine.DeltaX, CrtLine.DeltaY, TgtLine.DeltaX, TgtLine.DeltaY}
        ' D holds Crt DX, Crt DY, Tgt DX, Tgt DY. A zero DX is a vertical line, which has no
        ' slope form, so those cases take the shared X directly.
        If ChkZero(D(0)) And ChkZero(D(3)) Then
            'Aが垂直、Bが水平
            RtnXY.X = CrtLine.Pos(0).X : RtnXY.Y = TgtLine.Pos(0).Y
        ElseIf ChkZero(D(0)) And Not ChkZero(D(3)) Then
            'Aが垂直、Bがどっか
            RtnXY.X = CrtLine.Pos(0).X
            ' GetAB gives slope and intercept as used here, Y = AB(0)*X + AB(1), so the vertical
            ' line's X is put into the other line's equation.
            Dim ABTgt As Double() = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            RtnXY.Y = ABTgt(0) * RtnXY.X + ABTgt(1)
        ElseIf ChkZero(D(1)) And ChkZero(D(2)) Then
            'Aが水平、Bが垂直
            RtnXY.X = TgtLine.Pos(0).X : RtnXY.Y = CrtLine.Pos(0).Y
        ElseIf ChkZero(D(1)) And Not ChkZero(D(2)) Then
            'Aが水平、Bはどっか
            RtnXY.Y = CrtLine.Pos(0).Y
            Dim ABTgt As Double() = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            ' Parallel pairs have already returned, so the other line is not horizontal here and
            ' its slope is non-zero for the division.
            RtnXY.X = (RtnXY.Y - ABTgt(1)) / ABTgt(0)
        ElseIf ChkZero(D(2)) Then
            'Aがどこか、Bが垂直
            RtnXY.X = TgtLine.Pos(0).X
            Dim ABCur As Double() = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            RtnXY.Y = ABCur(0) * RtnXY.X + ABCur(1)
        ElseIf ChkZero(D(3)) Then
            'Aがどこか、Bが水平
            RtnXY.Y = TgtLine.Pos(0).Y
            Dim ABCur As Double() = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            RtnXY.X = (RtnXY.Y - ABCur(1)) / ABCur(0)
        Else
            'どっちも斜め
            Dim ABCur As Double() = GetAB(CrtLine.PosStart, CrtLine.PosEnd)
            Dim ACur As Double = ABCur(0) : Dim BCur As Double = ABCur(1)
            Dim ABTgt As Double() = GetAB(TgtLine.PosStart, TgtLine.PosEnd)
            Dim ATgt As Double = ABTgt(0) : Dim BTgt As Double = ABTgt(1)
            '位置計算
            RtnXY.X = (BCur - BTgt) / (ATgt - ACur)
            RtnXY.Y = ACur * RtnXY.X + BCur
        End If
        '直線上に交点があるか否か
        If Not CheckEntOn(CrtLine, RtnXY) Then Return Nothing '交差点がCrtLine上でなくてもあっち（分かってもしょうがないけど)
        If Not CheckEntOn(TgtLine, RtnXY) Then Return Nothing
        RtnXY.Tag = "交点 線/線"
        ' Layer records both source layers separated by a tab, CrtLine's first.
        RtnXY.Layer = Join({CrtLine.Layer, TgtLine.Layer}, vbTab)
        Return New List(Of Point2D) From {RtnXY}
    End Function
#End Region
#Region "線弧交差計算"
    '線弧交差
    Private Function LineArcCross(ByVal VarLine As EntDraw, ByVal TgtArc As EntDraw, Optional NotSrcTan As Boolean = False) As List(Of Point2D)
        '直角の頂点座標を計算
        Dim DX As Double = VarLine.DeltaX : Dim DY As Double = VarLine.DeltaY
        ' A zero-length line has no direction, so no perpendicular can be built.
        If DX = 0 And DY = 0 Then Return Nothing
        Dim RtnXY As New Point2D : Dim DstMid As Double = -1 : Dim DstDiff As Double
        ' RtnXY becomes the foot of the perpendicular from the arc center to the unbounded line,
        ' and its distance from the center decides between miss, tangent and two crossings; the
        ' three branches find that foot for vertical, horizontal and sloped lines.
        If ChkZero(DX) Then
            '垂直線
            RtnXY.X = VarLine.Pos(0).X : RtnXY.Y = TgtArc.Pos(0).Y
        ElseIf ChkZero(DY) Then
            '水平線
            RtnXY.Y = VarLine.Pos(0).Y : RtnXY.X = TgtArc.Pos(0).X
        Else
            '直角と斜め
            Dim AB As Double() = GetAB(VarLine.PosStart, VarLine.PosEnd)
            ' The perpendicular has slope -1/a and passes through the center, which fixes its
            ' intercept; intersecting it with the line gives the foot. Line y = x with center
            ' (0,2) gives perpendicular y = -x + 2 and foot (1,1).
            Dim ABArc As Double() = {-1 / AB(0), 0}
            ABArc(1) = TgtArc.Pos(0).Y - ABArc(0) * TgtArc.Pos(0).X
            '交点計算
            RtnXY.X = (AB(1) - ABArc(1)) / (ABArc(0) - AB(0))
            RtnXY.Y = AB(0) * RtnXY.X + AB(1)
        End If
        '弧中心からの距離計算
        DstMid = TgtArc.Pos(0).Distance(RtnXY)
        DstDiff = Math.Abs(DstMid - TgtArc.Radius) '円との差
        ' A foot farther from the center than the radius plus tolerance means the line misses the
        ' circle.
        If DstDiff > ErrRng AndAlso TgtArc.Radius < DstMid Then Return Nothing
        '円に交わる・接する
        If DstDiff <= ErrRng Then
            '接点
            If NotSrcTan Then '接点いらない
                Return Nothing
            End If
            ' A line touching within tolerance yields one tangent point, the foot itself, kept
            ' only if it lies on the segment and on the arc; NotSrcTan just above discards it
            ' instead.
            If Not CheckEntOn(VarLine, RtnXY) Then Return Nothing
            If Not CheckEntOn(TgtArc, RtnXY) Then Return Nothing
            RtnXY.Tag = "接点 線/弧"
            ' Circles get a different tag from arcs so callers can tell the pairings apart.
            If TgtArc.EntType = "CIRCLE" Then RtnXY.Tag = "接点 線/環"
            RtnXY.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            Return New List(Of Point2D) From {RtnXY}
        End If
        ' The line passes through the center, so the crossings are the center plus and minus the
        ' direction scaled to the radius. DX 3, DY 4 and radius 10 give Rate 2 and offsets of plus
        ' and minus (6,8).
        If DstMid <= ErrRng Then
            '中心点
            Dim LineLen As Double = (DX ^ 2 + DY ^ 2) ^ 0.5 '三平方の定理原点が円の中心⇒Aが直角頂点（相似から)
            '相似0.5=x:ARC.R/Aの相似形
            Dim Rate As Double = TgtArc.Radius / LineLen
            Dim RtnList As New List(Of Point2D)
            Dim CrossXY1 As New Point2D
            CrossXY1.X = TgtArc.Pos(0).X + DX * Rate : CrossXY1.Y = TgtArc.Pos(0).Y + DY * Rate
            CrossXY1.Tag = "交点 線/弧" : If TgtArc.EntType = "CIRCLE" Then CrossXY1.Tag = "交点 線/環"
            CrossXY1.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(CrossXY1)
            Dim CrossXY2 As New Point2D
            CrossXY2.X = TgtArc.Pos(0).X - DX * Rate : CrossXY2.Y = TgtArc.Pos(0).Y - DY * Rate
            CrossXY2.Tag = "交点 線/弧" : If TgtArc.EntType = "CIRCLE" Then CrossXY2.Tag = "交点 線/環"
            CrossXY2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(CrossXY2)
            '円線上を検討
            Dim RtnPos As New List(Of Point2D)
            For Each TgtXY As Point2D In RtnList
                ' Each crossing is kept only if it lies on the segment and on the arc; a CIRCLE
                ' passes CheckEntOn at any angle.
                If CheckEntOn(VarLine, TgtXY) AndAlso CheckEntOn(TgtArc, TgtXY) Then RtnPos.Add(TgtXY)
            Next
            If RtnPos.Count = 0 Then
                Return Nothing '交点なし
            End If
            Return RtnPos '交点リスト
        End If
        If DstMid < TgtArc.Radius Then
            Dim RtnList As New List(Of Point2D) '戻り値XYリスト
            ' Half the chord length by Pythagoras: radius 5 and DstMid 3 give HalfChord 4.
            Dim HalfChord As Double = (TgtArc.Radius ^ 2 - DstMid ^ 2) ^ 0.5
            Dim ArcMid As Point2D = TgtArc.Pos(0) '弧中心
            '原点の角度を求める→MidXYの角度が原点の角度+直角原点と中心角同じ
            Dim CnsAng As Double = GetAng(RtnXY.X - ArcMid.X, RtnXY.Y - ArcMid.Y) '原点→中心角
            'XYのCnsAng回転
            'X座標は直角頂点と一緒:DstMid
            'Y座標はsqrt(円半径^2-MidReturn^2)(円中心から)
            Dim CrossXY1 As New Point2D
            ' The crossings are built in a frame whose X axis points from the center toward the
            ' foot, as (DstMid, HalfChord) and (DstMid, -HalfChord), then rotated by CnsAng with
            ' SpinXY and shifted by the center. With radius 5, DstMid 3 and the foot straight
            ' along +X they land at center + (3,4) and center + (3,-4).
            CrossXY1.X = DstMid : CrossXY1.Y = HalfChord
            CrossXY1 = SpinXY(CrossXY1, CnsAng)
            CrossXY1 = CrossXY1.ShiftPnt(ArcMid.X, ArcMid.Y)
            CrossXY1.Tag = "交点 線/弧" : If TgtArc.EntType = "CIRCLE" Then CrossXY1.Tag = "交点 線/環"
            CrossXY1.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(CrossXY1)
            '円中心からみたCNSXY(1)は第一から二象限点対照のマイナス(順時計回りになる）
            Dim CrossXY2 As New Point2D
            CrossXY2.X = DstMid : CrossXY2.Y = -1 * HalfChord
            CrossXY2 = SpinXY(CrossXY2, CnsAng)
            CrossXY2 = CrossXY2.ShiftPnt(ArcMid.X, ArcMid.Y)
            CrossXY2.Tag = "交点 線/弧" : If TgtArc.EntType = "CIRCLE" Then CrossXY2.Tag = "交点 線/環"
            CrossXY2.Layer = Join({VarLine.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(CrossXY2)
            '円線上を検討→線上があるかチェック
            Dim RtnPos As New List(Of Point2D)
            For Each TgtXY As Point2D In RtnList
                If CheckEntOn(VarLine, TgtXY) Then '線上
                    ' Both points must lie on the segment; an ARC also needs the angle check, and
                    ' an entity of any other type adds nothing.
                    Select Case UCase(TgtArc.EntType)
                        Case "CIRCLE"
                            RtnPos.Add(TgtXY)
                        Case "ARC"
                            If CheckEntOn(TgtArc, TgtXY) Then
                                RtnPos.Add(TgtXY)
                            End If
                    End Select
                End If
            Next
            If RtnPos.Count = 0 Then
                Return Nothing '交点なし
            End If
            Return RtnPos
        End If
        Return Nothing
    End Function
#End Region
#Region "弧弧交点"
    '弧弧交差、NotSrcTan=trueで原点の接点はいらない
    Private Function ArcArcCross(ByVal VarArc As EntDraw, ByVal TgtArc As EntDraw, Optional NotSrcTan As Boolean = False) As List(Of Point2D)
        Dim PntCur As Point2D = VarArc.Pos(0) : Dim PntTgt As Point2D = TgtArc.Pos(0)
        Dim DstArc As Double = PntCur.Distance(PntTgt)
        Dim RCur As Double = VarArc.Radius : Dim RTgt As Double = TgtArc.Radius
        Dim RtnList As New List(Of Point2D)
        '円弧の数カウント
        Dim CrclCnt As Integer = 0
        ' The tag names one of three pairings from how many of the two inputs are full circles.
        If VarArc.EntType = "CIRCLE" Then CrclCnt += 1
        If TgtArc.EntType = "CIRCLE" Then CrclCnt += 1
        Dim ArcTagM As String = "弧/弧"
        If CrclCnt = 1 Then ArcTagM = "弧/環"
        If CrclCnt = 2 Then ArcTagM = "環/環"
        '中心点距離が零なら同心円
        If DstArc <= ErrRng And HoboEq(RCur, RTgt) Then Return Nothing
        '２円の中心間距離が半径の和より大きい対戦距離+R小R>SUM
        If Not HoboEq(DstArc, RCur + RTgt) And DstArc > RCur + RTgt Then Return Nothing
        '2円が離れすぎて交わらない 中心ー中心<!=ABS（大R-小R)
        If Not HoboEq(DstArc, Math.Abs(RCur - RTgt)) And DstArc < Math.Abs(RCur - RTgt) Then Return Nothing
        '交点が1点のパターン
        If HoboEq(DstArc, RCur + RTgt) Then
            ' Centers one radius-sum apart touch from outside at one point, RCur along the line
            ' from PntCur toward PntTgt. Centers (0,0) and (10,0) with radii 4 and 6 give Rate 0.4
            ' and the point (4,0). Earlier returns have already dropped equal concentric circles,
            ' centers too far apart for contact, and one circle lying wholly inside the other.
            If NotSrcTan Then Return Nothing
            Dim Rate As Double = RCur / DstArc
            Dim DiffH As Double = (PntTgt.X - PntCur.X) * Rate
            Dim DiffV As Double = (PntTgt.Y - PntCur.Y) * Rate
            Dim TgtXY As Point2D = PntCur.ShiftPnt(DiffH, DiffV)
            ' For arcs the angle window is tested here directly, with the same wrap rule as
            ' CheckEntOn but on the raw StartAngle and EndAngle.
            If UCase(VarArc.EntType) = "ARC" Then
                Dim EA As Double = GetAng(TgtXY.X - PntCur.X, TgtXY.Y - PntCur.Y)
                If VarArc.StartAngle < VarArc.EndAngle Then
                    If EA < VarArc.StartAngle Or EA > VarArc.EndAngle Then Return Nothing
                Else
                    If EA > VarArc.EndAngle And EA < VarArc.StartAngle Then Return Nothing
                End If
            End If
            If UCase(TgtArc.EntType) = "ARC" Then
                Dim EA As Double = GetAng(TgtXY.X - PntTgt.X, TgtXY.Y - PntTgt.Y)
                If TgtArc.StartAngle < TgtArc.EndAngle Then
                    If EA < TgtArc.StartAngle Or EA > TgtArc.EndAngle Then Return Nothing
                Else
                    If EA > TgtArc.EndAngle And EA < TgtArc.StartAngle Then Return Nothing
                End If
            End If
            TgtXY.Tag = "接点 " & ArcTagM
            TgtXY.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(TgtXY)
            Return RtnList
        End If
        ' Internal tangency with the current circle larger: the contact lies beyond PntTgt, still
        ' RCur from PntCur. Centers (0,0) and (2,0) with radii 5 and 3 give Rate 2.5 and the point
        ' (5,0).
        If HoboEq(DstArc, RCur - RTgt) Then
            If NotSrcTan Then Return Nothing
            Dim Rate As Double = RCur / DstArc
            Dim DiffH As Double = (PntTgt.X - PntCur.X) * Rate
            Dim DiffV As Double = (PntTgt.Y - PntCur.Y) * Rate
            Dim TgtXY As Point2D = PntCur.ShiftPnt(DiffH, DiffV)
            If Not CheckEntOn(VarArc, TgtXY) Then Return Nothing
            If Not CheckEntOn(TgtArc, TgtXY) Then Return Nothing
            TgtXY.Tag = "接点 " & ArcTagM
            TgtXY.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(TgtXY)
            Return RtnList
        End If
        ' Mirror case with the target circle larger, measured from PntTgt toward and past PntCur.
        If HoboEq(DstArc, RTgt - RCur) Then
            If NotSrcTan Then Return Nothing
            Dim Rate As Double = RTgt / DstArc
            Dim DiffH As Double = (PntCur.X - PntTgt.X) * Rate
            Dim DiffV As Double = (PntCur.Y - PntTgt.Y) * Rate
            Dim TgtXY As Point2D = PntTgt.ShiftPnt(DiffH, DiffV)
            If Not CheckEntOn(VarArc, TgtXY) Then Return Nothing
            If Not CheckEntOn(TgtArc, TgtXY) Then Return Nothing
            TgtXY.Tag = "接点 " & ArcTagM
            TgtXY.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
            RtnList.Add(TgtXY)
            Return RtnList
        End If
        '2つの円の交点（余弦定理）
        Dim Csnθ As Double = (DstArc ^ 2 + RCur ^ 2 - RTgt ^ 2) / (2 * DstArc * RCur)
        '原点から中心点までの距離
        Dim CnsLng As Double = RCur * Csnθ
        '円中心から交点への垂線の長さ
        Dim HalfChord As Double = (RCur ^ 2 - CnsLng ^ 2) ^ 0.5
        '中心間を結ぶ直線の角度
        Dim CnsAng As Double = GetAng(PntTgt.X - PntCur.X, PntTgt.Y - PntCur.Y)
        'RtnXY1
        Dim RtnList2 As New List(Of Point2D)
        ' Law of cosines: CnsLng is how far along the center line the chord lies from PntCur and
        ' HalfChord is half the chord. Centers 10 apart with radii 6 and 8 give cosine (100 + 36 -
        ' 64) / 120 = 0.6, CnsLng 3.6 and HalfChord 4.8, so the points are (3.6, ±4.8) before
        ' rotation by CnsAng and the shift to PntCur.
        Dim CrossXY1 As New Point2D
        CrossXY1.X = CnsLng : CrossXY1.Y = HalfChord
        CrossXY1 = SpinXY(CrossXY1, CnsAng)
        CrossXY1 = CrossXY1.ShiftPnt(PntCur.X, PntCur.Y)
        CrossXY1.Tag = "交点 " & ArcTagM
        CrossXY1.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
        RtnList2.Add(CrossXY1)
        '円中心からみたCNSXY(1)は第一から二象限点対照のマイナス(順時計回りになる）
        Dim CrossXY2 As New Point2D
        CrossXY2.X = CnsLng : CrossXY2.Y = -HalfChord
        CrossXY2 = SpinXY(CrossXY2, CnsAng)
        CrossXY2 = CrossXY2.ShiftPnt(PntCur.X, PntCur.Y)
        CrossXY2.Tag = "交点 " & ArcTagM
        CrossXY2.Layer = Join({VarArc.Layer, TgtArc.Layer}, vbTab)
        RtnList2.Add(CrossXY2)
        '円の各線上に交点があるか否か
        For Each TgtXY As Point2D In RtnList2
            ' Only points lying on both entities are returned; an empty result becomes Nothing
            ' rather than an empty list, as in the other crossing routines.
            If CheckEntOn(VarArc, TgtXY) Then
                If CheckEntOn(TgtArc, TgtXY) Then RtnList.Add(TgtXY)
            End If
        Next
        If RtnList.Count = 0 Then Return Nothing
        Return RtnList
    End Function
#End Region
#End Region
#Region "形状が接してるオブジェクトを返す"
    'マウスがかざしている強調レイヤのオブジェクトを返す
    Private Function GetSnapOnEnt() As List(Of EntDraw)
        ' Collects PictEnt entities on a layer listed in EnhLayer that pass through SnapPnt.
        ' Circles are skipped, and so is any entity whose start and end lie within ErrRng of each
        ' other; the originals are returned, not clones.
        Dim PntSrc As Point2D = SnapPnt.Clone
        Dim RtnEnt As New List(Of EntDraw)
        For Each VarEntDraw As EntDraw In PictEnt
            If EnhLayer.IndexOf(VarEntDraw.Layer) <> -1 Then
                If CheckEntOn(VarEntDraw, PntSrc) Then '物体上
                    If VarEntDraw.EntType <> "CIRCLE" Then '円以外
                        '点の場合は除外
                        Dim CurXY As Point2D = VarEntDraw.PosStart
                        If CurXY.Distance(VarEntDraw.PosEnd) > ErrRng Then
                            RtnEnt.Add(VarEntDraw)
                        End If
                    End If
                End If
            End If
        Next
        Return RtnEnt
    End Function
    '端点に接してるオブジェクトを返す
    Private Function GetOnEdgeEnt(ByVal VarXY As Point2D, ByVal VarEntList As List(Of EntDraw)) As List(Of EntDraw)
        Dim RtnEntDraw As New List(Of EntDraw)
        For Each TgtEntDraw As EntDraw In VarEntList
            ' An entity is included when either end point lies within ErrRng of VarXY; matching at
            ' both ends still adds it once.
            If VarXY.Distance(TgtEntDraw.PosStart) <= ErrRng Or VarXY.Distance(TgtEntDraw.PosEnd) <= ErrRng Then
                RtnEntDraw.Add(TgtEntDraw)
            End If
        Next
        Return RtnEntDraw
    End Function
    'XYの上にある図形を返す
    Private Function GetPosOnEnt(ByVal VarList As List(Of EntDraw), ByVal Src As Point2D) As List(Of EntDraw)
        Dim RtnList As New List(Of EntDraw)
        For Each VarEntDraw As EntDraw In VarList
            ' Returns clones, so the caller can edit them without touching the entries in VarList.
            If CheckEntOn(VarEntDraw, Src) Then RtnList.Add(VarEntDraw.Clone)
        Next
        Return RtnList
    End Function
    '選択中の図形の端点のうちPosに近い方に接する、残りリストの図形を返す
    Private Function GetNextEnt(ByVal VarList As List(Of EntDraw), ByVal CrtEnt As EntDraw, ByVal Pos As Point2D) As List(Of EntDraw)
        '現在の位置からPosに近い座標を弾く
        Dim NextEntNd As Point2D = CrtEnt.PosStart
        ' The end of CrtEnt nearer Pos becomes the join point, with the start kept on a tie;
        ' entities touching it are then collected, which lets a caller walk along connected
        ' outlines.
        If CrtEnt.PosEnd.Distance(Pos) < CrtEnt.PosStart.Distance(Pos) Then NextEntNd = CrtEnt.PosEnd
        '対象外を除く
        Dim RtnList As List(Of EntDraw) = VarList.ToArray.ToList
        If RtnList.IndexOf(CrtEnt) <> -1 Then RtnList.Remove(CrtEnt)
        '端点で
        Return GetOnEdgeEnt(NextEntNd, RtnList)
    End Function
#End Region
#Region "円を作成"
    '中心点と半径を入力して円を作成する
    Private Function CreateCircle(ByVal PosCenter As Point2D, ByVal VarRadius As Double) As EntDraw
        Dim RtnEntDraw As New EntDraw
        ' Only the center goes into Pos and no layer is set; CheckEntOn and the crossing routines
        ' read the center from Pos(0).
        RtnEntDraw.EntType = "CIRCLE"
        RtnEntDraw.Pos = New List(Of Point2D)
        RtnEntDraw.Pos.Add(PosCenter) '座標
        RtnEntDraw.Radius = VarRadius '半径
        Return RtnEntDraw
    End Function
#End Region
#Region "図形の指定点上と指定点の交差判定"
    Private Function ChkOnXY(ByVal VarXY1 As Point2D, ByVal VarXY2 As Point2D) As Boolean
        If VarXY1.Distance(VarXY2) <= ErrRng Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' True if any point in VarList lies within ErrRng of ChkXY; an empty list gives False.
    ''' </summary>
    Private Function ChkExistListXY(ByVal ChkXY As Point2D, ByVal VarList As List(Of Point2D)) As Boolean
        For Each TgtXY As Point2D In VarList
            If ChkXY.Distance(TgtXY) <= ErrRng Then Return True '点に接する
        Next
        Return False
    End Function
    '座標リストの最後の座標をクローンで返す
    Private Function GetAftXY(ByVal VarListXY As List(Of Point2D)) As Point2D
        ' An empty list throws here.
        Return VarListXY(VarListXY.Count - 1)
    End Function
#End Region
#Region "強調する図形を抽出する"
    '強調する図形のリストを返す
    Private Function EnhanceEnt() As List(Of EntDraw)
        Dim RtnList As New List(Of EntDraw)
        For Each E As EntDraw In PictEnt
            ' Clones each entity on an emphasised layer; E_LayerEnt below selects the same
            ' entities but returns the originals.
            If EnhLayer.IndexOf(E.Layer) <> -1 Then RtnList.Add(E.Clone)
        Next
        Return RtnList
    End Function
    '強調する線、弧のリストを返す
    Private Function EnhanceLineArc() As List(Of EntDraw)
        Dim RtnList As New List(Of EntDraw)
        For Each E As EntDraw In PictEnt
            ' Type names are compared case-sensitively here, unlike CheckEntOn, which applies
            ' UCase.
            If EnhLayer.IndexOf(E.Layer) <> -1 AndAlso
                (E.EntType = "LINE" Or E.EntType = "ARC") Then RtnList.Add(E)
        Next
        Return RtnList
    End Function
    '線、弧オブジェクトを返す
    Private Function GetLineArc(ByVal VarList As List(Of EntDraw)) As List(Of EntDraw)
        Dim RtnList As New List(Of EntDraw)
        For Each E As EntDraw In VarList
            If E.EntType = "LINE" Or E.EntType = "ARC" Then RtnList.Add(E)
        Next
        Return RtnList
    End Function
    '強調レイヤの図形を返す
    Private Function E_LayerEnt() As List(Of EntDraw)
        Dim RtnEnt As New List(Of EntDraw)
        For Each E As EntDraw In PictEnt
            If EnhLayer.IndexOf(E.Layer) <> -1 Then RtnEnt.Add(E)
        Next
        Return RtnEnt
    End Function
#End Region
#Region "EntListを対象スペースに移動する製作用"
#Region "対象位置と書く座標が一致すれば切り出す"
    '座標リストcleanup
    Private Sub RefCleanListXY(ByRef VarList As List(Of Point2D))
        '座標全て
        Dim AllXY As New List(Of Point2D)
        '一致しなければ追加
        For Each TgtXY As Point2D In VarList
            ' Keeps the first of any points lying within ErrRng of one already kept, so order
            ' matters: for A, then B near A, then C the result is A, C. The caller's variable is
            ' replaced with the new list through ByRef.
            If Not ChkExistListXY(TgtXY, AllXY) Then AllXY.Add(TgtXY)
        Next
        '戻り
        VarList = AllXY
    End Sub
    '座標リストから一致した座標を削除
    Private Sub RefRemoveListXY(ByRef VarList As List(Of Point2D), ByVal TgtXY As Point2D)
        ' Loops over an array snapshot because removing items from VarList while enumerating it
        ' with For Each would throw; every point within ErrRng of TgtXY is removed.
        Dim SrcList As Point2D() = VarList.ToArray
        For Each CrtXY As Point2D In SrcList
            If ChkOnXY(TgtXY, CrtXY) Then VarList.Remove(CrtXY)
        Next
    End Sub
#End Region
#Region "図形を移動"
    '図形の座標を移動
    Private Sub RefEntMove(ByRef VarEnt As EntDraw, ByVal DiffX As Double, ByVal DiffY As Double)
        ' Adds DiffX and DiffY to each point of the entity and assigns the adjusted points back to
        ' Pos as a new list.
        Dim SrcList As Point2D() = VarEnt.Pos.ToArray
        For X As Integer = 0 To UBound(SrcList)
            SrcList(X).X += DiffX
            SrcList(X).Y += DiffY
        Next
        VarEnt.Pos = SrcList.ToList
    End Sub
    Private Function GetDiffEntList(ByVal VarList As List(Of EntDraw), ByVal DiffX As Double, ByVal DiffY As Double) As List(Of EntDraw)
        '戻り
        Dim SrcList As EntDraw() = VarList.ToArray
        ' Moves each entity through RefEntMove; the array element is passed ByRef, so the moved
        ' entity is what the returned list holds.
        For X As Integer = 0 To UBound(SrcList)
            RefEntMove(SrcList(X), DiffX, DiffY)
        Next
        Return SrcList.ToList
    End Function
#End Region
#Region "位置座標を作成"
    Private Function CreatePosXY(ByVal VarX As Double, ByVal VarY As Double) As Point2D
        Dim RtnXY As New Point2D
        RtnXY.X = VarX : RtnXY.Y = VarY
        Return RtnXY
    End Function
#End Region
#End Region
#End Region
End Class
