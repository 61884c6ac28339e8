' Mirrors or rotates the point list held in ModuleOutPut, either in place or by appending
' transformed copies after the original points. The three commands work on the shared parallel
' lists PickPnt, IncH, IncV, PathCode, PathCodeSelect and ExtPathCode, which are matched by index.
' Each one asks for its parameters through dialogs, calls ModuleOutPut.SetOld before the first
' list is changed, and ends with ModuleOutPut.RefreshOutPut followed by
' Common.PntList.IndexChange. Coordinates the user types go through PicPosX or PicPosY before they
' are applied to stored points. Path codes are tab-separated items of comma-separated fields:
' mirroring swaps a leading 2 with 3 and negates the H or V value, while rotation recomputes H and
' V together.
Partial Public Class FormPntList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mirrors every point in place about a horizontal or vertical axis, rewrites its path code to
    ''' match, and then reverses the order of the whole list with OrderReverseAll. Only PickPnt and
    ''' PathCode are replaced, so the other parallel lists keep their values and their length.
    ''' </summary>
    Public Sub ActMirrorBack()
        ' An empty or missing point list ends the command before any dialog is shown.
        If ModuleOutPut.PickPnt IsNot Nothing AndAlso ModuleOutPut.PickPnt.Count <> 0 Then
            ' Index 0 mirrors Y values and index 1 mirrors X values; a result of -1 ends the
            ' command with nothing changed.
            Dim direction As Integer = (New FormSelect With {.Text = "反転方向指定してください"}).ReturnIndex(New String() {"上下", "左右"}, -1)
            If direction <> -1 Then
                ' SetOld and GetOffSetXY run once, before the first point is changed;
                ' MirrorCopyAft calls only SetOld.
                ModuleOutPut.SetOld()
                ModuleOutPut.GetOffSetXY()
                Select Case direction
                    Case 0
                        Dim axis As Double = Val(NumInput("反転軸の" & Common.Geom.KeyAbsArray()(1) & "値をSetしてください", "0", 1.0F))
                        ' The typed axis value is converted with PicPosY so that it is in the same
                        ' units as the stored Y values.
                        axis = PicPosY(axis)
                        For i As Integer = 0 To ModuleOutPut.PickPnt.Count - 1
                            ' Works on a clone of the point, then stores the clone back at the
                            ' same index.
                            Dim pnt As Point2D = CType(ModuleOutPut.PickPnt(i).Clone, Point2D)
                            ' Reflects Y about the axis, for example axis 10 and Y 4 give 4-10 =
                            ' -6, then 6, then 6+10 = 16.
                            pnt.Y -= axis
                            pnt.Y *= -1
                            pnt.Y += axis
                            ModuleOutPut.PickPnt(i) = pnt
                            ' Each path code is split on tabs, and each item is rewritten
                            ' separately before the items are joined again with tabs.
                            Dim codes As String() = Split(ModuleOutPut.PathCode(i), vbTab)
                            For j As Integer = 0 To UBound(codes)
                                ' Only items whose first character is 2 or 3 are changed: that
                                ' character is swapped to the other value. Every other item is
                                ' left exactly as it was.
                                Select Case codes(j).Substring(0, 1)
                                    Case "2"
                                        codes(j) = "3" & codes(j).Substring(1)
                                    Case "3"
                                        codes(j) = "2" & codes(j).Substring(1)
                                    Case Else
                                        Continue For
                                End Select
                                ' Inside a swapped item, only the V field is negated, because a
                                ' top-to-bottom flip changes vertical values only.
                                Dim parts As String() = Split(codes(j), ",")
                                For k As Integer = 0 To UBound(parts)
                                    ' SeparateClm output is split on a backslash, so clm(0) is
                                    ' taken as the field key and clm(1) as its value.
                                    Dim clm As String() = Split(Common.SeparateClm(parts(k)), "\")
                                    If clm(0) = "V" Then
                                        clm(1) = CStr(-1 * Val(clm(1)))
                                    End If
                                    ' The pieces are joined with no separator, so the field is
                                    ' rebuilt as its key directly followed by its value.
                                    parts(k) = Join(clm, "")
                                Next
                                codes(j) = Join(parts, ",")
                            Next
                            ModuleOutPut.PathCode(i) = Join(codes, vbTab)
                        Next
                    Case 1
                        ' Same steps as the vertical case, but X is reflected about the axis from
                        ' PicPosX, and the H field is negated in place of V.
                        Dim axis As Double = Val(NumInput("反転軸の" & Common.Geom.KeyAbsArray()(0) & "値をSetしてください", "0", 1.0F))
                        axis = PicPosX(axis)
                        For i As Integer = 0 To ModuleOutPut.PickPnt.Count - 1
                            Dim pnt As Point2D = CType(ModuleOutPut.PickPnt(i).Clone, Point2D)
                            pnt.X -= axis
                            pnt.X *= -1
                            pnt.X += axis
                            ModuleOutPut.PickPnt(i) = pnt
                            Dim codes As String() = Split(ModuleOutPut.PathCode(i), vbTab)
                            For j As Integer = 0 To UBound(codes)
                                Select Case codes(j).Substring(0, 1)
                                    Case "2"
                                        codes(j) = "3" & codes(j).Substring(1)
                                    Case "3"
                                        codes(j) = "2" & codes(j).Substring(1)
                                    Case Else
                                        Continue For
                                End Select
                                Dim parts As String() = Split(codes(j), ",")
                                For k As Integer = 0 To UBound(parts)
                                    Dim clm As String() = Split(Common.SeparateClm(parts(k)), "\")
                                    If clm(0) = "H" Then
                                        clm(1) = CStr(-1 * Val(clm(1)))
                                    End If
                                    parts(k) = Join(clm, "")
                                Next
                                codes(j) = Join(parts, ",")
                            Next
                            ModuleOutPut.PathCode(i) = Join(codes, vbTab)
                        Next
                End Select
                ' Reversal happens after all points and codes have been rewritten, and before the
                ' output is refreshed.
                OrderReverseAll()
                ModuleOutPut.RefreshOutPut()
                Common.PntList.IndexChange()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes rotated copies of the whole point list around a centre the user gives, replacing every
    ''' parallel list with the combined result.
    ''' </summary>
    Public Sub ActInvSpinCopy()
        If ModuleOutPut.PickPnt IsNot Nothing AndAlso ModuleOutPut.PickPnt.Count <> 0 Then
            ' The TurningDirection setting defaults to CW; only the value CCW, in any letter case,
            ' selects counter-clockwise.
            Dim ccw As Boolean = UCase(Common.GetCnf("TurningDirection", "CW")) = "CCW"
            Dim msg As String = "一回あたりの回転角度指定(時計回り)"
            If ccw Then
                msg = "一回あたりの回転角度指定(反時計回り)"
            End If
            Dim angle As Double = Val(NumInput(msg, "0", 1.0F))
            ' A zero angle or a count below one ends the command without changes.
            If angle <> 0 Then
                If ccw Then
                    ' The prompt asks for a clockwise or counter-clockwise angle, so the sign is
                    ' flipped for CCW and later rotation code always gets one convention.
                    angle *= -1
                End If
                Dim count As Integer = CInt(Val(NumInput("複写回数を指定してください", "1", 1.0F)))
                If count > 0 Then
                    Dim keyH As String = Common.Geom.KeyAbsArray()(0)
                    Dim keyV As String = Common.Geom.KeyAbsArray()(1)
                    ' The centre is entered in user coordinates and converted to picture
                    ' coordinates further down, when the center point is built.
                    Dim centerH As Double = Val(NumInput(keyH & "軸中心", "0", 1.0F))
                    Dim centerV As Double = Val(NumInput(keyV & "軸中心", "0", 1.0F))
                    Dim info As New List(Of String)
                    info.Add(CStr(IIf(ccw, "反時計回り", "時計回り")))
                    info.Add("角度=" & Common.NumNC(Math.Abs(angle)) & "゜")
                    info.Add("回転中心座標 " & keyH & Common.NumNC(centerH) & " " & keyV & Common.NumNC(centerV))
                    info.Add("複写回数=" & CStr(count))
                    ' Shows the direction, the absolute angle, the centre and the count; Cancel
                    ' ends the command before SetOld, so nothing is changed.
                    If MsgBox(Join(info.ToArray(), vbCrLf), MsgBoxStyle.OkCancel, "確認") <> MsgBoxResult.Cancel Then
                        ModuleOutPut.SetOld()
                        ' Snapshots of every parallel list are taken here, so the loop always
                        ' reads the original data while it builds the new lists.
                        Dim srcPnt As Point2D() = ModuleOutPut.PickPnt.ToArray()
                        Dim newPnt As New List(Of Point2D)
                        Dim srcIncH As Boolean() = ModuleOutPut.IncH.ToArray()
                        Dim newIncH As New List(Of Boolean)
                        Dim srcIncV As Boolean() = ModuleOutPut.IncV.ToArray()
                        Dim newIncV As New List(Of Boolean)
                        Dim srcCode As String() = ModuleOutPut.PathCode.ToArray()
                        Dim newCode As New List(Of String)
                        Dim srcSelect As Integer() = ModuleOutPut.PathCodeSelect.ToArray()
                        Dim newSelect As New List(Of Integer)
                        Dim srcExt As String() = ModuleOutPut.ExtPathCode.ToArray()
                        Dim newExt As New List(Of String)
                        Dim center As New Point2D
                        center.SetXY(PicPosX(centerH), PicPosY(centerV))
                        Dim textLen As Integer
                        ' Runs count+1 times, so the output holds count rotated copies plus one
                        ' unrotated block.
                        For n As Integer = 0 To count
                            ' times counts down, so the blocks come in descending angle order. For
                            ' example count 2 and angle 30 give blocks at 60, 30 and 0 degrees,
                            ' and the last block is the original list.
                            Dim times As Integer = count - n
                            Dim pnts As New List(Of Point2D)
                            Dim codes As New List(Of String)
                            For i As Integer = 0 To UBound(srcPnt)
                                ' Each point is moved so the centre is at the origin, rotated by
                                ' times*angle converted to radians, and moved back.
                                Dim pnt As Point2D = srcPnt(i).ShiftPnt(-center.X, -center.Y)
                                pnt = SpinXY(pnt, ToRadian(times * angle))
                                pnts.Add(pnt.ShiftPnt(center.X, center.Y))
                                Dim items As String() = Split(srcCode(i), vbTab)
                                Dim newItems As New List(Of String)
                                For Each item As String In items
                                    ' Only items with code 2 or 3 whose second field does not
                                    ' begin with R are recomputed; every other item is copied
                                    ' unchanged.
                                    Dim code As Integer = CInt(Split(item, ",")(0))
                                    If code = 2 Or code = 3 Then
                                        If Split(item, ",")(1).Substring(0, 1) <> "R" Then
                                            Dim parts As String() = Split(item, ",")
                                            Dim h As Double = 0
                                            Dim hasH As Boolean = False
                                            Dim v As Double = 0
                                            Dim hasV As Boolean = False
                                            ' The first pass reads the H and V values of the item
                                            ' through NumSpl, and the second pass rebuilds the
                                            ' item from them.
                                            For k As Integer = 1 To UBound(parts)
                                                Dim clm As String() = Split(NumSpl(parts(k)), " ")
                                                If clm(0) = "H" Then
                                                    h = Val(clm(1))
                                                End If
                                                If clm(0) = "H" Then
                                                    hasH = True
                                                End If
                                                If clm(0) = "V" Then
                                                    v = Val(clm(1))
                                                End If
                                                If clm(0) = "V" Then
                                                    hasV = True
                                                End If
                                            Next
                                            ' An item is rewritten only when it has both H and V.
                                            ' It is rebuilt from the code plus the rotated H and V
                                            ' in their original order, so any other field in that
                                            ' item is dropped.
                                            If hasH And hasV Then
                                                Dim newItem As String = CStr(code)
                                                For k As Integer = 1 To UBound(parts)
                                                    Dim clm As String() = Split(NumSpl(parts(k)), " ")
                                                    If clm(0) = "H" Then
                                                        ' H and V are rotated by the same angle as the
                                                        ' points but are passed straight to SpinX and SpinY,
                                                        ' with no centre shift.
                                                        newItem = newItem & ",H" & CStr(SpinX(h, v, ToRadian(times * angle)))
                                                    End If
                                                    If clm(0) = "V" Then
                                                        newItem = newItem & ",V" & CStr(SpinY(h, v, ToRadian(times * angle)))
                                                    End If
                                                Next
                                                newItems.Add(newItem)
                                            Else
                                                newItems.Add(item)
                                            End If
                                        Else
                                            newItems.Add(item)
                                        End If
                                    Else
                                        newItems.Add(item)
                                    End If
                                Next
                                codes.Add(Join(newItems.ToArray(), vbTab))
                            Next
                            ' Each block appends one entry to every list for each source point, so
                            ' all the lists stay the same length.
                            newPnt.AddRange(pnts)
                            newIncH.AddRange(srcIncH.ToList())
                            newIncV.AddRange(srcIncV.ToList())
                            newCode.AddRange(codes)
                            newSelect.AddRange(srcSelect.ToList())
                            newExt.AddRange(srcExt.ToList())
                            ' Every block except the last gets a section break marker on its last
                            ' ExtPathCode entry. The marker is added only if it is not already
                            ' there, and a space goes before it when that entry already has text.
                            If n <> count Then
                                Dim last As Integer = newExt.Count - 1
                                If newExt(last).IndexOf("(----SectionBreak----)") = -1 Then
                                    If newExt(last) <> "" Then
                                        newExt(last) &= " "
                                    End If
                                    newExt(last) &= "(----SectionBreak----)"
                                End If
                            End If
                        Next
                        ' The whole lists are replaced at once, after every block is built, so an
                        ' early exit from the loop leaves the old lists in place.
                        ModuleOutPut.PickPnt = newPnt
                        ModuleOutPut.IncH = newIncH
                        ModuleOutPut.IncV = newIncV
                        ModuleOutPut.PathCode = newCode
                        ModuleOutPut.PathCodeSelect = newSelect
                        ModuleOutPut.ExtPathCode = newExt
                        ModuleOutPut.RefreshOutPut()
                        ' After the refresh, the caret goes to the end of the list text with
                        ' nothing selected, before IndexChange is called.
                        textLen = Len(Common.PntList.RichTextBox1.Text)
                        Common.PntList.RichTextBox1.SelectionStart = textLen
                        Common.PntList.RichTextBox1.SelectionLength = 0
                        Common.PntList.IndexChange()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a mirrored copy of every point after the original points. When TgrBack is True,
    ''' OrderReverseAft is then called with the original count so it can act on the appended block.
    ''' </summary>
    Public Sub MirrorCopyAft(Optional TgrBack As Boolean = False)
        If ModuleOutPut.PickPnt IsNot Nothing AndAlso ModuleOutPut.PickPnt.Count <> 0 Then
            Dim direction As Integer = (New FormSelect With {.Text = "反転方向指定してください"}).ReturnIndex(New String() {"上下", "左右"}, -1)
            If direction <> -1 Then
                ModuleOutPut.SetOld()
                ' cnt records the length before anything is added, because the loops below grow
                ' PickPnt.
                Dim cnt As Integer = ModuleOutPut.PickPnt.Count
                ' The loops read these snapshots, so points added to the live lists during the
                ' loop are never mirrored again.
                Dim srcPnt As Point2D() = ModuleOutPut.PickPnt.ToArray()
                Dim srcIncH As Boolean() = ModuleOutPut.IncH.ToArray()
                Dim srcIncV As Boolean() = ModuleOutPut.IncV.ToArray()
                Dim srcCode As String() = ModuleOutPut.PathCode.ToArray()
                Dim srcSelect As Integer() = ModuleOutPut.PathCodeSelect.ToArray()
                Dim srcExt As String() = ModuleOutPut.ExtPathCode.ToArray()
                Select Case direction
                    Case 0
                        ' Vertical flip: each Y value is reflected about the axis exactly as in
                        ' ActMirrorBack, for example axis 10 turns Y 4 into 16.
                        Dim axis As Double = PicPosY(Val(NumInput("反転軸の" & Common.Geom.KeyAbsArray()(1) & "値をSetしてください", "0", 1.0F)))
                        For i As Integer = 0 To UBound(srcPnt)
                            Dim pnt As Point2D = CType(srcPnt(i).Clone, Point2D)
                            pnt.Y -= axis
                            pnt.Y *= -1
                            pnt.Y += axis
                            ' All six parallel lists get one entry per source point, which keeps
                            ' them matched by index.
                            ModuleOutPut.PickPnt.Add(pnt)
                            ModuleOutPut.IncH.Add(srcIncH(i))
                            ModuleOutPut.IncV.Add(srcIncV(i))
                            Dim codes As String() = Split(srcCode(i), vbTab)
                            For j As Integer = 0 To UBound(codes)
                                Dim parts As String() = Split(codes(j), ",")
                                ' The first field is compared as a whole, so 2 and 3 are swapped
                                ' and any other code is kept.
                                Select Case parts(0)
                                    Case "2"
                                        parts(0) = "3"
                                    Case "3"
                                        parts(0) = "2"
                                End Select
                                ' Unlike ActMirrorBack, every item of the code is scanned, so a V
                                ' field is negated whatever code the item has.
                                For k As Integer = 0 To UBound(parts)
                                    Dim clm As String() = Split(Common.SeparateClm(parts(k)), "\")
                                    If clm(0) = "V" Then
                                        clm(1) = CStr(-1 * Val(clm(1)))
                                    End If
                                    parts(k) = Join(clm, "")
                                Next
                                codes(j) = Join(parts, ",")
                            Next
                            ModuleOutPut.PathCode.Add(Join(codes, vbTab))
                            ModuleOutPut.PathCodeSelect.Add(srcSelect(i))
                            ModuleOutPut.ExtPathCode.Add(srcExt(i))
                        Next
                    Case 1
                        ' Horizontal flip: X is reflected about the PicPosX axis, and every H
                        ' field is negated in place of V.
                        Dim axis As Double = PicPosX(Val(NumInput("反転軸の" & Common.Geom.KeyAbsArray()(0) & "値をSetしてください", "0", 1.0F)))
                        For i As Integer = 0 To UBound(srcPnt)
                            Dim pnt As Point2D = CType(srcPnt(i).Clone, Point2D)
                            pnt.X -= axis
                            pnt.X *= -1
                            pnt.X += axis
                            ModuleOutPut.PickPnt.Add(pnt)
                            ModuleOutPut.IncH.Add(srcIncH(i))
                            ModuleOutPut.IncV.Add(srcIncV(i))
                            Dim codes As String() = Split(srcCode(i), vbTab)
                            For j As Integer = 0 To UBound(codes)
                                Dim parts As String() = Split(codes(j), ",")
                                Select Case parts(0)
                                    Case "2"
                                        parts(0) = "3"
                                    Case "3"
                                        parts(0) = "2"
                                End Select
                                For k As Integer = 0 To UBound(parts)
                                    Dim clm As String() = Split(Common.SeparateClm(parts(k)), "\")
                                    If clm(0) = "H" Then
                                        clm(1) = CStr(-1 * Val(clm(1)))
                                    End If
                                    parts(k) = Join(clm, "")
                                Next
                                codes(j) = Join(parts, ",")
                            Next
                            ModuleOutPut.PathCode.Add(Join(codes, vbTab))
                            ModuleOutPut.PathCodeSelect.Add(srcSelect(i))
                            ModuleOutPut.ExtPathCode.Add(srcExt(i))
                        Next
                End Select
                ' Without TgrBack, the copies stay in their source order after the original
                ' points.
                If TgrBack Then
                    OrderReverseAft(cnt)
                End If
                ModuleOutPut.RefreshOutPut()
                Common.PntList.IndexChange()
            End If
        End If
    End Sub

End Class
