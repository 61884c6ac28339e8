''' <summary>
''' Lets the user enter two diameters, a start angle, a division count and a rotation angle for an
''' ellipse, then writes it out as a list of points. Clicking a box prompts through VolConsole and
''' redraws the preview in a PictDialog through PictAct. Entries are typed text evaluated by K3, so
''' expressions are accepted. The chosen direction and start-angle quarter turn are held only as
''' button colors. Button3 builds OutPut in ActOutPut and closes the form, and the Closing handler
''' then writes OutPut to a file.
''' </summary>
Public Class Form1

    Private ClockBtn() As Button
    Private OutPut As String
    Private MyPict As PictDialog


    ''' <summary>
    ''' True means Button2 is highlighted and false means Button1 is. The setter resets both to the
    ''' form color before highlighting one, so only one shows. Unlike TgrClock, it doesn't call
    ''' PictAct, so a direction change shows on the next redraw.
    ''' </summary>
    Private Property TgrCCW As Boolean
        Get
            Return Button2.BackColor <> Me.BackColor
        End Get
        Set(ByVal value As Boolean)
            Button1.BackColor = Me.BackColor
            Button2.BackColor = Me.BackColor
            If value Then Button2.BackColor = Color.LightGreen
            If Not (value) Then Button1.BackColor = Color.LightGreen
        End Set
    End Property


    ''' <summary>
    ''' Returns the index into ClockBtn of the first button not in the form color, or -1 if there is
    ''' none. The setter highlights only the chosen index and redraws, so ClockBtn must be filled
    ''' before either side is used.
    ''' </summary>
    Private Property TgrClock As Integer
        Get
            For i = 0 To UBound(ClockBtn)
                If ClockBtn(i).BackColor <> Me.BackColor Then
                    Return i
                End If
            Next i
            Return -1
        End Get
        Set(ByVal value As Integer)
            For i = 0 To UBound(ClockBtn)
                If i = value Then
                    ClockBtn(i).BackColor = Color.LightGreen
                Else
                    ClockBtn(i).BackColor = Me.BackColor
                End If
            Next i
            PictAct()
        End Set
    End Property


    ''' <summary>
    ''' Maps an angle to 450 minus it, so after AngMod 0 becomes 90 and 90 becomes 0. This flips the
    ''' turn direction and moves the zero by a quarter turn.
    ''' </summary>
    Private Function Gyoukaku(Var As Double) As Double
        Return -Var + 450
    End Function


    ''' <summary>
    ''' Atan2 gives a value from -π to π, and adding 2π to negative values yields 0 up to 2π. For
    ''' example, (0, -1) gives 3π/2.
    ''' </summary>
    Private Function GetAng(VarX As Double, VarY As Double) As Double
        Dim mAns As Double = Math.Atan2(VarY, VarX)
        If mAns < 0 Then
            mAns += 2 * Math.PI
        End If
        Return mAns
    End Function


    ''' <summary>
    ''' Shows VolConsole modally, prefilled with VarStd, and returns its ResultCstr once it closes.
    ''' An empty prompt falls back to a default request for a number.
    ''' </summary>
    Private Function SuGetStr(VarMsg As String, VarStd As String, Optional VarStep As Double = 1) As String
        Using Ans As New VolConsole
            With Ans
                If VarMsg = "" Then
                    VarMsg = "数値を入力してください"
                End If
                .Title = VarMsg
                .TextBox1.Text = VarStd
                .VolStep = Val(VarStep)
                .ShowDialog(Me)
            End With
            Return Ans.ResultCstr
        End Using
    End Function


    ''' <summary>
    ''' Rounds to 3 decimals and appends ".0" when the text has no point, except for an exact zero.
    ''' For example, 2 gives "2.0" and 1.23456 gives "1.235".
    ''' </summary>
    Public Function NumNC(VarNum As Double) As String

        Dim tAns As String

        tAns = Math.Round(VarNum, 3)

        If tAns = "0" Then
            Return tAns
        End If

        If InStr(tAns, ".") = 0 Then
            Return tAns & ".0"
        End If

        If tAns.Substring(0, 2) = "-." Then
            Return "-0." & tAns.Substring(3)
        End If


        If tAns.Substring(0, 1) = "." Then
            Return "0." & tAns.Substring(2)
        End If

        Return tAns
    End Function


    ''' <summary>
    ''' Evaluates the text as a VBScript expression through the COM ScriptControl, so a box may hold
    ''' arithmetic such as 10/4, giving "2.5". Any exception, such as text that isn't an expression,
    ''' returns an empty string.
    ''' </summary>
    Function K3(VarSiki As String) As String
        Dim sc As Object = CreateObject("ScriptControl")
        sc.Language = "VBScript"

        Try
            Dim tAns As Double = sc.eval(VarSiki)
            Return NumNC(tAns)
        Catch ex As Exception
            Return ""
        End Try

    End Function


    Private Shared Function ToRadian(Degrees As Double) As Double
        Return (Math.PI / 180) * Degrees
    End Function


    Private Shared Function ToDegree(Radian As Double) As Double
        Return (180 / Math.PI) * Radian
    End Function


    ''' <summary>
    ''' Adds 7,200,000, a multiple of 360, until the value is positive, then takes Mod 360. For
    ''' example, -30 becomes 7,199,970, which is 330 mod 360, and 0 comes out as 0.
    ''' </summary>
    Private Function AngMod(Var As Double) As Double
        Do
            If Var > 0 Then Exit Do
            Var += (3600000.0 * 2)
        Loop
        Return Var Mod 360
    End Function


    ''' <summary>
    ''' Adds a quarter turn for each step of the selected clock button before converting. With
    ''' TgrClock at 1, an entry of 0 becomes 90, then 360, then 0.
    ''' </summary>
    Private Function gAng(Var As Double) As Double
        Var += 90 * TgrClock
        Return AngMod(Gyoukaku(Var))
    End Function


    ''' <summary>
    ''' An evaluation failure returns empty text, which Val turns into 0, so invalid entries read as
    ''' 0 everywhere.
    ''' </summary>
    Private Function K3TB(Tgt As TextBox) As Double
        Return Val(K3(Tgt.Text))
    End Function


    ''' <summary>
    ''' Returns the larger diameter of TextBox1 and TextBox2, or 0 when either is zero or they are
    ''' equal, the same cases in which S_Axis returns 0. For example, 10 and 6 give 10 here and 6
    ''' there.
    ''' </summary>
    Private ReadOnly Property L_Axis As Double
        Get
            Dim Dia1 As Double = K3TB(TextBox1)
            Dim Dia2 As Double = K3TB(TextBox2)

            If Dia1 = 0 Or Dia2 = 0 Or Dia1 = Dia2 Then
                Return 0
            End If
            Return IIf(Dia1 > Dia2, Dia1, Dia2)
        End Get
    End Property


    Private ReadOnly Property S_Axis As Double
        Get
            Dim Dia1 As Double = K3TB(TextBox1)
            Dim Dia2 As Double = K3TB(TextBox2)

            If Dia1 = 0 Or Dia2 = 0 Or Dia1 = Dia2 Then
                Return 0
            End If
            Return IIf(Dia1 < Dia2, Dia1, Dia2)
        End Get
    End Property


    ''' <summary>
    ''' True when the values differ by less than ErrRng, 0.001 by default. zChk and zMaru build on
    ''' it to test near-zero values and snap them to 0.
    ''' </summary>
    Private Function hEQ(Var1 As Double, Var2 As Double, Optional ErrRng As Double = 0.001) As Boolean

        Return Math.Abs(Var1 - Var2) < ErrRng
    End Function


    Private Function zChk(Var As Double, Optional ErrRng As Double = 0.001) As Boolean
        Return hEQ(Var, 0, ErrRng)
    End Function


    Private Function zMaru(Var As Double, Optional ErrRng As Double = 0.001) As Double
        If zChk(Var, ErrRng) Then
            Return 0
        End If
        Return Var
    End Function


    ''' <summary>
    ''' Called after each input change. It returns at once while MyPict is still Nothing, as happens
    ''' during Load.
    ''' </summary>
    Private Sub PictAct()
        If MyPict Is Nothing Then Exit Sub


        Dim rA As Double = S_Axis * 0.5  '短軸の半分
        Dim rB As Double = L_Axis * 0.5  '長軸の半分

        ' The radii are equal only when both axes were rejected as 0, so the preview is cleared
        ' instead of drawn.
        If rA = rB Then
            MyPict.PictClear()
            Exit Sub
        End If


        Dim iAng As Double = gAng(K3TB(TextBox5))
        ' The division count is rounded and made positive. The preview caps it at 40, while
        ' ActOutPut uses the full count.
        Dim SplAng As Integer = Math.Abs(Math.Round(K3TB(TextBox6)))
        If SplAng > 40 Then SplAng = 40
        If SplAng = 0 Then
            MyPict.PictClear()
            Exit Sub
        End If
        ' A negative step walks the points clockwise, so 8 divisions clockwise give -45° per
        ' point.
        Dim DegStep As Double = 360 / SplAng
        If TgrCCW = False Then
            DegStep *= -1
        End If
        Dim SpinAngle As Double = AngMod(Gyoukaku(K3TB(TextBox8)))

        ' Measures the start angle from the major axis, since each point is passed to Spin with
        ' SpinAngle afterwards.
        Dim StepAng As Double = iAng - SpinAngle

        Dim Oval As New List(Of XY)
        ' Runs count plus one times. With up to 40 divisions, the last point lands a full turn
        ' after the first and closes the outline.
        For i As Integer = 0 To Math.Abs(Math.Round(K3TB(TextBox6)))
            Dim mAngR As Double = StepAng + (i * DegStep)
            Dim tXY As New XY
            ' The major semi-axis lies along X and the minor one along Y before Spin.
            tXY.X = rB * Math.Cos(ToRadian(mAngR))
            tXY.Y = rA * Math.Sin(ToRadian(mAngR))

            tXY.Spin(ToRadian(SpinAngle))
            Oval.Add(tXY)
        Next i


        MyPict.DrawPict(Oval)  '楕円
        MyPict.AddCircle(Oval(0).ToListD.ToArray)  '始点


        '長軸ライン
        Dim Right As New XY
        With Right
            ' The marker line runs through the center along SpinAngle. Each half is 0.6 of the
            ' minor semi-axis, so it stays inside the ellipse.
            .X = Math.Cos(ToRadian(SpinAngle)) * rA * 0.6
            .Y = Math.Sin(ToRadian(SpinAngle)) * rA * 0.6
        End With
        Dim Left As New XY
        With Left
            .X = Math.Cos(ToRadian(SpinAngle + 180)) * rA * 0.6
            .Y = Math.Sin(ToRadian(SpinAngle + 180)) * rA * 0.6
        End With
        MyPict.AddLine(Right.ToListD.ToArray, Left.ToListD.ToArray)

    End Sub


    ''' <summary>
    ''' Uses the same geometry as PictAct without the 40 cap. Any Exit Sub leaves the form open and
    ''' OutPut unchanged.
    ''' </summary>
    Private Sub ActOutPut()
        Dim rA As Double = S_Axis * 0.5  '短軸の半分
        Dim rB As Double = L_Axis * 0.5  '長軸の半分

        If rA = rB Then Exit Sub

        Dim iAng As Double = gAng(K3TB(TextBox5))
        If Math.Abs(Math.Round(K3TB(TextBox6))) = 0 Then Exit Sub
        Dim DegStep As Double = 360 / Math.Abs(Math.Round(K3TB(TextBox6)))
        If TgrCCW = False Then
            DegStep *= -1
        End If
        Dim SpinAngle As Double = AngMod(Gyoukaku(K3TB(TextBox8)))

        Dim StepAng As Double = iAng - SpinAngle

        Dim aLst As New List(Of String)
        ' Carries the previous point, before Spin, into the next pass for the radius.
        Dim ZenX As Double = 0
        Dim ZenY As Double = 0
        For i As Integer = 0 To Math.Abs(Math.Round(K3TB(TextBox6)))
            Dim mAngR As Double = StepAng + (i * DegStep)
            Dim pX As Double = rB * Math.Cos(ToRadian(mAngR))
            Dim pY As Double = rA * Math.Sin(ToRadian(mAngR))
            Dim mXY As XY = XY.CreateXY(pX, pY)
            mXY.Spin(ToRadian(SpinAngle))

            ' Each line holds X and Y to 7 decimals, each followed by "a" and a tab. Then comes
            ' "1" for the first point, or "3,R" when counterclockwise or "2,R" when clockwise,
            ' followed by the radius.
            Dim mAns As String = mXY.X.ToString("0.0000000") & "a" & vbTab
            mAns &= mXY.Y.ToString("0.0000000") & "a" & vbTab
            If i = 0 Then
                mAns &= "1"
            Else
                ' Half a step back is the parametric midpoint between the previous point and this
                ' one. With 90° steps, the arc ending at 180° takes its middle at 135°.
                Dim OldMangR As Double = mAngR - DegStep * 0.5
                Dim omX As Double = rB * Math.Cos(ToRadian(OldMangR))
                Dim omY As Double = rA * Math.Sin(ToRadian(OldMangR))

                ' The three points passed here are taken before Spin, unlike the X and Y written
                ' above.
                Dim mRadius As Double = XY.GetP3Radias(XY.CreateXY(ZenX, ZenY), XY.CreateXY(omX, omY), XY.CreateXY(pX, pY))

                mAns &= IIf(TgrCCW, "3,R", "2,R")
                mAns &= mRadius.ToString("0.0000000")
            End If


            aLst.Add(mAns)
            ZenX = pX
            ZenY = pY
        Next i


        ' OutPut must be set before Close, because the Closing handler writes it out.
        OutPut = "DAEN" & vbCrLf & Join(aLst.ToArray, vbCrLf)

        Me.Close()
    End Sub


    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' In ClockBtn order, the four clock buttons select quarter-turn offsets 0 to 3 for the
        ' start angle.
        TgrClock = 0
    End Sub


    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        TgrClock = 1
    End Sub


    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        TgrClock = 2
    End Sub


    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        TgrClock = 3
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        TgrCCW = True
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TgrCCW = False
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ActOutPut()
    End Sub


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()
    End Sub


    Private Sub Form1_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim sPath As String = Environment.GetCommandLineArgs(0)  '実行バイナリパス

        ' Runs on every close, including Cancel, which writes the empty string set in Load. The
        ' file is the executable's path with its extension changed to ".xac", as BridaLix reads it.
        System.IO.File.WriteAllText(System.IO.Path.ChangeExtension(sPath, "xac"), OutPut)
    End Sub


    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Order matters here. OutPut starts empty, and ClockBtn is filled before TgrClock reads
        ' it. The redraw from TgrClock does nothing until MyPict exists, hence the explicit
        ' PictAct after Show.
        OutPut = ""
        TgrCCW = False
        ClockBtn = {Button5, Button7, Button8, Button6}
        TgrClock = 0

        SetData()

        MyPict = New PictDialog
        MyPict.Owner = Me
        MyPict.Text = "楕円プレビュー"
        MyPict.Show()
        PictAct()
    End Sub


    Private Sub SetData()

    End Sub


    ''' <summary>
    ''' TextBox4 and TextBox3 are a center value and a difference. TextBox1 gets the center plus
    ''' half the difference and TextBox2 the center minus half, so 10 and 4 give 12 and 8. An entry
    ''' that reads 0 stops without recomputing or redrawing.
    ''' </summary>
    Private Sub TextBox4_Click(sender As Object, e As EventArgs) Handles TextBox4.Click
        TextBox4.Text = SuGetStr(Label2.Text & "をセットしてください", TextBox4.Text)
        If K3TB(TextBox4) = 0 Then Exit Sub
        If K3TB(TextBox3) = 0 Then
            TextBox3.Text = SuGetStr(Label1.Text & "をセットしてください", TextBox3.Text)
        End If

        TextBox1.Text = K3TB(TextBox4) + K3TB(TextBox3) * 0.5
        TextBox2.Text = K3TB(TextBox4) - K3TB(TextBox3) * 0.5

        PictAct()
    End Sub


    Private Sub TextBox3_Click(sender As Object, e As EventArgs) Handles TextBox3.Click
        TextBox3.Text = SuGetStr(Label1.Text & "をセットしてください", TextBox3.Text)
        If K3TB(TextBox3) = 0 Then Exit Sub
        If K3TB(TextBox4) = 0 Then
            TextBox4.Text = SuGetStr(Label2.Text & "をセットしてください", TextBox4.Text)
        End If

        TextBox1.Text = K3TB(TextBox4) + K3TB(TextBox3) * 0.5
        TextBox2.Text = K3TB(TextBox4) - K3TB(TextBox3) * 0.5

        PictAct()
    End Sub


    ''' <summary>
    ''' Reverses that conversion with the average and the absolute difference, so 12 and 8 give back
    ''' 10 and 4. The partner box is prompted for when it reads 0.
    ''' </summary>
    Private Sub TextBox1_Click(sender As Object, e As EventArgs) Handles TextBox1.Click
        TextBox1.Text = SuGetStr(Label4.Text & "をセットしてください", TextBox1.Text)
        If K3TB(TextBox1) = 0 Then Exit Sub
        If K3TB(TextBox2) = 0 Then
            TextBox2.Text = SuGetStr(Label6.Text & "をセットしてください", TextBox2.Text)
        End If

        TextBox4.Text = (K3TB(TextBox1) + K3TB(TextBox2)) * 0.5
        TextBox3.Text = Math.Abs(K3TB(TextBox1) - K3TB(TextBox2))

        PictAct()
    End Sub


    Private Sub TextBox2_Click(sender As Object, e As EventArgs) Handles TextBox2.Click
        TextBox2.Text = SuGetStr(Label6.Text & "をセットしてください", TextBox2.Text)
        If K3TB(TextBox2) = 0 Then Exit Sub
        If K3TB(TextBox1) = 0 Then
            TextBox1.Text = SuGetStr(Label4.Text & "をセットしてください", TextBox1.Text)
        End If

        TextBox4.Text = (K3TB(TextBox1) + K3TB(TextBox2)) * 0.5
        TextBox3.Text = Math.Abs(K3TB(TextBox1) - K3TB(TextBox2))

        PictAct()
    End Sub


    ''' <summary>
    ''' Angle and count boxes are stored as typed and evaluated only when the preview or output is
    ''' built.
    ''' </summary>
    Private Sub TextBox8_Click(sender As Object, e As EventArgs) Handles TextBox8.Click
        TextBox8.Text = SuGetStr(Label9.Text & "をセットしてください", TextBox8.Text)

        PictAct()
    End Sub


    Private Sub TextBox6_Click(sender As Object, e As EventArgs) Handles TextBox6.Click
        TextBox6.Text = SuGetStr(Label7.Text & "をセットしてください", TextBox6.Text)

        PictAct()
    End Sub


    Private Sub TextBox5_Click(sender As Object, e As EventArgs) Handles TextBox5.Click
        TextBox5.Text = SuGetStr(Label3.Text & "をセットしてください", TextBox5.Text)

        PictAct()
    End Sub
End Class
