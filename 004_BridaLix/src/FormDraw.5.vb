' Handles the context-menu commands of a drawing editor and supplies the geometry helpers they
' use. Commands pick points from drawing entities (nearest polyline, chains of joined lines and
' arcs), add or select coordinate origins, register points typed as axis values, cycle path
' options and delete blocks. The search routines read the entity collection PictEnt and the
' snapped cursor point SnapPnt, then pass a point array to SetPoints. The origin command and the
' path-option command call SetOld before changing state. The helper functions build bounding
' boxes, intersection lists and arcs from two points plus a radius or a center offset.
Imports System.Drawing.Drawing2D               'Graphics
Imports System.Text                            'Encoding


Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form


    '==============   EntSearch   =================
    Private Sub ActPolySearch()
        ' Finds the polyline vertex nearest SnapPnt and sends that polyline's vertices to
        ' SetPoints, ordered so that the list starts from the end closer to that vertex. Only
        ' entities whose type is LWPOLYLINE in any letter case are candidates.
        Dim ListPlin As New List(Of EntDraw)            '選択候補のポリラインのリスト
        For Each EntTmp As EntDraw In PictEnt
            If UCase(EntTmp.EntType) = "LWPOLYLINE" Then ListPlin.Add(EntTmp)
        Next
        ' With no polyline at all the user is told so, and SetPoints is not called.
        If ListPlin.Count = 0 Then
            MsgBox("ポリラインが見つかりませんでした (T_T)", MsgBoxStyle.Information, "見つかりません")
            Exit Sub
        End If
        '
        Dim DefDist As Double = 999999999999
        ' The -1 indexes are replaced by the first vertex examined, because DefDist starts far
        ' above any real distance.
        Dim DefIdxOuter As Integer = -1
        Dim DefIdxInner As Integer = -1
        ' Every vertex of every candidate is measured against SnapPnt. Because the skip uses >=, a
        ' tie keeps the vertex found first.
        For i = 0 To UBound(ListPlin.ToArray)
            For k = 0 To UBound(ListPlin(i).Pos.ToArray)
                Dim TmpXY As Point2D = ListPlin(i).Pos(k)
                Dim TmpDist As Double = SnapPnt.Distance(TmpXY)
                If TmpDist >= DefDist Then Continue For
                DefDist = TmpDist
                DefIdxOuter = i
                DefIdxInner = k
            Next
        Next
        '
        Dim DefIdxEnd As Integer = ListPlin(DefIdxOuter).Pos.Count - 1
        ' ToArray gives a new array, so the reversal below reorders only this array and not the
        ' entity's Pos list.
        Dim OutPutPolyLine As Point2D() = ListPlin(DefIdxOuter).Pos.ToArray()
        '
        If (DefIdxEnd / 2) < DefIdxInner Then
            ' Reversal happens when the nearest vertex lies past the middle. Example: 5 vertices
            ' give DefIdxEnd 4 and a midpoint of 2. A nearest index of 3 is reversed, so output
            ' starts at old vertex 4. A nearest index of exactly 2 is not reversed.
            Array.Reverse(OutPutPolyLine)
        End If
        SetPoints(OutPutPolyLine)
    End Sub
    '
    Public Sub ActLineSearch()
        ' Walks from the snapped point through LINE and ARC entities joined end to end, recording
        ' each joint, until the walk reaches a dead end, a branch or a loop. The collected points
        ' go to SetPoints.
        Dim SrcXY As Point2D = CType(SnapPnt.Clone, Point2D)
        Dim Ents As New List(Of EntDraw)
        '
        For Each TmpEnt As EntDraw In PictEnt
            ' Only entities on a layer listed in EnhLayer can join the chain.
            If EnhLayer.IndexOf(TmpEnt.Layer) = -1 Then Continue For
            Ents.Add(TmpEnt)
        Next
        Dim RetList As New List(Of Point2D)
        Do
            Dim SameDot As New List(Of EntDraw)
            For Each TmpEnt As EntDraw In Ents
                Select Case UCase(TmpEnt.EntType)
                    Case "LINE", "ARC"
                        ' Each endpoint is tested on its own. An entity with both ends within
                        ' ErrRng of the current point is added twice, which makes the count at
                        ' least 2 and ends the walk.
                        If SrcXY.Distance(TmpEnt.PosStart) <= Common.ErrRng Then
                            SameDot.Add(TmpEnt)
                        End If
                        If SrcXY.Distance(TmpEnt.PosEnd) <= Common.ErrRng Then
                            SameDot.Add(TmpEnt)
                        End If
                    Case Else
                End Select
            Next
            '
            Select Case SameDot.Count
                ' Exactly one touching entity continues the chain. It is removed from Ents so it
                ' cannot be matched again when the walk returns to this point.
                Case Is = 1             '一個が見つかればそれが次の処理対象!
                    RetList.Add(CType(SrcXY.Clone, Point2D))
                    Ents.Remove(SameDot(0))
                    '
                    Dim TgtEnt As EntDraw = SameDot(0)
                    Dim Dist1 As Double = SrcXY.Distance(TgtEnt.PosStart)
                    Dim Dist2 As Double = SrcXY.Distance(TgtEnt.PosEnd)
                    '
                    If System.Math.Abs(Dist1 - Dist2) <= Common.ErrRng Then                'ループを一周した
                        Exit Do
                    End If
                    '
                    If Dist1 > Dist2 Then
                        ' The current point moves to the endpoint farther away. Example: at (0,0)
                        ' with a line from (0,0) to (10,0), Dist1 is 0 and Dist2 is 10, so the
                        ' next point is (10,0).
                        SrcXY = CType(TgtEnt.PosStart.Clone, Point2D)
                    End If
                    If Dist2 > Dist1 Then
                        SrcXY = CType(TgtEnt.PosEnd.Clone, Point2D)
                    End If
                    '
                Case Else             'ループ終了
                    ' Zero or several touching entities end the walk. If no entity was linked yet,
                    ' nothing is sent.
                    If RetList.Count = 0 Then Exit Sub              'まだ一つも結ばれてなかったら
                    '
                    Dim PrevXY As Point2D = RetList(RetList.Count - 1)
                    ' The final point is appended only when it differs from the last recorded
                    ' joint by at least ErrRng, which keeps the end from being listed twice.
                    If PrevXY.Distance(SrcXY) >= Common.ErrRng Then
                        RetList.Add(SrcXY)
                    End If
                    Exit Do
            End Select
        Loop
        SetPoints(RetList.ToArray)
    End Sub
    '
    Private Sub ActSetOrigin()
        Dim TmpXY As New Point2D
        Dim RngArr As Single() = Geom.AxisRngArr
        ' The new origin is SnapPnt shifted on each axis by the evaluated formula value divided by
        ' that axis's entry in Geom.AxisRngArr.
        TmpXY.X = SnapPnt.X - Val(EvaluateFormula("0")) / RngArr(0)
        TmpXY.Y = SnapPnt.Y - Val(EvaluateFormula("0")) / RngArr(1)
        '
        For Each SrcXY As Point2D In PictUCS                '2017
            ' An existing origin within ErrRng is reselected instead of adding a near-duplicate.
            ' This relies on ComboBox1 item positions matching PictUCS positions.
            If SrcXY.Distance(TmpXY) <= ErrRng Then
                Dim Idx As Integer = PictUCS.IndexOf(SrcXY)
                MyConsole.ComboBox1.SelectedIndex = Idx
                Exit Sub
            End If
        Next
        '
        Dim TmpStr As String = ""
        ' Searches upward from 1 for the first four-digit name not yet in the combo box. Example:
        ' with items 0001 and 0003 present, 0002 is chosen.
        For i = 1 To 999999
            TmpStr = i.ToString("0000")
            Dim bln As Boolean = False
            For Each tmp As String In MyConsole.ComboBox1.Items
                If tmp = TmpStr Then
                    bln = True
                    Exit For
                End If
            Next
            If bln = False Then
                Exit For
            End If
        Next
        MyConsole.ComboBox1.Items.Add(TmpStr)
        '
        PictUCS.Add(TmpXY)
        ' The new name and the new point were both appended last, so index Count-1 selects the new
        ' origin in both lists.
        MyConsole.ComboBox1.SelectedIndex = PictUCS.Count - 1
        '
        RefreshOutPut()
    End Sub
    '
    Private Sub UndoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripMenuItem.Click
        UndoAct()
    End Sub
    '
    Private Sub パス切換ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles パス切換ToolStripMenuItem.Click
        ' Path options can be cycled only while PntList.TgrPath is set.
        If PntList.TgrPath = False Then Exit Sub
        '
        Dim TgrActNum As Integer = NcdIndex
        ' NcdIndex must point at an existing picked point.
        If TgrActNum > UBound(PickPnt.ToArray) Then Exit Sub            '有効なターゲット
        SetOld()                'セーブセット - pictsave（パス内容の変更）
        '
        Dim SplitSpcCode() As String = Split(PathCode(TgrActNum), vbTab)
        Dim TmpSelectNum As Integer = PathCodeSelect(TgrActNum) + 1
        '
        If TmpSelectNum > UBound(SplitSpcCode) Then TmpSelectNum = 0
        PathCodeSelect(TgrActNum) = TmpSelectNum                'キー登録
        '
        RefreshOutPut()
    End Sub
    '
    Private Sub インデックスサーチShiftToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles インデックスサーチShiftToolStripMenuItem.Click
        ' While insert mode is on, this command only turns it off and does not search.
        If PntList.TgrInsert = True Then
            PntList.TgrInsert = False
            Exit Sub
        End If
        ActSearchID()
    End Sub
    '
    Private Sub 原点設定OToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 原点設定OToolStripMenuItem.Click
        SetOld()                'pictsaveセーブ
        ActSetOrigin()
    End Sub
    '
    Private Sub Snap登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Snap登録ToolStripMenuItem.Click
        SetPickPnt(SnapPnt)
    End Sub
    '
    Private Sub 自由点登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 自由点登録ToolStripMenuItem.Click
        Dim TmpXY As New Point2D
        ' The cursor position is converted to axis units as (value − offset) × AxisRngArr and
        ' rounded to serve as the default input. The typed value is converted back with value /
        ' AxisRngArr + offset. Example: with offset 10, AxisRngArr 2 and HangPnt.X 15, the default
        ' is 10, and entering 20 gives X = 20.
        Dim LengthValue As Double = (HangPnt.X - GetOffSet()(0)) * Geom.AxisRngArr(0)
        LengthValue = Val(NumInput(Geom.KeyAbsArray(0) & "の値を入力", NumNC(Math.Round(LengthValue)), 1))
        TmpXY.X = LengthValue / Geom.AxisRngArr(0) + GetOffSet()(0)
        '
        LengthValue = (HangPnt.Y - GetOffSet()(1)) * Geom.AxisRngArr(1)
        LengthValue = Val(NumInput(Geom.KeyAbsArray(1) & "の値を入力", NumNC(Math.Round(LengthValue)), 1))
        TmpXY.Y = LengthValue / Geom.AxisRngArr(1) + GetOffSet()(1)
        '
        SetPickPnt(TmpXY)
    End Sub
    '
    Private Sub 参照登録IToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 参照登録IToolStripMenuItem.Click
        Dim TmpXY As New Point2D
        ' Same conversion as the free-point command, but it starts from SnapPnt and does not round
        ' the default.
        Dim LengthValue As Double = (SnapPnt.X - GetOffSet()(0)) * Geom.AxisRngArr(0)
        LengthValue = Val(NumInput(Geom.KeyAbsArray(0) & "の値を入力", NumNC(LengthValue), 1))
        TmpXY.X = LengthValue / Geom.AxisRngArr(0) + GetOffSet()(0)
        '
        LengthValue = (SnapPnt.Y - GetOffSet()(1)) * Geom.AxisRngArr(1)
        LengthValue = Val(NumInput(Geom.KeyAbsArray(1) & "の値を入力", NumNC(LengthValue), 1))
        TmpXY.Y = LengthValue / Geom.AxisRngArr(1) + GetOffSet()(1)
        '
        SetPickPnt(TmpXY)
    End Sub
    '
    Private Sub 選択削除DelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 選択削除DelToolStripMenuItem.Click
        RemoveBlock(NcdIndex)
    End Sub
    '
    Private Sub 近接削除EToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 近接削除EToolStripMenuItem.Click
        ' The current index is kept because ActSearchID moves NcdIndex to the item being deleted.
        Dim SrcNo As Integer = NcdIndex
        ActSearchID()
        RemoveBlock(NcdIndex)
        ' Restores the earlier index, capped at the new point count. Example: with SrcNo 7 and 5
        ' points left, NcdIndex becomes 5.
        If PickPnt.Count < SrcNo Then
            NcdIndex = PickPnt.Count
        Else
            NcdIndex = SrcNo
        End If
    End Sub
    '
    Private Sub タテヨコ分解FToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles タテヨコ分解FToolStripMenuItem.Click
        PntList.TateYokoAct()
    End Sub
    '
    Private Sub ヨコタテ分解F12ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ヨコタテ分解F12ToolStripMenuItem.Click
        PntList.YokoTateAct()
    End Sub
    '
    Private Sub ポリサーチToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ポリサーチToolStripMenuItem.Click
        ActPolySearch()
    End Sub
    '
    Private Sub マルサーチToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles マルサーチToolStripMenuItem.Click
        ActMaruSearch()
    End Sub
    '
    Private Sub ラインサーチToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ラインサーチToolStripMenuItem.Click
        ActLineSearch()
    End Sub
    '
    Private Sub FセットToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FセットToolStripMenuItem.Click
        ExtCodeSet("F", 100)
    End Sub
    '
    Private Sub SセットToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SセットToolStripMenuItem.Click
        ExtCodeSet("S", 100)
    End Sub
    '
    Private Sub XacツールToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XacツールToolStripMenuItem.Click
        ActToolUse()
    End Sub
    '
    Private Sub Xac貼付けToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Xac貼付けToolStripMenuItem.Click
        ' Pasting needs at least one stored PutOnXac item.
        If PutOnXac Is Nothing OrElse PutOnXac.Count = 0 Then Exit Sub
        SetPutOn(LastPutOn, SnapPnt)
    End Sub
    '
    Private Sub パスCloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles パスCloseToolStripMenuItem.Click
        ' With no picked points there is nothing to close.
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub            'Nopoint
        '
        Dim ListCount As Integer = PickPnt.Count
        Dim Dist As Double = PickPnt(ListCount - 1).Distance(PickPnt(0))
        ' When the last point already coincides with the first, the path is already closed.
        If EqCheck(Dist, 0) = True Then Exit Sub            'パスはクローズしています
        '
        PntList.SetIndex(ListCount)
        SetPickPnt(PickPnt(0))
    End Sub
    '
    Private Sub 座標SendToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 座標SendToolStripMenuItem.Click
        ActSendKey()
    End Sub
    '
    Private Sub コマンド表示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles コマンド表示ToolStripMenuItem.Click
        'エディットコマンド
        '
        ContextMenuStrip1.Show(Cursor.Position)      'マウスの位置
    End Sub


    ''' <summary>
    ''' Returns the points of the leftmost and rightmost extents over all entities. The search is
    ''' seeded with the first vertex of the first entity, so the list and that entity's Pos must not
    ''' be empty.
    ''' </summary>
    Private Function GetLeftRightXY(ByVal VarList As List(Of EntDraw)) As Point2D()
        Dim LeftXY As Point2D = VarList(0).Pos(0)
        Dim RightXY As Point2D = VarList(0).Pos(0)
        For Each tmpEnt As EntDraw In VarList
            If tmpEnt.MinX < LeftXY.X Then
                LeftXY = tmpEnt.PosMinX
            End If
            If tmpEnt.MaxX > RightXY.X Then
                RightXY = tmpEnt.PosMaxX
            End If
        Next
        Return {LeftXY, RightXY}
    End Function
    '
    Private Function GetAreaXY(ByVal VarEntList As List(Of EntDraw)) As Point2D()
        ' Builds the axis-aligned bounding box of all entities from their MinX, MinY, MaxX and
        ' MaxY, seeded from the first entity's first vertex. The corners come back tagged as
        ' minimum and maximum.
        Dim MinX As Double = VarEntList(0).Pos(0).X
        Dim MinY As Double = VarEntList(0).Pos(0).Y
        Dim MaxX As Double = VarEntList(0).Pos(0).X
        Dim MaxY As Double = VarEntList(0).Pos(0).Y
        '
        For Each tmpEnt As EntDraw In VarEntList
            If tmpEnt.MinX < MinX Then MinX = tmpEnt.MinX
            If tmpEnt.MinY < MinY Then MinY = tmpEnt.MinY
            If tmpEnt.MaxX > MaxX Then MaxX = tmpEnt.MaxX
            If tmpEnt.MaxY > MaxY Then MaxY = tmpEnt.MaxY
        Next
        '
        Dim MinXY As New Point2D
        MinXY.Tag = "MinXY"
        MinXY.SetXY(MinX, MinY)
        Dim MaxXY As New Point2D
        MaxXY.Tag = "MaxXY"
        MaxXY.SetXY(MaxX, MaxY)
        '
        Return {MinXY, MaxXY}
    End Function
    '
    Private Function GetMinX(ByVal VarList As List(Of EntDraw)) As Double
        ' Same precondition as GetAreaXY: the list must not be empty.
        Dim MinX As Double = VarList(0).MinX
        For Each tmpEnt As EntDraw In VarList
            If tmpEnt.MinX < MinX Then
                MinX = tmpEnt.MinX
            End If
        Next
        Return MinX
    End Function
    '
    Private Function GetMaxX(ByVal VarList As List(Of EntDraw)) As Double
        ' Same pattern as GetMinX with the comparison reversed. GetMinY and GetMaxY follow it for
        ' the Y axis.
        Dim MaxX As Double = VarList(0).MaxX
        For Each tmpEnt As EntDraw In VarList
            If tmpEnt.MaxX > MaxX Then
                MaxX = tmpEnt.MaxX
            End If
        Next
        Return MaxX
    End Function
    '
    Private Function GetMinY(ByVal VarList As List(Of EntDraw)) As Double
        Dim MinY As Double = VarList(0).MinY
        For Each tmpEnt As EntDraw In VarList
            If tmpEnt.MinY < MinY Then
                MinY = tmpEnt.MinY
            End If
        Next
        Return MinY
    End Function
    '
    Private Function GetMaxY(ByVal VarList As List(Of EntDraw)) As Double
        Dim MaxY As Double = VarList(0).MaxY
        For Each tmpEnt As EntDraw In VarList
            If tmpEnt.MaxY > MaxY Then
                MaxY = tmpEnt.MaxY
            End If
        Next
        Return MaxY
    End Function
    '
    Private Function DiffLine(ByVal VarLine As EntDraw, ByVal DiffX As Double, ByVal DiffY As Double) As EntDraw
        ' Anything other than a LINE yields an empty new EntDraw rather than Nothing.
        If UCase(VarLine.EntType) <> "LINE" Then Return New EntDraw
        Dim TmpEnt As New EntDraw
        TmpEnt.EntType = "LINE"
        ' Each point is shifted by DiffX and DiffY. The result carries only the type and these
        ' points, and none of VarLine's other properties.
        Dim PosArr() As Point2D = VarLine.Pos.ToArray
        For i = 0 To UBound(PosArr)
            PosArr(i).X += DiffX
            PosArr(i).Y += DiffY
        Next
        TmpEnt.Pos = PosArr.ToList
        Return TmpEnt
    End Function
    '
    Private Function GetEntByLayer(ByVal VarList As List(Of EntDraw), ByVal VarLayerName As String) As List(Of EntDraw)
        Dim RetList As New List(Of EntDraw)
        For Each tmpEnt As EntDraw In VarList
            If tmpEnt.Layer = VarLayerName Then
                RetList.Add(tmpEnt)
            End If
        Next
        Return RetList
    End Function
    '
    Private Sub RefDistSortXY(ByRef VarList As List(Of Point2D), ByVal VarPnt As Point2D)
        ' Sorts the points by distance from VarPnt, nearest first, and replaces VarList through
        ' ByRef with clones in that order. An empty or missing list is left untouched.
        If VarList Is Nothing OrElse VarList.Count = 0 Then Exit Sub
        '
        'DIST  指定ポイントからの各ポイントまでの距離
        Dim TmpListDist As New List(Of Double)                  '指定ポイント（スピンポイント）から各点までの距離
        For Each tmpXY As Point2D In VarList
            TmpListDist.Add(VarPnt.Distance(tmpXY))            '指定ポイントから各ポイントの距離リスト
        Next
        '
        'SORT
        Dim SrcList As New List(Of Integer)                     '並び替え元のリスト
        For i = 0 To TmpListDist.Count - 1
            ' A point's rank is the number of points strictly closer than it, so points at equal
            ' distance start with the same rank.
            Dim TmpNum As Integer = 0                           'そのポイントより近い数（これをリストされてるものから順に読み込み）
            For j = 0 To TmpListDist.Count - 1                  'そのポイントの近い数
                If j = i Then Continue For
                If TmpListDist(j) < TmpListDist(i) Then
                    TmpNum = TmpNum + 1
                End If
            Next
            '
            Do While (SrcList.IndexOf(TmpNum) <> -1)            '既に取得しているものとかぶっている場合、数をずらせ有る数にしていく
                TmpNum = TmpNum + 1
            Loop
            SrcList.Add(TmpNum)
        Next
        '
        Dim RetList As New List(Of Point2D)
        For i = 0 To VarList.Count - 1
            ' Output position i takes the point whose rank is i. With ranks 1, 0 and 2, the output
            ' is the old points 1, 0 and 2.
            Dim TgtNo As Integer = SrcList.IndexOf(i)           '該当位置
            RetList.Add(CType(VarList(TgtNo).Clone, Point2D))
        Next
        '
        VarList = RetList
    End Sub
    '
    Private Sub RefListAddXY(ByRef VarList As List(Of Point2D), ByVal VarX As Double, ByVal VarY As Double, ByRef ListPC As List(Of Integer), ByVal VarCode As Integer)
        ' Appends a new point and its code to two lists, keeping them the same length and
        ' index-aligned.
        Dim Pnt1 As New Point2D
        Pnt1.SetXY(VarX, VarY)
        VarList.Add(Pnt1)
        ListPC.Add(VarCode)
    End Sub
    '
    ''' <summary>
    ''' 各EntDraw同士の交点
    ''' </summary>
    ''' <param name="CrtEnt">対象元</param>
    ''' <param name="VarEnt">加工物</param>
    ''' <returns></returns>
    Private Function EntCrossByEnt(ByVal CrtEnt As EntDraw, ByVal VarEnt As EntDraw, Optional ByVal NotSrcTan As Boolean = False) As List(Of Point2D)
        Dim EntTypeArr() As String = {"LINE", "ARC", "CIRCLE"}
        ' Both entities must be exactly LINE, ARC or CIRCLE. This check is case-sensitive, unlike
        ' the UCase tests in the search routines. For any other type, Nothing is returned.
        If Array.IndexOf(EntTypeArr, CrtEnt.EntType) = -1 Then Return Nothing           '対応するエンティティーでは無い
        If Array.IndexOf(EntTypeArr, VarEnt.EntType) = -1 Then Return Nothing           '対応するエンティティーでは無い
        '
        Dim TmpList As List(Of Point2D)                                                                                 '共有点が消されるのでタンジェント点は交点としてみとめる
        ' ARC and CIRCLE share the non-LINE branches. A line paired with either shape always goes
        ' to LineArcCross with the line as the first argument.
        If CrtEnt.EntType = "LINE" Then                                                                                 '元がライン
            If VarEnt.EntType = "LINE" Then                                                                                 'ライン
                TmpList = LineLineCross(CrtEnt, VarEnt)
                If TmpList IsNot Nothing Then Return TmpList
            Else
                TmpList = LineArcCross(CrtEnt, VarEnt, NotSrcTan)
                If TmpList IsNot Nothing Then Return TmpList
            End If
        Else
            If VarEnt.EntType = "LINE" Then                                                                                 '加工対象がライン
                ' The arguments are swapped here so that LineArcCross still receives the line
                ' first when the source entity is the arc.
                TmpList = LineArcCross(VarEnt, CrtEnt, NotSrcTan)                                                                  '7のプログラムは元データ等の関係でラインとアークの関係性で作っている。
                If TmpList IsNot Nothing Then Return TmpList
            Else                                                                                                        '元がアークで加工物がアーク
                TmpList = ArcArcCross(CrtEnt, VarEnt, NotSrcTan)
                If TmpList IsNot Nothing Then Return TmpList
            End If
        End If
        Return Nothing
    End Function
    '
    ''' <summary>
    ''' リスト内のEntDraw同士の交点
    ''' </summary>
    ''' <param name="CrtEnt">対象元</param>
    ''' <param name="EntList">加工物</param>
    ''' <returns></returns>
    Private Function EntCrossByList(ByVal CrtEnt As EntDraw, ByVal EntList As List(Of EntDraw), Optional ByVal NotSrcTan As Boolean = False) As List(Of Point2D)
        ' Concatenates the intersections of CrtEnt with each entity in the list, without removing
        ' duplicates. It returns Nothing instead of an empty list when nothing intersects.
        Dim RetList As New List(Of Point2D)
        For Each VarEnt As EntDraw In EntList
            Dim TmpList As List(Of Point2D) = EntCrossByEnt(CrtEnt, VarEnt, NotSrcTan)
            If TmpList IsNot Nothing Then
                RetList.AddRange(TmpList)
            End If
        Next
        '
        If RetList.Count = 0 Then Return Nothing
        Return RetList
    End Function
    '
    ''' <summary>
    ''' リスト間の各EntDraw同士の交点
    ''' </summary>
    ''' <param name="List1">リスト</param>
    ''' <param name="List2">リスト</param>
    ''' <returns></returns>
    Private Function ListListCross(ByVal List1 As List(Of EntDraw), ByVal List2 As List(Of EntDraw)) As List(Of Point2D)
        ' Tests every pair across the two lists with the default tangent setting and keeps a point
        ' only if ChkExistListXY does not find it already in the result. Unlike EntCrossByList, it
        ' returns an empty list when nothing intersects.
        Dim RetList As New List(Of Point2D)
        For Each SrcEnt As EntDraw In List1
            For Each tgrEnt As EntDraw In List2
                Dim RetPntList As List(Of Point2D) = EntCrossByEnt(SrcEnt, tgrEnt)                  '２つのアイテム同士の交点
                If RetPntList Is Nothing OrElse RetPntList.Count = 0 Then Continue For
                For Each tmpXY As Point2D In RetPntList
                    If ChkExistListXY(tmpXY, RetList) = False Then RetList.Add(tmpXY)
                Next
            Next
        Next
        Return RetList
    End Function
    '
    Private Function XY_Line(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As EntDraw
        ' Builds a LINE from raw coordinates, creating new points for both ends.
        Dim RetLine As New EntDraw
        RetLine.EntType = "LINE"
        RetLine.Pos = New List(Of Point2D)
        Dim Pos1 As New Point2D
        Pos1.SetXY(X1, Y1)
        RetLine.Pos.Add(Pos1)
        Dim Pos2 As New Point2D
        Pos2.SetXY(X2, Y2)
        RetLine.Pos.Add(Pos2)
        Return RetLine
    End Function
    '
    Private Function GetLineXY(ByVal Pos1 As Point2D, ByVal Pos2 As Point2D) As EntDraw
        ' Builds a LINE whose Pos holds the two given point objects in the order passed.
        Dim RetLine As New EntDraw
        RetLine.EntType = "LINE"
        RetLine.Pos = New List(Of Point2D)
        RetLine.Pos.Add(Pos1)
        RetLine.Pos.Add(Pos2)
        Return RetLine
    End Function
    '
    Private Function GetCenterCCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Radius As Double) As Point2D
        ' Finds the center of a circle of the given radius through both points. HK is half the
        ' chord, and Bcnt is the center's distance from the chord by Pythagoras. The point (HK,
        ' Bcnt) is rotated by the chord angle and moved to the start. Example: a chord from (0,0)
        ' to (6,0) with radius 5 gives HK 3, Bcnt 4 and center (3,4).
        Dim Ang As Double = GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y)         '開始位置
        '
        '２点からのズレと半径の三角形のパーツ判定
        Dim HK As Double = PntStart.Distance(PntEnd) * 0.5
        ' Clamping keeps the square root real when the chord is longer than the diameter. Bcnt
        ' then becomes 0, and the center lies on the chord at one radius from the start.
        If HK > Radius Then
            HK = Radius                   '角度が開き、ズレが半径を上回っている
        End If
        Dim Bcnt As Double = (Radius ^ 2 - HK ^ 2) ^ 0.5
        Dim TmpXY As Point2D = CreatePosXY(HK, Bcnt)
        '
        Return SpinXY(TmpXY, Ang).ShiftPnt(PntStart.X, PntStart.Y)
    End Function
    '
    Private Function GetCenterCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Radius As Double) As Point2D
        ' Mirrors GetCenterCCW, but passes the chord angle through AngMod and uses −Bcnt, which
        ' puts the center on the opposite side of the chord.
        Dim Ang As Double = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))  '開始位置
        '
        '２点からのズレと半径の三角形のパーツ判定
        Dim HK As Double = PntStart.Distance(PntEnd) * 0.5
        If HK > Radius Then
            HK = Radius                   '角度が開き、ズレが半径を上回っている
        End If
        Dim Bcnt As Double = (Radius ^ 2 - HK ^ 2) ^ 0.5
        Dim TmpXY As Point2D = CreatePosXY(HK, -Bcnt)
        '
        Return SpinXY(TmpXY, Ang).ShiftPnt(PntStart.X, PntStart.Y)
    End Function
    '
    Private Function CreateArcCCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Radius As Double) As EntDraw
        Dim Ang As Double = GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y)         '開始位置
        '
        '２点からのズレと半径の三角形のパーツ判定
        Dim HK As Double = PntStart.Distance(PntEnd) * 0.5
        ' Unlike GetCenterCCW, HK is not clamped here, so a chord longer than the diameter makes
        ' Bcnt NaN.
        Dim Bcnt As Double = (Radius ^ 2 - HK ^ 2) ^ 0.5
        Dim TmpXY As Point2D = CreatePosXY(HK, Bcnt)
        '
        Dim ArcCenter As Point2D
        TmpXY = SpinXY(TmpXY, Ang)
        ArcCenter = TmpXY.ShiftPnt(PntStart.X, PntStart.Y)
        ArcCenter.Tag = "中心"
        '
        Dim RetEnt As New EntDraw
        RetEnt.EntType = "ARC"
        RetEnt.Radius = Radius
        ' The start and end angles are the directions from the computed center to each endpoint.
        RetEnt.StartAngle = GetAng(PntStart.X - ArcCenter.X, PntStart.Y - ArcCenter.Y)
        RetEnt.EndAngle = GetAng(PntEnd.X - ArcCenter.X, PntEnd.Y - ArcCenter.Y)
        '
        RetEnt.Pos = New List(Of Point2D)
        ' Pos order is center, start point, end point.
        RetEnt.Pos.Add(ArcCenter)
        RetEnt.Pos.Add(CType(PntStart.Clone, Point2D))
        RetEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
        '
        Return RetEnt
    End Function
    '
    Private Function IJK_ArcCCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal C_DiffH As Double, ByVal C_DiffV As Double) As EntDraw
        ' The center is given as an offset from the start point. The radius is the center-to-start
        ' distance, and the start angle is the direction of the reversed offset. Example: start
        ' (10,0) with offsets −10 and 0 gives center (0,0), radius 10 and StartAngle GetAng(10,0).
        Dim ArcCenter As Point2D = PntStart.ShiftPnt(C_DiffH, C_DiffV)
        ArcCenter.Tag = "中心"
        '
        Dim RetEnt As New EntDraw
        RetEnt.EntType = "ARC"
        RetEnt.Radius = ArcCenter.Distance(PntStart)
        RetEnt.StartAngle = GetAng(-C_DiffH, -C_DiffV)
        RetEnt.EndAngle = GetAng(PntEnd.X - ArcCenter.X, PntEnd.Y - ArcCenter.Y)
        '
        RetEnt.Pos = New List(Of Point2D)
        RetEnt.Pos.Add(ArcCenter)
        RetEnt.Pos.Add(CType(PntStart.Clone, Point2D))
        RetEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
        '
        Return RetEnt
    End Function
    '
    Private Function CreateArcCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Radius As Double) As EntDraw
        Dim Ang As Double = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))     '開始位置
        '
        '２点からのズレと半径の三角形のパーツ判定
        Dim HK As Double = PntStart.Distance(PntEnd) * 0.5
        Dim Bcnt As Double = (Radius ^ 2 - HK ^ 2) ^ 0.5
        Dim TmpXY As Point2D = CreatePosXY(HK, -Bcnt)
        '
        '反転描画
        Dim ArcCenter As Point2D
        TmpXY = SpinXY(TmpXY, Ang)
        ArcCenter = TmpXY.ShiftPnt(PntStart.X, PntStart.Y)
        ArcCenter.Tag = "中心"
        '
        Dim RetEnt As New EntDraw                       'ユニーク返し
        RetEnt.EntType = "ARC"
        RetEnt.Radius = Radius
        ' The endpoints are stored swapped, with StartAngle and Pos(1) taken from PntEnd, so the
        ' arc is recorded in the same start-to-end angle order used by the counterclockwise
        ' builders.
        RetEnt.StartAngle = GetAng(PntEnd.X - ArcCenter.X, PntEnd.Y - ArcCenter.Y)
        RetEnt.EndAngle = GetAng(PntStart.X - ArcCenter.X, PntStart.Y - ArcCenter.Y)
        '
        RetEnt.Pos = New List(Of Point2D)
        RetEnt.Pos.Add(ArcCenter)
        RetEnt.Pos.Add(CType(PntEnd.Clone, Point2D))
        RetEnt.Pos.Add(CType(PntStart.Clone, Point2D))
        Return RetEnt
    End Function
    '
End Class
