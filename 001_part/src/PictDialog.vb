''' <summary>
''' 図形プレビュー用のモードレスフォーム。正方形の PictureBox に ClsViewPort で描く。
''' 尺度は渡された点列に合わせ、原点（スナップ点）を中心に取る。
''' </summary>
Public Class PictDialog
    Inherits Form

    Private PictureBox1 As New PictureBox
    Private ViewPort As New ClsViewPort

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(300, 300)
        PictureBox1.Location = New Point(0, 0)
        Me.Controls.Add(PictureBox1)
        ViewPort.Pict = PictureBox1
        ViewPort.SideLength = 300
        PictClear()
    End Sub

    ''' <summary>枠だけの空の表示</summary>
    Public Sub PictClear()
        ViewPort.DrawFrame()
    End Sub

    ''' <summary>点列を順に結んで描く</summary>
    Public Sub DrawPict(Pnts As List(Of XY))
        SetPath(Pnts.Select(Function(p) p.ToListD).ToList)
    End Sub

    ''' <summary>点列 {X,Y} を順に結んで描く（数値でない点は描かない）</summary>
    Public Sub SetPath(Pnts As List(Of List(Of Double)))
        ' Span becomes the largest absolute X or Y among finite points, so the view stays centred
        ' on the origin. For example, (3,-8) and (5,2) give 8, and the margin below makes it 8.8.
        Dim Span As Double = 0
        For Each p In Pnts
            If IsFinite(p) Then Span = Math.Max(Span, Math.Max(Math.Abs(p(0)), Math.Abs(p(1))))
        Next
        ' Keeps the scale nonzero when there are no finite points or all of them lie at the
        ' origin.
        If Span = 0 Then Span = 1
        Span *= 1.1
        ViewPort.Scale({Span, -Span}, {-Span, Span})
        ViewPort.DrawFrame()
        ' A segment is drawn only when both of its ends are finite, so a non-numeric point splits
        ' the path. With fewer than two points only the frame shows.
        For i As Integer = 1 To Pnts.Count - 1
            If IsFinite(Pnts(i - 1)) And IsFinite(Pnts(i)) Then
                ViewPort.AddLine(Pnts(i - 1).ToArray, Pnts(i).ToArray)
            End If
        Next
    End Sub

    Public Sub AddCircle(Pos() As Double)
        ViewPort.AddCircle(Pos)
    End Sub

    Public Sub AddLine(PntS() As Double, PntE() As Double)
        ViewPort.AddLine(PntS, PntE)
    End Sub

    ''' <summary>
    ''' Reads entries 0 and 1, so every point needs at least two values.
    ''' </summary>
    Private Shared Function IsFinite(p As List(Of Double)) As Boolean
        Return Not (Double.IsNaN(p(0)) Or Double.IsInfinity(p(0)) Or Double.IsNaN(p(1)) Or Double.IsInfinity(p(1)))
    End Function
End Class
