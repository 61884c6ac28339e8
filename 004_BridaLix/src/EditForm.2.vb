' Generates several offset copies of the current tool path and splices them in front of it as one
' continuous path. The path text from GetXac is parsed into segment entities, and each copy
' offsets every segment by a multiple of the pitch. Neighbouring offset segments are trimmed at
' their intersection, or joined by an arc where they do not meet, and the result is kept as
' tab-separated lines. The copies are then inserted at index 0 of the six parallel lists PickPnt,
' PathCode, PathCodeSelect, IncH, IncV and ExtPathCode, which must stay equal in length. Each
' transition between copies is either marked as a section break or bridged by two inserted
' approach arcs with an optional stepped depth, and the output and point list are refreshed.
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D

Partial Public Class EditForm
    Inherits Form

    ''' <summary>
    ''' VarPitch is the offset between neighbouring copies, and its sign also picks the direction
    ''' code of the joining arcs; VarKaisu is the number of copies placed before the existing path.
    ''' </summary>
    Private Sub ActInvOffSetCopy(ByVal VarPitch As Double, ByVal VarKaisu As Integer)
        Dim VarArcR As Double = 0
        If MsgBox("R-アプローチを追加しますか？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "アプローチ確認") = MsgBoxResult.Yes Then
            ' Answering No leaves the radius at 0, which later makes the copies end in section
            ' breaks instead of approach arcs; the offered default is twice the absolute pitch.
            VarArcR = Abs(Val(NumInput("アプローチ半径をセットしてください", NumNC(Abs(VarPitch * 2)), 1)))
        End If
        Dim VarPickPnt As New List(Of Point2D)
        Dim VarPathCode As New List(Of String)
        Dim VarSelect As New List(Of Integer)
        ' When this is True the path is handled as closed, so each copy's start and end are
        ' trimmed against each other rather than left open.
        Dim ActShortcutArcFlag As Boolean = PickPnt.Item(PickPnt.Count - 1).OnCheck(PickPnt.Item(0))
        For I As Integer = 0 To PickPnt.Count - 1 '一時保存
            VarPickPnt.Add(PickPnt.Item(I))
            VarPathCode.Add(PathCode.Item(I))
            VarSelect.Add(PathCodeSelect.Item(I))
        Next
        ' Each line of pt holds X, Y and the path code separated by tabs; lines Act-1 and Act form
        ' one segment, so ItemList.Item(k) is the segment ending at pt(k+1).
        Dim pt() As String = Split(GetXac, vbCrLf)
        Dim ItemList As New List(Of EntDraw)
        For Act As Integer = 1 To UBound(pt)
            Dim VarList() As String = Split(pt(Act - 1), vbTab)
            Dim P1 As Point2D = CreatePosXY(Val(VarList(0)), Val(VarList(1)))
            Dim VarList2() As String = Split(pt(Act), vbTab)
            Dim P2 As Point2D = CreatePosXY(Val(VarList2(0)), Val(VarList2(1)))
            ' The segment type comes from the code column of its end line.
            ItemList.Add(CreateEnt(P1, P2, VarList2(2)))
        Next
        Dim XacList As New List(Of List(Of String))
        For P As Integer = 0 To VarKaisu - 1
            ' The outermost copy comes first. Example: VarKaisu 3 and pitch -0.5 give
            ' offsets -1.5, -1.0, -0.5. Offset 0 is the existing path, which stays after the
            ' inserted copies.
            Dim Pitch As Double = (VarKaisu - P) * VarPitch
            Dim VarXac As New List(Of String)
            ' First line of the copy: its start point, always written with code 0.
            If ActShortcutArcFlag = True Then
                Dim ItemL As EntDraw = GetEntOffSet(ItemList.Item(ItemList.Count - 1), Pitch, PickPnt.Item(PickPnt.Count - 2)) 'オフセット処理
                Dim ItemF As EntDraw = GetEntOffSet(ItemList.Item(0), Pitch, PickPnt.Item(0))
                Dim sp As List(Of Point2D) = EntCrossByEnt(ItemL, ItemF, False) 'オフセット部分トリム
                ' If the offset last and first segments do not cross, the start is taken from the
                ' offset first segment itself: its start, or its end when the first path code is
                ' 2.
                If sp.Count = 0 Then '平行線の場合
                    If Get1stPathCode(pt(1)) <> 2 Then
                        VarXac.Add(ItemF.PosStart.X & "a" & vbTab & ItemF.PosStart.Y & "a" & vbTab & "0")
                    Else
                        VarXac.Add(ItemF.PosEnd.X & "a" & vbTab & ItemF.PosEnd.Y & "a" & vbTab & "0")
                    End If
                Else
                    VarXac.Add(GetGeomXac(sp.Item(0).X, sp.Item(0).Y) & "0")
                End If
            Else
                Dim ItemF As EntDraw = GetEntOffSet(ItemList.Item(0), Pitch, PickPnt.Item(0)) 'オフセット処理
                GetEntOffSet(ItemList.Item(0), -Pitch, PickPnt.Item(0))
                If Get1stPathCode(pt(1)) <> 2 Then
                    VarXac.Add(GetGeomXac(ItemF.PosStart.X, ItemF.PosStart.Y) & "0")
                Else
                    VarXac.Add(GetGeomXac(ItemF.PosEnd.X, ItemF.PosEnd.Y) & "0")
                End If
            End If
            ' Each inner vertex joins segment Act-1 and segment Act, and both are offset before
            ' being trimmed against each other.
            For Act As Integer = 1 To UBound(pt) - 1
                Dim PathPos As Point2D = GetXacXY(pt(Act))
                Dim DataStr As String = Split(Split(pt(Act), vbTab)(2), "/")(0)
                Dim DataList As String() = Split(DataStr, ",")
                Dim ItemL As EntDraw = GetEntOffSet(ItemList.Item(Act - 1), Pitch, GetXacXY(pt(Act - 1))) 'オフセット処理
                Dim ItemF As EntDraw = GetEntOffSet(ItemList.Item(Act), Pitch, GetXacXY(pt(Act)))
                ' The last point already written is the reference for H and V values below.
                Dim PrevXY As Point2D = GetXacXY(VarXac.Item(VarXac.Count - 1))
                Dim sp As List(Of Point2D) = EntCrossByEnt(ItemL, ItemF, False) 'オフセット部分トリム
                ' Arcs can give several intersections; the one nearest the original vertex is
                ' kept, and with <= a later, equally near point wins.
                If sp.Count > 0 Then
                    Dim PrevPathLine As Point2D = sp.Item(0)
                    Dim min As Double = PrevPathLine.Distance(PathPos)
                    For Each VarPos As Point2D In sp
                        Dim L As Double = VarPos.Distance(PathPos)
                        If L <= min Then
                            min = L
                            PrevPathLine = VarPos
                        End If
                    Next
                    Dim VarGeom As String = GetGeomXac(PrevPathLine.X, PrevPathLine.Y)
                    ' Codes 0 and 1 keep their text unchanged. An R form is rebuilt with the
                    ' offset segment's radius. Otherwise H and V are the offset segment's Pos(0)
                    ' relative to PrevXY; for example, Pos(0) (5,2) with PrevXY (3,2) gives H2,V0.
                    If DataList(0) = "0" Or DataList(0) = "1" Then
                        VarGeom &= DataStr
                    ElseIf DataList(1).Substring(0, 1) = "R" Then
                        VarGeom &= DataList(0) & ("," & "R" & ItemL.Radius)
                    Else
                        Dim VarX As Double = ItemL.Pos(0).X - PrevXY.X, VarY As Double = ItemL.Pos(0).Y - PrevXY.Y
                        VarGeom &= DataList(0) & ("," & "H" & VarX & "," & "V" & VarY)
                    End If
                    VarXac.Add(VarGeom)
                Else
                    Dim PrevPathLine As String = GetGeomXac(ItemL.PosEnd.X, ItemL.PosEnd.Y)
                    If DataList(0) = "2" Then
                        PrevPathLine = GetGeomXac(ItemL.PosStart.X, ItemL.PosStart.Y)
                    End If
                    If DataList(0) = "0" Or DataList(0) = "1" Then
                        PrevPathLine &= DataStr
                    ElseIf DataList(1).Substring(0, 1) = "R" Then
                        PrevPathLine &= DataList(0) & ("," & "R" & ItemL.Radius)
                    Else
                        Dim VarX As Double = ItemL.Pos(0).X - PrevXY.X, VarY As Double = ItemL.Pos(0).Y - PrevXY.Y
                        PrevPathLine &= DataList(0) & ("," & "H" & VarX & "," & "V" & VarY)
                    End If
                    VarXac.Add(PrevPathLine)

                    'GetXac
                    PrevPathLine = GetGeomXac(ItemF.PosStart.X, ItemF.PosStart.Y)
                    If Get1stPathCode(pt(Act + 1)) = 2 Then
                        PrevPathLine = GetGeomXac(ItemF.PosEnd.X, ItemF.PosEnd.Y)
                    End If
                    DataStr = Split(Split(pt(Act + 1), vbTab)(2), "/")(0)
                    PrevPathLine &= IIf(Pitch > 0, "2,R", "3,R") & Abs(Pitch)
                    VarXac.Add(PrevPathLine)
                End If
            Next
            ' The closing segment runs from pt(MaxAct-1) to pt(MaxAct).
            Dim MaxAct As Integer = UBound(pt)
            If ActShortcutArcFlag = True Then
                Dim PathPos As Point2D = GetXacXY(VarXac.Item(VarXac.Count - 1))
                Dim ItemL As EntDraw = GetEntOffSet(ItemList.Item(MaxAct - 1), Pitch, GetXacXY(pt(MaxAct - 1))) 'オフセット処理
                Dim ItemF As EntDraw = GetEntOffSet(ItemList.Item(0), Pitch, GetXacXY(pt(0)))
                Dim sp As List(Of Point2D) = EntCrossByEnt(ItemL, ItemF, False) 'オフセット部分トリム
                ' On a closed path the nearest intersection is measured against the original start
                ' point pt(0).
                Dim PrevPoint As Point2D = GetXacXY(pt(0))
                If sp.Count > 0 Then
                    Dim PrevPathLine As Point2D = sp.Item(0)
                    Dim min As Double = PrevPathLine.Distance(PrevPoint)
                    For Each VarPos As Point2D In sp
                        Dim L As Double = VarPos.Distance(PrevPoint)
                        If L <= min Then
                            min = L
                            PrevPathLine = VarPos
                        End If
                    Next
                    Dim VarGeom As String = GetGeomXac(PrevPathLine.X, PrevPathLine.Y)
                    ' Only arc codes 2 and 3 get an R or H/V part appended.
                    Dim DG As Integer = Get1stPathCode(pt(MaxAct))
                    VarGeom &= DG
                    If DG = 2 Or DG = 3 Then
                        If Split(Split(Split(pt(MaxAct), vbTab)(2), "/")(0), ",")(1).Substring(0, 1) = "R" Then
                            VarGeom &= ("," & "R" & ItemL.Radius)
                        Else
                            Dim VarX As Double = ItemL.Pos(0).X - GetXacXY(VarXac.Item(VarXac.Count - 1)).X, VarY As Double = ItemL.Pos(0).Y - GetXacXY(VarXac.Item(VarXac.Count - 1)).Y
                            VarGeom &= ("," & "H" & VarX & "," & "V" & VarY)
                        End If
                    End If
                    VarXac.Add(VarGeom)
                Else
                    Dim PrevPathLine As String = GetGeomXac(ItemL.PosEnd.X, ItemL.PosEnd.Y)
                    Dim VarList() As String = Split(Split(Split(pt(MaxAct), vbTab)(2), "/")(0), ",")
                    If VarList(0) = "2" Then
                        PrevPathLine = GetGeomXac(ItemL.PosStart.X, ItemL.PosStart.Y)
                    End If
                    If VarList(0) = "0" Or VarList(0) = "1" Then
                        PrevPathLine &= VarList(0)
                    ElseIf VarList(1).Substring(0, 1) = "R" Then
                        PrevPathLine &= VarList(0) & ("," & "R" & ItemL.Radius)
                    Else
                        Dim VarX As Double = ItemL.Pos(0).X - PathPos.X, VarY As Double = ItemL.Pos(0).Y - PathPos.Y
                        PrevPathLine &= VarList(0) & ("," & "H" & VarX & "," & "V" & VarY)
                    End If
                    VarXac.Add(PrevPathLine)

                    'GetXac
                    Dim OrgPos As Point2D = GetXacXY(VarXac.Item(0))
                    PrevPathLine = GetGeomXac(OrgPos.X, OrgPos.Y)
                    PrevPathLine &= IIf(Pitch > 0, "2,R", "3,R") & Abs(Pitch)
                    VarXac.Add(PrevPathLine)
                End If
            Else
                Dim PathPos As Point2D = GetXacXY(VarXac.Item(VarXac.Count - 1))
                Dim ItemL As EntDraw = GetEntOffSet(ItemList.Item(MaxAct - 1), Pitch, GetXacXY(pt(MaxAct - 1))) 'オフセット処理
                Dim PrevPathLine As String = GetGeomXac(ItemL.PosEnd.X, ItemL.PosEnd.Y)
                Dim DataList As String() = Split(Split(Split(pt(MaxAct), vbTab)(2), "/")(0), ",")
                If DataList(0) = "2" Then
                    PrevPathLine = GetGeomXac(ItemL.PosStart.X, ItemL.PosStart.Y)
                End If
                If DataList(0) = "0" Or DataList(0) = "1" Then
                    PrevPathLine &= DataList(0)
                ElseIf DataList(1).Substring(0, 1) = "R" Then
                    PrevPathLine &= DataList(0) & ("," & "R" & ItemL.Radius)
                Else
                    Dim VarX As Double = ItemL.Pos(0).X - PathPos.X, VarY As Double = ItemL.Pos(0).Y - PathPos.Y
                    PrevPathLine &= DataList(0) & ("," & "H" & VarX & "," & "V" & VarY)
                End If
                VarXac.Add(PrevPathLine)
            End If
            XacList.Add(VarXac) 'パス保存
        Next
        SetOld()
        'ここからパス作成
        Dim TPickPnt As New List(Of Point2D)
        Dim TPathCode As New List(Of String)
        Dim TSelect As New List(Of Integer)
        Dim TIncHList As New List(Of Boolean)
        Dim TIncvList As New List(Of Boolean)
        Dim TextExtPathCodeList As New List(Of String)
        Dim TLastPoint As New List(Of Integer)
        For Each VarListXac As List(Of String) In XacList
            For v As Integer = 0 To VarListXac.Count - 1
                Dim ListVar() As String = Split(VarListXac.Item(v), vbTab)
                ' GetOffSetXY is added back to X and Y, which places the copies in the same frame
                ' as PickPnt.
                TPickPnt.Add(CreatePosXY(Val(ListVar(0)) + GetOffSetXY.X, Val(ListVar(1)) + GetOffSetXY.Y))
                TPathCode.Add(ListVar(2))
                ' A copy's first line coded "0" becomes "1", a tab and "0", so a start code does
                ' not appear inside the combined path.
                If v = 0 And ListVar(2) = "0" Then
                    TPathCode(TPathCode.Count - 1) = "1" & vbTab & "0"
                End If
                TSelect.Add(0)
                TIncHList.Add(False)
                TIncvList.Add(False)
                TextExtPathCodeList.Add("")
            Next
            ' Without approach arcs, the last point of every copy carries a section-break marker
            ' in ExtPathCode.
            If VarArcR = 0 Then
                TextExtPathCodeList.Item(TextExtPathCodeList.Count - 1) = "(----SectionBreak----)"
            End If
            ' Each copy's last index inside the inserted block is recorded, and the approach step
            ' uses these indexes.
            TLastPoint.Add(TextExtPathCodeList.Count - 1)
        Next
        ' Only the very first point of the combined path keeps code "0"; the old path's first
        ' point is demoted the same way.
        TPathCode.Item(0) = "0"
        If PathCode(0) = "0" Then
            PathCode.Item(0) = "1" & vbTab & "0"
        End If
        ' All six lists receive the same number of entries at index 0, so their indexes stay
        ' aligned, and the copies come before the existing path.
        PickPnt.InsertRange(0, TPickPnt) '戻す
        PathCode.InsertRange(0, TPathCode)
        PathCodeSelect.InsertRange(0, TSelect)
        IncH.InsertRange(0, TIncHList)
        IncV.InsertRange(0, TIncvList)
        ExtPathCode.InsertRange(0, TextExtPathCodeList)
        If VarArcR <> 0 Then
            Dim StartZ As Double = 0, EndZ As Double = 0, IncZ As Double = 0
            If MsgBox("深さ(" & Geom.KeyDepth & ")方向セットしますか？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, "深さセット確認") = MsgBoxResult.Yes Then
                StartZ = Val(NumInput("深さ(" & Geom.KeyDepth & ")初期値を設定してください", "0", 1))
                ' The depth change is split evenly over VarKaisu transitions. For example, start
                ' 0, target -3 and VarKaisu 3 give IncZ -1, so the transitions get -1, -2 and -3
                ' while the first point gets 0.
                IncZ = (Val(NumInput("深さ(" & Geom.KeyDepth & ")の目標値を設定してください", "0", 1)) - StartZ) / VarKaisu
                EndZ = StartZ + IncZ
            End If
            Dim Act As Integer = 1
            For Each Rec As Integer In TLastPoint
                ' Each pass inserts two points, so Act grows by 2, and NoCH is the index just
                ' after the copy's last point once earlier insertions are counted. For the second
                ' copy, Act is 3: Rec plus 2 earlier points plus 1.
                Dim NoCH As Integer = Rec + Act
                ' Both branches give 2*VarArcR minus Abs(VarPitch); radius 1 with pitch -0.5 gives
                ' 1.5, so the first arc has radius 0.75.
                Dim Pitch As Double = 2 * VarArcR + VarPitch
                If VarPitch > 0 Then
                    Pitch = 2 * VarArcR - VarPitch
                End If
                Dim VarG82R As Double = Pitch / 2
                Dim VarMoveAng As Double = PI
                ' At angle PI the sideways move is 0 and the lift is 2*VarG82R, so the point moves
                ' across by the arc's diameter in the frame rotated to the previous point's exit
                ' angle.
                Dim VarMoveSide As Double = Sin(VarMoveAng) * VarG82R
                Dim VarMoveUp As Double = VarG82R - Cos(VarMoveAng) * VarG82R
                Dim VarAng As Double = GetExAng(NoCH - 1)
                Dim VarDir As String = "2,R"
                ' A positive pitch flips both the arc direction and the side of the lift.
                If VarPitch > 0 Then
                    VarDir = "3,R"
                End If
                If VarPitch > 0 Then
                    VarMoveUp *= -1
                End If
                Dim VarShiftX As Double = SpinX(VarMoveSide, -VarMoveUp, VarAng)
                Dim VarShiftY As Double = SpinY(VarMoveSide, -VarMoveUp, VarAng)
                Dim VarP1 As Point2D = PickPnt.Item(NoCH - 1)
                Dim VarP2 As Point2D = VarP1.ShiftPnt(VarShiftX, VarShiftY)
                ' The first approach arc follows the copy's last point, with radius VarG82R.
                PickPnt.Insert(NoCH, VarP2)
                PathCode.Insert(NoCH, VarDir & NumNC(VarG82R))
                PathCodeSelect.Insert(NoCH, 0)
                IncH.Insert(NoCH, False)
                IncV.Insert(NoCH, False)
                ExtPathCode.Insert(NoCH, "")

                Act += 1
                NoCH = Rec + Act
                ' The second arc spans 2*VarArcR, measured back from the next copy's first point
                ' along its entry angle.
                VarMoveSide = Sin(VarMoveAng) * VarArcR
                VarMoveUp = VarArcR - Cos(VarMoveAng) * VarArcR
                If VarPitch > 0 Then
                    VarMoveUp *= -1
                End If
                VarAng = GetInAng(NoCH)
                VarShiftX = SpinX(-VarMoveSide, -VarMoveUp, VarAng)
                VarShiftY = SpinY(-VarMoveSide, -VarMoveUp, VarAng)
                VarP1 = PickPnt.Item(NoCH)
                VarP2 = VarP1.ShiftPnt(VarShiftX, VarShiftY)
                ' The point goes in at NoCH, ahead of the next copy's first point, but the arc
                ' code and other entries go in at NoCH+1. The new point therefore takes over the
                ' code at NoCH, and the arc of radius VarArcR ends at the copy's first point.
                PickPnt.Insert(NoCH, VarP2)
                PathCode.Insert(NoCH + 1, VarDir & NumNC(VarArcR))
                PathCodeSelect.Insert(NoCH + 1, 0)
                IncH.Insert(NoCH + 1, False)
                IncV.Insert(NoCH + 1, False)
                ExtPathCode.Insert(NoCH + 1, "")

                Act += 1
                ' The stepped depth for each transition is placed on the point inserted ahead of
                ' the next copy.
                If IncZ <> 0 Then
                    ExtPathCode.Item(NoCH) = "<KeyDepth>" & NumNC(EndZ)
                    EndZ += IncZ
                End If
            Next
            If IncZ <> 0 Then
                ExtPathCode.Item(0) = "<KeyDepth>" & NumNC(StartZ)
            End If
        End If
        ' After the lists change, the output is rebuilt and the point list caret is reset to the
        ' top before the index change is signalled.
        RefreshOutPut()
        Len(PntList.RichTextBox1.Text)
        PntList.RichTextBox1.SelectionStart = 0
        PntList.RichTextBox1.SelectionLength = 0
        PntList.IndexChange()
    End Sub

End Class
