' Holds the route-editing helpers that rebuild the picked tool path, PickPnt, around a horizontal
' Y threshold. B_Up and B_Down both walk consecutive point pairs against the matching entities
' from GetEntFromPickPnt and intersect each entity with a threshold line. At each crossing they
' insert the crossing and a retreat point offset by a user margin, and rewrite the stored path
' codes. Both hand the new lists to SetRouteData, which snapshots the old state with SetOld before
' replacing PickPnt, IncH, IncV, PathCode, PathCodeSelect and ExtPathCode and refreshing the
' display. CheckBorder and GetOtherEdge are small geometric helpers.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq
Imports VB = Microsoft.VisualBasic
Partial Public Class EditForm
    Inherits Form

    '-----------------------------------------------------------------------------------------
    Private Function GetOtherEdge(ByVal VarEnt As EntDraw, ByVal VarPos As Point2D) As Point2D

        ' Only LINE and ARC entities are handled; any other type falls through to the empty
        ' Point2D returned at the end.
        Select Case VarEnt.EntType
            Case "LINE", "ARC"
                Dim D1 As Double
                Dim D2 As Double
                D1 = VarPos.Distance(VarEnt.PosStart)
                D2 = VarPos.Distance(VarEnt.PosEnd)

                ' Given one endpoint of the entity within ErrRng, returns a clone of the opposite
                ' endpoint, so the caller cannot alter the entity through the result.
                If VarPos.Distance(VarEnt.PosStart) <= ErrRng Then
                    Return CType(VarEnt.PosEnd.Clone, Point2D)
                ElseIf VarPos.Distance(VarEnt.PosEnd) <= ErrRng Then
                    Return CType(VarEnt.PosStart.Clone, Point2D)
                Else
                    If TgrDebug Then
                        Stop
                    End If
                End If
        End Select

        ' Reached when the entity type is unsupported or VarPos matches neither endpoint within
        ' ErrRng, so callers get a default point rather than Nothing.
        Return New Point2D

    End Function
    '---------------------------------------------------------------------------------------------
    Private Sub SetRouteData(ByVal Pnt As List(Of Point2D), ByVal P_Code As List(Of String), Optional ByVal Ext As List(Of String) = Nothing)

        ' Pnt and P_Code are read by the same index, so P_Code must hold at least as many entries
        ' as Pnt.
        Dim MaxN As Integer = Pnt.Count - 1
        Dim PntAr As New List(Of Point2D)
        Dim IncHAr As New List(Of Boolean)
        Dim IncVAr As New List(Of Boolean)
        Dim PnlNo As New List(Of String)
        Dim P_Select As New List(Of Integer)
        Dim E_Code As New List(Of String)
        Dim ExtCount As Integer

        ' Without Ext, every point gets an empty extension code. The IncH, IncV and selection
        ' flags are all reset to 0/False, and each path uses its first tab-separated alternative.
        If Ext Is Nothing Then
            For I As Integer = 0 To MaxN
                PntAr.Add(Pnt(I))
                PnlNo.Add(P_Code(I))
                IncHAr.Add(0)
                IncVAr.Add(0)
                P_Select.Add(0)
                E_Code.Add("")
            Next
        Else
            For I As Integer = 0 To MaxN
                PntAr.Add(Pnt(I))
                PnlNo.Add(P_Code(I))
                IncHAr.Add(0)
                IncVAr.Add(0)
                P_Select.Add(0)
            Next
            ' Ext is assigned as it stands, so the caller is responsible for giving it one entry
            ' per point.
            E_Code = Ext
        End If

        ' SetOld runs before any shared list is replaced, so the previous route is captured first.
        SetOld()
        PickPnt = PntAr
        IncH = IncHAr
        IncV = IncVAr
        PathCode = PnlNo
        PathCodeSelect = P_Select
        ExtPathCode = E_Code
        RefreshOutPut()                 '再表示

        'カーソルを移動
        ExtCount = VB.Len(PntList.RichTextBox1.Text)
        ' Places the caret at the end of the point-list text after the refresh has rewritten it.
        PntList.RichTextBox1.SelectionStart = ExtCount
        PntList.RichTextBox1.SelectionLength = 0

        'インデックス反転
        PntList.IndexChange()

    End Sub

    '-----------------------------------------------------------------------------------------
    '変数が境界を超えているかを判定する
    Private Function CheckBorder(ByVal Var As Double, ByVal Border As Double, ByVal FlgPlus As Boolean) As Boolean

        ' With FlgPlus both values are negated, which turns the test from "at or below" into "at
        ' or above". For example, Var 5 and Border 3 give False normally, but True with FlgPlus
        ' because -5 < -3.
        If FlgPlus Then
            Var *= -1
            Border *= -1
        End If

        ' HoboEq accepts near-equal values, so a point lying on the border counts as crossing it
        ' in both directions.
        If Var < Border Then
            Return True
        ElseIf HoboEq(Var, Border) Then
            Return True
        End If

        Return False

    End Function
    '-----------------------------------------------------------------------------------------
    '「B↑」設定時に分割したルートを保存します。
    Private Sub B_Up()

        Dim MaxN As Integer
        Dim Pt As Point2D
        Dim NextPt As Point2D
        Dim NewPosEnt() As String

        Dim I As Integer
        Dim HFrm As Double
        Dim VFrm As Double
        Dim HTo As Double
        Dim VTo As Double
        Dim AddArr As List(Of Point2D)
        Dim AddPath As List(Of String)

        ' An empty or missing route leaves everything unchanged, and SetOld is not called.
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        Dim Pool As List(Of EntDraw) = GetEntFromPickPnt()
        ' The default offered is the lowest Y of the route's entities, converted by NcdPosY for
        ' display.
        Dim Thre As Double = Val(NumInput(Geom.KeyAbsArray(1) & "軸しきい値を設定してください(ワーク境界面)", NcdPosY(GetMinY(Pool)), 1))
        ' Converts the entered value into internal coordinates. For example, an entry of 10 with
        ' AxisRngArr(1) = 2 and a Y offset of 1 gives 10 * 0.5 + 1 = 6.
        Thre *= (1 / Geom.AxisRngArr(1))
        Thre += GetOffSet()(1)

        Dim Margin As Single = CSng(Val(NumInput("退避マージンをセットしてください(半値)", "0.5", 1)))
        ' The margin is negated, so retreat points are placed below the threshold by the entered
        ' half-value.
        Dim ShiftMargin As Single = -(Margin)

        'しきい値の位置に判定ラインを作成
        Dim LnCross As EntDraw = XY_Line(GetMinX(Pool), Thre, GetMaxX(Pool), Thre)
        ' The threshold line spans the full X range of the route's entities, so every entity can
        ' reach it.
        AddArr = New List(Of Point2D)
        AddPath = New List(Of String)
        Dim FlgOver As Boolean

        ' FlgOver tracks whether the current position is at or above the threshold. Only such
        ' points are kept as cutting points.
        If PickPnt(0).Y > Thre Then
            FlgOver = True
        Else
            If HoboEq(PickPnt(0).Y, Thre) Then
                FlgOver = True
            End If
        End If

        If FlgOver Then
            AddArr.Add(PickPnt(0))
            AddPath.Add("0")
        End If

        '描画位置からラインの交点を算出->交点があれば新しい線を作成（それぞれの端点から）
        MaxN = UBound(PickPnt.ToArray)

        ' Segment N runs from PickPnt(N - 1) to PickPnt(N) and is paired with Pool(N - 1), so Pool
        ' needs at least PickPnt.Count - 1 entries.
        For N As Integer = 1 To MaxN '交点算出(for文なのは座標依存数だけ配列で処理するため)
            Dim Ent As EntDraw = Pool((N - 1))
            Dim CrossPt As List(Of Point2D) = EntCrossByEnt(Ent, LnCross, True) '交点

            '端点の交点はカットする
            Dim ListPt As List(Of Point2D) = CrossPt.ToList
            ' The loop iterates a copy (ListPt) because removing items from CrossPt while
            ' enumerating it directly would throw.
            For Each ItemPt In ListPt
                If IsOnPoint(ItemPt, PickPnt(N - 1)) Then
                    CrossPt.Remove(ItemPt)
                End If
                If IsOnPoint(ItemPt, PickPnt(N)) Then
                    CrossPt.Remove(ItemPt)
                End If
            Next

            '曖昧判定

            Dim RepPath As String = Split(PathCode(N), vbTab)(PathCodeSelect(N))
            Pt = PickPnt(N - 1)
            NextPt = PickPnt(N)

            '現在の判定ラインより上を通過して来た
            If CheckEntOn(LnCross, Pt) And CheckEntOn(LnCross, NextPt) And CheckBorder(Ent.MidWay.Y, Thre, True) And FlgOver And CrossPt.Count <> 0 Then
                AddArr.Add(PickPnt(N))
                AddPath.Add(RepPath)
                FlgOver = True

            Else

                '現在の↓の境界を通過
                If CrossPt.Count = 1 And FlgOver Then
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(RepPath)
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                ElseIf CrossPt.Count = 1 And Not FlgOver Then
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add("0")
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                ElseIf CrossPt.Count = 2 And FlgOver Then
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(RepPath)
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                    AddArr.Add(CrossPt(1).ShiftPnt(0, ShiftMargin))
                    AddPath.Add("0")
                    AddArr.Add(CrossPt(1))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                ElseIf CrossPt.Count = 2 And Not FlgOver Then
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add("0")
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                    ' The path code is comma-separated tokens. Each token's kind is the first
                    ' field after SeparateClm and a backslash split.
                    Dim RepPathXY() As String = Split(RepPath, ",")
                    Dim FreePath As Boolean = False
                    For I = 0 To UBound(RepPathXY)

                        Dim RepPathES() As String = Split(SeparateClm(RepPathXY(I)), "\")
                        Select Case RepPathES(0)
                            Case "R", "0", "1"
                                '任意位置を含むルートは全て任意位置とする場合
                                FreePath = True
                            Case "H"
                                ' H and V values are rebased from the previous point to the second
                                ' crossing. For example, H\5 with previous X 12 and crossing X 10
                                ' gives 5 - (12 - 10) = 3.
                                Dim Dis As Double = PickPnt(N - 1).X - CrossPt(1).X
                                HFrm = Val(RepPathES(1)) - Dis
                            Case "V"
                                Dim Dis As Double = PickPnt(N - 1).Y - CrossPt(1).Y
                                VFrm = Val(RepPathES(1)) - Dis
                        End Select

                        If FreePath Then Exit For

                    Next

                    ' Any R, 0 or 1 token keeps the original code unchanged. Otherwise the code is
                    ' rebuilt from its first token plus the rebased H and V values.
                    If FreePath Then
                        AddArr.Add(CrossPt(1))
                        AddPath.Add(RepPath)
                    Else
                        AddArr.Add(CrossPt(1))
                        AddPath.Add(Join({RepPathXY(0), "H" & HFrm, "V" & VFrm}, ","))
                    End If

                    AddArr.Add(CrossPt(1).ShiftPnt(0, ShiftMargin))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                End If

                '現在の判定ラインより上を通過して来る
                FlgOver = PickPnt(N).Y > Thre
                If HoboEq(PickPnt(N).Y, Thre) Then
                    FlgOver = True
                End If

                ' FlgOver has just been recomputed from the segment's end point, so the end point
                ' is added only when it sits at or above the threshold.
                If FlgOver Then
                    Dim RepPathXY() As String = Split(RepPath, ",")
                    ' Offsets are rebased from the last crossing on this segment, or from the
                    ' previous point when the segment had no crossing.
                    Dim RefPt As Point2D = If(CrossPt.Count = 0, PickPnt(N - 1), CrossPt(CrossPt.Count - 1))
                    Dim FreePath As Boolean = False
                    For I = 0 To UBound(RepPathXY)
                        ' A bare "0" or "1" token marks the path as free, and the code is then
                        ' copied without rebasing.
                        If RepPathXY(I) = "0" Or RepPathXY(I) = "1" Then
                            FreePath = True
                            Exit For
                        End If
                        Dim RepPathES() As String = Split(SeparateClm(RepPathXY(I)), "\")
                        Select Case RepPathES(0)
                            Case "R"
                                FreePath = True
                                Exit For
                            Case "H"
                                Dim Dis As Double = PickPnt(N - 1).X - RefPt.X
                                HTo = Val(RepPathES(1)) - Dis
                            Case "V"
                                Dim Dis As Double = PickPnt(N - 1).Y - RefPt.Y '座標は基本進捗ごとに比例するので進捗は関係ない
                                VTo = Val(RepPathES(1)) - Dis
                        End Select
                    Next

                    If FreePath Then
                        AddArr.Add(PickPnt(N))
                        AddPath.Add(RepPath)
                    Else
                        '相対座標としてオフセットを保存する時
                        AddArr.Add(PickPnt(N))
                        AddPath.Add(Join({RepPathXY(0), "H" & HTo, "V" & VTo}, ","))
                    End If
                End If

            End If

        Next

        ' ReDim gives one Nothing entry per new point, so ExtPathCode is cleared to the new
        ' length.
        ReDim NewPosEnt(AddArr.Count - 1)
        SetRouteData(AddArr, AddPath, NewPosEnt.ToList)

    End Sub
    '-----------------------------------------------------------------------------------------
    '「B↓」設定時に分割したルートを保存します。
    Private Sub B_Down()

        Dim MaxN As Integer

        Dim OverFlg As Boolean
        Dim NextPt As Point2D
        Dim Pt As Point2D
        Dim NewPosEnt() As String
        Dim I As Integer
        Dim HFrm As Double
        Dim VFrm As Double
        Dim HTo As Double
        Dim VTo As Double
        Dim AddArr As List(Of Point2D)
        Dim AddPath As List(Of String)

        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub

        Dim BeforeFlg As Boolean = False '前座標の位置が現在の進捗でどうだったかを管理する変数

        Dim Pool As List(Of EntDraw) = GetEntFromPickPnt()
        ' This is the mirror of B_Up. The default threshold is the highest Y of the entities, and
        ' the region kept is at or below the threshold.
        Dim Thre As Double = Val(NumInput(Geom.KeyAbsArray(1) & "軸しきい値を設定してください(ワーク境界面)", NcdPosY(GetMaxY(Pool)), 1))
        Thre *= (1 / Geom.AxisRngArr(1))
        Thre += GetOffSet()(1)

        Dim Margin As Single = CSng(Val(NumInput("退避マージンをセットしてください(半値)", "0.5", 1)))
        ' The margin stays positive here, so retreat points sit above the threshold.
        Dim ShiftMargin As Single = Margin

        'しきい値の位置に判定ラインを作成
        Dim LnCross As EntDraw = XY_Line(GetMinX(Pool), Thre, GetMaxX(Pool), Thre)
        AddArr = New List(Of Point2D)
        AddPath = New List(Of String)
        ' BeforeFlg is True when the start point is at or below the threshold. The start point is
        ' then added with code "0", because OverFlg is never set in this method.
        BeforeFlg = CheckBorder(PickPnt(0).Y, Thre, False)
        If BeforeFlg Then
            AddArr.Add(PickPnt(0))
            AddPath.Add(IIf(OverFlg, "1", "0"))
        End If

        '描画位置からラインの交点を算出->交点があれば新しい線を作成（それぞれの端点から）
        MaxN = UBound(PickPnt.ToArray)

        For N As Integer = 1 To MaxN '交点算出(for文なのは座標依存数だけ配列で処理するため)
            Dim Ent As EntDraw = Pool((N - 1))
            Dim CrossPt As List(Of Point2D) = EntCrossByEnt(Pool(N - 1), LnCross, True) '交点

            '端点の交点はカットする
            Dim ListPt As List(Of Point2D) = CrossPt.ToList
            For Each ItemPt In ListPt
                If IsOnPoint(ItemPt, PickPnt(N - 1)) Then
                    CrossPt.Remove(ItemPt)
                End If
                If IsOnPoint(ItemPt, PickPnt(N)) Then
                    CrossPt.Remove(ItemPt)
                End If
            Next

            '連続線などで有効点が２つの場合、それに重複している線も削除対象とする
            If CrossPt.Count = 2 Then
                ' Two remaining crossings at the same position are treated as none, so a segment
                ' that only touches the line is not split.
                If ChkZero(CrossPt(0).Distance(CrossPt(1))) Then
                    CrossPt = New List(Of Point2D)
                End If
            End If

            Dim RepPath As String = Split(PathCode(N), vbTab)(PathCodeSelect(N))
            Pt = PickPnt(N - 1)
            NextPt = PickPnt(N)

            '曖昧判定

            If CheckEntOn(LnCross, Pt) And CheckEntOn(LnCross, NextPt) And CheckBorder(Ent.MidWay.Y, Thre, True) And BeforeFlg And CrossPt.Count <> 0 Then
                AddArr.Add(PickPnt(N))
                AddPath.Add(RepPath)
                BeforeFlg = True
            Else

                ' The insertion pattern matches B_Up's branches, but "inside" now means at or
                ' below the threshold and the retreat offset is upward.
                If CrossPt.Count = 1 And BeforeFlg Then
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(RepPath)
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                ElseIf CrossPt.Count = 1 And Not BeforeFlg Then
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add("0")
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                ElseIf CrossPt.Count = 2 And BeforeFlg Then
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(RepPath)
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                    AddArr.Add(CrossPt(1).ShiftPnt(0, ShiftMargin))
                    AddPath.Add("0")
                    AddArr.Add(CrossPt(1))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                ElseIf CrossPt.Count = 2 And Not BeforeFlg Then
                    AddArr.Add(CrossPt(0).ShiftPnt(0, ShiftMargin))
                    AddPath.Add("0")
                    AddArr.Add(CrossPt(0))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                    Dim RepPathXY() As String = Split(RepPath, ",")
                    Dim FreePath As Boolean = False
                    For I = 0 To UBound(RepPathXY)

                        Dim RepPathES() As String = Split(SeparateClm(RepPathXY(I)), "\")
                        Select Case RepPathES(0)
                            ' Here Exit For leaves the token loop directly at the first free-path
                            ' token, so the later tokens are not examined.
                            Case "R", "0", "1"
                                FreePath = True
                                Exit For
                            Case "H"
                                Dim Dis As Double = PickPnt(N - 1).X - CrossPt(1).X
                                HFrm = Val(RepPathES(1)) - Dis
                            Case "V"
                                Dim Dis As Double = PickPnt(N - 1).Y - CrossPt(1).Y
                                VFrm = Val(RepPathES(1)) - Dis
                        End Select

                        If FreePath Then Exit For

                    Next

                    If FreePath Then
                        AddArr.Add(CrossPt(1))
                        AddPath.Add(RepPath)
                    Else
                        AddArr.Add(CrossPt(1))
                        AddPath.Add(Join({RepPathXY(0), "H" & HFrm, "V" & VFrm}, ","))
                    End If

                    AddArr.Add(CrossPt(1).ShiftPnt(0, ShiftMargin))
                    AddPath.Add(IIf(RepPath = "0", "0", "1"))

                End If

                ' BeforeFlg is recomputed from the segment's end point, and it decides both
                ' whether that point is kept and the state for the next segment.
                BeforeFlg = CheckBorder(PickPnt(N).Y, Thre, False)
                If BeforeFlg Then
                    Dim RepPathXY() As String = Split(RepPath, ",")
                    ' The end point's H and V offsets are rebased from the last crossing, or from
                    ' the previous point when the segment had no crossing.
                    Dim RefPt As Point2D = If(CrossPt.Count = 0, PickPnt(N - 1), CrossPt(CrossPt.Count - 1))
                    Dim FreePath As Boolean = False
                    For I = 0 To UBound(RepPathXY)
                        If RepPathXY(I) = "0" Or RepPathXY(I) = "1" Then
                            FreePath = True
                            Exit For
                        End If
                        Dim RepPathES() As String = Split(SeparateClm(RepPathXY(I)), "\")
                        Select Case RepPathES(0)
                            Case "R"
                                FreePath = True
                                Exit For
                            Case "H"
                                Dim Dis As Double = PickPnt(N - 1).X - RefPt.X
                                HTo = Val(RepPathES(1)) - Dis
                            Case "V"
                                Dim Dis As Double = PickPnt(N - 1).Y - RefPt.Y '座標は基本進捗ごとに比例するので進捗は関係ない
                                VTo = Val(RepPathES(1)) - Dis
                        End Select
                    Next

                    If FreePath Then
                        AddArr.Add(PickPnt(N))
                        AddPath.Add(RepPath)
                    Else
                        '相対座標としてオフセットを保存する時
                        AddArr.Add(PickPnt(N))
                        AddPath.Add(Join({RepPathXY(0), "H" & HTo, "V" & VTo}, ","))
                    End If
                End If

            End If

        Next

        ' Every point receives a Nothing extension entry before SetRouteData replaces the route
        ' and refreshes the display.
        ReDim NewPosEnt(AddArr.Count - 1)
        SetRouteData(AddArr, AddPath, NewPosEnt.ToList)

    End Sub

End Class
