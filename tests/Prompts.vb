''' <summary>
''' Answers the tools' modal VolConsole prompts in order, as a user would type them and press OK.
''' </summary>
Public Class Prompts
    Private WithEvents Tick As New Timer With {.Interval = 30}
    Private ReadOnly Answers As Queue(Of String)

    Public Sub New(ParamArray Values() As String)
        Answers = New Queue(Of String)(Values)
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f In Application.OpenForms.OfType(Of PCD.VolConsole).ToList
            If f.Visible AndAlso Answers.Count > 0 Then
                f.TextBox1.Text = Answers.Dequeue()
                f.Button1.PerformClick()
            End If
        Next
        If Answers.Count = 0 Then Tick.Stop()
    End Sub

    ''' <summary>The result file that BridaLix reads: the exe path with ".xac".</summary>
    Public Shared Function XacLines() As String()
        Dim f As String = IO.Path.ChangeExtension(Environment.GetCommandLineArgs(0), "xac")
        Return IO.File.ReadAllText(f).Split({vbCrLf}, StringSplitOptions.None)
    End Function
End Class
