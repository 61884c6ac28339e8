''' <summary>
''' Modal message for Common.mInfo: shows Msg and closes itself after ShowTime seconds, or at
''' once on a click, Enter or Esc.
''' </summary>
Public Class MomentMsg

    ''' <summary>
    ''' Seconds the message stays up (mInfo passes InfoTime, e.g. 2).
    ''' </summary>
    Public ShowTime As Single

    Public Property Msg As String
        Get
            Return Label1.Text
        End Get
        Set(value As String)
            Label1.Text = value
        End Set
    End Property

    Private Sub MomentMsg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form grows to the message with a 20 px margin and keeps at least its design width;
        ' the label is centred.
        Me.ClientSize = New Size(Math.Max(240, Label1.Width + 40), Label1.Height + 40)
        Label1.Left = CInt((Me.ClientSize.Width - Label1.Width) * 0.5)
        Label1.Top = 20
        If Me.StartPosition = FormStartPosition.CenterScreen Then Me.CenterToScreen()
        Timer1.Interval = CInt(ShowTime * 1000)
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Me.Close()
    End Sub

    Private Sub MomentMsg_Click(sender As Object, e As EventArgs) Handles Me.Click, Label1.Click
        Me.Close()
    End Sub

    Private Sub MomentMsg_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
