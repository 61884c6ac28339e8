''' <summary>
''' Help window (HelpConsole) over Files\Help.dat. FormMenu.Button12 fills rtb, selects the
''' caption and sets Width; Form1's help mode can use SetHelpPos. It sits at the top-left of the
''' working area at full height. Esc closes it.
''' </summary>
Public Class FormHelp

    Private Sub FormHelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = Screen.PrimaryScreen.WorkingArea.Location
        Me.Height = Screen.PrimaryScreen.WorkingArea.Height
    End Sub

    Private Sub FormHelp_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A ScrollToCaret made before the window existed has no effect, so it is repeated here.
        rtb.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Shows HelpString and selects caption VarCaptionID (an index into HelpCaption/HelpIndex),
    ''' counting LF-separated lines as FormMenu.Button12 does.
    ''' </summary>
    Public Sub SetHelpPos(ByVal VarCaptionID As Integer)
        If rtb.Text <> HelpString Then rtb.Text = HelpString
        Dim ReadIndex As Integer = 0
        Dim HelpLines() As String = Split(HelpString, vbLf)
        For IND As Integer = 0 To HelpIndex(VarCaptionID) - 1
            ReadIndex += Len(HelpLines(IND)) + 1
        Next
        rtb.SelectionStart = ReadIndex
        rtb.SelectionLength = Len(HelpCaption(VarCaptionID))
        rtb.ScrollToCaret()
    End Sub

    Private Sub FormHelp_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
