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
        e = PickU()
        Run(e.右InOutToolStripMenuItem1, "5", "5")                'R5 CW arcs in and out
        Assert.That(Pts, [Is].EqualTo("-5,-5 0,0 40,0 40,20 0,20 -5,25"))
        Assert.That({Code(1), Code(5)}, [Is].EqualTo({"2", "2"}))
        e = PickU(0)
        Dim AsPath As Boolean = PntList.TgrPath
        Run(e.バラ順ToolStripMenuItem1)                           'as points, spread: farthest first
        Assert.That(Pts, [Is].EqualTo("0,0 40,20 0,20 40,0"))
        PntList.TgrPath = AsPath
    End Sub

    <Test>
    Public Sub ScaleShiftMoveRotate()
        Dim e = PickU()
        Run(e.拡縮ToolStripMenuItem1, "200", "200", "0", "0", "OK")
        Assert.That(Pts, [Is].EqualTo("0,0 80,0 80,40 0,40"))
        Run(e.移動量ToolStripMenuItem, "10", "#5")                 'keypad 6 = right
        Assert.That(Pts, [Is].EqualTo("10,0 90,0 90,40 10,40"))
        Run(e.移動量ToolStripMenuItem, "2.5mm", "#5")              'the unit typed after the number is dropped
        Assert.That(Pts, [Is].EqualTo("12.5,0 92.5,0 92.5,40 12.5,40"))
        Run(e.現在位置定義ToolStripMenuItem, "50", "10")           'block 1 lands on X50 Y10
        Assert.That(Pts, [Is].EqualTo("-30,10 50,10 50,50 -30,50"))
        e = PickU()
        Run(e.旋回移動ToolStripMenuItem, "90", "0", "0", "OK")     'clockwise about X0 Y0
        Assert.That(Pts, [Is].EqualTo("0,0 0,-40 20,-40 20,0"))
        e = PickU()
        Run(e.ToolStripMenuItem6, "90", "2", "0", "0", "OK")      '回転複写 〇⇒, two copies
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 0,0 0,-40 20,-40 20,0 0,0 -40,0 -40,-20 0,-20"))
        e = PickU()
        Run(e.ToolStripMenuItem7, "90", "-1")                     '⇒〇 with no copies leaves the path
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20"))
        e = PickU()
        Run(e.相対旋回複写ToolStripMenuItem1, "0", "0", "90", "0") '90 about X0 Y0, then 0 ends
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 0,0 0,-40 20,-40 20,0"))
        e = PickU()
        Run(e.ToolStripMenuItem4, "100", "0", "50", "No")         'スライド複写 〇⇒: X100 in steps of 50
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 50,0 90,0 90,20 50,20 100,0 140,0 140,20 100,20"))
        e = PickU()
        Run(e.ToolStripMenuItem4, "30", "40", "25", "No")         'X30 Y40: the copy between lies on that line
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 15,20 55,20 55,40 15,40 30,40 70,40 70,60 30,60"))
        e = PickU()
        Run(e.ToolStripMenuItem5, "100", "0", "50", "No")         '⇒〇: the copies lead to the path
        Assert.That(Pts, [Is].EqualTo("-100,0 -60,0 -60,20 -100,20 -50,0 -10,0 -10,20 -50,20 0,0 40,0 40,20 0,20"))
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
        e = PickU()
        Run(e.現パスから右にオフセット複写ToolStripMenuItem, "5", "1", "No")   'one copy after the path
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 0,-5 40,-5 45,0 45,20 40,25 0,25"))
        e = PickU()
        Run(e.ToolStripMenuItem1, "5")                            'a fillet R5: its copy 5 outside is R10
        Run(e.現パスから右にオフセット複写ToolStripMenuItem, "5", "1", "No")
        Assert.That(Pts, [Is].EqualTo("0,0 35,0 40,5 40,20 0,20 0,-5 35,-5 45,5 45,20 40,25 0,25"))
        Assert.That(Split(PathCode(7), vbTab)(PathCodeSelect(7)), [Is].EqualTo("3,R10"))
        e = PickU()
        Run(e.現パスに右オフセット複写ToolStripMenuItem, "5", "1", "No")       'one copy before it, right side too
        Assert.That(Pts, [Is].EqualTo("0,-5 40,-5 45,0 45,20 40,25 0,25 0,0 40,0 40,20 0,20"))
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
        e = PickU(1)
        Run(e.ToolStripMenuItem3)                                 'block down (PageDown)
        Assert.That(Pts, [Is].EqualTo("0,0 40,20 40,0 0,20"))
        Assert.That(NcdIndex, [Is].EqualTo(2))
        e = PickU(3)
        Run(e.ToolStripMenuItem3)                                 'the last block goes to the front
        Assert.That(Pts, [Is].EqualTo("0,20 0,0 40,0 40,20"))
    End Sub

    <Test>
    Public Sub AbsIncPerBlock()
        Dim e = PickU()
        e.Button3.PerformClick()                                  'this block incremental
        Assert.That(IncH.Take(4), [Is].EqualTo({False, True, False, False}))
        Assert.That(PntList.RichTextBox1.Lines(1), Does.StartWith("G91"))
        e.Button3.PerformClick()                                  'again: the following blocks
        Assert.That(IncH.Take(4), [Is].EqualTo({False, True, True, True}))
        e = PickU(0)
        e.Button6.PerformClick()                                  '前ブロック from the first wraps to the last
        e.ComboBox1.SelectedIndex = 1                             'its other code alternative: rapid
        Assert.That({NcdIndex.ToString, Code(3)}, [Is].EqualTo({"3", "0"}))
    End Sub

    <Test>
    Public Sub ConsoleMenuSavesClipsAndClears()
        Dim e = PickU()
        Dim Dir As String = GetCnf("Directory", "")
        Dim Open As String = GetCnf("FileOpen", "ON")
        Config.SetValue("Directory", "Files")
        Config.SetValue("FileOpen", "OFF")
        Dim f As String = IO.Path.Combine(BridaLixStart.FilesDir, "EditSave.nc")
        IO.File.Delete(f)
        MenuConsole.Capt = "EditSave"                                 'the file is named after the caption
        Try
            Run(e.座標系ToolStripMenuItem, "=1")                       'XZ(G18)
            Run(e.保存ToolStripMenuItem, "=0")                         'そのまま出力
            Run(e.クリップボードにコピーToolStripMenuItem, "=0")
            Assert.That(Clipboard.GetText, Does.Contain(" X40.0 Z20.0"))
            Assert.That(IO.File.ReadAllText(f), [Is].EqualTo(Clipboard.GetText))
            Run(e.ストックしてクリアToolStripMenuItem, "=0")
            Assert.That({MenuConsole.StockData.Last, Pts()}, [Is].EqualTo({Clipboard.GetText, ""}))
            Run(e.UndoToolStripMenuItem1)
            Run(e.クリアToolStripMenuItem)
            Assert.That({Pts(), PntList.RichTextBox1.Text}, [Is].EqualTo({"", ""}))
        Finally
            Run(e.座標系ToolStripMenuItem, "=0")
            Config.SetValue("Directory", Dir)
            Config.SetValue("FileOpen", Open)
        End Try
    End Sub

    ''' <summary>Runs one of EditForm's own routines behind a menu entry, answering its dialogs.</summary>
    Private Shared Sub Act(e As EditForm, Name As String, ParamArray Answers() As String)
        Dim a As New EditAnswers(Answers)
        Call_(e, Name)
        a.Stop()
    End Sub

    <Test>
    Public Sub RunInsAndExtensions()
        Dim e = PickU(0)
        Run(e.ベクトル助走ToolStripMenuItem1, Nothing, "5")         'shown angle kept: along the path
        Assert.That(Pts, [Is].EqualTo("-5,0 0,0 40,0 40,20 0,20"))
        Assert.That(Code(1), [Is].EqualTo("1"))
        e = PickU(0)
        Run(e.CCW助走ToolStripMenuItem, "5", "5", Nothing)        'R5, clearance 5: a quarter arc
        Assert.That(Pts, [Is].EqualTo("-5,5 0,0 40,0 40,20 0,20"))
        Assert.That(Code(1), [Is].EqualTo("3"))
        e = PickU(1)
        Run(e.CW助走ToolStripMenuItem, "5", "5", Nothing)         'into X40 Y0, heading up
        Assert.That(Pts, [Is].EqualTo("0,0 45,-5 40,0 40,20 0,20"))
        Assert.That(Code(2), [Is].EqualTo("2"))
        e = PickU(3)
        Run(e.ベクトル延長ToolStripMenuItem1, Nothing, "5", "Yes")  'merged: the end point moves
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 -5,20"))
        e = PickU(3)
        Run(e.CW延長ToolStripMenuItem, "5", "5", Nothing)
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20 -5,25"))
        Assert.That(Code(4), [Is].EqualTo("2"))
    End Sub

    <Test>
    Public Sub ThresholdCutOffsAndLeftoverFills()
        ' しきい設定 sits behind the unlock check, so its routines are called as its menu does.
        Dim e = PickU()
        Act(e, "B_Up", "10", "0.5")
        Assert.That(Pts, [Is].EqualTo("40,9.5 40,10 40,20 0,20"))
        e = PickU()
        Act(e, "B_Down", "10", "0.5")
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,10 40,10.5"))
        e = PickU()
        Act(e, "B_Right", "20", "0.5")
        Assert.That(Pts, [Is].EqualTo("19.5,0 20,0 40,0 40,20 20,20 19.5,20"))
        e = PickU()
        Act(e, "B_Left", "20", "0.5")
        Assert.That(Pts, [Is].EqualTo("0,0 20,0 20.5,0 20.5,20 20,20 0,20"))
        ' A CW arc from X40 Y20 round X20 Y20 down to Y0 and back up to X0 Y20, wholly on the kept side.
        For Each c As String() In {({"B_Up", "-10"}), ({"B_Right", "-10"}), ({"B_Left", "50"})}
            e = PickU()
            PathCode(3) = "2,H-20,V0"
            Act(e, c(0), c(1), "0.5")
            Assert.That({Pts(), PathCode(3)}, [Is].EqualTo({"0,0 40,0 40,20 0,20", "2,H-20,V0"}), c(0))
        Next
        ' 旋削スライド: copies stepped by the pitch, cut off at the limit, furthest first.
        e = PickU()
        Run(e.上ToolStripMenuItem, "No", "No", "5", "0.5", "10")
        Assert.That(Pts, [Is].EqualTo("0,4.5 40,4.5 40,5 40,10 0,10 0,4.5 40,4.5 40,5 40,20 0,20"))
        e = PickU()
        Run(e.下ToolStripMenuItem, "No", "No", "15", "0.5", "10")
        Assert.That(Pts, [Is].EqualTo("0,15.5 0,10 40,10 40,15 40,15.5 0,15.5 0,0 40,0 40,15 40,15.5"))
        e = PickU()
        Run(e.右ToolStripMenuItem, "No", "No", "10", "0.5", "40")
        Assert.That(Pts, [Is].EqualTo("9.5,0 10,0 40,0 40,20 10,20 9.5,20"))
        ' Rapids out and a CW half circle R10 back: each layer's only cut is the arc.
        e = PickU()
        Call_(e, "SetRouteData", New List(Of Point2D) From {New Point2D With {.X = 0, .Y = 0}, New Point2D With {.X = 20, .Y = 0}, New Point2D With {.X = 0, .Y = 0}},
              New List(Of String) From {"0", "0", "2,R10"}, New List(Of String) From {"", "", ""})
        Run(e.右ToolStripMenuItem, "No", "Yes", "10", "0.5", "5")  'climbing out, layers 5 apart
        Assert.That(Pts, [Is].EqualTo("9.5,0 10,0 -10,0 9.5,0 10,0 15,0 10,-8.66 -5,0 9.5,0 10,0 20,0 10,-10 0,0"))
        e = PickU()
        Run(e.左ToolStripMenuItem, "No", "No", "30", "0.5", "40")
        Assert.That(Pts, [Is].EqualTo("30.5,0 0,0 30,0 30.5,0 30.5,20 30,20 0,20 0.5,20 30.5,20"))
    End Sub

    <Test>
    Public Sub SectionBreaksAndSplits()
        Const SB As String = "(----SectionBreak----)"
        Dim e = PickU(2)
        Run(e.区切りマーカーBToolStripMenuItem)                     'marks the block before
        Assert.That(ExtPathCode(1), [Is].EqualTo(SB))
        Run(e.直接編集ToolStripMenuItem, "M08")
        Run(e.SコードセットToolStripMenuItem, "1200")
        Run(e.FコードセットToolStripMenuItem, "300")
        Run(e.深さをセットToolStripMenuItem, "-3")
        Assert.That(ExtPathCode(2), [Is].EqualTo("M08 S1200 F300 <KeyDepth>-3.0"))
        Run(e.区切りマーカーBToolStripMenuItem)                     'a second click takes it off
        Assert.That(ExtPathCode(1), [Is].EqualTo(""))
        Run(e.オフセット定義ToolStripMenuItem1, "0", "0")           'X40 Y20 becomes the origin
        Assert.That(PntList.RichTextBox1.Lines(0), Does.Match("X-40\.0 +Y-20\.0"))
        e = PickU(1)
        Run(e.右OffOnサイクルToolStripMenuItem, "5", "5", "No")
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 45,-5 45,-5 40,0 40,20 0,20"))
        Assert.That({Code(2), Code(3), Code(4)}, [Is].EqualTo({"2", "0", "2"}))
        e = PickU(1)
        Run(e.左OffOnサイクルToolStripMenuItem, "5", "5", "Yes", "10")   'with a break 10 off
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 45,5 32.929,7.071 35,-5 40,0 40,20 0,20"))
        Assert.That(ExtPathCode(3), [Is].EqualTo(SB))
        e = PickU(2)
        Run(e.XacToolStripMenuItem, "=0")                         'Xac挿入: the right cycle again, from X40 Y20
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 45,15 45,15 40,20 0,20"))
        ' 区切りOnOff needs a block between two others (block 1 has no way in to read).
        e = PickU(2)
        Run(e.右区切りOnOffToolStripMenuItem, "5", "5")
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 45,-5 45,25 40,20 0,20"))
        Assert.That({Code(2), Code(4), ExtPathCode(2)}, [Is].EqualTo({"2", "2", SB}))
        e = PickU(2)
        Run(e.左区切りOnOffToolStripMenuItem, "5", "5")
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 45,5 45,15 40,20 0,20"))
        Assert.That(Code(2), [Is].EqualTo("3"))
        e = PickU(2)
        Run(e.削除ToolStripMenuItem)                              'diagonal X40 Y0 to X0 Y20
        NcdIndex = 2
        Run(e.タテヨコ分解ToolStripMenuItem1)
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 40,20 0,20"))
        Run(e.UndoToolStripMenuItem1)
        NcdIndex = 2
        Run(e.ヨコタテ分解ToolStripMenuItem1)
        Assert.That(Pts, [Is].EqualTo("0,0 40,0 0,0 0,20"))
    End Sub
End Class
