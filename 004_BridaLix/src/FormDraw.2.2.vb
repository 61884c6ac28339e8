' Menu handlers for the slide help text and for dot probing from above, below and the left. Each
' dot handler takes the bounding box of the entities linked to the picked points. It lays a guide
' line one unit outside that box and spaces dots along it at a user-given pitch. From each dot it
' casts a line across the box and keeps the nearest intersection with the entities. The points are
' sent to SetRouteData with every code set to "0" and path tracing switched off.
Option Explicit On
Option Strict On
Imports BridaLix.Common
Imports XY = BridaLix.Point2D
Imports BridaLix.ModuleOutPut

Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the slide explanation stored in the SetumeiSlide resource.
    ''' </summary>
    Private Sub スライド説明ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles スライド説明ToolStripMenuItem.Click
        MsgBox(My.Resources.SetumeiSlide)
    End Sub

    Private Sub ドット上ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドット上ToolStripMenuItem.Click

        ' Works on a copy of PickPnt; fewer than two picked points counts as no shape and shows a
        ' message.
        Dim PickList As List(Of XY) = CType(IIf(PickPnt Is Nothing, New List(Of XY), PickPnt.ToArray.ToList), List(Of XY))
        If PickList.Count <= 1 Then
            MsgBox("形状が定義されていません(T_T)") : Return
        End If
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Ptc As Double = Val(NumInput("隣接ピッチを指定してください", "1", 1))
        Ptc = Math.Abs(Ptc)

        If Ptc = 0 Then Return

        ' Bounding box of the picked entities; the guide and probe lines extend one unit past it
        ' so they clear the outline.
        Dim FrX As Double = GetMinX(EntList)
        Dim ToX As Double = GetMaxX(EntList)
        Dim FrY As Double = GetMinY(EntList)
        Dim ToY As Double = GetMaxY(EntList)

        Dim LineList As New List(Of EntDraw)
        ' Guide line one unit below the lowest Y, e.g. min Y 2 places it at Y = 1.
        Dim Ln As EntDraw = XY_Line(FrX, FrY - 1, ToX, FrY - 1)
        LineList.Add(Ln)
        Dim StX As XY = CreatePosXY(SnapPnt.X, FrY - 1)

        ' The snap X is projected onto the guide; if it falls outside, the nearer guide end is
        ' used instead.
        If Not CheckEntOn(Ln, StX) Then
            StX = CType(IIf(Ln.PosStart.Distance(StX) < Ln.PosEnd.Distance(StX), Ln.PosStart.Clone, Ln.PosEnd.Clone), XY)
        End If

        ' Dot positions along the guide, spaced Ptc apart from StX.
        Dim DotList As List(Of XY) = GetDotList(StX, LineList, Ptc)

        Dim AllList As New List(Of XY)
        For Each DotXY As XY In DotList
            Dim Ln1 As EntDraw = XY_Line(DotXY.X, DotXY.Y, DotXY.X, ToY + 1)
            ' Each probe runs from its dot to one unit past the far side of the box; a probe that
            ' hits nothing returns Nothing and adds no point.
            Dim InterList As List(Of XY) = EntCrossByList(Ln1, EntList, True)
            If InterList IsNot Nothing Then
                ' Sorting by distance to the dot makes element 0 the first surface the probe
                ' meets.
                RefDistSortXY(InterList, DotXY)
                AllList.Add(InterList(0))
            End If
        Next

        ' Turns off path tracing for the loaded points, so they are treated as separate dots.
        PntList.TgrPath = False

        ' One "0" code per point keeps the code list the same length as the point list.
        Dim StrList As New List(Of String)
        For MC As Integer = 0 To AllList.Count - 1
            StrList.Add("0")
        Next

        SetRouteData(AllList, StrList.ToList, Nothing)

    End Sub

    ''' <summary>
    ''' Mirror of the top probe: the guide lies one unit above the highest Y and the probes run
    ''' downward.
    ''' </summary>
    Private Sub ドット下ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドット下ToolStripMenuItem.Click
        Dim PickList As List(Of XY) = CType(IIf(PickPnt Is Nothing, New List(Of XY), PickPnt.ToArray.ToList), List(Of XY))
        If PickList.Count <= 1 Then
            MsgBox("形状が定義されていません(T_T)") : Return
        End If
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Ptc As Double = Val(NumInput("隣接ピッチを指定してください", "1", 1))
        Ptc = Math.Abs(Ptc)

        If Ptc = 0 Then Return

        Dim FrX As Double = GetMinX(EntList)
        Dim ToX As Double = GetMaxX(EntList)
        Dim FrY As Double = GetMinY(EntList)
        Dim ToY As Double = GetMaxY(EntList)

        Dim LineList As New List(Of EntDraw)
        Dim Ln As EntDraw = XY_Line(FrX, ToY + 1, ToX, ToY + 1)
        LineList.Add(Ln)
        Dim StX As XY = CreatePosXY(SnapPnt.X, ToY + 1)

        If Not CheckEntOn(Ln, StX) Then
            StX = CType(IIf(Ln.PosStart.Distance(StX) < Ln.PosEnd.Distance(StX), Ln.PosStart.Clone, Ln.PosEnd.Clone), XY)
        End If

        Dim DotList As List(Of XY) = GetDotList(StX, LineList, Ptc)
        Dim AllList As New List(Of XY)
        For Each DotXY As XY In DotList
            ' The probe ends one unit below the lowest Y, past the far side of the box.
            Dim Ln1 As EntDraw = XY_Line(DotXY.X, DotXY.Y, DotXY.X, FrY - 1)
            Dim InterList As List(Of XY) = EntCrossByList(Ln1, EntList, True)
            If InterList IsNot Nothing Then
                RefDistSortXY(InterList, DotXY)
                AllList.Add(InterList(0))
            End If
        Next

        PntList.TgrPath = False

        Dim StrList As New List(Of String)
        For MC As Integer = 0 To AllList.Count - 1
            StrList.Add("0")
        Next

        SetRouteData(AllList, StrList.ToList, Nothing)

    End Sub

    ''' <summary>
    ''' Side probe: the guide is a vertical line one unit left of the lowest X, started at the snap
    ''' Y, with probes running in +X.
    ''' </summary>
    Private Sub ドット右ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ドット右ToolStripMenuItem.Click
        Dim PickList As List(Of XY) = CType(IIf(PickPnt Is Nothing, New List(Of XY), PickPnt.ToArray.ToList), List(Of XY))
        If PickList.Count <= 1 Then
            MsgBox("形状が定義されていません(T_T)") : Return
        End If
        Dim EntList As List(Of EntDraw) = GetEntFromPickPnt()
        Dim Ptc As Double = Val(NumInput("隣接ピッチを指定してください", "1", 1))
        Ptc = Math.Abs(Ptc)

        If Ptc = 0 Then Return

        Dim FrX As Double = GetMinX(EntList)
        Dim ToX As Double = GetMaxX(EntList)
        Dim FrY As Double = GetMinY(EntList)
        Dim ToY As Double = GetMaxY(EntList)

        Dim LineList As New List(Of EntDraw)
        ' The guide runs from the top Y down to the bottom Y, so PosStart is the upper end when
        ' StX has to be clamped.
        Dim Ln As EntDraw = XY_Line(FrX - 1, ToY, FrX - 1, FrY)
        LineList.Add(Ln)
        Dim StX As XY = CreatePosXY(FrX - 1, SnapPnt.Y)

        If Not CheckEntOn(Ln, StX) Then
            StX = CType(IIf(Ln.PosStart.Distance(StX) < Ln.PosEnd.Distance(StX), Ln.PosStart.Clone, Ln.PosEnd.Clone), XY)
        End If

        Dim DotList As List(Of XY) = GetDotList(StX, LineList, Ptc)
        Dim AllList As New List(Of XY)
        For Each DotXY As XY In DotList
            ' Horizontal probe at the dot's Y out to one unit past the highest X.
            Dim Ln1 As EntDraw = XY_Line(DotXY.X, DotXY.Y, ToX + 1, DotXY.Y)

            Dim InterList As List(Of XY) = EntCrossByList(Ln1, EntList, True)
            If InterList IsNot Nothing Then
                RefDistSortXY(InterList, DotXY)
                AllList.Add(InterList(0))
            End If
        Next

        PntList.TgrPath = False
        Dim StrList As New List(Of String)

        For MC As Integer = 0 To AllList.Count - 1
            StrList.Add("0")
        Next

        SetRouteData(AllList, StrList.ToList, Nothing)

    End Sub

End Class
