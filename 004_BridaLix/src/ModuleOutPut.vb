''' <summary>
''' Keeps the picked points of the output program in index-aligned lists: the point, the horizontal
''' and vertical incremental flags, the path code string, the selected alternative and the extra
''' code, so one index addresses one block. Every editing routine except SetBlock calls SetOld first
''' to push a copy of all six lists; UndoAct pops and restores the copy, and DelOld discards it.
''' SetPathCode and SetPickPnt build a block's tab-separated path code alternatives by testing which
''' drawn entities on enabled layers pass through both the previous point and the current one.
''' GetKeiroNCD_Clm and GetZahyouNCD_Clm format one block as a text line. The insert routines and
''' RefreshOutPut rebuild PntList.RichTextBox1 from those lines and colour its keywords.
''' </summary>
Module ModuleOutPut
    '座標配列
    Public PickPnt As List(Of Point2D)
    ''' <summary>
    ''' Undo stack of point lists filled by SetOld, with the most recent copy last; entries at the
    ''' same index in the other *_Old lists belong to the same snapshot and are pushed and popped
    ''' together.
    ''' </summary>
    Public PickPnt_Old As List(Of List(Of Point2D))
    ''' <summary>
    ''' True means the horizontal value of the block at this index is written incrementally (from
    ''' the previous point) instead of absolutely from the offset origin; the output functions read
    ''' it as AbsH = Not IncH(i).
    ''' </summary>
    Public IncH As List(Of Boolean)
    Public IncH_Old As List(Of List(Of Boolean))
    Public IncV As List(Of Boolean)
    Public IncV_Old As List(Of List(Of Boolean))
    ''' <summary>
    ''' Default flag pair for a new point when no earlier point is used as the source; the insert
    ''' routines store these values directly into IncH and IncV.
    ''' </summary>
    Public TgrAbsH As Boolean
    Public TgrAbsV As Boolean

    '経路コード配列
    Public PathCode As List(Of String)
    Public PathCode_Old As List(Of List(Of String))

    ''' <summary>
    ''' Index into the tab-separated alternatives of the PathCode entry at the same position; the
    ''' output functions treat -1 as 0, and SetPathCode resets it to 0 whenever it recomputes the
    ''' alternatives.
    ''' </summary>
    Public PathCodeSelect As List(Of Integer)
    Public PathCodeSelectOLD As List(Of List(Of Integer))

    ''' <summary>
    ''' Extra code appended after the path part of a line by GetKeiroNCD_Clm; the insert routines
    ''' start it as an empty string, and a block-level placeholder &lt;KeyDepth&gt; inside it is
    ''' resolved on output.
    ''' </summary>
    Public ExtPathCode As List(Of String)
    Public ExtPathCode_Old As List(Of List(Of String))

    ''' <summary>
    ''' Template bodies registered by SetXacPutOn: CRLF-joined lines of tab-separated X, Y, an
    ''' optional path code and optional extra code; PutOnName at the same index holds the template's
    ''' first line.
    ''' </summary>
    Public PutOnXac As List(Of String)
    Public PutOnName As List(Of String)

    Public PutOnXac2 As List(Of String)
    Public PutOnName2 As List(Of String)

    ''' <summary>
    ''' ID of the template most recently placed by SetPutOn; it is set only after the template's
    ''' blocks have actually been inserted.
    ''' </summary>
    Public LastPutOn As Integer

    ''出力エディタおよび座標配列に一点追加
    Public Sub SetPickPntAndPathCode(Pnt As Point2D, VarCode As String, Optional tId As Integer = -1, Optional VarSelect As Integer = 0)
        ' A tId of -1 means insert at the current NcdIndex; any other value is used as the list
        ' position for every parallel list.
        If tId = -1 Then
            tId = NcdIndex
        End If
        ' The snapshot must be taken before the first Insert, so an undo returns to the state
        ' without this block.
        SetOld()
        PickPnt.Insert(tId, Pnt)
        Dim Tgr() As Boolean = {TgrAbsH, TgrAbsV}
        ' The flags are copied from the block before tId only when tId is inside the old IncH
        ' range. Example: with 3 blocks, tId 2 copies the flags of block 1, while tId 3 (append)
        ' takes TgrAbsH/TgrAbsV because 3 exceeds UBound 2. IncH has not been inserted into yet,
        ' so its count is still the old one.
        If tId <= UBound(IncH.ToArray) And tId <> 0 Then
            Tgr = {IncH(tId - 1), IncV(tId - 1)}
        End If
        IncH.Insert(tId, Tgr(0))
        IncV.Insert(tId, Tgr(1))
        ' The caller's path code is stored as given; neither this block nor the following one is
        ' recomputed by SetPathCode here.
        PathCode.Insert(tId, VarCode)
        PathCodeSelect.Insert(tId, VarSelect)
        ExtPathCode.Insert(tId, "")
        With PntList.RichTextBox1
            Dim Pos As String = ""
            ' The whole editor text is rebuilt, one line per block, in path form or coordinate
            ' form depending on PntList.TgrPath.
            For i As Integer = 0 To UBound(PickPnt.ToArray)
                If PntList.TgrPath Then
                    Pos &= Trim(GetKeiroNCD_Clm(i)) & vbLf
                Else
                    Pos &= Trim(GetZahyouNCD_Clm(i)) & vbLf
                End If
            Next
            .Text = Pos
            '============Color
            ActColorRTB()
            '============
            Dim index As Integer = PntList.SrcHeadIndex(tId + 1)
            .SelectionStart = index
            PntList.IndexChange()
        End With

    End Sub


    ''指定されたIDにブロックを上書き（Actionなし）
    Public Sub SetBlock(Pnt As Point2D, VarCode As String, Optional Tgt As Integer = -1, Optional PCS As Integer = 0)
        ' Performs the same insertion as SetPickPntAndPathCode but without SetOld, without a text
        ' rebuild and without moving the caret, so a caller that needs undo or an updated editor
        ' must take care of these itself.
        If Tgt = -1 Then
            Tgt = NcdIndex
        End If
        PickPnt.Insert(Tgt, Pnt)
        Dim Tgr() As Boolean = {TgrAbsH, TgrAbsV}
        If Tgt <= UBound(IncH.ToArray) And Tgt <> 0 Then
            Tgr = {IncH(Tgt - 1), IncV(Tgt - 1)}
        End If
        IncH.Insert(Tgt, Tgr(0))
        IncV.Insert(Tgt, Tgr(1))
        PathCode.Insert(Tgt, VarCode)
        PathCodeSelect.Insert(Tgt, PCS)
        ExtPathCode.Insert(Tgt, "")
    End Sub


    Public Sub SetPickPnt(Var As Point2D)
        ' The insert position comes from the editor's current index, not from NcdIndex.
        Dim Index As Integer = PntList.GetIndex
        SetOld()
        PickPnt.Insert(Index, Var)
        Dim Tgr() As Boolean = {TgrAbsH, TgrAbsV}
        ' Unlike the other insert routines, any nonzero Index copies the previous block's flags,
        ' including an append at the end; only index 0 uses TgrAbsH/TgrAbsV.
        If Index <> 0 Then
            Tgr = {IncH(Index - 1), IncV(Index - 1)}
        End If
        IncH.Insert(Index, Tgr(0))
        IncV.Insert(Index, Tgr(1))
        '================================================='
        Dim VarList As New List(Of String)
        ' Candidates from drawn entities are collected only when a previous point exists; at index
        ' 0 the code list ends up as just "0".
        If Index <> 0 Then
            Dim Tgt As Point2D = PickPnt(Index - 1)
            For Each Obj As EntDraw In PictEnt
                ' An entity is considered only if its layer is listed in EnhLayer and it passes
                ' CheckOnPnt for both the previous point and the new point.
                If EnhLayer.IndexOf(Obj.Layer) <> -1 Then
                    If Obj.CheckOnPnt(Tgt) AndAlso Obj.CheckOnPnt(Var) Then
                        'Lineなら
                        Select Case UCase(Obj.EntType)
                            ' A line through both points offers code "1", added once no matter how
                            ' many lines match.
                            Case "LINE"
                                Dim VarStr As String = "1"
                                If VarList.IndexOf(VarStr) = -1 Then VarList.Add(VarStr)
                            Case "ARC"                      '方法を左右に 半径あれば表記.　半径のニアイコールチェックをかませ値はNewに半径があればそれをつかい、なければ算出して採用
                                ' When EqCheck reports the two points at distance 0, an arc adds
                                ' no candidate.
                                If EqCheck(Var.Distance(Tgt), 0) Then

                                Else
                                    '可能なオリジナル座標系の始点角度
                                    Dim StartAng As Double = AngMod(Obj.StartAngle)
                                    '終点から見た始点角
                                    Dim TgtTgtStartAng As Double = GetAng(Tgt.X - Obj.Pos(0).X, Tgt.Y - Obj.Pos(0).Y)
                                    ' Both angles are lifted by a full turn when they fall below
                                    ' the arc start angle (less the ErrRng * 0.001 tolerance), so
                                    ' both are measured in one turn beginning at StartAng.
                                    ' Example: StartAng 5.0 rad, previous point at 0.2 rad becomes
                                    ' about 6.48, current point at 5.5 stays, so the current angle
                                    ' is smaller and the code becomes "2".
                                    If TgtTgtStartAng < (StartAng - ErrRng * 0.001) Then
                                        TgtTgtStartAng += Math.PI * 2
                                    End If
                                    '終点から見た現在座標角
                                    Dim VarVeloAng As Double = GetAng(Var.X - Obj.Pos(0).X, Var.Y - Obj.Pos(0).Y)
                                    If VarVeloAng < (StartAng - ErrRng * 0.001) Then
                                        VarVeloAng += Math.PI * 2
                                    End If
                                    ' Ang is the signed sweep from the previous point to the new
                                    ' point; its sign chooses code 2 (negative) or 3, and its size
                                    ' chooses the parameter form below.
                                    Dim Ang As Double = VarVeloAng - TgtTgtStartAng
                                    Dim VarStr As String = "3"
                                    If VarVeloAng < TgtTgtStartAng Then VarStr = "2"
                                    ' Sweeps under half a turn (plus tolerance) are written with
                                    ' the radius, e.g. "3,R7.5"; longer sweeps use the centre
                                    ' offset instead.
                                    If Math.Abs(Ang) < (Math.PI + ErrRng * 0.001) Then
                                        VarStr &= ",R" & Obj.Radius
                                    Else
                                        ' The arithmetic runs before the & concatenation, so the
                                        ' value is the centre minus the previous point. Example:
                                        ' centre (10,0) and previous point (15,0) give ",H-5" and
                                        ' ",V0".
                                        VarStr &= ",H" & Obj.Pos(0).X - Tgt.X
                                        VarStr &= ",V" & Obj.Pos(0).Y - Tgt.Y
                                    End If
                                    If VarList.IndexOf(VarStr) = -1 Then VarList.Add(VarStr)
                                End If
                            Case "CIRCLE"
                                ' diffAng is the angle from the previous point to the circle
                                ' centre minus the angle of the chord to the new point, normalised
                                ' to [0, 2π); values below π put the centre counter-clockwise of
                                ' the travel direction.
                                Dim StartAng As Double = GetAng(Var.X - Tgt.X, Var.Y - Tgt.Y)  '終点から見た現在座標角
                                Dim diffAng As Double = GetAng(Obj.Pos(0).X - Tgt.X, Obj.Pos(0).Y - Tgt.Y) - StartAng
                                If diffAng < 0 Then
                                    diffAng += Math.PI * 2
                                End If
                                Dim RVarStr As String = "R" & Obj.Radius
                                Dim VarStr As String = "H" & Obj.Pos(0).X - Tgt.X & ",V" & Obj.Pos(0).Y - Tgt.Y
                                ' Coinciding points give no chord direction, so both codes are
                                ' offered with the centre offset form.
                                If EqCheck(Var.Distance(Tgt), 0) Then
                                    If VarList.IndexOf("3," & RVarStr) = -1 Then VarList.Add("3," & VarStr)
                                    If VarList.IndexOf("2," & VarStr) = -1 Then VarList.Add("2," & VarStr)
                                Else
                                    ' A centre on the chord line (diffAng at π within the scaled
                                    ' EqCheck, or exactly 0) puts the "2" form with the radius
                                    ' first.
                                    If EqCheck(diffAng * 1000, Math.PI * 1000) Or diffAng = 0 Then
                                        If VarList.IndexOf("2," & RVarStr) = -1 Then VarList.Add("2," & RVarStr)
                                        If VarList.IndexOf("3," & VarStr) = -1 Then VarList.Add("3," & RVarStr)
                                    ElseIf diffAng > Math.PI Then
                                        If VarList.IndexOf("2," & RVarStr) = -1 Then VarList.Add("2," & RVarStr)
                                        If VarList.IndexOf("3," & VarStr) = -1 Then VarList.Add("3," & VarStr)
                                    Else
                                        ' Example: previous (0,0), new (10,0), centre (5,5): chord
                                        ' angle 0, centre angle π/4, so diffAng 0.785 < π and the
                                        ' list gets "3,R" plus the radius (about 7.07), then
                                        ' "2,H5,V5".
                                        If VarList.IndexOf("3," & RVarStr) = -1 Then VarList.Add("3," & RVarStr)
                                        If VarList.IndexOf("2," & VarStr) = -1 Then VarList.Add("2," & VarStr)
                                    End If
                                End If

                        End Select
                    End If
                End If
            Next
        End If

        ' Code "0" is always available, added after any entity-based codes.
        If VarList.IndexOf("0") = -1 Then VarList.Add("0")
        ' Code "1" is added when the Add_G1 setting (default "ON") is on and a previous point
        ' exists, even when no line passes through both points.
        If UCase(GetCnf("Add_G1", "ON")) = "ON" And Index <> 0 Then
            If VarList.IndexOf("1") = -1 Then VarList.Add("1")
        End If
        'Listをソート
        Dim VarList2 As New List(Of String)
        ' Arc codes (leading digit 2 or 3) are moved ahead of all others, each group keeping its
        ' found order, so the default selection 0 picks an arc when one was found. Example: {"1",
        ' "3,R5", "0"} becomes "3,R5", "1", "0".
        For i As Integer = 0 To VarList.Count - 1
            Dim tI As Integer = Val(VarList(i).Substring(0, 1))
            If tI = 2 Or tI = 3 Then
                VarList2.Add(VarList(i))
            End If
        Next
        For i As Integer = 0 To VarList.Count - 1
            Dim tI As Integer = Val(VarList(i).Substring(0, 1))
            If tI <> 2 And tI <> 3 Then
                VarList2.Add(VarList(i))
            End If
        Next
        ' The alternatives are stored tab-joined; PathCodeSelect starts at 0, the first
        ' alternative.
        PathCode.Insert(Index, Join(VarList2.ToArray, vbTab))
        PathCodeSelect.Insert(Index, 0)
        ExtPathCode.Insert(Index, "")
        ' When the block was inserted before existing blocks, the next block now follows a
        ' different point, so its path code is recomputed.
        If Index <> UBound(PickPnt.ToArray) Then
            SetPathCode(Index + 1)
        End If
        '================================================='
        With PntList.RichTextBox1
            Dim Pos As String = ""
            For i As Integer = 0 To UBound(PickPnt.ToArray)
                If PntList.TgrPath Then
                    Pos &= Trim(GetKeiroNCD_Clm(i)) & vbLf
                Else
                    Pos &= Trim(GetZahyouNCD_Clm(i)) & vbLf
                End If
            Next
            .Text = Pos
            '===============================================================================
            ActColorRTB()
            '===============================================================================
            Dim index2 As Integer = PntList.SrcHeadIndex(Index + 1)
            .SelectionStart = index2
            PntList.IndexChange()
        End With


        '================================================='
    End Sub

    Public Sub SetPoints(Var() As Point2D)
        ' All points go in as one run starting at the editor's current index, under a single
        ' snapshot, so one undo removes the whole run.
        Dim Index As Integer = PntList.GetIndex()
        SetOld()
        Dim Tgr() As Boolean = {TgrAbsH, TgrAbsV}
        ' Every point in the run gets the flags of the block before the run, or the TgrAbs
        ' defaults at index 0 or when appending.
        If Index <= UBound(IncH.ToArray) And Index <> 0 Then
            Tgr = {IncH(Index - 1), IncV(Index - 1)}
        End If
        GetOffSetXY()
        For i As Integer = 0 To UBound(Var)
            Dim PutVar As Point2D = Var(i)
            Dim PutId As Integer = Index + i
            PickPnt.Insert(PutId, PutVar)
            IncH.Insert(PutId, Tgr(0))
            IncV.Insert(PutId, Tgr(1))
            ' A placeholder "0" is inserted first because SetPathCode assigns by index and exits
            ' if the index is past the end of PathCode; it is then overwritten at once.
            PathCode.Insert(PutId, "0")
            PathCodeSelect.Insert(PutId, 0)
            SetPathCode(PutId)
            ' ExtPathCode is inserted after SetPathCode, which only reads the point lists and
            ' writes PathCode and PathCodeSelect.
            ExtPathCode.Insert(PutId, "")
            ' After the last point, the block that followed the run is recomputed because its
            ' previous point is now the run's last point.
            If i = UBound(Var) Then
                If PutId <> UBound(PickPnt.ToArray) Then
                    SetPathCode(PutId + 1)
                End If
            End If
        Next
        With PntList.RichTextBox1
            Dim DispText As String = ""
            For i As Integer = 0 To UBound(PickPnt.ToArray)
                If PntList.TgrPath Then
                    DispText &= Trim(GetKeiroNCD_Clm(i)) & vbLf
                Else
                    DispText &= Trim(GetZahyouNCD_Clm(i)) & vbLf
                End If
            Next
            .Text = DispText
            ActColorRTB()
            ' The caret goes to position Index + Var.Count, just after the inserted run.
            Dim index2 As Integer = PntList.SrcHeadIndex(Index + Var.Count)
            .SelectionStart = index2
            PntList.IndexChange()
        End With
    End Sub

    Public Sub SetPutOn(ID As Integer, Pnt As Point2D)
        ' An ID of -1 or one past the registered templates does nothing and pushes no snapshot.
        If ID = -1 Or ID > PutOnName.Count - 1 Then
            Exit Sub
        End If

        '座標情報テキストの解析
        Dim LineStr() As String = Split(PutOnXac(ID), vbCrLf)
        Dim PntVar As New List(Of Point2D)
        Dim IncHVar As New List(Of Boolean)
        Dim IncVVar As New List(Of Boolean)
        Dim PathCodeVar As New List(Of String)
        Dim PathSelect As New List(Of Integer)
        Dim ExtCodeVar As New List(Of String)
        For Each LineStr1 As String In LineStr
            Dim VarLine() As String = Split(LineStr1, vbTab)
            If UBound(VarLine) < 1 Then Continue For '座標のない行（空の結果）
            Dim Var As New Point2D
            ' Template coordinates are relative to Pnt; Val reads only the leading number, so a
            ' trailing "i" does not affect the value. Example: "5i" and "-2" at Pnt (100,50) give
            ' (105,48).
            Var.SetXY(Val(VarLine(0)) + Pnt.X, Val(VarLine(1)) + Pnt.Y)
            PntVar.Add(Var)
            ' A trailing "i" or "I" on a coordinate column marks that axis incremental for the
            ' block.
            IncHVar.Add(LCase(VarLine(0).Substring(Len(VarLine(0)) - 1)) = "i")
            IncVVar.Add(LCase(VarLine(1).Substring(Len(VarLine(1)) - 1)) = "i")
            If UBound(VarLine) >= 2 Then
                ' A missing or blank path column defaults to "0" and "1" as alternatives; a "/" in
                ' the template separates alternatives and becomes the tab used in PathCode.
                Dim PC1 As String = "0" & vbTab & "1"
                If Trim(VarLine(2)) <> "" Then
                    PC1 = Replace(VarLine(2), "/", vbTab)
                End If
                PathCodeVar.Add(PC1)
            Else
                PathCodeVar.Add("0" & vbTab & "1")
            End If
            PathSelect.Add(0)
            If UBound(VarLine) >= 3 Then
                ExtCodeVar.Add(VarLine(3))
            Else
                ExtCodeVar.Add("")
            End If

        Next

        ' A template with no usable lines leaves everything untouched, and the snapshot below is
        ' not taken.
        If PntVar.Count = 0 Then
            Exit Sub
        End If

        ' The snapshot is taken only after parsing succeeded, so a failed placement leaves no undo
        ' entry.
        SetOld()
        Dim Index As Integer = NcdIndex
        '座標データのセット
        PickPnt.InsertRange(Index, PntVar)
        IncH.InsertRange(Index, IncHVar)
        IncV.InsertRange(Index, IncVVar)
        PathCode.InsertRange(Index, PathCodeVar)
        PathCodeSelect.InsertRange(Index, PathSelect)
        ExtPathCode.InsertRange(Index, ExtCodeVar)
        ' Index now points just past the inserted run; the template blocks keep their own codes,
        ' and only the following block is recomputed, SetPathCode exiting when there is none.
        Index = Index + PntVar.Count

        SetPathCode(Index)

        RefreshOutPut()
        ' The caret is placed at the line after the inserted run.
        PntList.RichTextBox1.SelectionStart = PntList.SrcHeadIndex(Index)
        PntList.IndexChange()
        LastPutOn = ID
    End Sub

    Public Sub SetPathCode(ID As Integer)
        ' An ID past the end is ignored, so callers may pass one past the last index without
        ' checking.
        If PathCode Is Nothing OrElse PathCode.Count - 1 < ID Then
            Exit Sub
        End If
        Dim CurrentPnt As Point2D = PickPnt(ID)
        ' For the first block the offset origin stands in for the previous point, so entities
        ' through the origin and the first point give it arc or line codes.
        Dim StPnt As Point2D = GetOffSetXY()
        If ID <> 0 Then
            StPnt = PickPnt(ID - 1)
        End If
        '=========================================
        Dim VarList As New List(Of String)
        For Each Obj As EntDraw In PictEnt
            If EnhLayer.IndexOf(Obj.Layer) <> -1 Then
                ' Only entities on EnhLayer layers passing CheckOnPnt for both the previous and
                ' the current point add candidates, with the same code rules as in SetPickPnt.
                If Obj.CheckOnPnt(CurrentPnt) AndAlso Obj.CheckOnPnt(StPnt) Then
                    'Lineなら
                    Select Case UCase(Obj.EntType)
                        Case "LINE"
                            If VarList.IndexOf("1") = -1 Then VarList.Add("1")
                        Case "ARC"                      '方法を左右に 半径あれば表記.　半径のニアイコールチェックをかませ値はNewに半径があればそれをつかい、なければ算出して採用
                            If EqCheck(CurrentPnt.Distance(StPnt), 0) Then

                            Else
                                '可能なオリジナル座標系の始点角度
                                Dim StartAng As Double = Obj.StartAngle
                                '終点から見た始点角
                                Dim TgtTgtStartAng As Double = GetAng(StPnt.X - Obj.Pos(0).X, StPnt.Y - Obj.Pos(0).Y)
                                If TgtTgtStartAng < (StartAng - ErrRng * 0.001) Then
                                    TgtTgtStartAng += Math.PI * 2
                                End If
                                '終点から見た現在座標角
                                Dim VarVeloAng As Double = GetAng(CurrentPnt.X - Obj.Pos(0).X, CurrentPnt.Y - Obj.Pos(0).Y)
                                If VarVeloAng < (StartAng - ErrRng * 0.001) Then
                                    VarVeloAng += Math.PI * 2
                                End If
                                Dim Ang As Double = VarVeloAng - TgtTgtStartAng
                                Dim VarStr As String = "3"
                                If VarVeloAng < TgtTgtStartAng Then VarStr = "2"
                                If Math.Abs(Ang) < (Math.PI + ErrRng * 0.001) Then
                                    VarStr &= ",R" & Obj.Radius
                                Else
                                    VarStr &= ",H" & Obj.Pos(0).X - StPnt.X
                                    VarStr &= ",V" & Obj.Pos(0).Y - StPnt.Y
                                End If
                                If VarList.IndexOf(VarStr) = -1 Then VarList.Add(VarStr)
                            End If
                        Case "CIRCLE"
                            Dim StartAng As Double = GetAng(CurrentPnt.X - StPnt.X, CurrentPnt.Y - StPnt.Y)  '終点から見た現在座標角
                            Dim diffAng As Double = GetAng(Obj.Pos(0).X - StPnt.X, Obj.Pos(0).Y - StPnt.Y) - StartAng
                            If diffAng < 0 Then
                                diffAng += Math.PI * 2
                            End If
                            Dim RVarStr As String = "R" & Obj.Radius
                            Dim VarStr As String = "H" & Obj.Pos(0).X - StPnt.X & ",V" & Obj.Pos(0).Y - StPnt.Y
                            If EqCheck(CurrentPnt.Distance(StPnt), 0) Then
                                If VarList.IndexOf("3," & RVarStr) = -1 Then VarList.Add("3," & VarStr)
                                If VarList.IndexOf("2," & VarStr) = -1 Then VarList.Add("2," & VarStr)
                            Else
                                If EqCheck(diffAng * 1000, Math.PI * 1000) Or diffAng = 0 Then
                                    If VarList.IndexOf("2," & RVarStr) = -1 Then VarList.Add("2," & RVarStr)
                                    If VarList.IndexOf("3," & VarStr) = -1 Then VarList.Add("3," & RVarStr)
                                ElseIf diffAng > Math.PI Then
                                    If VarList.IndexOf("2," & RVarStr) = -1 Then VarList.Add("2," & RVarStr)
                                    If VarList.IndexOf("3," & VarStr) = -1 Then VarList.Add("3," & VarStr)
                                Else
                                    If VarList.IndexOf("3," & RVarStr) = -1 Then VarList.Add("3," & RVarStr)
                                    If VarList.IndexOf("2," & VarStr) = -1 Then VarList.Add("2," & VarStr)
                                End If
                            End If

                    End Select
                End If
            End If
        Next

        ' Code "0" is always present, and "1" is added for any block but the first when the Add_G1
        ' setting is "ON".
        If VarList.IndexOf("0") = -1 Then VarList.Add("0")
        If UCase(GetCnf("Add_G1", "ON")) = "ON" And ID <> 0 Then
            If VarList.IndexOf("1") = -1 Then VarList.Add("1")
        End If
        'Listをソート
        Dim PathVar As New List(Of String)
        ' Arc codes (2 or 3) come first so that the reset selection 0 picks an arc when one
        ' exists.
        For i As Integer = 0 To VarList.Count - 1
            Dim tI As Integer = Val(VarList(i).Substring(0, 1))
            If tI = 2 Or tI = 3 Then
                PathVar.Add(VarList(i))
            End If
        Next
        For i As Integer = 0 To VarList.Count - 1
            Dim tI As Integer = Val(VarList(i).Substring(0, 1))
            If tI <> 2 And tI <> 3 Then
                PathVar.Add(VarList(i))
            End If
        Next
        ' The block is overwritten in place and its selection reset to 0, so an alternative chosen
        ' earlier is not kept.
        PathCode(ID) = Join(PathVar.ToArray, vbTab)
        PathCodeSelect(ID) = 0
    End Sub
    Public Sub SetOld()
        ' With no points nothing is pushed, so the first insert into an empty list has no snapshot
        ' and undoing it goes through UndoAct's empty-stack branch.
        If PickPnt.Count = 0 Then Exit Sub
        ' The stacks are created on first use; all six always grow together so one index addresses
        ' one snapshot.
        If PickPnt_Old Is Nothing Then PickPnt_Old = New List(Of List(Of Point2D))
        If IncH_Old Is Nothing Then IncH_Old = New List(Of List(Of Boolean))
        If IncV_Old Is Nothing Then IncV_Old = New List(Of List(Of Boolean))
        If PathCode_Old Is Nothing Then PathCode_Old = New List(Of List(Of String))
        If PathCodeSelectOLD Is Nothing Then PathCodeSelectOLD = New List(Of List(Of Integer))
        If ExtPathCode_Old Is Nothing Then ExtPathCode_Old = New List(Of List(Of String))
        ' ToList gives each snapshot its own list, so later inserts and removes on the live
        ' lists do not change it.
        PickPnt_Old.Add(PickPnt.ToList)
        IncH_Old.Add(IncH.ToList)
        IncV_Old.Add(IncV.ToList)
        PathCode_Old.Add(PathCode.ToList)
        PathCodeSelectOLD.Add(PathCodeSelect.ToList)
        ExtPathCode_Old.Add(ExtPathCode.ToList)
    End Sub
    Public Sub UndoAct()
        ' With no snapshot available, undo clears all six lists and the editor instead of
        ' restoring.
        If PickPnt_Old Is Nothing Then
            If PickPnt Is Nothing = False Then
                PickPnt = New List(Of Point2D)
                IncH = New List(Of Boolean)
                IncV = New List(Of Boolean)
                PathCode = New List(Of String)
                PathCodeSelect = New List(Of Integer)
                ExtPathCode = New List(Of String)
                PntList.RichTextBox1.Clear()
                RefreshOutPut()
                PictRevAct(Nothing)
            End If
        ElseIf PickPnt_Old.Count = 0 Then
            If PickPnt Is Nothing = False Then
                PickPnt = New List(Of Point2D)
                IncH = New List(Of Boolean)
                IncV = New List(Of Boolean)
                PathCode = New List(Of String)
                PathCodeSelect = New List(Of Integer)
                ExtPathCode = New List(Of String)
                PntList.RichTextBox1.Clear()
                RefreshOutPut()
                PictRevAct(Nothing)
            End If
        Else
            ' The top snapshot lists become the live lists and are removed from every stack, so
            ' the stacks shrink by one in step.
            Dim index As Integer = PickPnt_Old.Count - 1
            PickPnt = PickPnt_Old(index)
            PickPnt_Old.RemoveAt(index)
            IncH = IncH_Old(index)
            IncH_Old.RemoveAt(index)
            IncV = IncV_Old(index)
            IncV_Old.RemoveAt(index)
            PathCode = PathCode_Old(index)
            PathCode_Old.RemoveAt(index)
            PathCodeSelect = PathCodeSelectOLD(index)
            PathCodeSelectOLD.RemoveAt(index)
            ExtPathCode = ExtPathCode_Old(index)
            ExtPathCode_Old.RemoveAt(index)
            ' The editor text and the picture are refreshed from the restored lists.
            RefreshOutPut()
            PictRevAct(Nothing)
        End If
    End Sub
    Public Sub DelOld()
        ' Discards the most recent snapshot without restoring it; at least one snapshot must
        ' exist, because with an empty stack Index is -1 and RemoveAt throws.
        Dim Index As Integer = PickPnt_Old.Count - 1
        PickPnt_Old.RemoveAt(Index)
        IncH_Old.RemoveAt(Index)
        IncV_Old.RemoveAt(Index)
        PathCode_Old.RemoveAt(Index)
        PathCodeSelectOLD.RemoveAt(Index)
        ExtPathCode_Old.RemoveAt(Index)
    End Sub
    ''指定されたIDのデータを削除し、後続データの経路コードを更新
    Public Sub RemoveBlock(Optional ID As Integer = -1)
        ' An ID of -1 means the block at NcdIndex; an ID past the end does nothing and pushes no
        ' snapshot.
        If ID = -1 Then ID = NcdIndex
        If PickPnt Is Nothing OrElse PickPnt.Count - 1 < ID Then
            Exit Sub
        End If
        SetOld()

        PickPnt.RemoveAt(ID)
        IncH.RemoveAt(ID)
        IncV.RemoveAt(ID)
        PathCode.RemoveAt(ID)
        PathCodeSelect.RemoveAt(ID)
        ExtPathCode.RemoveAt(ID)
        ' The block that moved into position ID now follows a different point, so its path code is
        ' recomputed; this is skipped when the last block was removed.
        If ID <= PickPnt.Count - 1 Then
            SetPathCode(ID)
        End If
        RefreshOutPut()
        PictRevAct(Nothing)
    End Sub

    Private Sub ActColorRTB()
        Dim Tgt As RichTextBox = PntList.RichTextBox1
        ' Redraw is suspended around the many selection changes so the colouring happens in one
        ' repaint.
        SuspendRedraw(Tgt)
        ' With FlgTurn, the two incremental axis keys are coloured together with their numbers;
        ' otherwise the G90 and G91 words get separate colours.
        If Geom.FlgTurn Then
            KeyColorAct(Tgt, Geom.KeyIncArray()(0), Color.Gold)
            KeyColorAct(Tgt, Geom.KeyIncArray()(1), Color.Gold)
        Else
            WordColorAct(Tgt, "G90", Color.LightSkyBlue)
            WordColorAct(Tgt, "G91", Color.Gold)
        End If
        ' A space is appended to each path code so a code is coloured only where a space follows
        ' it, not where it begins a longer word.
        WordColorAct(Tgt, Geom.CrtPathCodeArray()(0) & " ", Color.Pink)
        WordColorAct(Tgt, Geom.CrtPathCodeArray()(1) & " ", Color.LightCyan)
        WordColorAct(Tgt, Geom.CrtPathCodeArray()(2) & " ", Color.LightGreen)
        WordColorAct(Tgt, Geom.CrtPathCodeArray()(3) & " ", Color.LightGreen)
        ResumeRedraw(Tgt)
    End Sub

    Public Sub RefreshOutPut()
        Dim Target As RichTextBox = PntList.RichTextBox1
        Dim DispText As String = ""
        ' The current line index is read before the text is replaced, so the caret can be put back
        ' on the same line.
        Dim Index As Integer = PntList.GetIndex()
        If PickPnt Is Nothing Then
        Else
            SuspendRedraw(Target)
            For i As Integer = 0 To UBound(PickPnt.ToArray)
                If PntList.TgrPath Then
                    DispText &= Trim(GetKeiroNCD_Clm(i)) & vbLf
                Else
                    DispText &= Trim(GetZahyouNCD_Clm(i)) & vbLf
                End If
            Next
            Target.Text = DispText
            Target.SelectionLength = 0
            Dim index2 As Integer = 0
            ' The caret offset is the sum of the lengths of the first Index lines plus one for
            ' each vbLf. Example: lines "G90 X0" and "G91 X5" with Index 2 give 7 + 7 = 14; an
            ' Index beyond the line count puts the caret at the end.
            If Index <> 0 Then
                Dim CutStr() As String = Split(Target.Text, vbLf)
                If UBound(CutStr) < Index Then
                    index2 = Len(DispText)
                Else
                    For i As Integer = 0 To Index - 1
                        index2 += Len(CutStr(i)) + 1
                    Next
                End If
            End If
            ActColorRTB()
            Target.SelectionStart = index2
            ResumeRedraw(Target)
            PntList.IndexChange()
        End If
    End Sub

#Region "座標出力"
    ''経路情報文字列取得
    Public Function GetKeiroNCD_Clm(VarID As Integer) As String
        '変数設定
        Dim CrtPC As String   '現在経路コード
        Dim ExtPC As String
        Dim KeiroVar As String = ""

        ' The offset origin is subtracted from absolute coordinates and is the previous point for
        ' the first block in incremental mode.
        Dim OffSet() As Double = GetOffSet()
        ' In FlgTurn mode each axis gets its own absolute or incremental key from IncH/IncV, and
        ' no G90/G91 word is written.
        If Geom.FlgTurn Then
            Dim XYName() As String = Geom.KeyAbsArray()
            Dim CrtPosition() As Double = PickPnt(VarID).GetArrXY()
            Dim StPosition() As Double = GetOffSet()
            If VarID <> 0 Then
                StPosition = PickPnt(VarID - 1).GetArrXY()
            End If
            Dim IsAbs() As Boolean = {Not IncH(VarID), Not IncV(VarID)}
            Dim VC As New List(Of String)
            ' PathCode holds tab-separated alternatives, each a code number followed by optional
            ' comma-separated R, H or V parameters, such as "3,R5" or "2,H-5,V0".
            Dim PC() As String = Split(PathCode(VarID), vbTab)
            Dim PC2 As New List(Of String)
            For i As Integer = 0 To UBound(PC)
                Dim apnd() As String = Split(PC(i), ",")
                ' The code number indexes Geom.CrtPathCodeArray; a number beyond its range falls
                ' back to entry 1.
                Dim tIndex As Integer = Val(apnd(0))
                Dim apnd2 As String = Geom.CrtPathCodeArray()(1)
                If UBound(Geom.CrtPathCodeArray) >= tIndex Then apnd2 = Geom.CrtPathCodeArray()(tIndex)
                If UBound(apnd) > 0 Then
                    Dim XYName2() As String = Geom.KeyExtArray()
                    Dim AxisRng() As Single = Geom.AxisRngArr()
                    For n As Integer = 0 To UBound(apnd)
                        ' R is written as is, while H and V are scaled by AxisRngArr and written
                        ' with the keys from KeyExtArray.
                        Select Case UCase(apnd(n)).Substring(0, 1)
                            Case "R"
                                apnd2 &= " R" & NumNC(Val(apnd(n).Substring(1)))
                            Case "H"
                                apnd2 &= " " & XYName2(0)
                                apnd2 &= NumNC(Val(apnd(n).Substring(1)) * AxisRng(0))
                            Case "V"
                                ' When Order is False the V parameter is placed right after the
                                ' code word and before the rest, matching the reversed axis order
                                ' of the coordinates.
                                If Geom.Order Then
                                    apnd2 &= " " & XYName2(1)
                                    apnd2 &= NumNC(Val(apnd(n).Substring(1)) * AxisRng(1))
                                Else
                                    Dim Cat() As String = Split(apnd2, " ")
                                    apnd2 = Join({Cat(0), XYName2(1) & NumNC(Val(apnd(n).Substring(1)) * AxisRng(1)), Cat(1)}, " ")
                                End If

                        End Select
                    Next
                End If
                PC2.Add(apnd2)
            Next
            PC = PC2.ToArray

            ' A single alternative is used directly; otherwise PathCodeSelect picks one (-1
            ' meaning 0). Splitting on spaces leaves the code word in PC(0) and its parameters
            ' after it.
            If PC.Count = 1 Then
                PC = Split(PC(0), " ")
            Else
                Dim tmpIndex As Integer = PathCodeSelect(VarID)
                If tmpIndex = -1 Then tmpIndex = 0
                PC = Split(PC(tmpIndex), " ")
            End If
            RefStringLngth(PC(0), 5)  'PC(0)の整形(5桁区切りスペース)
            VC.Add(PC(0))
            ' Absolute axes print position minus offset; incremental axes print the difference
            ' from the previous point, both scaled. Example: offset (100,50), point (110,45),
            ' scale 1: absolute gives 10 and -5; incremental from (105,45) gives 5 and 0.
            For i As Integer = 0 To UBound(XYName)
                If IsAbs(i) Then
                    CrtPosition(i) -= OffSet(i)
                    XYName(i) &= NumNC(CrtPosition(i) * Geom.AxisRngArr()(i))
                Else
                    XYName(i) = Geom.KeyIncArray()(i)
                    XYName(i) &= NumNC((CrtPosition(i) - StPosition(i)) * Geom.AxisRngArr()(i))
                End If
                RefStringLngth(XYName(i), DlmLen)
            Next
            ' With Order False the two axis words are swapped, so the second axis is printed
            ' first.
            If Geom.Order = False Then
                Array.Reverse(XYName)
            End If
            For Each Str As String In XYName
                VC.Add(Str)
            Next

            ' Parameters such as R or centre offsets follow the coordinates, each with a trailing
            ' space.
            If PC.Count > 1 Then
                For i As Integer = 1 To UBound(PC)
                    VC.Add(PC(i) & " ")
                Next
            End If
            KeiroVar = Join(VC.ToArray, "")
        Else
            '直線ならば
            Dim XYName() As String = Geom.KeyAbsArray()
            ' Outside FlgTurn mode only IncH decides between G90 and G91, and that choice applies
            ' to both axes.
            Dim AbsH As Boolean = Not IncH(VarID)
            Dim AxisRng() As Single = Geom.AxisRngArr()
            If AbsH Then
                KeiroVar = "G90 "
                Dim ppnt() As Double = PickPnt(VarID).GetArrXY()
                For i As Integer = 0 To UBound(XYName)
                    XYName(i) &= NumNC((ppnt(i) - OffSet(i)) * AxisRng(i))
                Next
            Else
                KeiroVar = "G91 "
                Dim ppnt() As Double = PickPnt(VarID).GetArrXY()
                Dim StPosition() As Double = GetOffSet()
                If VarID <> 0 Then
                    StPosition = PickPnt(VarID - 1).GetArrXY()
                End If
                For i As Integer = 0 To UBound(XYName)
                    XYName(i) &= NumNC((ppnt(i) - StPosition(i)) * AxisRng(i))
                Next
            End If
            If Geom.Order = False Then
                Array.Reverse(XYName)
            End If
            CrtPC = PathCode(VarID)
            Dim CrtPCSp() As String = Split(CrtPC, vbTab)
            Dim CrtPCSp2 As New List(Of String)
            For i As Integer = 0 To UBound(CrtPCSp)
                Dim apnd() As String = Split(CrtPCSp(i), ",")
                Dim apnd2 As String = Geom.CrtPathCodeArray()(1)
                ' As in the FlgTurn branch, a code number beyond CrtPathCodeArray falls back to
                ' entry 1.
                If UBound(Geom.CrtPathCodeArray) >= Val(apnd(0)) Then apnd2 = Geom.CrtPathCodeArray()(Val(apnd(0)))
                If UBound(apnd) > 0 Then
                    Dim XYName2() As String = Geom.KeyExtArray()
                    Dim AxisRng2() As Single = Geom.AxisRngArr()
                    ' Parameters start at position 1, after the code number.
                    For n As Integer = 1 To UBound(apnd)
                        Select Case UCase(apnd(n).Substring(0, 1))
                            Case "R"
                                apnd2 &= " R" & NumNC(Val(apnd(n).Substring(1)))
                            Case "H"
                                apnd2 &= " " & XYName2(0)
                                apnd2 &= NumNC(Val(apnd(n).Substring(1)) * AxisRng2(0))
                            Case "V"
                                If Geom.Order Then
                                    apnd2 &= " " & XYName2(1)
                                    apnd2 &= NumNC(Val(apnd(n).Substring(1)) * AxisRng2(1))
                                Else
                                    Dim Cat() As String = Split(apnd2, " ")
                                    apnd2 = Cat(0) & " " & XYName2(1) & NumNC(Val(apnd(n).Substring(1)) * AxisRng2(1))
                                    apnd2 &= " " & Cat(1)
                                End If
                        End Select
                    Next
                End If
                CrtPCSp2.Add(apnd2)
            Next
            CrtPCSp = CrtPCSp2.ToArray
            ' The selected alternative is split into the code word and its parameter words, with
            ' -1 treated as 0.
            If CrtPCSp.Count = 1 Then
                CrtPCSp = Split(CrtPCSp(0), " ")
            Else
                Dim tmpIndex As Integer = PathCodeSelect(VarID)
                If tmpIndex = -1 Then tmpIndex = 0
                CrtPCSp = Split(CrtPCSp(tmpIndex), " ")
            End If
            ' The fixed-width columns are the G90/G91 word and the code word padded to 5, and each
            ' coordinate word padded to DlmLen; longer words are not cut.
            RefStringLngth(KeiroVar, 5)
            RefStringLngth(CrtPCSp(0), 5)
            RefStringLngth(XYName(0), DlmLen)
            RefStringLngth(XYName(1), DlmLen)
            ' The line order is the mode word, the code word, the coordinates, then the
            ' parameters.
            KeiroVar &= CrtPCSp(0) & Join(XYName, "")

            If CrtPCSp.Count > 1 Then
                For i As Integer = 1 To UBound(CrtPCSp)
                    KeiroVar &= CrtPCSp(i) & " "
                Next
            End If
        End If
        ' Trailing and leading spaces are trimmed unless the text ends with two spaces, in which
        ' case the padding is kept for now.
        If Len(KeiroVar) >= 2 AndAlso StrReverse(KeiroVar).Substring(0, 2) <> "  " Then
            KeiroVar = Trim(KeiroVar)
        End If
        ' The extra code goes through SeparateClm, then loses backslashes, turns underscores into
        ' spaces, and loses the space after "@" and "<"; it is joined to the line with exactly one
        ' space.
        If ExtPathCode(VarID) <> "" Then
            ExtPC = SeparateClm(ExtPathCode(VarID))        'その他コード取得
            ExtPC = Replace(ExtPC, "\", "")
            ExtPC = Replace(ExtPC, "_", " ")
            ExtPC = Replace(ExtPC, "@ ", "@")
            ExtPC = Replace(ExtPC, "< ", "<")
            If StrReverse(KeiroVar).Substring(0, 1) = " " Then
                KeiroVar &= ExtPC
            Else
                KeiroVar &= " " & ExtPC
            End If
        End If
        ' With Geom.KeyDepth set, every <KeyDepth> tag is replaced by it; when it is empty, each
        ' tag is removed together with the word that follows it. Example: "G1 X0 <KeyDepth>-2.0
        ' F100" becomes "G1 X0  F100" (10 is the tag length).
        If KeiroVar.IndexOf("<KeyDepth>") <> -1 Then
            If Geom.KeyDepth = "" Then
                While KeiroVar.IndexOf("<KeyDepth>") <> -1
                    Dim indexKeyDepth As Integer = KeiroVar.IndexOf("<KeyDepth>")
                    Dim aptKeyDepth As String = KeiroVar.Substring(0, indexKeyDepth)
                    Dim aptKeyDepth2 As String = KeiroVar.Substring(indexKeyDepth + 10)
                    Dim VarSplit() As String = Split(aptKeyDepth2, " ")
                    Dim VarSkip As Integer = 0
                    Dim GetVal As String = VarSplit(VarSkip)
                    aptKeyDepth2 = aptKeyDepth2.Substring(Len(GetVal))
                    KeiroVar = Trim(aptKeyDepth & aptKeyDepth2)
                End While
            Else
                KeiroVar = Replace(KeiroVar, "<KeyDepth>", Geom.KeyDepth)
            End If
        End If
        Return Trim(KeiroVar)
    End Function

    ''' <summary>
    ''' Builds the coordinate-only form of a block: no path code, parameters or extra code, using
    ''' the same offset, scale and axis-order rules as GetKeiroNCD_Clm.
    ''' </summary>
    Public Function GetZahyouNCD_Clm(VarID As Integer) As String

        '変数宣言・初期化
        Dim RevOrder As Boolean = Not Geom.Order
        Dim KeiroVar As String = ""
        Dim MojiLengthRegulation As Integer = 5

        '=========
        Dim OffSet() As Double = GetOffSet()
        ' In FlgTurn mode each axis picks its absolute or incremental key separately and no
        ' G90/G91 word is written.
        If Geom.FlgTurn Then
            Dim XYName() As String = Geom.KeyAbsArray()
            Dim XYINC() As String = Geom.KeyIncArray()
            Dim AxisRng() As Single = Geom.AxisRngArr()
            Dim CrtPosition() As Double = PickPnt(VarID).GetArrXY()
            Dim PrePosition() As Double = GetOffSet()
            If VarID <> 0 Then
                PrePosition = PickPnt(VarID - 1).GetArrXY()
            End If
            Dim IsAbs() As Boolean = {Not IncH(VarID), Not IncV(VarID)}
            For i As Integer = 0 To UBound(XYName)
                If IsAbs(i) Then
                    CrtPosition(i) -= OffSet(i)
                    XYName(i) &= NumNC(CrtPosition(i) * AxisRng(i))
                Else
                    XYName(i) = XYINC(i)
                    CrtPosition(i) -= PrePosition(i)
                    XYName(i) &= NumNC(CrtPosition(i) * AxisRng(i))
                End If
                ' Each axis word is right-padded with spaces to DlmLen; a longer word is kept
                ' whole.
                Dim StrLength As Integer = DlmLen - Len(XYName(i))
                If StrLength > 0 Then XYName(i) &= StrDup(StrLength, " ")

            Next
            If RevOrder Then
                Array.Reverse(XYName)
            End If

            KeiroVar = Join(XYName, "")
        Else
            '直線ならば
            Dim XYName() As String = Geom.KeyAbsArray()
            Dim AbsH As Boolean = Not IncH(VarID)
            Dim AxisRng() As Single = Geom.AxisRngArr()
            If AbsH Then
                KeiroVar = "G90"
                ' The mode word is padded to MojiLengthRegulation (5) characters, e.g. "G90" plus
                ' two spaces.
                KeiroVar &= StrDup(MojiLengthRegulation - Len(KeiroVar), " ")
                Dim ppnt() As Double = PickPnt(VarID).GetArrXY()
                For i As Integer = 0 To UBound(XYName)
                    ppnt(i) -= OffSet(i)
                    XYName(i) &= NumNC(ppnt(i) * AxisRng(i))
                    Dim tmpL As Integer = DlmLen - Len(XYName(i))
                    If tmpL > 0 Then
                        XYName(i) &= StrDup(tmpL, " ")
                    End If
                Next
            Else
                KeiroVar = "G91"
                KeiroVar &= StrDup(MojiLengthRegulation - Len(KeiroVar), " ")
                Dim ppnt() As Double = PickPnt(VarID).GetArrXY()
                Dim StPosition() As Double = GetOffSet()
                If VarID <> 0 Then
                    StPosition = PickPnt(VarID - 1).GetArrXY()
                End If
                For i As Integer = 0 To UBound(XYName)
                    ppnt(i) -= StPosition(i)
                    XYName(i) &= NumNC(ppnt(i) * AxisRng(i))
                    Dim tmpL As Integer = DlmLen - Len(XYName(i))
                    If tmpL > 0 Then
                        XYName(i) &= StrDup(tmpL, " ")
                    End If
                Next
            End If
            If RevOrder Then
                Array.Reverse(XYName)
            End If

            KeiroVar &= Join(XYName, "")
        End If
        Return Trim(KeiroVar)
    End Function

    ''X座標（オフセット設定したUCSにおけるX座標を出力）
    Public Function ZahyouX(ID As Integer) As String
        ' Absolute X in the selected offset frame, scaled by the first AxisRngArr factor; IncH is
        ' not consulted.
        Dim VarX As Double = (PickPnt(ID).GetArrXY()(0) - GetOffSet()(0)) * Geom.AxisRngArr()(0)
        Return NumNC(VarX)
    End Function
    ''Y座標（オフセット設定したUCSにおけるY座標を出力）
    Public Function ZahyouY(ID As Integer) As String
        Dim VarY As Double = (PickPnt(ID).GetArrXY()(1) - GetOffSet()(1)) * Geom.AxisRngArr()(1)
        Return NumNC(VarY)
    End Function
    ''増分値X座標（オフセット設定したUCSにおけるX座標を出力）
    Public Function ZahyouIncX(ID As Integer) As String
        ' Incremental X is measured from the previous point, or from the offset origin for the
        ' first block, whatever IncH says.
        Dim VarX As Double = GetOffSet()(0)
        If ID > 0 Then
            VarX = PickPnt(ID - 1).X
        End If
        Return NumNC((PickPnt(ID).X - VarX) * Geom.AxisRngArr()(0))
    End Function
    ''増分値Y座標（オフセット設定したUCSにおけるY座標を出力）
    Public Function ZahyouIncY(ID As Integer) As String
        Dim VarY As Double = GetOffSet()(1)
        If ID > 0 Then
            VarY = PickPnt(ID - 1).Y
        End If
        Return NumNC((PickPnt(ID).Y - VarY) * Geom.AxisRngArr()(1))
    End Function


#End Region



    Public Sub ActSendKey()

        ' The keys go only to the first process that has a window title and whose lower-case name
        ' is listed in SendApp.
        For Each Pr As Process In Process.GetProcesses
            If Pr.MainWindowTitle <> "" Then
                Dim pName As String = LCase(Pr.ProcessName) 'プロセス名を指定
                If SendApp.ToList.IndexOf(pName) <> -1 Then
                    Dim SendPnt As New Point2D
                    Dim Ofs() As Double = GetOffSet()
                    ' The snapped point is converted to the selected offset frame before scaling.
                    SendPnt.X = SnapPnt.X - Ofs(0)
                    SendPnt.Y = SnapPnt.Y - Ofs(1)

                    ' The absolute keys are used; with Order False the second axis word comes
                    ' first, and CRLF ends the line.
                    Dim tmpStr As String = Geom.KeyAbsArray()(0) & NumNC(SendPnt.X * Geom.AxisRngArr()(0))
                    If Geom.Order Then
                        tmpStr &= " " & Geom.KeyAbsArray()(1) & NumNC(SendPnt.Y * Geom.AxisRngArr()(1))
                    Else
                        tmpStr = Geom.KeyAbsArray()(1) & NumNC(SendPnt.Y * Geom.AxisRngArr()(1)) & " " & tmpStr
                    End If
                    tmpStr &= vbCrLf
                    ' When Caps Lock is on, the whole text is sent in lower case.
                    If Control.IsKeyLocked(Keys.CapsLock) Then
                        tmpStr = LCase(tmpStr)
                    End If
                    AppActivate(Pr.Id) '該当Windowをアクティブに
                    ' Each character is sent with its own SendWait call, followed by a 30 ms
                    ' pause.
                    For Each chr As Char In tmpStr
                        SendKeys.SendWait(chr)
                        System.Threading.Thread.Sleep(30)
                    Next
                    ' Focus goes back to MyPict, and the routine ends after the first matching
                    ' process.
                    MyPict.Activate()
                    Exit Sub
                End If
            End If
        Next
        ' The message box appears only when no listed process with a window was found.
        MsgBox("プロセスが見つかりませんでした ('Д')")
    End Sub
    Private ReadOnly Property SendApp As String()
        Get
            ' The "SendApp" setting (default "notepad") is a comma-separated list, lower-cased so
            ' it can be compared with Process.ProcessName, which has no file extension.
            Return Split(LCase(GetCnf("SendApp", "notepad")), ",")
        End Get
    End Property


    Public Sub SetXacPutOn(VarXac As String)
        ' CRLF is reduced to LF first so both line-ending styles split the same way.
        VarXac = Replace(VarXac, vbCrLf, vbLf)
        Dim Line() As String = Split(VarXac, vbLf)
        Dim VarList As New List(Of String)
        ' The first line becomes the template name; if it also contains a tab it is kept as a data
        ' line too.
        Dim VarName As String = Line(0)
        For Each VarLine As String In Line
            ' Only non-blank lines containing a tab are kept; they are stored CRLF-joined, the
            ' separator SetPutOn splits on.
            If Trim(VarLine) <> "" AndAlso VarLine.IndexOf(vbTab) <> -1 Then    '文字列が存在 AND タブが存在（ただのテキスト行でないもの
                VarList.Add(VarLine)
            End If
        Next
        Dim ApndXac As String = Join(VarList.ToArray, vbCrLf)
        ' Both lists are created on first use and grow together, so one ID addresses a name and
        ' its body.
        If PutOnName Is Nothing Then PutOnName = New List(Of String)
        PutOnName.Add(VarName)
        If PutOnXac Is Nothing Then PutOnXac = New List(Of String)
        PutOnXac.Add(ApndXac)
    End Sub

    Public Sub KeyColorAct(VarRTB As RichTextBox, VarKey As String, VarColor As Color, Optional BackTgr As Boolean = False)

        Dim DispText As String = VarRTB.Text
        ' Empty text or an empty key does nothing.
        If DispText = "" Or VarKey = "" Then
            Exit Sub
        End If
        Dim Word As String = DispText
        Dim TgtLength As Integer = Len(DispText)
MainLoop:
        While True
            ' Each pass finds the key, blanks the text up to its first character so the next
            ' search moves on, then scans while the characters are digits, "-" or "."; a space
            ' ends the scan.
            Dim Index As Integer = Word.IndexOf(VarKey)
            If Index = -1 Or Index = TgtLength Then
                Exit Sub
            Else
                Word = StrDup(Index + 1, " ") & Word.Substring(Index + 1)
                Dim secondLoop As Integer = Index + 1
                While True
                    Dim ChkStr As String = Trim(Word.Substring(secondLoop, 1))
                    '指定文字列に当たった
                    If IsNumeric(ChkStr) = False And ChkStr <> "-" And ChkStr <> "." Then
                        ' The span from the key to the end of the number is coloured; when no
                        ' number follows, the span length is 1 and nothing is coloured. Example:
                        ' in "U-1.5 W2" with key "U", the scan stops at position 5 and "U-1.5" is
                        ' coloured.
                        Dim Lng As Integer = secondLoop - Index
                        If Lng <> 1 Then
                            With VarRTB
                                .SelectionStart = Index
                                .SelectionLength = Lng
                                If BackTgr Then
                                    .SelectionBackColor = VarColor
                                Else
                                    .SelectionColor = VarColor
                                End If
                            End With
                        End If
                        ' The scanned part is blanked too, and the search starts over from the
                        ' top.
                        Word = StrDup(secondLoop, " ") & Word.Substring(secondLoop)
                        GoTo MainLoop
                    End If
                    secondLoop += 1
                End While
            End If
        End While
    End Sub

    ''単語ごとにカラーを着色
    Public Sub WordColorAct(VarRTB As RichTextBox, VarKey As String, VarColor As Color, Optional BackTgr As Boolean = False)
        Dim DispText As String = VarRTB.Text
        If DispText = "" Or VarKey = "" Then
            Exit Sub
        End If

        ' InStr returns a 1-based position in the remaining text, turned here into a 0-based index
        ' in the full text; the search resumes after each match, so overlapping matches are not
        ' coloured.
        Dim VarL As Integer = Len(VarKey)
        Dim VarP As Long = 0
        While True
            Dim index As Long = InStr(DispText.Substring(VarP), VarKey)
            If index = 0 Then
                Exit While
            Else
                index = VarP + index - 1
            End If
            With VarRTB
                .SelectionStart = index
                .SelectionLength = VarL
                If BackTgr Then
                    .SelectionBackColor = VarColor
                Else
                    .SelectionColor = VarColor
                End If
            End With
            VarP = index + VarL
        End While
    End Sub

    ''' <summary>
    ''' Colours each outermost bracket span, nested brackets included, using a depth counter.
    ''' Example: "(A(B))C" with "(" and ")" colours positions 0 to 5. An unclosed span is coloured
    ''' from its opening bracket to the end.
    ''' </summary>
    Public Sub KakkoColorAct(Tgt As RichTextBox, VarChrKai As String, VarChrToji As String, VarColor As Color)
        Dim VarTgt As String = Tgt.Text
        Dim Kakko As Integer = 0
        Dim KakkoIndex As Long = -1
        Dim KakkoLength As Integer = 0
        For i As Long = 0 To Len(VarTgt) - 1
            Dim CrtChr As String = VarTgt.Substring(i, 1)
            If CrtChr = VarChrKai Then
                If Kakko = 0 Then
                    Kakko = 1
                    KakkoIndex = i
                    KakkoLength = 1
                Else
                    Kakko += 1
                    KakkoLength += 1
                End If
            ElseIf CrtChr = VarChrToji Then
                Kakko -= 1
                KakkoLength += 1
                If Kakko = 0 Then
                    Tgt.SelectionStart = KakkoIndex
                    Tgt.SelectionLength = KakkoLength
                    Tgt.SelectionColor = VarColor
                    KakkoLength = 0
                End If
            Else
                If Kakko <> 0 Then
                    KakkoLength += 1
                End If
            End If
        Next
        If Kakko > 0 Then
            Tgt.SelectionStart = KakkoIndex
            Tgt.SelectionLength = KakkoLength
            Tgt.SelectionColor = VarColor
        End If
    End Sub


#Region "座標計算"
#Region "補助関数"
    ''' <summary>
    ''' Pads every Dlm-separated column to Keta characters and joins the columns with no separator;
    ''' longer columns are left whole. Example: "ab" tab "c" with Keta 3 gives "ab c  ".
    ''' </summary>
    Private Sub LenSpl(ByRef Var As String, Keta As Integer, Optional Dlm As String = vbTab)
        Dim Clms() As String = Split(Var, Dlm)
        For tmpID As Integer = 0 To UBound(Clms)
            Dim tmpLngth As Integer = Keta - Len(Clms(tmpID))
            If tmpLngth > 0 Then
                Dim Pad As String = StrDup(tmpLngth, Chr(32))
                Clms(tmpID) &= Pad
            End If
        Next
        Var = Join(Clms, "")
    End Sub
    ''' <summary>
    ''' Right-pads with spaces to VarDlm characters and never truncates.
    ''' </summary>
    Private Sub RefStringLngth(ByRef Var As String, VarDlm As Integer)
        Dim tmpLength As Integer = VarDlm - Len(Var)
        If tmpLength > 0 Then Var &= StrDup(tmpLength, " ")
    End Sub
#End Region
    ''指定のXYが起算点に対しどの座標になる（オフセット座標の配列、XY配列の順序に対応）を返す
    Public Function GetArrayDoubleXY(VarXY As Point2D) As Double()
        Dim VarRng() As Single = Geom.AxisRngArr()                                                       '軸範囲取得
        ' The console values are divided by the axis scale so that after subtracting and
        ' multiplying, the console value itself is the zero point. Example: text "10", scale 2, X
        ' 8: offset 5, result (8 - 5) * 2 = 6.
        Dim OffSetDown() As Double = {Val(MyConsole.TextBox1.Text) / VarRng(0), Val(MyConsole.TextBox2.Text) / VarRng(1)}      '起算点XY設定
        Dim VarX As Double = (VarXY.X - OffSetDown(0)) * VarRng(0)           '計算値
        Dim VarY As Double = (VarXY.Y - OffSetDown(1)) * VarRng(1)
        ' The result is built as {Y, X} and reversed to {X, Y} when Order is True.
        Dim VarRet() As Double = {VarY, VarX}
        If Geom.Order Then
            Array.Reverse(VarRet)
        End If
        Return VarRet
    End Function

    Public Sub AddOffSet(Var() As Double, Optional VarCaption As String = "Unkuown")
        ' PictUCS and the combo box grow together, so a combo index selects the matching PictUCS
        ' entry; the new entry is selected at once.
        Dim tXY As New Point2D
        tXY.X = Var(0)
        tXY.Y = Var(1)
        PictUCS.Add(tXY)
        MyConsole.ComboBox1.Items.Add(VarCaption)
        Dim Index As Integer = MyConsole.ComboBox1.Items.Count - 1
        MyConsole.ComboBox1.SelectedIndex = Index
    End Sub
    Public Function GetOffSet() As Double()
        ' The offset comes from the combo box's selected index, so an item must be selected.
        Dim VarXY As Point2D = PictUCS(MyConsole.ComboBox1.SelectedIndex)
        Return {VarXY.X, VarXY.Y}
    End Function
    Public Function GetOffSetXY() As Point2D
        Dim VarXY As New Point2D
        Dim VarD() As Double = GetOffSet()
        VarXY.X = VarD(0)
        VarXY.Y = VarD(1)
        Return VarXY
    End Function

    Public Function GetAng(VarX As Double, VarY As Double) As Double
        ' Maps Atan2's range (-π, π] to [0, 2π). Example: (0, -1) gives -π/2 + 2π = 3π/2.
        Return (Math.Atan2(VarY, VarX) + Math.PI * 2) Mod (Math.PI * 2)
    End Function
#End Region

    Public Function GetOutPutPath(VarPath As String) As String
        Dim RetPath As String = VarPath
        ' Desktop aliases (including empty, "-" and "Auto"), "AppPath"/"Files" and the document
        ' aliases map to fixed folders; any other value must be an existing directory, and the
        ' user is asked again until one is entered.
        Select Case RetPath
            Case "デスクトップ", "Desktop", "ﾃﾞｽｸﾄｯﾌﾟ", "Auto", "", "-"
                RetPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            Case "AppPath", "Files"
                RetPath = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & IO.Path.DirectorySeparatorChar & "Files"
            Case "マイドキュメント", "ﾏｲﾄﾞｷｭﾒﾝﾄ", "MyDocument"
                RetPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Case Else
                While Not IO.Directory.Exists(RetPath)
                    RetPath = InputStr("有効なフォルダパスを入力してください", Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), ImeMode.NoControl)
                End While
        End Select
        Return RetPath
    End Function

End Module
