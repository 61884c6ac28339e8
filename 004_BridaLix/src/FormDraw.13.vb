' Generates stepped "slide down" tool routes and dot-probe point lists from the entities linked to
' the picked points, and hands each result to SetRouteData. Both slide routines ask for a
' threshold, a retract margin and a pitch. They then build up to 301 passes, each with the
' entities shifted up by i*pitch and walked in list order from the shifted first pick point. Each
' pass is a list of points with a parallel list of codes ("0", "1" or an arc code
' "2,R.."/"3,R.."). The passes are reversed and joined into one route, with a section-break tag at
' the start of each pass.
Option Explicit On
Option Strict On
Imports BridaLix.Common
Imports XY = BridaLix.Point2D
Imports BridaLix.ModuleOutPut

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Variant whose threshold line sits exactly at Slc and that keeps every intersection
    ''' EntCrossByEnt returns; it also checks the far end of each entity against the threshold.
    ''' </summary>
    Private Sub SlideDownThrough2nd(IniCut As Boolean, FinThrough As Boolean)
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Return

        ' Val yields 0 for non-numeric input, so a cancelled or garbled entry puts the threshold
        ' at 0; the default offered is the snap Y passed through NcdPosY.
        Dim Slc As Double = Val(NumInput(Geom.KeyAbsArray()(1) & "軸しきい値を設定してください(ワーク境界面)",
                                         CStr(NcdPosY(SnapPnt.Y)), 1))
        ' Converts the entry to drawing units, e.g. input 10 with AxisRngArr()(1) = 2 gives Slc =
        ' 5.
        Slc *= 1 / Geom.AxisRngArr()(1)
        Dim Rb As Single = CSng(Val(NumInput("退避マージンをセットしてください(半値)", "0", 1)))
        ' Horizontal threshold line spanning the X extent of EnhanceLineArc(); every entity is
        ' intersected against it.
        Dim LnLw As EntDraw = XY_Line(GetMinX(EnhanceLineArc()), Slc, GetMaxX(EnhanceLineArc()), Slc)
        Dim Xofs As Double = PickPnt(0).X
        ' The sign is dropped, so -0.5 becomes 0.5; a zero pitch would make every pass identical,
        ' so it ends here.
        Dim StepPitch As Single = CSng(Math.Abs(Val(NumInput("Input Vc-Pitch", "1", 1))))
        If StepPitch = 0 Then Return
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()

        Const MaxCount As Integer = 300
        '縦軸側
        Dim LpDwnObj As New List(Of List(Of XY))
        Dim LpDwnStr As New List(Of List(Of String))
        ' i runs 0..300 inclusive, so at most 301 passes are built; the Exit For below normally
        ' stops it earlier.
        For i As Integer = 0 To MaxCount
            Dim LpDwnPath As New List(Of XY)
            Dim LpDwnStr1 As New List(Of String)
            Dim Xo As Single = 0
            ' Offset of this pass, e.g. i = 3 with pitch 0.5 gives Yo = 1.5; only Y is shifted.
            Dim Yo As Single = i * StepPitch

            Dim SearchStP As XY = PickPnt(0).ShiftPnt(Xo, Yo)
            Dim Yy As Double = PickPnt(0).Y + Yo
            ' DiffEntList gets the same offset, so the entities and SearchStP stay aligned.
            Dim DiffList As List(Of EntDraw) = DiffEntList(EntList, Xo, Yo)
            Dim CountZeroFlg As Boolean = True
            ' Every pass starts at the retract height Slc + Rb above the first pick X, coded "0";
            ' the closing step below returns to that height.
            LpDwnPath.Add(CreatePosXY(Xofs, Slc + Rb))
            LpDwnStr1.Add("0")
            ' The shifted start is routed only while it is below Slc + ErrRng; IniCut picks
            ' whether reaching it is coded "1" or "0".
            If SearchStP.Y < Slc + ErrRng Then
                LpDwnPath.Add(SearchStP)
                LpDwnStr1.Add(CStr(IIf(IniCut, "1", "0")))
            End If
            For Each Ent As EntDraw In DiffList
                Dim EnX As List(Of XY) = EntCrossByEnt(Ent, LnLw, False)
                If EnX Is Nothing Then EnX = New List(Of XY)
                If EnX.Count <> 0 Then CountZeroFlg = False
                '交点複数円弧の整列
                If Ent.EntType = "ARC" And EnX.Count >= 2 Then EnX = SortArcOnPnt(Ent, EnX, SearchStP)
                '交点線種判定
                Dim PathCd As String = "0"
                ' A LINE is coded "1" unless its L_Width is exactly -1.
                If Ent.EntType = "LINE" Then PathCd = CStr(IIf(Not (Ent.L_Width = -1), "1", "0"))
                ' Arc code depends on which end the walk enters from: "2,R<radius>" when PosEnd
                ' coincides with SearchStP, otherwise "3,R<radius>".
                If Ent.EntType = "ARC" Then PathCd = CStr(IIf(ChkOnXY(Ent.PosEnd, SearchStP), "2,R" & CStr(Ent.Radius), "3,R" & CStr(Ent.Radius)))
                ' OvsP1 and OvsP2 record whether the entering and far ends lie below Slc + ErrRng;
                ' together with the crossing count they select one of the branches below.
                Dim OvsP1 As Boolean = (SearchStP.Y < Slc + ErrRng)
                Dim OvsP2 As Boolean = (GetOtherEdge(Ent, SearchStP).Y < Slc + ErrRng)
                Dim LastEntFlg As Boolean = (DiffList.IndexOf(Ent) = DiffList.Count - 1)
                ' With zero or more than two crossings, or one crossing whose ends both lie on the
                ' same side, no branch runs; only the far-end step below can add a point.
                If EnX.Count = 1 And OvsP1 And Not OvsP2 Then
                    '始点上 交点一つ
                    LpDwnPath.Add(EnX(0))
                    LpDwnStr1.Add(PathCd)
                    If LastEntFlg And FinThrough Then
                        '終端まで抜き
                        LpDwnPath.Add(GetOtherEdge(Ent, SearchStP)) : LpDwnStr1.Add(PathCd)
                        ' Finishing through: after reaching the far end, move horizontally back to
                        ' X = Xofs at the Y of the path's last point, coded "0".
                        LpDwnPath.Add(CreatePosXY(Xofs, GetAftXY(LpDwnPath).Y))
                        LpDwnStr1.Add("0")
                    Else
                        ' Not finishing: rise Rb above the crossing, coded "1" when L_Width >= 0.
                        LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add(CStr(IIf(Ent.L_Width >= 0, "1", "0")))
                    End If
                ElseIf EnX.Count = 1 And Not OvsP1 And OvsP2 Then
                    '終点上 交点一つ
                    LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("0")
                    ' Coming down from above: approach Rb over the crossing with "0", then descend
                    ' onto it.
                    LpDwnPath.Add(EnX(0)) : LpDwnStr1.Add(CStr(IIf(Ent.L_Width >= 0, "1", "0")))
                ElseIf EnX.Count = 2 And OvsP1 Then
                    '始点上 交点二つ
                    LpDwnPath.Add(EnX(0)) : LpDwnStr1.Add(PathCd)
                    ' Two crossings with the start below: cut to the first, lift by Rb, traverse
                    ' at that height to above the second ("0"), then drop onto it.
                    LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                    LpDwnPath.Add(EnX(1).ShiftPnt(0, Rb)) : LpDwnStr1.Add("0")
                    LpDwnPath.Add(EnX(1)) : LpDwnStr1.Add("1")
                ElseIf EnX.Count = 2 And Not OvsP1 Then
                    '終点上 交点が二つ
                    LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("0")
                    LpDwnPath.Add(EnX(0)) : LpDwnStr1.Add("1")
                    LpDwnPath.Add(EnX(1)) : LpDwnStr1.Add(PathCd)
                    If LastEntFlg And FinThrough Then
                        '終端まで抜き
                        LpDwnPath.Add(GetOtherEdge(Ent, SearchStP)) : LpDwnStr1.Add(PathCd)
                        LpDwnPath.Add(CreatePosXY(Xofs, GetAftXY(LpDwnPath).Y))
                        LpDwnStr1.Add("0")
                    Else
                        LpDwnPath.Add(EnX(1).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                    End If
                End If
                ' The walk advances to the entity's other end, so the next entity is judged from
                ' there; this assumes DiffList is ordered end to end.
                SearchStP = GetOtherEdge(Ent, SearchStP)
                If SearchStP.Y < Slc + ErrRng Then
                    LpDwnPath.Add(SearchStP)
                    LpDwnStr1.Add(PathCd)
                End If
            Next

            ' A feed "1" or an arc code such as "2,R5" keeps the pass from counting as crossing-free.
            If LpDwnStr1.IndexOf("1") = -1 And LpDwnStr1.FindIndex(Function(c) c.StartsWith("2") OrElse c.StartsWith("3")) = -1 Then CountZeroFlg = True
            ' A pass is kept while it has crossings or its shifted start is still at or below the
            ' threshold; the first pass failing both stops the loop without being added.
            If CountZeroFlg And Yy > Slc + ErrRng Then Exit For '交点ゼロで且つしきい値を超えたら抜ける
            ' If the pass did not end back at Xofs, it is closed by a lift of Rb (when still below
            ' the threshold) and then a rise to Slc + Rb at the current X.
            If GetAftXY(LpDwnPath).X <> Xofs Then
                If GetAftXY(LpDwnPath).Y < Slc + ErrRng Then
                    LpDwnPath.Add(GetAftXY(LpDwnPath).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                End If
                LpDwnPath.Add(CreatePosXY(GetAftXY(LpDwnPath).X, Slc + Rb))
                LpDwnStr1.Add("0")
            End If
            LpDwnObj.Add(LpDwnPath)
            LpDwnStr.Add(LpDwnStr1)
        Next
        ' Both lists are reversed together, so the pass with the largest offset runs first and the
        ' original pass runs last.
        LpDwnObj.Reverse()
        LpDwnStr.Reverse()

        Dim AllRoutePnt As New List(Of XY)
        Dim AllRouteText As New List(Of String)
        Dim AllRouteAsm As New List(Of String)
        For LoopK As Integer = 0 To LpDwnObj.Count - 1
            Dim DwnPnt As List(Of XY) = LpDwnObj(LoopK)
            Dim DwnStr As List(Of String) = LpDwnStr(LoopK)

            For MC As Integer = 0 To DwnPnt.Count - 1
                Dim XY1 As XY = DwnPnt(MC)
                Dim Str1 As String = DwnStr(MC)

                ' The first point of every pass is always kept and tagged as a section break, so
                ' passes stay separate in the route.
                If MC = 0 Then
                    AllRoutePnt.Add(XY1)
                    AllRouteText.Add(Str1)
                    AllRouteAsm.Add("(----SectionBreak----)")
                ElseIf Not ChkOnXY(GetAftXY(AllRoutePnt), XY1) Then
                    AllRoutePnt.Add(XY1)
                    AllRouteText.Add(Str1)
                    AllRouteAsm.Add("")
                End If
            Next
        Next
        SetRouteData(AllRoutePnt, AllRouteText, AllRouteAsm)
    End Sub

    ''' <summary>
    ''' Variant whose threshold line sits ErrRng above Slc and that discards crossings that are NaN
    ''' or fall on an entity's own endpoints.
    ''' </summary>
    Private Sub SlideDownThrough(IniCut As Boolean, FinThrough As Boolean)
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Return

        ' Threshold is entry / AxisRngArr()(1) + GetOffSet()(1); e.g. 10 / 2 + 3 = 8.
        Dim Slc As Double = Val(NumInput("タテ軸しきい値を設定してください(ワーク境界面)",
                                         ArraySnapValue()(1), 1)) _
                          / Geom.AxisRngArr()(1) _
                          + GetOffSet()(1)
        Dim Rb As Single = CSng(Val(NumInput("退避マージンをセットしてください(半値)", "0", 1)))
        Dim LnLw As EntDraw = XY_Line(GetMinX(EnhanceLineArc()), Slc + ErrRng, GetMaxX(EnhanceLineArc()), Slc + ErrRng)
        Dim Xofs As Double = PickPnt(0).X
        Dim StepPitch As Single = CSng(Math.Abs(Val(NumInput("Input Vc-Pitch", "1", 1))))
        If StepPitch = 0 Then Return
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()

        Const MaxCount As Integer = 300
        '縦軸側
        Dim LpDwnObj As New List(Of List(Of XY))
        Dim LpDwnStr As New List(Of List(Of String))
        For i As Integer = 0 To MaxCount
            Dim LpDwnPath As New List(Of XY)
            Dim LpDwnStr1 As New List(Of String)
            Dim Xo As Single = 0
            Dim Yo As Single = i * StepPitch

            Dim SearchStP As XY = PickPnt(0).ShiftPnt(Xo, Yo)
            Dim Yy As Double = PickPnt(0).Y + Yo
            Dim DiffList As List(Of EntDraw) = DiffEntList(EntList, Xo, Yo)
            Dim CountZeroFlg As Boolean = True
            LpDwnPath.Add(CreatePosXY(Xofs, Slc + Rb))
            LpDwnStr1.Add("0")
            If SearchStP.Y < Slc + ErrRng Then
                LpDwnPath.Add(SearchStP)
                LpDwnStr1.Add(CStr(IIf(IniCut, "1", "0")))
            End If
            For Each Ent As EntDraw In DiffList
                ' Iterating over a ToArray copy lets points be removed from EnX inside the loop.
                Dim EnX As List(Of XY) = EntCrossByEnt(Ent, LnLw, True)
                If EnX Is Nothing Then EnX = New List(Of XY)
                For Each XY1 As XY In EnX.ToArray
                    If Double.IsNaN(XY1.X) Or Double.IsNaN(XY1.Y) Then EnX.Remove(XY1)
                    If ChkOnXY(XY1, Ent.PosStart) Or ChkOnXY(XY1, Ent.PosEnd) Then EnX.Remove(XY1)
                Next
                ' A crossing that survives the filter is enough to keep this pass from being
                ' treated as crossing-free.
                If EnX.Count <> 0 Then CountZeroFlg = False
                '交点複数円弧の整列
                If Ent.EntType = "ARC" And EnX.Count >= 2 Then EnX = SortArcOnPnt(Ent, EnX, SearchStP)
                '交点線種判定
                Dim PathCd As String = "0"
                If Ent.EntType = "LINE" Then PathCd = CStr(IIf(Not (Ent.L_Width = -1), "1", "0"))
                If Ent.EntType = "ARC" Then PathCd = CStr(IIf(ChkOnXY(Ent.PosEnd, SearchStP), "2,R" & CStr(Ent.Radius), "3,R" & CStr(Ent.Radius)))
                Dim OvsP1 As Boolean = (SearchStP.Y < Slc + ErrRng)
                Dim LastEntFlg As Boolean = (DiffList.IndexOf(Ent) = DiffList.Count - 1)
                ' Unlike the other variant, only the start end and the crossing count select the
                ' branch here; the far end is not tested.
                If EnX.Count = 1 And OvsP1 Then
                    'しきい値上 交点一つ
                    LpDwnPath.Add(EnX(0))
                    LpDwnStr1.Add(PathCd)
                    If LastEntFlg And FinThrough Then
                        '終端まで抜き
                        LpDwnPath.Add(GetOtherEdge(Ent, SearchStP)) : LpDwnStr1.Add(PathCd)
                        LpDwnPath.Add(CreatePosXY(Xofs, GetAftXY(LpDwnPath).Y))
                        LpDwnStr1.Add("0")
                    Else
                        LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                    End If
                ElseIf EnX.Count = 1 And Not OvsP1 Then
                    'しきい値下 交点一つ
                    LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("0")
                    LpDwnPath.Add(EnX(0)) : LpDwnStr1.Add("1")
                ElseIf EnX.Count = 2 And OvsP1 Then
                    'しきい値上 交点二つ
                    LpDwnPath.Add(EnX(0)) : LpDwnStr1.Add(PathCd)
                    LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                    LpDwnPath.Add(EnX(1).ShiftPnt(0, Rb)) : LpDwnStr1.Add("0")
                    LpDwnPath.Add(EnX(1)) : LpDwnStr1.Add("1")
                ElseIf EnX.Count = 2 And Not OvsP1 Then
                    'しきい値下 交点二つ
                    LpDwnPath.Add(EnX(0).ShiftPnt(0, Rb)) : LpDwnStr1.Add("0")
                    LpDwnPath.Add(EnX(0)) : LpDwnStr1.Add("1")
                    LpDwnPath.Add(EnX(1)) : LpDwnStr1.Add(PathCd)
                    If LastEntFlg And FinThrough Then
                        '終端まで抜き
                        LpDwnPath.Add(GetOtherEdge(Ent, SearchStP)) : LpDwnStr1.Add(PathCd)
                        LpDwnPath.Add(CreatePosXY(Xofs, GetAftXY(LpDwnPath).Y))
                        LpDwnStr1.Add("0")
                    Else
                        LpDwnPath.Add(EnX(1).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                    End If
                End If
                SearchStP = GetOtherEdge(Ent, SearchStP)
                If SearchStP.Y < Slc + ErrRng Then
                    LpDwnPath.Add(SearchStP)
                    LpDwnStr1.Add(PathCd)
                End If
            Next
            If CountZeroFlg And Yy > Slc + ErrRng Then Exit For '交点ゼロで且つしきい値を超えたら抜ける
            If GetAftXY(LpDwnPath).X <> Xofs Then
                If GetAftXY(LpDwnPath).Y < Slc + ErrRng Then
                    LpDwnPath.Add(GetAftXY(LpDwnPath).ShiftPnt(0, Rb)) : LpDwnStr1.Add("1")
                End If
                LpDwnPath.Add(CreatePosXY(GetAftXY(LpDwnPath).X, Slc + Rb))
                LpDwnStr1.Add("0")
            End If
            LpDwnObj.Add(LpDwnPath)
            LpDwnStr.Add(LpDwnStr1)
        Next
        LpDwnObj.Reverse()
        LpDwnStr.Reverse()

        Dim AllRoutePnt As New List(Of XY)
        Dim AllRouteText As New List(Of String)
        Dim AllRouteAsm As New List(Of String)
        For LoopK As Integer = 0 To LpDwnObj.Count - 1
            Dim DwnPnt As List(Of XY) = LpDwnObj(LoopK)
            Dim DwnStr As List(Of String) = LpDwnStr(LoopK)

            For MC As Integer = 0 To DwnPnt.Count - 1
                Dim XY1 As XY = DwnPnt(MC)
                Dim Str1 As String = DwnStr(MC)

                If MC = 0 Then
                    AllRoutePnt.Add(XY1)
                    AllRouteText.Add(Str1)
                    AllRouteAsm.Add("(----SectionBreak----)")
                ElseIf Not ChkOnXY(GetAftXY(AllRoutePnt), XY1) Then
                    AllRoutePnt.Add(XY1)
                    AllRouteText.Add(Str1)
                    AllRouteAsm.Add("")
                End If
            Next
        Next
        SetRouteData(AllRoutePnt, AllRouteText, AllRouteAsm)
    End Sub

End Class
