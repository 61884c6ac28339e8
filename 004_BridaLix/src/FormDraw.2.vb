' Maps drawing coordinates to pixels in the picture box and renders the drawing and its snap
' marker. The visible world range runs from MinEdge to MaxEdge; one scale rate, taken from the X
' span and the picture width, serves both axes, and Y is flipped so that larger world Y appears
' higher on screen. DrawPict renders the entities on visible layers into a new bitmap and keeps it
' in Img. SetSnap then finds the visible vertex or crossing nearest the cursor, stores it in
' SnapPnt, and draws a circle on a copy of Img, so Img itself stays unmarked.
Partial Public Class FormDraw
    Inherits System.Windows.Forms.Form

#Disable Warning CA2213 ' 破棄可能なフィールドは破棄する必要があります
#Enable Warning CA2213 ' 破棄可能なフィールドは破棄する必要があります

    ''' <summary>
    ''' Only the X span sets the scale, so pixels per world unit are the same on both axes.
    ''' </summary>
    Private ReadOnly Property EdgeLong As Double
        Get
            Return MaxEdge.X - MinEdge.X
        End Get
    End Property
    ''' <summary>
    ''' With a picture 800 pixels wide and an EdgeLong of 200, the rate is 4, so a length of 12.5
    ''' becomes 50 pixels; CInt rounds to the nearest integer.
    ''' </summary>
    Private Function ScaleCnv(ByVal Var As Double) As Integer
        Dim Rate As Double = Pict.Width / EdgeLong
        Return CInt(Var * Rate)
    End Function
    Private Function ScaleInv(ByVal Var As Integer) As Double
        Dim Rate As Double = EdgeLong / Pict.Width
        Return Var * Rate
    End Function
    Private Function CnvX(ByVal VarX As Double) As Integer
        Return ScaleCnv(VarX - MinEdge.X)
    End Function
    Private Function InvX(ByVal VarX As Integer) As Double
        Return ScaleInv(VarX) + MinEdge.X
    End Function
    ''' <summary>
    ''' MaxEdge.Y maps to pixel row 0. With MaxEdge.Y = 100 and a rate of 4, Y = 90 maps to row 40.
    ''' </summary>
    Private Function CnvY(ByVal VarY As Double) As Integer
        Return ScaleCnv(MaxEdge.Y - VarY)
    End Function
    Private Function InvY(ByVal VarY As Integer) As Double
        Return MaxEdge.Y - ScaleInv(VarY)
    End Function
    ''' <summary>
    ''' Returns the current view as two corners: minimum first, then maximum.
    ''' </summary>
    Public Function GetCrtArea() As List(Of Point2D)
        Return New List(Of Point2D) From {MinEdge, MaxEdge}
    End Function
    ''' <summary>
    ''' Compares the first and last picked points with OnCheck; a single pick is compared with
    ''' itself.
    ''' </summary>
    Private ReadOnly Property TgrPathClose As Boolean
        Get
            Dim Result As Boolean
            If ModuleOutPut.PickPnt Is Nothing OrElse ModuleOutPut.PickPnt.Count = 0 Then
                Result = False
            Else
                Result = ModuleOutPut.PickPnt(0).OnCheck(ModuleOutPut.PickPnt(LastPickIndex))
            End If
            Return Result
        End Get
    End Property
    ''' <summary>
    ''' Count - 1 also gives -1 for an empty list, not only when the list is Nothing.
    ''' </summary>
    Private ReadOnly Property LastPickIndex As Integer
        Get
            Dim Result As Integer
            If ModuleOutPut.PickPnt Is Nothing Then
                Result = -1
            Else
                Result = ModuleOutPut.PickPnt.Count - 1
            End If
            Return Result
        End Get
    End Property
    ''' <summary>
    ''' X and Y are pixel positions; they are turned back into world coordinates before distances
    ''' are measured.
    ''' </summary>
    Private Sub SetSnap(ByVal X As Integer, ByVal Y As Integer)
        If PictEnt Is Nothing Then Exit Sub
        Dim NowPnt As Point2D = Nothing
        NowPnt.X = InvX(X)
        NowPnt.Y = InvY(Y)
        ' The search starts from the default Point2D, and its distance is the first threshold. If
        ' no candidate is closer, the marker stays at that default point.
        Dim BasePnt As Point2D = Nothing
        Dim TgtDist As Double = NowPnt.Distance(BasePnt)
        Dim SnapTags As New List(Of String)
        For Each tgte As EntDraw In PictEnt
            If EnhLayer.IndexOf(tgte.Layer).Equals(-1) Then Continue For
            For Each cp As Point2D In tgte.Pos
                Dim Dist As Double = NowPnt.Distance(cp)
                ' A candidate within ErrRng of the best distance only adds its tag, even when it
                ' is slightly closer. A candidate clearly closer replaces the base point and
                ' restarts the tag list.
                If Math.Abs(Dist - TgtDist) <= ErrRng Then
                    If Not SnapTags.IndexOf(cp.Tag).Equals(-1) Then Continue For
                    SnapTags.Add(cp.Tag)
                ElseIf Dist < TgtDist Then
                    BasePnt = cp
                    TgtDist = Dist
                    SnapTags = New List(Of String)
                    SnapTags.Add(cp.Tag)
                End If
            Next
        Next
        ' A crossing carries its layers as one tab-separated string and counts only when every one
        ' of those layers is shown.
        For Each cp As Point2D In PictCross
            Dim CrossLayers() As String = Split(cp.Layer, vbTab)
            Dim AllShown As Boolean = True
            For Each chk In CrossLayers
                If Not EnhLayer.IndexOf(chk).Equals(-1) Then Continue For
                AllShown = False
                Exit For
            Next
            If Not AllShown Then Continue For
            Dim Dist As Double = NowPnt.Distance(cp)
            If Math.Abs(Dist - TgtDist) <= ErrRng Then
                Dim AddTag As String = cp.Tag
                If Not SnapTags.IndexOf(AddTag).Equals(-1) Then Continue For
                SnapTags.Add(AddTag)
            ElseIf Dist < TgtDist Then
                BasePnt.X = cp.X
                BasePnt.Y = cp.Y
                TgtDist = Dist
                SnapTags = New List(Of String)
                Dim AddTag As String = cp.Tag
                SnapTags.Add(AddTag)
            End If
        Next
        SnapPnt = BasePnt
        ' Each tag that ties at the snap distance goes on its own tooltip line.
        _hintTip.SetToolTip(Pict, Join(SnapTags.ToArray, vbNewLine))
        ' The marker is drawn on a clone, so Img keeps the unmarked drawing for the next call.
        Dim ReImg As Bitmap = Img.Clone()
        Dim g As Graphics = Graphics.FromImage(ReImg)
        Dim l As Pen = CreatePenACI(SnapColor)
        ' Moving back by half of SnapSize centres the circle on the snap point.
        Dim zX As Integer = CnvX(BasePnt.X) - SnapSize * 0.5
        Dim zY As Integer = CnvY(BasePnt.Y) - SnapSize * 0.5
        g.DrawEllipse(l, zX, zY, SnapSize, SnapSize)
        l.Dispose()
        g.Dispose()
        Dim OldImg As Image = Pict.Image
        Pict.Image = ReImg
        ' The previous marked copy is disposed, but Img is kept because later calls clone it.
        If OldImg IsNot Nothing AndAlso OldImg IsNot Img Then OldImg.Dispose()
        If SnapConsole.Visible Then SnapConsole.Visible = False
    End Sub
    ''' <summary>
    ''' AreaXY goes to SetPictRange before drawing, since the conversions depend on MinEdge and
    ''' MaxEdge.
    ''' </summary>
    Public Sub DrawPict(Optional AreaXY As List(Of Point2D) = Nothing)
        If Pict Is Nothing OrElse PictEnt Is Nothing Then Exit Sub
        SetPictRange(AreaXY)
        Dim ReImg As New Bitmap(Pict.Width, Pict.Height)
        Dim g As Graphics = Graphics.FromImage(ReImg)
        If TgrAntiAlias Then g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For Each tgte As EntDraw In PictEnt
            If EnhLayer.IndexOf(tgte.Layer).Equals(-1) Then Continue For
            ' UCase makes the type match case-insensitive; entities of any other type are not
            ' drawn.
            Select Case UCase(tgte.EntType)
                Case "LINE"
                    DrawLine(g, tgte)
                Case "CIRCLE", "ARC"
                    DrawArc(g, tgte)
                Case "LWPOLYLINE"
                    DrawPoly(g, tgte)
            End Select
        Next
        ' After the entities are drawn, the picked points are overlaid either as a path or as
        ' separate points, depending on PntList.TgrPath.
        If PntList.TgrPath Then
            PathDraw(g)
        Else
            PointDraw(g)
        End If
        g.Dispose()
        Img = ReImg
        Pict.Image = Img
    End Sub

End Class
