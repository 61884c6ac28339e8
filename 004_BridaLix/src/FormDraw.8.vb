Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

#Region "Form内処理"

    ''' <summary>
    ''' Row i of the text is a vertex: EnL(i-1) is the element ending there and EnL(i) the element
    ''' starting there, so the first and last rows each see only one element. Lines move VarOffSet
    ''' along their left normal (line angle + 90°), while arcs keep their centre and change radius
    ''' by +VarOffSet or -VarOffSet, depending on which arc end touches the vertex.
    ''' </summary>
    Private Function OffSetLeftXac(ByVal VarXac As String, ByVal VarOffSet As Single) As String
        Dim TDat() As String = Split(VarXac, vbCrLf)
        Dim EnL As List(Of EntDraw) = GetEntFromXac(VarXac)
        Dim O As New List(Of String)
        For i = 0 To UBound(TDat)
            Dim D() = Split(TDat(i), vbTab)
            Dim P As Point2D = CreatePosXY(Val(D(0)), Val(D(1)))
            Select Case i
                Case 0 '先頭
                    With EnL(0)
                        Select Case .EntType
                            Case "ARC"
                                ' If the arc's end point sits on the first vertex, the radius
                                ' grows and the start row is taken at EndAngle; otherwise the
                                ' radius shrinks and StartAngle is used. With radius 5 and offset
                                ' 1, the result is 6 or 4.
                                Dim ChkS As Boolean = ChkOnXY(.PosEnd, P)
                                Dim R As Double = .Radius + IIf(ChkS, VarOffSet, -VarOffSet)
                                Dim cX As Double = .Pos(0).X
                                Dim cY As Double = .Pos(0).Y
                                Dim XaChu As String = IIf(ChkS, Math.Cos(.EndAngle) * R + cX, Math.Cos(.StartAngle) * R + cX) & "a"
                                XaChu &= vbTab & IIf(ChkS, Math.Sin(.EndAngle) * R + cY, Math.Sin(.StartAngle) * R + cY) & "a"
                                ' The first row always carries code 0.
                                XaChu &= vbTab & "0"
                                O.Add(XaChu)
                            Case "LINE"
                                ' Left normal example: the line (0,0)-(10,0) has LineAng 0, so
                                ' with offset 2 its start moves to about (0,2).
                                Dim AngS As Double = .LineAng + Math.PI * 0.5
                                Dim X1 As Double = Math.Cos(AngS) * VarOffSet + .PosStart.X
                                Dim Y1 As Double = Math.Sin(AngS) * VarOffSet + .PosStart.Y
                                Dim XaChu As String = X1 & "a" & vbTab & Y1 & "a" & vbTab & "0"
                                O.Add(XaChu)
                        End Select
                    End With
                ' Last row: only EnL(i-1) is offset. An arc row gets "2,R" or "3,R" plus the new
                ' radius; GetExAng resolves code 2 with GetCenterCW and code 3 with GetCenterCCW.
                Case UBound(TDat) '最後
                    With EnL(i - 1)
                        Select Case .EntType
                            Case "ARC"
                                Dim ChkS As Boolean = ChkOnXY(.PosStart, P)
                                Dim R As Double = .Radius + IIf(ChkS, VarOffSet, -VarOffSet)
                                Dim cX As Double = .Pos(0).X
                                Dim cY As Double = .Pos(0).Y
                                Dim XaChu As String = IIf(ChkS, Math.Cos(.StartAngle) * R + cX, Math.Cos(.EndAngle) * R + cX) & "a"
                                XaChu &= vbTab & IIf(ChkS, Math.Sin(.StartAngle) * R + cY, Math.Sin(.EndAngle) * R + cY) & "a"
                                XaChu &= vbTab & IIf(ChkS, "2,R" & R, "3,R" & R)
                                O.Add(XaChu)
                            Case "LINE"
                                Dim AngE As Double = .LineAng + Math.PI * 0.5
                                ' The code is 1 when L_Width >= 0 and 0 otherwise, the same rule
                                ' used for NextCode and PrevCode below.
                                O.Add(Math.Cos(AngE) * VarOffSet + .PosEnd.X & "a" & vbTab &
                                              Math.Sin(AngE) * VarOffSet + .PosEnd.Y & "a" & vbTab & IIf(.L_Width >= 0, "1", "0"))
                        End Select
                    End With
                ' Middle vertex: the offset geometry is built on Clone results, while the ChkOnXY
                ' tests against P use the elements from EnL.
                Case Else
                    Dim EntN As EntDraw = EnL(i)
                    Dim EntNC As EntDraw = EntN.Clone
                    Dim NextCode As Integer = 0 '次の開始点
                    Dim EntN1 As EntDraw
                    Dim EntN1C As EntDraw
                    Dim PrevCode As Integer = 0
                    Select Case EntN.EntType
                        Case "ARC"
                            Dim ChkS As Boolean = ChkOnXY(EntN.PosEnd, P)
                            ' NextCode 2 means the current arc's end touches the vertex; it later
                            ' chooses which end of the offset current element the corner arc
                            ' reaches.
                            NextCode = IIf(ChkS, 2, 3)
                            Dim R As Double = EntN.Radius + IIf(ChkS, VarOffSet, -VarOffSet)
                            EntNC.Radius = R
                        Case "LINE" '実体入力データ（OFFSET前の要素）
                            ' NextCode stays 0 for a line with negative L_Width.
                            If EntN.L_Width >= 0 Then NextCode = 1
                            Dim AngS As Double = EntN.LineAng + Math.PI * 0.5
                            Dim X1 As Double = Math.Cos(AngS) * VarOffSet
                            Dim Y1 As Double = Math.Sin(AngS) * VarOffSet
                            RefEntMove(EntNC, X1, Y1)
                    End Select
                    EntN1 = EnL(i - 1)
                    EntN1C = EntN1.Clone
                    Select Case EntN1.EntType
                        Case "ARC"
                            ' For the previous arc the test uses its start point: start on the
                            ' vertex gives a larger radius and code 2.
                            Dim ChkE As Boolean = ChkOnXY(EntN1.PosStart, P)
                            PrevCode = IIf(ChkE, 2, 3)
                            Dim R As Double = EntN1.Radius + IIf(ChkE, VarOffSet, -VarOffSet)
                            Dim cP As Point2D = CreatePosXY(Math.Cos(EntN1.StartAngle) * R + EntN1.Pos(0).X,
                                                       Math.Sin(EntN1.StartAngle) * R + EntN1.Pos(0).Y)
                            Dim cPE As Point2D = CreatePosXY(Math.Cos(EntN1.EndAngle) * R + EntN1.Pos(0).X,
                                                       Math.Sin(EntN1.EndAngle) * R + EntN1.Pos(0).Y)
                            ' If either offset end of the previous arc already coincides with an
                            ' end of the offset current element, no intersection is computed; that
                            ' point is written with the previous arc's code and radius, and the
                            ' next row is processed.
                            If ChkOnXY(cP, EntNC.PosStart) Or ChkOnXY(cP, EntNC.PosEnd) Then
                                O.Add(cP.X & "a" & vbTab & cP.Y & "a" & vbTab & IIf(ChkE, "2,R" & R, "3,R" & R))
                                Continue For
                            ElseIf ChkOnXY(cPE, EntNC.PosStart) Or ChkOnXY(cPE, EntNC.PosEnd) Then
                                O.Add(cPE.X & "a" & vbTab & cPE.Y & "a" & vbTab & IIf(ChkE, "2,R" & R, "3,R" & R))
                                Continue For
                            Else '円弧×円弧
                                ' Neither end meets, so only the radius is changed and the
                                ' intersection below works on both offset arcs.
                                EntN1C.Radius = R
                            End If

                        Case "LINE" '前の要素
                            If EntN1.L_Width >= 0 Then PrevCode = 1
                            Dim AngE As Double = EntN1.LineAng + Math.PI * 0.5
                            Dim X1 As Double = Math.Cos(AngE) * VarOffSet
                            Dim Y1 As Double = Math.Sin(AngE) * VarOffSet
                            RefEntMove(EntN1C, X1, Y1)
                            ' This is the same shortcut for a previous line: its shifted end is
                            ' compared with the offset current element.
                            If ChkOnXY(EntN1C.PosEnd, EntNC.PosStart) Or ChkOnXY(EntN1C.PosEnd, EntNC.PosEnd) Then
                                O.Add(EntN1C.PosEnd.X & "a" & vbTab & EntN1C.PosEnd.Y & "a" & vbTab & PrevCode.ToString("0"))
                                Continue For
                            End If
                    End Select
                    Dim CrL As List(Of Point2D) = EntCrossByEnt(EntNC, EntN1C, False) '交点の計算

                    ' A Nothing result is treated the same as no intersections.
                    If CrL Is Nothing Then CrL = New List(Of Point2D)
                    ' With no crossing, two rows are written. The first is the end of the previous
                    ' offset element (its start when PrevCode is 2) with its code. The second is
                    ' the start of the current offset element (its end when NextCode is 2),
                    ' reached by an arc of radius |VarOffSet|: code 2 for a positive offset, 3 for
                    ' a negative one, so an offset of -1.5 gives "3,R1.5".
                    If CrL.Count = 0 Then
                        Dim XaChu As String = EntN1C.PosEnd.X & "a" & vbTab & EntN1C.PosEnd.Y & "a" & vbTab & PrevCode.ToString("0")
                        If PrevCode = 2 Then XaChu = EntN1C.PosStart.X & "a" & vbTab & EntN1C.PosStart.Y & "a" & vbTab & PrevCode.ToString("0")
                        If PrevCode = 2 Or PrevCode = 3 Then XaChu &= ",R" & EntN1C.Radius
                        O.Add(XaChu)
                        Dim XaChu2 As String = EntNC.PosStart.X & "a" & vbTab & EntNC.PosStart.Y & "a" & vbTab
                        If NextCode = 2 Then XaChu2 = EntNC.PosEnd.X & "a" & vbTab & EntNC.PosEnd.Y & "a" & vbTab
                        XaChu2 &= IIf(VarOffSet > 0, "2,R", "3,R") & Math.Abs(VarOffSet)
                        O.Add(XaChu2)
                    Else
                        ' Only the first intersection CrL(0) is used. The row's code describes the
                        ' segment arriving here, so the current element's own code is written at
                        ' the next vertex.
                        Dim XaChu As String = CrL(0).X & "a" & vbTab & CrL(0).Y & "a" & vbTab & PrevCode.ToString("0")
                        If PrevCode = 2 Or PrevCode = 3 Then XaChu &= ",R" & EntN1C.Radius
                        O.Add(XaChu)
                    End If

            End Select

        Next
        '出力
        Return Join(O.ToArray, vbCrLf)
    End Function


    ''' <summary>XY配列と文字列配列をXaChuフォーマットのデータへ変換</summary>
    Private Function XacConvert(ByVal PP As List(Of Point2D), ByVal PC As List(Of String), Optional ByVal PS As List(Of Integer) = Nothing) As String
        '最後の要素数
        Dim n As Integer = PP.Count - 1
        '変換不可の場合の処理
        If n = 0 Then Return ""
        '最終スタート位置配列取得
        If PS Is Nothing Then PS = (New Integer(n) {}).ToList
        '変換処理
        Dim O As New List(Of String)
        ' A single point (n = 0) has already returned "". An empty list gives n = -1, skips this
        ' loop, and Join returns "". When PS is omitted it holds n+1 zeros, so field 0 of every PC
        ' entry is chosen.
        For i = 0 To PP.Count - 1
            Dim P As Point2D = PP(i)
            Dim XaChu As String = P.X & ("a" & vbTab & P.Y & "a")
            Dim D() As String = Split(PC(i), vbTab)
            ' PC(i) holds tab-separated code alternatives and PS(i) selects one; each row ends
            ' with a trailing tab. For example, PC "0<tab>2,R5" with PS 1 gives
            ' "Xa<tab>Ya<tab>2,R5<tab>".
            XaChu &= vbTab & D(PS(i)) & vbTab
            O.Add(XaChu)
        Next
        '出力
        Return Join(O.ToArray, vbCrLf)
    End Function

    '終点の出口角度
    Private Function GetExAng(ByVal ID As Integer) As Double
        ' PathCode(ID) describes the segment from PickPnt(ID-1) to PickPnt(ID), so ID must be at
        ' least 1. PathCodeSelect(ID) picks one tab-separated alternative, which is split at
        ' commas into a code, then either "R<radius>" or two centre offsets. Arc codes must carry
        ' that second field.
        Dim D() As String = Split(Split(PathCode(ID), vbTab)(PathCodeSelect(ID)), ",")
        Dim Ang As Double = Double.NaN
        ' Codes other than 0 to 3 return NaN.
        Select Case Val(D(0))
            Case 0, 1
                Ang = GetAng(PickPnt(ID).X - PickPnt(ID - 1).X, PickPnt(ID).Y - PickPnt(ID - 1).Y)
            Case 2
                If D(1).Substring(0, 1) = "R" Then
                    ' Radius form: the exit tangent is the centre-to-end direction minus 90° for
                    ' code 2 (clockwise centre) and plus 90° for code 3.
                    Dim cP As Point2D = GetCenterCW(PickPnt(ID - 1), PickPnt(ID), Val(D(1).Substring(1)))
                    Ang = Common.AngMod(GetAng(PickPnt(ID).X - cP.X, PickPnt(ID).Y - cP.Y) - Math.PI * 0.5)
                Else
                    ' Offset form: D(1) and D(2) after their first character locate the centre
                    ' relative to the segment start. dX and dY run from the end point to the
                    ' centre, so negating them gives centre-to-end. For start (0,0), offset (5,0)
                    ' and end (10,0): dX = -5, GetAng(5,0) = 0, and the exit is -90° before
                    ' Common.AngMod.
                    Dim dX As Double = PickPnt(ID - 1).X + Val(D(1).Substring(1)) - PickPnt(ID).X
                    Dim dY As Double = PickPnt(ID - 1).Y + Val(D(2).Substring(1)) - PickPnt(ID).Y
                    Ang = Common.AngMod(GetAng(-dX, -dY) - Math.PI * 0.5)
                End If
            Case 3
                If D(1).Substring(0, 1) = "R" Then
                    Dim cP As Point2D = GetCenterCCW(PickPnt(ID - 1), PickPnt(ID), Val(D(1).Substring(1)))
                    Ang = Common.AngMod(GetAng(PickPnt(ID).X - cP.X, PickPnt(ID).Y - cP.Y) + Math.PI * 0.5)
                Else
                    Dim dX As Double = PickPnt(ID - 1).X + Val(D(1).Substring(1)) - PickPnt(ID).X
                    Dim dY As Double = PickPnt(ID - 1).Y + Val(D(2).Substring(1)) - PickPnt(ID).Y
                    Ang = Common.AngMod(GetAng(-dX, -dY) + Math.PI * 0.5)
                End If
        End Select
        Return Ang
    End Function

    '始点の入口角度
    Private Function GetInAng(ByVal ID As Integer) As Double
        ' The entry angle belongs to the segment leaving PickPnt(ID), whose code is stored at
        ' ID+1, so index ID+1 must exist in PathCode, PathCodeSelect and PickPnt.
        Dim D() As String = Split(Split(PathCode(ID + 1), vbTab)(PathCodeSelect(ID + 1)), ",")
        Dim Ang As Double = Double.NaN
        Select Case Val(D(0))
            Case 0, 1
                Ang = GetAng(PickPnt(ID + 1).X - PickPnt(ID).X, PickPnt(ID + 1).Y - PickPnt(ID).Y)
            Case 2
                If D(1).Substring(0, 1) = "R" Then
                    Dim cP As Point2D = GetCenterCW(PickPnt(ID), PickPnt(ID + 1), Val(D(1).Substring(1)))
                    ' The same ±90° rule as the exit angle, but measured at the start point
                    ' PickPnt(ID).
                    Ang = Common.AngMod(GetAng(PickPnt(ID).X - cP.X, PickPnt(ID).Y - cP.Y) - Math.PI * 0.5)
                Else
                    ' The centre offsets are already relative to the start point, so their
                    ' negation is directly the centre-to-start direction.
                    Ang = Common.AngMod(GetAng(-Val(D(1).Substring(1)), -Val(D(2).Substring(1))) - Math.PI * 0.5)
                End If
            Case 3
                If D(1).Substring(0, 1) = "R" Then
                    Dim cP As Point2D = GetCenterCCW(PickPnt(ID), PickPnt(ID + 1), Val(D(1).Substring(1)))
                    Ang = Common.AngMod(GetAng(PickPnt(ID).X - cP.X, PickPnt(ID).Y - cP.Y) + Math.PI * 0.5)
                Else
                    Ang = Common.AngMod(GetAng(-Val(D(1).Substring(1)), -Val(D(2).Substring(1))) + Math.PI * 0.5)
                End If
        End Select
        Return Ang
    End Function

    '画面座標→NC座標(ヨコ)
    Private Function NcdPosX(ByVal Var As Double) As Double
        Dim Crt As Integer = Common.Geom.Crt
        Dim Rt As Double = Common.Geom.Dimension(Crt).AxisH.Ratio
        Dim Org As Double = Val(Common.MyConsole.TextBox1.Text) / Rt
        ' The screen origin is TextBox1's value divided by the ratio, so the result equals Var*Rt
        ' minus TextBox1's value. With Rt 2 and TextBox1 "10", Org is 5 and screen 8 gives NC 6.
        Return (Var - Org) * Rt
    End Function

    '画面座標→NC座標(タテ)
    Private Function NcdPosY(ByVal Var As Double) As Double
        Dim Crt As Integer = Common.Geom.Crt
        Dim Rt As Double = Common.Geom.Dimension(Crt).AxisV.Ratio
        Dim Org As Double = Val(Common.MyConsole.TextBox2.Text) / Rt
        ' The same conversion vertically, using AxisV's ratio and TextBox2 as the origin.
        Return (Var - Org) * Rt
    End Function

    'NC座標→画面座標(ヨコ)
    Private Function PicPosX(ByVal Var As Double) As Double
        Dim Crt As Integer = Common.Geom.Crt
        Dim Rt As Double = Common.Geom.Dimension(Crt).AxisH.Ratio
        Dim Org As Double = Val(Common.MyConsole.TextBox1.Text) / Rt
        ' Inverse of NcdPosX: with Rt 2 and TextBox1 "10", NC 6 gives 6/2 + 5 = 8.
        Return Var / Rt + Org
    End Function

    'NC座標→画面座標(タテ)
    Private Function PicPosY(ByVal Var As Double) As Double
        Dim Crt As Integer = Common.Geom.Crt
        Dim Rt As Double = Common.Geom.Dimension(Crt).AxisV.Ratio
        Dim Org As Double = Val(Common.MyConsole.TextBox2.Text) / Rt
        ' The inverse of NcdPosY, using AxisV and TextBox2.
        Return Var / Rt + Org
    End Function

    '実体入力処理
    Public Sub D_GenUp()
        ' Nothing is generated without picked points.
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        '仕上代
        Dim Clear As Single = Val(NumInput("仕上クリアランスを設定", "0.5", 1))
        '要素リストを取得
        Dim EnL As List(Of EntDraw) = GetEntFromPickPnt()
        'エリア取得
        Dim cX As Double = (GetMaxX(EnL) + GetMinX(EnL)) * 0.5
        '粗開始位置を指定
        Dim OthX As Double = PicPosX(Val(NumInput("粗 : ヨコ始点を設定", Common.NumNC(NcdPosX(cX)), 1)))
        ' Prompts show defaults in NC values via NcdPos*, and the answers are converted back to
        ' screen coordinates with PicPos*.
        Dim OthY As Double = PicPosY(Val(NumInput("粗 : タテ-加工境界を指定", Common.NumNC(NcdPosY(GetMinY(EnL))), 1)))
        ' The roughing boundary is raised by the clearance here; every roughing point is lowered
        ' by the same amount later.
        OthY += Clear
        Dim OthP As Point2D = CreatePosXY(OthX, OthY)
        '粗境界を作成
        Dim OthE As List(Of EntDraw) = {XY_Line(GetMinX(EnL), OthY, GetMaxX(EnL), OthY)}.ToList

        Dim SpH As Single = Val(NumInput("粗 : 隣接ピッチ(ヨコ方向)を設定", Common.NumNC((GetMaxX(EnL) - GetMinX(EnL)) * 0.1), 1))
        Dim SpV As Single = Val(NumInput("粗 : 深さピッチ(タテ方向)を設定", Common.NumNC((GetMaxY(EnL) - GetMinY(EnL)) * 0.1), 1))
        ' A zero pitch in either direction aborts before any route is registered.
        If SpH = 0 Or SpV = 0 Then Exit Sub
        '粗点群生成
        Dim Dots As List(Of Point2D) = GetDotList(OthP, OthE, SpH)
        Dim EnLL As New List(Of EntDraw)
        For Each P In Dots
            ' From each boundary dot a vertical line runs up to the profile's top. The nearest
            ' crossing that is not the dot itself becomes a vertical wall in EnLL, and GoTo CnC
            ' jumps to the outer Next, so each dot adds at most one wall.
            Dim PL As EntDraw = XY_Line(P.X, P.Y, P.X, GetMaxY(EnL))
            Dim CP As List(Of Point2D) = EntCrossByList(PL, EnL, False)
            If CP IsNot Nothing Then
                RefCleanListXY(CP)
                RefDistSortXY(CP, P) 'P起点の直近順にソート
                For Each Pnt In CP
                    If ChkOnXY(Pnt, P) = False Then
                        EnLL.Add(XY_Line(P.X, P.Y, P.X, Pnt.Y))
                        GoTo CnC
                    End If
                Next
            End If
CnC:    Next
        ' The profile is appended so the level crossings below hit both the walls and the profile.
        EnLL.AddRange(EnL)
        '粗の中間点
        Dim OtP As New List(Of Point2D)
        ' At most 256 levels are tried, level i at offset i*SpV (SpV 2 gives 0, 2, 4, …). The
        ' first level with no crossings ends the loop.
        For i = 0 To 255
            Dim o1 As Double = i * SpV
            Dim OL As List(Of Point2D) = ListListCross(GetDiffEntList(OthE, 0, o1), EnLL)
            If OL.Count = 0 Then Exit For
            ' Each level's points are ordered by distance from (OthX, OthY+o1), and levels are
            ' appended in order.
            RefDistSortXY(OL, CreatePosXY(OthX, OthY + o1)) '基準点の近い順
            OtP.AddRange(OL)
        Next
        '粗の仕上代を追加
        Dim Oth2 As New List(Of Point2D)
        For Each P In OtP
            ' This undoes the clearance added to OthY, keeping the points' X.
            Oth2.Add(P.ShiftPnt(0, -Clear))
        Next
        '経路生成------------------
        Common.PntList.TgrPath = False
        '要素再生成
        Dim EntnList As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Stt As Point2D = PickPnt(0).Clone
        Dim Edd As Point2D = PickPnt(PickPnt.Count - 1).Clone
        '仕上隣接ピッチ設定
        Dim MaxD As Double = Val(Common.EvaluateFormula(NumInput("仕上の隣接ピッチを設定", "1", 1)))
        MaxD = Math.Abs(MaxD)
        '仕上点群取得
        Dim SttDot As List(Of Point2D) = GetDotList(Stt, EntnList, MaxD)
        Dim EddDot As List(Of Point2D) = GetDotList(Edd, EntnList, MaxD)
        Dim FinL As New List(Of Point2D)
        ' Points from the start side and the end side alternate until a pair lies within MaxD.
        ' Every index reached in SttDot must also exist in EddDot.
        For i = 0 To SttDot.Count - 1
            Dim p1 As Point2D = SttDot(i)
            Dim p2 As Point2D = EddDot(i)
            FinL.Add(p1)
            FinL.Add(p2)
            If p1.Distance(p2) <= MaxD Then Exit For
        Next
        '粗＆仕上合体
        Oth2.AddRange(FinL)
        '経路登録
        Dim SelS As New List(Of String)
        ' Every point, roughing and finishing alike, gets code "0".
        For i = 0 To Oth2.Count - 1 : SelS.Add("0") : Next
        SetRouteData(Oth2, SelS.ToList, Nothing)
    End Sub

#End Region

End Class
