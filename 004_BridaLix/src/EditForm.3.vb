' Builds offset copies of the current tool path held in ModuleOutPut and appends them to that same
' path. ActOffsetCopy reads the path as text lines through GetXac and turns each pair of
' neighbouring points into an entity. It offsets those entities by multiples of the pitch and
' rebuilds each corner from an intersection or a joining arc. The copies are appended to the
' shared parallel point and code lists. Sections are separated by break markers, or, when an
' approach radius is given, by two inserted arc points with optional stepped depth tags.
#Region "Imports"

Imports System.Math
Imports System.Runtime.InteropServices

#End Region

Partial Public Class EditForm
    Inherits Form

#Region "AAA_Module"

    ''' <summary>
    ''' VarPitch is the offset step and VarKaisu the number of copies; copy k is offset by k times
    ''' VarPitch, so pitch 2 with 3 copies gives offsets 2, 4 and 6. The pitch sign picks the side
    ''' and the direction code of joining arcs. The path lists need at least two points, since the
    ''' second text line and the next-to-last point are read.
    ''' </summary>
    Private Sub ActOffsetCopy(VarPitch As Double, VarKaisu As Integer)
        Dim VarR As Double = 0
        ' Asks whether to add an R-approach between copies, with No as the default button; the
        ' suggested radius is twice the absolute pitch, so pitch 1.5 offers 3.
        If MsgBox("R-アプローチを追加しますか？", CType(vbYesNo + vbDefaultButton2, MsgBoxStyle), "アプローチ確認") = vbYes Then
            VarR = Val(NumInput("アプローチ半径をセットしてください", Common.NumNC(Math.Abs(VarPitch * 2R)), 1.0F))
        End If
        ' A negative entry counts as its magnitude. A zero radius, which is also what Val returns
        ' for unreadable text, means the copies are separated by section breaks instead of
        ' approach arcs.
        VarR = Math.Abs(VarR)

        Dim VarLine As New List(Of Point2D) : Dim VarCode As New List(Of String) : Dim VarCodeSelect As New List(Of Integer)
        ' The path counts as closed when OnCheck finds its last point on its first point; a closed
        ' path gets a rebuilt corner at its start instead of a plain offset start.
        Dim VarClose As Boolean = ModuleOutPut.PickPnt(ModuleOutPut.PickPnt.Count - 1).OnCheck(ModuleOutPut.PickPnt(0))
        For VarCnt As Integer = 0 To ModuleOutPut.PickPnt.Count - 1
            VarLine.Add(ModuleOutPut.PickPnt(VarCnt))
            VarCode.Add(ModuleOutPut.PathCode(VarCnt)) : VarCodeSelect.Add(ModuleOutPut.PathCodeSelect(VarCnt))
        Next
        ' Each line holds X, Y, the path codes with the selected one first, and the extra code,
        ' all tab-separated, with coordinates relative to the output offset.
        Dim VarXac() As String = Split(GetXac(), vbCrLf)
        Dim VarOffSetLine As New List(Of EntDraw)
        ' Entity k runs from point k to point k+1 and takes the path code of its end line, so n+1
        ' points give n entities indexed like the segments.
        For VarCnt As Integer = 1 To UBound(VarXac)
            Dim VarLineData() As String = Split(VarXac(VarCnt - 1), vbTab)
            Dim VarPos0 As Point2D = CreatePosXY(Val(VarLineData(0)), Val(VarLineData(1)))
            VarLineData = Split(VarXac(VarCnt), vbTab)
            Dim VarPos1 As Point2D = CreatePosXY(Val(VarLineData(0)), Val(VarLineData(1)))
            VarOffSetLine.Add(CreateEnt(VarPos0, VarPos1, VarLineData(2)))
        Next
        Dim VarXacS As New List(Of List(Of String))
        For VarCnt As Integer = 1 To VarKaisu
            Dim VarOffsetL As Double = VarCnt * VarPitch
            Dim VarData As New List(Of String)
            If VarClose = True Then
                ' For a closed path the start corner is where the offset last segment meets the
                ' offset first segment.
                Dim VarUpdataEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(VarOffSetLine.Count - 1), VarOffsetL, ModuleOutPut.PickPnt(ModuleOutPut.PickPnt.Count - 2))
                Dim VarUpdataBEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(0), VarOffsetL, ModuleOutPut.PickPnt(0))
                Dim VarCrossXY As List(Of Point2D) = EntCrossByEnt(VarUpdataEnt, VarUpdataBEnt, False)
                ' If those offset segments do not meet, the start is the offset first segment's
                ' start, or its end when the second line's code is 2. It is written as absolute
                ' coordinates with code 0.
                If VarCrossXY.Count = 0 Then
                    If Get1stPathCode(VarXac(1)) <> 2 Then
                        VarData.Add(VarUpdataBEnt.PosStart.X & "a" & vbTab & VarUpdataBEnt.PosStart.Y & "a" & vbTab & "0")
                    Else
                        VarData.Add(VarUpdataBEnt.PosEnd.X & "a" & vbTab & VarUpdataBEnt.PosEnd.Y & "a" & vbTab & "0")
                    End If
                Else
                    VarData.Add(GetGeomXac(VarCrossXY(0).X, VarCrossXY(0).Y) & "0")
                End If
            Else
                ' For an open path the first point is simply the matching end of the first
                ' segment, offset by the current distance.
                Dim VarUpdatePos As EntDraw = GetEntOffSet(VarOffSetLine.Item(0), VarOffsetL, ModuleOutPut.PickPnt(0))
                Dim VarUpdatePos2 As EntDraw = GetEntOffSet(VarOffSetLine.Item(0), -VarOffsetL, ModuleOutPut.PickPnt(0))
                If Get1stPathCode(VarXac(1)) <> 2 Then
                    VarData.Add(GetGeomXac(VarUpdatePos.PosStart.X, VarUpdatePos.PosStart.Y) & "0")
                Else
                    VarData.Add(GetGeomXac(VarUpdatePos.PosEnd.X, VarUpdatePos.PosEnd.Y) & "0")
                End If
            End If
            ' Each interior point is rebuilt from the segment entering it and the segment leaving
            ' it, both offset by the same distance.
            For VarNum As Integer = 1 To UBound(VarXac) - 1
                Dim VarBasePos As Point2D = GetXacXY(VarXac(VarNum))
                Dim VarPathCode As String = Split(Split(VarXac(VarNum), vbTab)(2), "/")(0)
                Dim VarPathCodeArray() As String = Split(VarPathCode, ",")
                Dim VarUpdateEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(VarNum - 1), VarOffsetL, GetXacXY(VarXac(VarNum - 1)))
                Dim VarUpdateBEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(VarNum), VarOffsetL, GetXacXY(VarXac(VarNum)))
                ' The previous output point is the base for H and V when an arc is written without
                ' R.
                Dim VarBeforeXY As Point2D = GetXacXY(VarData(VarData.Count - 1))
                Dim VarCrossXY As List(Of Point2D) = EntCrossByEnt(VarUpdateEnt, VarUpdateBEnt, False)
                ' When the offset segments meet, the crossing nearest the original corner is kept;
                ' because of the <= test, a later crossing at equal distance replaces an earlier
                ' one.
                If VarCrossXY.Count > 0 Then
                    Dim VarNearRefPos As Point2D = VarCrossXY.Item(0)
                    Dim VarNearLength As Double = VarNearRefPos.Distance(VarBasePos)
                    For Each VarCross In VarCrossXY
                        Dim VarDistance As Double = VarCross.Distance(VarBasePos)
                        If VarDistance <= VarNearLength Then
                            VarNearLength = VarDistance
                            VarNearRefPos = VarCross
                        End If
                    Next
                    Dim VarAddXac As String = GetGeomXac(VarNearRefPos.X, VarNearRefPos.Y)
                    ' Codes 0 and 1 are copied with all their fields. Any other code is written as
                    ' an arc and needs a second comma field: one starting with R takes the offset
                    ' segment's radius, otherwise H and V are computed.
                    If VarPathCodeArray(0) = "0" Or VarPathCodeArray(0) = "1" Then
                        VarAddXac &= VarPathCode
                    Else
                        If VarPathCodeArray(1).Substring(0, 1) = "R" Then
                            VarAddXac &= (VarPathCodeArray(0) & ",R" & VarUpdateEnt.Radius)
                        Else
                            ' H and V are Pos(0) of the offset segment measured from the previous
                            ' output point, so Pos(0) at (10,5) after a point at (4,5) gives H6
                            ' and V0.
                            Dim VarIH As Double = VarUpdateEnt.Pos(0).X - VarBeforeXY.X
                            Dim VarIV As Double = VarUpdateEnt.Pos(0).Y - VarBeforeXY.Y
                            VarAddXac &= VarPathCodeArray(0) & ",H" & VarIH & ",V" & VarIV
                        End If
                    End If
                    VarData.Add(VarAddXac)
                Else
                    ' When the offset segments do not meet, the entering segment is written up to
                    ' its end point, or its start for code 2. A joining arc with radius equal to
                    ' the offset distance then carries the path to the leaving segment.
                    Dim VarAddXac As String = GetGeomXac(VarUpdateEnt.PosEnd.X, VarUpdateEnt.PosEnd.Y)
                    If VarPathCodeArray(0) = "2" Then
                        VarAddXac = GetGeomXac(VarUpdateEnt.PosStart.X, VarUpdateEnt.PosStart.Y)
                    End If
                    If VarPathCodeArray(0) = "0" Or VarPathCodeArray(0) = "1" Then
                        VarAddXac &= VarPathCode
                    Else
                        If VarPathCodeArray(1).Substring(0, 1) = "R" Then
                            VarAddXac &= (VarPathCodeArray(0) & ",R" & VarUpdateEnt.Radius)
                        Else
                            Dim VarIH As Double = VarUpdateEnt.Pos(0).X - VarBeforeXY.X
                            Dim VarIV As Double = VarUpdateEnt.Pos(0).Y - VarBeforeXY.Y

                            VarAddXac &= VarPathCodeArray(0) & ",H" & VarIH & ",V" & VarIV
                        End If
                    End If
                    VarData.Add(VarAddXac)
                    VarAddXac = GetGeomXac(VarUpdateBEnt.PosStart.X, VarUpdateBEnt.PosStart.Y)
                    If Get1stPathCode(VarXac(VarNum + 1)) = 2 Then
                        VarAddXac = GetGeomXac(VarUpdateBEnt.PosEnd.X, VarUpdateBEnt.PosEnd.Y)
                    End If
                    VarPathCode = Split(Split(VarXac(VarNum + 1), vbTab)(2), "/")(0)
                    ' The arc direction follows the offset sign, code 2 when positive and 3 when
                    ' negative, so an offset of -4 adds 3,R4.
                    VarAddXac &= IIf(VarOffsetL > 0, "2,R", "3,R") & Math.Abs(VarOffsetL)
                    VarData.Add(VarAddXac)
                End If
            Next

            ' UBound is the index of the last point, so entity UBound-1 is the last segment.
            Dim VarXACCNT2 As Integer = UBound(VarXac)
            ' Closed copies are finished by rebuilding the corner at the first point from the
            ' offset last and first segments, the same way interior corners are handled.
            If VarClose = True Then
                Dim VarBeforeXY As Point2D = GetXacXY(VarData(VarData.Count - 1))
                Dim VarUpdateEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(VarXACCNT2 - 1), VarOffsetL, GetXacXY(VarXac(VarXACCNT2 - 1)))
                Dim VarUpdateBEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(0), VarOffsetL, GetXacXY(VarXac(0)))
                Dim VarCrossXY As List(Of Point2D) = EntCrossByEnt(VarUpdateEnt, VarUpdateBEnt, False)
                Dim VarBaseXY As Point2D = GetXacXY(VarXac(0))
                If VarCrossXY.Count > 0 Then
                    Dim VarNearRefPos As Point2D = VarCrossXY.Item(0)
                    Dim VarNearLength As Double = VarNearRefPos.Distance(VarBaseXY)
                    For Each VarCross In VarCrossXY
                        Dim VarDistance As Double = VarCross.Distance(VarBaseXY)
                        If VarDistance <= VarNearLength Then
                            VarNearLength = VarDistance
                            VarNearRefPos = VarCross
                        End If
                    Next


                    Dim VarAddXac As String = GetGeomXac(VarNearRefPos.X, VarNearRefPos.Y)
                    Dim VarLastCode As Integer = Get1stPathCode(VarXac(VarXACCNT2))
                    ' Only the code number of the last line is appended here, and the R or H,V
                    ' part is added just for codes 2 and 3.
                    VarAddXac &= VarLastCode
                    If VarLastCode = 2 Or VarLastCode = 3 Then
                        If Split(Split(Split(VarXac(VarXACCNT2), vbTab)(2), "/")(0), ",")(1).Substring(0, 1) = "R" Then
                            VarAddXac &= ",R" & VarUpdateEnt.Radius
                        Else
                            Dim VarIH As Double = VarUpdateEnt.Pos(0).X - GetXacXY(VarData(VarData.Count - 1)).X
                            Dim VarIV As Double = VarUpdateEnt.Pos(0).Y - GetXacXY(VarData(VarData.Count - 1)).Y
                            VarAddXac &= ",H" & VarIH & ",V" & VarIV
                        End If
                    End If
                    VarData.Add(VarAddXac)
                Else
                    ' Without a crossing, the last segment's end is written, and a joining arc
                    ' returns to this copy's own first point.
                    Dim VarAddXac As String = GetGeomXac(VarUpdateEnt.PosEnd.X, VarUpdateEnt.PosEnd.Y)
                    Dim VarCodeArray() As String = Split(Split(Split(VarXac(VarXACCNT2), vbTab)(2), "/")(0), ",")
                    If VarCodeArray(0) = "2" Then
                        VarAddXac = GetGeomXac(VarUpdateEnt.PosStart.X, VarUpdateEnt.PosStart.Y)
                    End If
                    If VarCodeArray(0) = "0" Or VarCodeArray(0) = "1" Then
                        VarAddXac &= VarCodeArray(0)
                    Else
                        If VarCodeArray(1).Substring(0, 1) = "R" Then
                            VarAddXac &= VarCodeArray(0) & ",R" & VarUpdateEnt.Radius
                        Else
                            Dim VarIH As Double = VarUpdateEnt.Pos(0).X - VarBeforeXY.X
                            Dim VarIV As Double = VarUpdateEnt.Pos(0).Y - VarBeforeXY.Y
                            VarAddXac &= VarCodeArray(0) & ",H" & VarIH & ",V" & VarIV
                        End If
                    End If
                    VarData.Add(VarAddXac)
                    Dim VarFirstXY As Point2D = GetXacXY(VarData(0))
                    VarAddXac = GetGeomXac(VarFirstXY.X, VarFirstXY.Y)
                    VarAddXac &= IIf(VarOffsetL > 0, "2,R", "3,R") & Math.Abs(VarOffsetL)
                    VarData.Add(VarAddXac)
                End If
            Else
                ' An open copy ends at the offset last segment's end point, or its start for code
                ' 2, with that line's code.
                Dim VarBeforeXY As Point2D = GetXacXY(VarData(VarData.Count - 1))
                Dim VarUpdateEnt As EntDraw = GetEntOffSet(VarOffSetLine.Item(VarXACCNT2 - 1), VarOffsetL, GetXacXY(VarXac(VarXACCNT2 - 1)))
                Dim VarAddXac As String = GetGeomXac(VarUpdateEnt.PosEnd.X, VarUpdateEnt.PosEnd.Y)
                Dim VarCodeArray() As String = Split(Split(Split(VarXac(VarXACCNT2), vbTab)(2), "/")(0), ",")
                If VarCodeArray(0) = "2" Then
                    VarAddXac = GetGeomXac(VarUpdateEnt.PosStart.X, VarUpdateEnt.PosStart.Y)
                End If
                If VarCodeArray(0) = "0" Or VarCodeArray(0) = "1" Then
                    VarAddXac &= VarCodeArray(0)
                Else
                    If VarCodeArray(1).Substring(0, 1) = "R" Then
                        VarAddXac &= VarCodeArray(0) & ",R" & VarUpdateEnt.Radius
                    Else
                        Dim VarIH As Double = VarUpdateEnt.Pos(0).X - VarBeforeXY.X
                        Dim VarIV As Double = VarUpdateEnt.Pos(0).Y - VarBeforeXY.Y
                        VarAddXac &= VarCodeArray(0) & ",H" & VarIH & ",V" & VarIV
                    End If
                End If
                VarData.Add(VarAddXac)
            End If
            VarXacS.Add(VarData)
        Next
        ModuleOutPut.SetOld()
        ' VarSectionCount collects the index of the last point of each section, starting with the
        ' last point of the original path.
        Dim VarSectionCount As New List(Of Integer) : Dim VarAddEnt As Integer = ModuleOutPut.ExtPathCode.Count - 1
        ' Without an approach radius, each section end is marked by a break tag in its extra code,
        ' placed after a space if that point already has extra text.
        If VarR = 0 Then
            If ModuleOutPut.ExtPathCode(VarAddEnt) <> "" Then
                ModuleOutPut.ExtPathCode(VarAddEnt) &= " "
            End If
            ModuleOutPut.ExtPathCode(VarAddEnt) &= "(----SectionBreak----)"
        End If
        VarSectionCount.Add(VarAddEnt)
        For Each VarData In VarXacS
            For VarNum As Integer = 0 To VarData.Count - 1
                Dim VarLineData() As String = Split(VarData(VarNum), vbTab)
                ' The offset that GetXac subtracted is added back. Each of the six parallel lists
                ' gets one entry per point, so they stay index-aligned.
                ModuleOutPut.PickPnt.Add(CreatePosXY(Val(VarLineData(0)) + ModuleOutPut.GetOffSetXY.X, Val(VarLineData(1)) + ModuleOutPut.GetOffSetXY.Y))
                ModuleOutPut.PathCode.Add(VarLineData(2))
                ' A copy starting with code 0 gets the two alternatives 1 and 0, with the first
                ' one selected.
                If VarNum = 0 And VarLineData(2) = "0" Then
                    ModuleOutPut.PathCode(ModuleOutPut.PathCode.Count - 1) = "1" & vbTab & "0"
                End If
                ModuleOutPut.PathCodeSelect.Add(0)
                ModuleOutPut.IncH.Add(False) : ModuleOutPut.IncV.Add(False)
                ModuleOutPut.ExtPathCode.Add("")
            Next
            VarAddEnt = ModuleOutPut.ExtPathCode.Count - 1
            If VarR = 0 Then
                ModuleOutPut.ExtPathCode(VarAddEnt) = "(----SectionBreak----)"
            End If
            VarSectionCount.Add(VarAddEnt)
        Next
        ' The final point ends the whole path, so its break tag is stripped and its index dropped.
        ' For example, 5 original points and two 6-point copies give section ends 4, 10 and 16,
        ' leaving 4 and 10.
        ModuleOutPut.ExtPathCode(ModuleOutPut.ExtPathCode.Count - 1) = Replace(ModuleOutPut.ExtPathCode(ModuleOutPut.ExtPathCode.Count - 1), "(----SectionBreak----)", "")
        VarSectionCount.RemoveAt(VarSectionCount.Count - 1)
        If VarR <> 0 Then
            Dim VarKeyDepth As Double = 0R
            Dim VarNextStartKeyDepth As Double = 0R
            Dim VarKeyDepthStep As Double = 0R
            ' Optional stepped depth: the original path gets the initial value and each copy adds
            ' the step once more, so an initial 0 and step -1 give 0, -1 and -2.
            If MsgBox("深さ(" & Common.Geom.KeyDepth() & ")方向セットしますか？", CType(vbYesNo + vbDefaultButton2, MsgBoxStyle), "深さセット確認") = vbYes Then
                VarKeyDepth = Val(NumInput("深さ(" & Common.Geom.KeyDepth() & ")初期値を設定してください", "0", 1.0F))
                VarKeyDepthStep = Val(NumInput("深さ(" & Common.Geom.KeyDepth() & ")のステップ値を設定してください", "0", 1.0F))
                VarNextStartKeyDepth = VarKeyDepth + VarKeyDepthStep
            End If
            Dim VarCnt As Integer = 1
            ' Each pass inserts two entries, so the recorded indices shift by 1, then 3, then 5;
            ' section ends 4 and 10 receive inserts at 5 and 13.
            For Each VarNum In VarSectionCount
                VarNum = VarNum + VarCnt
                ' The first arc's diameter is twice the approach radius plus the absolute pitch,
                ' so R 2 and pitch 1 give diameter 5 and arc radius 2.5.
                Dim VarDia As Double = 2 * VarR + VarPitch
                If VarPitch < 0 Then
                    VarDia = 2 * VarR - VarPitch
                End If
                Dim VarArcAddR As Double = VarDia / 2R
                ' At PI the sine is about zero and one minus cosine is 2, so before rotation the
                ' shift is essentially a full diameter along Y.
                Dim VarAng As Double = PI
                Dim VarAddX As Double = Math.Sin(VarAng) * VarArcAddR
                Dim VarAddY As Double = VarArcAddR - Math.Cos(VarAng) * VarArcAddR
                Dim VarSpinAngle As Double = GetInAng(VarNum)
                Dim VarArcCode As String = "2,R"
                ' Positive pitch uses code 3 and flips the shift's sign; negative pitch uses code
                ' 2.
                If VarPitch > 0 Then
                    VarArcCode = "3,R"
                End If
                If VarPitch > 0 Then
                    VarAddY *= -1
                End If
                ' The shift is rotated by GetInAng at the insert index and applied to the last
                ' point of the previous section.
                Dim VarSpinXAdd As Double = SpinX(VarAddX, -VarAddY, VarSpinAngle)
                Dim VarSpinYAdd As Double = SpinY(VarAddX, -VarAddY, VarSpinAngle)
                Dim VarNewPickPnt As Point2D = ModuleOutPut.PickPnt(VarNum - 1).ShiftPnt(VarSpinXAdd, VarSpinYAdd)
                ' The point and its code are inserted at the same index, so the new point carries
                ' the first arc code.
                ModuleOutPut.PickPnt.Insert(VarNum, VarNewPickPnt) : ModuleOutPut.PathCode.Insert(VarNum, VarArcCode & Common.NumNC(VarArcAddR)) : ModuleOutPut.PathCodeSelect.Insert(VarNum, 0)
                ModuleOutPut.IncH.Insert(VarNum, False) : ModuleOutPut.IncV.Insert(VarNum, False)
                ModuleOutPut.ExtPathCode.Insert(VarNum, "")
                VarCnt += 1
                Dim VarPlusNum As Integer = VarNum + 1
                ' The second arc uses the approach radius itself, so its shift before rotation is
                ' 2R along Y.
                Dim VarArcAddR2 As Double = VarR
                Dim VarAddX2 As Double = Math.Sin(VarAng) * VarArcAddR2
                Dim VarAddY2 As Double = VarArcAddR2 - Math.Cos(VarAng) * VarArcAddR2
                If VarPitch > 0 Then
                    VarAddY2 *= -1
                End If
                Dim VarSpinAngle2 As Double = GetInAng(VarPlusNum)
                Dim VarSpinXAdd2 As Double = SpinX(-VarAddX2, -VarAddY2, VarSpinAngle2)
                Dim VarSpinYAdd2 As Double = SpinY(-VarAddX2, -VarAddY2, VarSpinAngle2)
                ' The shift is measured back from the copy's first point, which still sits at
                ' VarPlusNum before this insert.
                Dim VarNewPickPnt2 As Point2D = ModuleOutPut.PickPnt(VarPlusNum).ShiftPnt(VarSpinXAdd2, VarSpinYAdd2)
                ' The point goes in at VarPlusNum but the code lists are inserted at VarPlusNum+1.
                ' So the new point takes over the copy's original first code, and the copy's first
                ' point receives the second arc code.
                ModuleOutPut.PickPnt.Insert(VarPlusNum, VarNewPickPnt2) : ModuleOutPut.PathCode.Insert(VarPlusNum + 1, VarArcCode & Common.NumNC(VarArcAddR2)) : ModuleOutPut.PathCodeSelect.Insert(VarPlusNum + 1, 0)
                ModuleOutPut.IncH.Insert(VarPlusNum + 1, False) : ModuleOutPut.IncV.Insert(VarPlusNum + 1, False)
                ModuleOutPut.ExtPathCode.Insert(VarPlusNum + 1, "")
                VarCnt += 1

                ' With a zero step no depth tags are written at all, even when an initial depth
                ' was entered.
                If VarKeyDepthStep <> 0R Then
                    ModuleOutPut.ExtPathCode(VarPlusNum) = "<KeyDepth>" & Common.NumNC(VarNextStartKeyDepth)
                    VarNextStartKeyDepth += VarKeyDepthStep
                End If
            Next
            If VarKeyDepthStep <> 0R Then
                ModuleOutPut.ExtPathCode(0) = "<KeyDepth>" & Common.NumNC(VarKeyDepth)
            End If
        End If
        ' Redisplays the path, then moves the point list's selection to the start before its index
        ' handler runs.
        ModuleOutPut.RefreshOutPut()
        Common.PntList.RichTextBox1.SelectionStart = 0 : Common.PntList.RichTextBox1.SelectionLength = 0
        Common.PntList.IndexChange()
    End Sub

    ''' <summary>
    ''' Returns the path as CRLF-joined lines, or an empty string when there are no points. Each
    ''' line holds X and Y minus the output offset, each suffixed i for incremental or a for
    ''' absolute, then the path codes joined by slash and the extra code, tab-separated.
    ''' </summary>
    Private Function GetXac() As String
        If ModuleOutPut.PickPnt Is Nothing = True Then
            Return ""
        End If
        If ModuleOutPut.PickPnt.Count = 0 Then
            Return ""
        Else
            Dim VarXac As New List(Of String)
            For VarCnt = 0 To UBound(ModuleOutPut.PickPnt.ToArray)
                Dim VarX As String = (ModuleOutPut.PickPnt(VarCnt).X - ModuleOutPut.GetOffSetXY.X) & IIf(ModuleOutPut.IncH(VarCnt) = True, "i", "a")
                Dim VarY As String = (ModuleOutPut.PickPnt(VarCnt).Y - ModuleOutPut.GetOffSetXY.Y) & IIf(ModuleOutPut.IncV(VarCnt) = True, "i", "a")
                Dim VarPathCode As List(Of String) = Split(ModuleOutPut.PathCode(VarCnt), vbTab).ToList
                ' The selected alternative is moved to the front, so readers take the active code
                ' as the first slash field; codes 1 and 0 with selection 1 become 0/1.
                Dim VarSelect As String = VarPathCode.Item(ModuleOutPut.PathCodeSelect(VarCnt))
                VarPathCode.Remove(VarSelect) : VarPathCode.Insert(0, VarSelect)
                VarXac.Add(Join({VarX, VarY, L_Join(VarPathCode, "/"), ModuleOutPut.ExtPathCode(VarCnt)}, vbTab))
            Next
            Return L_Join(VarXac, vbCrLf)

        End If

    End Function

    Private Function L_Join(Var As List(Of String), Dlm As String) As String
        Return Join(Var.ToArray, Dlm)
    End Function

    Private Function CreatePosXY(VarX As Double, VarY As Double) As Point2D
        Dim VarPos As New Point2D
        VarPos.X = VarX : VarPos.Y = VarY
        Return VarPos
    End Function

#End Region

End Class
