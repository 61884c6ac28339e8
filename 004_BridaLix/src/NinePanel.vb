''' <summary>
''' Modal 3x3 direction picker laid out like the numeric keypad: ButtonN is keypad digit N and
''' index N-1, so 0-2 is the bottom row, 3-5 the middle and 6-8 the top. RetIndex is -1 when the
''' dialog is cancelled (Esc or the close box).
''' </summary>
Public Class NinePanel

    Private Function PanelButtons() As Button()
        Return {Button1, Button2, Button3, Button4, Button5, Button6, Button7, Button8, Button9}
    End Function

    Private RetIndex_ As Integer = -1
    Public ReadOnly Property RetIndex As Integer
        Get
            Return RetIndex_
        End Get
    End Property

    Public WriteOnly Property PanelCaptArray As String()
        Set(value As String())
            Dim Btn() As Button = PanelButtons()
            For i As Integer = 0 To Math.Min(UBound(value), UBound(Btn))
                Btn(i).Text = value(i)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Optional; a False entry disables that panel.
    ''' </summary>
    Public WriteOnly Property ButtonActiveArray As Boolean()
        Set(value As Boolean())
            Dim Btn() As Button = PanelButtons()
            For i As Integer = 0 To Math.Min(UBound(value), UBound(Btn))
                Btn(i).Enabled = value(i)
            Next
        End Set
    End Property

    Private Sub NinePanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centred on the cursor, as FormSelect does; only the top edge is kept on the screen.
        Me.Location = Cursor.Position
        Me.Left -= Me.Width * 0.5
        Me.Top -= Me.Height * 0.5
        If Me.Top < 0 Then Me.Top = 0
        ActiveControl = Button5
    End Sub

    Private Sub Button_Click(sender As Object, e As EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click, Button8.Click, Button9.Click
        RetIndex_ = Array.IndexOf(PanelButtons(), sender)
        Me.Close()
    End Sub

    Private Sub NinePanel_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Digit keys 1-9 (keypad or top row) press the panel with that number.
        Dim Num As Integer = -1
        If e.KeyCode >= Keys.NumPad1 And e.KeyCode <= Keys.NumPad9 Then Num = e.KeyCode - Keys.NumPad1
        If e.KeyCode >= Keys.D1 And e.KeyCode <= Keys.D9 Then Num = e.KeyCode - Keys.D1
        If Num <> -1 Then
            e.SuppressKeyPress = True
            If PanelButtons()(Num).Enabled Then PanelButtons()(Num).PerformClick()
        ElseIf e.KeyCode = Keys.Escape Then
            RetIndex_ = -1
            Me.Close()
        End If
    End Sub
End Class
