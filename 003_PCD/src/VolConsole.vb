''' <summary>
''' A small dialog for editing one numeric value. TextBox1 holds a value or an arithmetic
''' expression, and TextBox2 holds the step that the mouse wheel applies. Six step buttons add their
''' own caption value to the evaluated expression and then make a fixed step current. Hovering over
''' a step button previews its step through VolStep, and leaving restores the step saved in
''' LastStep. Keisann turns text into a number before arithmetic, on confirm and in ResultCstr, and
''' Enter, Button1 or a middle click all end the dialog through ExitDialog.
''' </summary>
Public Class VolConsole
    ''' <summary>
    ''' Step to restore when the pointer leaves a step button; each click sets it along with
    ''' VolStep, so leaving after a click keeps the clicked step instead of the one saved on enter.
    ''' </summary>
    Private LastStep As Double

    Public Property Title As String
        Get
            Return Label3.Text
        End Get
        Set(value As String)

            Label3.Visible = False '自動アライメントのチラツキを回避する
            Label3.Text = value

            'ラベルの自動中央
            Dim XCenter As Integer = (Width - Label3.Width) / 2
            Label3.Left = XCenter

            'ラベルの自動アラインメント
            Dim LabelBottom As Integer = Label3.Height + Label3.Top
            Dim TextBoxTop As Integer = TextBox1.Top
            ' Only an overlap is corrected: a label at Top 40 with Height 20 ends at 60, so with
            ' TextBox1 at Top 50 it moves up by 10 to Top 30, while a label already above the box
            ' stays put.
            If LabelBottom > TextBoxTop Then
                Label3.Top -= (LabelBottom - TextBoxTop)
            End If
            Label3.Visible = True

        End Set


    End Property
    Public Property VolStep As Double
        Get
            Return Val(TextBox2.Text)
        End Get
        Set(value As Double)
            ' Decimal avoids binary rounding before truncating to two places: 0.129 becomes 12.9,
            ' truncates to 12 and ends as 0.12; negatives truncate toward zero.
            value = Math.Truncate(CDec(value) * 100) / 100
            ' The order matches the steps the click handlers set (1000, 100, 10, 1, 0.1, 0.01);
            ' the button whose caption value equals the step turns yellow and the rest take the
            ' form's color.
            Dim VolBtns() As Button = {Button3, Button2, Button4, Button7, Button5, Button6}
            For i As Integer = 0 To UBound(VolBtns)
                If value = Val(VolBtns(i).Text) Then VolBtns(i).BackColor = Color.Yellow Else VolBtns(i).BackColor = BackColor
            Next
            ' The text is rewritten only when its value differs, so text that already reads as the
            ' step, including what is being typed, is left as it is.
            If Val(TextBox2.Text) <> value Then TextBox2.Text = value
        End Set
    End Property

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Keisann returns a String, and "+" with a Double operand converts it to a number, so
        ' "2*3" with a caption of 10 gives 16.
        Dim Result As Double = Val(Keisann(TextBox1.Text) + Val(Button3.Text))
        TextBox1.Text = Result
        VolStep = 1000
        LastStep = 1000
    End Sub

    Private Sub Button3_MouseEnter(sender As Object, e As EventArgs) Handles Button3.MouseEnter
        With Button3
            ' The step is previewed while hovering. LastStep is saved on every enter, so leaving
            ' restores the step that was current then.
            LastStep = VolStep
            If VolStep <> Val(.Text) Then
                VolStep = Val(.Text)
                ' This is painted after the VolStep setter has just colored the button yellow, so
                ' a previewed step shows green-yellow while a step that was already current stays
                ' yellow.
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub

    Private Sub Button3_MouseLeave(sender As Object, e As EventArgs) Handles Button3.MouseLeave
        VolStep = LastStep
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim Result As Double = Val(Keisann(TextBox1.Text) + Val(Button2.Text))
        TextBox1.Text = Result
        VolStep = 100
        LastStep = 100

    End Sub

    Private Sub Button2_MouseEnter(sender As Object, e As EventArgs) Handles Button2.MouseEnter
        With Button2
            LastStep = VolStep
            If VolStep <> Val(.Text) Then
                VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub

    Private Sub Button2_MouseLeave(sender As Object, e As EventArgs) Handles Button2.MouseLeave
        VolStep = LastStep
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim Result As Double = Val(Keisann(TextBox1.Text) + Val(Button4.Text))
        TextBox1.Text = Result
        VolStep = 10
        LastStep = 10

    End Sub

    Private Sub Button4_MouseEnter(sender As Object, e As EventArgs) Handles Button4.MouseEnter
        With Button4
            LastStep = VolStep
            If VolStep <> Val(.Text) Then
                VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub

    Private Sub Button4_MouseLeave(sender As Object, e As EventArgs) Handles Button4.MouseLeave
        VolStep = LastStep
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim Result As Double = Val(Keisann(TextBox1.Text) + Val(Button7.Text))
        TextBox1.Text = Result
        VolStep = 1
        LastStep = 1

    End Sub

    Private Sub Button7_MouseEnter(sender As Object, e As EventArgs) Handles Button7.MouseEnter
        With Button7
            LastStep = VolStep
            If VolStep <> Val(.Text) Then
                VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub

    Private Sub Button7_MouseLeave(sender As Object, e As EventArgs) Handles Button7.MouseLeave
        VolStep = LastStep
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim Result As Double = Val(Keisann(TextBox1.Text) + Val(Button5.Text))
        TextBox1.Text = Result
        VolStep = 0.1
        LastStep = 0.1

    End Sub

    Private Sub Button5_MouseEnter(sender As Object, e As EventArgs) Handles Button5.MouseEnter
        With Button5
            LastStep = VolStep
            If VolStep <> Val(.Text) Then
                VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub

    Private Sub Button5_MouseLeave(sender As Object, e As EventArgs) Handles Button5.MouseLeave
        VolStep = LastStep
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim Result As Double = Val(Keisann(TextBox1.Text) + Val(Button6.Text))
        TextBox1.Text = Result
        VolStep = 0.01
        LastStep = 0.01

    End Sub

    Private Sub Button6_MouseEnter(sender As Object, e As EventArgs) Handles Button6.MouseEnter
        With Button6
            LastStep = VolStep
            If VolStep <> Val(.Text) Then
                VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub

    Private Sub Button6_MouseLeave(sender As Object, e As EventArgs) Handles Button6.MouseLeave
        VolStep = LastStep
    End Sub

    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        ' During KeyPress the text is still the content before the pressed key is inserted, so the
        ' step follows what was typed up to the previous key.
        If IsNumeric(TextBox2.Text) Then
            VolStep = Val(TextBox2.Text)
        End If
    End Sub
    Private Sub VolAct(VarVol As Double)
        ' Adds a signed amount to the leading number of TextBox1; text that does not start with a
        ' number counts as 0.
        TextBox1.Text = Val(TextBox1.Text) + VarVol
    End Sub
    Public ReadOnly Property ResultCstr As String
        Get
            ' The current text is evaluated on every read; after ExitDialog it already holds the
            ' result.
            Return Keisann(TextBox1.Text)
        End Get
    End Property

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ExitDialog()
    End Sub
    Private Sub ExitDialog()
        ' Writing the result back means anything that reads TextBox1 after closing gets a number
        ' rather than the typed expression.
        TextBox1.Text = Keisann(TextBox1.Text)
        Me.Close()
    End Sub

    Private Sub VolConsole_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            If Not TextBox1.Text = "" Then
                ' Selecting all lets the first keystroke replace the previous value.
                TextBox1.SelectAll()
            End If
            If Me.Visible = True Then
                Me.ActiveControl = TextBox1
            End If
        End If
    End Sub
    Public Function Keisann(VarSiki As String) As String

        ' The expression is evaluated through the late-bound ScriptControl COM object with
        ' VBScript syntax. If it throws, the fallback keeps digits, signs and decimal points, so
        ' "12.5kg" yields 12.5 and empty text yields 0.
        Dim oleobj = CreateObject("ScriptControl")
        oleobj.Language = "VBScript"
        Try
            ' VBScript syntax applies, so "2*(3+4)" gives 14; the returned value is converted to
            ' String.
            Return oleobj.eval(VarSiki)
        Catch ex As Exception
            Return Val(GetNumeric(VarSiki))
        End Try

    End Function
    Private Function GetNumeric(VarStr As String) As String
        GetNumeric = VarStr
        Dim rStr As String = String.Empty
        For Each c As Char In VarStr
            ' Signs and points are kept wherever they occur, so "1-2 m" becomes "1-2", and Val of
            ' that gives 1.
            If Char.IsDigit(c) OrElse c = "-"c OrElse c = "."c Then
                rStr += c
            End If
        Next
        Return rStr
    End Function

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then ExitDialog()
    End Sub

    Private Sub VolConsole_MouseWheel(sender As Object, e As MouseEventArgs) Handles MyBase.MouseWheel
        ' Both boxes are evaluated first so that an expression in either one takes part as its
        ' number.
        If Not IsNumeric(TextBox2.Text) Then
            TextBox2.Text = Keisann(TextBox2.Text)
        End If
        If Not IsNumeric(TextBox1.Text) Then
            TextBox1.Text = Keisann(TextBox1.Text)
        End If
        ' Math.Sign gives 1 for wheel up, and any other delta, including 0, goes to the
        ' subtraction; a value of 5 with a step of 0.1 becomes 5.1 on one notch up and 4.9 on one
        ' notch down.
        Dim s As Integer = Math.Sign(e.Delta)
        If s = 1 Then
            TextBox1.Text = Val(TextBox1.Text) + Val(TextBox2.Text)
        Else
            TextBox1.Text = Val(TextBox1.Text) - Val(TextBox2.Text)
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Try
            ' Doubles the leading number of the text: "3" becomes 6, and "2+2" is read by Val as
            ' 2, giving 4.
            TextBox1.Text = Val(TextBox1.Text) * 2.0
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Try
            ' Halves the value the same way, so 3 becomes 1.5.
            TextBox1.Text = Val(TextBox1.Text) * 0.5
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Label3_MouseDown(sender As Object, e As MouseEventArgs) Handles Label3.MouseDown
        ' The title label confirms on a middle press, while the buttons and TextBox1 confirm on a
        ' middle release.
        If e.Button = MouseButtons.Middle Then
            ExitDialog()
        End If
    End Sub

    Private Sub VolConsole_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Middle Then
            ' On the form background, a middle click confirms only when TextBox1 holds some text.
            If Not TextBox1.Text = "" Then ExitDialog()
        End If
    End Sub

    Private Sub Button3_MouseUp(sender As Object, e As MouseEventArgs) Handles Button3.MouseUp
        ' A middle release on any step button confirms the dialog with the current value.
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub

    Private Sub Button2_MouseUp(sender As Object, e As MouseEventArgs) Handles Button2.MouseUp
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub

    Private Sub Button4_MouseUp(sender As Object, e As MouseEventArgs) Handles Button4.MouseUp
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub

    Private Sub Button7_MouseUp(sender As Object, e As MouseEventArgs) Handles Button7.MouseUp
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub

    Private Sub Button5_MouseUp(sender As Object, e As MouseEventArgs) Handles Button5.MouseUp
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub

    Private Sub Button6_MouseUp(sender As Object, e As MouseEventArgs) Handles Button6.MouseUp
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub

    Private Sub TextBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseUp
        If e.Button = MouseButtons.Middle Then ExitDialog()
    End Sub
End Class
