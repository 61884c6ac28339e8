' Builds stepped routes from the picked profile entities against a vertical boundary at a
' user-entered X, one section per pitch offset, and passes the merged point and flag lists to
' SetRouteData. SlideRightThrough2nd and SlideRightThrough shift the profile toward smaller X for
' each section and keep the side where X > ThreshX - ErrRng. SlideLeftThrough2 mirrors them,
' shifting toward larger X and keeping X < ThreshX + ErrRng; the menu handler calls it after
' asking two Yes/No questions. Each method prompts for the threshold, retract margin and pitch,
' then clips every shifted entity at the boundary and replaces the stretch beyond it with points
' offset Margin outside. Sections are collected until the shifted profile clears the boundary or
' 301 have been built, then reversed so the largest offset runs first.
Option Explicit On
Option Infer Off
Imports System.Math

Partial Public Class FormDraw
    Inherits Form

    'ワーク寸法指定
    Private Sub SlideRightThrough2nd(ByVal IniCut As Boolean, ByVal FinThrough As Boolean)
        ' PickPnt.Item(0) supplies both the profile start and RetractY, so an empty or missing
        ' pick ends here before any prompt appears.
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        ' The prompt defaults to NcdPosX of the snap point's X, and the line below scales the
        ' entered value by the reciprocal of the first Geom.AxisRngArr entry; for example, an
        ' input of 50 with that entry at 2 gives ThreshX 25.
        Dim ThreshX As Double = Val(NumInput(
                                    Geom.KeyAbsArray()(0) + "軸しきい値を設定してください(ワーク境界面)",
                                    NcdPosX(SnapPnt.X), 1
                                    )
                                )
        ThreshX *= (1.0F / Geom.AxisRngArr()(0))

        ' Margin is how far beyond the boundary the route steps wherever it leaves the kept side;
        ' Val turns non-numeric text into 0, which puts those detour points on the boundary
        ' itself.
        Dim Margin As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))
        ' The boundary is a vertical line at ThreshX spanning the Y extent reported for
        ' EnhanceLineArc(), so any entity passing the boundary within that extent can cross it;
        ' unlike the inside tests below, the line carries no ErrRng tolerance.
        Dim RangeLine As EntDraw = XY_Line(ThreshX, GetMaxY(EnhanceLineArc()), ThreshX, GetMinY(EnhanceLineArc()))
        Dim RetractY As Double = PickPnt.Item(0).Y

        ' Abs lets a negative entry act as its magnitude. A zero or non-numeric entry gives 0 and
        ' leaves without a route, which also keeps the loop from building 301 identical unshifted
        ' sections.
        Dim StepPitch As Single = Math.Abs(Val(NumInput("Input Pitch", "1", 1)))
        If StepPitch = 0 Then Exit Sub

        'オリジナル要素取得
        Dim BaseEnts As List(Of EntDraw) = GetEntFromPickPnt()
        ' Each section has one point list and one flag list, filled in step so that each point's
        ' flag sits at the same index; the merge at the end relies on that pairing.
        Dim BaseEnts_SecArray As New List(Of List(Of Point2D))
        Dim WrkFlgArray_SecArray As New List(Of List(Of String))

        ' SecCount counts the pitch steps already applied: section n shifts the profile by -n *
        ' StepPitch in X, so pitch 1.5 at n = 3 gives -4.5. Y is never shifted.
        Dim SecCount As Integer = 0
        Do
            Dim BaseEnts_DifList As New List(Of Point2D)
            Dim SlideFlgArray As New List(Of String)
            'オリジナル要素座標を変換
            Dim DifPntX As Single = (-(SecCount * StepPitch))
            Dim DifPntY As Single = 0
            ' BasePnt walks the chain. It starts at the shifted pick point and becomes each
            ' entity's other edge afterwards, so every entity is read from the end where the
            ' previous one finished.
            Dim BasePnt As Point2D = PickPnt.Item(0).ShiftPnt(DifPntX, DifPntY)
            'X限界到達の場合の判定用に保持
            Dim BaseStartPntX As Double = PickPnt.Item(0).X + DifPntX
            'オリジナル要素差分の代入
            Dim BaseEnts_Dif As List(Of EntDraw) = DiffEntList(BaseEnts, DifPntX, DifPntY)
            '早抜けフラグ
            Dim FIT As Boolean = True

            '換算開始点
            BaseEnts_DifList.Add(CreatePosXY(ThreshX - Margin, RetractY))
            ' Every section opens at the retract X on RetractY. Flag "0" is the same flag given to
            ' entities with L_Width -1.
            SlideFlgArray.Add("0")
            ' The shifted start point is added only when it lies on the kept side; IniCut decides
            ' whether it is flagged 1 or 0.
            If BasePnt.X > ThreshX - ErrRng Then
                BaseEnts_DifList.Add(BasePnt)
                SlideFlgArray.Add(IIf(IniCut = True, "1", "0"))
            End If
            For Each Ent As EntDraw In BaseEnts_Dif
                ' Crossings of this shifted entity with the boundary line; a Nothing result is
                ' treated as no crossings.
                Dim Crosses As List(Of Point2D) = EntCrossByEnt(Ent, RangeLine, False)
                If Crosses Is Nothing Then Crosses = New List(Of Point2D)
                ' Any crossing in the section leaves FIT False, which blocks the exit test below
                ' unless the flag check after the entity loop sets it back to True.
                If Crosses.Count <> 0 Then FIT = False
                ' The cases below treat Crosses.Item(0) as the crossing reached first when
                ' travelling from BasePnt, so they depend on the order SortArcOnPnt returns with
                ' BasePnt as the reference.
                Crosses = SortArcOnPnt(Ent, Crosses, BasePnt)

                ' WrkFlg is the flag for points reached along this entity: 0 for L_Width -1 and 1
                ' otherwise. Arcs get 2 or 3 plus the radius instead, for example "2,R5" for a
                ' radius-5 arc whose PosEnd is the current BasePnt.
                Dim WrkFlg As String = IIf(Ent.L_Width <> -1, "1", "0")
                If Ent.EntType = "ARC" Then
                    WrkFlg = IIf(ChkOnXY(Ent.PosEnd, BasePnt), "2,R" & Ent.Radius, "3,R" & Ent.Radius)
                End If

                ' Inside means X above ThreshX - ErrRng, so a point within ErrRng to the left of
                ' the boundary still counts as kept. NxtIn_Fin applies the same test to the edge
                ' this entity leads to.
                Dim CurIn_Fin As Boolean = BasePnt.X > ThreshX - ErrRng
                Dim NxtIn_Fin As Boolean = GetOtherEdge(Ent, BasePnt).X > ThreshX - ErrRng
                ' IsLastEnt marks the final entity of BaseEnts_Dif, the one that can take the
                ' FinThrough ending.
                Dim IsLastEnt As Boolean = BaseEnts_Dif.IndexOf(Ent) = BaseEnts_Dif.Count - 1

                '干渉一点
                If Crosses.Count = 1 And CurIn_Fin = True And NxtIn_Fin = False Then
                    '中間スルー
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    ' Leaving with a single crossing: the route follows the entity up to the
                    ' crossing under the entity's own flag.
                    SlideFlgArray.Add(WrkFlg)

                    ' If the last entity leaves the kept side and FinThrough is set, the route
                    ' follows it to its end and rises straight to RetractY at that X, instead of
                    ' retracting at the boundary.
                    If IsLastEnt = True And FinThrough = True Then
                        BaseEnts_DifList.Add(GetOtherEdge(Ent, BasePnt))
                        SlideFlgArray.Add(WrkFlg)
                        BaseEnts_DifList.Add(CreatePosXY(GetAftXY(BaseEnts_DifList).X, RetractY))
                        SlideFlgArray.Add("0")
                    Else
                        ' Without the FinThrough ending, the route steps Margin outside from the
                        ' crossing; a negative L_Width flags that step 0 instead of 1.
                        BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                        SlideFlgArray.Add(IIf(Ent.L_Width >= 0, "1", "0"))
                    End If

                ElseIf Crosses.Count = 1 And CurIn_Fin = False And NxtIn_Fin = True Then
                    'LNネット
                    'ネット開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                    ' Entering with a single crossing: the route arrives from the point Margin
                    ' outside the crossing, flagged 0, then reaches the crossing. Nothing before
                    ' the crossing is added, and the Integer 0 is stored as the text "0".
                    SlideFlgArray.Add(0)
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add(IIf(Ent.L_Width >= 0, "1", "0"))

                ElseIf Crosses.Count = 2 And CurIn_Fin = True Then
                    '中間スルー
                    'アークの場合はここに到着する前にかならず干渉するので、
                    '早引けは行わない

                    '干渉点1
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    ' Two crossings from inside: the entity leaves and comes back. The route
                    ' follows it to the first crossing, moves Margin outside it, runs outside to
                    ' the point Margin outside the second crossing with flag 0, then rejoins at
                    ' the second crossing.
                    SlideFlgArray.Add(WrkFlg)
                    '移動開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add("1")
                    '移動終点
                    BaseEnts_DifList.Add(Crosses.Item(1).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add(0)
                    '干渉点2
                    BaseEnts_DifList.Add(Crosses.Item(1))
                    SlideFlgArray.Add("1")

                ElseIf Crosses.Count = 2 And CurIn_Fin = False Then
                    'LNネット
                    'ネット開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                    ' Two crossings from outside: the route enters at the first crossing from
                    ' Margin outside it and follows the entity inside to the second crossing under
                    ' the entity's flag.
                    SlideFlgArray.Add(0)
                    '干渉点1
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add("1")
                    '干渉点2
                    BaseEnts_DifList.Add(Crosses.Item(1))
                    SlideFlgArray.Add(WrkFlg)

                    ' Only the final entity with FinThrough set runs on to its far edge and then
                    ' rises to RetractY. Any other case leaves from Margin outside the second
                    ' crossing.
                    If IsLastEnt = True And FinThrough = True Then
                        BaseEnts_DifList.Add(GetOtherEdge(Ent, BasePnt))
                        SlideFlgArray.Add(WrkFlg)
                        BaseEnts_DifList.Add(CreatePosXY(GetAftXY(BaseEnts_DifList).X, RetractY))
                        SlideFlgArray.Add("0")
                    Else
                        BaseEnts_DifList.Add(Crosses.Item(1).ShiftPnt(-Margin, 0))
                        SlideFlgArray.Add("1")
                    End If

                End If

                '終点を取得
                BasePnt = GetOtherEdge(Ent, BasePnt)
                ' The far edge is added only when it lies inside; edges outside are covered by the
                ' crossing and margin points added above. With three or more crossings no case
                ' matches, and only this edge test adds points.
                If BasePnt.X > ThreshX - ErrRng Then
                    BaseEnts_DifList.Add(BasePnt)
                    SlideFlgArray.Add(WrkFlg)
                End If

            Next

            ' A section with no feed "1" and no arc code starting with 2 or 3 is treated as having
            ' no crossings, whatever the crossing test found.
            If SlideFlgArray.IndexOf(1) = -1 And SlideFlgArray.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then FIT = True

            ' The loop ends on a section with no crossings whose shifted start lies outside. That
            ' section is not stored, because Exit Do comes before the Add. For example, with
            ' ThreshX 10, start X 15 and pitch 2, sections start at 15, 13, 11 and 9; a
            ' crossing-free section at 9 ends the loop with three sections kept.
            If FIT = True And BaseStartPntX < ThreshX - ErrRng Then
                '抜けた場合
                '終了
                Exit Do
            End If

            ' A section ending off RetractY returns to the retract X at its final Y. If it ends
            ' right of the boundary beyond ErrRng, it first steps left by Margin with flag "1".
            If GetAftXY(BaseEnts_DifList).Y <> RetractY Then
                If GetAftXY(BaseEnts_DifList).X > ThreshX + ErrRng Then
                    '補正オフセットの一つ前
                    BaseEnts_DifList.Add(GetAftXY(BaseEnts_DifList).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add("1")
                End If

                '補正オフセット戻し加工
                BaseEnts_DifList.Add(CreatePosXY(ThreshX - Margin, GetAftXY(BaseEnts_DifList).Y))
                SlideFlgArray.Add("0")
            End If

            'セクション分割
            BaseEnts_SecArray.Add(BaseEnts_DifList)
            ' Sections are stored in build order, smallest offset first.
            WrkFlgArray_SecArray.Add(SlideFlgArray)

            SecCount += 1
            ' SecCount counts from 0, so at most 301 sections are stored even when the profile
            ' never clears the boundary.
            If SecCount > 300 Then
                Exit Do
            End If

        Loop

        'セクション順を反転
        BaseEnts_SecArray.Reverse()
        ' After the reverse, the section with the largest shift comes first and the unshifted
        ' profile comes last; in the example above, the merged route runs the sections that start
        ' at 11, 13 and then 15.
        WrkFlgArray_SecArray.Reverse()
        Dim SortXYList As New List(Of Point2D)
        Dim SortFlgList As New List(Of String)
        ' SortSecList runs parallel to the point and flag lists. It holds the SectionBreak text at
        ' the first point of each section and empty text elsewhere.
        Dim SortSecList As New List(Of String)
        For SecIdx As Integer = 0 To BaseEnts_SecArray.Count - 1
            Dim GroupXY As List(Of Point2D) = BaseEnts_SecArray.Item(SecIdx)
            Dim GroupFlg As List(Of String) = WrkFlgArray_SecArray.Item(SecIdx)
            For IX As Integer = 0 To GroupXY.Count - 1
                ' The first point of a section, the start at ThreshX - Margin on RetractY, is
                ' always kept, even when it repeats the previous section's last point, so every
                ' section break stays marked.
                If IX = 0 Then
                    'セクション初めのポイントは無条件で登録
                    SortXYList.Add(GroupXY.Item(IX))
                    SortFlgList.Add(GroupFlg.Item(IX))
                    SortSecList.Add("(----SectionBreak----)")
                Else
                    ' A later point is skipped when ChkOnXY finds it equal to the point GetAftXY
                    ' gives for the merged list. All three lists skip it together, so their
                    ' indexes stay aligned.
                    If ChkOnXY(GetAftXY(SortXYList), GroupXY.Item(IX)) = True Then
                        'すでに登録済みのポイントを無視
                        Continue For
                    Else
                        'その他は全部登録
                        SortXYList.Add(GroupXY.Item(IX))
                        SortFlgList.Add(GroupFlg.Item(IX))
                        SortSecList.Add("")
                    End If
                End If
            Next
        Next

        ' SetRouteData receives three lists of equal length, one entry per route point.
        SetRouteData(SortXYList, SortFlgList, SortSecList)
    End Sub

    'ワーク寸法指定:コンペンなし
    Private Sub SlideRightThrough(ByVal IniCut As Boolean, ByVal FinThrough As Boolean)
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        ' Here the entered value is divided by the first AxisRngArr entry and then the first
        ' GetOffSet entry is added; for example, input 30 with range entry 3 and offset 2 gives
        ' ThreshX 12. The default text is the first ArraySnapValue entry.
        Dim ThreshX As Double = Val(
                        NumInput("ヨコ軸しきい値を設定してください(ワーク境界面)", ArraySnapValue()(0), 1)
                        ) / Geom.AxisRngArr()(0) _
                        +
                        GetOffSet()(0)
        Dim Margin As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))
        ' The line sits at ThreshX - ErrRng, the same X the inside tests use, so crossings
        ' agree with those tests.
        Dim RangeLine As EntDraw = XY_Line(ThreshX - ErrRng, GetMaxY(EnhanceLineArc()), ThreshX - ErrRng, GetMinY(EnhanceLineArc()))
        Dim RetractY As Double = PickPnt.Item(0).Y

        Dim StepPitch As Single = Math.Abs(Val(NumInput("Input Pitch", "1", 1)))
        ' A zero or non-numeric pitch ends the method before any section is built.
        If StepPitch = 0 Then Exit Sub

        'オリジナル要素取得
        Dim BaseEnts As List(Of EntDraw) = GetEntFromPickPnt()
        Dim BaseEnts_SecArray As New List(Of List(Of Point2D))
        Dim WrkFlgArray_SecArray As New List(Of List(Of String))

        Dim SecCount As Integer = 0
        Do
            Dim BaseEnts_DifList As New List(Of Point2D)
            Dim SlideFlgArray As New List(Of String)
            'オリジナル要素座標を変換
            Dim DifPntX As Single = (-(SecCount * StepPitch))
            Dim DifPntY As Single = 0
            Dim BasePnt As Point2D = PickPnt.Item(0).ShiftPnt(DifPntX, DifPntY)
            'X限界到達の場合の判定用に保持
            Dim BaseStartPntX As Double = PickPnt.Item(0).X + DifPntX
            'オリジナル要素差分の代入
            Dim BaseEnts_Dif As List(Of EntDraw) = DiffEntList(BaseEnts, DifPntX, DifPntY)
            '早抜けフラグ
            Dim FIT As Boolean = True

            '換算開始点
            BaseEnts_DifList.Add(CreatePosXY(ThreshX - Margin, RetractY))
            SlideFlgArray.Add("0")
            If BasePnt.X > ThreshX - ErrRng Then
                BaseEnts_DifList.Add(BasePnt)
                SlideFlgArray.Add(IIf(IniCut = True, "1", "0"))
            End If
            For Each Ent As EntDraw In BaseEnts_Dif
                Dim Crosses As List(Of Point2D) = EntCrossByEnt(Ent, RangeLine, True)
                If Crosses Is Nothing Then Crosses = New List(Of Point2D)
                ' Looping over a ToArray snapshot lets Remove change Crosses without disturbing
                ' the enumeration. Crossings with NaN coordinates, and any that coincide with the
                ' entity's own endpoints, are dropped, so an endpoint lying on the line is handled
                ' by the edge test after the cases instead of as a crossing.
                For Each Cross As Point2D In Crosses.ToArray
                    If Double.IsNaN(Cross.X) Or Double.IsNaN(Cross.Y) Then Crosses.Remove(Cross)
                    If ChkOnXY(Cross, Ent.PosStart) Or ChkOnXY(Cross, Ent.PosEnd) Then Crosses.Remove(Cross)
                Next
                ' Only crossings that survive the filtering keep FIT False.
                If Crosses.Count <> 0 Then FIT = False
                Crosses = SortArcOnPnt(Ent, Crosses, BasePnt)

                Dim WrkFlg As String = IIf(Ent.L_Width <> -1, "1", "0")
                If Ent.EntType = "ARC" Then
                    WrkFlg = IIf(ChkOnXY(Ent.PosEnd, BasePnt), "2,R" & Ent.Radius, "3,R" & Ent.Radius)
                End If

                ' There is no far-edge test here, so a single crossing counts as leaving when
                ' BasePnt is inside and as entering when it is outside.
                Dim CurIn_Fin As Boolean = BasePnt.X > ThreshX - ErrRng
                Dim IsLastEnt As Boolean = BaseEnts_Dif.IndexOf(Ent) = BaseEnts_Dif.Count - 1

                '干渉一点
                If Crosses.Count = 1 And CurIn_Fin = True Then
                    'スルー
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add(WrkFlg)

                    If IsLastEnt = True And FinThrough = True Then
                        BaseEnts_DifList.Add(GetOtherEdge(Ent, BasePnt))
                        SlideFlgArray.Add(WrkFlg)
                        BaseEnts_DifList.Add(CreatePosXY(GetAftXY(BaseEnts_DifList).X, RetractY))
                        SlideFlgArray.Add("0")
                    Else
                        BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                        ' Here the Margin step after the crossing is always flagged 1, whatever
                        ' the entity's L_Width.
                        SlideFlgArray.Add("1")
                    End If
                ElseIf Crosses.Count = 1 And Not CurIn_Fin Then
                    ' Entering with one crossing: the offset point Margin outside is flagged 0,
                    ' then the crossing is flagged 1 regardless of L_Width.
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add(0)
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add("1")

                ElseIf Crosses.Count = 2 And CurIn_Fin = True Then
                    '中間スルー
                    'アークの場合はここに到着する前にかならず干渉するので、
                    '早引けは行わない

                    '干渉点1
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add(WrkFlg)
                    '移動開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add("1")
                    '移動終点
                    BaseEnts_DifList.Add(Crosses.Item(1).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add(0)
                    '干渉点2
                    BaseEnts_DifList.Add(Crosses.Item(1))
                    SlideFlgArray.Add("1")

                ElseIf Crosses.Count = 2 And CurIn_Fin = False Then
                    'ネット開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add(0)
                    '干渉点1
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add("1")
                    '干渉点2
                    BaseEnts_DifList.Add(Crosses.Item(1))
                    SlideFlgArray.Add(WrkFlg)

                    If IsLastEnt = True And FinThrough = True Then
                        BaseEnts_DifList.Add(GetOtherEdge(Ent, BasePnt))
                        SlideFlgArray.Add(WrkFlg)
                        BaseEnts_DifList.Add(CreatePosXY(GetAftXY(BaseEnts_DifList).X, RetractY))
                        SlideFlgArray.Add("0")
                    Else
                        BaseEnts_DifList.Add(Crosses.Item(1).ShiftPnt(-Margin, 0))
                        SlideFlgArray.Add("1")
                    End If

                End If

                '終点を取得
                BasePnt = GetOtherEdge(Ent, BasePnt)
                ' As in the method above, only far edges on the kept side are added.
                If BasePnt.X > ThreshX - ErrRng Then
                    BaseEnts_DifList.Add(BasePnt)
                    SlideFlgArray.Add(WrkFlg)
                End If


            Next

            ' No flag check precedes this test, so any crossing that survived the filtering keeps
            ' this section from ending the loop.
            If FIT = True And BaseStartPntX < ThreshX - ErrRng Then
                '抜けた場合
                '終了
                Exit Do
            End If

            If GetAftXY(BaseEnts_DifList).Y <> RetractY Then
                If GetAftXY(BaseEnts_DifList).X > ThreshX + ErrRng Then
                    '補正オフセットの一つ前
                    BaseEnts_DifList.Add(GetAftXY(BaseEnts_DifList).ShiftPnt(-Margin, 0))
                    SlideFlgArray.Add("1")
                End If

                '補正オフセット戻し加工
                BaseEnts_DifList.Add(CreatePosXY(ThreshX - Margin, GetAftXY(BaseEnts_DifList).Y))
                SlideFlgArray.Add("0")
            End If

            'セクション分割
            BaseEnts_SecArray.Add(BaseEnts_DifList)
            WrkFlgArray_SecArray.Add(SlideFlgArray)

            SecCount += 1
            ' The same 301-section cap as in SlideRightThrough2nd.
            If SecCount > 300 Then
                Exit Do
            End If

        Loop

        'セクション順を反転
        BaseEnts_SecArray.Reverse()
        ' The reverse puts the section shifted farthest left first.
        WrkFlgArray_SecArray.Reverse()
        Dim SortXYList As New List(Of Point2D)
        Dim SortFlgList As New List(Of String)
        Dim SortSecList As New List(Of String)
        For SecIdx As Integer = 0 To BaseEnts_SecArray.Count - 1
            Dim GroupXY As List(Of Point2D) = BaseEnts_SecArray.Item(SecIdx)
            Dim GroupFlg As List(Of String) = WrkFlgArray_SecArray.Item(SecIdx)
            For IX As Integer = 0 To GroupXY.Count - 1
                If IX = 0 Then
                    'セクション初めのポイントは無条件で登録
                    SortXYList.Add(GroupXY.Item(IX))
                    SortFlgList.Add(GroupFlg.Item(IX))
                    SortSecList.Add("(----SectionBreak----)")
                Else
                    If ChkOnXY(GetAftXY(SortXYList), GroupXY.Item(IX)) = True Then
                        'すでに登録済みのポイントを無視
                        Continue For
                    Else
                        'その他は全部登録
                        SortXYList.Add(GroupXY.Item(IX))
                        SortFlgList.Add(GroupFlg.Item(IX))
                        SortSecList.Add("")
                    End If
                End If
            Next
        Next

        SetRouteData(SortXYList, SortFlgList, SortSecList)
    End Sub

    ''' <summary>
    ''' Yes to the first question sets IniCut, which flags the shifted start point 1. Yes to the
    ''' second sets FinThrough, which lets a last entity that crosses the boundary run to its far
    ''' edge and rise to RetractY.
    ''' </summary>
    Private Sub 左ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左ToolStripMenuItem.Click
        Dim IniCut As Boolean = (MsgBox("深さアプローチで切削を行いますか？",
                                 MsgBoxStyle.YesNo, "谷・崖確認") = vbYes)
        Dim FinThrough As Boolean = (MsgBox("切上がりを行いますか？",
                                 MsgBoxStyle.YesNo, "切上がり確認") = vbYes)

        'ワーク寸法指定
        SlideLeftThrough2(IniCut, FinThrough)
    End Sub

    'ワーク寸法指定:コンペンなし
    Private Sub SlideLeftThrough2(ByVal IniCut As Boolean, ByVal FinThrough As Boolean)
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        ' The threshold prompt and scaling match SlideRightThrough2nd; only the boundary side and
        ' the direction of the shifts differ.
        Dim ThreshX As Double = Val(NumInput(
                                    Geom.KeyAbsArray()(0) + "軸しきい値を設定してください(ワーク境界面)",
                                    NcdPosX(SnapPnt.X), 1
                                    )
                                )
        ThreshX *= (1.0F / Geom.AxisRngArr()(0))

        Dim Margin As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0", 1))
        ' The line sits at ThreshX itself, while the kept side is X below ThreshX + ErrRng.
        Dim RangeLine As EntDraw = XY_Line(ThreshX, GetMaxY(EnhanceLineArc()), ThreshX, GetMinY(EnhanceLineArc()))
        Dim RetractY As Double = PickPnt.Item(0).Y

        Dim StepPitch As Single = Math.Abs(Val(NumInput("Input Pitch", "1", 1)))
        If StepPitch = 0 Then Exit Sub

        'オリジナル要素取得
        Dim BaseEnts As List(Of EntDraw) = GetEntFromPickPnt()
        Dim BaseEnts_SecArray As New List(Of List(Of Point2D))
        Dim WrkFlgArray_SecArray As New List(Of List(Of String))

        Dim SecCount As Integer = 0
        Do
            Dim BaseEnts_DifList As New List(Of Point2D)
            Dim SlideFlgArray As New List(Of String)
            'オリジナル要素座標を変換
            Dim DifPntX As Single = ((SecCount * StepPitch))
            Dim DifPntY As Single = 0
            Dim BasePnt As Point2D = PickPnt.Item(0).ShiftPnt(DifPntX, DifPntY)
            'X限界到達の場合の判定用に保持
            Dim BaseStartPntX As Double = PickPnt.Item(0).X + DifPntX
            'オリジナル要素差分の代入
            Dim BaseEnts_Dif As List(Of EntDraw) = DiffEntList(BaseEnts, DifPntX, DifPntY)
            '早抜けフラグ
            Dim FIT As Boolean = True

            '換算開始点
            BaseEnts_DifList.Add(CreatePosXY(ThreshX + Margin, RetractY))
            ' Every section opens at ThreshX + Margin on RetractY, Margin to the right of the
            ' boundary.
            SlideFlgArray.Add("0")
            ' A start point within ErrRng to the right of the boundary still counts as kept.
            If BasePnt.X < ThreshX + ErrRng Then
                BaseEnts_DifList.Add(BasePnt)
                SlideFlgArray.Add(IIf(IniCut = True, "1", "0"))
            End If
            For Each Ent As EntDraw In BaseEnts_Dif
                Dim Crosses As List(Of Point2D) = EntCrossByEnt(Ent, RangeLine, False)
                If Crosses Is Nothing Then Crosses = New List(Of Point2D)
                If Crosses.Count <> 0 Then FIT = False
                Crosses = SortArcOnPnt(Ent, Crosses, BasePnt)

                Dim WrkFlg As String = IIf(Ent.L_Width <> -1, "1", "0")
                If Ent.EntType = "ARC" Then
                    WrkFlg = IIf(ChkOnXY(Ent.PosEnd, BasePnt), "2,R" & Ent.Radius, "3,R" & Ent.Radius)
                End If

                ' Inside means X below ThreshX + ErrRng, for both the current point and the edge
                ' this entity leads to.
                Dim CurIn_Fin As Boolean = BasePnt.X < ThreshX + ErrRng
                Dim NxtIn_Fin As Boolean = GetOtherEdge(Ent, BasePnt).X < ThreshX + ErrRng
                Dim IsLastEnt As Boolean = BaseEnts_Dif.IndexOf(Ent) = BaseEnts_Dif.Count - 1

                '干渉一点
                If Crosses.Count = 1 And CurIn_Fin = True And NxtIn_Fin = False Then
                    '中間スルー
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add(WrkFlg)

                    If IsLastEnt = True And FinThrough = True Then
                        BaseEnts_DifList.Add(GetOtherEdge(Ent, BasePnt))
                        SlideFlgArray.Add(WrkFlg)
                        BaseEnts_DifList.Add(CreatePosXY(GetAftXY(BaseEnts_DifList).X, RetractY))
                        SlideFlgArray.Add("0")
                    Else
                        ' Margin offsets are positive here, so detours run beyond the boundary on
                        ' the larger-X side.
                        BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(Margin, 0))
                        SlideFlgArray.Add(IIf(Ent.L_Width >= 0, "1", "0"))
                    End If

                ElseIf Crosses.Count = 1 And CurIn_Fin = False And NxtIn_Fin = True Then
                    'LNネット
                    'ネット開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(Margin, 0))
                    SlideFlgArray.Add(0)
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add(IIf(Ent.L_Width >= 0, "1", "0"))

                ElseIf Crosses.Count = 2 And CurIn_Fin = True Then
                    '中間スルー
                    'アークの場合はここに到着する前にかならず干渉するので、
                    '早引けは行わない

                    '干渉点1
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add(WrkFlg)
                    '移動開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(Margin, 0))
                    SlideFlgArray.Add("1")
                    '移動終点
                    BaseEnts_DifList.Add(Crosses.Item(1).ShiftPnt(Margin, 0))
                    SlideFlgArray.Add(0)
                    '干渉点2
                    BaseEnts_DifList.Add(Crosses.Item(1))
                    SlideFlgArray.Add("1")

                ElseIf Crosses.Count = 2 And CurIn_Fin = False Then
                    'LNネット
                    'ネット開始点
                    BaseEnts_DifList.Add(Crosses.Item(0).ShiftPnt(Margin, 0))
                    SlideFlgArray.Add(0)
                    '干渉点1
                    BaseEnts_DifList.Add(Crosses.Item(0))
                    SlideFlgArray.Add("1")
                    '干渉点2
                    BaseEnts_DifList.Add(Crosses.Item(1))
                    SlideFlgArray.Add(WrkFlg)

                    If IsLastEnt = True And FinThrough = True Then
                        BaseEnts_DifList.Add(GetOtherEdge(Ent, BasePnt))
                        SlideFlgArray.Add(WrkFlg)
                        BaseEnts_DifList.Add(CreatePosXY(GetAftXY(BaseEnts_DifList).X, RetractY))
                        SlideFlgArray.Add("0")
                    Else
                        BaseEnts_DifList.Add(Crosses.Item(1).ShiftPnt(Margin, 0))
                        SlideFlgArray.Add("1")
                    End If

                End If

                '終点を取得
                BasePnt = GetOtherEdge(Ent, BasePnt)
                If BasePnt.X < ThreshX + ErrRng Then
                    BaseEnts_DifList.Add(BasePnt)
                    SlideFlgArray.Add(WrkFlg)
                End If

            Next

            ' IndexOf(1) looks for the flag "1". A section with no such flag and no arc flag is
            ' treated as crossing-free, so it can end the loop once its start lies to the right of
            ' the boundary.
            If SlideFlgArray.IndexOf(1) = -1 And SlideFlgArray.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then FIT = True

            ' As in the right-side methods, the section that triggers the exit is not stored.
            If FIT = True And BaseStartPntX > ThreshX + ErrRng Then
                '原点回帰までにIFを大きく超え最後まで処理されることを回避
                Exit Do
            End If

            If GetAftXY(BaseEnts_DifList).Y <> RetractY Then
                ' A section ending off RetractY to the left of ThreshX - ErrRng first steps
                ' +Margin with flag 1, then returns to ThreshX + Margin at its final Y with flag
                ' 0.
                If GetAftXY(BaseEnts_DifList).X < ThreshX - ErrRng Then
                    '補正オフセットの一つ前
                    BaseEnts_DifList.Add(GetAftXY(BaseEnts_DifList).ShiftPnt(Margin, 0))
                    SlideFlgArray.Add("1")
                End If

                '補正オフセット戻し加工
                BaseEnts_DifList.Add(CreatePosXY(ThreshX + Margin, GetAftXY(BaseEnts_DifList).Y))
                SlideFlgArray.Add("0")
            End If

            'セクション分割
            BaseEnts_SecArray.Add(BaseEnts_DifList)
            WrkFlgArray_SecArray.Add(SlideFlgArray)

            SecCount += 1
            'メモリ使用量が増え過ぎてシステムが不安定になる事象を回避
            If SecCount > 300 Then
                Exit Do
            End If

        Loop

        'セクション順を反転
        BaseEnts_SecArray.Reverse()
        ' After the reverse, the section shifted farthest right comes first and the unshifted
        ' profile comes last.
        WrkFlgArray_SecArray.Reverse()
        Dim SortXYList As New List(Of Point2D)
        Dim SortFlgList As New List(Of String)
        Dim SortSecList As New List(Of String)
        For SecIdx As Integer = 0 To BaseEnts_SecArray.Count - 1
            Dim GroupXY As List(Of Point2D) = BaseEnts_SecArray.Item(SecIdx)
            Dim GroupFlg As List(Of String) = WrkFlgArray_SecArray.Item(SecIdx)
            For IX As Integer = 0 To GroupXY.Count - 1
                If IX = 0 Then
                    'セクション初めのポイントは無条件で登録
                    SortXYList.Add(GroupXY.Item(IX))
                    SortFlgList.Add(GroupFlg.Item(IX))
                    SortSecList.Add("(----SectionBreak----)")
                Else
                    ' Consecutive duplicates are dropped from all three lists at once, keeping
                    ' them index-aligned.
                    If ChkOnXY(GetAftXY(SortXYList), GroupXY.Item(IX)) = True Then
                        'すでに登録済みのポイントを無視
                        Continue For
                    Else
                        'その他は全部登録
                        SortXYList.Add(GroupXY.Item(IX))
                        SortFlgList.Add(GroupFlg.Item(IX))
                        SortSecList.Add("")
                    End If
                End If
            Next
        Next

        ' The merged lists go to SetRouteData in the same form the right-side methods use.
        SetRouteData(SortXYList, SortFlgList, SortSecList)
    End Sub
End Class
