' Holds the program's shared state as module-wide fields (configuration, geometry, drawing lists
' and the open console forms) and the helpers that work on it. The central text path is
' SeparateClm, which rewrites one NC line into sections joined by "_", with "\" between a word's
' letters and its value. The two modal-omit routines, StyleOMD and FixNC split on those marks and
' then strip them out again. Around that sit number formatting (NumNC, used by ArraySnapValue and
' EvaluateFormula), tolerance checks against ErrRng, path resolution, an index-to-RGB table and
' window layout. OpenConsole creates MyPict, MyConsole and PntList, so it must have run before
' PictRevAct, EnhLayer, ArraySnapValue or NcdIndex, which dereference those fields.
Imports System.Text.RegularExpressions
Imports System.IO


Module Common

#Region "---<<< P U B L I C >>>---"

    'Config Define
    '------------------------------------------------------------
    Public Config As FormConfig             'Config Control :USE SUB GetCnf(VarKey), SilentSetCnf(VarKey, VarSet)
    Public TgrDebug As Boolean              'Programmer Debug ON/OFF
    Public MyHistory As ClsHistory          'History Store Control
    Public BackGroundFilePath As String     'BackGround FilePathName
    '------------------------------------------------------------


    'Picture Define
    '------------------------------------------------------------
    Public PictEnt As List(Of EntDraw)      'Draw List [Line, Arc...etc]
    Public PictCross As List(Of Point2D)    'Draw List [CROSS]
    Public PictLayer As List(Of String)     'Draw List [LAYER]
    Public PictUCS As List(Of Point2D)      'Draw List [UCS]
    '------------------------------------------------------------


    'Maic Class Defain
    '------------------------------------------------------------
    Public Geom As Geometry               'Geom Class :
    '------------------------------------------------------------


    'Help Console Define
    '------------------------------------------------------------
    Public HelpCaption As List(Of String)   'Help
    Public HelpIndex As List(Of Integer)    'Help
    Public HelpString As String             'Help
    Public HelpConsole As FormHelp          'Help Console :USE SUB SetHelpPos(VarCaptionID), FormHelp Class
    '------------------------------------------------------------


    'Console Define
    '------------------------------------------------------------
    Public MyPict As FormDraw               'Draw Window
    Public MenuConsole As FormMenu          'Menu Console
    Public MyConsole As OpConsole           'Operation Console
    Public SnapConsole As PictPopup
    Public PntList As FormPntList           'Point List

    '------------------------------------------------------------

    'Point Hold Flag Init
    '------------------------------------------------------------
    Public ErrRng As Double                 'Error Range
    ''' <summary>
    ''' Chooses the style NumNC writes numbers in; the examples are at the branch inside NumNC.
    ''' </summary>
    Public TgrOmit As Boolean               'Omit Trigger
    Public AutoSaveCnf As Boolean
    Public DlmLen As Integer
    Public HangPnt As Point2D               'Hanging Point
    ''' <summary>
    ''' Read by ArraySnapValue, which turns it into axis values measured from the origin typed into
    ''' the operation console.
    ''' </summary>
    Public SnapPnt As Point2D               'Snap Point
    Public PicTool As List(Of String)
    Public DatVend As List(Of String)
    Public DatCapt As List(Of String)
    Public ToolsAddOn As List(Of String)

    'Modal Group Table
    '------------------------------------------------------------
    Public TurnModal() As Integer = {1, 1, 1, 1, 0, 0, -1, 0, 0, 0, 0, 0, -1, -1, -1, -1, -1, 16, 16, 16, 6, 6, 9, 9, -1, 8, 8, 0, 0, 0, 0, 0, 1, -1, 1, 1, 1, 1, 1, 1, 7, 7, 7, 23, 23, -1, -1, -1, -1, 23, 0, -1, 0, 0, 14, 14, 14, 14, 14, 14, 0, 15, 15, 15, 15, 0, 12, 12, 4, 4, 0, 0, 0, 0, 0, 0, 0, -1, -1, -1, 10, 10, 10, 10, 10, 10, -1, 10, 10, 10, 1, -1, 1, 5, 1, -1, 2, 2, 5, 5}
    ''' <summary>
    ''' Mill counterpart of TurnModal; each omit routine picks one set of tables per call from
    ''' Geom.FlgTurn.
    ''' </summary>
    Public MillModal() As Integer = {1, 1, 1, 1, 0, 0, -1, 0, 0, 0, 0, 0, -1, -1, -1, 17, 17, 2, 2, 2, 6, 6, 4, 4, -1, 19, 19, 0, 0, 0, 0, 0, -1, 1, 1, 1, 1, 0, 0, 0, 7, 7, 7, 8, 8, 0, 0, 0, 0, 8, 11, 11, 0, 0, 14, 14, 14, 14, 14, 14, 0, 15, 15, 15, 15, 0, 12, 12, 16, 16, -1, -1, -1, 9, 9, 1, 9, 1, 1, 1, 9, 9, 9, 9, 9, 9, 9, 9, 9, 9, 3, 3, 0, 5, 5, 5, 13, 13, 10, 10}
    ''' <summary>
    ''' Starting code for each group slot. Both omit routines clone the chosen array, so these
    ''' shared arrays are never changed. A -1 can never equal a parsed code, so that slot starts
    ''' without a current code.
    ''' </summary>
    Public TurnDefaultModal() As Integer = {-1, 0, -1, 97, -1, 69, 99, 21, 40, 25, 22, 80, -1, 67, -1, 54, 64, 18}
    Public MillDefaultModal() As Integer = {-1, 0, 17, 90, 22, 94, 21, 40, -1, -1, 98, 50, 67, 97, 54, 64, 69, 15, -1, 25, -1}
    ''' <summary>
    ''' G-codes that RefModalOmit1st never records and RefModalOmit2nd never drops, even though the
    ''' modal tables also give most of them a group.
    ''' </summary>
    Public TurnOneShotModal() As Integer = {4, 10, 28, 30, 53, 65}
    Public MillOneShotModal() As Integer = {4, 10, 28, 30, 53, 65}

    ''' <summary>
    ''' Win32 message number that turns a window's painting off (wParam 0) or back on (wParam 1);
    ''' used only by SuspendRedraw and ResumeRedraw.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11

    '
    '====================================================================

#End Region


#Region "---<<< F U N C T I O N >>>---"

    'CONFIG Get/Set
    '    Private Readonly <-> PUBLIC
    '--------------------------------------------------
    Public Function GetCnf(ByVal VarKey As String, Optional ByVal VarDefalt As String = "") As Object
        ' Goes straight to the Config form, so that form must exist before any call; VarDefalt is
        ' passed to SearchData unchanged and the Object it returns is left for the caller to
        ' convert.
        Return Config.SearchData(VarKey, VarDefalt)
    End Function
    Public Sub SilentSetCnf(ByVal VarKey As String, ByVal VarSet As String)
        ' Adds the key only when SearchIndex reports it missing (-1). An existing value is never
        ' overwritten, so repeated calls with different values leave the first stored value in
        ' place.
        If Config.SearchIndex(VarKey) = -1 Then Config.AddData(VarKey, VarSet, "")
    End Sub
    '--------------------------------------------------


    'List Shortcut
    '    Private Readonly <-> PUBLIC
    '--------------------------------------------------
    Public Property NcdIndex As Integer
        Get
            ' Both accessors forward to the point-list form, so PntList must already exist
            ' (OpenConsole creates it) before either is used.
            Return PntList.GetIndex
        End Get
        Set(value As Integer)
            PntList.SetIndex(value)
        End Set
    End Property

    '--------------------------------------------------


    'Geometrix Get/Set
    '   Private Readonly <-> PUBLIC
    '--------------------------------------------------  
    Public Function ArraySnapValue() As String()
        ' Converts the drawing-space SnapPnt into the two axis values shown for NC output,
        ' measured from the origin typed into the operation console's two text boxes and scaled by
        ' Geom.AxisRngArr per axis.
        Dim M() As String
        Dim MAxAxis() As Single = Geom.AxisRngArr
        ' The typed origin is first divided by the axis factor and the difference is multiplied
        ' back. For example, factor 2, TextBox1 "10" and SnapPnt.X 8 give (8 - 10 / 2) * 2 = 6,
        ' which NumNC writes as "6." or "6.0". Val reads non-numeric box text as 0.
        Dim MCntPnt() As Double = {Val(MyConsole.TextBox1.Text) / MAxAxis(0), Val(MyConsole.TextBox2.Text) / MAxAxis(1)}
        Dim TempX As String = NumNC((SnapPnt.X - MCntPnt(0)) * MAxAxis(0))
        Dim TempY As String = NumNC((SnapPnt.Y - MCntPnt(1)) * MAxAxis(1))
        ' The pair is built Y first and reversed when Geom.Order is True, while AxisKey reverses
        ' its keys when Order is False. As a result, index i of both arrays refers to the same
        ' axis, so callers can zip them together.
        M = {TempY, TempX}
        If Geom.Order Then Array.Reverse(M)
        Return M
    End Function

    Public Function AxisKey() As String()
        ' Cloned so that the reverse below works on a copy rather than on the array Geom handed
        ' out.
        Dim AxisKeys() As String = CType(Geom.KeyAbsArray.Clone, String())
        If Geom.Order = False Then Array.Reverse(AxisKeys)
        Return AxisKeys
    End Function

    Public Property SelectedUCS As Point2D
        Get
            Return MyUCS
        End Get
        Set(value As Point2D)
            MyUCS = value
        End Set
    End Property
    Private MyUCS As Point2D

    'Layer Functions
    '-------------------------------------------------------------------------
    Public Property EnhLayer As List(Of String)
        Get
            Return EnhLayer_
        End Get

        Set(value As List(Of String))
            ' Stores the list, then makes the console's layer list box select exactly those names
            ' that it contains (names missing from the box are skipped), and finally redraws
            ' through PictRevAct. MyConsole and MyPict must already exist.
            EnhLayer_ = value
            Dim LstBox1 As ListBox = MyConsole.ListBox1
            LstBox1.SelectedItems.Clear()
            For Each LayerName As String In value
                If LstBox1.Items.IndexOf(LayerName) <> -1 Then LstBox1.SelectedItems.Add(LayerName)
            Next
            LstBox1 = Nothing
            PictRevAct()
        End Set
    End Property
    ''' <summary>
    ''' Backing list that AddEnhLayer and ReomveEnhLayer read directly. Assigning to it directly
    ''' skips the list-box sync and the redraw that the property setter performs.
    ''' </summary>
    Public EnhLayer_ As List(Of String)

    Public Sub AddEnhLayer(ByVal TgtLayerName As String)
        ' A new list is built and assigned through EnhLayer instead of adding to EnhLayer_ in
        ' place, so the setter runs and both the list box and the drawing update. A name already
        ' present is ignored, and EnhLayer_ must not be Nothing when this runs.
        If EnhLayer_.IndexOf(TgtLayerName) = -1 Then
            Dim LstTemp As New List(Of String)
            For Each LayerName As String In EnhLayer_
                LstTemp.Add(LayerName)
            Next
            LstTemp.Add(TgtLayerName)
            EnhLayer = LstTemp
        End If
    End Sub

    Public Sub ReomveEnhLayer(ByVal TgtLayerName As String)
        ' Drops every copy of the name, again by assigning a fresh list so that the setter
        ' refreshes the UI. An absent name leaves everything untouched and causes no redraw.
        If EnhLayer_.IndexOf(TgtLayerName) <> -1 Then
            Dim LstTemp As New List(Of String)
            For Each LayerName As String In EnhLayer_
                If LayerName <> TgtLayerName Then LstTemp.Add(LayerName)
            Next
            EnhLayer = LstTemp
        End If
    End Sub

    'Picture Functions
    '--------------------------------------------------
    Public Sub PictRevAct(Optional ByVal VarArea As List(Of Point2D) = Nothing)
        ' With no area given, the picture's current MinEdge–MaxEdge box is used when its diagonal
        ' is longer than ErrRng. A zero-size box leaves VarArea as Nothing, which is then handed
        ' to DrawPict. Because And does not short-circuit, MyPict's edges are read even when an
        ' area is passed in.
        If VarArea Is Nothing And EqCheck(Math.Abs(MyPict.MinEdge.Distance(MyPict.MaxEdge)), 0) = False Then VarArea = {MyPict.MinEdge, MyPict.MaxEdge}.ToList
        MyPict.DrawPict(VarArea)
    End Sub
    '--------------------------------------------------
#End Region


#Region "---<<< NC Design >>>---"

    'Modal Omit Control
    '   Public  Readonly PUB <-> RedActModal <-> TgrModalOmit <-> OMCODE
    '-------------------------------------------------------------------------
    Public Sub RefModalOmit1st(ByRef VarNCD As String)
        'RefModalOmit1st()
        '170707
        'Omit by only duplicate data
        '------------------------------------------
        Dim Row() As String = Split(Replace(VarNCD, vbCrLf, vbLf), vbLf)        'Row(index)
        ' The modal, default and one-shot tables are switched together, so a group slot read from
        ' the modal table always indexes the matching default table.
        Dim TgtModal() As Integer = MillModal
        If Geom.FlgTurn Then TgtModal = TurnModal
        Dim TgtDefaultModal() As Integer = MillDefaultModal
        If Geom.FlgTurn Then TgtDefaultModal = TurnDefaultModal
        Dim TgtOneShotModal() As Integer = MillOneShotModal
        If Geom.FlgTurn Then TgtOneShotModal = TurnOneShotModal
        ' PreModal holds the current code for each group slot and carries over from line to line.
        ' It is cloned so that the default table itself stays unchanged between calls.
        Dim PreModal() As Integer = CType(TgtDefaultModal.Clone, Integer())
        Dim PreX As Double = 0
        Dim PreY As Double = 0
        ' PreX, PreY and PreZ are the last written positions, carried across lines. PreZ starts at
        ' 999999, so the first absolute Z in mill mode differs from it and is kept even when it is
        ' not on the text's first line.
        Dim PreZ As Double = 999999
        '<This method is disability for Cutter Comp(G41,G42)

        For Cnt1st As Integer = 0 To UBound(Row)
            ' Blank lines pass through as they are. Every other line is rebuilt from its sections,
            ' which also normalises its spacing.
            If Trim(Row(Cnt1st)) <> "" Then
                ' After SeparateClm, "G01X10.Y5." reads "G\01_X\10._Y\5.". The two replaces rejoin
                ' names in angle brackets: SeparateClm turns "X<ABC>" into "X\<_ABC\>", and these
                ' two replaces give back "X\<ABC>" as a single section.
                Dim Clm As String = SeparateClm(Row(Cnt1st))
                Clm = Replace(Clm, "<_", "<")
                Clm = Replace(Clm, "\>", ">")
                'The system of NC is Modal System
                '------------------------------------------
                Dim Mrk As String = Clm.Substring(0, 1)
                ' Indent is the part of the raw row before the first occurrence of the separated
                ' line's first character, i.e. its indentation. It is put back in front of the
                ' rebuilt row.
                Dim Indent As String = Row(Cnt1st).Substring(0, Row(Cnt1st).IndexOf(Mrk))
                Dim Sects() As String = Split(Clm, "_")
                Dim MyList As New List(Of String)
                For Cnt2nd As Integer = 0 To UBound(Sects)              'Sects(index) :Data section
                    ' M(0) holds the address letters and M(1) the value. A section without "\" (a
                    ' comment, or a bare THEN) has only M(0), matches no axis key and is kept
                    ' unchanged by the Case Else branches.
                    Dim M() As String = Split(Sects(Cnt2nd), "\")      'M(index) :Spliter
                    If M(0) = "G" Then                                  'G, O
                        ' G words are only recorded here and are always written back. With the
                        ' mill table, "G91" puts 91 into its slot, and because that table gives 90
                        ' the same slot, a later "G90" replaces it. One-shot codes and codes past
                        ' the table's end are not recorded.
                        Dim T As Integer = CInt(Val(M(1)))
                        If TgtOneShotModal.ToList.IndexOf(T) = -1 Then
                            If T <= UBound(TgtModal) Then
                                Dim TT As Integer = TgtModal(T)
                                If TT <> -1 Then PreModal(TT) = T
                            End If
                        End If
                        MyList.Add(Sects(Cnt2nd))
                    Else
                        ' Turn mode drops an absolute axis word equal to the last value (except on
                        ' the text's first line) and an incremental word whose value is zero. A
                        ' kept incremental value is added to the running position, so after
                        ' "X10.", "U5." a later "X15." is dropped.
                        If Geom.FlgTurn Then
                            Dim KeyX As String = Geom.KeyAbsArray()(0)
                            Dim KeyY As String = Geom.KeyAbsArray()(1)
                            Dim KeyXInc As String = Geom.KeyIncArray()(0)
                            Dim KeyYInc As String = Geom.KeyIncArray()(1)
                            Select Case M(0)
                                Case KeyX
                                    If PreX <> Val(M(1)) Or Cnt1st = 0 Then
                                        MyList.Add(Sects(Cnt2nd))
                                        PreX = Val(M(1))
                                    End If
                                Case KeyY
                                    If PreY <> Val(M(1)) Or Cnt1st = 0 Then
                                        MyList.Add(Sects(Cnt2nd))
                                        PreY = Val(M(1))
                                    End If
                                Case KeyXInc
                                    If Val(M(1)) <> 0 Or Cnt1st = 0 Then
                                        MyList.Add(Sects(Cnt2nd))
                                        PreX += Val(M(1))
                                    End If
                                Case KeyYInc
                                    If Val(M(1)) <> 0 Or Cnt1st = 0 Then
                                        MyList.Add(Sects(Cnt2nd))
                                        PreY += Val(M(1))
                                    End If
                                Case Else
                                    MyList.Add(Sects(Cnt2nd))
                            End Select
                        Else
                            ' Mill mode checks X, Y and Z the same way. A line containing "G\91",
                            ' or a current code of 91 in that code's slot, makes the axis words
                            ' incremental: zero values are dropped and kept ones accumulate.
                            ' Otherwise a value equal to the previous one is dropped, so "G01 X10.
                            ' Y5." followed by "X10. Y7." leaves the second line as "Y7.".
                            Dim KeyX As String = Geom.KeyAbsArray()(0)
                            Dim KeyY As String = Geom.KeyAbsArray()(1)
                            Dim KeyZ As String = Geom.KeyDepth

                            Select Case M(0)
                                Case KeyX
                                    ' PreModal starts from the mill default table, whose entry for
                                    ' this slot is 90, so the comparison branch applies until a 91
                                    ' is met.
                                    If Clm.IndexOf("G\91") <> -1 OrElse PreModal(TgtModal(91)) = 91 Then
                                        If Val(M(1)) <> 0 Or Cnt1st = 0 Then
                                            MyList.Add(Sects(Cnt2nd))
                                            PreX += Val(M(1))
                                        End If
                                    Else
                                        If PreX <> Val(M(1)) Or Cnt1st = 0 Then
                                            MyList.Add(Sects(Cnt2nd))
                                            PreX = Val(M(1))
                                        End If
                                    End If
                                Case KeyY
                                    If Clm.IndexOf("G\91") <> -1 OrElse PreModal(TgtModal(91)) = 91 Then
                                        If Val(M(1)) <> 0 Or Cnt1st = 0 Then
                                            MyList.Add(Sects(Cnt2nd))
                                            PreY += Val(M(1))
                                        End If
                                    Else
                                        If PreY <> Val(M(1)) Or Cnt1st = 0 Then
                                            MyList.Add(Sects(Cnt2nd))
                                            PreY = Val(M(1))
                                        End If
                                    End If
                                Case KeyZ
                                    If Clm.IndexOf("G\91") <> -1 OrElse PreModal(TgtModal(91)) = 91 Then
                                        If Val(M(1)) <> 0 Or Cnt1st = 0 Then
                                            MyList.Add(Sects(Cnt2nd))
                                            PreZ += Val(M(1))
                                        End If
                                    Else
                                        If PreZ <> Val(M(1)) Or Cnt1st = 0 Then
                                            MyList.Add(Sects(Cnt2nd))
                                            PreZ = Val(M(1))
                                        End If
                                    End If
                                Case Else
                                    MyList.Add(Sects(Cnt2nd))
                            End Select
                        End If
                    End If
                Next
                ' Kept words are rejoined with single spaces and the "\" marks are removed, so
                ' "G\01_X\10." comes back as "G01 X10.". A line whose words were all dropped keeps
                ' only its indent.
                Row(Cnt1st) = Indent & Replace(Join(MyList.ToArray, " "), "\", "")
            End If

        Next
        ' Lines are always rejoined with CRLF, whatever line ending the input used.
        VarNCD = Join(Row, vbCrLf)
    End Sub

    Public Sub RefModalOmit2nd(ByRef VarNCD As String)
        'RefModalOmit2nd()
        '180105
        'Omit standby G-Code
        '------------------------------------------
        ' Drops a G-code whose modal group already holds it, so a repeated modal code appears
        ' once. The first explicit code of each group is kept even if it matches the default
        ' table. One-shot codes, codes with no group and codes past the table's upper bound are
        ' always kept, and non-G words are never touched. With the mill table, "G01 X1." then "G01
        ' Y2." gives "G01 X1." and "Y2.".
        Dim Row() As String = Split(Replace(VarNCD, vbCrLf, vbLf), vbLf)        'Row(index)
        Dim TgtModal() As Integer = MillModal
        If Geom.FlgTurn Then TgtModal = TurnModal
        Dim TgtDefaultModal() As Integer = MillDefaultModal
        If Geom.FlgTurn Then TgtDefaultModal = TurnDefaultModal
        Dim TgtOneShotModal() As Integer = MillOneShotModal
        If Geom.FlgTurn Then TgtOneShotModal = TurnOneShotModal
        ' One flag per group slot, sized from the modal table, which covers every slot value the
        ' tables use. A flag turns True when its group's first code is kept; only after that is a
        ' code equal to the group's current one dropped.
        Dim ModalCheck() As Boolean = Nothing
        ReDim ModalCheck(UBound(TgtModal))
        Dim PreModal() As Integer = CType(TgtDefaultModal.Clone, Integer())

        For Cnt1st As Integer = 0 To UBound(Row)
            If Trim(Row(Cnt1st)) <> "" Then
                Dim Clm As String = Replace(Replace(SeparateClm(Row(Cnt1st)), "<_", "<"), "\>", ">")
                Dim Mrk As String = Clm.Substring(0, 1)
                Dim Indent As String = Row(Cnt1st).Substring(0, Row(Cnt1st).IndexOf(Mrk))
                Dim Sects() As String = Split(Clm, "_")
                Dim MyList As New List(Of String)
                For Cnt2nd As Integer = 0 To UBound(Sects)
                    Dim trg As String = Split(Sects(Cnt2nd), "\")(0)
                    If trg = "G" Then
                        Dim TT As Integer = CInt(Val(Split(Sects(Cnt2nd), "\")(1)))          'Data section

                        Dim Grp As Integer = -1
                        If TT <= UBound(TgtModal) Then Grp = TgtModal(TT)
                        If Grp = -1 Then
                            MyList.Add(Sects(Cnt2nd))
                        Else
                            If TgtOneShotModal.ToList.IndexOf(TT) <> -1 Then
                                MyList.Add(Sects(Cnt2nd))
                            Else
                                If PreModal(Grp) <> TT Or ModalCheck(Grp) = False Then
                                    ModalCheck(Grp) = True
                                    If UBound(Sects) > Cnt2nd Then
                                        For TFCnt As Integer = Cnt2nd + 1 To UBound(Sects)
                                            Dim Wks() As String = Split(Sects(TFCnt), "\")
                                            If Wks(0) = "G" AndAlso CInt(Val(Wks(1))) <= UBound(TgtModal) Then If TgtModal(CInt(Val(Wks(1)))) = Grp Then Exit For
                                        Next
                                    End If
                                    PreModal(Grp) = TT
                                    MyList.Add(Sects(Cnt2nd))
                                End If
                            End If
                        End If
                    Else
                        MyList.Add(Sects(Cnt2nd))
                    End If
                Next
                Row(Cnt1st) = Indent & Replace(Join(MyList.ToArray, " "), "\", "")
            End If
        Next
        VarNCD = Join(Row, vbCrLf)
    End Sub
    '
    '-------------------------------------------------------------------------

    'Integer Process
    '   Public Readonly FUNC <-> CHECK
    '-------------------------------------------------------------------------   
    Public Function AngMod(ByVal Var As Double) As Double
        ' Adds whole turns until the angle is non-negative, then Mod brings it into [0, 2π). For
        ' example, -π/2 becomes 3π/2 and 5π becomes π.
        Do Until Var >= 0 : Var += Math.PI * 2 : Loop
        Return Var Mod (Math.PI * 2)
    End Function
    Public Function AngDigMod(ByVal Var As Double) As Double
        ' Same in degrees: -90 becomes 270, 450 becomes 90, and 360 becomes 0.
        Do Until Var >= 0 : Var += 360 : Loop
        Return Var Mod 360
    End Function

    'File/Folder TypeName Process
    '   Public Readonly SUB <-> File/Folder Setting
    '-------------------------------------------------------------------------   
    Public Sub RefFileNameClean(ByRef Var As String)
        ' The extension is removed before the sort prefix, so "01_part.nc" becomes "01_part" and
        ' then "part". Var is changed in place through ByRef.
        Var = RemoveSortTagNum(RemoveFileExt(Var))
    End Sub

    ''' <summary>
    ''' Finds the shortest prefix that IsNumeric rejects, restarts from that prefix's last character
    ''' and drops leading underscores. So "01_part" goes to "_part" and then "part", while a name
    ''' that starts with a letter comes back whole. All digits, or digits followed only by
    ''' underscores, give "".
    ''' </summary>
    Private Function RemoveSortTagNum(ByVal VarStr As String) As String
        If VarStr = "" Then
            '抽出値なし
            RemoveSortTagNum = ""
        Else
            For Cnt1 As Integer = 1 To Len(VarStr)
                If IsNumeric(VarStr.Substring(0, Cnt1)) = False Then
                    Dim RestStr As String = VarStr.Substring(Cnt1 - 1)
                    For Cnt2 As Integer = 1 To Len(RestStr)
                        If RestStr.Substring(0, 1) = "_" Then
                            RestStr = RestStr.Substring(1)
                        Else
                            Return RestStr
                        End If
                    Next
                End If
            Next
            '抽出値なし
            Return ""
        End If
    End Function

    Private Function RemoveFileExt(ByVal VarStr As String) As String
        If VarStr = "" Then
            '抽出値なし
            RemoveFileExt = ""
        Else
            ' Cuts at the last dot only: "a.b.nc" gives "a.b", ".nc" gives "", and a name without
            ' a dot is returned unchanged.
            Dim DotPos As Integer = InStrRev(VarStr, ".")
            If DotPos = 0 Then
                RemoveFileExt = VarStr
            Else
                RemoveFileExt = VarStr.Substring(0, DotPos - 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the executable's folder by joining every part of the assembly path except the file
    ''' name, then appends VarDir and the name. So "dir\app.exe" with "x.txt" gives
    ''' "dir\Files\x.txt", which means VarDir must carry its own leading and trailing separators.
    ''' Forward slashes are turned into "\" first, and the result is converted to the platform
    ''' separator at the end.
    ''' </summary>
    Public Function GetFullPath(ByVal VarFileName As String, Optional ByVal VarDir As String = "\Files\") As String
        Dim ExecPath() As String = Split(Replace(Reflection.Assembly.GetExecutingAssembly.Location, "/", "\"), "\")
        Dim TX As Long = UBound(ExecPath) - 1
        Dim FileName As String = ""
        For CNT As Long = 0 To TX
            If CNT = 0 Then
                FileName = ExecPath(CNT)
            Else
                FileName &= "\" & ExecPath(CNT)
            End If
        Next
        FileName &= VarDir & VarFileName
        Return Replace(FileName, "\", IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' A path naming an existing file or folder is returned untouched. Anything else is trimmed,
    ''' lower-cased and matched against keyword groups, each holding English words beside katakana
    ''' spellings in full and half width. Empty text, "-", "auto" and "default" all mean the
    ''' desktop.
    ''' </summary>
    Public Function GetDirPath(ByVal VarDirKey As String) As String
        '181119
        'Dir Check Setting
        '----------------------------------------       
        If File.Exists(VarDirKey) OrElse Directory.Exists(VarDirKey) Then Return VarDirKey
        Dim Key As String = Trim(LCase(VarDirKey))
        ' "files" is tested before the keyword groups and resolves to a Files folder beside the
        ' executable.
        If Key = "files" Then Return Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & "\Files"
        Dim KeyWords() As String
        'Desktop
        KeyWords = {"デスクトップ", "ﾃﾞｽｸﾄｯﾌﾟ", "desktop", "デフォルト", "ﾃﾞﾌｫﾙﾄ", "default", "auto", "", "-"}
        For CNT1 As Integer = 0 To UBound(KeyWords)
            If KeyWords(CNT1) = Key Then Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Next
        'App
        KeyWords = {"app", "apppath", "application", "ｱﾌﾟﾘ", "アプリ"}
        For CNT1 As Integer = 0 To UBound(KeyWords)
            If KeyWords(CNT1) = Key Then Return Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        Next
        'MyDocument
        KeyWords = {"マイドキュメント", "ﾏｲﾄﾞｷｭﾒﾝﾄ", "mydocument"}
        For CNT1 As Integer = 0 To UBound(KeyWords)
            If KeyWords(CNT1) = Key Then Return Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Next
        'Current Dir
        KeyWords = {"ｶﾚﾝﾄ", "カレント", "current"}
        For CNT1 As Integer = 0 To UBound(KeyWords)
            If KeyWords(CNT1) = Key Then Return Directory.GetCurrentDirectory
        Next
        'Specified Path(Desktop)
        Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & VarDirKey
    End Function

    'Calculator String
    '   Public Readonly SUB <-> Function
    '-------------------------------------------------------------------------
    Public Function NumNC(ByVal VarNum As Double) As String
        ' Rounds to three decimals before formatting, so 1.23456 becomes "1.235". A value that
        ' rounds to exactly zero returns "0" in either style.
        Dim BaseNum As String = CType(Math.Round(VarNum, 3), String)
        If BaseNum = "0" Then Return BaseNum
        ' With TgrOmit on, 12 gives "12.", 0.5 gives ".5" and -0.5 gives "-.5". With it off, 12
        ' gives "12.0". Values such as 1.5 keep their text in both styles.
        If TgrOmit Then
            If InStr(BaseNum, ".") = 0 Then
                Return BaseNum & "."
            ElseIf BaseNum.Substring(0, 3) = "-0." Then
                Return "-." & BaseNum.Substring(3)
            ElseIf (BaseNum.Substring(0, 2) = "0.") Then
                Return BaseNum.Substring(1)
            End If
        Else
            If InStr(BaseNum, ".") = 0 Then
                Return BaseNum & ".0"
            ElseIf BaseNum.Substring(0, 2) = "-." Then
                Return "-0." & BaseNum.Substring(3)
            ElseIf BaseNum.Substring(0, 1) = "." Then
                Return "0." & BaseNum.Substring(2)
            End If
        End If
        Return BaseNum

    End Function

    ''' <summary>
    ''' Hands the text to DataTable.Compute as an expression evaluator, so "1+2*3" gives 7 and,
    ''' through NumNC, "7." or "7.0". Blank input, and anything that fails to parse, compute or
    ''' convert to Double, returns "" instead of raising.
    ''' </summary>
    Public Function EvaluateFormula(ByVal VarSiki As String) As String
        If String.IsNullOrWhiteSpace(VarSiki) Then Return ""
        '計算式を計算し、値を返す
        Try
            Dim dt As DataTable = New DataTable
            EvaluateFormula = NumNC(CType(dt.Compute(VarSiki, "").ToString, Double))
        Catch ex As Exception
            EvaluateFormula = ""
        End Try
    End Function

    'Judge Function
    '   Public Readonly FUNC <-> BOOLEAN
    '-------------------------------------------------------------------------
    Public Function EqCheck(ByVal Var1 As Double, ByVal Var2 As Double) As Boolean
        Return Math.Abs(Var1 - Var2) <= ErrRng
    End Function
    Public Function ChkZero(ByVal Var As Double) As Boolean
        Return Math.Abs(Var) <= ErrRng
    End Function

    Public Function StyleOMD(ByVal Var As String, Optional ByVal VarIndent As String = "") As String
        ' Splits only on CRLF. Each line is restyled on its own, and the same optional indent is
        ' offered to every line.
        Dim Row() As String = Split(Var, vbCrLf)
        For Cnt As Integer = 0 To UBound(Row)
            '181125<Add Style Setting>Indent add
            Row(Cnt) = OrgClmNCD(Row(Cnt), VarIndent)
        Next
        Return Join(Row, vbCrLf)
    End Function

    ''' <summary>
    ''' Tabs are removed anywhere in the line, not only at its start, before trimming. An empty line
    ''' or a lone "%" becomes "".
    ''' </summary>
    Private Function OrgClmNCD(ByVal VarClm As String, ByVal VarIndent As String) As String
        Dim RetStr As String = Replace(VarClm, vbTab, "")
        RetStr = Trim(RetStr)
        If RetStr = "" Then Return ""
        If RetStr = "%" Then Return ""
        '181125<AddStyleSetting>I_Table
        RetStr = Replace(RetStr, "\", "%")
        RetStr = SeparateClm(RetStr)
        Dim IndentEnableCheck As Boolean = False

        'Set IndentStyle
        If Len(RetStr) >= 2 Then IndentEnableCheck = ((RetStr.Substring(0, 2) <> "O\") And (RetStr.Substring(0, 2) <> "N\"))

        '181125<AddStyleSetting>ESC_Set
        Dim EscDlm() As String = {"\", "_(", "_", "; ", "% ", "%", """ ", vbTab & "?"}
        Dim EscStr() As String = {"", "(", " ", ";", "\", "\", """", "?"}
        For LoopCnt As Integer = 0 To UBound(EscDlm)
            RetStr = Replace(RetStr, EscDlm(LoopCnt), EscStr(LoopCnt))
        Next

        'Output
        If IndentEnableCheck Then
            Return VarIndent & RetStr
        Else
            Return RetStr
        End If

    End Function

#End Region


#Region "---<<< NC Design2 >>>---'181119 OMIT SPECIAL STYLE---"
    Public Sub SuspendRedraw(ByVal control As Control)
        ' Does nothing until the control's window handle exists. Otherwise it sends WM_SETREDRAW
        ' with wParam 0 directly through DefWndProc so the window stops painting, and each call
        ' needs a matching ResumeRedraw or the control stays frozen.
        If control.IsHandleCreated Then
            Dim msgSuspendUpdate As Message = Message.Create(control.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero)
            Dim window As NativeWindow = NativeWindow.FromHandle(control.Handle)
            window.DefWndProc(msgSuspendUpdate)
        End If
    End Sub

    Public Sub ResumeRedraw(ByVal control As Control)
        ' wParam 1 turns painting back on. Painting skipped while suspended is not replayed, so
        ' Invalidate forces a full repaint.
        If control.IsHandleCreated Then
            Dim msgResumeUpdate As Message = Message.Create(control.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero)
            Dim window As NativeWindow = NativeWindow.FromHandle(control.Handle)
            window.DefWndProc(msgResumeUpdate)
            control.Invalidate()
        End If
    End Sub

#End Region


#Region "---<<< I N P U T >>>---"

    'Key Input String
    '   <MOD CONVERTING>
    '   
    '------------------------------------------------------------
    Public Function InputStr(ByVal Var As String, Optional ByVal Deff As String = "", Optional ByVal ImeMode As ImeMode = ImeMode.NoControl) As String
        ' The default text is put into VarRet before the modal dialog opens, and VarRet is read
        ' after it closes. So the result is Deff unless the form changed it, and the form is
        ' disposed only after the value has been read.
        Dim FormInput As New FormInput
        With FormInput
            .Msg = Var
            .VarRet = Deff
            .TgtImeMode = ImeMode
        End With
        FormInput.ShowDialog()
        InputStr = FormInput.VarRet
        FormInput.Dispose()
    End Function


#Region "---<<< TOOLS >>>---"
    'Popup Switch
    '------------------------------------------------------------
    Public Sub mInfo(ByVal VarMsg As String, Optional ByVal VarTitle As String = "Information",
                     Optional ByVal VarMoment As Single = 5)

        '180720
        If VarMoment <= 0 Then Exit Sub
        ' Reached only for a positive VarMoment. ShowDialog blocks the caller until the popup
        ' closes, after which it is disposed.
        Dim PopInfo As New MomentMsg
        With PopInfo
            .Text = VarTitle
            .ShowTime = VarMoment
            .Msg = VarMsg
            .StartPosition = FormStartPosition.CenterScreen
        End With
        PopInfo.ShowDialog()
        PopInfo.Dispose()
    End Sub

    '180506
    Public Function SplXac(ByVal Var As String) As String()
        '180506
        'DRAWING Files Split
        '------------------------------------------
        Dim Targ As String = vbCrLf & "[Data]" & vbCrLf
        ' The marker must sit on its own line between CRLFs. Without it the result is {"", Var},
        ' so index 1 always holds the data. With more than one marker, Split returns more than two
        ' parts.
        If Var.IndexOf(Targ) <> -1 Then
            Return Split(Var, Targ)
        Else
            Return {"", Var}
        End If
    End Function
    Public Function DictXac(ByVal Var As String) As Dictionary(Of String, String)
        Dim Drct As New Dictionary(Of String, String)
        Dim Targ As String = vbCrLf & "[Data]" & vbCrLf
        ' Header lines before the marker are read as key=value pairs, and only the text between
        ' the first and second "=" is stored, so "a=b=c" stores "b". The text between the first
        ' marker and any second one goes under "Data", and without a marker the whole text does. A
        ' repeated key, or a header key named "Data", makes Dictionary.Add throw.
        If Var.IndexOf(Targ) <> -1 Then
            Dim Line() As String = Split(Var, Targ)
            'Dict(0)
            Dim L() As String = Split(Line(0), vbCrLf)
            For Each TgtLine As String In L
                If TgtLine.IndexOf("=") <> -1 Then
                    Dim TgtCell() As String = Split(TgtLine, "=")
                    Drct.Add(TgtCell(0), TgtCell(1))
                End If
            Next
            Drct.Add("Data", Line(1))
        Else
            Drct.Add("Data", Var)
        End If
        Return Drct
    End Function

    'Mouse Pointer in a Form Monitering
    '------------------------------------------------------------
    Public Function CheckFormOn(ByVal VarForm As Form) As Boolean
        ' Compares the screen cursor position with the form's outer bounds using strict
        ' comparisons, so a pointer exactly on the left or top edge counts as outside. Left and
        ' Top are screen coordinates only for top-level forms.
        Dim PX As Integer = Cursor.Position.X
        Dim PY As Integer = Cursor.Position.Y
        With VarForm
            If PX > .Left And PX < .Left + .Width AndAlso
                PY > .Top And PY < .Top + .Height Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

#End Region

#End Region

#Region "---<<< NC Design >>>---"

    'Make NC Code Style to Vipnt Style
    '------------------------------------------------------------
    Public Function FixLineNCD(ByVal VarLine As String,
                               Optional ByVal Dlm As String = "", Optional ByVal Indent As String = "", Optional ByVal EscIndent As List(Of Char) = Nothing) As String

        'What's 1st Char? vbTab or Number or AlphaBet
        '------------------------------------------
        Dim WT1 As String = Dlm
        ' WT1 is inserted between a capital letter and the non-capital after it, WT2 becomes the
        ' indent, and WL1 lists the first characters that suppress that indent.
        Dim WT2 As String = Indent
        Dim WL1 As List(Of Char) = EscIndent
        If WL1 Is Nothing Then WL1 = New List(Of Char)

        Dim WS1 As String = ""
        ' The run of leading characters before the first letter or one of these symbols is kept as
        ' the line's own indent. It is used only when no Indent is passed; for a tab followed by
        ' "G01" it is that tab.
        Dim WTAT() As Char = {"(", ")", "<", ">", "#", "/"}
        For Cnt1 As Integer = 0 To Len(VarLine) - 1
            Dim WC1 As Char = VarLine(Cnt1)
            If Char.IsLetter(WC1) Then Exit For
            If Array.IndexOf(WTAT, WC1) <> -1 Then Exit For
            WS1 &= WC1.ToString
        Next

        'Case Nothing vbTab
        '------------------------------------------
        If WT2 = "" And WS1 <> "" Then WT2 = WS1

        '
        '------------------------------------------
        Dim StrL As String = Replace(VarLine, " ", "")
        Do Until StrL = ""
            Dim L1st As String = StrL.Substring(0, 1)
            If (L1st <> vbTab) AndAlso (StrL.Substring(0, 1) <> " ") Then Exit Do
            StrL = StrL.Substring(1)
        Loop
        ' A line of only spaces and tabs ends here with "" before any capture takes place.
        If StrL = "" Then Return ""
        '
        '
        '
        Dim DtaStr As String = "\(.*?\)"
        Dim ParenCaptures As New List(Of String)
        Dim OMQT As String = Regex.Replace(StrL, DtaStr, Function(M As Match)
                                                             ParenCaptures.Add(M.Value)
                                                             Return "こめ" & CType((ParenCaptures.Count - 1), String)
                                                         End Function)
        '
        '
        '
        Dim SbststA As String = "<.+?>|＜.+?＞"
        Dim AssignCaptures As New List(Of String)
        Dim UNQT As String = Regex.Replace(OMQT, SbststA, Function(M As Match)
                                                              AssignCaptures.Add(M.Value)
                                                              Return "代入" & CType((AssignCaptures.Count - 1), String)
                                                          End Function)
        '
        '
        '
        Dim FxdtaA As String = "\[#.*?\]"
        '
        Dim ExprCaptures As New List(Of String)
        Dim DLMR() As Char = Regex.Replace(UNQT, FxdtaA, Function(M As Match)
                                                             ExprCaptures.Add(M.Value)
                                                             Return "しき" & CType((ExprCaptures.Count - 1), String)
                                                         End Function).ToCharArray
        '
        FixLineNCD = ""
        '
        'Symbol to SPACE _ V _ vbTab
        '------------------------------------------
        For Cnt1 As Integer = 0 To UBound(DLMR)
            Dim CU As Char = DLMR(Cnt1)
            Select Case CU
                Case "A"c To "Z"c
                    If Cnt1 = 0 Then
                        FixLineNCD = CStr(CU)
                    Else
                        Dim PREC As Char = DLMR(Cnt1 - 1)
                        Select Case PREC
                            Case "A"c To "Z"c
                                FixLineNCD &= CStr(CU)
                            Case Else
                                FixLineNCD &= " " & CStr(CU)
                        End Select
                    End If
                Case Else
                    If Cnt1 = 0 Then
                        FixLineNCD &= CStr(CU)
                    Else
                        Dim PREC As Char = DLMR(Cnt1 - 1)
                        Select Case PREC
                            Case "A"c To "Z"c
                                FixLineNCD &= WT1 & CStr(CU)
                            Case Else
                                FixLineNCD &= CStr(CU)
                        End Select
                    End If
            End Select
        Next

        'Separate String
        '------------------------------------------
        Dim SepWord() As String = New String() {"THEN", "TH", "GOTO", "GO"}
        For Each Wrd As String In SepWord
            FixLineNCD = Replace(FixLineNCD, Wrd, LCase(Wrd) & " ")
        Next

        'Separate String
        '------------------------------------------
        Dim FuncWord() As String = New String() {"SIN", "SI", "COS", "CO", "TAN", "TA", "ABS", "AB", "ROUND", "RO", "FIX", "FI", "SQRT", "SQ"}
        For Each Func As String In FuncWord
            FixLineNCD = Replace(FixLineNCD, " " & Func, LCase(Func))
        Next

        'Operation1ToTaigeki
        '------------------------------------------
        FixLineNCD = UCase(FixLineNCD)
        ' A digit directly before "#" gets a space, so "X1#2" becomes "X1 #2".
        For Cnt1 As Integer = 0 To 9
            FixLineNCD = Replace(FixLineNCD, CType(Cnt1, String) & "#", CType(Cnt1, String) & " #")
        Next


        ' Restoring runs in reverse order of capture: expressions first, then names, then
        ' comments. An expression or name was captured from text that could already hold earlier
        ' placeholders, which are then filled in by the later passes.
        For Cnt1 As Integer = 0 To UBound(ExprCaptures.ToArray)
            FixLineNCD = Replace(FixLineNCD, "しき" & Cnt1.ToString, ExprCaptures(Cnt1))
        Next
        For Cnt1 As Integer = 0 To UBound(AssignCaptures.ToArray)
            FixLineNCD = Replace(FixLineNCD, "代入" & Cnt1.ToString, AssignCaptures(Cnt1))
        Next
        For Cnt1 As Integer = 0 To UBound(ParenCaptures.ToArray)
            ' Comments come back with a leading space, so "G01(A)" ends as "G01 (A)".
            FixLineNCD = Replace(FixLineNCD, "こめ" & Cnt1.ToString, " " & ParenCaptures(Cnt1))
        Next
        '
        '
        FixLineNCD = Trim(FixLineNCD)
        '
        If WT1 <> "" Then FixLineNCD = Replace(FixLineNCD, " " & WT1, WT1)
        '181119
        Dim l1stMoji As Char = CType(FixLineNCD.Substring(0, 1), Char)
        If WL1.IndexOf(l1stMoji) = -1 Then FixLineNCD = WT2 & FixLineNCD

    End Function

    'Make NC Code Style to Vipnt Style
    '------------------------------------------------------------
    Public Function SeparateClm(ByVal VarClm As String) As String
        ' Turns one NC line into sections joined by "_", each section a letter word with "\"
        ' before its value, so "G01 X10." gives "G\01_X\10.". Spaces outside comments are dropped,
        ' and a comment is kept whole as its own section. Words listed in CheckSect stay inside
        ' the current section, so "#1=SIN[30]" gives "#1=\SIN[30]". A line of only spaces or tabs
        ' gives "".
        Dim VarClmNCD As String = Trim(RemoveIndent(VarClm))
        If Replace(VarClmNCD, " ", "") = "" Then Return ""

        'Alphabet Check And NC Code Line Set
        '------------------------------------------
        Dim IndexLast As Integer = Len(VarClmNCD) - 1
        Dim Cnt1st As Integer
        Dim RefClm As String = ""
        Dim PRE1ST As String = ""
        Dim ADDLING As String = ""
        Dim SumLing As String
        Dim InComment As Boolean = False
        '
        'TagData Check And Seprate
        '------------------------------------------  
        For Cnt1st = 0 To IndexLast
            SumLing = VarClmNCD.Substring(Cnt1st, 1)

            ' Inside a comment every character, spaces and letters included, is copied as it is
            ' until ")" closes the comment and flushes it as one section.
            If InComment Then
                '[YES]Comment Character
                '------------------------------------------
                ADDLING &= SumLing
                If SumLing = ")" Then
                    AddSect(RefClm, ADDLING)
                    InComment = False
                End If
            Else
                If AlpChk(SumLing) = True Then
                    '[YES]Data Character
                    '------------------------------------------

                    'Check Section  
                    Dim SectCheckBase As String = VarClmNCD.Substring(Cnt1st)
                    ' CatchAlp takes the whole run of letters starting here, so a multi-letter
                    ' word such as GOTO is handled as a single token.
                    Dim SectCheckData As String = CatchAlp(SectCheckBase)
                    If CheckSect(SectCheckData) Then
                        'Add  
                        '------------------------------------------
                        ADDLING &= SectCheckData
                    Else
                        'Secting
                        '------------------------------------------
                        AddSect(RefClm, ADDLING)
                        ' A new word flushes the previous section. THEN/TH is followed by "_" so
                        ' it stands as a section with no value, while every other word takes "\"
                        ' ahead of its value.
                        Select Case SectCheckData
                            Case "THEN", "TH"
                                ADDLING = SectCheckData & "_"
                            Case "GOTO", "GO"
                                ADDLING = SectCheckData & "\"
                            Case "IF"
                                ADDLING = SectCheckData & "\"
                            Case Else
                                ADDLING = SectCheckData & "\"
                        End Select
                    End If

                    ' Skips the rest of the letter run (the loop adds the final 1) and leaves
                    ' SumLing on its last letter.
                    Cnt1st += Len(SectCheckData) - 1
                    SumLing = VarClmNCD.Substring(Cnt1st, 1)
                Else
                    Select Case SumLing

                        ' The pending section is flushed first, so a comment always starts a
                        ' section of its own.
                        Case "("
                            '[Hazime]Comment Character
                            '------------------------------------------
                            If ADDLING <> "" Then AddSect(RefClm, ADDLING)
                            ADDLING &= SumLing
                            InComment = True
                        Case ")"
                            '[Owari]Comment Character
                            '------------------------------------------ 
                            ADDLING &= SumLing
                            InComment = False

                        ' "=" is followed by "\", so the value after the sign splits off like an
                        ' address value: "#1=5" gives "#1=\5".
                        Case "="
                            '[IsNot]Data Character
                            '------------------------------------------ 
                            ADDLING &= SumLing & "\"
                        ' Spaces add nothing; SumLing takes the previous character so PRE1ST is
                        ' not changed by them.
                        Case " " 'Space Section
                            If SumLing = " " Then SumLing = PRE1ST

                        Case Else
                            If AlpChk(PRE1ST) = False Then
                                'Check Section Dot +1
                                ADDLING &= SumLing

                            Else
                                'Section Dot +1
                                ADDLING &= SumLing
                            End If

                    End Select
                End If
            End If
            PRE1ST = SumLing
        Next

        'Dady...
        '------------------------------------------
        If ADDLING <> "" Then AddSect(RefClm, ADDLING)

        'Top Char Reject...
        '------------------------------------------
        Do
            ' Leading "_" come from AddSect joining onto an empty result and are stripped before
            ' returning.
            If RefClm.Substring(0, 1) = "_" Then
                RefClm = RefClm.Substring(1)
            Else
                Return RefClm
            End If
        Loop
    End Function

    ''' <summary>
    ''' SeparateClm with its marks removed, giving plain single-spaced words: "G01X10.Y5." gives
    ''' "G01 X10. Y5." and "G01(A)" gives "G01 (A)".
    ''' </summary>
    Public Function FixNC(ByVal Var As String) As String
        Return Replace(Replace(SeparateClm(Var), "\", ""), "_", " ")
    End Function

    Private Function RemoveIndent(ByVal VarClm As String) As String
        ' Strips leading spaces and tabs one character at a time by recursion; "" stays "".
        If VarClm = "" Then Return ""
        Select Case VarClm.Substring(0, 1)
            Case " ", vbTab
                Return RemoveIndent(VarClm.Substring(1))
            Case Else
                Return VarClm
        End Select
    End Function


    Private Sub AddSect(ByRef VarBase As String, ByRef VarAdd As String)
        ' Joins with exactly one "_" and then clears VarAdd through ByRef so the caller starts a
        ' fresh section. On an empty base this leaves a leading "_".
        If Right(VarBase, 1) <> "_" Then VarBase &= "_"
        VarBase &= VarAdd
        VarAdd = ""
    End Sub


    'Chage ALPHA or NUM CHECK TO " "
    '------------------------------------------------------------
    Private Function AlpChk(ByVal VarMoji As String) As Boolean
        ' Only the first character is tested, against ASCII letters of either case; "" is False.
        If VarMoji = "" Then Return False
        Select Case VarMoji.Substring(0, 1)
            Case "A" To "Z", "a" To "z"
                Return True
            Case Else
                Return False
        End Select
    End Function

    'Chage ALPHA or NUM CHECK TO " "
    '------------------------------------------------------------
    Private Function CatchAlp(ByRef VarClmNCD As String) As String
        ' Returns the leading run of letters and cuts VarClmNCD to what follows it, or to "" when
        ' the whole text is letters.
        Dim RefClm As String = ""
        For Cnt As Integer = 0 To Len(VarClmNCD) - 1
            Dim Scr As String = VarClmNCD.Substring(Cnt, 1)
            If AlpChk(Scr) Then
                'AlphaCheck = ON
                '---------------------------    
                RefClm &= Scr
            Else
                'Separate
                '---------------------------    
                VarClmNCD = VarClmNCD.Substring(Len(RefClm))
                Return RefClm
            End If
        Next
        VarClmNCD = ""
        Return RefClm
    End Function

    'Keyward Check
    '   RefClm( ) and Comment Character is Omitted. If str("Aa") Section is VarChk( ,) one
    '   RETURN <-> TRUE  <OK>
    '              FALSE <NG>
    '------------------------------------------------------------
    Private Function CheckSect(ByVal VarChk As String) As Boolean
        ' Exact, case-sensitive match against function names, comparison and logic words and their
        ' two-letter shortenings. A match makes SeparateClm keep the word inside the current
        ' section.
        Dim SectArr() As String = Split("INT,FIX,ROUND,ABS,SIN,COS,SQRT,ATAN,TAN" & _
                                       ",IN,FI,RO,AB,SI,CO,SQ,AT,TA,EQ,NE,LT,LE" & _
                                       ",GT,GE,OR,XOR,AND", ",")
        For Cnt As Integer = 0 To UBound(SectArr)
            If VarChk = SectArr(Cnt) Then
                Return True
            End If
        Next
        Return False
    End Function


#End Region

#Region "---<<< COLOR CODE >>>---"
    ''' <summary>
    ''' Maps a colour index 1–255 to {R, G, B}. Any other value, 0 and negatives included, gives
    ''' white {255, 255, 255}. Each entry is stored as "R\G\B" text and split and parsed once at the
    ''' end, so 11 gives {255, 127, 127}.
    ''' </summary>
    Public Function AciToRgb(ByVal VarColorACI As Integer) As Integer()
        Dim AciCode As String
        Select Case VarColorACI
            Case 1    'Red() = RGB(255, 0, 0)
                AciCode = "255\0\0"
            Case 2    'Yellow() = RGB(255, 255, 0)
                AciCode = "255\255\0"
            Case 3    'Green() = RGB(0, 255, 0)
                AciCode = "0\255\0"
            Case 4    'cyan2() = RGB(0, 255, 255)
                AciCode = "0\255\255"
            Case 5    'blue2() = RGB(0, 0, 255)
                AciCode = "0\0\255"
            Case 6    'magenta2() = RGB(255, 0, 255)
                AciCode = "255\0\255"
            Case 7    'white2() = RGB(255, 255, 255)
                AciCode = "255\255\255"
            Case 8    'gray1() = RGB(128, 128, 128)
                AciCode = "128\128\128"
            Case 9    'lightgray() = RGB(192, 192, 192)
                AciCode = "192\192\192"
            Case 10    'red1() = RGB(255, 0, 0)
                AciCode = "255\0\0"
            Case 11    'red2() = RGB(255, 127, 127)
                AciCode = "255\127\127"
            Case 12    'red3() = RGB(204, 0, 0)
                AciCode = "204\0\0"
            Case 13    'red4() = RGB(204, 102, 102)
                AciCode = "204\102\102"
            Case 14    'red5() = RGB(153, 0, 0)
                AciCode = "153\0\0"
            Case 15    'red6() = RGB(153, 76, 76)
                AciCode = "153\76\76"
            Case 16    'red7() = RGB(127, 0, 0)
                AciCode = "127\0\0"
            Case 17    'red8() = RGB(127, 63, 63)
                AciCode = "127\63\63"
            Case 18    'red9() = RGB(76, 0, 0)
                AciCode = "76\0\0"
            Case 19    'red10() = RGB(76, 38, 38)
                AciCode = "76\38\38"
            Case 20    'oro.f()
                AciCode = "255\63\0"
            Case 21    'oro.c()
                AciCode = "255\159\127"
            Case 22    'oro1.f()
                AciCode = "204\51\0"
            Case 23    'oro1.c()
                AciCode = "204\127\102"
            Case 24    'oro2.f()
                AciCode = "153\38\0"
            Case 25    'oro2.c()
                AciCode = "153\95\76"
            Case 26    'oro3.f()
                AciCode = "127\31\0"
            Case 27    'oro3.c()
                AciCode = "127\79\63"
            Case 28    'oro4.f()
                AciCode = "76\19\0"
            Case 29    'oro4.c()
                AciCode = "76\47\38"
            Case 30    'yellow1.f()
                AciCode = "255\127\0"
            Case 31    'yellow1.c()
                AciCode = "255\191\127"
            Case 32    'yellow2.f()
                AciCode = "204\102\0"
            Case 33    'yellow2.c()
                AciCode = "204\153\102"
            Case 34    'yellow3.f()
                AciCode = "153\76\0"
            Case 35    'yellow3.c()
                AciCode = "153\114\76"
            Case 36    'yellow4.f()
                AciCode = "127\63\0"
            Case 37    'yellow4.c()
                AciCode = "127\95\63"
            Case 38    'yellow5.f()
                AciCode = "76\38\0"
            Case 39    'yellow5.c()
                AciCode = "76\57\38"
            Case 40    'yellow6.f()
                AciCode = "255\191\0"
            Case 41    'yellow6.c()
                AciCode = "255\223\127"
            Case 42    'yellow7.f()
                AciCode = "204\153\0"
            Case 43    'yellow7.c()
                AciCode = "204\178\102"
            Case 44    'yellow8.f()
                AciCode = "153\114\0"
            Case 45    'yellow8.c()
                AciCode = "153\133\76"
            Case 46    'yellow9.f()
                AciCode = "127\95\0"
            Case 47    'yellow9.c()
                AciCode = "127\111\63"
            Case 48    'yellow10.f()
                AciCode = "76\57\0"
            Case 49    'yellow10.c()
                AciCode = "76\66\38"
            Case 50    'yellow11.f()
                AciCode = "255\255\0"
            Case 51    'yellow11.c()
                AciCode = "255\255\127"
            Case 52    'yellow12.f()
                AciCode = "204\204\0"
            Case 53    'yellow12.c()
                AciCode = "204\204\102"
            Case 54    'yellow13.f()
                AciCode = "153\153\0"
            Case 55    'yellow13.c()
                AciCode = "153\153\76"
            Case 56    'yellow14.f()
                AciCode = "127\127\0"
            Case 57    'yellow14.c()
                AciCode = "127\127\63"
            Case 58    'yellow15.f()
                AciCode = "76\76\0"
            Case 59    'yellow15.c()
                AciCode = "76\76\38"
            Case 60    'chart1.f()
                AciCode = "191\255\0"
            Case 61    'chart1.c()
                AciCode = "223\255\127"
            Case 62    'chart2.f()
                AciCode = "153\204\0"
            Case 63    'chart2.c()
                AciCode = "178\204\102"
            Case 64    'chart3.f()
                AciCode = "114\153\0"
            Case 65    'chart3.c()
                AciCode = "133\153\76"
            Case 66    'chart4.f()
                AciCode = "95\127\0"
            Case 67    'chart4.c()
                AciCode = "111\127\63"
            Case 68    'chart5.f()
                AciCode = "57\76\0"
            Case 69    'chart5.c()
                AciCode = "66\76\38"
            Case 70    'chart6.f()
                AciCode = "127\255\0"
            Case 71    'chart6.c()
                AciCode = "191\255\127"
            Case 72    'chart7.f()
                AciCode = "102\204\0"
            Case 73    'chart7.c()
                AciCode = "153\204\102"
            Case 74    'chart8.f()
                AciCode = "76\153\0"
            Case 75    'chart8.c()
                AciCode = "114\153\76"
            Case 76    'chart9.f()
                AciCode = "63\127\0"
            Case 77    'chart9.c()
                AciCode = "95\127\63"
            Case 78    'chart10.f()
                AciCode = "38\76\0"
            Case 79    'chart10.c()
                AciCode = "57\76\38"
            Case 80    'chart11.f()
                AciCode = "63\255\0"
            Case 81    'chart11.c()
                AciCode = "159\255\127"
            Case 82    'chart12.f()
                AciCode = "51\204\0"
            Case 83    'chart12.c()
                AciCode = "127\204\102"
            Case 84    'chart13.f()
                AciCode = "38\153\0"
            Case 85    'chart13.c()
                AciCode = "95\153\76"
            Case 86    'chart14.f()
                AciCode = "31\127\0"
            Case 87    'chart14.c()
                AciCode = "79\127\63"
            Case 88    'chart15.f()
                AciCode = "19\76\0"
            Case 89    'chart15.c()
                AciCode = "47\76\38"
            Case 90    'green10.f()
                AciCode = "0\255\0"
            Case 91    'green10.c()
                AciCode = "127\255\127"
            Case 92    'green11.f()
                AciCode = "0\204\0"
            Case 93    'green11.c()
                AciCode = "102\204\102"
            Case 94    'green12.f()
                AciCode = "0\153\0"
            Case 95    'green12.c()
                AciCode = "76\153\76"
            Case 96    'green13.f()
                AciCode = "0\127\0"
            Case 97    'green13.c()
                AciCode = "63\127\63"
            Case 98    'green14.f()
                AciCode = "0\76\0"
            Case 99    'green14.c()
                AciCode = "38\76\38"
            Case 100    'aqua1.f()
                AciCode = "0\255\63"
            Case 101    'aqua1.c()
                AciCode = "127\255\159"
            Case 102    'aqua2.f()
                AciCode = "0\204\51"
            Case 103    'aqua2.c()
                AciCode = "102\204\127"
            Case 104    'aqua3.f()
                AciCode = "0\153\38"
            Case 105    'aqua3.c()
                AciCode = "76\153\95"
            Case 106    'aqua4.f()
                AciCode = "0\127\31"
            Case 107    'aqua4.c()
                AciCode = "63\127\79"
            Case 108    'aqua5.f()
                AciCode = "0\76\19"
            Case 109    'aqua5.c()
                AciCode = "38\76\47"
            Case 110    'aqua6.f()
                AciCode = "0\255\127"
            Case 111    'aqua6.c()
                AciCode = "127\255\191"
            Case 112    'aqua7.f()
                AciCode = "0\204\102"
            Case 113    'aqua7.c()
                AciCode = "102\204\153"
            Case 114    'aqua8.f()
                AciCode = "0\153\76"
            Case 115    'aqua8.c()
                AciCode = "76\153\114"
            Case 116    'aqua9.f()
                AciCode = "0\127\63"
            Case 117    'aqua9.c()
                AciCode = "63\127\95"
            Case 118    'aqua10.f()
                AciCode = "0\76\38"
            Case 119    'aqua10.c()
                AciCode = "38\76\57"
            Case 120    'aqua11.f()
                AciCode = "0\255\191"
            Case 121    'aqua11.c()
                AciCode = "127\255\223"
            Case 122    'aqua12.f()
                AciCode = "0\204\153"
            Case 123    'aqua12.c()
                AciCode = "102\204\178"
            Case 124    'aqua13.f()
                AciCode = "0\153\114"
            Case 125    'aqua13.c()
                AciCode = "76\153\133"
            Case 126    'aqua14.f()
                AciCode = "0\127\95"
            Case 127    'aqua14.c()
                AciCode = "63\127\111"
            Case 128    'aqua15.f()
                AciCode = "0\76\57"
            Case 129    'aqua15.c()
                AciCode = "38\76\66"
            Case 130    'aqua16.f()
                AciCode = "0\255\255"
            Case 131    'aqua16.c()
                AciCode = "127\255\255"
            Case 132    'aqua17.f()
                AciCode = "0\204\204"
            Case 133    'aqua17.c()
                AciCode = "102\204\204"
            Case 134    'aqua18.f()
                AciCode = "0\153\153"
            Case 135    'aqua18.c()
                AciCode = "76\153\153"
            Case 136    'aqua19.f()
                AciCode = "0\127\127"
            Case 137    'aqua19.c()
                AciCode = "63\127\127"
            Case 138    'aqua20.f()
                AciCode = "0\76\76"
            Case 139    'aqua20.c()
                AciCode = "38\76\76"
            Case 140    'sky1.f()
                AciCode = "0\191\255"
            Case 141    'sky1.c()
                AciCode = "127\223\255"
            Case 142    'sky2.f()
                AciCode = "0\153\204"
            Case 143    'sky2.c()
                AciCode = "102\178\204"
            Case 144    'sky3.f()
                AciCode = "0\114\153"
            Case 145    'sky3.c()
                AciCode = "76\133\153"
            Case 146    'sky4.f()
                AciCode = "0\95\127"
            Case 147    'sky4.c()
                AciCode = "63\111\127"
            Case 148    'sky5.f()
                AciCode = "0\57\76"
            Case 149    'sky5.c()
                AciCode = "38\66\76"
            Case 150    'sky6.f()
                AciCode = "0\127\255"
            Case 151    'sky6.c()
                AciCode = "127\191\255"
            Case 152    'sky7.f()
                AciCode = "0\102\204"
            Case 153    'sky7.c()
                AciCode = "102\153\204"
            Case 154    'sky8.f()
                AciCode = "0\76\153"
            Case 155    'sky8.c()
                AciCode = "76\114\153"
            Case 156    'sky9.f()
                AciCode = "0\63\127"
            Case 157    'sky9.c()
                AciCode = "63\95\127"
            Case 158    'sky10.f()
                AciCode = "0\38\76"
            Case 159    'sky10.c()
                AciCode = "38\57\76"
            Case 160    'sky11.f()
                AciCode = "0\63\255"
            Case 161    'sky11.c()
                AciCode = "127\159\255"
            Case 162    'sky12.f()
                AciCode = "0\51\204"
            Case 163    'sky12.c()
                AciCode = "102\127\204"
            Case 164    'sky13.f()
                AciCode = "0\38\153"
            Case 165    'sky13.c()
                AciCode = "76\95\153"
            Case 166    'sky14.f()
                AciCode = "0\31\127"
            Case 167    'sky14.c()
                AciCode = "63\79\127"
            Case 168    'sky15.f()
                AciCode = "0\19\76"
            Case 169    'sky15.c()
                AciCode = "38\47\76"
            Case 170    'blue1.f()
                AciCode = "0\0\255"
            Case 171    'blue1.c()
                AciCode = "127\127\255"
            Case 172    'blue2.f()
                AciCode = "0\0\204"
            Case 173    'blue2.c()
                AciCode = "102\102\204"
            Case 174    'blue3.f()
                AciCode = "0\0\153"
            Case 175    'blue3.c()
                AciCode = "76\76\153"
            Case 176    'blue4.f()
                AciCode = "0\0\127"
            Case 177    'blue4.c()
                AciCode = "63\63\127"
            Case 178    'blue5.f()
                AciCode = "0\0\76"
            Case 179    'blue5.c()
                AciCode = "38\38\76"
            Case 180    'violet1.f()
                AciCode = "63\0\255"
            Case 181    'violet1.c()
                AciCode = "159\127\255"
            Case 182    'violet2.f()
                AciCode = "51\0\204"
            Case 183    'violet2.c()
                AciCode = "127\102\204"
            Case 184    'violet3.f()
                AciCode = "38\0\153"
            Case 185    'violet3.c()
                AciCode = "95\76\153"
            Case 186    'violet4.f()
                AciCode = "31\0\127"
            Case 187    'violet4.c()
                AciCode = "79\63\127"
            Case 188    'violet5.f()
                AciCode = "19\0\76"
            Case 189    'violet5.c()
                AciCode = "47\38\76"
            Case 190    'purpl1.f()
                AciCode = "127\0\255"
            Case 191    'purpl1.c()
                AciCode = "191\127\255"
            Case 192    'purpl2.f()
                AciCode = "102\0\204"
            Case 193    'purpl2.c()
                AciCode = "153\102\204"
            Case 194    'purpl3.f()
                AciCode = "76\0\153"
            Case 195    'purpl3.c()
                AciCode = "114\76\153"
            Case 196    'purpl4.f()
                AciCode = "63\0\127"
            Case 197    'purpl4.c()
                AciCode = "95\63\127"
            Case 198    'purpl5.f()
                AciCode = "38\0\76"
            Case 199    'purpl5.c()
                AciCode = "57\38\76"
            Case 200
                AciCode = "191\0\255"
            Case 201
                AciCode = "223\127\255"
            Case 202
                AciCode = "153\0\204"
            Case 203
                AciCode = "178\102\204"
            Case 204
                AciCode = "114\0\153"
            Case 205
                AciCode = "133\76\153"
            Case 206
                AciCode = "95\0\127"
            Case 207
                AciCode = "111\63\127"
            Case 208
                AciCode = "57\0\76"
            Case 209
                AciCode = "66\38\76"
            Case 210    'magenta1.f()
                AciCode = "255\0\255"
            Case 211    'magenta1.c()
                AciCode = "255\127\255"
            Case 212    'magenta2.f()
                AciCode = "204\0\204"
            Case 213    'magenta2.c()
                AciCode = "204\102\204"
            Case 214    'magenta3.f()
                AciCode = "153\0\153"
            Case 215    'magenta3.c()
                AciCode = "153\76\153"
            Case 216    'magenta4.f()
                AciCode = "127\0\127"
            Case 217    'magenta4.c()
                AciCode = "127\63\127"
            Case 218    'magenta5.f()
                AciCode = "76\0\76"
            Case 219    'magenta5.c()
                AciCode = "76\38\76"
            Case 220    'fusha1.f()
                AciCode = "255\0\191"
            Case 221    'fusha1.c()
                AciCode = "255\127\223"
            Case 222    'fusha2.f()
                AciCode = "204\0\153"
            Case 223    'fusha2.c()
                AciCode = "204\102\178"
            Case 224    'fusha3.f()
                AciCode = "153\0\114"
            Case 225    'fusha3.c()
                AciCode = "153\76\133"
            Case 226    'fusha4.f()
                AciCode = "127\0\95"
            Case 227    'fusha4.c()
                AciCode = "127\63\111"
            Case 228    'fusha5.f()
                AciCode = "76\0\57"
            Case 229    'fusha5.c()
                AciCode = "76\38\66"
            Case 230    'fusha6.f()
                AciCode = "255\0\127"
            Case 231    'fusha6.c()
                AciCode = "255\127\191"
            Case 232    'fusha7.f()
                AciCode = "204\0\102"
            Case 233    'fusha7.c()
                AciCode = "204\102\153"
            Case 234    'fusha8.f()
                AciCode = "153\0\76"
            Case 235    'fusha8.c()
                AciCode = "153\76\114"
            Case 236    'fusha9.f()
                AciCode = "127\0\63"
            Case 237    'fusha9.c()
                AciCode = "127\63\95"
            Case 238    'fusha10.f()
                AciCode = "76\0\38"
            Case 239    'fusha10.c()
                AciCode = "76\38\57"
            Case 240    'fusha11.f()
                AciCode = "255\0\63"
            Case 241    'fusha11.c()
                AciCode = "255\127\159"
            Case 242    'fusha12.f()
                AciCode = "204\0\51"
            Case 243    'fusha12.c()
                AciCode = "204\102\127"
            Case 244    'fusha13.f()
                AciCode = "153\0\38"
            Case 245    'fusha13.c()
                AciCode = "153\76\95"
            Case 246    'fusha14.f()
                AciCode = "127\0\31"
            Case 247    'fusha14.c()
                AciCode = "127\63\79"
            Case 248    'fusha15.f()
                AciCode = "76\0\19"
            Case 249    'fusha15.c()
                AciCode = "76\38\47"
            Case 250    'white3() = RGB(51, 51, 51)
                AciCode = "51\51\51"
            Case 251    'gray2() = RGB(91, 91, 91)
                AciCode = "91\91\91"
            Case 252    'gray3() = RGB(132, 132, 132)
                AciCode = "132\132\132"
            Case 253    'gray4() = RGB(173, 173, 173)
                AciCode = "173\173\173"
            Case 254    'gray5() = RGB(214, 214, 214)
                AciCode = "214\214\214"
            Case 255    'white4() = RGB(255, 255, 255)
                AciCode = "255\255\255"
            Case Else    'RGB(255, 255, 255)
                AciCode = "255\255\255"
        End Select
        Dim RgbParts() As String = Split(AciCode, "\")
        Return {CType(Val(RgbParts(0)), Integer), CType(Val(RgbParts(1)), Integer), CType(Val(RgbParts(2)), Integer)}
    End Function


#End Region

    ''' <summary>
    ''' Lays the windows out on the primary monitor's working area. The drawing form is a square as
    ''' tall as that area and sits against its right side; a 240-pixel column holding the menu,
    ''' point list and operation console sits just to its left. MyPict, PntList and MyConsole are
    ''' disposed and recreated on every call, while an existing MenuConsole is reused.
    ''' </summary>
    Public Sub OpenConsole()

        Dim nowheight, NowXLeft As Integer
        Dim BarWidth As Integer = 240
        '
        '
        'Screen
        Dim s As Rectangle
        ' primary monitor
        s = Screen.PrimaryScreen.WorkingArea

        nowheight = s.Height

        '[Kill the Picture Form if it open]
        'FormTwin
        '---------------------------------------------------
        If MyPict IsNot Nothing Then MyPict.Dispose()
        ' Any previous drawing form is disposed first; the new one is sized square from the
        ' working height and then right-aligned.
        MyPict = New FormDraw
        With MyPict
            .StartPosition = FormStartPosition.Manual
            .Top = 0
            .Height = nowheight
            .Width = nowheight
            .Left = Screen.PrimaryScreen.WorkingArea.Width - .Width
        End With


        s = Screen.PrimaryScreen.WorkingArea

        ' Left edge of the column; for example, a 1920×1040 working area gives 1920 - (1040 + 240)
        ' = 640.
        NowXLeft = s.Width - (nowheight + BarWidth)

        'FormMenu
        If MenuConsole Is Nothing Then MenuConsole = New FormMenu
        With MenuConsole
            .StartPosition = FormStartPosition.Manual
            .Top = 0
            .Left = NowXLeft
            .Width = BarWidth
            .Show()
            .Activate()
        End With

        'FormPntList
        '---------------------------------------------------
        If PntList IsNot Nothing Then PntList.Dispose()
        ' Top is not set here, so the point list keeps the form's own default Top.
        PntList = New FormPntList
        With PntList
            .Caption = "PickUp"
            .StartPosition = FormStartPosition.Manual
            .Width = BarWidth
            .Height = 26
            .Left = NowXLeft
            .Show()
            .Activate()
        End With

        'FormCalculator
        '---------------------------------------------------
        If MyConsole IsNot Nothing Then MyConsole.Dispose()
        MyConsole = New OpConsole
        With MyConsole
            .StartPosition = FormStartPosition.Manual
            .Width = BarWidth
            ' The console starts 2 pixels below the menu, so it relies on the menu already being
            ' shown at its final height.
            .Top = MenuConsole.Height + 2
            .Left = NowXLeft
            .Show()
            .Activate()
        End With

        ' Shown last so that the drawing form is the one left active.
        MyPict.Show()
        MyPict.Activate()

    End Sub

End Module
