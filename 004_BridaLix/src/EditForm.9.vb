' Rebuilds the picked tool path so that it retreats at a user-chosen X border. Both routines read
' the picked points, edges and path-code strings from ModuleOutPut and intersect each edge with a
' vertical line at the border. They then write a new point list with matching code strings through
' SetRouteData. Points judged inside the border are kept, and each crossing adds the crossing
' point plus the point ShiftPnt gives for the negated margin. B_Right2nd follows the same steps
' and also handles edges that do not cross the border, undoing or adding a retreat step.
Option Strict Off
Option Explicit On
Imports System.Numerics
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Partial Public Class EditForm
    Inherits Form

#Region "面取り・陥没・抑え"
    ''' <summary>
    ''' Walks the edges in pick order, with IsIn holding the side of the previous pick point. An
    ''' edge's crossings are written before its end point, so the new route stays in travel order.
    ''' </summary>
    Private Sub B_Right()
        ' Declared once for the whole method, so these values persist across loop iterations when
        ' a code string has no H or V column.
        Dim HH, VV, H, V As Double

        ' Nothing to rebuild without picks; the code below also reads PickPnt(0) directly.
        If ModuleOutPut.PickPnt Is Nothing OrElse ModuleOutPut.PickPnt.Count = 0 Then Exit Sub

        ' IsR is never set to True in this method, so a start point inside the border is always
        ' written with code "0".
        Dim IsR As Boolean = False
        ' EntList(i - 1) is taken as the edge from PickPnt(i - 1) to PickPnt(i), so the list needs
        ' one entry fewer than PickPnt.
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()

        'X軸しきい値設定
        Dim XThreshold As Double = Val(NumInput(Common.Geom.KeyAbsArray(0) & "軸しきい値を設定してください(ワーク境界面)", NcdPosX(GetMinX(EntList)), 1))
        ' Converts the entered value to drawing coordinates by dividing by the axis scale and then
        ' adding the axis offset. For example, input 10 with AxisRngArr(0) = 2 and offset 1 gives
        ' 10 / 2 + 1 = 6.
        XThreshold *= 1 / Common.Geom.AxisRngArr(0)
        XThreshold += ModuleOutPut.GetOffSet(0)

        '退避量算出
        Dim Margin As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0.5", 1))
        ' Every retreat below uses the negated margin, so entering 0.5 gives Ret = -0.5 in each
        ' ShiftPnt(Ret, 0) call.
        Dim Ret As Single = -Margin
        ' Vertical line at XThreshold spanning the Y range of all edges, so any edge that reaches
        ' the border can intersect it.
        Dim BaseLine As EntDraw = XY_Line(XThreshold, GetMaxY(EntList), XThreshold, GetMinY(EntList))

        Dim NewRoute As New List(Of Point2D)
        Dim NewRouteStr As New List(Of String)
        Dim IsIn As Boolean
        ' Only a start point inside the border opens the new route. With an outside start, the
        ' route begins with what the first crossing adds.
        IsIn = CheckBorder(ModuleOutPut.PickPnt(0).X, XThreshold, True)
        If IsIn Then
            NewRoute.Add(ModuleOutPut.PickPnt(0))
            NewRouteStr.Add(IIf(IsR = False, "0", "1"))
        End If
        For i = 1 To UBound(ModuleOutPut.PickPnt.ToArray)
            ' PathCode(i) holds tab-separated alternatives, and PathCodeSelect(i) chooses the
            ' column used as the code string of the edge ending at PickPnt(i).
            Dim Str As String = Split(ModuleOutPut.PathCode(i), vbTab)(ModuleOutPut.PathCodeSelect(i))  'パス文字列読み込み
            Dim Ent As EntDraw = EntList(i - 1)
            Dim NewPnt As List(Of Point2D) = EntCrossByEnt(Ent, BaseLine, True) '認識している辺と境界面の交点
            '辺の端点と接触判定は除く
            For Each Item In NewPnt.ToArray
                ' Looping over a ToArray copy lets items be removed from NewPnt inside the loop.
                ' An intersection at either end of the edge counts as a touch, not a crossing.
                If IsOnPoint(Item, ModuleOutPut.PickPnt(i - 1)) Then NewPnt.Remove(Item)
                If IsOnPoint(Item, ModuleOutPut.PickPnt(i)) Then NewPnt.Remove(Item)
            Next

            Dim StartPnt As Point2D = ModuleOutPut.PickPnt(i - 1)
            Dim EndPnt As Point2D = ModuleOutPut.PickPnt(i)

            Dim IsStartOn As Boolean = CheckEntOn(BaseLine, StartPnt)
            Dim IsEndOn As Boolean = CheckEntOn(BaseLine, EndPnt)

            Dim IsReturn As Boolean = False
            ' With both ends on the border there is no crossing to classify, so the midpoint X
            ' decides the side.
            If IsStartOn And IsEndOn Then IsReturn = CheckBorder(Ent.MidWay.X, XThreshold, True) '両端が境界線上なら中間点で改めて判定
            '←めったに認識されない

            '前の終点であれば退避済
            Dim IsDanger As Boolean = False
            ' True when this edge starts at the last point already written, which happens when the
            ' previous edge ended inside and was kept.
            If NewRoute.Count <> 0 Then IsDanger = IsOnPoint(StartPnt, NewRoute(NewRoute.Count - 1))

            ' An edge along the border that starts where the route stops is copied unchanged. GoTo
            ' SKIP bypasses both the crossing cases and the end-point check, and IsIn is forced to
            ' True.
            If IsReturn And IsDanger And NewPnt.Count = 0 Then
                NewRoute.Add(ModuleOutPut.PickPnt(i))
                NewRouteStr.Add(Str)
                IsIn = True '退避済として扱う
                GoTo SKIP
            End If


            ' The case is chosen by crossing count and by the previous side. When leaving, the
            ' crossing point comes before its retreat point; when entering, the retreat point
            ' comes first. A retreat step keeps code "0" only when the edge code is "0", otherwise
            ' it gets "1".
            If NewPnt.Count = 1 And IsIn Then '境界面から内側
                NewRoute.Add(NewPnt(0))
                NewRouteStr.Add(Str)
                NewRoute.Add(NewPnt(0).ShiftPnt(Ret, 0))
                NewRouteStr.Add(IIf(Str = "0", "0", "1"))
            ElseIf NewPnt.Count = 1 And Not IsIn Then '境界面から外側
                NewRoute.Add(NewPnt(0).ShiftPnt(Ret, 0))
                ' The move onto the retreat point is written with code "0" whatever the edge code
                ' is.
                NewRouteStr.Add("0")
                NewRoute.Add(NewPnt(0))
                NewRouteStr.Add(IIf(Str = "0", "0", "1"))
            ElseIf NewPnt.Count = 2 And IsIn Then '2点交わる場合 内側-外側
                NewRoute.Add(NewPnt(0))
                NewRouteStr.Add(Str)
                NewRoute.Add(NewPnt(0).ShiftPnt(Ret, 0))
                NewRouteStr.Add(IIf(Str = "0", "0", "1"))
                NewRoute.Add(NewPnt(1).ShiftPnt(Ret, 0))
                NewRouteStr.Add("0")
                NewRoute.Add(NewPnt(1))
                NewRouteStr.Add(IIf(Str = "0", "0", "1"))
            ElseIf NewPnt.Count = 2 And Not IsIn Then '2点交わる場合 外側-内側
                NewRoute.Add(NewPnt(0).ShiftPnt(Ret, 0))
                NewRouteStr.Add("0")
                NewRoute.Add(NewPnt(0))
                NewRouteStr.Add(IIf(Str = "0", "0", "1"))

                ' Entering at the second crossing: the code string is scanned column by column to
                ' decide whether it can be reused for the part that now starts at NewPnt(1).
                Dim StrClm As String() = Split(Str, ",")
                Dim Pick As Boolean = False
                For Each itm In StrClm
                    Dim ItmSep = Split(Common.SeparateClm(itm), "\")
                    Select Case ItmSep(0)
                        ' An R, 0 or 1 column makes the string reusable unchanged.
                        Case Is = "R", "0", "1"
                            Pick = True
                            Exit For
                        Case Is = "H"
                            ' Rebases H from the edge start to the crossing. For example, H10 with
                            ' start X 4 and crossing X 6 gives ShiftV = -2 and HH = 12; V works
                            ' the same way with Y.
                            Dim ShiftV As Double = ModuleOutPut.PickPnt(i - 1).X - NewPnt(1).X
                            HH = Val(ItmSep(1)) - ShiftV
                            Continue For
                        Case Is = "V"
                            Dim ShiftV As Double = ModuleOutPut.PickPnt(i - 1).Y - NewPnt(1).Y
                            VV = Val(ItmSep(1)) - ShiftV
                            Continue For
                    End Select
                Next
                If Pick Then
                    NewRoute.Add(NewPnt(1))
                    NewRouteStr.Add(Str)
                Else
                    NewRoute.Add(NewPnt(1))
                    ' Otherwise the string is rebuilt from its first column plus the rebased H and
                    ' V values.
                    NewRouteStr.Add(Join({StrClm(0), "H" & HH, "V" & VV}, ","))
                End If
                NewRoute.Add(NewPnt(1).ShiftPnt(Ret, 0))
                NewRouteStr.Add(IIf(Str = "0", "0", "1"))
            Else
                '規定に該当せず
            End If
            ' Runs for every crossing count, including 0 or more than 2, which add no crossing
            ' points themselves. IsIn now describes this edge's end point and carries over to the
            ' next edge.
            IsIn = CheckBorder(ModuleOutPut.PickPnt(i).X, XThreshold, True)
            If IsIn Then
                ' Same scan as above, except that a bare "0" or "1" column is caught before
                ' SeparateClm and the shift is measured to the last crossing.
                Dim StrClm As String() = Split(Str, ",")
                Dim Pick As Boolean = False
                For j = 0 To UBound(StrClm)
                    Dim Item As String = StrClm(j)
                    If Item = "0" Or Item = "1" Then
                        Pick = True
                        Exit For
                    End If
                    Dim ItmSep = Split(Common.SeparateClm(Item), "\")
                    Select Case ItmSep(0)
                        Case Is = "R"
                            Pick = True
                            Exit For
                        Case Is = "H"
                            ' The shift is zero when the edge had no crossing, so H keeps the
                            ' value from the code string.
                            Dim ShiftV As Double = If(NewPnt.Count = 0, 0.0, ModuleOutPut.PickPnt(i - 1).X - NewPnt(NewPnt.Count - 1).X)
                            H = Val(ItmSep(1)) - ShiftV
                            Continue For
                        Case Is = "V"
                            Dim ShiftV As Double = If(NewPnt.Count = 0, 0.0, ModuleOutPut.PickPnt(i - 1).Y - NewPnt(NewPnt.Count - 1).Y)
                            V = Val(ItmSep(1)) - ShiftV
                            Continue For
                    End Select
                Next
                If Pick Then
                    NewRoute.Add(ModuleOutPut.PickPnt(i))
                    NewRouteStr.Add(Str)
                Else
                    NewRoute.Add(ModuleOutPut.PickPnt(i))
                    NewRouteStr.Add(Join({StrClm(0), "H" & H, "V" & V}, ","))
                End If
            End If
SKIP:
        Next
        ' One empty entry per route point, passed as the third list SetRouteData takes. With no
        ' points the array has length zero.
        Dim Dummy(NewRoute.Count - 1) As String

        SetRouteData(NewRoute, NewRouteStr, Dummy.ToList)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same preparation and crossing handling as B_Right, plus branches for edges that do not cross
    ''' the border. Those branches skip the end-point check and set IsIn directly.
    ''' </summary>
    Private Sub B_Right2nd()
        Dim HH, VV, H, V As Double

        If ModuleOutPut.PickPnt Is Nothing OrElse ModuleOutPut.PickPnt.Count = 0 Then Exit Sub

        Dim IsR As Boolean = False
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()

        'X軸しきい値設定
        Dim XThreshold As Double = Val(NumInput(Common.Geom.KeyAbsArray(0) & "軸しきい値を設定してください(ワーク境界面)", NcdPosX(GetMinX(EntList)), 1))
        XThreshold *= 1 / Common.Geom.AxisRngArr(0)
        XThreshold += ModuleOutPut.GetOffSet(0)

        '退避量算出
        Dim Margin As Single = Val(NumInput("退避マージンをセットしてください(半値)", "0.5", 1))
        Dim Ret As Single = -Margin
        Dim BaseLine As EntDraw = XY_Line(XThreshold, GetMaxY(EntList), XThreshold, GetMinY(EntList))

        Dim NewRoute As New List(Of Point2D)
        Dim NewRouteStr As New List(Of String)

        Dim IsIn As Boolean
        IsIn = CheckBorder(ModuleOutPut.PickPnt(0).X, XThreshold, True)
        If IsIn Then
            NewRoute.Add(ModuleOutPut.PickPnt(0))
            NewRouteStr.Add(IIf(IsR = False, "0", "1"))
        End If
        For i = 1 To UBound(ModuleOutPut.PickPnt.ToArray)
            Dim Str As String = Split(ModuleOutPut.PathCode(i), vbTab)(ModuleOutPut.PathCodeSelect(i))  'パス文字列読み込み
            Dim Ent As EntDraw = EntList(i - 1)
            ' The third argument here is False, unlike in B_Right.
            Dim EntCrossList As List(Of Point2D) = EntCrossByEnt(Ent, BaseLine, False) '認識している辺と境界面の交点
            '辺の端点と接触判定は除く
            For Each Item In EntCrossList.ToArray
                If IsOnPoint(Item, ModuleOutPut.PickPnt(i - 1)) Then EntCrossList.Remove(Item)
                If IsOnPoint(Item, ModuleOutPut.PickPnt(i)) Then EntCrossList.Remove(Item)
            Next

            Dim StartPnt As Point2D = ModuleOutPut.PickPnt(i - 1)
            Dim EndPnt As Point2D = ModuleOutPut.PickPnt(i)

            Dim IsStartOn As Boolean = CheckEntOn(BaseLine, StartPnt)
            Dim IsEndOn As Boolean = CheckEntOn(BaseLine, EndPnt)

            Dim IsReturn As Boolean = False
            If IsStartOn And IsEndOn Then IsReturn = CheckBorder(Ent.MidWay.X, XThreshold, True) '両端が境界線上なら中間点で改めて判定
            '←めったに認識されない

            Dim IsDanger As Boolean = False
            If NewRoute.Count <> 0 Then IsDanger = IsOnPoint(StartPnt, NewRoute(NewRoute.Count - 1))
            '交差していない
            Dim IsNotCross As Boolean = EntCrossList.Count = 0
            '前の終点であれば退避済
            '始点-終点が交差していない or 終点が境界内→終点まで退避させる

            '前回の終点は実行しない 次数を遡って探す
            If IsDanger And IsNotCross And IsEndOn = False Then '前回の点が内側ならば
                ' PrevIdx is the index of the point before the last one in NewRoute, and it is
                ' negative when fewer than two points exist.
                Dim PrevIdx As Integer = NewRoute.Count - 2

                ' With at least two written points, the point before the last is compared with
                ' this edge's start after ShiftPnt(Ret, 0).
                If PrevIdx >= 0 Then

                    ' A match means the last two entries are that retreat point and the start
                    ' point. Removing index PrevIdx twice deletes both, and the strings are
                    ' removed the same way so both lists stay aligned.
                    If IsOnPoint(NewRoute(PrevIdx), StartPnt.ShiftPnt(Ret, 0)) Then
                        NewRoute.RemoveAt(PrevIdx)
                        NewRoute.RemoveAt(PrevIdx)
                        NewRouteStr.RemoveAt(PrevIdx)
                        NewRouteStr.RemoveAt(PrevIdx)
                        '削除モード
                        IsIn = False
                    Else
                        '退避モード
                        NewRoute.Add(NewRoute(NewRoute.Count - 1).ShiftPnt(Ret, 0))
                        ' Otherwise a retreat from the last written point is appended with code
                        ' "1", and the route counts as outside.
                        NewRouteStr.Add("1")
                        IsIn = False
                    End If
                Else
                    '退避モード
                    NewRoute.Add(NewRoute(NewRoute.Count - 1).ShiftPnt(Ret, 0))
                    ' Only one point has been written, since IsDanger needs a non-empty route, so
                    ' the retreat starts from it.
                    NewRouteStr.Add("1")
                    IsIn = False
                End If
            ElseIf IsDanger = False And IsNotCross And IsEndOn Then '交差していないが終点が境界上にある場合，元の座標＋退避移動を差し込んで終点設定
                ' An edge ending on the border without crossing it gets the end's retreat point
                ' with code "0", then the end point with code "1", and counts as inside.
                NewRoute.Add(ModuleOutPut.PickPnt(i).ShiftPnt(Ret, 0))
                NewRouteStr.Add("0")
                NewRoute.Add(ModuleOutPut.PickPnt(i))
                NewRouteStr.Add("1")
                IsIn = True
            ElseIf IsReturn And IsDanger And EntCrossList.Count = 0 Then
                ' Reached only for an edge along the border whose midpoint is inside, that starts
                ' at the last written point and has no crossing; it is copied unchanged.
                NewRoute.Add(ModuleOutPut.PickPnt(i))
                NewRouteStr.Add(Str)
                IsIn = True '退避済として扱う
            Else


                '始点<>終点→必ず交差がある
                If EntCrossList.Count = 1 And IsIn Then '境界面から内側 累計外側
                    NewRoute.Add(EntCrossList(0))
                    NewRouteStr.Add(Str)
                    NewRoute.Add(EntCrossList(0).ShiftPnt(Ret, 0))
                    NewRouteStr.Add(IIf(Str = "0", "0", "1"))
                ElseIf EntCrossList.Count = 1 And Not IsIn Then '境界面から外側 累計内側
                    NewRoute.Add(EntCrossList(0).ShiftPnt(Ret, 0))
                    NewRouteStr.Add("0")
                    NewRoute.Add(EntCrossList(0))
                    NewRouteStr.Add(IIf(Str = "0", "0", "1"))
                ElseIf EntCrossList.Count = 2 And IsIn Then '2点交わる場合 累計内側-外側
                    NewRoute.Add(EntCrossList(0))
                    NewRouteStr.Add(Str)
                    NewRoute.Add(EntCrossList(0).ShiftPnt(Ret, 0))
                    NewRouteStr.Add(IIf(Str = "0", "0", "1"))
                    NewRoute.Add(EntCrossList(1).ShiftPnt(Ret, 0))
                    NewRouteStr.Add("0")
                    NewRoute.Add(EntCrossList(1))
                    NewRouteStr.Add(IIf(Str = "0", "0", "1"))
                ElseIf EntCrossList.Count = 2 And Not IsIn Then '2点交わる場合 累計外側-内側
                    NewRoute.Add(EntCrossList(0).ShiftPnt(Ret, 0))
                    NewRouteStr.Add("0")
                    NewRoute.Add(EntCrossList(0))
                    NewRouteStr.Add(IIf(Str = "0", "0", "1"))

                    ' Same rebasing as in B_Right, measured to EntCrossList(1).
                    Dim StrClm As String() = Split(Str, ",")
                    Dim Pick As Boolean = False
                    For Each itm In StrClm
                        Dim ItmSep = Split(Common.SeparateClm(itm), "\")
                        Select Case ItmSep(0)
                            Case Is = "R", "0", "1"
                                Pick = True
                                Exit For
                            Case Is = "H"
                                Dim ShiftV As Double = ModuleOutPut.PickPnt(i - 1).X - EntCrossList(1).X
                                HH = Val(ItmSep(1)) - ShiftV
                                Continue For
                            Case Is = "V"
                                Dim ShiftV As Double = ModuleOutPut.PickPnt(i - 1).Y - EntCrossList(1).Y
                                VV = Val(ItmSep(1)) - ShiftV
                                Continue For
                        End Select
                    Next
                    If Pick Then
                        NewRoute.Add(EntCrossList(1))
                        NewRouteStr.Add(Str)
                    Else
                        NewRoute.Add(EntCrossList(1))
                        NewRouteStr.Add(Join({StrClm(0), "H" & HH, "V" & VV}, ","))
                    End If
                    NewRoute.Add(EntCrossList(1).ShiftPnt(Ret, 0))
                    NewRouteStr.Add(IIf(Str = "0", "0", "1"))
                Else
                    '規定に該当せず
                End If
                ' Runs for every crossing count, including 0 or more than 2, which add no crossing
                ' points themselves.
                IsIn = CheckBorder(ModuleOutPut.PickPnt(i).X, XThreshold, True)
                If IsIn Then
                    Dim StrClm As String() = Split(Str, ",")
                    Dim Pick As Boolean = False
                    For j = 0 To UBound(StrClm)
                        Dim Item As String = StrClm(j)
                        If Item = "0" Or Item = "1" Then
                            Pick = True
                            Exit For
                        End If
                        Dim ItmSep = Split(Common.SeparateClm(Item), "\")
                        Select Case ItmSep(0)
                            Case Is = "R"
                                Pick = True
                                Exit For
                            Case Is = "H"
                                ' The shift is zero when nothing crossed, so H keeps the value
                                ' from the code string.
                                Dim ShiftV As Double = If(EntCrossList.Count = 0, 0.0, ModuleOutPut.PickPnt(i - 1).X - EntCrossList(EntCrossList.Count - 1).X)
                                H = Val(ItmSep(1)) - ShiftV
                                Continue For
                            Case Is = "V"
                                Dim ShiftV As Double = If(EntCrossList.Count = 0, 0.0, ModuleOutPut.PickPnt(i - 1).Y - EntCrossList(EntCrossList.Count - 1).Y)
                                V = Val(ItmSep(1)) - ShiftV
                                Continue For
                        End Select
                    Next
                    If Pick Then
                        NewRoute.Add(ModuleOutPut.PickPnt(i))
                        NewRouteStr.Add(Str)
                    Else
                        NewRoute.Add(ModuleOutPut.PickPnt(i))
                        NewRouteStr.Add(Join({StrClm(0), "H" & H, "V" & V}, ","))
                    End If
                End If
            End If
        Next
        ' SetRouteData receives the rebuilt points, their code strings and one empty entry per
        ' point.
        Dim Dummy(NewRoute.Count - 1) As String
        SetRouteData(NewRoute, NewRouteStr, Dummy.ToList)
        Exit Sub
    End Sub
#End Region


End Class
