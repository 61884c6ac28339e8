' Handles the FormDraw drawing window's input: keys typed into TextBox1, files or text dropped on
' PictureBox1, and the window buttons. TextBox1_KeyDown dispatches each key to an edit of the
' picked-point list (PickPnt, NcdIndex, PathCode, ExtPathCode), a zoom or redraw, an external tool
' run, or a search. ExtCodeSet edits one point's extension code. ActSearchID selects the picked
' point nearest HangPnt. ActToolUse runs a chosen tool, reads its .xac output into PutOnXac and
' places it with SetPutOn. ActMaruSearch finds circle groups that match the one nearest SnapPnt
' and orders them into a chain for SetPoints.
Imports System.Threading

Partial Public Class FormDraw
    Inherits Form

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' The form that is active when the key arrives is captured here so that it can be
        ' reactivated at the end, after any dialogs or menus opened below.
        Dim ThisForm As Form = Form.ActiveForm

        ' This keeps the pressed key from being typed into TextBox1, so the box only serves as a
        ' keyboard sink for the drawing window.
        e.SuppressKeyPress = True

        Select Case e.KeyCode
            Case Keys.Enter '選択中の頂点にジャンプ
                PntList.CursorJump()
            Case Keys.NumLock
                ' The menu opens only once the stored UnLockCode setting equals the fixed code. A
                ' matching entry is saved through Config, so the prompt appears only while no
                ' matching value is stored; a wrong entry leaves without opening the menu.
                If GetCnf("UnLockCode", "") <> "UNLOCK_CODE" Then
                    Dim str As String = InputBox("Input Key", "UnLockKey")
                    If str = "UNLOCK_CODE" Then
                        Config.SetValue("UnLockCode", str)
                    Else
                        Exit Sub
                    End If
                End If
                ContextMenuStrip2.Show(Cursor.Position)

            Case Keys.Up '前の頂点にジャンプ
                NcdIndex -= 1
            Case Keys.Down '後の頂点にジャンプ
                NcdIndex += 1
            Case Keys.Left, Keys.Right '経路図がTrueなら、選択されているNcdを変更
                If Not PntList.TgrPath Then Exit Sub

                Dim Index As Integer = NcdIndex
                ' The index is checked against PickPnt, not against the PathCode array, so this
                ' relies on the two lists staying the same length.
                If Index > UBound(PickPnt.ToArray) Then Exit Sub
                SetOld()
                Dim V() As String = Split(PathCode(Index), ControlChars.Tab)
                ' The stored selection minus one is moved by -1 for Left or +1 for Right (-1 then
                ' +2), then wrapped. With three tab-separated alternatives (UBound 2), Right from
                ' 2 gives 3, which wraps to 0; Left from 0 gives -1, which wraps to 2.
                Dim Crt As Integer = PathCodeSelect(Index) - 1

                If e.KeyCode = Keys.Right Then Crt += 2

                If Crt = -1 Then Crt = UBound(V)
                If Crt > UBound(V) Then Crt = 0
                PathCodeSelect(Index) = Crt

                RefreshOutPut()
            Case Keys.T 'PicToolのマウスカーソル地点にモジュールを設置
                ActToolUse()
            Case Keys.D 'PicTool設置モジュールを変更して再設置
                ' D re-places the most recent tool result at the new snap point, so it needs at
                ' least one earlier T result in PutOnXac.
                If PutOnXac Is Nothing OrElse PutOnXac.Count = 0 Then
                    Exit Sub
                End If

                SetPutOn(LastPutOn, SnapPnt)
            Case Keys.M
                ActMaruSearch()
            Case Keys.P
                ActPolySearch()
            Case Keys.L
                ActLineSearch()
            Case Keys.F 'Activeな要素のルートコードを変更
                ExtCodeSet("F")
            Case Keys.S 'Activeな要素のルートコードを変更
                ExtCodeSet("S")
            Case Keys.O
                SetOld()
                ActSetOrigin()
            Case Keys.Space 'Activeな要素を設定
                SetPickPnt(SnapPnt)
            Case Keys.A 'Activeな要素を設定
                Dim aXy As New Point2D
                ' The distance from the offset origin is scaled into axis units and shown rounded.
                ' The answer is mapped back: for HangPnt.X 12.5, offset 10 and scale 100 the
                ' prompt shows 250, and typing 300 gives X = 300/100 + 10 = 13.
                Dim DelX As Double = (HangPnt.X - GetOffSet()(0)) * Geom.AxisRngArr(0)

                Dim ValueX As Double = Val(NumInput(Geom.KeyAbsArray(0) & "の値を入力", NumNC(Math.Round(DelX)), 1))
                aXy.X = ValueX / Geom.AxisRngArr(0) + GetOffSet()(0)

                Dim DelY As Double = (HangPnt.Y - GetOffSet()(1)) * Geom.AxisRngArr(1)

                Dim ValueY As Double = Val(NumInput(Geom.KeyAbsArray(1) & "の値を入力", NumNC(Math.Round(DelY)), 1))
                aXy.Y = ValueY / Geom.AxisRngArr(1) + GetOffSet()(1)

                SetPickPnt(aXy)
            Case Keys.I 'Activeな要素を設定
                Dim aXy As New Point2D
                ' Same as the A key but starting from SnapPnt without rounding.
                Dim DelX As Double = (SnapPnt.X - GetOffSet()(0)) * Geom.AxisRngArr(0)
                DelX = Val(NumInput(Geom.KeyAbsArray(0) & "の値を入力", NumNC(DelX), 1))
                aXy.X = DelX / Geom.AxisRngArr(0) + GetOffSet()(0)

                Dim DelY As Double = (SnapPnt.Y - GetOffSet()(1)) * Geom.AxisRngArr(1)

                DelY = Val(NumInput(Geom.KeyAbsArray(1) & "の値を入力", NumNC(DelY), 1))
                aXy.Y = DelY / Geom.AxisRngArr(1) + GetOffSet()(1)

                SetPickPnt(aXy)

            Case Keys.Back
                UndoAct()
            Case Keys.C
                If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
                Dim Crt As Integer = PickPnt.Count
                ' Closing the figure appends the first point again after moving the list index to
                ' the new slot (Count). If the last point already lies on the first, the figure
                ' counts as closed and nothing is added.
                If EqCheck(PickPnt(Crt - 1).Distance(PickPnt(0)), 0) Then Exit Sub 'PickPntが同じだったら何もしない

                PntList.SetIndex(Crt)
                SetPickPnt(PickPnt(0))
                Exit Select
            Case Keys.BrowserBack
                If PntList.TgrInsert Then
                    PntList.TgrInsert = False
                    Exit Select
                End If
                ActSearchID()
            Case Keys.BrowserForward
                PntList.TgrPath = Not PntList.TgrPath
                RefreshOutPut()
                PictRevAct(Nothing)
            Case Keys.Delete
                RemoveBlock(NcdIndex)
            Case Keys.E
                ' The old index is kept because ActSearchID moves NcdIndex to the nearest point
                ' before it is removed. Afterwards the cursor returns to the old position, clamped
                ' to the new point count.
                Dim Idx As Integer = NcdIndex
                ActSearchID()
                RemoveBlock(NcdIndex)
                If PickPnt.Count < Idx Then 'キークリックで次にActiveになるべき場所
                    NcdIndex = PickPnt.Count
                Else
                    NcdIndex = Idx
                End If
            Case Keys.ShiftKey, Keys.NumPad0, Keys.D0
                If PntList.TgrInsert Then
                    PntList.TgrInsert = False
                    Exit Select
                End If
                ActSearchID()
            Case Keys.ControlKey
                ContextMenuStrip1.Show(Cursor.Position)
            Case Keys.Menu, Keys.Apps
                Call CallSnapConsole()
                e.Handled = True '他のFormでイベントが処理されないようにする
            Case Keys.Escape
                Dim CrtLst As New List(Of String)
                Dim ListBox As ListBox = MyConsole.ListBox1

                ListBox.BeginUpdate()

                ' With nothing selected, every layer item is selected and collected; otherwise
                ' every item is deselected and CrtLst stays empty. That list becomes EnhLayer_,
                ' which the circle search uses to filter layers, and the area is then redrawn.
                If ListBox.SelectedItems.Count = 0 Then
                    For i As Integer = 0 To ListBox.Items.Count - 1
                        ListBox.SetSelected(i, True)
                        CrtLst.Add(ListBox.Items(i))
                    Next
                Else
                    For i As Integer = 0 To ListBox.Items.Count - 1
                        ListBox.SetSelected(i, False)
                    Next
                End If

                EnhLayer_ = CrtLst

                ListBox.EndUpdate()
                ListBox = Nothing

                MyPict.DrawPict(MyPict.GetCrtArea)
            Case Keys.F1 'Activeな図面をクリップボードにコピー
                ActSendKey()

            Case Keys.F11
                PntList.TateYokoAct()
            Case Keys.F12
                PntList.YokoTateAct()

            Case Keys.D8, Keys.NumPad8 'ディスプレイクリスタルボール
                If SnapConsole.Visible Then
                    SnapConsole.Visible = False
                End If

                ' The view corners are scaled about the anchor point, which InvX and InvY convert
                ' from _anchorX and _anchorY. A factor of 1/1.1 shrinks the shown extent. For
                ' example, MinEdge.X 0 with the anchor at 50 moves to 50 - 50/1.1, about 4.55,
                ' while the key 2 factor of 1.1 moves it to -5.
                Dim LenRate As Single = 0.90909094F
                Dim AncPnt As New Point2D
                AncPnt.X = InvX(_anchorX)
                AncPnt.Y = InvY(_anchorY)

                Dim DelX As Double = (MinEdge.X - AncPnt.X) * LenRate
                Dim DelY As Double = (MinEdge.Y - AncPnt.Y) * LenRate
                Dim CrtLst As New List(Of Point2D)
                CrtLst.Add(AncPnt.ShiftPnt(DelX, DelY))
                DelX = (MaxEdge.X - AncPnt.X) * LenRate
                DelY = (MaxEdge.Y - AncPnt.Y) * LenRate
                CrtLst.Add(AncPnt.ShiftPnt(DelX, DelY))
                DrawPict(CrtLst)
            Case Keys.D2, Keys.NumPad2 'ディスプレイクリスタルボール
                Dim LenRate As Single = 1.1
                Dim AncPnt As New Point2D
                AncPnt.X = InvX(_anchorX)
                AncPnt.Y = InvY(_anchorY)

                Dim DelX As Double = (MinEdge.X - AncPnt.X) * LenRate
                Dim DelY As Double = (MinEdge.Y - AncPnt.Y) * LenRate
                Dim CrtLst As New List(Of Point2D)
                CrtLst.Add(AncPnt.ShiftPnt(DelX, DelY))
                DelX = (MaxEdge.X - AncPnt.X) * LenRate
                DelY = (MaxEdge.Y - AncPnt.Y) * LenRate
                CrtLst.Add(AncPnt.ShiftPnt(DelX, DelY))
                DrawPict(CrtLst)

            Case Keys.D4, Keys.NumPad4
                NcdIndex -= 1
            Case Keys.D6, Keys.NumPad6
                NcdIndex += 1
            Case Keys.D5, Keys.NumPad5
                DrawPict(Nothing)
            Case Else
                ' Keys with no case are silent unless TgrDebug is set, in which case the key code
                ' is shown to help map new keys.
                If TgrDebug Then MsgBox(e.KeyCode)
        End Select

        ' Reactivates the captured form, which may be Nothing if no form of this application was
        ' active.
        ThisForm?.Activate()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Prompts for a new value of the code named by Key (F or S from the key handler) and writes it
    ''' into the current point's ExtPathCode entry. The current point is the list index clamped to
    ''' the last point.
    ''' </summary>
    Private Sub ExtCodeSet(Key As String, Optional VarUnit As Single = 100)
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub

        Dim Crt As Integer = Math.Min(PntList.GetIndex, PickPnt.Count - 1) ' the append line takes the last point
        Dim Now As String = ""

        ' Walks backwards from the current point towards point 0 and stops at the first point
        ' whose code holds a token with this key. The shown default is therefore inherited from
        ' the nearest earlier point when the current one lacks it. Within one code the last
        ' matching token wins.
        For i As Integer = 0 To Crt
            Dim Idx As Integer = Crt - i

            Dim V() As String = Split(SeparateClm(Replace(ExtPathCode(Idx), "<_", "<")), "_")

            For j As Integer = 0 To V.Length - 1
                Dim W() As String = Split(V(j), "\")
                If W(0) = Key Then
                    Now = W(1)
                End If
            Next
            If Now <> "" Then
                Exit For
            End If
        Next

        ' With no key token anywhere, the prompt starts at 0.
        If Now = "" Then Now = "0"


        Dim NewVal As String = Val(NumInput(Key & "値をセットしてください", Now, VarUnit))
        ' A zero entry or an unchanged value is a no-op, so entering 0 cannot set the code to
        ' zero.
        If NewVal = 0 Or NewVal = Now Then
            Exit Sub
        Else
            Dim NewTok As String = Key & NewVal

            SetOld()

            Dim Lst As New List(Of String)
            Dim tgr As Boolean = False
            ' The current code is rebuilt token by token. The token with this key is replaced, and
            ' others lose their backslash through Join(W, ""). If the split yields F\100 and S\20,
            ' setting F to 150 writes "F150 S20". If no token had the key, the new one is appended
            ' at the end.
            For Each str As String In Split(SeparateClm(Replace(ExtPathCode(Crt), "<_", "<")), "_")
                If str <> "" Then
                    Dim W() As String = Split(str, "\")
                    If W(0) = Key Then
                        Lst.Add(NewTok)
                        tgr = True
                    Else
                        Lst.Add(Join(W, ""))
                    End If
                End If
            Next
            If tgr = False Then
                Lst.Add(NewTok)
            End If
            ExtPathCode(Crt) = Join(Lst.ToArray, " ")
            RefreshOutPut()
        End If
    End Sub

    Private Sub PictureBox1_DragDrop(sender As Object, e As DragEventArgs) Handles PictureBox1.DragDrop
        ' Dropped files are loaded one by one through SetFile, with directories skipped. When no
        ' files are dropped, non-empty dropped text goes to SetString instead.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
            Dim i As Integer
            For i = 0 To UBound(files)
                If Not IO.Directory.Exists(files(i)) AndAlso IO.File.Exists(files(i)) Then
                    SetFile(files(i))
                End If
            Next
        ElseIf e.Data.GetDataPresent(GetType(String)) Then
            Dim Str As String = e.Data.GetData(GetType(String))
            If Str <> "" Then
                SetString(Str)
            End If
        End If
    End Sub

    Private Sub PictureBox1_DragEnter(sender As Object, e As DragEventArgs) Handles PictureBox1.DragEnter
        ' Accepts the same two payloads that DragDrop handles, so the cursor shows Copy only when
        ' the drop will do something.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(GetType(String)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Owner.Close()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub FormDraw_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' The three companion forms mirror this form's visibility. The loop stops at the first
        ' Nothing entry, so forms after it in the array are left alone.
        Dim Crt() As Form = {MyConsole, MenuConsole, PntList}
        For Each Frm As Form In Crt
            If Frm Is Nothing Then Exit For
            Frm.Visible = Me.Visible
        Next
    End Sub

    Private Sub FormDraw_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Minimizing hides the companion forms; any other window state shows them again.
        Dim Crt() As Form = {MyConsole, MenuConsole, PntList}
        For Each Frm As Form In Crt
            If Frm Is Nothing Then Exit For

            If Me.WindowState = FormWindowState.Minimized Then
                Frm.Visible = False
            Else
                Frm.Visible = True
            End If

        Next
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Hides the drawing window and brings the owner form to the front instead of closing
        ' anything.
        Me.Visible = False
        Owner.Visible = True
        Owner.Activate()
    End Sub

    Private Sub ActSearchID()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim StrLst As New List(Of String)
        Dim DistLst As New List(Of Double)
        For i As Integer = 0 To UBound(PickPnt.ToArray)
            ' The entries are sorted by their numeric distance, so Lst(0) is the nearest
            ' point.
            Dim Str As String = HangPnt.Distance(PickPnt(i)).ToString("00000.00000")
            StrLst.Add(Str & ControlChars.Tab & i)
            DistLst.Add(HangPnt.Distance(PickPnt(i)))
        Next

        Dim Lst() As String = StrLst.ToArray
        ' Array.Sort reorders the index strings by the matching numeric distances, which sort a
        ' copy made by ToArray. The zero-padded text is only carried along and is not what decides
        ' the order.
        Array.Sort(DistLst.ToArray, Lst)

        ' The point index after the tab in the nearest entry becomes the active index, and PntList
        ' is told that the index changed.
        NcdIndex = Val(Split(Lst(0), ControlChars.Tab)(1))
        PntList.IndexChange()

    End Sub
    Private Sub ActToolUse()
        If PicTool.Count = 0 Then Exit Sub

        Dim ToolDict As New Dictionary(Of String, String)

        ' Only .exe and .xad entries are offered. A duplicate file name is keyed by its full path
        ' instead, and a path already present is skipped, so each dictionary key maps to one tool
        ' file.
        For Each str As String In PicTool
            Dim Ext As String = LCase(IO.Path.GetExtension(str))
            If Ext = ".exe" Or Ext = ".xad" Then
                Dim Name As String = IO.Path.GetFileName(str)
                RefFileNameClean(Name)
                If ToolDict.ContainsKey(Name) Then Name = str
                If Not ToolDict.ContainsKey(Name) Then ToolDict.Add(Name, str)
            End If
        Next

        Dim Slct As New FormSelect
        Slct.Text = "ツール一覧"

        Dim Idx As Integer = Slct.ReturnIndex(ToolDict.Keys.ToArray, -1)
        If Idx = -1 Then Exit Sub

        ' Dictionary Keys and Values enumerate in the same order, so the position picked from the
        ' key list indexes the matching path.
        Dim PCTool As String = ToolDict.Values.ToArray(Idx)
        Dim Ext2 As String = IO.Path.GetExtension(PCTool)

        If LCase(Ext2) = ".exe" Then
            Dim p As New System.Diagnostics.Process()
            '起動する実行ファイルのパスを指定する
            p.StartInfo.FileName = PCTool
            '引数を指定する
            p.StartInfo.Arguments = SnapPnt.X & "," & SnapPnt.Y

            ' The path's extension is cut off, Len(Ext2) characters from the end, and replaced by
            ' .xac. For example, C:\t\put.exe becomes C:\t\put.xac, the file the tool is expected
            ' to write.
            PCTool = StrReverse(StrReverse(PCTool).Substring(Len(Ext2))) & ".xac"
            If IO.File.Exists(PCTool) Then
                ' A stale result is deleted first, so a file found after the run must come from
                ' this run. The wait loop gives the deletion up to about 50 seconds (1001 polls of
                ' 50 ms) to take effect.
                IO.File.Delete(PCTool)
            End If

            For i = 0 To 1000

                If Not IO.File.Exists(PCTool) Then Exit For
                Thread.Sleep(50)
            Next i

            ' The tool receives the snap point as "X,Y" and is run synchronously. Afterwards the
            ' result file is polled for up to about 5 seconds (101 polls of 50 ms).
            p.Start()
            '終了を待つ
            p.WaitForExit()
            p.Dispose()

            For i = 0 To 100
                If IO.File.Exists(PCTool) Then Exit For
                Thread.Sleep(50)
            Next i
        End If

        ' For an .xad tool, PCTool still holds the selected file, so that file is read directly
        ' without running anything.
        If IO.File.Exists(PCTool) Then
            Dim CrtText As String = IO.File.ReadAllText(PCTool)

            If Trim(CrtText) <> "" Then
                Dim CrtList() As String = Split(CrtText, vbCrLf)

                Dim Crts As New List(Of String)

                ' Only non-blank lines containing a tab are kept as placement data. The first line
                ' of the file, taken as is, becomes the entry's name in PutOnName.
                For Each TextP As String In CrtList
                    If Trim(TextP) <> "" Then
                        If TextP.IndexOf(ControlChars.Tab) <> -1 Then
                            Crts.Add(TextP)
                        End If
                    End If
                Next

                Dim StrLine As String = Join(Crts.ToArray, vbCrLf)

                If PutOnName Is Nothing Then PutOnName = New List(Of String)
                PutOnName.Add(CrtList(0))


                If PutOnXac Is Nothing Then PutOnXac = New List(Of String)
                PutOnXac.Add(StrLine)

                ' The new result becomes LastPutOn, which the D key reuses, and it is placed at
                ' SnapPnt at once.
                LastPutOn = PutOnXac.Count - 1
                SetPutOn(LastPutOn, SnapPnt)
            End If
        End If

    End Sub
    Private Sub ActMaruSearch()
        Dim Lst As New List(Of EntDraw)
        Dim XyLst As New List(Of Point2D)
        ' Only CIRCLE entities on layers listed in EnhLayer are considered. XyLst keeps their
        ' centres in the same order as Lst, so an index i refers to the same circle in both.
        For Each EntCrt As EntDraw In PictEnt
            If UCase(EntCrt.EntType) = "CIRCLE" Then
                If EnhLayer.IndexOf(EntCrt.Layer) <> -1 Then
                    Lst.Add(EntCrt)
                    XyLst.Add(EntCrt.Pos(0))
                End If
            End If
        Next
        If Lst.Count = 0 Then
            MsgBox("サーチに失敗しました(T_T)")
            Exit Sub
        End If

        Dim AryCrt() As EntDraw = Lst.ToArray : Lst = Nothing

        Dim MinDist As Double = Double.MaxValue
        Dim NearLst As New List(Of Integer)
        Dim NearPnt As New Point2D
        Dim RLst As New List(Of Double)
        Dim ColorLst As New List(Of String)

        For i As Integer = 0 To UBound(AryCrt)
            Dim O As EntDraw = AryCrt(i)
            Dim Pos As Point2D = O.Pos(0)
            Dim Dist As Double = SnapPnt.Distance(Pos)
            ' The equality test comes before the less-than test, so circles at the current minimum
            ' distance are added only when they share the nearest centre. This gathers every
            ' radius and colour pair drawn at that one centre as the pattern to match.
            If EqCheck(MinDist, Dist) Then '距離が同じなら
                If NearPnt.OnCheck(Pos) Then
                    NearLst.Add(i)
                    RLst.Add(O.Radius)
                    ColorLst.Add(Join({CStr(O.RGB(0)), CStr(O.RGB(1)), CStr(O.RGB(2))}, " "))
                End If

            ElseIf Dist < MinDist Then
                MinDist = Dist
                NearLst = New List(Of Integer)
                NearLst.Add(i)
                NearPnt = Pos
                RLst = New List(Of Double)
                RLst.Add(O.Radius)
                ColorLst = New List(Of String)
                ColorLst.Add(Join({CStr(O.RGB(0)), CStr(O.RGB(1)), CStr(O.RGB(2))}, " "))
            End If
        Next

        Dim ListX As New List(Of Point2D)
        ListX.Add(NearPnt)
        ' Every other centre not already accepted is tested by gathering all circles drawn there.
        ' The centre is accepted only if each reference radius and colour pair has an equal circle
        ' among them. A centre with extra circles still matches, but one missing any reference
        ' circle does not.
        For i As Integer = 0 To UBound(AryCrt)
            If NearLst.IndexOf(i) = -1 Then
                Dim Pos As Point2D = XyLst(i)
                Dim Hit As Boolean = False
                For Each P As Point2D In ListX
                    If Pos.OnCheck(P) Then
                        Hit = True
                        Exit For
                    End If
                Next
                If Hit = False Then
                    Dim LstW As New List(Of EntDraw)
                    For Each O As EntDraw In AryCrt
                        If Pos.OnCheck(O.Pos(0)) Then
                            LstW.Add(O)
                        End If
                    Next
                    Dim Tgr As Boolean = True
                    For j As Integer = 0 To RLst.Count - 1
                        Dim Hit1 As Boolean = False
                        For Each O As EntDraw In LstW
                            If EqCheck(RLst(j), O.Radius) AndAlso ColorLst(j) = Join({CStr(O.RGB(0)), CStr(O.RGB(1)), CStr(O.RGB(2))}, " ") Then
                                Hit1 = True
                                Exit For
                            End If
                        Next
                        If Hit1 = False Then
                            Tgr = False
                            Exit For
                        End If
                    Next

                    If Tgr = True Then
                        ListX.Add(XyLst(i))
                    End If
                End If
            End If
        Next

        ' The chain starts at the nearest centre, and each pass of the loop moves one point from
        ' ListX to ListX2.
        Dim ListX2 As New List(Of Point2D)
        ListX2.Add(ListX(0))
        ListX.Remove(ListX2(0))

        Do
            If ListX.Count = 0 Then
                Exit Do
            End If
            Dim LastPnt As Point2D = ListX2(ListX2.Count - 1)
            Dim ListHit As New List(Of Point2D) 'このシェイプに繋がるPos

            ' Candidates that lie on some entity which also passes through the last chained point
            ' are preferred. The nearest of these is taken next; only when none exists does the
            ' nearest remaining point overall get taken.
            For Each O As EntDraw In PictEnt
                If O.CheckOnPnt(LastPnt) Then
                    For Each P As Point2D In ListX
                        If O.CheckOnPnt(P) Then
                            If ListHit.IndexOf(P) = -1 Then
                                ListHit.Add(P)
                            End If
                        End If
                    Next
                End If
            Next

            If ListHit.Count = 0 Then
                Dim Short2 As Double = 999999999
                Dim ShortPnt2 As New Point2D
                For Each P As Point2D In ListX
                    Dim Dist As Double = LastPnt.Distance(P)
                    If Dist < Short2 Then
                        ShortPnt2 = P
                        Short2 = Dist
                    End If
                Next
                ListX2.Add(ShortPnt2)
                ListX.Remove(ShortPnt2)
            Else
                Dim Short2 As Double = 999999999
                Dim ShortPnt2 As New Point2D
                For Each P As Point2D In ListHit
                    Dim Dist As Double = LastPnt.Distance(P)
                    If Dist < Short2 Then
                        ShortPnt2 = P
                        Short2 = Dist
                    End If
                Next
                ListX2.Add(ShortPnt2)
                ListX.Remove(ShortPnt2)
            End If
        Loop


        ' The ordered centres, nearest first, are handed to SetPoints.
        Call SetPoints(ListX2.ToArray)
        Exit Sub
    End Sub
End Class
