Imports BridaLix
Imports BridaLix.Common
Imports BridaLix.ModuleOutPut

''' <summary>
''' Custom output through the template editor (FormRepEdit, FormMenu's Button1) and Form1's
''' maintenance menu and vendor library templates (save, clip, export with the process picker).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BridaLixOutputTests
    Private Shared ReadOnly Data As String = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "data")

    Private Shared Function Click(target As Object, button As String) As Object
        Return Call_(target, button & "_Click", Nothing, EventArgs.Empty)
    End Function

    ''' <summary>Runs Script on the modal form of type T once it is open, then closes it.</summary>
    Private Class OnDialog(Of T As Form)
        Private WithEvents Tick As New Timer With {.Interval = 50}
        Private ReadOnly Script As Action(Of T)
        Public Failure As Exception

        Public Sub New(s As Action(Of T))
            Script = s
            Tick.Start()
        End Sub

        Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
            Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible)
            If f Is Nothing Then Exit Sub
            Tick.Stop()
            Try
                Script(f)
            Catch ex As Exception
                Failure = ex
            End Try
            f.Close()
        End Sub
    End Class

    <Test>
    Public Sub TemplateEditorOutputsSavesAndSwitchesGeometry()
        Dim f = BridaLixStart.MainForm()
        f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "Plate.dxf")))
        Press(Keys.L, 0, 0)
        Dim Contour As String = GetFullPath("Contour.dat", "\Files\Path\")
        Dim Template As String = IO.File.ReadAllText(Contour)
        Dim Nc As String = GetFullPath("Contour.nc", "\Files\")
        Dim log As String = IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.log")
        IO.File.Delete(Nc) : IO.File.Delete(log)
        Dim dir As String = GetCnf("Directory", "")
        Dim Code As String = GetCnf("SaveCode", "")
        Config.SetValue("Directory", "Files")
        Config.SetValue("SaveCode", "UTF-8")
        Config.SetValue("EditerPath", IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.exe"))
        Dim Clips As New List(Of String)
        Dim Saved As String = Nothing
        Dim s As New OnDialog(Of FormRepEdit)(
            Sub(r)
                ' Path mode (the first with templates): the clipboard output asks the template's <ONo>.
                r.ListBox1.SelectedIndex = 0
                Dim a As New EditAnswers("55")
                Click(r, "Button5")
                Clips.Add(Clipboard.GetText)
                ' The coordinate switch to XZ(G18), then the NC file (opened in the editor).
                r.ComboBox2.SelectedIndex = 1
                Click(r, "Button5")
                Clips.Add(Clipboard.GetText)
                Click(r, "Button4")
                ' Template edit: the key <パス始点> inserted at the caret before M30, saved over the file.
                r.ComboBox2.SelectedIndex = 0
                r.RichTextBox1.SelectionStart = r.RichTextBox1.Text.IndexOf("M30")
                r.ListBox2.SelectedItem = "<パス始点>"
                Call_(r, "ListBox2_MouseUp", r.ListBox2, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                a.Stop()
                a = New EditAnswers("Yes")
                Click(r, "Button11")
                a.Stop()
                Saved = IO.File.ReadAllText(Contour)
                ' Point mode with the drill template.
                Click(r, "Button3")
                r.ListBox1.SelectedIndex = 0
                Click(r, "Button5")
                Clips.Add(Clipboard.GetText)
            End Sub)
        Try
            Click(MenuConsole, "Button1")
        Finally
            IO.File.WriteAllText(Contour, Template)
            Config.SetValue("Directory", dir)
            Config.SetValue("SaveCode", Code)
        End Try
        If s.Failure IsNot Nothing Then Throw s.Failure
        Assert.That(Clips(0), [Is].EqualTo(Join({"%", "O0055", "G17 G90 G54", "G90 G01 X0 Y0", "(01) G90 G01 X50.0 Y0", "(02) G90 G01 X50.0 Y30.0",
            "(03) G90 G03 X30.0 Y50.0 R20.0", "(04) G90 G01 X0 Y50.0", "M30", "%", ""}, vbCrLf)))
        Assert.That(Clips(1), Does.Contain(vbCrLf & "G18 G90 G54" & vbCrLf).And.Contain("(03) G90 G03 X30.0 Z50.0 R20.0"))
        Assert.That(IO.File.ReadAllText(Nc), [Is].EqualTo(Clips(1)))
        Assert.That(IO.File.ReadAllBytes(Nc).Take(3), [Is].EqualTo({&HEF, &HBB, &HBF}), "saved in UTF-8 as set")
        Assert.That(IO.File.ReadAllText(log), Does.Contain("Contour.nc"))
        Assert.That(Saved, Does.Contain(vbCrLf & "<パス始点> M30" & vbCrLf).And.Not.Contain(vbCr & vbCr))
        Assert.That(Clips(2), Does.Contain("G81 G99 Z-5.0 R2.0 F100" & vbCrLf & "X0 Y0" & vbCrLf & "X50.0 Y0" & vbCrLf))
        ' Closing restores the coordinate system and shows the drawing again.
        Assert.That(Geom.Crt, [Is].EqualTo(0))
        Assert.That(MyPict.Visible)
    End Sub

    <Test>
    Public Sub SectionBreaksAndRepeatRenumbering()
        Dim f = BridaLixStart.MainForm()
        f.SetFile(IO.Path.GetFullPath(IO.Path.Combine(Data, "Plate.dxf")))
        Press(Keys.L, 0, 0)
        ExtPathCode(1) = "(----SectionBreak----)"
        Dim RepDir As String = IO.Path.Combine(BridaLixStart.FilesDir, "Path", "Repeat")
        IO.Directory.CreateDirectory(RepDir)
        For Each n In {"01_Rep.dat", "02_Pass.dat"}
            IO.File.WriteAllText(IO.Path.Combine(RepDir, n), Join({"%", "<Path>", "%", ""}, vbCrLf & "\" & vbCrLf))
        Next
        Dim Clips As New List(Of String)
        Dim Listed As String = Nothing
        Dim s As New OnDialog(Of FormRepEdit)(
            Sub(r)
                ' Path mode: the break box left empty gives the built-in break; then a break whose
                ' first key pulls the next line in.
                Click(r, "Button2")
                r.ListBox1.SelectedIndex = 0
                Dim a As New EditAnswers("55", "55")
                r.RichTextBox3.Text = ""
                Click(r, "Button5")
                Clips.Add(Clipboard.GetText)
                r.RichTextBox3.Text = "<NextLine1> M01"
                Click(r, "Button5")
                Clips.Add(Clipboard.GetText)
                a.Stop()
                ' Repeat mode: the first template renumbered 03 comes after the other.
                Click(r, "Button1")
                r.ListBox1.SelectedIndex = 0
                a = New EditAnswers("3")
                Call_(r, "TextBox2_MouseClick", r.TextBox2, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                a.Stop()
                Listed = String.Join(" ", r.ListBox1.Items.Cast(Of Object))
            End Sub)
        Try
            Click(MenuConsole, "Button1")
        Finally
            IO.Directory.Delete(RepDir, True)
        End Try
        If s.Failure IsNot Nothing Then Throw s.Failure
        Assert.That(Clips(0), Does.Contain("(01) G90 G01 X50.0 Y0" & vbCrLf & "G90 G00 Z#16" & vbCrLf & "(02)"))
        Assert.That(Clips(1), Does.Contain("(01) G90 G01 X50.0 Y0(02) G90 G01 X50.0 Y30.0 M01" & vbCrLf & "(03)"))
        Assert.That(Listed, [Is].EqualTo("Pass Rep"))
    End Sub

    <Test>
    Public Sub MaintenanceMenuEditsGeometryAndSettings()
        Dim f = BridaLixStart.MainForm()
        Dim GeomFile As String = GetFullPath("Geometry.dat", "\Files\")
        Dim GeomText As String = IO.File.ReadAllText(GeomFile)
        Dim Editor As String = GetCnf("EditorPath", "")
        Config.SetValue("EditorPath", "None")
        Try
            ' ジオメトリ: Geometry.dat opens in the editor (EditorPath None: its own program, none here) and
            ' is read again; it was edited before.
            IO.File.AppendAllText(GeomFile, "YZ(G19)/Y,Y,J,1,#5042/Z,Z,K,1,#5043/G00,G01,G02,G03/G19/true/mill/X,X,I,1,#5041" & vbCrLf)
            Click(f, "ジオメトリToolStripMenuItem")
            Assert.That(Geom.GetDimNameArray, Does.Contain("YZ(G19)"))
            ' 設定: the settings grid, a value changed and saved.
            Dim s As New OnDialog(Of FormConfig)(
                Sub(c)
                    Dim row = c.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(x) CStr(x.Cells(0).Value) = "SaveExt")
                    row.Cells(1).Value = "tap"
                    c.Button1.PerformClick()
                End Sub)
            Click(f, "設定ToolStripMenuItem")
            If s.Failure IsNot Nothing Then Throw s.Failure
            Assert.That(GetCnf("SaveExt", ""), [Is].EqualTo("tap"))
            Assert.That(IO.File.ReadAllText(IO.Path.Combine(BridaLixStart.FilesDir, "Config.ini")), Does.Contain("SaveExt=tap"))
            ' 主要項目セット: extension, omissions, file name, EOL and code asked in turn.
            Dim a As New EditAnswers("nc", "Yes", "No", "No", "=1", "=0")
            Click(f, "主要項目セットToolStripMenuItem")
            a.Stop()
            Assert.That({GetCnf("SaveExt", ""), GetCnf("ModalOmit", ""), GetCnf("EOL", "")}, [Is].EqualTo({"nc", "ON", "Lf"}))
            ' 親フォルダ展開 (no file manager here) and 実行パス表示 (a message with the exe path).
            Click(f, "親フォルダ展開ToolStripMenuItem")
            a = New EditAnswers("OK")
            Click(f, "実行パス表示ToolStripMenuItem")
            a.Stop()
            Assert.That(a.Asked.Single, Does.EndWith(":実行パス"))
        Finally
            IO.File.WriteAllText(GeomFile, GeomText)
            Geom.FilePath = GeomFile
            Config.SetValue("SaveExt", "nc") : Config.SetValue("ModalOmit", "OFF") : Config.SetValue("EOL", "CrLf")
            Config.SetValue("EditorPath", Editor)
            Config.DataSaveing()
        End Try
    End Sub

    ''' <summary>Clicks the first row of Form1's list, as the user picks a vendor template.</summary>
    Private Shared Sub PickFirstTemplate(f As Form1)
        Dim r As Drawing.Rectangle = f.ListBox1.GetItemRectangle(0)
        Call_(f, "ListBox1_MouseClick", f.ListBox1, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0))
    End Sub

    <Test>
    Public Sub VendorTemplateSavedAndClipped()
        Dim f = BridaLixStart.MainForm()
        Dim Asm As String = IO.File.ReadAllText(IO.Path.Combine(BridaLixStart.FilesDir, "Library", "01_Drill.Asm"))
        Dim Nc As String = GetFullPath("Drill.nc", "\Files\")
        Dim log As String = IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.log")
        IO.File.Delete(Nc) : IO.File.Delete(log)
        Dim dir As String = GetCnf("Directory", "")
        Dim Editor As String = GetCnf("EditorPath", "")
        Config.SetValue("Directory", "Files")
        Config.SetValue("EditorPath", IO.Path.Combine(BridaLixStart.FilesDir, "CadEditor", "CadEditor.exe"))
        Dim a As New EditAnswers
        Try
            ' 保存: the template goes through the editor (the temp file) into <caption>.nc.
            Click(f, "Button5")
            Assert.That(f.ListBox1.Items(0).ToString, [Is].EqualTo("   Drill"))
            PickFirstTemplate(f)
            Assert.That(IO.File.ReadAllText(Nc), [Is].EqualTo(Asm))
            ' クリップ: the same text on the clipboard.
            Clipboard.SetText("-")
            Click(f, "Button2")
            PickFirstTemplate(f)
            Assert.That(Clipboard.GetText, [Is].EqualTo(Asm))
        Finally
            a.Stop()
            IO.File.Delete(Nc)
            Config.SetValue("Directory", dir)
            Config.SetValue("EditorPath", Editor)
        End Try
        Assert.That(IO.File.ReadAllText(log), Does.Contain("Tmp.txt -Y=1"))
        Assert.That(IO.File.Exists(GetFullPath("Tmp.txt", "\Files\")), [Is].False)
        Assert.That(a.Asked, [Is].EqualTo({"MomentMsg:Information", "MomentMsg:Information"}))
    End Sub

    <Test>
    Public Sub ExportPickerAndItsMenu()
        Dim f = BridaLixStart.MainForm()
        Dim Exclude As String = GetCnf("ExcludeProcess", "")
        Dim LastSend As String = GetCnf("LastSend", "")
        Config.SetValue("ExcludeProcess", "bash")
        Dim a As New EditAnswers
        Try
            ' 出力: the picker opens at Form1's right edge. Mono tells of no process with a main window.
            Click(f, "Button11")
            Dim Picker = Application.OpenForms.OfType(Of FormSelect).Single(Function(x) x.Text = "実行中プロセス")
            Assert.That(Picker.Left, [Is].EqualTo(f.Left + f.Width))
            Assert.That(Picker.ListBox1.Items, [Is].EqualTo({"表示可能なプロセスがありません"}))
            ' 除外 with no process chosen leaves the list alone; すべて表示 clears it.
            Click(f, "除外ToolStripMenuItem")
            Assert.That(GetCnf("ExcludeProcess", ""), [Is].EqualTo("bash"))
            Click(f, "すべて表示ToolStripMenuItem")
            Assert.That(GetCnf("ExcludeProcess", "-"), [Is].EqualTo(""))
            ' A template without a target application only asks for one.
            Clipboard.SetText("-")
            PickFirstTemplate(f)
            Assert.That(a.Asked.Single, Does.StartWith("MessageBox"))
            Assert.That(Clipboard.GetText, [Is].EqualTo("-"))
            Assert.That(GetCnf("LastSend", ""), [Is].EqualTo(LastSend))
            ' Another mode closes the picker.
            Click(f, "Button2")
            Assert.That(Picker.IsDisposed)
        Finally
            a.Stop()
            Click(f, "Button2")
            Config.SetValue("ExcludeProcess", Exclude)
        End Try
    End Sub
End Class
