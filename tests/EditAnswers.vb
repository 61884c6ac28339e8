''' <summary>
''' Answers the modal dialogs an edit operation opens, in order, as a user would: a number typed
''' into BridaLix's VolConsole or a text typed into FormInput or an input box and OK, a NinePanel
''' panel index ("#4"), a FormSelect row ("=1"), or a message box button ("Yes", "No", "OK").
''' With no answer left, a VolConsole keeps its default and a message box takes OK or its first
''' button. Asked lists each dialog's title.
''' </summary>
Public Class EditAnswers
    Implements IDisposable
    Private WithEvents Tick As New Timer With {.Interval = 40}
    Private ReadOnly Answers As Queue(Of String)
    Public ReadOnly Asked As New List(Of String)

    Public Sub New(ParamArray Values() As String)
        Answers = New Queue(Of String)(Values)
        Tick.Start()
    End Sub

    Public Sub [Stop]() Implements IDisposable.Dispose
        Tick.Stop()
    End Sub

    Private Function NextAnswer() As String
        If Answers.Count = 0 Then Return Nothing
        Return Answers.Dequeue()
    End Function

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            ' The template editor stays open under its prompts; the test drives it itself.
            If Not f.Visible OrElse Not f.Modal OrElse TypeOf f Is BridaLix.FormRepEdit Then Continue For
            Asked.Add(f.GetType.Name & ":" & f.Text)
            Dim a As String = NextAnswer()
            If TypeOf f Is BridaLix.VolConsole Then
                Dim v = CType(f, BridaLix.VolConsole)
                If a IsNot Nothing Then v.TextBox1.Text = a
                v.Button1.PerformClick()
            ElseIf TypeOf f Is BridaLix.NinePanel Then
                Dim n = CType(f, BridaLix.NinePanel)
                Dim Btn() As Button = {n.Button1, n.Button2, n.Button3, n.Button4, n.Button5, n.Button6, n.Button7, n.Button8, n.Button9}
                Btn(If(a Is Nothing, 4, CInt(a.TrimStart("#"c)))).PerformClick()
            ElseIf TypeOf f Is BridaLix.FormInput Then
                Dim t = CType(f, BridaLix.FormInput)
                If a IsNot Nothing Then t.TextBox1.Text = a
                t.Button1.PerformClick()
            ElseIf TypeOf f Is BridaLix.FormSelect Then
                Dim s = CType(f, BridaLix.FormSelect)
                Asked.Add(String.Join("|", s.ListBox1.Items.Cast(Of Object)))
                ' Closing the list under the pointer raises MouseLeave, which would clear the selection.
                s.TgrDontClose = True
                s.ListBox1.SelectedIndex = If(a Is Nothing, 0, CInt(a.TrimStart("="c)))
                s.Close()
            Else
                Dim Btns = AllControls(f).OfType(Of Button).ToList
                Dim b = Btns.FirstOrDefault(Function(x) a IsNot Nothing AndAlso x.Text.Replace("&", "") = a)
                ' An input box takes an answer that names no button as its text, confirmed with OK.
                Dim t = AllControls(f).OfType(Of TextBox).FirstOrDefault
                If b Is Nothing AndAlso a IsNot Nothing AndAlso t IsNot Nothing Then t.Text = a
                If b Is Nothing Then b = If(Btns.FirstOrDefault(Function(x) x.Text.Replace("&", "") = "OK"), Btns.FirstOrDefault)
                If b Is Nothing Then f.Close() Else b.PerformClick()
            End If
        Next
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Class
