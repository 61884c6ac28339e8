Imports BridaLix
Imports BridaLix.Common
Imports BridaLix.ModuleOutPut

''' <summary>
''' A tool's result placed in the drawing as the T key does it (FormDraw.ActToolUse): the tool list
''' offers the module, its lines are pasted at the snap point.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BridaLixToolTests
    Private Shared ReadOnly Dxf As String = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "data", "ushape.dxf")

    Private Shared Function PlaceModule(Text As String) As String
        Dim xad As String = IO.Path.Combine(BridaLixStart.FilesDir, "module.xad")
        IO.File.WriteAllText(xad, Text)
        BridaLixStart.MainForm().SetFile(IO.Path.GetFullPath(Dxf))
        SnapPnt = New Point2D With {.X = 40, .Y = 20}
        NcdIndex = 0
        PicTool = New List(Of String) From {xad}
        Dim a = ClickFirstRow()
        Call_(MyPict, "ActToolUse")
        a.Stop()
        Return String.Join(" ", PickPnt.Select(Function(p) $"{Math.Round(p.X, 3)},{Math.Round(p.Y, 3)}"))
    End Function

    ''' <summary>Picks the first row of the list that opens as a user does: the pointer onto the row, then a click.</summary>
    Private Shared Function ClickFirstRow() As Timer
        Dim t As New Timer With {.Interval = 100}, Moved As Boolean
        AddHandler t.Tick,
            Sub()
                Dim s = Application.OpenForms.OfType(Of FormSelect).FirstOrDefault(Function(x) x.Visible)
                If s Is Nothing Then Exit Sub
                Dim r As Drawing.Rectangle = s.ListBox1.GetItemRectangle(0)
                Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)
                If Not Moved Then Cursor.Position = s.ListBox1.PointToScreen(e.Location) : Moved = True : Exit Sub
                t.Stop()
                For Each m In {"OnMouseDown", "OnMouseUp", "OnMouseClick"} : Call_(s.ListBox1, m, e) : Next
            End Sub
        t.Start()
        Return t
    End Function

    <Test>
    Public Sub EllipseResultIsPlacedAtTheSnapPoint()
        Dim f As New 楕円.Form1
        f.Show()
        f.TextBox1.Text = "100"
        f.TextBox2.Text = "60"
        f.TextBox6.Text = "4"
        f.Button3.PerformClick()
        Assert.That(PlaceModule(String.Join(vbCrLf, Prompts.XacLines())), [Is].EqualTo("40,50 90,20 40,-10 -10,20 40,50"))
    End Sub

    <Test>
    Public Sub ToolListHoldsOnlyTheTools()
        Dim f = BridaLixStart.MainForm()
        Call_(f, "Standard_FormLoad") ' lists Files/Tools again, as at start
        f.Button7.PerformClick()
        Assert.That(f.ListBox1.Items.Cast(Of String).Select(Function(s) s.Trim), [Is].EquivalentTo({"part", "Uzu"}))
    End Sub

    <Test>
    Public Sub ListLeftWithoutAPickReturnsNoItem()
        ' The list opens under the pointer, which then moves away with no click.
        Cursor.Position = New Drawing.Point(700, 500)
        Dim t As New Timer With {.Interval = 500}
        AddHandler t.Tick, Sub() Cursor.Position = New Drawing.Point(5, 5)
        t.Start()
        Dim Picked As String = New FormSelect().ReturnSelect({"part", "Uzu"})
        t.Stop()
        Assert.That(Picked, [Is].EqualTo("Error"))
    End Sub

    <Test>
    Public Sub HeaderOnlyResultAddsNothing()
        Assert.That(PlaceModule("UZU 0～0"), [Is].EqualTo(""))
    End Sub
End Class
