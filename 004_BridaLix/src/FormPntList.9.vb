' Edits the form's parallel per-point lists: PickPnt, IncH, IncV, PathCode, PathCodeSelect and
' ExtPathCode. They are all read at the same index i, so each must have at least as many entries
' as PickPnt. The two mirror-copy actions ask for an axis and a coordinate and build a reflected
' copy of every point, with its flags and rewritten path codes. They then put the copies in front
' of the originals and replace each list; the Back variant also passes the start of the originals
' to OrderReversePrv. ActSetExtCode merges words into the selected point's extension code. ActAbs
' and ActAbs2nd clear IncH or IncV at the selected point or, after confirmation, for all following
' points, calling SetOld before they change a list.
Imports BridaLix
Partial Public Class FormPntList
    Inherits Form

    ''' <summary>
    ''' Adds a mirrored copy of all picked points. Nothing happens when there are no points or the
    ''' direction dialog returns -1; index 0 reflects Y values and index 1 reflects X values.
    ''' </summary>
    Public Sub ActMirrorCopy()

        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim FS As New FormSelect
        FS.Text = "反転方向指定してください"
        Dim TgrCode As Integer = FS.ReturnIndex({"上下", "左右"}, -1)
        Select Case TgrCode
            Case -1
                Exit Sub
        End Select


        SetOld()
        GetOffSetXY()
        ' Snapshots of every shared list are taken here so that the originals can be appended
        ' unchanged after the mirrored items are built into the new lists.
        Dim ValPnt() = PickPnt.ToArray
        Dim ListPnt As New List(Of Point2D)
        Dim ValIncH() = IncH.ToArray
        Dim ListIncH As New List(Of Boolean)
        Dim ValIncV() = IncV.ToArray
        Dim ListIncV As New List(Of Boolean)
        Dim ValPathCode() = PathCode.ToArray
        Dim ListPathCode As New List(Of String)
        Dim ValPathCodeSelect() = PathCodeSelect.ToArray
        Dim ListPathCodeSelect As New List(Of Integer)
        Dim ValExtPathCode() = ExtPathCode.ToArray
        Dim ListExtPathCode As New List(Of String)
        ' Any index other than 0 or 1 leaves the new lists empty, so the lists below are rebuilt
        ' holding only the originals.
        Select Case TgrCode
            Case 0
                ' Val turns non-numeric input into 0, and the value returned by PicPosY is used as
                ' the axis for comparing point Y values.
                Dim MirrorY = Val(NumInput("反転軸の" & Geom.KeyAbsArray(1) & "値をSetしてください", "0", 1))
                MirrorY = PicPosY(MirrorY)

                For i = 0 To UBound(ValPnt)
                    Dim tmp As Point2D = ValPnt(i).Clone
                    ' Reflection about the axis gives y' = 2*MirrorY - y; with MirrorY 10 and Y 3:
                    ' 3-10 = -7, negated to 7, plus 10 gives 17.
                    tmp.Y -= MirrorY
                    tmp.Y *= -1
                    tmp.Y += MirrorY
                    ListPnt.Add(tmp)
                    ListIncH.Add(ValIncH(i))
                    ListIncV.Add(ValIncV(i))
                    ' PathCode has not been replaced yet, so PathCode(i) matches ValPathCode(i).
                    ' Each tab-separated segment must hold at least one character for Substring(0,
                    ' 1).
                    Dim PathCodes() As String = Split(PathCode(i), vbTab)
                    For j As Integer = 0 To UBound(PathCodes)
                        ' Segments starting with 2 and 3 swap their leading digit; segments
                        ' starting with anything else keep their text and skip the word rewrite.
                        Select Case PathCodes(j).Substring(0, 1)
                            Case "2"
                                PathCodes(j) = "3" & PathCodes(j).Substring(1)
                            Case "3"
                                PathCodes(j) = "2" & PathCodes(j).Substring(1)
                            Case Else
                                Continue For
                        End Select
                        ' Each comma-separated word of a swapped segment goes through SeparateClm
                        ' and is split on backslashes. When the first piece is V the second is
                        ' negated, e.g. pieces V and 5 become V and -5, rejoined with no separator
                        ' as V-5. Other words are rejoined without their backslashes.
                        Dim PathCodeXYZ() As String = Split(PathCodes(j), ",")
                        For k As Integer = 0 To UBound(PathCodeXYZ)
                            Dim XYZ() As String = Split(SeparateClm(PathCodeXYZ(k)), "\")
                            If XYZ(0) = "V" Then XYZ(1) = -1 * Val(XYZ(1))
                            PathCodeXYZ(k) = Join(XYZ, "")
                        Next
                        PathCodes(j) = Join(PathCodeXYZ, ",")
                    Next
                    ListPathCode.Add(Join(PathCodes, vbTab))
                    ListPathCodeSelect.Add(ValPathCodeSelect(i))
                    ListExtPathCode.Add(ValExtPathCode(i))
                Next

            Case 1
                ' Same steps as the vertical case but on X, using PicPosX, and words whose first
                ' piece is H are negated instead of V.
                Dim MirrorX = Val(NumInput("反転軸の" & Geom.KeyAbsArray(0) & "値をSetしてください", "0", 1))
                MirrorX = PicPosX(MirrorX)

                For i = 0 To UBound(ValPnt)
                    Dim tmp As Point2D = ValPnt(i).Clone
                    ' x' = 2*MirrorX - x; with MirrorX 0 and X 4 the copy gets -4.
                    tmp.X -= MirrorX
                    tmp.X *= -1
                    tmp.X += MirrorX
                    ListPnt.Add(tmp)
                    ListIncH.Add(ValIncH(i))
                    ListIncV.Add(ValIncV(i))
                    Dim PathCodes() As String = Split(PathCode(i), vbTab)
                    For j As Integer = 0 To UBound(PathCodes)
                        Select Case PathCodes(j).Substring(0, 1)
                            Case "2"
                                PathCodes(j) = "3" & PathCodes(j).Substring(1)
                            Case "3"
                                PathCodes(j) = "2" & PathCodes(j).Substring(1)
                            Case Else
                                Continue For
                        End Select
                        Dim PathCodeXYZ() As String = Split(PathCodes(j), ",")
                        For k As Integer = 0 To UBound(PathCodeXYZ)
                            Dim XYZ() As String = Split(SeparateClm(PathCodeXYZ(k)), "\")
                            If XYZ(0) = "H" Then XYZ(1) = -1 * Val(XYZ(1))
                            PathCodeXYZ(k) = Join(XYZ, "")
                        Next
                        PathCodes(j) = Join(PathCodeXYZ, ",")
                    Next
                    ListPathCode.Add(Join(PathCodes, vbTab))
                    ListPathCodeSelect.Add(ValPathCodeSelect(i))
                    ListExtPathCode.Add(ValExtPathCode(i))
                Next
        End Select

        ' Copies come first and originals follow, so for n points the copies occupy 0 to n-1 and
        ' the originals n to 2n-1. Each list is replaced by a new object, so any other reference
        ' to an old list keeps its old contents.
        ListPnt.AddRange(ValPnt.ToList)
        PickPnt = ListPnt
        ListIncH.AddRange(ValIncH.ToList)
        IncH = ListIncH
        ListIncV.AddRange(ValIncV.ToList)
        IncV = ListIncV
        ListPathCode.AddRange(ValPathCode.ToList)
        PathCode = ListPathCode
        ListPathCodeSelect.AddRange(ValPathCodeSelect.ToList)
        PathCodeSelect = ListPathCodeSelect
        ListExtPathCode.AddRange(ValExtPathCode.ToList)
        ExtPathCode = ListExtPathCode

        ' These run only after all six lists have been replaced, so they see lists of matching
        ' length.
        RefreshOutPut()
        Common.PntList.IndexChange()

    End Sub

    ''' <summary>
    ''' Builds the same list as ActMirrorCopy, then hands OrderReversePrv the index where the
    ''' originals start.
    ''' </summary>
    Public Sub ActMirrorCopyBack()

        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim FS As New FormSelect
        FS.Text = "反転方向指定してください"
        Dim TgrCode As Integer = FS.ReturnIndex({"上下", "左右"}, -1)
        Select Case TgrCode
            Case -1
                Exit Sub
        End Select


        SetOld()
        GetOffSetXY()
        Dim ValPnt() = PickPnt.ToArray
        Dim ListPnt As New List(Of Point2D)
        Dim ValIncH() = IncH.ToArray
        Dim ListIncH As New List(Of Boolean)
        Dim ValIncV() = IncV.ToArray
        Dim ListIncV As New List(Of Boolean)
        Dim ValPathCode() = PathCode.ToArray
        Dim ListPathCode As New List(Of String)
        Dim ValPathCodeSelect() = PathCodeSelect.ToArray
        Dim ListPathCodeSelect As New List(Of Integer)
        Dim ValExtPathCode() = ExtPathCode.ToArray
        Dim ListExtPathCode As New List(Of String)
        Dim TgrOffset As Integer
        Select Case TgrCode
            Case 0
                Dim MirrorY = Val(NumInput("反転軸の" & Geom.KeyAbsArray(1) & "値をSetしてください", "0", 1))
                MirrorY = PicPosY(MirrorY)

                For i = 0 To UBound(ValPnt)
                    Dim tmp As Point2D = ValPnt(i).Clone
                    tmp.Y -= MirrorY
                    tmp.Y *= -1
                    tmp.Y += MirrorY
                    ListPnt.Add(tmp)
                    ListIncH.Add(ValIncH(i))
                    ListIncV.Add(ValIncV(i))
                    Dim PathCodes() As String = Split(PathCode(i), vbTab)
                    For j As Integer = 0 To UBound(PathCodes)
                        Select Case PathCodes(j).Substring(0, 1)
                            Case "2"
                                PathCodes(j) = "3" & PathCodes(j).Substring(1)
                            Case "3"
                                PathCodes(j) = "2" & PathCodes(j).Substring(1)
                            Case Else
                                Continue For
                        End Select
                        Dim PathCodeXYZ() As String = Split(PathCodes(j), ",")
                        For k As Integer = 0 To UBound(PathCodeXYZ)
                            Dim XYZ() As String = Split(SeparateClm(PathCodeXYZ(k)), "\")
                            If XYZ(0) = "V" Then XYZ(1) = -1 * Val(XYZ(1))
                            PathCodeXYZ(k) = Join(XYZ, "")
                        Next
                        PathCodes(j) = Join(PathCodeXYZ, ",")
                    Next
                    ListPathCode.Add(Join(PathCodes, vbTab))
                    ListPathCodeSelect.Add(ValPathCodeSelect(i))
                    ListExtPathCode.Add(ValExtPathCode(i))
                Next

            Case 1
                Dim MirrorX = Val(NumInput("反転軸の" & Geom.KeyAbsArray(0) & "値をSetしてください", "0", 1))
                MirrorX = PicPosX(MirrorX)

                For i = 0 To UBound(ValPnt)
                    Dim tmp As Point2D = ValPnt(i).Clone
                    tmp.X -= MirrorX
                    tmp.X *= -1
                    tmp.X += MirrorX
                    ListPnt.Add(tmp)
                    ListIncH.Add(ValIncH(i))
                    ListIncV.Add(ValIncV(i))
                    Dim PathCodes() As String = Split(PathCode(i), vbTab)
                    For j As Integer = 0 To UBound(PathCodes)
                        Select Case PathCodes(j).Substring(0, 1)
                            Case "2"
                                PathCodes(j) = "3" & PathCodes(j).Substring(1)
                            Case "3"
                                PathCodes(j) = "2" & PathCodes(j).Substring(1)
                            Case Else
                                Continue For
                        End Select
                        Dim PathCodeXYZ() As String = Split(PathCodes(j), ",")
                        For k As Integer = 0 To UBound(PathCodeXYZ)
                            Dim XYZ() As String = Split(SeparateClm(PathCodeXYZ(k)), "\")
                            If XYZ(0) = "H" Then XYZ(1) = -1 * Val(XYZ(1))
                            PathCodeXYZ(k) = Join(XYZ, "")
                        Next
                        PathCodes(j) = Join(PathCodeXYZ, ",")
                    Next
                    ListPathCode.Add(Join(PathCodes, vbTab))
                    ListPathCodeSelect.Add(ValPathCodeSelect(i))
                    ListExtPathCode.Add(ValExtPathCode(i))
                Next
        End Select

        ' TgrOffset is the number of mirrored copies, which becomes the first index of the
        ' originals once they are appended; it stays 0 when neither direction case ran.
        TgrOffset = ListPnt.Count
        ListPnt.AddRange(ValPnt.ToList)
        PickPnt = ListPnt
        ListIncH.AddRange(ValIncH.ToList)
        IncH = ListIncH
        ListIncV.AddRange(ValIncV.ToList)
        IncV = ListIncV
        ListPathCode.AddRange(ValPathCode.ToList)
        PathCode = ListPathCode
        ListPathCodeSelect.AddRange(ValPathCodeSelect.ToList)
        PathCodeSelect = ListPathCodeSelect
        ListExtPathCode.AddRange(ValExtPathCode.ToList)
        ExtPathCode = ListExtPathCode

        ' Called after all lists are replaced and before RefreshOutPut, so the output is rebuilt
        ' from the state OrderReversePrv leaves.
        OrderReversePrv(TgrOffset)
        RefreshOutPut()
        Common.PntList.IndexChange()

    End Sub

    ''' <summary>
    ''' SelectID starts as -1 and is then overwritten by whatever ReturnIndex returns for the given
    ''' choices.
    ''' </summary>
    Private Function SelectID(VarTitle As String, VarSelect() As String) As Integer

        SelectID = -1

        Dim FSC As New FormSelect
        FSC.Text = VarTitle

        ' Cursor.Position is in screen coordinates, so the dialog opens at the mouse pointer.
        FSC.Location = Cursor.Position

        SelectID = FSC.ReturnIndex(VarSelect, -1)

    End Function

    ''' <summary>
    ''' Merges the words of Var into the selected point's ExtPathCode entry; nothing happens unless
    ''' GetIndex returns an index within ExtPathCode.
    ''' </summary>
    Public Sub ActSetExtCode(Var As String)

        Dim Index = GetIndex()
        If Index >= 0 AndAlso UBound(ExtPathCode.ToArray) >= Index Then
            ' Replacing "<_" with "<" before splitting on "_" keeps a "<" attached to the
            ' following word instead of leaving it as a word of its own.
            Dim code = Split(Replace(SeparateClm(Var), "<_", "<"), "_")
            For Each element In code
                ' The first word goes straight into an empty entry. After that the entry is
                ' non-empty, so later words of the same Var take the merge path.
                If ExtPathCode(Index) = "" Then
                    ExtPathCode(Index) = Replace(element, "\", "")
                Else
                    ' H is the word's first character, so each word must be non-empty for
                    ' Substring(0, 1).
                    Dim H = element.Substring(0, 1)
                    Dim List As List(Of String) = Split(SeparateClm(ExtPathCode(Index)), "_").ToList
                    Select Case UCase(H)
                        ' Words starting with ( are appended after a space without replacing any
                        ' existing word.
                        Case "("
                            ExtPathCode(Index) &= " " & Replace(element, "\", "")
                        Case "G"
                            MsgBox("工事中")
                        Case "M"
                            MsgBox("工事中")
                        Case Else
                            ' The word replaces the first existing word whose text before its
                            ' first backslash equals H, or else is added at the end. For example,
                            ' if the split entry holds F\100 and S\50, element F\200 yields "F200
                            ' S50".
                            Dim CheckFlg As Boolean = True
                            For j = 0 To UBound(List.ToArray)
                                If Split(List(j), "\")(0) = H Then
                                    List(j) = element
                                    CheckFlg = False
                                    Exit For
                                End If
                            Next
                            If CheckFlg Then List.Add(element)
                            ' Words are joined with spaces and all backslashes removed, so what
                            ' this method stores holds no backslash.
                            ExtPathCode(Index) = Replace(Join(List.ToArray, " "), "\", "")
                    End Select
                End If
            Next
            RefreshOutPut()

        End If

    End Sub

    ''' <summary>
    ''' Clears IncH and/or IncV at the selected point, chosen by Geom.FlgTurn and Geom.Order. When
    ''' that flag is already clear, it asks whether to clear it for every later point instead.
    ''' </summary>
    Private Sub ActAbs()

        Dim Index = GetIndex()
        If Index = -1 Then Exit Sub

        ' An index past the last point has no IncH or IncV entry, so only TgrAbsH or TgrAbsV is
        ' cleared. Select Case True runs the first case that is True: FlgTurn with Order clears
        ' TgrAbsH, FlgTurn alone clears TgrAbsV, and without FlgTurn TgrAbsH is cleared.
        If Index > UBound(PickPnt.ToArray) Then
            Select Case True
                Case Geom.FlgTurn And Geom.Order
                    TgrAbsH = False
                Case Geom.FlgTurn
                    TgrAbsV = False
                Case Else
                    TgrAbsH = False
            End Select
            Exit Sub
        End If

        ' With FlgTurn, Order picks IncH or IncV alone; without FlgTurn both flags are cleared
        ' together and only IncH decides the branch.
        If Geom.FlgTurn Then
            If Geom.Order() Then
                If Not IncH(Index) Then
                    '解除操作の場合確認なしで終了
                    If Index = UBound(PickPnt.ToArray) Then Exit Sub

                    If MsgBox("以下倣いますか？", vbYesNo, "確認") = vbNo Then Exit Sub

                    SetOld()

                    ' Clears every point after Index; e.g. with 5 points and Index 1, entries 2, 3
                    ' and 4 are cleared and Index itself stays as it was, already clear.
                    For JJ As Integer = Index + 1 To UBound(PickPnt.ToArray)
                        IncH(JJ) = False
                    Next
                Else
                    SetOld()
                    IncH(Index) = False
                End If
            Else
                If Not IncV(Index) Then
                    '解除操作の場合確認なしで終了
                    If Index = UBound(PickPnt.ToArray) Then Exit Sub

                    If MsgBox("以下倣いますか？", vbYesNo, "確認") = vbNo Then Exit Sub

                    SetOld()

                    For JJ As Integer = Index + 1 To UBound(PickPnt.ToArray)
                        IncV(JJ) = False
                    Next
                Else
                    SetOld()
                    IncV(Index) = False
                End If
            End If
        Else
            If Not IncH(Index) Then
                '解除操作の場合確認なしで終了
                If Index = UBound(PickPnt.ToArray) Then Exit Sub

                If MsgBox("以下倣いますか？", vbYesNo, "確認") = vbNo Then Exit Sub

                SetOld()

                ' Both flags are cleared for each later point, even though only IncH(Index) was
                ' tested.
                For JJ As Integer = Index + 1 To UBound(PickPnt.ToArray)
                    IncH(JJ) = False
                    IncV(JJ) = False
                Next
            Else
                SetOld()
                IncH(Index) = False
                IncV(Index) = False
            End If
        End If

        ' Reached only when a flag changed; each earlier Exit Sub skips the refresh.
        RefreshOutPut()

    End Sub

    ''' <summary>
    ''' Works like ActAbs on the other axis and ignores FlgTurn: Order selects IncV, otherwise IncH.
    ''' A set flag is cleared at Index, and a clear flag leads to the confirm-and-propagate path.
    ''' </summary>
    Private Sub ActAbs2nd()

        Dim Index = GetIndex()
        If Index = -1 Then Exit Sub

        ' Past the last point only TgrAbsV (when Order) or TgrAbsH is cleared, and Geom.FlgTurn is
        ' not consulted.
        If Index > UBound(PickPnt.ToArray) Then
            If Geom.Order() Then
                TgrAbsV = False
            Else
                TgrAbsH = False
            End If
            Exit Sub
        End If

        If Geom.Order() Then
            If IncV(Index) Then
                SetOld()
                IncV(Index) = False
            Else
                '解除操作の場合確認なしで終了
                If Index = UBound(PickPnt.ToArray) Then Exit Sub

                If MsgBox("以下倣いますか？", vbYesNo, "確認") = vbNo Then Exit Sub

                SetOld()

                ' Runs from Index + 1 to the last point, since the flag at Index is already clear.
                For JJ As Integer = Index + 1 To UBound(PickPnt.ToArray)
                    IncV(JJ) = False
                Next
            End If
        Else
            If IncH(Index) Then
                SetOld()
                IncH(Index) = False
            Else
                '解除操作の場合確認なしで終了
                If Index = UBound(PickPnt.ToArray) Then Exit Sub

                If MsgBox("以下倣いますか？", vbYesNo, "確認") = vbNo Then Exit Sub

                SetOld()

                For JJ As Integer = Index + 1 To UBound(PickPnt.ToArray)
                    IncH(JJ) = False
                Next
            End If
        End If

        RefreshOutPut()

    End Sub

End Class
