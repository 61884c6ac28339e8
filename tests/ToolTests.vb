<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ToolTests

    <Test>
    Public Sub EllipseOkWritesArcsToXac()
        Dim f = Ellipse("100", "120/2", "4")
        f.Button3.PerformClick()
        Dim l = Prompts.XacLines()
        ' long axis 100 along X, short 60, start ↑, clockwise, 4 segments
        Assert.That(l, [Is].EqualTo({"DAEN",
            "0.0000000a" & vbTab & "30.0000000a" & vbTab & "1",
            "50.0000000a" & vbTab & "0.0000000a" & vbTab & "2,R" & R3(0, 30, 50 * Math.Cos(Math.PI / 4), 30 * Math.Sin(Math.PI / 4), 50, 0),
            "0.0000000a" & vbTab & "-30.0000000a" & vbTab & "2,R" & R3(50, 0, 50 * Math.Cos(Math.PI / 4), -30 * Math.Sin(Math.PI / 4), 0, -30),
            "-50.0000000a" & vbTab & "0.0000000a" & vbTab & "2,R" & R3(0, -30, -50 * Math.Cos(Math.PI / 4), -30 * Math.Sin(Math.PI / 4), -50, 0),
            "0.0000000a" & vbTab & "30.0000000a" & vbTab & "2,R" & R3(-50, 0, -50 * Math.Cos(Math.PI / 4), 30 * Math.Sin(Math.PI / 4), 0, 30)}))
    End Sub

    <Test>
    Public Sub EllipseCounterClockwiseUsesCode3AndTurnsTheOtherWay()
        Dim f = Ellipse("100", "60", "4")
        f.Button2.PerformClick()
        f.Button3.PerformClick()
        Dim l = Prompts.XacLines()
        Assert.That(l(2), Does.StartWith("-50.0000000a" & vbTab & "0.0000000a" & vbTab & "3,R"))
    End Sub

    <Test>
    Public Sub EllipseCancelWritesEmptyXac()
        ' No segments: the preview clears, and OK writes nothing and keeps the form open.
        Dim f = Ellipse("100", "60", "0")
        f.Button3.PerformClick()
        Assert.That(f.Visible)
        f.Button4.PerformClick()
        Assert.That(Prompts.XacLines(), [Is].EqualTo({""}))
    End Sub

    <Test>
    Public Sub SpiralAsksDiametersAndPitchThenOkWritesXac()
        Dim p As New Prompts("0", "100", "25")
        Dim f As New Uzu.Form1
        f.Show()
        ' 0 to 100 in diameter, at most 25 per turn: 2 turns. Typed 2.1 turns (756°) of 15° steps: 50 arcs and one of the 6° left over,
        ' counterclockwise from ↑, the radius growing evenly with the angle up to 50
        Assert.That(f.TextBox6.Text, [Is].EqualTo("2"))
        f.TextBox6.Text = "2.1"
        f.Button3.PerformClick()
        Dim l = Prompts.XacLines()
        Assert.That(l(0), [Is].EqualTo("UZU 0～100"))
        Assert.That(l.Length, [Is].EqualTo(1 + 52))
        Assert.That(l(1), [Is].EqualTo("0a" & vbTab & "0a" & vbTab & "0"))
        For k = 1 To 52
            Dim a As Double = Math.Min((k - 1) * 15, 756), r As Double = 50 * a / 756, c = l(k).Split(vbTab)
            Assert.That({Val(c(0)), Val(c(1))}, [Is].EqualTo({-r * Math.Sin(a * Math.PI / 180), r * Math.Cos(a * Math.PI / 180)}).Within(0.0001))
        Next
        Assert.That(l(52).Split(vbTab)(2), Does.StartWith("3,R"))
    End Sub

    ''' <summary>The ellipse form after clicks on 長軸長さ (which asks 短軸長さ too) and 分割数, answered as typed</summary>
    Private Shared Function Ellipse(ParamArray answers() As String) As 楕円.Form1
        Dim f As New 楕円.Form1, p As New Prompts(answers)
        f.Show()
        Call_(f.TextBox1, "OnClick", EventArgs.Empty)
        Call_(f.TextBox6, "OnClick", EventArgs.Empty)
        Return f
    End Function

    ''' <summary>Radius through three points, to 7 decimals</summary>
    Private Shared Function R3(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x3 As Double, y3 As Double) As String
        Dim d As Double = 2 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))
        Dim ux As Double = ((x1 ^ 2 + y1 ^ 2) * (y2 - y3) + (x2 ^ 2 + y2 ^ 2) * (y3 - y1) + (x3 ^ 2 + y3 ^ 2) * (y1 - y2)) / d
        Dim uy As Double = ((x1 ^ 2 + y1 ^ 2) * (x3 - x2) + (x2 ^ 2 + y2 ^ 2) * (x1 - x3) + (x3 ^ 2 + y3 ^ 2) * (x2 - x1)) / d
        Return Math.Sqrt((x1 - ux) ^ 2 + (y1 - uy) ^ 2).ToString("0.0000000")
    End Function
End Class
