' Implements a numeric-entry dialog in which TextBox1 holds an arithmetic expression and TextBox2
' holds a step size. Keisann turns full-width operators into ASCII and evaluates the expression
' with DataTable.Compute, falling back to the digits alone. The caption, the step buttons, the
' scale buttons and the exit path all read the value through Keisann. Six step buttons add or
' subtract their own value, and hovering one previews its value as the step through VolStep, with
' LastStep holding the value to restore. The mouse wheel changes the number at the caret by the
' step, and ExitDialog keeps the raw text in ResultString, replaces the text with its evaluated
' value and closes the form.
Option Explicit On
Public Class VolConsole
    '入力結果を返す変数
    Dim ResultString
    ''' <summary>
    ''' Left click adds the button's value to the evaluated expression and right click subtracts it,
    ''' so the expression is replaced by a plain number: "2×3" left-clicked on a button reading 1000
    ''' becomes "1006". Middle click closes the dialog and skips the step reset below. The other
    ''' five step buttons repeat this handler with their own values.
    ''' </summary>
    Private Sub Button3_MouseUp(sender As Object, e As MouseEventArgs) Handles Button3.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) + Val(Button3.Text)))
            Case MouseButtons.Right
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) - Val(Button3.Text)))
            Case MouseButtons.Middle
                If e.Button = MouseButtons.Middle Then Me.ExitDialog() : Exit Sub
            Case Else
        End Select
        ' Sets both the live step and LastStep to a fixed value, so the MouseLeave that follows
        ' restores this value rather than the step saved on entry.
        Me.VolStep = 1000.0
        LastStep = 1000.0
    End Sub
    ''' <summary>
    ''' Saves the current step in LastStep before previewing this button's value. The VolStep setter
    ''' paints the matching button yellow, and the GreenYellow set afterwards overrides that on this
    ''' button. If the step already equals the button's value, nothing is previewed.
    ''' </summary>
    Private Sub Button3_MouseEnter(sender As Object, e As EventArgs) Handles Button3.MouseEnter
        With Button3
            LastStep = Me.VolStep
            If Me.VolStep <> Val(.Text) Then
                'ボタンにマウスカーソルがあると値を変更
                Me.VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub
    ''' <summary>
    ''' Writing LastStep back through the setter also recolors the buttons; if LastStep truncates to
    ''' 0, the setter ignores it and the hovered value stays in TextBox2.
    ''' </summary>
    Private Sub Button3_MouseLeave(sender As Object, e As EventArgs) Handles Button3.MouseLeave
        'マウスカーソルが離れたら元に戻す
        Me.VolStep = LastStep
    End Sub
    Private Sub Button2_MouseUp(sender As Object, e As MouseEventArgs) Handles Button2.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) + Val(Button2.Text)))
            Case MouseButtons.Right
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) - Val(Button2.Text)))
            Case MouseButtons.Middle
                If e.Button = MouseButtons.Middle Then Me.ExitDialog() : Exit Sub
            Case Else
        End Select
        Me.VolStep = 100.0
        LastStep = 100.0
    End Sub
    Private Sub Button2_MouseEnter(sender As Object, e As EventArgs) Handles Button2.MouseEnter
        'ボタンにマウスカーソルがあると値を変更
        With Button2
            LastStep = Me.VolStep
            If Me.VolStep <> Val(.Text) Then
                Me.VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub
    Private Sub Button2_MouseLeave(sender As Object, e As EventArgs) Handles Button2.MouseLeave
        'マウスカーソルが離れたら元に戻す
        Me.VolStep = LastStep
    End Sub
    Private Sub Button4_MouseUp(sender As Object, e As MouseEventArgs) Handles Button4.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) + Val(Button4.Text)))
            Case MouseButtons.Right
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) - Val(Button4.Text)))
            Case MouseButtons.Middle
                If e.Button = MouseButtons.Middle Then Me.ExitDialog() : Exit Sub
            Case Else
        End Select
        Me.VolStep = 10.0
        LastStep = 10.0
    End Sub
    Private Sub Button4_MouseEnter(sender As Object, e As EventArgs) Handles Button4.MouseEnter
        'ボタンにマウスカーソルがあると値を変更
        With Button4
            LastStep = Me.VolStep
            If Me.VolStep <> Val(.Text) Then
                Me.VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub
    Private Sub Button4_MouseLeave(sender As Object, e As EventArgs) Handles Button4.MouseLeave
        'マウスカーソルが離れたら元に戻す
        Me.VolStep = LastStep
    End Sub
    Private Sub Button7_MouseUp(sender As Object, e As MouseEventArgs) Handles Button7.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) + Val(Button7.Text)))
            Case MouseButtons.Right
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) - Val(Button7.Text)))
            Case MouseButtons.Middle
                If e.Button = MouseButtons.Middle Then Me.ExitDialog() : Exit Sub
            Case Else
        End Select
        Me.VolStep = 1.0
        LastStep = 1.0
    End Sub
    Private Sub Button7_MouseEnter(sender As Object, e As EventArgs) Handles Button7.MouseEnter
        'ボタンにマウスカーソルがあると値を変更
        With Button7
            LastStep = Me.VolStep
            If Me.VolStep <> Val(.Text) Then
                Me.VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub
    Private Sub Button7_MouseLeave(sender As Object, e As EventArgs) Handles Button7.MouseLeave
        'マウスカーソルが離れたら元に戻す
        Me.VolStep = LastStep
    End Sub
    Private Sub Button5_MouseUp(sender As Object, e As MouseEventArgs) Handles Button5.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) + Val(Button5.Text)))
            Case MouseButtons.Right
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) - Val(Button5.Text)))
            Case MouseButtons.Middle
                If e.Button = MouseButtons.Middle Then Me.ExitDialog() : Exit Sub
            Case Else
        End Select
        ' 0.1 survives the setter's two-decimal truncation unchanged.
        Me.VolStep = 0.1
        LastStep = 0.1
    End Sub
    Private Sub Button5_MouseEnter(sender As Object, e As EventArgs) Handles Button5.MouseEnter
        With Button5
            LastStep = Me.VolStep
            If Me.VolStep <> Val(.Text) Then
                'ボタンにマウスカーソルがあると値を変更
                Me.VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With

    End Sub
    Private Sub Button5_MouseLeave(sender As Object, e As EventArgs) Handles Button5.MouseLeave
        'マウスカーソルが離れたら元に戻す
        Me.VolStep = LastStep
    End Sub
    Private Sub Button6_MouseUp(sender As Object, e As MouseEventArgs) Handles Button6.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) + Val(Button6.Text)))
            Case MouseButtons.Right
                TextBox1.Text = CStr(Val(CDbl(Keisann(TextBox1.Text)) - Val(Button6.Text)))
            Case MouseButtons.Middle
                If e.Button = MouseButtons.Middle Then Me.ExitDialog() : Exit Sub
            Case Else
        End Select
        ' 0.01 is the smallest step the VolStep setter keeps; anything below it truncates to 0 and
        ' is ignored.
        Me.VolStep = 0.01
        LastStep = 0.01
    End Sub
    Private Sub Button6_MouseEnter(sender As Object, e As EventArgs) Handles Button6.MouseEnter
        With Button6
            LastStep = Me.VolStep
            If Me.VolStep <> Val(.Text) Then
                'ボタンにマウスカーソルがあると値を変更
                Me.VolStep = Val(.Text)
                .BackColor = Color.GreenYellow
            End If
        End With
    End Sub
    Private Sub Button6_MouseLeave(sender As Object, e As EventArgs) Handles Button6.MouseLeave
        'マウスカーソルが離れたら元に戻す
        Me.VolStep = LastStep
    End Sub
    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        ' KeyPress runs before the typed character is inserted, so the step comes from the text as
        ' it was before this key. The setter may then rewrite TextBox2 with the truncated value,
        ' e.g. "0.015" becomes "0.01".
        If IsNumeric(TextBox2.Text) Then Me.VolStep = Val(TextBox2.Text)
    End Sub
    '指定分、値を上下その他の制御をする
    Private Sub VolAct(ByVal VarVol As Double)
        '値を変更する
        TextBox1.Text = CStr(Val(TextBox1.Text) + VarVol)
    End Sub
    Public ReadOnly Property ResultCstr As String
        Get
            ' Evaluates the current text each time it is read; after ExitDialog the text already
            ' holds the evaluated value.
            Return Me.Keisann(TextBox1.Text)
        End Get
    End Property
    Public ReadOnly Property ThroughReturn As String
        Get
            ' Returns the text as typed, so after exiting on "2×3" this gives "2×3" while
            ' ResultCstr gives "6".
            Return CStr(ResultString)
        End Get
    End Property

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.ExitDialog()
    End Sub
    Private Sub ExitDialog()
        ' The raw text must be captured before the next line overwrites TextBox1 with the
        ' evaluated result.
        ResultString = TextBox1.Text
        ' Overwriting raises TextChanged, so the caption is refreshed from the evaluated text.
        TextBox1.Text = Me.Keisann(TextBox1.Text)
        Me.Close()
    End Sub
    Private Sub VolConsole_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ' Selecting the whole text lets a typed digit replace it, while the operator handling
            ' in TextBox1_KeyPress and TB1AppendExs appends to it instead.
            If TextBox1.Text <> "" Then TextBox1.SelectAll()
            If Me.Visible Then Me.ActiveControl = TextBox1
            VarIni = TextBox1.Text
        End If
    End Sub
    Private VarIni As String
    ''' <summary>
    ''' Returns "0" for null or empty input, otherwise the evaluated expression as text, which
    ''' callers convert with Val or CDbl.
    ''' </summary>
    Public Function Keisann(ByVal VarSiki As String) As String
        '文字が空ならば計算を実施しない
        If String.IsNullOrEmpty(VarSiki) Then Return "0"
        '入力された文字を変換
        Dim items As String() = {"＋,+", "－,-", "×,*", "÷,/", "（,(", "）,)"}
        ' Each entry pairs a full-width symbol with its ASCII operator, split at the comma, so
        ' "2×（3＋1）" becomes "2*(3+1)" before evaluation.
        For Each item As String In items
            '記号を区切り文字として目的のデータを配列として読み込み
            Dim r As String() = Split(item, ",")
            VarSiki = Replace(VarSiki, r(0), r(1))
        Next
        ' If evaluation fails, only the digits, signs and decimal points are kept: "-3.5x" gives
        ' "-3.5", and text without digits gives "0".
        Try
            Dim Tdt As New DataTable()
            ' DataTable.Compute parses the string as a data-column expression with an empty
            ' filter; a syntax error goes to the Catch below, so "2*(3" falls back to "23".
            Dim EvalResult = Tdt.Compute(VarSiki, "")
            If EvalResult IsNot Nothing AndAlso EvalResult IsNot DBNull.Value Then
                Return EvalResult.ToString()
            Else
                ' Raising here sends a null or DBNull result through the same digit-only fallback
                ' as a parse error.
                Throw New Exception("Empty Result")
            End If
        Catch ex As Exception
            '実行した結果が想定外ならば、数字以外の入力を無視する
            Return CStr(Val(GetNumeric(VarSiki)))
        End Try
    End Function
    ''' <summary>
    ''' Keeps only characters Char.IsDigit accepts, "-" and ".".
    ''' </summary>
    Private Function GetNumeric(ByVal VarStr As String) As String
        ' Unlike Val, this keeps a minus anywhere in the text, so "1-2-" stays "1-2-", which Val
        ' in Keisann then reads as 1.
        Dim Result As String = String.Empty
        For Each ch As Char In VarStr
            If Char.IsDigit(ch) OrElse ch = "-"c OrElse ch = "."c Then
                Result += ch
            End If
        Next
        Return Result
    End Function

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' Enter always closes the dialog.
        If e.KeyCode = Keys.Enter Then Me.ExitDialog()
        ' And does not short-circuit, so Common.EvaluateFormula runs on every KeyDown, not only
        ' Escape. Escape closes only when Val of its result is 0.
        If e.KeyCode = Keys.Escape And Val(Common.EvaluateFormula(TextBox1.Text)) = 0 Then Me.ExitDialog()
        ' Runs even after ExitDialog above, so TextBox1 ends as "0" while ResultString keeps the
        ' text captured on exit. A first Escape on a nonzero value only resets the text.
        If e.KeyCode = Keys.Escape Then TextBox1.Text = "0"
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Select Case e.KeyChar
            Case "*"c,
                 "+"c,
                 "/"c
                ' With the whole text selected, as when the dialog opens, the operator is appended
                ' so the existing value becomes its left operand: "12" selected plus "*" gives
                ' "12*". An empty box also passes this test. Handled stops the default insertion
                ' that would replace the selection. "-" is not listed, so typing it over a
                ' selection starts a fresh number.
                If TextBox1.SelectionLength = TextBox1.TextLength Then
                    TextBox1.Text += e.KeyChar
                    TextBox1.SelectionStart = Len(TextBox1.Text)
                    TextBox1.SelectionLength = 0
                    e.Handled = True
                Else
                    Exit Sub
                End If
            Case Else

        End Select
    End Sub
    'マウスホイール上下回転の挙動
    Private Sub VolConsole_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' Splits the text around the caret into LeftStr, the number touching the caret in NumStr,
        ' and RightStr, then changes that number by the step and rejoins the three.
        Dim VarText As String = TextBox1.Text
        Dim VarIdx As Integer = TextBox1.SelectionStart 'キャレットの位置
        Dim LeftStr As String = ""
        Dim NumStr As String = ""
        Dim RightStr As String = ""
        '文字列分解
        Dim WkVarL As String = StrReverse(VarText.Substring(0, VarIdx))
        For Each ch As Char In WkVarL
            Select Case ch
                Case "0"c To "9"c, "."c
                    NumStr = ch & NumStr
                ' A minus directly before the digits is taken as the number's sign and kept out of
                ' LeftStr.
                Case "-"c, ChrW(65293)
                    NumStr = "-" & NumStr
                    ' Substring skips the characters already consumed, sign included; the
                    ' full-width minus is one character, so the lengths still match the original
                    ' text.
                    LeftStr = WkVarL.Substring(Len(NumStr))
                    Exit For
                Case Else
                    LeftStr = WkVarL.Substring(Len(NumStr))
                    Exit For
            End Select
        Next
        LeftStr = StrReverse(LeftStr)
        ' Scans rightwards from the caret; a second dot, or a minus after digits, ends the number,
        ' and RightStr is cut from the original text using the lengths of LeftStr and NumStr.
        WkVarL = VarText.Substring(VarIdx)

        For Each ch As Char In WkVarL
            Select Case ch
                Case "0"c To "9"c
                    NumStr = NumStr & ch
                Case "."c
                    If NumStr.Contains(".") Then
                        RightStr = VarText.Substring(Len(LeftStr) + Len(NumStr))
                        Exit For
                    Else
                        NumStr = NumStr & ch
                    End If
                Case "-"c, ChrW(65293)
                    If NumStr <> "" Then
                        RightStr = VarText.Substring(Len(LeftStr) + Len(NumStr))
                        Exit For
                    Else
                        ' A minus right after the caret with nothing collected yet is taken as the
                        ' number's sign, as with the caret before "-5".
                        NumStr &= "-"
                    End If
                Case Else
                    RightStr = VarText.Substring(Len(LeftStr) + Len(NumStr))
                    Exit For
            End Select
        Next

        '戻す直前にカウント処理
        If Not IsNumeric(TextBox2.Text) Then
            ' A step written as an expression, such as "2*5", is evaluated and written back as
            ' "10" before use.
            TextBox2.Text = Keisann(TextBox2.Text)
        End If
        ' Wheel up adds the step and wheel down subtracts it. An empty NumStr reads as 0, so with
        ' the caret after "2*" and a step of 1, wheel up gives "2*1".
        Dim VolTmp As Double = Val(TextBox2.Text) * Math.Sign(e.Delta)
        Dim VolReg As Double = Val(NumStr) + VolTmp
        ' When NumStr is a bare minus, or a minus that follows an operand, a non-negative result gets
        ' a "+" so an operator remains; "3-" stepped up by 5 becomes "3+5".
        If VolReg >= 0 AndAlso (NumStr = "-" OrElse (NumStr.StartsWith("-") AndAlso Strings.Right(LeftStr, 1) Like "[0-9.)）]")) Then
            ' A leading minus with nothing before it stays a sign: "-3" with the caret at its end,
            ' stepped up by 5, becomes "2" with no "+".
            NumStr = "+" & CStr(VolReg)
        Else
            NumStr = CStr(VolReg)
        End If
        Dim VarResult As String = Join({LeftStr, NumStr, RightStr}, "")
        ' A negative result after "+" leaves "+-", which is folded to "-" anywhere in the text:
        ' "3+2" with the caret after 2 and a step of 5, wheel down, becomes "3-3".
        If VarResult.IndexOf("+-") = -1 Then
            TextBox1.Text = VarResult
            ' Setting Text moves the caret, so it is put back at its old index, which may fall
            ' outside the number when the number's length changed.
            TextBox1.SelectionStart = VarIdx
        Else
            TextBox1.Text = Replace(VarResult, "+-", "-")
            TextBox1.SelectionStart = VarIdx
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Try
            ' Button8, Button9, Button11 and Button10 scale the evaluated value by 2, 0.5, 10 and
            ' 0.1; the product replaces the expression, and any conversion error leaves the text
            ' unchanged.
            TextBox1.Text = CStr(Val(Keisann(TextBox1.Text)) * 2.0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Try
            TextBox1.Text = CStr(Val(Keisann(TextBox1.Text)) * 0.5)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Try
            TextBox1.Text = CStr(Val(Keisann(TextBox1.Text)) * 10.0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Try
            TextBox1.Text = CStr(Val(Keisann(TextBox1.Text)) * 0.1)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Label3_MouseDown(sender As Object, e As MouseEventArgs) Handles Label3.MouseDown
        'タイトル文字の辺りをクリックしても抜ける
        If e.Button = MouseButtons.Middle Then
            Me.ExitDialog()
        End If
    End Sub
    Private Sub VolConsole_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
    End Sub

    Private Sub VolConsole_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        '[乱用]戻すボタン
        If e.Button = MouseButtons.Middle Then
            ' Unlike the other middle-click exits, a click on the form background closes only when
            ' the text is not empty.
            If TextBox1.Text <> "" Then Me.ExitDialog()
        End If
    End Sub

    Private Sub TextBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseUp
        '[乱用]戻すボタン
        If e.Button = MouseButtons.Middle Then
            Me.ExitDialog()
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Evaluates on every edit so the caption shows the current result; an empty box shows 0.
        Dim VarStr As String = Me.Keisann(TextBox1.Text)
        Me.Text = "数値入力　　　" & "出力値＝" & VarStr
    End Sub

    Private Sub TextBox3_GotFocus(sender As Object, e As EventArgs)
        ' Sends focus back to TextBox1 so keystrokes keep going to the expression.
        Me.ActiveControl = TextBox1
    End Sub
    Private Sub TB1AppendExs(ByVal Var As String)
        Dim Idx As Integer = TextBox1.SelectionStart
        ' A caret at the start, including after the whole text is selected, appends at the end
        ' instead of inserting: with "12" selected, "+" gives "12+".
        If Idx = 0 OrElse Idx = -1 Then
            TextBox1.AppendText(Var)
            TextBox1.SelectionStart = TextBox1.TextLength
        Else
            TextBox1.Text = TextBox1.Text.Insert(Idx, Var)
            ' The caret moves one character past the insertion point, which for "()" puts it
            ' between the parentheses.
            TextBox1.SelectionStart = Idx + 1
        End If
        Me.ActiveControl = TextBox1
    End Sub
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        TB1AppendExs("+")
    End Sub
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        TB1AppendExs("-")
    End Sub
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        TB1AppendExs("×")
    End Sub
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        TB1AppendExs("÷")
    End Sub
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim Idx1 As Integer = TextBox1.SelectionLength
        If Idx1 = 0 Then
            TB1AppendExs("()")
            ' After the append path the caret sits after ")", so it steps back one to rest between
            ' the parentheses.
            If TextBox1.SelectionStart = TextBox1.TextLength Then TextBox1.SelectionStart = TextBox1.SelectionStart - 1
        Else
            Dim Idx0 As Integer = TextBox1.SelectionStart
            Dim Wk As String = TextBox1.Text.Insert(Idx0, "(")
            ' The closing parenthesis goes one further right to allow for the "(" just inserted:
            ' selecting "2+3" in "12+34" gives "1(2+3)4" with "2+3" selected again.
            TextBox1.Text = Wk.Insert(Idx1 + Idx0 + 1, ")")
            TextBox1.SelectionStart = Idx0 + 1
            TextBox1.SelectionLength = Idx1
        End If
        Me.ActiveControl = TextBox1
    End Sub
    Public Property Title As String
        Get
            Return Label3.Text
        End Get
        Set(value As String)
            ' The label is hidden while its text and position change and is shown again at the
            ' end.
            Label3.Visible = False
            Label3.Text = value
            'タイトル文字を中央
            Dim XCenter = CInt((Me.Width - Label3.Width) / 2)
            Label3.Left = XCenter
            Dim LabelBottom = Label3.Height + Label3.Top
            Dim TextBoxTop = TextBox1.Top
            '重なるようならば上部メニュ下端より上部へ
            If LabelBottom > TextBoxTop Then Label3.Top -= LabelBottom - TextBoxTop
            Label3.Visible = True
        End Set
    End Property
    ''' <summary>
    ''' Step saved on MouseEnter and restored on MouseLeave; the click handlers overwrite it with
    ''' their fixed step.
    ''' </summary>
    Dim LastStep As Double
    Public Property VolStep As Double
        Get
            ' Val reads only the leading number, so "5abc" gives 5 and non-numeric text gives 0.
            Return Val(TextBox2.Text)
        End Get
        Set(value As Double)
            ' Truncates toward zero to two decimals through Decimal: 0.015 becomes 0.01 and -0.019
            ' becomes -0.01. Anything smaller than 0.01 in size becomes 0 and is ignored.
            value = CDbl(Math.Truncate(CDec(value) * 100) / 100)
            If value = 0 Then Exit Property
            ' Paints yellow each step button whose text equals the new step and resets the others
            ' to the form's color.
            Dim Butons() As Button = {Button3, Button2, Button4, Button7, Button5, Button6}
            For idx As Integer = 0 To UBound(Butons)
                If value = Val(Butons(idx).Text) Then
                    Butons(idx).BackColor = Color.Yellow
                Else
                    Butons(idx).BackColor = Me.BackColor
                End If
            Next
            ' Writes TextBox2 only when the value differs, so an equal entry such as "1.0" for 1
            ' is left as typed.
            If Val(TextBox2.Text) <> value Then TextBox2.Text = CStr(value)
        End Set
    End Property
End Class
