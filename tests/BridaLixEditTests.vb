Imports BridaLix
Imports BridaLix.Common
Imports BridaLix.ModuleOutPut

''' <summary>
''' The edit console (EditForm) as a user runs it: open tests/data/ushape.dxf through Form1.SetFile,
''' pick the connected lines from (0,0) (path 0,0 40,0 40,20 0,20, counter-clockwise), select a
''' block and click a menu entry, answering its prompts.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BridaLixEditTests
    Private Shared ReadOnly Dxf As String = IO.Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "data", "ushape.dxf")

    ''' <summary>Opens the DXF, picks the path, selects block Index and returns the edit console.</summary>
    Private Function PickU(Optional Index As Integer = 1) As EditForm
        BridaLixStart.MainForm().SetFile(IO.Path.GetFullPath(Dxf))
        SnapPnt = New Point2D With {.X = 0, .Y = 0}
        MyPict.ActLineSearch()
        NcdIndex = Index
        Return CType(GetType(FormPntList).GetField("fEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(PntList), EditForm)
    End Function

    ''' <summary>Clicks a menu entry and answers its dialogs in order.</summary>
    Private Shared Sub Run(Item As ToolStripItem, ParamArray Answers() As String)
        Dim a As New EditAnswers(Answers)
        Item.PerformClick()
        a.Stop()
    End Sub

    ''' <summary>Move code of block i's chosen alternative: 1 line, 2 CW arc, 3 CCW arc.</summary>
    Private Shared Function Code(i As Integer) As String
        Return Split(Split(PathCode(i), vbTab)(PathCodeSelect(i)), ",")(0)
    End Function

    Private Shared Function Pts() As String
        Return String.Join(" ", PickPnt.Select(Function(p) $"{Math.Round(p.X, 3)},{Math.Round(p.Y, 3)}"))
    End Function

    <Test>
    Public Sub OrderAndLoopAndMirror()
        Dim e = PickU()
        Run(e.逆順ToolStripMenuItem1, "=0")
        Assert.That(Pts, [Is].EqualTo("0,20 40,20 40,0 0,0"))
        Run(e.ループ閉じToolStripMenuItem1)
        Assert.That(Pts, [Is].EqualTo("0,20 40,20 40,0 0,0 0,20"))
        e = PickU()
        Run(e.鏡像反転正順ToolStripMenuItem, "=1", "0")           '左右, about X0
        Assert.That(Pts, [Is].EqualTo("0,0 -40,0 -40,20 0,20"))
        e = PickU()
        Run(e.現データを複写正順ToolStripMenuItem, "=0", "0")      '上下, about Y0
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 0,0 40,0 40,-20 0,-20"))
    End Sub

    <Test>
    Public Sub ScaleShiftMoveRotate()
        Dim e = PickU()
        Run(e.拡縮ToolStripMenuItem1, "200", "200", "0", "0", "OK")
        Assert.That(Pts, [Is].EqualTo("0,0 80,0 80,40 0,40"))
        Run(e.移動量ToolStripMenuItem, "10", "#5")                 'keypad 6 = right
        Assert.That(Pts, [Is].EqualTo("10,0 90,0 90,40 10,40"))
        Run(e.現在位置定義ToolStripMenuItem, "50", "10")           'block 1 lands on X50 Y10
        Assert.That(Pts, [Is].EqualTo("-30,10 50,10 50,50 -30,50"))
        e = PickU()
        Run(e.旋回移動ToolStripMenuItem, "90", "0", "0", "OK")     'clockwise about X0 Y0
        Assert.That(Pts, [Is].EqualTo("0,0 0,-40 20,-40 20,0"))
        e = PickU()
        Run(e.ToolStripMenuItem6, "90", "2", "0", "0", "OK")      '回転複写 〇⇒, two copies
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 0,0 0,-40 20,-40 20,0 0,0 -40,0 -40,-20 0,-20"))
    End Sub

    <Test>
    Public Sub OffsetRightAndLeft()
        Dim e = PickU()
        Run(e.右lにオフセットToolStripMenuItem, "5")               'outside, corners rounded
        Assert.That(Pts, [Is].EqualTo("0,-5 40,-5 45,0 45,20 40,25 0,25"))
        Assert.That(Code(2), [Is].EqualTo("3"))
        e = PickU()
        Run(e.左にオフセット移動ToolStripMenuItem, "5")
        Assert.That(Pts, [Is].EqualTo("0,5 35,5 35,15 0,15"))
    End Sub

    <Test>
    Public Sub BlockFilletSplitMoveDelete()
        Dim e = PickU()
        Run(e.ToolStripMenuItem1, "5")                            'フィレット R5 at X40 Y0
        Assert.That(Pts, [Is].EqualTo("0,0 35,0 40,5 40,20 0,20"))
        Assert.That(Code(2), [Is].EqualTo("3"))
        e = PickU()
        Run(e.等分分割ToolStripMenuItem, "4")
        Assert.That(Pts, [Is].EqualTo("0,0 10,0 20,0 30,0 40,0 40,20 0,20"))
        e = PickU()
        Run(e.移動修正ToolStripMenuItem, "45", "5")
        Assert.That(Pts, [Is].EqualTo("0,0 45,5 40,20 0,20"))
        Run(e.削除ToolStripMenuItem)
        Assert.That(Pts, [Is].EqualTo("0,0 40,20 0,20"))
        Run(e.UndoToolStripMenuItem1)
        Assert.That(Pts, [Is].EqualTo("0,0 45,5 40,20 0,20"))
    End Sub

    <Test>
    Public Sub AbsIncPerBlock()
        Dim e = PickU()
        e.Button3.PerformClick()                                  'this block incremental
        Assert.That(IncH.Take(4), [Is].EqualTo({False, True, False, False}))
        Assert.That(PntList.RichTextBox1.Lines(1), Does.StartWith("G91"))
        e.Button3.PerformClick()                                  'again: the following blocks
        Assert.That(IncH.Take(4), [Is].EqualTo({False, True, True, True}))
    End Sub
End Class
