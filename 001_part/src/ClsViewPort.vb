' Maps a world-coordinate rectangle onto a square PictureBox and draws lines and circles on its
' bitmap. The Scale properties hold the world edges, and X_Cnv and Y_Cnv turn a world point into a
' pixel, flipping Y so larger world Y is drawn higher. DrawFrame must run first, because it
' creates the black bitmap that the other drawing methods paint on. AddCircle also saves a
' snapshot in MasterImg. AddCircleR and RestoreImg rebuild the shown image from that snapshot, so
' AddCircle must have run before either of them.
Option Strict On
Public Class ClsViewPort
    Public Property Pict As PictureBox
    ''' <summary>
    ''' The box is kept square: the getter reads only Height, and the setter writes both sides and
    ''' ignores zero, leaving the size unchanged.
    ''' </summary>
    Public Property SideLength() As Integer
        Get
            Return Pict.Height
        End Get
        Set(ByVal value As Integer)
            If value = 0 Then Exit Property
            Pict.Height = value
            Pict.Width = value
        End Set
    End Property
    ''' <summary>
    ''' ScaleHeight is Top minus Bottom, so with Top above Bottom, world Y grows upward on screen.
    ''' </summary>
    Private S_Top As Double
    Private S_Bottom As Double
    Private S_Left As Double
    Private S_Right As Double
    ''' <summary>
    ''' Holds a copy of the image taken at the end of each AddCircle, used as the base for
    ''' AddCircleR and RestoreImg.
    ''' </summary>
    Private MasterImg As Bitmap
    Public Property ScaleTop() As Double
        Get
            Return S_Top
        End Get
        Set(ByVal value As Double)
            S_Top = value
        End Set
    End Property
    Public Property ScaleBottom() As Double
        Get
            Return S_Bottom
        End Get
        Set(ByVal value As Double)
            S_Bottom = value
        End Set
    End Property
    Public Property ScaleHeight() As Double
        Get
            Return (S_Top - S_Bottom)
        End Get
        Set(ByVal value As Double)
            ' Resizes about the current vertical centre: with Top 10 and Bottom 0, setting 4 gives
            ' centre 5, Top 7 and Bottom 3.
            Dim Ydif As Double = (S_Top + S_Bottom) / 2
            ScaleTop = Ydif + (value * 0.5)
            ScaleBottom = Ydif - (value * 0.5)
        End Set
    End Property
    Public Property ScaleLeft() As Double
        Get
            Return S_Left
        End Get
        Set(ByVal value As Double)
            S_Left = value
        End Set
    End Property
    Public Property ScaleRight() As Double
        Get
            Return S_Right
        End Get
        Set(ByVal value As Double)
            S_Right = value
        End Set
    End Property
    Public Property ScaleWidth() As Double
        Get
            Return S_Right - S_Left
        End Get
        Set(ByVal value As Double)
            ' Same centred resize horizontally, keeping the midpoint of Left and Right.
            Dim Xdif As Double = (S_Right + S_Left) / 2
            ScaleRight = Xdif + (value * 0.5)
            ScaleLeft = Xdif - (value * 0.5)
        End Set
    End Property
    ''' <summary>
    ''' Each array gives the vertical value first, so TopLeft is (top, left) and BottomRight is
    ''' (bottom, right), the reverse of the (x, y) order used by AddLine and AddCircle.
    ''' </summary>
    Public Sub Scale(ByVal TopLeft() As Double, ByVal BottomRight() As Double)
        ScaleTop = TopLeft(0)
        ScaleLeft = TopLeft(1)
        ScaleBottom = BottomRight(0)
        ScaleRight = BottomRight(1)
    End Sub
    Public Property X_Center() As Double
        Get
            Return (ScaleRight + ScaleLeft) * 0.5
        End Get
        Set(ByVal value As Double)
            ' Moves both edges by the same offset, so the width is kept and the view only pans.
            Dim Xdif As Double = value - X_Center
            ScaleLeft = ScaleLeft + Xdif
            ScaleRight = ScaleRight + Xdif
        End Set
    End Property
    Public Property Y_Center() As Double
        Get
            Return (ScaleTop + ScaleBottom) * 0.5
        End Get
        Set(ByVal value As Double)
            Dim Ydif As Double = value - Y_Center
            ScaleTop = ScaleTop + Ydif
            ScaleBottom = ScaleBottom + Ydif
        End Set
    End Property
    ''' <summary>
    ''' Measures from the left and top edges, which gives the same pixel as X_Cnv and Y_Cnv, which
    ''' measure from the centre.
    ''' </summary>
    Private Function Za_Convert(ByVal Arr() As Double) As Point
        Dim Rp As New Point
        Dim DX As Double = Arr(0) - ScaleLeft
        Dim xx As Integer = CInt(SideLength * (DX / ScaleWidth))
        Dim DY As Double = ScaleTop - Arr(1)
        Dim Yy As Integer = CInt(SideLength * (DY / ScaleHeight))
        Rp.X = xx
        Rp.Y = Yy
        Return Rp
    End Function
    Private Function X_Ratio() As Double
        Return SideLength / ScaleWidth
    End Function
    Private Function Y_Ratio() As Double
        Return SideLength / ScaleHeight
    End Function
    Public Function X_Cnv(ByVal Var As Double) As Integer
        Dim Xdif As Double = Var - X_Center
        ' Pixels per world unit times the offset from centre, plus half the side: with Left -5,
        ' Right 5 and SideLength 200 the ratio is 20, so X_Cnv(5) is 200 and X_Cnv(0) is 100.
        Return CInt((X_Ratio() * Xdif) + (SideLength * 0.5))
    End Function
    Public Function Y_Cnv(ByVal Var As Double) As Integer
        ' Subtracts in reverse order because pixel rows grow downward while world Y grows upward.
        Dim Ydif As Double = Y_Center - Var
        Return CInt((Y_Ratio() * Ydif) + (SideLength * 0.5))
    End Function
    Public Sub AddLine(ByVal PntS As Double(), ByVal PntE As Double())
        Dim P1 As New Point
        P1.X = X_Cnv(PntS(0))
        P1.Y = Y_Cnv(PntS(1))
        Dim P2 As New Point
        P2.X = X_Cnv(PntE(0))
        P2.Y = Y_Cnv(PntE(1))
        ' Draws straight onto the shown bitmap, so Pict.Image must already be a Bitmap, as
        ' DrawFrame makes it. The line reaches MasterImg only at the next AddCircle.
        Dim WrkBtm As Bitmap = CType(Pict.Image, Bitmap)
        Dim GRP As Graphics = Graphics.FromImage(WrkBtm)
        Dim WPen As New Pen(Color.White, 1)
        GRP.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        GRP.DrawLine(WPen, P1, P2)
        WPen.Dispose()
        GRP.Dispose()
        Pict.Image = CType(WrkBtm, Image)
    End Sub
    Public Sub AddCircle(ByVal Pos As Double())
        Dim X_ As Integer = X_Cnv(Pos(0))
        Dim Y_ As Integer = Y_Cnv(Pos(1))
        ' R_ is the circle's diameter, 2% of the side, and R_Ox2 is half of it, which centres the
        ' ellipse box on the point: side 500 gives diameter 10 and offset 5.
        Dim R_ As Integer = CInt(SideLength * 0.02)
        Dim R_Ox2 As Integer = CInt(R_ * 0.5)
        Dim WrkBtm As Bitmap = CType(Pict.Image, Bitmap)
        Dim GRP As Graphics = Graphics.FromImage(WrkBtm)
        Dim WPen As New Pen(Color.Yellow, 1)
        GRP.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        GRP.DrawEllipse(WPen, X_ - R_Ox2, Y_ - R_Ox2, R_, R_)
        WPen.Dispose()
        GRP.Dispose()
        Pict.Image = CType(WrkBtm, Image)
        ' Saves a copy of everything drawn so far, this circle included.
        MasterImg = CType(WrkBtm.Clone, Bitmap)
    End Sub
    Public Sub AddCircleR(ByVal Pos As Double())
        Dim X_ As Integer = X_Cnv(Pos(0))
        Dim Y_ As Integer = Y_Cnv(Pos(1))
        Dim R_ As Integer = CInt(SideLength * 0.02)
        Dim R_Ox2 As Integer = CInt(R_ * 0.5)
        ' Draws on a fresh copy of the snapshot rather than on the shown image, so each call
        ' replaces the previous red circle instead of adding another.
        Dim WrkBtm As Bitmap = CType(MasterImg.Clone, Bitmap)
        Dim GRP As Graphics = Graphics.FromImage(WrkBtm)
        Dim WPen As New Pen(Color.Red, 1)
        GRP.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        GRP.DrawEllipse(WPen, X_ - R_Ox2, Y_ - R_Ox2, R_, R_)
        WPen.Dispose()
        GRP.Dispose()
        ' The old image is disposed only after the new one is assigned, so the box never shows a
        ' disposed bitmap.
        Dim Old As Image = Pict.Image
        Pict.Image = CType(WrkBtm, Image)
        If Old IsNot Nothing Then Old.Dispose()
    End Sub
    Public Sub RestoreImg()
        Dim Old As Image = Pict.Image
        ' Shows a copy, not MasterImg itself, so disposing the shown image later leaves the
        ' snapshot intact.
        Pict.Image = CType(MasterImg.Clone, Bitmap)
        If Old IsNot Nothing Then Old.Dispose()
    End Sub
    Public Sub DrawFrame()
        Dim Bmp As New Bitmap(Pict.Width, Pict.Height)
        Dim GRP As Graphics = Graphics.FromImage(Bmp)
        ' The border starts at pixel 1 and spans SideLength minus 3, so its far edge lands at
        ' SideLength minus 2: side 100 draws from 1 to 98.
        Dim Cnt As Integer = SideLength - 3
        Dim WPen As New Pen(Color.White, 1)
        GRP.FillRectangle(Brushes.Black, GRP.VisibleClipBounds)
        GRP.DrawRectangle(WPen, 1, 1, Cnt, Cnt)
        WPen.Dispose()
        GRP.Dispose()
        Pict.Image = Bmp
    End Sub
End Class
