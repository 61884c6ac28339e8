Partial Public Class FormPntList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True: the listing shows the path (経路) blocks, False: the point (座標) blocks.
    ''' </summary>
    Public TgrPath As Boolean
    ''' <summary>
    ''' Insert mode flag, toggled by Button7 and the middle click. The drawing's search keys only
    ''' clear it while it is set.
    ''' </summary>
    Public TgrInsert As Boolean

    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' The caption strip (TextBox1) and the window text, e.g. "PickUp" or "Index=3".
    ''' </summary>
    Public Property Caption As String
        Get
            Return TextBox1.Text
        End Get
        Set(value As String)
            TextBox1.Text = value
            Me.Text = value
        End Set
    End Property

#Region "インデックス"
    ''' <summary>
    ''' The block of the caret: the number of line feeds before SelectionStart, kept within 0 to
    ''' PickPnt.Count (Count is the empty line after the last block, where a new point is
    ''' appended). -1 while there are no picks.
    ''' </summary>
    Public Function GetIndex() As Integer
        If PickPnt Is Nothing Then Return -1
        Dim Head As String = RichTextBox1.Text.Substring(0, Math.Min(RichTextBox1.SelectionStart, Len(RichTextBox1.Text)))
        Dim Idx As Integer = Len(Head) - Len(Replace(Head, vbLf, ""))
        If Idx > PickPnt.Count Then Idx = PickPnt.Count
        Return Idx
    End Function

    ''' <summary>
    ''' Selects block VarIndex (kept within 0 to PickPnt.Count), highlights it and redraws.
    ''' </summary>
    Public Sub SetIndex(ByVal VarIndex As Integer)
        If PickPnt Is Nothing Then Exit Sub
        If VarIndex < 0 Then VarIndex = 0
        If VarIndex > PickPnt.Count Then VarIndex = PickPnt.Count
        RichTextBox1.SelectionLength = 0
        RichTextBox1.SelectionStart = SrcHeadIndex(VarIndex)
        IndexChange()
    End Sub

    ''' <summary>
    ''' Character index of the head of block VarIndex, as RefreshOutPut counts it: each earlier
    ''' line adds its length plus one for vbLf. An index past the last line gives the text length.
    ''' </summary>
    Public Function SrcHeadIndex(ByVal VarIndex As Integer) As Integer
        Return Math.Min(SrcRowHead(VarIndex), Len(RichTextBox1.Text))
    End Function

    ''' <summary>
    ''' Head of line VarIndex without the limit: for the line after the last one it is the text
    ''' length plus one, so IndexChange gives the empty append line a zero-length block.
    ''' </summary>
    Private Function SrcRowHead(ByVal VarIndex As Integer) As Integer
        Dim Lines() As String = Split(RichTextBox1.Text, vbLf)
        Dim Ret As Integer = 0
        For i As Integer = 0 To Math.Min(VarIndex, Lines.Length) - 1
            Ret += Len(Lines(i)) + 1
        Next
        Return Ret
    End Function
#End Region

#Region "入力・計算"
    Private Function NumInput(VarTitle As String, VarDeffalt As String, Optional VarStep As Single = 1) As String
        Dim Vc As New VolConsole
        With Vc
            If VarTitle = "" Then VarTitle = "数値を入力してください"
            .Title = VarTitle
            .TextBox1.Text = VarDeffalt
            .VolStep = Val(VarStep)
            .ShowDialog(Me)
        End With
        Dim D_Result As String = Vc.ResultCstr
        Vc.Dispose()
        Return D_Result
    End Function

    ''' <summary>
    ''' Rotates a point counter-clockwise about the origin by VarAng radians.
    ''' </summary>
    Private Function SpinXY(VarPos As Point2D, VarAng As Double) As Point2D
        Dim RtnXY As New Point2D
        RtnXY.X = SpinX(VarPos.X, VarPos.Y, VarAng)
        RtnXY.Y = SpinY(VarPos.X, VarPos.Y, VarAng)
        Return RtnXY
    End Function
    Private Function SpinX(X As Double, Y As Double, Ang As Double) As Double
        Return X * Math.Cos(Ang) - Y * Math.Sin(Ang)
    End Function
    Private Function SpinY(X As Double, Y As Double, Ang As Double) As Double
        Return X * Math.Sin(Ang) + Y * Math.Cos(Ang)
    End Function
    Private Shared Function ToRadian(ByVal Degrees As Double) As Double
        Return Math.PI / 180 * Degrees
    End Function
    Private Shared Function ToDegree(ByVal Radian As Double) As Double
        Return 180 / Math.PI * Radian
    End Function

    ''' <summary>
    ''' Centre of the arc of radius Radius from PntStart to PntEnd: CCW left of the chord, CW right
    ''' of it. The half chord is capped at Radius.
    ''' </summary>
    Private Function GetCenterCCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Radius As Double) As Point2D
        Dim Ang As Double = GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y)
        Dim HK As Double = PntStart.Distance(PntEnd) * 0.5
        If HK > Radius Then HK = Radius
        Dim Bcnt As Double = (Radius ^ 2 - HK ^ 2) ^ 0.5
        Return SpinXY(CreatePosXY(HK, Bcnt), Ang).ShiftPnt(PntStart.X, PntStart.Y)
    End Function
    Private Function GetCenterCW(ByVal PntStart As Point2D, ByVal PntEnd As Point2D, ByVal Radius As Double) As Point2D
        Dim Ang As Double = AngMod(GetAng(PntEnd.X - PntStart.X, PntEnd.Y - PntStart.Y))
        Dim HK As Double = PntStart.Distance(PntEnd) * 0.5
        If HK > Radius Then HK = Radius
        Dim Bcnt As Double = (Radius ^ 2 - HK ^ 2) ^ 0.5
        Return SpinXY(CreatePosXY(HK, -Bcnt), Ang).ShiftPnt(PntStart.X, PntStart.Y)
    End Function
#End Region

End Class
