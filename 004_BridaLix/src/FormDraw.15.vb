' Runs the drawing canvas: geometry helpers, numeric-input dialogs, start-up from saved settings,
' loading files, and mouse handling for panning, zooming, snapping and picking. The view is the
' rectangle between MinEdge and MaxEdge in drawing coordinates; panning and zooming build a new
' pair of corners and pass it to DrawPict. Mouse handlers share anchor fields: Anc_X/Anc_Y hold
' the pan origin, _anchorX/_anchorY the last cursor pixel for text-box zooming, and
' LastMouseX/LastMouseY filter out moves that did not change position. FormDraw_Load must run
' before any mouse handler, because it creates _hintTip, SnapConsole and the edge points those
' handlers use.
Imports BridaLix
Imports System.IO

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Tests whether PntChk lies on a circle or arc within ErrRng of the radius. For arcs, the
    ''' point's angle from GetAng (0 to 2π) is compared with StartAngle and EndAngle, so those must
    ''' use the same radian range. When StartAngle &gt; EndAngle the arc wraps past zero: with Start
    ''' 5.5 and End 0.5, angle 6.0 passes and angle 3.0 is rejected.
    ''' </summary>
    Private Function CheckArcOn(VarArc As EntDraw, PntChk As Point2D) As Boolean
        Dim Dist As Double = VarArc.Pos(0).Distance(PntChk)
        If Math.Abs(Dist - VarArc.Radius) > ErrRng Then
            Return False
        End If
        ' A full circle has no angular limits, so meeting the radius test is enough.
        If UCase(VarArc.EntType) = "CIRCLE" Then
            Return True
        End If
        Dim Ang As Double = GetAng(PntChk.X - VarArc.Pos(0).X, PntChk.Y - VarArc.Pos(0).Y)
        If VarArc.StartAngle < VarArc.EndAngle Then
            If Ang < VarArc.StartAngle Or Ang > VarArc.EndAngle Then
                Return False
            End If
        Else
            If (Ang > VarArc.EndAngle And Ang < VarArc.StartAngle) Then
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Math.Atan2 returns a value from -π to π; adding 2π to negative results gives 0 to 2π, so (0,
    ''' -1) gives 3π/2 rather than -π/2.
    ''' </summary>
    Private Function GetAng(VarX As Double, VarY As Double) As Double
        Dim ReturnVal As Double
        ReturnVal = Math.Atan2(VarY, VarX)
        If ReturnVal < 0 Then
            ReturnVal = ReturnVal + Math.PI * 2
        End If
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Rotates a point about the origin by VarAng radians, counter-clockwise for positive angles;
    ''' (1, 0) turned by π/2 gives about (0, 1).
    ''' </summary>
    Private Function SpinXY(VarPos As Point2D, VarAng As Double) As Point2D
        Return New Point2D With {.X = SpinX(VarPos.X, VarPos.Y, VarAng), .Y = SpinY(VarPos.X, VarPos.Y, VarAng)}
    End Function

    Private Function SpinX(X As Double, Y As Double, Ang As Double) As Double
        Return X * Math.Cos(Ang) - Y * Math.Sin(Ang)
    End Function

    Private Function SpinY(X As Double, Y As Double, Ang As Double) As Double
        Return X * Math.Sin(Ang) + Y * Math.Cos(Ang)
    End Function

    ''' <summary>
    ''' AciToRgb must return red, green and blue in elements 0 to 2, each 0 to 255, or
    ''' Color.FromArgb throws. The caller owns the returned Pen and must dispose it.
    ''' </summary>
    Function CreatePenACI(VarACI As Integer)
        Dim D() As Integer = AciToRgb(VarACI)
        Return New Pen(Color.FromArgb(D(0), D(1), D(2)))
    End Function

    ''' <summary>
    ''' Shows VolConsole modally with this form as owner and returns its ResultCstr; an empty title
    ''' is replaced with a default prompt.
    ''' </summary>
    Private Function NumInput(VarTitle As String, VarDeffalt As String, Optional VarStep As Single = 1) As String
        Dim VolCon As New VolConsole '数値入力コンソール
        With VolCon
            If VarTitle = "" Then
                VarTitle = "数値を入力してください"
            End If
            .Title = VarTitle
            .TextBox1.Text = VarDeffalt
            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With

        ' The result is copied to a local before Dispose, so it is read while the dialog object is
        ' still valid.
        Dim D_Result As String = VolCon.ResultCstr
        VolCon.Dispose()
        Return D_Result
    End Function

    ''' <summary>
    ''' Same dialog as NumInput, but shown TopMost, and it returns ThroughReturn instead of
    ''' ResultCstr.
    ''' </summary>
    Private Function NumInputThrough(Title As String, Deff As String, Optional VarStep As Single = 1) As String
        Dim VolCon As New VolConsole '数値入力コンソール
        With VolCon
            If Title = "" Then Title = "数値を入力してください"
            .Title = Title
            .TopMost = True
            .TextBox1.Text = Deff
            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With
        Dim D_Result As String = VolCon.ThroughReturn
        VolCon.Dispose()
        Return D_Result
    End Function

    Private Sub FormDraw_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AllowDrop = True
        PictureBox1.AllowDrop = True
        Pict = PictureBox1
        PictCnt = New Point2D
        MinEdge = New Point2D
        MaxEdge = New Point2D
        ' Each setting falls back to the given default when GetCnf finds none; Val turns an
        ' unparsable value into 0.
        SnapColor = Val(GetCnf("SnapColor", 30))
        SnapSize = Val(GetCnf("SnapSize", 10))
        PickColor = Val(GetCnf("PickColor", 171))
        ' The circle drawing range is clamped to 0 to 100 and then scaled by 0.06, so 50 gives 3.0
        ' and the largest possible value is 6.0; an empty or missing setting gives 0.
        Dim DrawRng As Single = Val(GetCnf("CircleDrawRange", ""))
        If DrawRng > 100 Then DrawRng = 100
        If DrawRng < 0 Then DrawRng = 0
        RngDrawC = DrawRng * 0.06
        TgrAntiAlias = (LCase(GetCnf("AntiAlias", "")) = "on")
        ' Assigning an empty ContextMenuStrip replaces the text box's built-in edit menu on
        ' right-click.
        TextBox1.ContextMenuStrip = New ContextMenuStrip

        If _hintTip Is Nothing Then
            _hintTip = New ToolTip()
        End If
        With _hintTip
            .Active = True
            .UseAnimation = True
            .InitialDelay = 300
            .AutoPopDelay = 30000
            .ReshowDelay = 300
            .ShowAlways = True
            .BackColor = Color.Black
            .ForeColor = Color.White
        End With


        SnapConsoleReady()

        ' The canvas is made square, using the primary screen's working-area height for both
        ' sides.
        Dim BoundSize As Integer = Screen.PrimaryScreen.WorkingArea.Height
        Pict.Left = 0
        Pict.Width = BoundSize
        Pict.Top = 0
        Pict.Height = BoundSize
        Pict.BackColor = Color.Black
        TTs = New ToolTip
        TTs.SetToolTip(Button1, "終了")
        TTs.SetToolTip(Button2, "最小化")
        TTs.SetToolTip(Button3, "待機コンソールに戻ります")
        TTs.SetToolTip(Button4, "CAD図形の表示/非表示を切り替えます" & ControlChars.NewLine & "(表示レイヤーすべてを有効・無効にする)" & ControlChars.NewLine &
                       "ショートカットキー：Esc")
        TTs.SetToolTip(Button5, "選択図形の関連表示を切り替えます")

        SilentSetCnf("ShowIndex", "ON")
        ' Only the word off, in any letter case, turns the index display off; any other value,
        ' including an empty one, turns it on.
        TgrShowIndex = Not (LCase(GetCnf("ShowIndex", "")) = "off")
    End Sub


    ''' <summary>
    ''' Creates the snap popup once and then only refreshes it. Manual start position lets
    ''' CallSnapConsole place it at the cursor, and the first two AxisKey strings label its two
    ''' boxes.
    ''' </summary>
    Sub SnapConsoleReady()
        If SnapConsole Is Nothing Then
            SnapConsole = New PictPopup()
        End If
        With SnapConsole
            .StartPosition = FormStartPosition.Manual
            Dim SnapText() As String = AxisKey()
            .Label1.Text = SnapText(0)
            .Label2.Text = SnapText(1)
            .TextBox1.TextAlign = HorizontalAlignment.Center
            .TextBox2.TextAlign = HorizontalAlignment.Center
        End With
    End Sub

    ''' <summary>
    ''' Picks a loader by extension, ignoring letter case. Extensions .nc, .ncd and .dat are
    ''' accepted but do nothing, and any other extension shows a message naming it.
    ''' </summary>
    Private Sub SetFile(VarPath As String)
        Dim _Ext As String = Path.GetExtension(VarPath)
        Select Case LCase(_Ext)
            Case ".xac"
                SetXacPutOn(File.ReadAllText(VarPath))
            Case ".jww", ".dxf", ".dwg"
                ' For CAD formats, Form1.SetFile reloads the geometry and may replace this form's
                ' pick points, H/V inclusion flags and path codes, with their _Old histories. Each
                ' non-null list is copied to an array first and rebuilt afterwards; a list that
                ' was Nothing before the load is left as the loader set it.
                Dim D_Ind As Integer = NcdIndex

                'アンドゥ用の退避
                Dim D_PickPnt() As Point2D = Nothing
                If PickPnt IsNot Nothing Then D_PickPnt = PickPnt.ToArray
                Dim D_PickPnt_Old() As List(Of Point2D) = Nothing
                If PickPnt_Old IsNot Nothing Then D_PickPnt_Old = PickPnt_Old.ToArray
                Dim D_IncH() As Boolean = Nothing
                If IncH IsNot Nothing Then D_IncH = IncH.ToArray()
                Dim D_IncH_Old() As List(Of Boolean) = Nothing
                If IncH_Old IsNot Nothing Then D_IncH_Old = IncH_Old.ToArray
                Dim D_IncV() As Boolean = Nothing
                If IncV IsNot Nothing Then D_IncV = IncV.ToArray()
                Dim D_IncV_Old() As List(Of Boolean) = Nothing
                If IncV_Old IsNot Nothing Then D_IncV_Old = IncV_Old.ToArray
                Dim D_PathCode() As String = Nothing
                If PathCode IsNot Nothing Then D_PathCode = PathCode.ToArray
                Dim D_PathCode_Old() As List(Of String) = Nothing
                If PathCode_Old IsNot Nothing Then D_PathCode_Old = PathCode_Old.ToArray
                Dim D_PathCodeSelect() As Integer = Nothing
                If PathCodeSelect IsNot Nothing Then D_PathCodeSelect = PathCodeSelect.ToArray
                Dim D_PathCodeSelectOLD() As List(Of Integer) = Nothing
                If PathCodeSelectOLD IsNot Nothing Then D_PathCodeSelectOLD = PathCodeSelectOLD.ToArray
                Dim D_ExtPathCode() As String = Nothing
                If ExtPathCode IsNot Nothing Then D_ExtPathCode = ExtPathCode.ToArray
                Dim D_ExtPathCode_Old() As List(Of String) = Nothing
                If ExtPathCode_Old IsNot Nothing Then D_ExtPathCode_Old = ExtPathCode_Old.ToArray

                Form1.SetFile(VarPath, False) '読込

                If D_PickPnt IsNot Nothing Then PickPnt = D_PickPnt.ToList
                If D_PickPnt_Old IsNot Nothing Then PickPnt_Old = D_PickPnt_Old.ToList
                If D_IncH IsNot Nothing Then IncH = D_IncH.ToList
                If D_IncH_Old IsNot Nothing Then IncH_Old = D_IncH_Old.ToList
                If D_IncV IsNot Nothing Then IncV = D_IncV.ToList
                If D_IncV_Old IsNot Nothing Then IncV_Old = D_IncV_Old.ToList
                If D_PathCode IsNot Nothing Then PathCode = D_PathCode.ToList
                If D_PathCode_Old IsNot Nothing Then PathCode_Old = D_PathCode_Old.ToList
                If D_PathCodeSelect IsNot Nothing Then PathCodeSelect = D_PathCodeSelect.ToList
                If D_PathCodeSelectOLD IsNot Nothing Then PathCodeSelectOLD = D_PathCodeSelectOLD.ToList
                If D_ExtPathCode IsNot Nothing Then ExtPathCode = D_ExtPathCode.ToList
                If D_ExtPathCode_Old IsNot Nothing Then ExtPathCode_Old = D_ExtPathCode_Old.ToList()
                ' Redrawing runs before NcdIndex is restored, and PntList.IndexChange then brings
                ' the point list in line with the restored index.
                RefreshOutPut() '全描画のコスト増
                NcdIndex = D_Ind
                PntList.IndexChange()

            Case ".nc", ".ncd", ".dat"
                '読込非対応
            Case Else
                MsgBox("不正な拡張子です ('Д')" & ControlChars.NewLine & _Ext, vbOKOnly)
        End Select

    End Sub

    Private Sub SetString(VarStr As String)

    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        ' MouseMove can fire without the pointer moving; returning here skips the redraw, snapping
        ' and text update.
        If LastMouseX = e.X And LastMouseY = e.Y Then Exit Sub '移動量なし＝あらゆる反映不要
        Select Case e.Button
            Case MouseButtons.Middle 'Move Pict
                _hintTip.Active = False
                ' Middle-button drag pans: the pixel offset since the last event is converted to
                ' drawing units by ScaleInv, both corners are shifted, and the anchor is reset, so
                ' each event pans only by the newest step.
                Dim D_X As Double = ScaleInv(Anc_X - e.X)
                Dim D_Y As Double = ScaleInv(e.Y - Anc_Y)
                Dim Hozon As New List(Of Point2D)
                Hozon.Add(MinEdge.ShiftPnt(D_X, D_Y))
                Hozon.Add(MaxEdge.ShiftPnt(D_X, D_Y))
                DrawPict(Hozon)
                Anc_X = e.X
                Anc_Y = e.Y
            Case Else
                If _hintTip.Active = False Then
                    _hintTip.Active = True
                End If
                ' HangPnt follows the cursor in drawing coordinates, and SetSnap updates the snap
                ' state before the readout is built.
                HangPnt.X = InvX(e.X)
                HangPnt.Y = InvY(e.Y)
                SetSnap(e.X, e.Y)
                ' The readout has three lines: pixel position, drawing position formatted by
                ' NumNC, and the snap values joined with a slash.
                Dim D_TTstr As String = e.X.ToString & "/" & e.Y.ToString
                D_TTstr = D_TTstr & ControlChars.NewLine & NumNC(InvX(e.X).ToString) & "/" & NumNC(InvY(e.Y).ToString)
                D_TTstr = D_TTstr & ControlChars.NewLine & Join(ArraySnapValue(), "/")
                TextBox1.Text = D_TTstr
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = 0

                ' Focus stays on TextBox1 so wheel input can reach TextBox1_MouseWheel, which
                ' zooms about the _anchorX/_anchorY saved next.
                If Not ActiveControl Is TextBox1 Then
                    ActiveControl = TextBox1
                End If
                _anchorX = e.X
                _anchorY = e.Y
        End Select
        LastMouseX = e.X
        LastMouseY = e.Y
    End Sub


    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Select Case e.Button
            Case MouseButtons.Left   'ピックポイント指定
                ' The pick point is taken from SnapPnt, the snapped position, not from the raw
                ' click pixel.
                SetPickPnt(SnapPnt)
            Case MouseButtons.Middle
                ' Passes Nothing instead of a new corner pair.
                DrawPict(Nothing)
        End Select
    End Sub

    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        Select Case e.Button
            Case MouseButtons.Middle
                Anc_X = e.X
                Anc_Y = e.Y
                If SnapConsole.Visible Then SnapConsole.Visible = False
            Case MouseButtons.Right
                CallSnapConsole()
            Case MouseButtons.XButton1
                ' While point insertion is on, the first back-button press only switches it off; a
                ' later press runs the ID search.
                If PntList.TgrInsert Then
                    PntList.TgrInsert = False
                    Exit Sub
                End If
                ActSearchID()
            Case MouseButtons.XButton2
                ' Toggles the path display flag in PntList, then does a full redraw.
                PntList.TgrPath = Not PntList.TgrPath
                RefreshOutPut() '全描画のコスト増
                PictRevAct(Nothing)
            Case MouseButtons.Left
        End Select
    End Sub

    Private Sub CallSnapConsole()
        ' Places the popup 10 pixels up and left of the cursor, then pulls it back inside the
        ' working area's right and bottom edges. With a 1920-wide area, a 300-wide popup and the
        ' cursor at X 1800, Left becomes 1790 and then 1620.
        SnapConsole.Left = Cursor.Position.X - 10
        If SnapConsole.Left + SnapConsole.Width > Screen.PrimaryScreen.WorkingArea.Width Then SnapConsole.Left = Screen.PrimaryScreen.WorkingArea.Width - SnapConsole.Width
        SnapConsole.Top = Cursor.Position.Y - 10
        If SnapConsole.Top + SnapConsole.Height > Screen.PrimaryScreen.WorkingArea.Height Then SnapConsole.Top = Screen.PrimaryScreen.WorkingArea.Height - SnapConsole.Height
        With SnapConsole
            Dim D_Str() As String = ArraySnapValue()
            .TextBox1.Text = D_Str(0)
            .TextBox2.Text = D_Str(1)
            .Visible = True
            .Activate()
        End With
    End Sub

    ''' <summary>
    ''' Zooms about the cursor's drawing position: each corner's offset from that point is
    ''' multiplied by Ratio, so the point under the cursor stays fixed. Wheel-up uses 1/1.1, which
    ''' shrinks the view (zoom in). With edges X 0 and 100 and the cursor at 50, zooming in gives
    ''' about 4.55 and 95.45.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        If SnapConsole.Visible Then SnapConsole.Visible = False
        Dim Ratio As Single = 1.1
        If e.Delta > 0 Then Ratio = 1 / Ratio
        Dim D_XY As New Point2D
        With D_XY
            .X = InvX(e.X)
            .Y = InvY(e.Y)
        End With
        Dim D_X As Double = (MinEdge.X - D_XY.X) * Ratio
        Dim D_Y As Double = (MinEdge.Y - D_XY.Y) * Ratio
        Dim Hozon As New List(Of Point2D)
        Hozon.Add(D_XY.ShiftPnt(D_X, D_Y))
        D_X = (MaxEdge.X - D_XY.X) * Ratio
        D_Y = (MaxEdge.Y - D_XY.Y) * Ratio
        Hozon.Add(D_XY.ShiftPnt(D_X, D_Y))
        DrawPict(Hozon)
    End Sub

    ''' <summary>
    ''' Same zoom as on the picture box, but centred on the last cursor position saved by MouseMove,
    ''' since TextBox1 holds focus and its own mouse coordinates do not map to the canvas.
    ''' </summary>
    Private Sub TextBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseWheel
        If SnapConsole.Visible Then SnapConsole.Visible = False
        Dim Ratio As Single = 1.1
        If e.Delta > 0 Then Ratio = 1 / Ratio
        Dim D_XY As New Point2D
        With D_XY
            .X = InvX(_anchorX)
            .Y = InvY(_anchorY)
        End With
        Dim D_X As Double = (MinEdge.X - D_XY.X) * Ratio
        Dim D_Y As Double = (MinEdge.Y - D_XY.Y) * Ratio
        Dim Hozon As New List(Of Point2D)
        Hozon.Add(D_XY.ShiftPnt(D_X, D_Y))
        D_X = (MaxEdge.X - D_XY.X) * Ratio
        D_Y = (MaxEdge.Y - D_XY.Y) * Ratio
        Hozon.Add(D_XY.ShiftPnt(D_X, D_Y))
        DrawPict(Hozon)
    End Sub



    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        ' Setting TopMost to True and then straight back to False brings each window to the front
        ' without leaving it always on top; Activate then gives this form focus.
        MyConsole.TopMost = True : MyConsole.TopMost = False
        MenuConsole.TopMost = True : MenuConsole.TopMost = False
        PntList.TopMost = True : PntList.TopMost = False
        Activate()
    End Sub
    Private Sub PictureBox1_MouseHover(sender As Object, e As EventArgs) Handles PictureBox1.MouseHover
    End Sub

End Class
