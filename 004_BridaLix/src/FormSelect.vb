' Shows a borderless pick list as a modal dialog and turns the user's choice into an item text or
' index. ReturnSelect and the ReturnIndex family fill ListBox1, size and place the form, and call
' ShowDialog. The mouse, keyboard and timer handlers then close the form, leaving the selection
' either kept or cleared to −1, and a cleared selection reads as cancel. TgrDontClose and
' TgrMomentList change which of those handlers may close the form. A trailing cancel item in the
' index variants maps to −1 in the same way as a cleared selection.
Partial Public Class FormSelect

    Function ReturnSelect(VarArr() As String, Optional DefaultID As Integer = -1) As String
        ' Returns "Error" when there is no array and when the dialog closes with nothing selected.
        If VarArr Is Nothing Then Return "Error"
        Me.ListBox1.Items.Clear()
        For g = 0 To UBound(VarArr)
            Me.ListBox1.Items.Add(VarArr(g))
        Next
        If DefaultID <> -1 Then Me.ListBox1.SelectedIndex = DefaultID
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = Cursor.Position
        ' Centres the form on the cursor and keeps its top on screen. The bottom and sides are not
        ' adjusted.
        Me.Left -= Me.Width * 0.5
        Me.Top -= Me.Height * 0.5
        If Me.Top < 0 Then Me.Top = 0
        Me.ShowDialog()
        If Me.ListBox1.SelectedIndex = -1 Then Return "Error" Else Return Me.ListBox1.SelectedItem.ToString
    End Function
    Function ReturnIndex(VarArr() As String, Optional DefID As Integer = -1) As Integer
        If VarArr Is Nothing Then Return -1
        Me.ListBox1.Items.Clear()
        For Each myV In VarArr
            Me.ListBox1.Items.Add(myV)
        Next
        ' The cancel item sits after the real items, so its index exceeds UBound(VarArr) and
        ' becomes −1. Example: with 3 items, cancel is index 3, and 3 > 2 returns −1.
        Me.ListBox1.Items.Add("キャンセル")
        If DefID <> -1 Then Me.ListBox1.SelectedIndex = DefID
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = Cursor.Position
        Dim maxLine As Integer = Me.ListBox1.Items.Count
        ' Allows 15 px per item. When the list would pass the bottom of the work area, it is cut
        ' to reach just that bottom and the form and list widen by 75 px.
        ListBox1.Height = maxLine * 15
        If ListBox1.Height + ListBox1.Top > Screen.PrimaryScreen.WorkingArea.Height Then
            Me.ListBox1.Height = Screen.PrimaryScreen.WorkingArea.Height - ListBox1.PointToScreen(New System.Drawing.Point()).Y
            Dim dx As Integer = 75
            Me.Width += dx
            Me.ListBox1.Width += dx
        End If
        Me.Height = ListBox1.Height + 45
        ' Centres the form on the cursor, then keeps it between the bottom and the top of the work area.
        Me.Left -= Me.Width * 0.5
        Me.Top -= Me.Height * 0.5
        If Me.Top + Me.Height > Screen.PrimaryScreen.WorkingArea.Height Then Me.Top = Screen.PrimaryScreen.WorkingArea.Height - Me.Height
        If Me.Top < 0 Then Me.Top = 0
        Me.ShowDialog()
        If Me.ListBox1.SelectedIndex = -1 Then Return -1
        Dim rt As Integer = Me.ListBox1.SelectedIndex
        If rt > UBound(VarArr) Then Return -1
        Return rt
    End Function

    ''' <summary>
    ''' Sets neither StartPosition nor Location, so the form opens wherever the caller placed it.
    ''' </summary>
    Function ReturnIndexPosAnc(VarArr() As String, Optional DefID As Integer = -1) As Integer
        If VarArr Is Nothing Then Return -1
        Me.ListBox1.Items.Clear()
        For Each myV In VarArr
            Me.ListBox1.Items.Add(myV)
        Next
        Me.ListBox1.Items.Add("キャンセル")

        If DefID <> -1 Then Me.ListBox1.SelectedIndex = DefID
        Dim maxLine As Integer = Me.ListBox1.Items.Count
        ListBox1.Height = maxLine * 15
        Me.Height = ListBox1.Height + 45
        If Me.Top < 0 Then Me.Top = 0
        Me.ShowDialog()
        If Me.ListBox1.SelectedIndex = -1 Then Return -1
        Dim rt As Integer = Me.ListBox1.SelectedIndex
        If rt > UBound(VarArr) Then Return -1
        Return rt
    End Function
    Function ReturnIndexPosCenter(VarArr() As String, Optional DefID As Integer = -1) As Integer
        If VarArr Is Nothing Then Return -1
        Me.ListBox1.Items.Clear()
        For Each myV In VarArr
            Me.ListBox1.Items.Add(myV)
        Next
        Me.ListBox1.Items.Add("キャンセル")

        If DefID <> -1 Then Me.ListBox1.SelectedIndex = DefID
        ' Centres the form on the screen instead of on the cursor.
        Me.StartPosition = FormStartPosition.CenterScreen
        Dim maxLine As Integer = Me.ListBox1.Items.Count
        ListBox1.Height = maxLine * 15
        Me.Height = ListBox1.Height + 45
        Me.ShowDialog()
        If Me.ListBox1.SelectedIndex = -1 Then Return -1
        Dim rt As Integer = Me.ListBox1.SelectedIndex
        If rt > UBound(VarArr) Then Return -1
        Return rt
    End Function


    Public TgrDontClose As Boolean
    Private TgrMomentList_ As Boolean
    ''' <summary>
    ''' Turning moment mode on also marks the mouse as having entered, so the form closes as soon as
    ''' the pointer leaves.
    ''' </summary>
    Public Property TgrMomentList As Boolean
        Get
            Return TgrMomentList_
        End Get
        Set(value As Boolean)
            TgrMomentList_ = value
            If value Then TgrMouseEnter = True
        End Set
    End Property

    Private MyArray() As String
    ''' <summary>
    ''' Assigning a non-empty array refills the list and opens the dialog modally. Nothing is shown
    ''' for Nothing.
    ''' </summary>
    Public Property VarList As String()
        Get
            Return MyArray
        End Get
        Set(value As String())
            If value Is Nothing Then Exit Property
            MyArray = value
            ListBox1.Items.Clear()
            For i = 0 To UBound(value)
                ListBox1.Items.Add(value(i))
            Next
            Me.ShowDialog()
        End Set
    End Property

    ''' <summary>
    ''' RetIndex and ResultInt both return the raw selected index, −1 included, without the cancel
    ''' mapping of ReturnIndex.
    ''' </summary>
    Public ReadOnly Property RetIndex As Integer
        Get
            Return ListBox1.SelectedIndex
        End Get
    End Property
    Public ReadOnly Property ResultStr As String
        Get
            If ListBox1.SelectedIndex = -1 Then Return ""
            Return ListBox1.SelectedItem.ToString
        End Get
    End Property
    Public ReadOnly Property ResultInt As Integer
        Get
            Return ListBox1.SelectedIndex
        End Get
    End Property
    Private Sub FormSelect_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Takes every control out of tab order. On Error skips any control that rejects the
        ' setting.
        For Each c As Control In Me.Controls
            'フォームのタブ移動で選択されなくする. Like メニューバー
            On Error Resume Next
            c.TabStop = False
            On Error GoTo 0
        Next
        ' Starts the 300 ms polling that closes the form when the pointer stays away.
        ListBox1.BackColor = Me.BackColor
        Timer1.Interval = 300
        Timer1.Enabled = True
        Timer1.Start()
    End Sub
    Private Sub ListBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseMove
        ' Gives the list the focus on hover, so the wheel and Enter/Escape keys reach it without a
        ' click.
        Me.ActiveControl = ListBox1
    End Sub

    Private Sub ListBox1_MouseClick(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseClick
        ' A plain click accepts and closes, except when the form must stay open or is in moment
        ' mode.
        If TgrDontClose Or TgrMomentList Then Exit Sub
        If Me.Visible Then Me.Close()
    End Sub

    Dim RightButtonCheck As Boolean

    Private Sub ListBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseUp
        ' In moment mode, a right release is remembered so that leaving the list for its context
        ' menu does not close the form.
        If TgrMomentList AndAlso e.Button = MouseButtons.Right Then RightButtonCheck = True
        ' A middle click closes only when an item is selected, and keeps that selection.
        If e.Button = MouseButtons.Middle AndAlso ListBox1.SelectedIndex <> -1 Then Me.Close()
    End Sub
    Private Sub ListBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBox1.KeyDown
        Select Case e.KeyCode
            ' Enter keeps the current selection, while Escape clears it so callers see a cancel.
            Case Keys.Enter
                Me.Close()
            Case Keys.Escape
                ListBox1.SelectedIndex = -1
                Me.Close()
        End Select
    End Sub
    Private Sub FormSelect_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Me.Close()
            Case Keys.Escape
                ListBox1.SelectedIndex = -1
                Me.Close()
        End Select
    End Sub

    Private Sub ListBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles ListBox1.MouseWheel
        ' Moving the wheel down steps to the next item and wraps from the last to the first. Up
        ' steps back and wraps from the first, or from no selection, to the last. A zero delta
        ' takes the upward branch.
        Dim delta As Integer = Math.Sign(e.Delta)
        Dim maxIndex As Integer = ListBox1.Items.Count - 1
        If maxIndex = -1 Then Exit Sub
        Dim selIndex As Integer = ListBox1.SelectedIndex
        If delta = -1 Then
            If selIndex = maxIndex Then
                ListBox1.SelectedIndex = 0
            Else
                ListBox1.SelectedIndex += 1
            End If
        Else
            Select Case selIndex
                Case 0, -1
                    ListBox1.SelectedIndex = maxIndex
                Case Else
                    ListBox1.SelectedIndex -= 1
            End Select
        End If
        ' Marks the wheel event as handled so the list does not also scroll by itself.
        DirectCast(e, System.Windows.Forms.HandledMouseEventArgs).Handled = True
    End Sub

    Public TgrMouseEnter As Boolean
    Private Sub ListBox1_MouseEnter(sender As Object, e As EventArgs) Handles ListBox1.MouseEnter
        TgrMouseEnter = True
    End Sub

    Private Sub ListBox1_MouseLeave(sender As Object, e As EventArgs) Handles ListBox1.MouseLeave
        If Not ListBox1.ContextMenuStrip Is Nothing Then
            If RightButtonCheck = True Then
                Exit Sub
            End If
        End If
        ' In moment mode, leaving the list closes the form and keeps the selection.
        If TgrMomentList = True Then Me.Close()
    End Sub

    Private Sub FormSelect_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        If TgrDontClose Then Exit Sub
        ' MouseLeave also fires when the pointer moves onto a child control, so the form stays
        ' open while the cursor is still within its bounds.
        If Me.Bounds.Contains(Cursor.Position) Then Exit Sub
        If TgrMouseEnter = True Then
            ' Outside moment mode, leaving clears the selection, which callers see as cancel.
            If Not TgrMomentList Then ListBox1.SelectedIndex = -1
            Me.Close()
        End If
    End Sub

    Dim CountLeave As Integer
    Dim CheckLeave As Boolean
    ''' <summary>
    ''' Polls every 300 ms. Once the cursor has been inside, the first tick outside closes the form
    ''' with no item selected. If the cursor never enters, the form closes on the eleventh tick
    ''' outside, after about 3.3 s.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' These modes close the form by other means, so polling stops for good.
        If TgrDontClose Or TgrMomentList Then
            Timer1.Enabled = False
            Exit Sub
        End If

        Dim tmpPoint As Point = Cursor.Position
        If Me.Bounds.Contains(tmpPoint) Then
            CountLeave = 0
            CheckLeave = True
        Else
            If CheckLeave OrElse CountLeave >= 10 Then
                ListBox1.SelectedIndex = -1
                Me.Close()
            Else
                CountLeave += 1
            End If

        End If
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        ' In moment mode, single clicks do not close the form, so a double click is what accepts
        ' an item.
        If TgrMomentList Then Me.Close()
    End Sub
End Class
