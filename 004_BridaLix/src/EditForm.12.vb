Imports System.ComponentModel

Partial Public Class EditForm
    Inherits System.Windows.Forms.Form

    Private LastFilletRad As Double

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim indexCrnt As Integer = NcdIndex
        If PickPnt Is Nothing OrElse PickPnt.Count <= 1 OrElse (indexCrnt = 0 Or indexCrnt = PickPnt.Count - 1) Then Exit Sub

        Dim ExAng As Double = GetExAng(indexCrnt)
        Dim InAng As Double = GetInAng(indexCrnt)
        If HoboEq(ExAng, InAng) Then Exit Sub

        Dim r As Double = Math.Abs(Val(NumInput("半径を入力してください", NumNC(LastFilletRad), 1)))
        If r = 0 Then Exit Sub
        LastFilletRad = r

        SetOld()
        Dim aPath As String = "3,R" 'ブロック線の単縁化
        Dim AllEnt As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Ent0 As EntDraw = AllEnt(indexCrnt - 1)
        Dim Ent1 As EntDraw = AllEnt(indexCrnt)
        Dim CircleEnt As EntDraw = GetEntOffSet(Ent0, r, PickPnt(indexCrnt - 1))
        Dim CircleEntN As EntDraw = GetEntOffSet(Ent1, r, PickPnt(indexCrnt))
        Dim XYs As List(Of Point2D) = EntCrossByEnt(CircleEnt, CircleEntN, False)
        If XYs.Count = 0 Then 'オフセット延長成分では交点がない場合はオフセットを反転
            CircleEnt = GetEntOffSet(Ent0, -r, PickPnt(indexCrnt - 1))
            CircleEntN = GetEntOffSet(Ent1, -r, PickPnt(indexCrnt))
            XYs = EntCrossByEnt(CircleEnt, CircleEntN, False)
            If XYs.Count = 0 Then Exit Sub
            aPath = "2,R" 'ブロック線の複縁化
        End If
        Dim MidlePnt As Point2D = XYs(0) '中心点
        Dim CircleEnt1 As EntDraw = CreateCircle(MidlePnt, Math.Abs(r))
        Dim MoveP As Point2D = EntCrossByEnt(Ent0, CircleEnt1, False)(0)
        Dim ConP As Point2D = EntCrossByEnt(Ent1, CircleEnt1, False)(0)
        PickPnt.Item(indexCrnt) = MoveP
        PickPnt.Insert(indexCrnt + 1, ConP)
        IncH.Insert(indexCrnt + 1, IncH.Item(indexCrnt))
        IncV.Insert(indexCrnt + 1, IncV.Item(indexCrnt))
        Dim aPathCode As String = aPath & r
        PathCode.Insert(indexCrnt + 1, aPathCode)
        PathCodeSelect.Insert(indexCrnt + 1, 0)
        ExtPathCode.Insert(indexCrnt + 1, "") 'RODコードを挿入

        '線の延長成分を設定
        Dim NextCode As String = PathCode(indexCrnt + 2)
        Dim NextCodes() As String = Split(NextCode, vbTab)
        Dim Selects As Integer = PathCodeSelect(indexCrnt + 2)
        NextCode = NextCodes(Selects)
        Select Case NextCode.Substring(0, 1)
            Case "2", "3"
                Dim p1() As String = Split(NextCode, ",")
                If UBound(p1) = 2 AndAlso p1(1).Substring(0, 1) = "H" AndAlso p1(2).Substring(0, 1) = "V" Then  '開始座標・終点座標(X,Y)あり？
                    Dim aXY As Point2D = CircleEntN.Pos(0)
                    Dim StrH As String = "H" & aXY.X - ConP.X
                    Dim StrV As String = "V" & aXY.Y - ConP.Y
                    NextCodes(Selects) = NextCode.Substring(0, 1) & "," & StrH & "," & StrV
                    PathCode(indexCrnt + 2) = Join(NextCodes, vbTab)
                End If
        End Select
        RefreshOutPut()
    End Sub

    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        ActiveControl = Nothing
    End Sub

    Private Sub 直接編集ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 直接編集ToolStripMenuItem.Click
        Dim index As Integer = PntList.GetIndex
        If index = PickPnt.Count Then Exit Sub
        SetOld()
        ExtPathCode(index) = Replace(Replace(SeparateClm(InputStr("コード編集してください", ExtPathCode(index), ImeMode.NoControl)), "\", ""), "_", " ")
        RefreshOutPut()
    End Sub

    Private Sub 直接編集ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles 直接編集ToolStripMenuItem.MouseHover
        Dim aText As String = "ブロックの付加コードや制御トグルを直接編集"
        Dim aPnt As Point = PointToClient(Cursor.Position)
        aPnt.X += 50
        ToolTips.Show(aText, Me, aPnt)
    End Sub

    Private Sub 直接編集ToolStripMenuItem_MouseLeave(sender As Object, e As EventArgs) Handles 直接編集ToolStripMenuItem.MouseLeave
        ToolTips.Hide(Me)
    End Sub

    Private Sub SコードセットToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SコードセットToolStripMenuItem.Click
        ExtCodeSet("S", 100)
    End Sub

    Private Sub FコードセットToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FコードセットToolStripMenuItem.Click
        ExtCodeSet("F", 100)
    End Sub
    Private Sub 深さをセットToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 深さをセットToolStripMenuItem.Click
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        Dim KeyTag As String = "<KeyDepth>"
        Dim index As Integer = PntList.GetIndex
        Dim PreKeyDepth As String = ""

        For n As Integer = 0 To index
            Dim StrOp() As String = Split(SeparateClm(Replace(Replace(ExtPathCode(index - n), " ", ""), "<KeyDepth>", "鍵\")), "_")
            For Each s As String In StrOp
                Dim StrLine() As String = Split(s, "\")
                If StrLine(0) = "鍵" Then PreKeyDepth = StrLine(1)
            Next
            If PreKeyDepth <> "" Then Exit For
        Next
        If PreKeyDepth = "" Then PreKeyDepth = "0"

        Dim KeyDepth As String = NumNC(Val(NumInput(KeyTag & "値をセットしてください", PreKeyDepth, 1)))
        If KeyDepth = PreKeyDepth And CDbl(KeyDepth) <> 0 Then Exit Sub

        Dim NewKeyDepth As String = KeyTag & KeyDepth

        SetOld()

        Dim ModelStr As New List(Of String)
        Dim b As Boolean = False
        For Each s As String In Split(SeparateClm(Replace(Replace(ExtPathCode(index), " ", ""), "<KeyDepth>", "鍵\")), "_")
            If s <> "" Then
                Dim StrElm() As String = Split(s, "\")
                If StrElm(0) = "鍵" Then
                    ModelStr.Add(NewKeyDepth)
                    b = True
                Else
                    ModelStr.Add(Join(StrElm, ""))
                End If
            End If
        Next
        If b = False Then ModelStr.Add(NewKeyDepth)
        ExtPathCode(index) = Join(ModelStr.ToArray(), " ")
        RefreshOutPut()
    End Sub

    Private Sub ContextMenuStrip2_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip2.Opening
        If Config.SearchIndex("UnLockCode") <> -1 AndAlso GetCnf("UnLockCode", "") = "0956341311" Then
            ドットツールToolStripMenuItem.Enabled = True
            しきい設定ToolStripMenuItem.Enabled = True
        End If
    End Sub
End Class
