Public Class FormInput
    Private GripX As Integer
    Private GripY As Integer
    Public TgtImeMode As ImeMode = ImeMode.NoControl
    Private CrtIme As ImeMode
    Public Property Msg As String
        Get
            Return Label1.Text
        End Get
        Set(value As String)
            Label1.Text = value
        End Set
    End Property

    Public Property VarRet As String
        Get
            Return TextBox1.Text
        End Get
        Set(value As String)
            TextBox1.Text = value
            TextBox1.SelectAll()
        End Set
    End Property

    Private Sub FormInput_Load(sender As Object, e As EventArgs) Handles Me.Load
        CrtIme = Me.ImeMode
        TextBox1.ImeMode = TgtImeMode
        Dim aCnt As Integer = UBound(Split(Label1.Text, vbCrLf))
        If aCnt <> 0 Then Label1.Top -= aCnt * 8
        Label1.Left = CInt((Width - Label1.Width) * 0.5)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
        TextBox1.Text = ""
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then Close()
    End Sub

    Private Sub FormInput_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ActiveControl.ImeMode = CrtIme
    End Sub

    Private Sub FormInput_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            GripX = e.X
            GripY = e.Y
        End If
    End Sub

    Private Sub FormInput_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If e.Button = MouseButtons.Left Then
            Dim pointX As Integer = e.X - GripX
            Dim pointY As Integer = e.Y - GripY
            Left += pointX
            Top += pointY
        End If
    End Sub
End Class
