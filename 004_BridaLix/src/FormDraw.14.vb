' Menu and button handlers of the drawing form. The dot command projects evenly spaced dots from a
' vertical line just right of the picked shape leftward onto the shape, then hands the hits to
' SetRouteData as a route with every angle "0". The two offset commands pass a prompted amount to
' PathOffSetAct with opposite signs. The rest show help text, clear a stored config value, toggle
' layer selection or index display, and redraw.
Imports System.Runtime.InteropServices
Imports BridaLix.Common

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    Private Sub ドット左ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドット左ToolStripMenuItem.Click
        Dim ListPSP As List(Of Point2D) = If(PickPnt Is Nothing, New List(Of Point2D), PickPnt.ToArray.ToList)
        ' Fewer than two picked points gives no shape, so the command stops with a message.
        If ListPSP.Count <= 1 Then
            MsgBox("形状が定義されていません(T_T)")
            Exit Sub
        End If

        Dim WorkEnt = GetEntFromPickPnt()

        Dim DotPitch = Val(NumInput("隣接ピッチを指定してください", "1", 1))
        ' A negative pitch is made positive. Zero, or a non-numeric entry that Val reads as 0,
        ' ends the command before any dots are made.
        DotPitch = Math.Abs(DotPitch)
        If DotPitch = 0 Then Exit Sub

        ''' <summary>スナップ用</summary>
        Dim MinX = GetMinX(WorkEnt)
        Dim MaxX = GetMaxX(WorkEnt)

        ''' <summary>基準点用</summary>
        Dim MinY = GetMinY(WorkEnt)
        Dim MaxY = GetMaxY(WorkEnt)

        ''☆''期待するＸ軸にスナッブ
        Dim ListE As New List(Of EntDraw)
        ' The vertical stick sits one unit right of the shape and spans its full height, so every
        ' dot starts clear of the shape on its right side.
        Dim EntStick = XY_Line(MaxX + 1, MaxY, MaxX + 1, MinY)
        ListE.Add(EntStick)

        ''☆''基本位置決定
        Dim BasePnt = CreatePosXY(MaxX + 1, SnapPnt.Y)
        ' A snap Y above MaxY or below MinY puts the base point off the stick, so it moves to the
        ' nearer end. For example, with MaxY 10, MinY 0 and snap Y 14, the start end (MaxX+1, 10)
        ' is 4 away and the end 14, so the start is used.
        If CheckEntOn(EntStick, BasePnt) = False Then
            ''ドットしか乗らない軸上でない場合は、近い方のXYを採用
            BasePnt = IIf(EntStick.PosStart.Distance(BasePnt) < EntStick.PosEnd.Distance(BasePnt), EntStick.PosStart.Clone, EntStick.PosEnd.Clone)
        End If

        ''位置指定
        Dim ListPos As New List(Of Point2D)
        For Each itm In GetDotList(BasePnt, ListE, DotPitch)
            ' Each dot casts a horizontal segment leftward to one unit past MinX, so it crosses
            ' the whole width of the shape.
            Dim Work As EntDraw = XY_Line(itm.X, itm.Y, MinX - 1, itm.Y)
            Dim LnP = EntCrossByList(Work, WorkEnt, True)
            If LnP IsNot Nothing Then
                ' Sorting hits by distance from the dot makes item 0 the shape edge nearest the
                ' stick. A dot whose segment misses the shape adds no position.
                RefDistSortXY(LnP, itm)
                ListPos.Add(LnP.Item(0))
            End If
        Next
        PntList.TgrPath = False

        ' One angle string "0" per position keeps both lists the same length for SetRouteData.
        Dim ListDgr As New List(Of String)
        For i = 0 To ListPos.Count - 1
            ListDgr.Add("0")
        Next

        SetRouteData(ListPos, ListDgr.ToList, Nothing)
    End Sub


    Private Sub 左Block参照ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左Block参照ToolStripMenuItem.Click
        Dim StandardStr As String = GetCnf("StandardOffSet", "0")
        Dim OffSetPitch As String = GetCnf("OffSetPitch", "")

        Dim OffSet = NumInput("オフセット値", StandardStr, OffSetPitch)
        PathOffSetAct(CSng(Val(OffSet)))
        Exit Sub
    End Sub

    Private Sub 右Block参照ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 右Block参照ToolStripMenuItem.Click
        Dim StandardStr As String = GetCnf("StandardOffSet", "0")
        Dim OffSetPitch As String = GetCnf("OffSetPitch", "")

        Dim OffSet = NumInput("オフセット値", StandardStr, OffSetPitch)
        ' This matches the left command with the sign flipped, so the same entry offsets to the
        ' opposite side.
        PathOffSetAct(CSng(-Val(OffSet)))

        Exit Sub
    End Sub

    Private Sub 説明ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 説明ToolStripMenuItem2.Click
        MsgBox(My.Resources.SetumeiOffSetPickPnt)
    End Sub


    Private Sub 特殊ジェネレータToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 特殊ジェネレータToolStripMenuItem.Click
        ' Only the stored UnLockCode value is cleared before the message is shown.
        Config.SetValue("UnLockCode", "")
        MsgBox("無効にしました (*_*;")
    End Sub

    Private Sub 説明ToolStripMenuItem3_Click_1(sender As Object, e As EventArgs) Handles 説明ToolStripMenuItem3.Click
        MsgBox(My.Resources.SetumeiSnapLineDot)
    End Sub
    Private Sub 説明ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles 説明ToolStripMenuItem4.Click
        MsgBox(My.Resources.SetumeiPickLineDot)
    End Sub

    Private Sub ドット説明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドット説明ToolStripMenuItem.Click
        MsgBox(My.Resources.SetumeiDotSlide)
    End Sub

    ''' <summary>反転路線コマンド</summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim LayName As New List(Of String)
        With MyConsole.ListBox1
            ' BeginUpdate/EndUpdate keep the list box from repainting on each SetSelected call.
            .BeginUpdate()
            ' With nothing selected, every item is selected and its name collected. Otherwise all
            ' items are deselected and the list stays empty, so EnhLayer_ becomes either all
            ' layers or none.
            If .SelectedItems.Count = 0 Then
                For itm = 0 To .Items.Count - 1
                    .SetSelected(itm, True)
                    LayName.Add(.Items.Item(itm))
                Next
            Else
                For itm = 0 To .Items.Count - 1
                    .SetSelected(itm, False)
                Next
            End If
            EnhLayer_ = LayName
            .EndUpdate()
        End With
        MyPict.DrawPict(MyPict.GetCrtArea())
        Exit Sub
    End Sub

    ''' <summary>数値表示切り替え</summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Flipping the flag alone changes nothing on screen; the redraw of the current area
        ' applies it.
        TgrShowIndex = Not TgrShowIndex
        MyPict.DrawPict(MyPict.GetCrtArea())
        Exit Sub
    End Sub

    Private Sub TextBox1_GotFocus(sender As Object, e As EventArgs) Handles TextBox1.GotFocus
        ' This runs on every GotFocus, so the caret stays hidden each time the box takes focus.
        ' Mono has no user32 HideCaret: the caret then stays, and the key input goes on.
        On Error Resume Next
        HideCaret(TextBox1.Handle)
    End Sub
End Class
