''' <summary>
''' Operation console under FormMenu (MyConsole, created by Common.OpenConsole). ComboBox1 lists
''' the origins (UCS) in step with PictUCS, TextBox1 and TextBox2 hold the selected origin in
''' output units for H and V, ComboBox3 lists Geometry's coordinate systems (Geom.Crt) and
''' ListBox1 the layers (EnhLayer).
''' </summary>
Public Class OpConsole
    Private TT As ToolTip
    ' False while Load fills the controls, so their events do not refresh before FormDraw exists.
    Private TgrReady As Boolean

    Private Sub OpConsole_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TT = New ToolTip
        TT.InitialDelay = 100
        TT.SetToolTip(ComboBox1, "原点(UCS)を選択します")
        TT.SetToolTip(ComboBox3, "出力座標系を選択します")
        TT.SetToolTip(TextBox1, "原点 ヨコ (Enterで反映)")
        TT.SetToolTip(TextBox2, "原点 タテ (Enterで反映)")
        TT.SetToolTip(ListBox1, "表示・検索するレイヤーを選択します")

        ' ComboBox1 items and PictUCS share indexes (AddOffSet, ActSetOrigin rely on it).
        ComboBox1.Items.Clear()
        Dim SelIdx As Integer = 0
        For i As Integer = 0 To PictUCS.Count - 1
            ComboBox1.Items.Add(PictUCS(i).Tag)
            If PictUCS(i).Tag = SelectedUCS.Tag Then SelIdx = i
        Next
        ComboBox1.SelectedIndex = SelIdx

        ComboBox3.Items.Clear()
        ComboBox3.Items.AddRange(Geom.GetDimNameArray)
        ComboBox3.SelectedIndex = Geom.Crt

        ListBox1.Items.Clear()
        For Each Lay As String In PictLayer
            ListBox1.Items.Add(Lay)
        Next

        ' The point list hangs under this console and reaches the bottom of the screen.
        If PntList IsNot Nothing Then PntList.Top = Me.Top + Me.Height + 2
        TgrReady = True
    End Sub

    ''' <summary>
    ''' Writes the selected origin (drawing units) in output units, so that the readers of
    ''' TextBox1/TextBox2 (ArraySnapValue, NcdPosX…) agree with GetOffSet.
    ''' </summary>
    Private Sub SetOffSetText()
        If ComboBox1.SelectedIndex = -1 Then Exit Sub
        Dim Rng() As Single = Geom.AxisRngArr
        Dim Org As Point2D = PictUCS(ComboBox1.SelectedIndex)
        TextBox1.Text = NumNC(Org.X * Rng(0))
        TextBox2.Text = NumNC(Org.Y * Rng(1))
    End Sub

    ''' <summary>
    ''' A typed origin moves the selected UCS entry: text / AxisRng gives drawing units.
    ''' </summary>
    Private Sub ApplyOffSetText()
        ' Only typed text counts (Modified); re-reading the rounded text would shift the origin.
        If Not (TextBox1.Modified Or TextBox2.Modified) Then Exit Sub
        If ComboBox1.SelectedIndex = -1 Then Exit Sub
        Dim Rng() As Single = Geom.AxisRngArr
        Dim Org As Point2D = PictUCS(ComboBox1.SelectedIndex)
        If TextBox1.Modified Then Org.X = Val(TextBox1.Text) / Rng(0)
        If TextBox2.Modified Then Org.Y = Val(TextBox2.Text) / Rng(1)
        TextBox1.Modified = False
        TextBox2.Modified = False
        PictUCS(ComboBox1.SelectedIndex) = Org
        RefreshOutPut()
        PictRevAct()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        SetOffSetText()
        If Not TgrReady Then Exit Sub
        RefreshOutPut()
        PictRevAct()
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        If Not TgrReady Or ComboBox3.SelectedIndex = -1 Then Exit Sub
        Geom.Crt = ComboBox3.SelectedIndex
        ' The axis ratios and keys change with the system.
        SetOffSetText()
        If SnapConsole IsNot Nothing Then
            Dim SnapText() As String = AxisKey()
            SnapConsole.Label1.Text = SnapText(0)
            SnapConsole.Label2.Text = SnapText(1)
            SnapConsole.Visible = False
        End If
        RefreshOutPut()
        PictRevAct()
    End Sub

    Private Sub TextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown, TextBox2.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ApplyOffSetText()
        End If
    End Sub

    Private Sub TextBox_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave, TextBox2.Leave
        ApplyOffSetText()
    End Sub

    ''' <summary>
    ''' Only the user's clicks and keys set the layers. The field EnhLayer_ is set, as
    ''' FormDraw.4 (Esc) does, because the EnhLayer property re-selects this list.
    ''' </summary>
    Private Sub ListBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseUp
        SetLayerFromList()
    End Sub

    Private Sub ListBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ListBox1.KeyUp
        SetLayerFromList()
    End Sub

    Private Sub SetLayerFromList()
        Dim CrtLst As New List(Of String)
        For Each Itm As Object In ListBox1.SelectedItems
            CrtLst.Add(Itm.ToString)
        Next
        EnhLayer_ = CrtLst
        PictRevAct()
    End Sub
End Class
