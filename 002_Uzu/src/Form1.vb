' Builds a spiral path from a start diameter, end diameter, turn count, angle step, direction and
' starting orientation, shows its points in a PictDialog and formats them as tab-separated command
' lines. Load deletes any stale .xac file next to the executable, asks for initial values through
' modal VolConsole dialogs, then computes. The controls hold the state: the properties parse the
' text boxes through K3 on every read, and button back colours encode direction and orientation.
' Edits restart a timer countdown, so recalculation runs after typing pauses. The Closing handler
' writes a header plus the last computed lines into the .xac file.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Index order gives the orientation: 0 up, 1 right, 2 down, 3 left, matching the click
    ''' handlers and GetFixedAng.
    ''' </summary>
    Private ClockBtn() As Button       '時計の方向を示すボタン群
    ''' <summary>
    ''' Holds the lines from the most recent ActCalc, which the Closing handler writes to disk.
    ''' </summary>
    Private OutPut As String        'けんくん出力代入用変数
    Private MyPict As PictDialog     '図形表示用フォーム変数
    ''' <summary>フォームロード時の準備完了フラグ</summary>
    Private TgrReady As Boolean
    ''' <summary>タイマー動作用のカウンタ変数</summary>
    Private T_Count As Integer
    ''' <summary>巻き数変更のために最後に入力された正の数値</summary>
    Private LastMaki As Integer

    '▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽　▽
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tFile As String

        '初期パラメータ設定
        tFile = Environment.GetCommandLineArgs(0)  'パス
        ' The output file is the executable path with its extension swapped to xac. Deleting it
        ' here means a run that ends through End (Button4) leaves no file, because the Closing
        ' handler never runs.
        tFile = Path.ChangeExtension(tFile, "xac") 'Xacファイル（けんくん元動作指令）
        If File.Exists(tFile) Then File.Delete(tFile) 'あれば削除しておく
        OutPut = ""
        ' The setter calls ActCalc, which returns at once here because TgrReady is still False.
        TgrCCW = True   '反時計回り 初期状態の設定
        ' Must be built before TgrClock is set, since the TgrClock setter and getter loop over
        ' this array.
        ClockBtn = New Button() {Button5, Button7, Button8, Button6}
        TgrClock = 0    '基準方位の初期指定
        SetData()
        ' Set only after SetData, so the recalculations fired by the setters during the prompts
        ' return before MyPict exists.
        TgrReady = True
        MyPict = New PictDialog()
        MyPict.Owner = Me
        MyPict.Text = "渦巻"
        MyPict.Show()
        ActCalc()
        ActiveControl = TextBox6 'フォーカスを巻き数にする
    End Sub


    ''' <summary>パラメータの初期設定</summary>
    Private Sub SetData()
        Dim VarVal As Single
        ' The prompt asks for a diameter. The property holds a radius, so the value is halved here
        ' and the setter doubles it back into TextBox1.
        StartRadius = Val(SuGetStr("初期の直径をセットしてください", "0", 10)) / 2
        EndRadius = Val(SuGetStr("終了直径をセットしてください", CStr(StartRadius * 2), "10")) / 2
        DefaultAngle = 0
        VarVal = Val(SuGetStr("渦ピッチの最大値をセットしてください", "100", 10))
        ' The turn count is the radius span divided by the maximum pitch, rounded up on the next
        ' line. For example, diameters 0 and 50 give radii 0 and 25; with a pitch of 10 that is
        ' 2.5, which becomes 3 turns.
        VarVal = Math.Abs(EndRadius - StartRadius) / VarVal
        If VarVal Mod 1 <> 0 Then VarVal = Fix(VarVal) + 1
        TextBox6.Text = VarVal
        ' AngStep reads this with Val, which stops at the degree sign, so the step is 15.
        TextBox7.Text = "15°"
    End Sub

    ''' <summary>
    ''' 主演算処理、ほとんどを担う
    ''' </summary>
    Private Sub ActCalc()
        Dim FixedGen As Double, VolGen As Double, VolRadius As Double,
            VarPath As List(Of Double),
               PrevPts As List(Of List(Of Double)), OutLines As List(Of String),
            VarStep As Double, AngleResidual As Single
        Dim VarAngTotal As Single, CakeDiv_Normal As Integer
        Dim CakeRad_Nomal As Double, CakeRad_Residual As Double
        Dim i As Integer, VolGen2 As Double
        ' Each property read re-parses its text box through K3, so these checks reflect the
        ' current text.
        If StartRadius = 0 And EndRadius = 0 Then Return    'おかしな値
        If TgrReady = False Then Return 'プログラム準備未完了

        ' Total sweep in degrees. A turn count of 0, which also covers blank or unparsable text,
        ' falls back to one full turn.
        VarAngTotal = 360 * Maki
        If VarAngTotal = 0 Then VarAngTotal = 360
        ' For example, 2.5 turns at a 15° step gives 900°, 60 whole steps and no remainder. 1.01
        ' turns gives 363.6°, 24 steps and a remainder of 3.6°.
        CakeDiv_Normal = Int(VarAngTotal / AngStep)  '整数部分
        AngleResidual = VarAngTotal Mod AngStep 'あまり部分
        FixedGen = GetFixedAng(DefaultAngle) 'Default入力の基準角を時計用に整理
        OutLines = New List(Of String)()
        PrevPts = New List(Of List(Of Double))()
        ' The loop runs from 0 to CakeDiv_Normal inclusive, so it emits CakeDiv_Normal+1 points
        ' with the start point included.
        For i = 0 To CakeDiv_Normal
            VolGen = i * AngStep   '角度
            ' Clockwise negates the sweep before it is offset by the orientation angle.
            If TgrCCW = False Then VolGen *= -1   'CW
            VolGen += FixedGen 'Degree方向
            '''''''''''　半径方向
            VarStep = (EndRadius - StartRadius) / (VarAngTotal / AngStep)  '半径間隔
            VolRadius = i * VarStep + StartRadius       '半径
            '以下で座標と半径指示を本体にして返す
            '半径の指示は引数が3か2
            VarPath = New List(Of Double)
            VarPath.Add(Math.Cos(ToRadian(VolGen)) * VolRadius) 'x
            VarPath.Add(Math.Sin(ToRadian(VolGen)) * VolRadius) 'y
            PrevPts.Add(VarPath)
            ' The first point carries code "0" instead of an arc command.
            If i = 0 Then
                '0は通常動作とは異なる
                OutLines.Add(Join(New String() {VarPath(0) & "a", VarPath(1) & "a", "0"}, vbTab))
            ElseIf i <= 3 And StartRadius = 0 Then
                ' "3,R" is used for counter-clockwise and "2,R" for clockwise, followed by the arc
                ' radius. Each coordinate gets an "a" suffix.
                OutLines.Add(Join(New Object() {VarPath(0) & "a", VarPath(1) & "a", IIf(TgrCCW, "3,R", "2,R") _
                            & VolRadius}, vbTab))
            Else
                ' Later arcs use the radius half a step back, i−0.5, instead of the endpoint
                ' radius.
                VolGen2 = ((i - 0.5) * VarStep) + StartRadius 'knkn内部精度誤差対策、ちょっと弧にする
                OutLines.Add(Join(New Object() {VarPath(0) & "a", VarPath(1) & "a", IIf(TgrCCW, "3,R", "2,R") _
                            & VolGen2}, vbTab))
            End If
        Next
        ' With a remainder, the last loop point falls short of the full sweep. One extra point is
        ' added at exactly EndRadius and the full angle.
        If AngleResidual <> 0 Then
            '角度が１つ分に満たないとき
            CakeRad_Residual = AngleResidual / AngStep 'あまり分が基本１ピースに占める割合
            CakeRad_Nomal = (EndRadius - StartRadius) / (VarAngTotal / AngStep)
            VolGen2 = IIf(TgrCCW, VarAngTotal, -VarAngTotal) + FixedGen
            ' The arc radius drops back by half of the partial step's share of the per-step
            ' growth. For a 3.6° remainder at a 15° step, the share is 0.24, so the radius is
            ' EndRadius − 0.12 × step growth.
            VolGen = EndRadius - (CakeRad_Residual * 0.5 * CakeRad_Nomal)
            VarPath = New List(Of Double)
            VarPath.Add(Math.Cos(ToRadian(VolGen2)) * EndRadius)
            VarPath.Add(Math.Sin(ToRadian(VolGen2)) * EndRadius)
            PrevPts.Add(VarPath)
            OutLines.Add(Join(New Object() {VarPath(0) & "a", VarPath(1) & "a" _
                        , IIf(TgrCCW, "3,R", "2,R") _
                                & VolGen}, vbTab))

        End If
        OutPut = Join(OutLines.ToArray, vbCrLf)  ' "物のリスト" vbCrLfは改行
        ' The same point list is drawn in the picture window, so the display and the output always
        ' come from one calculation.
        MyPict.SetPath(PrevPts) '表示

    End Sub

    Private Property TgrCCW As Boolean 'ccwすなわち反時計回りならTrue
        Get
            ' Counter-clockwise is encoded purely as Button2 having a colour different from the
            ' form background.
            Return Button2.BackColor <> Me.BackColor
        End Get
        Set(ByVal value As Boolean)
            Button1.BackColor = Me.BackColor
            Button2.BackColor = Me.BackColor
            ' Exactly one of the two buttons is highlighted, and the change is recalculated
            ' straight away.
            If value Then Button2.BackColor = Color.LightGreen
            If Not value Then Button1.BackColor = Color.LightGreen
            ActCalc()
        End Set
    End Property

    ''' <summary>時計での向きを示すボタン群の管理</summary>
    ''' <value>0から反時計回り時計イチニーまでの値を設定する。</value>
    ''' <returns>対象ボタンの配列位置を返す、不該当値はマイナス１</returns>
    Private Property TgrClock As Integer
        Get
            ' Returns the index of the first highlighted button. When no button is highlighted,
            ' the result is -1 and GetFixedAng falls back to 0°.
            For i = 0 To UBound(ClockBtn)
                If ClockBtn(i).BackColor <> Me.BackColor Then
                    Return i
                End If
            Next
            Return -1 '警告対策、無意味
        End Get
        Set(ByVal value As Integer)
            ' A value outside 0 to 3 clears every highlight.
            For i = 0 To UBound(ClockBtn)
                If i = value Then
                    ClockBtn(i).BackColor = Color.LightGreen
                Else
                    ClockBtn(i).BackColor = Me.BackColor
                End If
            Next
            ActCalc()
        End Set
    End Property

    ''' <summary>
    ''' Converts the entered reference angle into a math-convention angle measured from the chosen
    ''' orientation. Up is 90°, right 0°, down 270° and left 180°. The offset is added for
    ''' counter-clockwise and subtracted for clockwise, so up, clockwise and 30 gives 60.
    ''' </summary>
    Private Function GetFixedAng(ByVal Var As Double) As Double
        Dim Ang As Double, tTgrClock As Single = 0
        Select Case TgrClock
            Case 0
                tTgrClock = 90
            Case 1
                tTgrClock = 0
            Case 2
                tTgrClock = 270
            Case 3
                tTgrClock = 180
        End Select
        Ang = tTgrClock - Var
        If TgrCCW = True Then Ang = tTgrClock + Var
        ' Wraps only once, and exactly 360 is left unchanged.
        If Ang > 360 Then Ang -= 360
        If Ang < 0 Then Ang += 360
        Return Ang
    End Function



    Private Property StartRadius As Single
        Get
            ' TextBox1 holds a diameter, which may be an expression, so the getter halves the
            ' evaluated value.
            StartRadius = Val(K3(TextBox1.Text)) / 2
        End Get
        Set(ByVal value As Single)
            If Val(K3(TextBox1.Text)) = value And Trim(TextBox1.Text) <> "" Then Return  '文字があれば無視
            ' The radius is written back as a diameter, followed by a recalculation.
            TextBox1.Text = value * 2
            ActCalc()
        End Set
    End Property


    Private Property EndRadius As Single
        Get
            EndRadius = Val(K3(TextBox2.Text)) / 2
        End Get
        Set(ByVal value As Single)
            If Val(K3(TextBox2.Text)) = value And Trim(TextBox2.Text) <> "" Then Return 'すでに参照値より正しいなら即時復帰
            TextBox2.Text = value * 2
            ActCalc()
        End Set
    End Property


    Private Property DefaultAngle As Single
        Get
            ' Unlike the radii, this value is used as entered, in degrees.
            DefaultAngle = Val(K3(TextBox4.Text))
        End Get
        Set(ByVal value As Single)
            If Val(K3(TextBox4.Text)) = value And Trim(TextBox4.Text) <> "" Then Exit Property
            TextBox4.Text = NumNC(value)
            ActCalc()
        End Set
    End Property


    Private Function Maki() As Single
        ' Fractional turn counts are allowed. ActCalc turns them into a partial final step.
        Return Val(K3(TextBox6.Text))
    End Function

    ''' <summary>
    ''' 演算用角度間隔
    ''' </summary>
    Private Function AngStep() As Single
        Dim OptVal As Single
        ' Val reads only the leading number, so "15°" yields 15. Zero, negative or non-numeric
        ' text resets the box to "1" so the step can never divide by zero.
        OptVal = Val(TextBox7.Text)
        If OptVal <= 0 Then
            TextBox7.Text = "1"
            OptVal = 1
        End If
        AngStep = OptVal
    End Function


    ''' <summary>
    ''' エントリー数入力モジュール
    ''' </summary>
    ''' <param name="VarMsg">メッセージ</param>
    ''' <param name="VarStd">基本値</param>
    ''' <returns>入力後の文字列</returns>
    Private Function SuGetStr(ByVal VarMsg As String, ByVal VarStd As String, Optional ByVal VarStep As Double = 1) As String
        ' The dialog's result is read after the modal call returns.
        Dim VoB As New VolConsole
        If VarMsg = "" Then VarMsg = "数値を入力してください"
        VoB.Title = VarMsg
        VoB.TextBox1.Text = VarStd
        VoB.VolStep = Val(VarStep)
        ' Modal, so the result is read only after the user closes the dialog, and it is read
        ' before Dispose.
        VoB.ShowDialog(Me)
        Dim D_Result As String = VoB.ResultCstr
        VoB.Dispose()
        Return D_Result
    End Function

    Function NumNC(ByVal VarNum As Double) As String
        Dim VolOut As String 'Normal Civilianの小文字
        ' Rounds to three decimals before the implicit string conversion. A whole number gets ".0"
        ' appended, so 5 becomes "5.0".
        VolOut = Math.Round(VarNum, 3)
        Select Case VolOut
            Case "0"
                Return VolOut
        End Select
        If InStr(VolOut, ".") = 0 Then
            Return VolOut & ".0"
        Else
            Select Case True
                Case VolOut.Substring(0, 2) = "-."
                    Return "-0." & VolOut.Substring(3)
                Case VolOut.Substring(0, 1) = "."
                    Return "0." & VolOut.Substring(2)
                Case Else
                    Return VolOut
            End Select
        End If
    End Function

    Public Function K3(ByVal VarSiki As String) As String
        '演算処理を行う
        Dim se As Object
        ' Evaluates the text as a VBScript expression through the ScriptControl COM object, so
        ' fields accept arithmetic such as "20*2". Any failure returns an empty string, which Val
        ' then reads as 0.
        se = CreateObject("ScriptControl")
        se.Language = "VBScript"
        Try
            Return NumNC(se.eval(VarSiki))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared Function ToRadian(ByVal Degrees As Double) As Double
        Return Math.PI / 180 * Degrees
    End Function

    Private Shared Function ToDegree(ByVal Radian As Double) As Double
        Return 180 / Math.PI * Radian
    End Function

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim tFile As String
        Dim VarStr As String
        tFile = Environment.GetCommandLineArgs(0)  'パス
        tFile = Path.ChangeExtension(tFile, "xac")
        '数値関連先頭への記述はこことする
        VarStr = "UZU " & TextBox1.Text & "～" & TextBox2.Text & vbCrLf
        System.IO.File.WriteAllText(tFile, VarStr & OutPut)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        'タイマー動作に、各々の積算カウンタを利用して
        'タイマー制御を行っている
        T_Count -= 1
        If T_Count <= 0 Then
            ' If the turn count has become zero or unreadable, the last positive value is restored
            ' before recalculating.
            If Val(K3(TextBox6.Text)) = 0 Then
                If LastMaki > 0 Then
                    TextBox6.Text = LastMaki
                End If
            End If
            Timer1.Enabled = False
            ActCalc()
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        T_Count = 14
        Timer1.Interval = 100
        Timer1.Enabled = True
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        T_Count = 14
        Timer1.Interval = 100
        Timer1.Enabled = True
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        T_Count = 14
        Timer1.Interval = 100
        Timer1.Enabled = True
    End Sub


    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        Dim VarVal As Single, Varans As Double
        VarVal = Val(K3(TextBox6.Text))
        ' Only a positive count is stored. The pitch shown in TextBox5 is the radius span per
        ' turn, so radii 0 to 25 over 3 turns shows 8.333.
        If VarVal > 0 Then
            LastMaki = VarVal '正ならば記憶
            Varans = (EndRadius - StartRadius)
            TextBox5.Text = NumNC(Varans / VarVal)
        End If
        T_Count = 14
        Timer1.Interval = 100
        Timer1.Enabled = True
    End Sub

    Private Sub TextBox6_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox6.MouseWheel
        '巻き数を変更可能にする
        Dim tVal As Integer, i As Integer
        ' Each wheel notch moves the count by one, and the result is never below 1.
        tVal = Math.Sign(e.Delta) '１,-１，0
        i = Val(K3(TextBox6.Text)) + tVal
        If i <= 0 Then i = 1 '最低値に０を基準にする
        TextBox6.Text = i
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox6.KeyDown
        Dim VarVal As Integer
        Select Case e.KeyCode
            Case Keys.Enter
                ActCalc()
                ' Enter recalculates immediately and moves focus to OK.
                ActiveControl = Button3
            Case Keys.Up
                VarVal = Val(K3(TextBox6.Text))
                TextBox6.Text = VarVal + 1
            Case Keys.Down
                VarVal = Val(K3(TextBox6.Text))
                ' Lifting 1 or less to 2 keeps the decremented result at 1 or more.
                If VarVal <= 1 Then VarVal = 2
                TextBox6.Text = VarVal - 1
            Case Else
        End Select
    End Sub

    Private Sub TextBox6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.LostFocus
        ' Leaving the box while a countdown is pending recalculates now instead of waiting.
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
            ActCalc()
        End If
    End Sub

    Private Sub TextBox6_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.MouseLeave

    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click 'CCW
        TgrCCW = True
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click 'CW
        TgrCCW = False
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click  '↑ 
        TgrClock = 0
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click  '→
        TgrClock = 1
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click   '↓
        TgrClock = 2
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click  '←
        TgrClock = 3
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click  'Ok
        ' Recalculating before Close makes the Closing handler write the current inputs.
        ActCalc()
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click  'Cansel
        End
    End Sub

    Private Sub TextBox7_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.LostFocus
        ActCalc()
    End Sub

    Private Sub TextBox7_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.MouseLeave
        ActCalc()
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Enter Then
            ActCalc()
        End If
        e.Handled = True
    End Sub

    Private Sub TextBox5_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseClick
        Dim VarVal As Single
        ' The current pitch is offered as the default. The turn count is then rounded up so the
        ' real pitch never exceeds the one entered: a span of 25 with a pitch of 10 gives 3 turns.
        VarVal = Val(SuGetStr("渦の最大ピッチを指定してください", Val(K3(TextBox5.Text))))
        VarVal = Math.Abs(EndRadius - StartRadius) / VarVal
        Dim Turns As Single = Fix(VarVal)
        If Turns <> VarVal Then Turns += 1
        ' Writing the count fires TextChanged, which replaces TextBox5 with the resulting actual
        ' pitch.
        TextBox6.Text = Turns
        ActCalc()
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then ActiveControl = Button3
    End Sub
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' Replaces an expression with its evaluated number. The text becomes empty when evaluation
        ' fails.
        TextBox1.Text = K3(TextBox1.Text)
        ActCalc()
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        If e.KeyCode = Keys.Enter Then ActiveControl = Button3
    End Sub
    Private Sub TextBox2_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.LostFocus
        ' The end diameter is handled the same way as TextBox1.
        TextBox2.Text = K3(TextBox2.Text)
        ActCalc()
    End Sub

End Class
