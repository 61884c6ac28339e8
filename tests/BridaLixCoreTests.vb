Imports System.Reflection
Imports BridaLix
Imports BridaLix.Common
Imports BridaLix.ModuleOutPut

''' <summary>
''' BridaLix's core flow: start, open a drawing (DXF, NC, Xac), the drawing window, pick a path,
''' the point list, NC output with the shipped templates, and the last state saved and restored.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BridaLixCoreTests
    ''' <summary>
    ''' Resolved once per run from the test's own folder: three levels up, then "data", where the
    ''' drawings Plate.dxf, sample.jww, Square.nc and Tri.xac are read from.
    ''' </summary>
    Private Shared ReadOnly Data As String = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "data")

    ''' <summary>Opens the test drawing as the command line and Button9 do: Form1.SetFile.</summary>
    Private Shared Function OpenPlate() As Form1
        Dim f = BridaLixStart.MainForm()
        ' GetFullPath folds the ".." steps of Data into a plain absolute path before SetFile sees
        ' it.
        f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "Plate.dxf")))
        Return f
    End Function

    <Test>
    Public Sub StartReadsSettingsAndShipsTemplates()
        Dim f = BridaLixStart.MainForm()
        Assert.That(f.Visible)
        Assert.That(GetCnf("Title", ""), [Is].EqualTo("BridaLix"))
        Assert.That(IO.File.Exists(GetFullPath("Contour.dat", "\Files\Path\")))
        Assert.That(IO.File.Exists(GetFullPath("Drill.dat", "\Files\Point\")))
        Assert.That(Geom.GetDimNameArray.Length, [Is].GreaterThan(0))
        ' A geometry line whose seventh field (turning) is empty is read as not turning.
        Dim GeomFile As String = GetFullPath("Geometry.dat", "\Files\")
        Dim GeomText As String = IO.File.ReadAllText(GeomFile)
        ' The appended line has seven slash-separated fields. The last "/" leaves the seventh one
        ' empty. Standard_FormLoad must then read Turn as False rather than fail.
        IO.File.AppendAllText(GeomFile, "YZ(G19)/Y,Y,J,1,#5042/Z,Z,K,1,#5043/G00,G01,G02,G03/G19/true/" & vbCrLf)
        Try
            Call_(f, "Standard_FormLoad")
            Assert.That(Geom.Dimension.Last.Name, [Is].EqualTo("YZ(G19)"))
            Assert.That(Geom.Dimension.Last.Turn, [Is].False)
        Finally
            ' Runs even when an assertion fails, so later tests read the shipped Geometry.dat
            ' without the extra YZ line.
            IO.File.WriteAllText(GeomFile, GeomText)
            Geom.FilePath = GeomFile
        End Try
    End Sub

    <Test>
    Public Sub DesktopShortcutIsOfferedUntilOneTargetsTheExe()
        Dim f = BridaLixStart.MainForm()
        Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        IO.Directory.CreateDirectory(desktop)
        ' Matches the text form WshShortcut.Save writes: "TargetPath=" followed by the assembly
        ' path and a line feed. A shortcut to any other target is not counted.
        Dim ToExe = Function() IO.Directory.GetFiles(desktop, "*.lnk").Where(
            Function(l) IO.File.ReadAllText(l).Contains("TargetPath=" & GetType(Form1).Assembly.Location & vbLf)).ToArray
        ' Clearing old shortcuts first means the first CreateShortCut call finds none and has to
        ' ask.
        For Each l In ToExe() : IO.File.Delete(l) : Next
        Dim a As New EditAnswers("Yes")
        Call_(f, "CreateShortCut")
        Call_(f, "CreateShortCut")
        a.Stop()
        Assert.That(ToExe().Length, [Is].EqualTo(1))
        ' One question for two calls: the second call finds the shortcut the first one saved and
        ' does not ask again.
        Assert.That(a.Asked.Count, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub DxfOpensWithLayersArcAndConsoles()
        OpenPlate()
        Assert.That(PictLayer, [Is].EqualTo({"Contour", "Holes"}))
        ' Five entities in file order. The later path picks show the arc runs from (50,30) to
        ' (30,50) with radius 20, that is centre (30,30).
        Assert.That(PictEnt.Select(Function(e) e.EntType), [Is].EqualTo({"LINE", "LINE", "ARC", "LINE", "CIRCLE"}))
        ' An arc holds centre, start and end (from angles 0 and 90).
        Dim arc = PictEnt(2)
        Assert.That(arc.Pos(1).X, [Is].EqualTo(50).Within(0.001))
        Assert.That(arc.Pos(2).Y, [Is].EqualTo(50).Within(0.001))
        Assert.That(MyPict.Visible And MenuConsole.Visible And PntList.Visible And MyConsole.Visible)
        ' Both layers start selected, so every layer is on right after a drawing opens.
        Assert.That(MyConsole.ListBox1.SelectedItems.Count, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub JwwOpensThroughTheReader()
        Dim f = BridaLixStart.MainForm()
        f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "sample.jww")))
        Assert.That(PictEnt.Select(Function(e) e.EntType), [Is].EqualTo({"LINE", "LINE", "ARC", "LINE", "LINE"}))
        ' The arc: centre (50,50), start (100,50), end (0,50).
        Assert.That(PictEnt(2).Pos.Select(Function(p) $"{Math.Round(p.X, 3)},{Math.Round(p.Y, 3)}"), [Is].EqualTo({"50,50", "100,50", "0,50"}))
        Assert.That(PictLayer, Does.Contain("CUT"))
        ' With a drawing open and the reader missing, the load is skipped after its message.
        Dim Reader As String = IO.Path.Combine(BridaLixStart.FilesDir, "JwwAnalyze", "jww_data.exe")
        ' The reader is renamed rather than deleted, and the Finally block moves it back for later
        ' tests.
        IO.File.Move(Reader, Reader & ".off")
        Try
            Using New EditAnswers
                f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "sample.jww")))
            End Using
            Assert.That(PictEnt, [Is].Null)
        Finally
            IO.File.Move(Reader & ".off", Reader)
        End Try
    End Sub

    <Test>
    Public Sub DwgOpensThroughTheConverter()
        Dim dwg As String = IO.Path.Combine(IO.Path.GetTempPath, "Plate.dwg")
        IO.File.Copy(IO.Path.Combine(Data, "Plate.dxf"), dwg, True)
        ' The .dwg copy holds DXF text, and DwgConverter copies it to a .dxf. So the same five
        ' entities as Plate.dxf are expected.
        BridaLixStart.MainForm().SetFile(dwg)
        Assert.That(PictEnt.Select(Function(e) e.EntType), [Is].EqualTo({"LINE", "LINE", "ARC", "LINE", "CIRCLE"}))
    End Sub

    <Test>
    Public Sub NcDataOpensInTheChosenGeometry()
        Dim f = BridaLixStart.MainForm()
        Using New EditAnswers("=0")
            f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "Square.nc")))
        End Using
        ' Five points read from Square.nc; the third one sits at (20,10).
        Assert.That(PickPnt.Count, [Is].EqualTo(5))
        Assert.That(PickPnt(2).X, [Is].EqualTo(20).Within(0.001))
        Assert.That(PickPnt(2).Y, [Is].EqualTo(10).Within(0.001))
        Assert.That(MyPict.Visible)
    End Sub

    <Test>
    Public Sub XacOpensItsPoints()
        Dim f = BridaLixStart.MainForm()
        f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "Tri.xac")))
        Assert.That(PickPnt.Count, [Is].EqualTo(3))
        Assert.That(PickPnt(1).X, [Is].EqualTo(30).Within(0.001))
    End Sub

    <Test>
    Public Sub LayersLimitTheEntitySearch()
        OpenPlate()
        ' The command box hides its caret on focus (user32 HideCaret, absent under Mono).
        Call_(MyPict, "TextBox1_GotFocus", MyPict.TextBox1, EventArgs.Empty)
        ' Esc turns all layers off; then only the Holes layer is on.
        Press(Keys.Escape)
        ' Setting the EnhLayer property re-selects the console list, so exactly one item shows as
        ' selected.
        EnhLayer = New List(Of String)({"Holes"})
        Assert.That(MyConsole.ListBox1.SelectedItems.Count, [Is].EqualTo(1))
        ' A link search at (0,0) starts on the outline, which is not on the Holes layer. With only
        ' Holes on, it picks nothing.
        Press(Keys.L, 0, 0)
        Assert.That(PickPnt.Count, [Is].EqualTo(0))
        Press(Keys.M, 20, 20)
        Assert.That(PickPnt.Count, [Is].GreaterThan(0))
        ' From a snap point far from every circle the search still starts at the nearest one: its centre alone.
        OpenPlate()
        Press(Keys.M, 200000, 0)
        Assert.That(PickPnt.Select(Function(p) $"{p.X},{p.Y}"), [Is].EqualTo({"20,20"}))
    End Sub

    <Test>
    Public Sub ConnectedPathOriginUndoAndClose()
        OpenPlate()
        Press(Keys.L, 0, 0)
        ' (0,0) → (50,0) → (50,30) → arc → (30,50) → (0,50)
        Assert.That(PickPnt.Count, [Is].EqualTo(5))
        Assert.That(PickPnt(3).X, [Is].EqualTo(30).Within(0.001))
        Assert.That(PickPnt(3).Y, [Is].EqualTo(50).Within(0.001))
        Press(Keys.C)
        Assert.That(PickPnt.Count, [Is].EqualTo(6))
        Press(Keys.Back)
        ' Back removes only the point that C added, returning the count from 6 to 5.
        Assert.That(PickPnt.Count, [Is].EqualTo(5))
        ' A new origin at (50,0) moves the NC values, not the points.
        Press(Keys.O, 50, 0)
        Assert.That(GetOffSet()(0), [Is].EqualTo(50).Within(0.001))
        ' The first point's X is 0 and the origin is now 50, so its NC value is 0 − 50 = −50.
        Assert.That(ZahyouX(0), [Is].EqualTo(NumNC(-50)))
        ' The index search (Shift) takes the point nearest by distance (from HangPnt, the origin): 20000 before 100000.
        OpenPlate()
        Press(Keys.Space, 20000, 0)
        Press(Keys.Space, 100000, 0)
        ' Both picks lie on the X axis, at 20000 and 100000 from the origin (0,0), so the nearer
        ' one, 20000, is chosen.
        Press(Keys.ShiftKey)
        Assert.That(PickPnt(NcdIndex).X, [Is].EqualTo(20000))
    End Sub

    <Test>
    Public Sub PointListShowsOneLinePerBlock()
        OpenPlate()
        Press(Keys.L, 0, 0)
        Dim lines = PntList.RichTextBox1.Lines.Where(Function(l) l <> "").ToArray
        ' One non-blank list line per picked point: five points, five lines. The fourth line is
        ' the (30,50) point.
        Assert.That(lines.Length, [Is].EqualTo(5))
        Assert.That(lines(3), Does.Contain("X30.0").And.Contain("Y50.0"))
        PntList.SetIndex(2)
        Assert.That(PntList.GetIndex, [Is].EqualTo(2))
        ' SetIndex moves NcdIndex too, so the list row and the NC index stay in step.
        Assert.That(NcdIndex, [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub NumberPromptWheelStepsTheNumberAtTheCaret()
        ' One wheel turn up with the caret after 10 steps that number and keeps the rest of the formula.
        Dim v As New VolConsole
        v.Show()
        v.TextBox1.Text = "10-3"
        ' Caret at 2 sits right after "10". A delta of 120 is one notch up, so 10 becomes 11 and
        ' "-3" is left as is.
        v.TextBox1.SelectionStart = 2
        Call_(v, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        v.Close()
        Assert.That(v.TextBox1.Text, [Is].EqualTo("11-3"))
    End Sub

    <Test>
    Public Sub PathAndPointOutputThroughTheTemplates()
        OpenPlate()
        Press(Keys.L, 0, 0)
        Dim path As String
        Using New EditAnswers("=1", "1234")
            path = MenuConsole.PathData
        End Using
        Dim p = Split(path, vbCrLf)
        Assert.That(p(1), [Is].EqualTo("O1234"))
        Assert.That(p(2), [Is].EqualTo("G17 G90 G54"))
        Assert.That(p(3), [Is].EqualTo("G90 G01 X0 Y0"))
        ' The arc block is output as G03 to its end point (30,50) with radius 20.
        Assert.That(p(6), [Is].EqualTo("(03) G90 G03 X30.0 Y50.0 R20.0"))
        Assert.That(path, Does.EndWith("M30" & vbCrLf & "%" & vbCrLf))
        ' A break template whose first key pulls the next line in.
        Dim Contour As String = GetFullPath("Contour.dat", "\Files\Path\")
        Dim Template As String = IO.File.ReadAllText(Contour)
        ' Appends a delimiter section and a break template that starts with <NextLine1>, then puts
        ' the break marker at index 1 of ExtPathCode.
        IO.File.WriteAllText(Contour, Template.TrimEnd() & vbCrLf & "\\\\Section\\\\Delimiter" & vbCrLf & "<NextLine1> M01")
        ExtPathCode(1) = "(----SectionBreak----)"
        Try
            Using New EditAnswers("=1", "1234")
                path = MenuConsole.PathData
            End Using
        Finally
            ' The shipped Contour.dat is written back even if the output throws.
            IO.File.WriteAllText(Contour, Template)
        End Try
        ' With the break in place, blocks (01) and (02) share one line that ends in M01, and block
        ' (03) starts the next line.
        Assert.That(path, Does.Contain("(01) G90 G01 X50.0 Y0 (02) G90 G01 X50.0 Y30.0 M01" & vbCrLf & "(03)"))
        Dim pnt As String
        Using New EditAnswers("=1")
            pnt = MenuConsole.PointData
        End Using
        Assert.That(pnt, Does.Contain("G81 G99 Z-5.0 R2.0 F100"))
        ' Each drill point gets a line of its own under the G81 cycle, which G80 cancels before
        ' M30.
        Assert.That(pnt, Does.Contain(vbCrLf & "X50.0 Y30.0" & vbCrLf))
        Assert.That(pnt, Does.EndWith("G80" & vbCrLf & "M30" & vbCrLf & "%" & vbCrLf))
        ' The modal omission (ModalOmit ON) keeps a GOTO word and a G code past its table.
        Dim nc As String = Join({"G01 X1.", "GOTO1", "G01 X2.", "G00 G112"}, vbCrLf)
        RefModalOmit2nd(nc)
        ' G01 is still modal from the first line, so "G01 X2." shrinks to "X2." even with GOTO1 in
        ' between. G112 is kept.
        Assert.That(Split(nc, vbCrLf), [Is].EqualTo({"G01 X1.", "GOTO1", "X2.", "G00 G112"}))
    End Sub

    <Test>
    Public Sub ClipboardModePutsThePathOnTheClipboard()
        OpenPlate()
        Press(Keys.L, 0, 0)
        Dim mode = GetType(FormMenu).GetProperty("TgrOutPut", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' TgrOutPut is not public, so reflection sets it. The value 1 sends the output to the
        ' clipboard, and the Finally block puts it back to 0.
        mode.SetValue(MenuConsole, 1)
        Try
            Clipboard.Clear()
            Using New EditAnswers("=1", "77")
                Call_(MenuConsole, "Button8_MouseUp", MenuConsole.Button8, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            End Using
            ' The answer 77 shows up as O0077, padded to four digits, after a leading "%" line.
            Assert.That(Clipboard.GetText, Does.StartWith("%" & vbCrLf & "O0077" & vbCrLf))
        Finally
            mode.SetValue(MenuConsole, 0)
        End Try
    End Sub

    <Test>
    Public Sub SaveNcWritesTheFileAndOpensItInTheEditor()
        OpenPlate()
        Press(Keys.L, 0, 0)
        Dim dir As String = GetCnf("Directory", "")
        Config.SetValue("Directory", "Files")
        Dim log As String = IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.log")
        IO.File.Delete(log)
        ' The path holds the editor's option after the exe name. The log shows the option placed
        ' after the saved file name.
        Config.SetValue("EditerPath", IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.EXE -n"))
        Try
            Dim f As String = GetFullPath("Save.nc", "\Files\")
            IO.File.Delete(f)
            MenuConsole.SaveNCD("G00 X0 Y0", "Save")
            Assert.That(IO.File.ReadAllText(f), [Is].EqualTo("G00 X0 Y0"))
            ' The editor is not waited for.
            For i As Integer = 1 To 100
                If IO.File.Exists(log) Then Exit For
                Threading.Thread.Sleep(50)
            Next
            ' CadEditor logs its arguments joined by spaces plus a line feed: the file path, then
            ' -n.
            Assert.That(IO.File.ReadAllText(log), [Is].EqualTo(f & " -n" & vbLf))
        Finally
            Config.SetValue("Directory", dir)
        End Try
    End Sub

    <Test>
    Public Sub IncrementalFlagWritesTheIncKey()
        OpenPlate()
        Press(Keys.L, 0, 0)
        ' Index 2 is the block from (50,0) to (50,30). Made incremental, its X step is 50 − 50 = 0
        ' under G91.
        IncH(2) = True
        RefreshOutPut()
        ' (50,0) → (50,30) with H incremental: X moves by 0 under G91.
        Assert.That(GetKeiroNCD_Clm(2), Does.StartWith("G91").And.Contain("X0 "))
    End Sub

    <Test>
    Public Sub LastStateIsSavedAtCloseAndRestored()
        Dim f = OpenPlate()
        Press(Keys.L, 0, 0)
        ' The closing handler saves the current pick as the last state, before the points are
        ' cleared.
        Call_(MenuConsole, "FormMenu_Closing", MenuConsole, New ComponentModel.CancelEventArgs)
        PickPnt.Clear()
        ' Form1's restore button (enabled at the next start when LastXac.xac exists).
        Call_(f, "Button1_Click", f.Button1, EventArgs.Empty)
        ' The five points come back from the saved state; the last one is (0,50).
        Assert.That(PickPnt.Count, [Is].EqualTo(5))
        Assert.That(PickPnt(4).X, [Is].EqualTo(0).Within(0.001))
        Assert.That(PickPnt(4).Y, [Is].EqualTo(50).Within(0.001))
    End Sub

    <Test>
    Public Sub CadEditReloadsTheDrawingAndKeepsThePick()
        OpenPlate()
        Press(Keys.L, 0, 0)
        Dim cad As String = IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.exe")
        Dim log As String = IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.log")
        IO.File.Delete(log)
        Config.SetValue("CAD_Path", cad)
        ' The entities are dropped first, so the count of 5 afterwards shows that the drawing was
        ' read again after the CAD edit.
        PictEnt = Nothing
        Call_(MenuConsole, "Button5_Click", MenuConsole.Button5, EventArgs.Empty)
        ' CadEditor was started with the drawing path as its last argument.
        Assert.That(IO.File.ReadAllText(log), Does.EndWith("Plate.dxf" & vbLf))
        Assert.That(PictEnt.Count, [Is].EqualTo(5))
        ' The reload keeps the pick: all five points survive it.
        Assert.That(PickPnt.Count, [Is].EqualTo(5))
        Assert.That(MyPict.Visible)
    End Sub
End Class
