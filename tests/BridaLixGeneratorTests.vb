''' <summary>
''' The drawing generators (NumLock menu, EditForm dot tools), F/S codes, help and the maintenance
''' menu, run as a user does: tests/data/rect.dxf opened through Form1.SetFile, then a path picked
''' along three of its sides (0,0)-(100,0)-(100,50)-(0,50). The NumLock menu's unlock check is not
''' touched: the tests click the generator items themselves, behind it.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BridaLixGeneratorTests
    Private Shared Opened As Boolean

    ''' <summary>
    ''' Answers the modal dialogs in order: a VolConsole gets the next value ("" keeps its default),
    ''' a NinePanel the next value as its keypad digit; message boxes and MomentMsg are closed.
    ''' </summary>
    Private Class Answers
        Private WithEvents Tick As New Timer With {.Interval = 30}
        Private ReadOnly Values As Queue(Of String)
        Public Sub New(ParamArray Vals() As String)
            Values = New Queue(Of String)(Vals)
            Tick.Start()
        End Sub
        Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                If Not f.Visible Then Continue For
                If TypeOf f Is BridaLix.VolConsole Then
                    Dim v = DirectCast(f, BridaLix.VolConsole)
                    Dim a As String = If(Values.Count > 0, Values.Dequeue(), "")
                    If a <> "" Then v.TextBox1.Text = a
                    v.Button1.PerformClick()
                ElseIf TypeOf f Is BridaLix.NinePanel Then
                    Dim a As String = If(Values.Count > 0, Values.Dequeue(), "5")
                    DirectCast(f.Controls.Find("Button" & a, True)(0), Button).PerformClick()
                ElseIf TypeOf f Is BridaLix.MomentMsg OrElse f.GetType.Name.Contains("MessageBox") Then
                    f.Close()
                End If
            Next
        End Sub
        Public Sub [Stop]()
            Tick.Stop()
        End Sub
    End Class

    ''' <summary>Opens the drawing once per run and picks the path anew.</summary>
    <SetUp>
    Public Sub PickPath()
        Dim f = BridaLixStart.MainForm()
        If Not Opened Then
            ' The edit console beside the list is kept hidden: under Xvfb without a window manager
            ' no form is active after a dialog, and its ActHyouji ends on ActiveForm.Activate.
            Dim Hide As String = BridaLix.Common.GetCnf("HideEditConsole", "OFF")
            BridaLix.Common.Config.SetValue("HideEditConsole", "ON")
            f.SetFile(IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../data/rect.dxf"))
            BridaLix.Common.Config.SetValue("HideEditConsole", Hide)
            Opened = True
        End If
        BridaLix.ModuleOutPut.PickPnt = New List(Of BridaLix.Point2D)
        BridaLix.ModuleOutPut.IncH = New List(Of Boolean)
        BridaLix.ModuleOutPut.IncV = New List(Of Boolean)
        BridaLix.ModuleOutPut.PathCode = New List(Of String)
        BridaLix.ModuleOutPut.PathCodeSelect = New List(Of Integer)
        BridaLix.ModuleOutPut.ExtPathCode = New List(Of String)
        For Each xy As Integer() In {({0, 0}), ({100, 0}), ({100, 50}), ({0, 50})}
            BridaLix.ModuleOutPut.SetPickPnt(New BridaLix.Point2D With {.X = xy(0), .Y = xy(1)})
        Next
    End Sub

    Private Shared Function Listing() As String
        Return String.Join(" ", BridaLix.ModuleOutPut.PickPnt.Select(Function(p) Math.Round(p.X, 6) & "," & Math.Round(p.Y, 6)))
    End Function

    Private Shared Sub Run(Act As Action, ParamArray Vals() As String)
        Dim a As New Answers(Vals)
        BridaLix.Common.MyPict.Activate()
        Act()
        a.Stop()
    End Sub

    <Test>
    Public Sub NumLockMenuGeneratorsMakeTheirListing()
        Dim d = BridaLix.Common.MyPict
        ' Step-dot projection upwards: dots every 50 from below land on the bottom line.
        Run(Sub() d.ドット上ToolStripMenuItem.PerformClick(), "50")
        Assert.That(Listing, [Is].EqualTo("0,0 50,0 100,0"))
        ' Offset by block reference, left side by 10, no cutter shift (middle panel).
        PickPath()
        Run(Sub() d.左Block参照ToolStripMenuItem.PerformClick(), "10", "5")
        Assert.That(Listing, [Is].EqualTo("0,10 90,10 90,40 0,40"))
        ' The right side a CW arc bulging in (centre X100 Y25, R25): its offset on the left is R35.
        PickPath()
        BridaLix.ModuleOutPut.PathCode(2) = "2,H0,V25"
        Run(Sub() d.左Block参照ToolStripMenuItem.PerformClick(), "10", "5")
        Assert.That({Listing(), BridaLix.ModuleOutPut.PathCode(2)}, [Is].EqualTo({"0,10 68.377223,10 68.377223,40 0,40", "2,R35"}))
    End Sub

    <Test>
    Public Sub EditFormDotToolsFollowThePickedEntities()
        Run(Sub() BridaLix.Common.MyPict.ActSideDotPath(), "50")
        Assert.That(Listing, [Is].EqualTo("0,0 50,0 100,0 100,50 50,50 0,50"))
        PickPath()
        ' From both ends in pairs, until a pair is within one pitch.
        Run(Sub() BridaLix.Common.MyPict.ActBothDotPath(), "30")
        Assert.That(Listing, [Is].EqualTo("0,0 0,50 30,0 30,50 60,0 60,50 90,0 90,50 100,20 100,30"))
    End Sub

    <Test>
    Public Sub FSCodesOnTheLastPickAndCornerSplit()
        ' Right after a pick the caret is on the append line: F and S set the last picked point,
        ' from the drawing, the point list and the edit console alike.
        BridaLixStart.Press(Keys.Space, 20, 50)
        Run(Sub() BridaLixStart.Press(Keys.F), "200")
        Assert.That(BridaLix.ModuleOutPut.ExtPathCode(4), [Is].EqualTo("F200"))
        ' The value set before is the default next time: keeping it changes nothing.
        Run(Sub() BridaLix.Common.MyPict.FセットToolStripMenuItem.PerformClick(), "")
        Assert.That(BridaLix.ModuleOutPut.ExtPathCode(4), [Is].EqualTo("F200"))
        Run(Sub() BridaLixStart.Call_(BridaLix.Common.PntList, "RichTextBox1_KeyUp", BridaLix.Common.PntList.RichTextBox1, New KeyEventArgs(Keys.S)), "3000")
        Assert.That(BridaLix.ModuleOutPut.ExtPathCode(4), [Is].EqualTo("F200 S3000"))
        Run(Sub() Call New BridaLix.EditForm().FコードセットToolStripMenuItem.PerformClick(), "300")
        Assert.That(BridaLix.ModuleOutPut.ExtPathCode(4), [Is].EqualTo("F300 S3000"))
        ' Corner split of the slanted last block (0,50)-(50,80): vertical first, then horizontal first.
        PickPath()
        BridaLix.ModuleOutPut.SetPickPnt(New BridaLix.Point2D With {.X = 50, .Y = 80})
        BridaLix.Common.NcdIndex = 4
        BridaLix.Common.MyPict.タテヨコ分解FToolStripMenuItem.PerformClick()
        Assert.That(Listing, [Is].EqualTo("0,0 100,0 100,50 0,50 0,80 50,80"))
        PickPath()
        BridaLix.ModuleOutPut.SetPickPnt(New BridaLix.Point2D With {.X = 50, .Y = 80})
        BridaLix.Common.NcdIndex = 4
        BridaLix.Common.MyPict.ヨコタテ分解F12ToolStripMenuItem.PerformClick()
        Assert.That(Listing, [Is].EqualTo("0,0 100,0 100,50 0,50 50,50 50,80"))
    End Sub

    <Test>
    Public Sub HelpModeOpensTheCaptionFromHelpDat()
        Dim f = BridaLixStart.MainForm()
        Assert.That(BridaLix.Common.HelpCaption, Has.Member("カスタム出力"))
        f.Button8.PerformClick()
        Dim i As Integer = f.ListBox1.Items.IndexOf(f.ListBox1.Items.Cast(Of Object).First(Function(x) x.ToString.Contains("カスタム出力")))
        Dim r As Drawing.Rectangle = f.ListBox1.GetItemRectangle(i)
        Call_(f, "ListBox1_MouseClick", f.ListBox1, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0))
        Assert.That(BridaLix.Common.HelpConsole.rtb.SelectedText, [Is].EqualTo("カスタム出力"))
        BridaLix.Common.HelpConsole.Close()
    End Sub

    <Test>
    Public Sub TempClearDeletesTheLoadersLeftovers()
        Dim f = BridaLixStart.MainForm()
        Dim Tmp As String = IO.Path.Combine(BridaLixStart.FilesDir, "Tmp.dxf")
        Dim Cnv As String = IO.Path.Combine(BridaLixStart.FilesDir, "CnvTmp")
        IO.File.WriteAllText(Tmp, "")
        IO.Directory.CreateDirectory(Cnv)
        Run(Sub() f.一時データクリアToolStripMenuItem.PerformClick())
        Assert.That(IO.File.Exists(Tmp) OrElse IO.Directory.Exists(Cnv), [Is].False)
    End Sub

    <Test>
    Public Sub SlideRoughingInFourDirections()
        Dim d = BridaLix.Common.MyPict
        Dim Snap As BridaLix.Point2D = BridaLix.Common.SnapPnt
        ' A snap on the bottom side: the one-side dot line starts there, the snap-line dots walk
        ' the drawing's lines from it (inserted after the picked points).
        BridaLix.Common.SnapPnt = New BridaLix.Point2D With {.X = 20, .Y = 0}
        ' Menu item, answers (slides: boundary, retract margin, pitch; the two questions are
        ' answered No), resulting points.
        For Each c As Object() In {
            ({d.上ToolStripMenuItem, "0 5 25", "0,-5 100,-5 100,0 0,0 0,-5 100,-5 100,0 100,25 0,25 0,-5 0,0 100,0 100,50 0,50"}),
            ({d.下ToolStripMenuItem, "50 5 25", "0,55 0,50 100,50 100,55 0,55 0,25 100,25 100,50 100,55 0,55 0,0 100,0 100,50 0,50"}),
            ({d.右ToolStripMenuItem, "0 5 50", "-5,0 0,0 0,50 -5,50 -5,0 0,0 50,0 50,50 0,50 -5,50 -5,0 0,0 100,0 100,50 0,50 -5,50"}),
            ({d.左ToolStripMenuItem, "100 5 50", "105,0 100,0 105,0 105,50 100,50 105,50 105,0 50,0 100,0 105,0 105,50 100,50 50,50 55,50 105,50 105,0 0,0 100,0 100,50 0,50 5,50 105,50"}),
            ({d.ドットスライド上ToolStripMenuItem, "0 25", "100,0 0,0 100,25 0,25 0,0 100,0 100,50 0,50"}),
            ({d.ドットスライド下ToolStripMenuItem, "50 25", "0,50 100,50 0,25 100,25 0,0 100,0 100,50 0,50"}),
            ({d.ドットスライド右ToolStripMenuItem, "0 25", "0,0 0,50 25,0 25,50 50,0 50,50 75,0 75,50 0,0 100,0 100,50 0,50"}),
            ({d.ドットスライド左ToolStripMenuItem, "100 25", "100,0 100,50 75,0 75,50 50,0 50,50 25,0 25,50 0,0 100,0 100,50 0,50"}),
            ({d.片サイドPickLineToolStripMenuItem, "30", "20,0 50,0 80,0 100,10 100,40 80,50 50,50 20,50 0,50"}),
            ({d.両サイドPickLineToolStripMenuItem, "30", "0,0 0,50 30,0 30,50 60,0 60,50 90,0 90,50 100,20 100,30"}),
            ({d.両サイドPickLineToolStripMenuItem, "0", "0,0 100,0 100,50 0,50"}),
            ({d.スナップラインドットToolStripMenuItem, "30", "0,0 100,0 100,50 0,50 20,0 50,0 80,0 100,10 100,40 80,50 50,50 20,50 0,40 0,10 0,0"})}
            PickPath()
            Run(Sub() DirectCast(c(0), ToolStripMenuItem).PerformClick(), Split(CStr(c(1))))
            Assert.That(Listing, [Is].EqualTo(c(2)), DirectCast(c(0), ToolStripMenuItem).Name)
        Next
        BridaLix.Common.SnapPnt = Snap
    End Sub

    <Test>
    Public Sub GridRoughingFillsTheClosedPath()
        Dim d = BridaLix.Common.MyPict
        ' Grids on the path closed back to (0,0): start and boundary keep their defaults (the
        ' middle, the near side), then the pitches across and deep.
        For Each c As String() In {
            ({"Up", "50", "25", "50,0 100,0 0,0 50,25 100,25 0,25 50,50 100,50 0,50"}),
            ({"Down", "50", "25", "50,50 100,50 0,50 50,25 100,25 0,25 50,0 100,0 0,0"}),
            ({"Right", "25", "50", "0,25 0,50 0,0 50,25 50,50 50,0 100,25 100,50 100,0"}),
            ({"Left", "25", "50", "100,25 100,50 100,0 50,25 50,50 50,0 0,25 0,50 0,0"})}
            PickPath()
            BridaLix.ModuleOutPut.SetPickPnt(New BridaLix.Point2D With {.X = 0, .Y = 0})
            Run(Sub() CallByName(d, "ActGrid" & c(0), CallType.Method), "", "", c(1), c(2))
            Assert.That(Listing, [Is].EqualTo(c(3)), "ActGrid" & c(0))
        Next
        ' Roughing a clearance short of the far side, then finishing dots from both ends of the picked path.
        For Each c As String() In {
            ({"Up", "50", "25", "50,0 100,0 0,0 50,25 100,25 0,25 0,0 0,50 40,0 40,50 80,0 80,50 100,20 100,30"}),
            ({"Down", "50", "25", "50,50 100,50 0,50 50,25 100,25 0,25 0,0 0,50 40,0 40,50 80,0 80,50 100,20 100,30"}),
            ({"Right", "25", "50", "0,25 0,50 0,0 50,25 50,50 50,0 0,0 0,50 40,0 40,50 80,0 80,50 100,20 100,30"}),
            ({"Left", "25", "50", "100,0 100,50 50,0 50,50 0,0 0,50 40,0 40,50 80,0 80,50 100,20 100,30"})}
            PickPath()
            Run(Sub() CallByName(d, "D_Gen" & c(0), CallType.Method), "", "", "", c(1), c(2), "40")
            Assert.That(Listing, [Is].EqualTo(c(3)), "D_Gen" & c(0))
        Next
    End Sub
End Class
