''' <summary>
''' Snap popup (SnapConsole) shown at the cursor by FormDraw.CallSnapConsole. Label1/Label2 carry
''' the axis letters (AxisKey) and TextBox1/TextBox2 the snap values (ArraySnapValue). Enter
''' registers the typed values as a pick point, Esc only hides the popup.
''' </summary>
Public Class PictPopup

    Private Sub PictPopup_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ActiveControl = TextBox1
        TextBox1.SelectAll()
    End Sub

    Private Sub PictPopup_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.SuppressKeyPress = True
                Dim Pnt As Point2D = GetTypedPnt()
                Me.Hide()
                SetPickPnt(Pnt)
                MyPict.Activate()
            Case Keys.Escape
                e.SuppressKeyPress = True
                Me.Hide()
                MyPict.Activate()
        End Select
    End Sub

    ''' <summary>
    ''' The inverse of ArraySnapValue: the values come in AxisKey order ({V, H}, reversed when
    ''' Geom.Order), are divided by AxisRng and moved by the origin typed in MyConsole.
    ''' </summary>
    Private Function GetTypedPnt() As Point2D
        Dim M() As String = {TextBox1.Text, TextBox2.Text}
        If Geom.Order Then Array.Reverse(M)
        Dim MAxAxis() As Single = Geom.AxisRngArr
        Dim Ret As New Point2D
        Ret.X = (Val(M(1)) + Val(MyConsole.TextBox1.Text)) / MAxAxis(0)
        Ret.Y = (Val(M(0)) + Val(MyConsole.TextBox2.Text)) / MAxAxis(1)
        Return Ret
    End Function
End Class
