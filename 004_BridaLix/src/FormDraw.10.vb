' Builds point routes from picked or snapped drawing geometry and hands them on, mostly through
' SetRouteData. Each menu handler or Act routine reads the shared selection state (PickPnt,
' SnapPnt, PictEnt), prompts with NumInput for a pitch and sometimes a start or threshold, then
' makes a point list. The lists come from dots spaced along entities, paired dots walked from both
' ends, layers of shifted picks, or a grid scanned against the selected outline. Before
' SetRouteData, the routines clear PntList.TgrPath and build a code list of "0", one per point.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws horizontal grid rows from a vertical boundary line leftward to the nearest crossing
    ''' with the selected entities. It then slides that boundary line left by PitchX, step by step,
    ''' and collects its crossings with the rows and the outline, column by column, as the route.
    ''' </summary>
    Public Sub ActGridLeft()
        'タテ方向 タテ軸の向きでグリッドを引く
        'ヨコ方向
        If PickPnt Is Nothing Then Exit Sub
        ' An empty pick list would leave no entities, and the min/max calls below would have
        ' nothing to work on, so the routine stops.
        If PickPnt.Count = 0 Then Exit Sub
        '最大最小エンティティを取得
        Dim SelectEntity As List(Of EntDraw) = GetEntFromPickPnt()
        ' The default vertical start is the middle of the selection's Y extent, e.g. min Y 10 and
        ' max Y 30 give 20.
        Dim EntMeanY As Double = (GetMaxY(SelectEntity) + GetMinY(SelectEntity)) * 0.5

        ' Each prompt default is converted with NcdPosY/NcdPosX and NumNC, and the typed answer is
        ' converted back with PicPosY/PicPosX before use.
        Dim InpY As Double = PicPosY(Val(NumInput("タテ始点を設定", NumNC(NcdPosY(EntMeanY)), 1)))
        Dim InpX As Double = PicPosX(Val(NumInput("ヨコ-加工境界を指定", NumNC(NcdPosX(GetMaxX(SelectEntity))), 1)))
        Dim InpPos As Point2D = CreatePosXY(InpX, InpY)
        ' The boundary is one vertical segment at InpX spanning the selection's full Y range, so
        ' the rows below cover the whole height.
        Dim GridLine As List(Of EntDraw) = {XY_Line(InpX, GetMinY(SelectEntity), InpX, GetMaxY(SelectEntity))}.ToList
        ' The default pitches are a tenth of the selection's height and width, e.g. a height of 50
        ' gives a default of 5. Both are held as Single.
        Dim PitchY As Single = Val(NumInput("隣接ピッチ(タテ方向)を設定", NumNC((GetMaxY(SelectEntity) - GetMinY(SelectEntity)) * 0.1), 1))
        Dim PitchX As Single = Val(NumInput("深さピッチ(ヨコ方向)を設定", NumNC((GetMaxX(SelectEntity) - GetMinX(SelectEntity)) * 0.1), 1))


        '垂直軸を基準とした水平グリッド
        If PitchX = 0 Or PitchY = 0 Then Exit Sub

        'グリッド生成
        Dim GridList As New List(Of EntDraw)
        ' Each dot on the boundary line, spaced PitchY from InpPos, starts a horizontal scan line
        ' that runs to the selection's minimum X.
        For Each GBasePnt As Point2D In GetDotList(InpPos, GridLine, PitchY)
            Dim LineScan As EntDraw = XY_Line(GBasePnt.X, GBasePnt.Y, GetMinX(SelectEntity), GBasePnt.Y)
            ' The crossing list can come back as Nothing, and that row is then skipped.
            Dim CrossList As List(Of Point2D) = EntCrossByList(LineScan, SelectEntity, False)
            If CrossList Is Nothing = False Then
                RefCleanListXY(CrossList)
                ' Crossings are sorted by distance from the row's start, so the first usable one
                ' is the nearest.
                RefDistSortXY(CrossList, GBasePnt)
                For Each GCrsPnt As Point2D In CrossList
                    ' A crossing that sits on the start point itself would give a zero-length row.
                    ' It is passed over, and the next crossing ends the row instead.
                    If ChkOnXY(GCrsPnt, GBasePnt) = False Then
                        'ポイントでない
                        GridList.Add(XY_Line(GBasePnt.X, GBasePnt.Y, GCrsPnt.X, GBasePnt.Y))
                        ' Only the nearest crossing is kept, so each row stops at the first
                        ' outline it meets.
                        Exit For
                    End If
                Next
            End If
        Next
        ' The selected outline joins the rows, so the sliding line below also picks up points on
        ' the contour itself.
        GridList.AddRange(SelectEntity)

        'エンティティリストの座標に対して垂直方向にスライドすることで線分を交差させる

        'メインパス座標取得
        Dim SortList As New List(Of Point2D)
        ' At most 256 columns are made. Column n shifts the boundary line left by n*PitchX, e.g.
        ' PitchX 2 and n 3 shift it by 6.
        For GSldVal As Integer = 0 To 255
            Dim SldX As Double = GSldVal * PitchX
            Dim ESlideList As List(Of EntDraw) = GetDiffEntList(GridLine, -SldX, 0)
            Dim CrsList As List(Of Point2D) = ListListCross(ESlideList, GridList)
            ' The first column with no crossing ends the scan, even if columns further left would
            ' meet geometry again.
            If CrsList.Count = 0 Then Exit For
            ' Points in a column are ordered by distance from the shifted start (InpX - SldX,
            ' InpY), so each column runs outward from the start height.
            RefDistSortXY(CrsList, CreatePosXY(InpX - SldX, InpY))
            SortList.AddRange(CrsList)
        Next

        ' TgrPath is cleared before the new route is stored. The same step comes before
        ' SetRouteData in the routines below.
        PntList.TgrPath = False
        Dim sclist As New List(Of String)
        ' One "0" code is made per point, so the code list always has the same length as the point
        ' list.
        For n As Integer = 0 To SortList.Count - 1
            sclist.Add("0")
        Next
        SetRouteData(SortList, sclist.ToList, Nothing)

    End Sub
    ''' <summary>
    ''' Gives a single dot list along PictEnt, starting at the snap point. The entities under the
    ''' snap only decide whether the action runs at all.
    ''' </summary>
    Private Sub スナップラインドットToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles スナップラインドットToolStripMenuItem.Click
        Dim EntList As List(Of EntDraw) = GetSnapOnEnt()
        ' A Nothing result is turned into an empty list, so both cases end at the count check.
        If EntList Is Nothing Then EntList = New List(Of EntDraw)
        If EntList.Count = 0 Then Exit Sub
        Dim Pitch As Double = Val(NumInput("隣接ピッチを指定してください", "1", 1))
        ' A negative pitch is treated as its absolute value, and zero cancels.
        Pitch = Math.Abs(Pitch)
        If Pitch = 0 Then Exit Sub
        Dim RsltDotList As List(Of Point2D) = GetDotList(SnapPnt, PictEnt, Pitch)
        ' Answering Yes reverses the dot order, so the route starts from the far end.
        If MsgBox("インデックスを反転しますか？", vbYesNo, "順位確認") = vbYes Then RsltDotList.Reverse()
        PntList.TgrPath = False
        ' The dots go to SetPoints as an array with no code list, unlike the other routes here.
        SetPoints(RsltDotList.ToArray)
    End Sub
    Private Sub 説明ToolStripMenuItem3_Click(sender As Object, e As EventArgs)
        MsgBox(My.Resources.SetumeiSnapLine)
    End Sub
    Private Sub 片サイドPickLineToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles 片サイドPickLineToolStripMenuItem.Click
        ' A copy of the picks is made only to count them. Null picks become an empty list, so both
        ' cases show the message.
        Dim LsRng As List(Of Point2D) = If(PickPnt Is Nothing, New List(Of Point2D), PickPnt.ToArray.ToList)
        '1個以下のバッファーの場合エラー落ちするのを回避
        If LsRng.Count <= 1 Then
            MsgBox("形状が定義されていません(T_T)")
            Exit Sub
        End If
        Dim SelectEntity As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Pitch As Double = Val(NumInput("隣接ピッチを設定してください", "1", 1))
        Pitch = Math.Abs(Pitch)
        If Pitch = 0 Then Exit Sub
        '選択されているエンティティ上にスナップポイントがある場合はスナップポイント沿い
        Dim RsltList As List(Of Point2D) = GetDotList(PickPnt(0), SelectEntity, Pitch)
        If CheckEntListOn(SelectEntity, SnapPnt) Then
            '選択エンティティ上にスナップポイントがある場合
            RsltList = GetDotList(SnapPnt, SelectEntity, Pitch)
        End If
        PntList.TgrPath = False

        Dim scode As New List(Of String)
        For n As Integer = 0 To RsltList.Count - 1
            scode.Add("0")
        Next
        SetRouteData(RsltList, scode.ToList, Nothing)
    End Sub
    ''' <summary>
    ''' Makes dot lists from both the first and the last pick and interleaves them as A0, B0, A1, B1
    ''' and so on. It stops at the pair whose ends are within one pitch of each other, so the two
    ''' sides meet in the middle.
    ''' </summary>
    Private Sub 両サイドPickLineToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles 両サイドPickLineToolStripMenuItem.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim SelectEntity As List(Of EntDraw) = GetEntFromPickPnt()
        'ピッチ計算
        Dim BPntA As Point2D = PickPnt(0).Clone
        Dim BPntB As Point2D = PickPnt(PickPnt.Count - 1).Clone
        ' The pitch text goes through EvaluateFormula before Val. The default is "0", so accepting
        ' the default cancels at the zero check.
        Dim Lpch As Double = Val(EvaluateFormula(NumInput("Pitch", "0", 1)))
        Lpch = Math.Abs(Lpch)
        If Lpch = 0 Then Exit Sub
        Dim ListA As List(Of Point2D) = GetDotList(BPntA, SelectEntity, Lpch)
        Dim ListB As List(Of Point2D) = GetDotList(BPntB, SelectEntity, Lpch)
        Dim ResultList As New List(Of Point2D)
        For n As Integer = 0 To ListA.Count - 1
            Dim PntA As Point2D = ListA(n)
            ' ListB is read with ListA's index, so it must have at least as many points as the
            ' loop reaches.
            Dim PntB As Point2D = ListB(n)
            ResultList.Add(PntA)
            ResultList.Add(PntB)
            ' Both points are added before the distance test, so the closing pair is part of the
            ' route. With a pitch of 2, pairs are added until the ends are 2 or less apart.
            If PntA.Distance(PntB) <= Lpch Then Exit For
        Next
        PntList.TgrPath = False
        Dim scode As New List(Of String)
        For n As Integer = 0 To ResultList.Count - 1
            scode.Add("0")
        Next
        SetRouteData(ResultList, scode.ToList, Nothing)
    End Sub

    ''' <summary>
    ''' Same as the one-side pick line without the snap-point override and without the check for at
    ''' least two picks. Here the pitch is held as a Single.
    ''' </summary>
    Public Sub ActSideDotPath()
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        Dim SelectEntity As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Pitch As Single = Math.Abs(Val(NumInput("隣接ピッチを設定してください", "1", 1)))
        If Pitch = 0 Then Exit Sub
        Dim RsltList As List(Of Point2D) = GetDotList(PickPnt(0), SelectEntity, Pitch)
        PntList.TgrPath = False
        Dim scode As New List(Of String)
        For n As Integer = 0 To RsltList.Count - 1
            scode.Add("0")
        Next
        SetRouteData(RsltList, scode.ToList, Nothing)
    End Sub

    ''' <summary>
    ''' Same pairing as the two-side pick line handler, except that the pitch prompt defaults to "1"
    ''' instead of "0".
    ''' </summary>
    Public Sub ActBothDotPath()
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        Dim SelectEntity As List(Of EntDraw) = GetEntFromPickPnt()
        Dim BPntA As Point2D = PickPnt(0).Clone
        Dim BPntB As Point2D = PickPnt(PickPnt.Count - 1).Clone
        Dim Lpch As Double = Val(EvaluateFormula(NumInput("Pitch", "1", 1)))
        Lpch = Math.Abs(Lpch)
        If Lpch = 0 Then Exit Sub
        Dim ListA As List(Of Point2D) = GetDotList(BPntA, SelectEntity, Lpch)
        Dim ListB As List(Of Point2D) = GetDotList(BPntB, SelectEntity, Lpch)
        Dim ResultList As New List(Of Point2D)
        For n As Integer = 0 To ListA.Count - 1
            Dim PntA As Point2D = ListA(n)
            Dim PntB As Point2D = ListB(n)
            ResultList.Add(PntA)
            ResultList.Add(PntB)
            If PntA.Distance(PntB) <= Lpch Then Exit For
        Next
        PntList.TgrPath = False
        Dim scode As New List(Of String)
        For n As Integer = 0 To ResultList.Count - 1
            scode.Add("0")
        Next
        SetRouteData(ResultList, scode.ToList, Nothing)
    End Sub

    ''' <summary>
    ''' Stacks copies of the picked points shifted down in Y by multiples of the pitch until each
    ''' copy passes the threshold. Deepest layer first, the copies become the route.
    ''' </summary>
    Private Sub ドットスライド上ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドットスライド上ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        For n As Integer = 0 To PickPnt.Count - 1
            ' Each pick's entry in ModuleOutPut.PathCode is split on tabs and the column given by
            ' PathCodeSelect is read. The first non-"0" code asks once: No cancels, Yes stops
            ' checking. PathCode needs an entry for every pick index.
            If Split(ModuleOutPut.PathCode(n), vbTab)(PathCodeSelect(n)) = "0" = False Then
                If MsgBox("コードは " & Geom.CrtPathCodeArray()(0) & " に統一されます", vbYesNo, "コード確認") = vbNo Then
                    Exit Sub
                Else
                    Exit For
                End If
            End If
        Next
        ' The default threshold is (snap Y minus the Y of the UCS chosen in ComboBox1) times
        ' Geom.AxisRngArr()(1), e.g. 40 - 10 with factor 1 gives 30.
        Dim OpPY As Double = SnapPnt.Y
        Dim WorkBasePY As Double = PictUCS(MyConsole.ComboBox1.SelectedIndex).Y
        Dim RatioY As Single = Geom.AxisRngArr()(1)
        Dim Thresh As Double = Val(NumInput("タテ軸しきい値を設定してください(ワーク境界面)", NumNC((OpPY - WorkBasePY) * RatioY), 1))
        Dim Pitch As Single = Val(NumInput("ピッチをセットして下さい", ".5", 1))
        If Pitch = 0 Then Exit Sub
        Dim GuideCrvXY As New List(Of List(Of Point2D))
        ' Layer n is the picked points shifted by n*Pitch, up to 256 layers. A point is dropped
        ' from a layer once it passes the threshold, so later layers can be empty and add nothing.
        For n As Integer = 0 To 255
            Dim ListXY As New List(Of Point2D)
            Dim YPitchSize As Single = n * Pitch
            For Each PX As Point2D In PickPnt.ToArray
                ' With Y 10, threshold 8 and pitch .5, layers 0 to 4 keep the point (10 down to
                ' 8), and from layer 5 on (7.5) it is dropped.
                If PX.Y - YPitchSize >= Thresh Then
                    ListXY.Add(PX.ShiftPnt(0, -YPitchSize))
                End If
            Next
            GuideCrvXY.Add(ListXY)
        Next
        ' Reversing puts the most shifted layer first and the unshifted picks last.
        GuideCrvXY.Reverse()

        Dim NewPnts As New List(Of Point2D)
        Dim NewCodes As New List(Of String)
        For Each aOut As List(Of Point2D) In GuideCrvXY
            For Each MPX As Point2D In aOut
                NewPnts.Add(MPX)
                NewCodes.Add("0")
            Next
        Next
        ' The list is empty when every pick is already past the threshold before any shift.
        If NewPnts.Count = 0 Then
            MsgBox("有効な座標が検出できませんでした('Д')", MsgBoxStyle.OkOnly, "(@_@)")
            Exit Sub
        End If
        Common.PntList.TgrPath = False
        SetRouteData(NewPnts, NewCodes, Nothing)
    End Sub


    ''' <summary>
    ''' The mirror of the slide-up handler: copies move up in Y by n*Pitch and are kept while Y +
    ''' shift stays at or below the threshold.
    ''' </summary>
    Private Sub ドットスライド下ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドットスライド下ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        For n As Integer = 0 To PickPnt.Count - 1
            If Split(ModuleOutPut.PathCode(n), vbTab)(PathCodeSelect(n)) = "0" = False Then
                If MsgBox("コードは " & Geom.CrtPathCodeArray()(0) & " に統一されます", vbYesNo, "コード確認") = vbNo Then
                    Exit Sub
                Else
                    Exit For
                End If
            End If
        Next
        Dim OpPY As Double = SnapPnt.Y
        Dim WorkBasePY As Double = PictUCS(MyConsole.ComboBox1.SelectedIndex).Y
        Dim RatioY As Single = Geom.AxisRngArr()(1)
        Dim Thresh As Double = Val(NumInput("タテ軸しきい値を設定してください(ワーク境界面)", NumNC((OpPY - WorkBasePY) * RatioY), 1))
        Dim Pitch As Single = Val(NumInput("ピッチをセットして下さい", ".5", 1))
        If Pitch = 0 Then Exit Sub
        Dim GuideCrvXY As New List(Of List(Of Point2D))
        For n As Integer = 0 To 255
            Dim ListXY As New List(Of Point2D)
            Dim YPitchSize As Single = n * Pitch
            For Each PX As Point2D In PickPnt.ToArray
                If PX.Y + YPitchSize <= Thresh Then
                    ListXY.Add(PX.ShiftPnt(0, YPitchSize))
                End If
            Next
            GuideCrvXY.Add(ListXY)
        Next
        GuideCrvXY.Reverse()

        Dim NewPnts As New List(Of Point2D)
        Dim NewCodes As New List(Of String)
        For Each aOut As List(Of Point2D) In GuideCrvXY
            For Each MPX As Point2D In aOut
                NewPnts.Add(MPX)
                NewCodes.Add("0")
            Next
        Next
        If NewPnts.Count = 0 Then
            MsgBox("有効な座標が検出できませんでした('Д')", MsgBoxStyle.OkOnly, "(@_@)")
            Exit Sub
        End If
        Common.PntList.TgrPath = False
        SetRouteData(NewPnts, NewCodes, Nothing)
    End Sub

    ''' <summary>
    ''' Shifts the copies in X by -n*Pitch, keeps each copy while its X minus the shift stays at or
    ''' above the threshold, and takes the default from the X offset and Geom.AxisRngArr()(0).
    ''' </summary>
    Private Sub ドットスライド右ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドットスライド右ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        For n As Integer = 0 To PickPnt.Count - 1
            If Split(ModuleOutPut.PathCode(n), vbTab)(PathCodeSelect(n)) = "0" = False Then
                If MsgBox("コードは " & Geom.CrtPathCodeArray()(0) & " に統一されます", vbYesNo, "コード確認") = vbNo Then
                    Exit Sub
                Else
                    Exit For
                End If
            End If
        Next
        Dim OpPX As Double = SnapPnt.X
        Dim WorkBasePX As Double = PictUCS(MyConsole.ComboBox1.SelectedIndex).X
        Dim RatioX As Single = Geom.AxisRngArr()(0)
        Dim Thresh As Double = Val(NumInput("タテ軸しきい値を設定してください(ワーク境界面)", NumNC((OpPX - WorkBasePX) * RatioX), 1))
        Dim Pitch As Single = Val(NumInput("ピッチをセットして下さい", ".5", 1))
        If Pitch = 0 Then Exit Sub
        Dim GuideCrvXY As New List(Of List(Of Point2D))
        For n As Integer = 0 To 255
            Dim ListXY As New List(Of Point2D)
            Dim XPitchSize As Single = n * Pitch
            For Each PX As Point2D In PickPnt.ToArray
                If PX.X - XPitchSize >= Thresh Then
                    ListXY.Add(PX.ShiftPnt(-XPitchSize, 0))
                End If
            Next
            GuideCrvXY.Add(ListXY)
        Next
        GuideCrvXY.Reverse()

        Dim NewPnts As New List(Of Point2D)
        Dim NewCodes As New List(Of String)
        For Each aOut As List(Of Point2D) In GuideCrvXY
            For Each MPX As Point2D In aOut
                NewPnts.Add(MPX)
                NewCodes.Add("0")
            Next
        Next
        If NewPnts.Count = 0 Then
            MsgBox("有効な座標が検出できませんでした('Д')", MsgBoxStyle.OkOnly, "(@_@)")
            Exit Sub
        End If
        Common.PntList.TgrPath = False
        SetRouteData(NewPnts, NewCodes, Nothing)
    End Sub

    ''' <summary>
    ''' The mirror of the slide-right handler: copies move by +n*Pitch in X and are kept while X
    ''' plus the shift stays at or below the threshold.
    ''' </summary>
    Private Sub ドットスライド左ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドットスライド左ToolStripMenuItem.Click
        If PickPnt Is Nothing Then Exit Sub
        If PickPnt.Count = 0 Then Exit Sub
        For n As Integer = 0 To PickPnt.Count - 1
            If Split(ModuleOutPut.PathCode(n), vbTab)(PathCodeSelect(n)) = "0" = False Then
                If MsgBox("コードは " & Geom.CrtPathCodeArray()(0) & " に統一されます", vbYesNo, "コード確認") = vbNo Then
                    Exit Sub
                Else
                    Exit For
                End If
            End If
        Next
        Dim OpPX As Double = SnapPnt.X
        Dim WorkBasePX As Double = PictUCS(MyConsole.ComboBox1.SelectedIndex).X
        Dim RatioX As Single = Geom.AxisRngArr()(0)
        Dim Thresh As Double = Val(NumInput("タテ軸しきい値を設定してください(ワーク境界面)", NumNC((OpPX - WorkBasePX) * RatioX), 1))
        Dim Pitch As Single = Val(NumInput("ピッチをセットして下さい", ".5", 1))
        If Pitch = 0 Then Exit Sub
        Dim GuideCrvXY As New List(Of List(Of Point2D))
        For n As Integer = 0 To 255
            Dim ListXY As New List(Of Point2D)
            Dim XPitchSize As Single = n * Pitch
            For Each PX As Point2D In PickPnt.ToArray
                If PX.X + XPitchSize <= Thresh Then
                    ListXY.Add(PX.ShiftPnt(XPitchSize, 0))
                End If
            Next
            GuideCrvXY.Add(ListXY)
        Next
        GuideCrvXY.Reverse()

        Dim NewPnts As New List(Of Point2D)
        Dim NewCodes As New List(Of String)
        For Each aOut As List(Of Point2D) In GuideCrvXY
            For Each MPX As Point2D In aOut
                NewPnts.Add(MPX)
                NewCodes.Add("0")
            Next
        Next
        If NewPnts.Count = 0 Then
            MsgBox("有効な座標が検出できませんでした('Д')", MsgBoxStyle.OkOnly, "(@_@)")
            Exit Sub
        End If
        Common.PntList.TgrPath = False
        SetRouteData(NewPnts, NewCodes, Nothing)
    End Sub

    ''' <summary>
    ''' Two yes/no questions set the flags passed to SlideRightThrough2nd. The first asks about a
    ''' depth approach and the second about cutting up.
    ''' </summary>
    Private Sub 右ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 右ToolStripMenuItem.Click
        Dim ChkDpthApp As Boolean = (MsgBox("深さアプローチで切削を行いますか？", MsgBoxStyle.YesNo, "谷・崖確認") = MsgBoxResult.Yes)
        Dim BrcUndercut As Boolean = (MsgBox("切上がりを行いますか？", MsgBoxStyle.YesNo, "切上がり確認") = MsgBoxResult.Yes)
        SlideRightThrough2nd(ChkDpthApp, BrcUndercut)
    End Sub


End Class
