''' <summary>
''' Maps a world-coordinate rectangle onto a square PictureBox and draws lines and small circle
''' markers onto its bitmap. The four scale bounds set the mapping, and X_Cnv and Y_Cnv turn world
''' coordinates into pixels, flipping Y so that larger values appear higher. DrawFrame has to run
''' first because it creates the black bitmap that AddLine and AddCircle draw into. AddCircle saves
''' a copy of the picture in MasterImg, and AddCircleR and RestoreImg later clone that copy to show
''' one red marker or to return to the saved picture.
''' </summary>
Public Class ClsViewPort
	'꼭 필요한 핵심 변수들
	Private S_Top As Double, S_Bottom As Double, S_Left As Double, S_Right As Double
	''' <summary>
	''' Stays Nothing until AddCircle runs, so AddCircleR and RestoreImg need AddCircle to have been
	''' called at least once.
	''' </summary>
	Private MasterImg As Bitmap '한번 그려 놓은 원을 복구하기 위한 짝뚱이

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'사각형 뷰포트의 한장 차이에 귀찮아서 하나만 적어서 반담시킴
	Property Pict As PictureBox

	'폭과 높이를 같게...
	Property SideLength As Integer
		Get
			Return Pict.Height
		End Get
		Set(value As Integer)	'0 나오면 사인신호
			' Zero leaves the control untouched; any other value sets both sides, keeping the
			' square shape that the conversions assume, since the getter reads only Height.
			If value <> 0 Then				' 0 이면 신호만 보내고 나가는 사인
				Pict.Height = value
				Pict.Width = value
			End If
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Property ScaleTop As Double
		Get
			Return S_Top
		End Get
		Set(value As Double)	'Let 은 굳이 안적어도됨
			S_Top = value
		End Set
	End Property

	Property ScaleBottom As Double
		Get
			Return S_Bottom
		End Get
		Set(value As Double)
			S_Bottom = value
		End Set
	End Property

	Property ScaleHeight As Double
		Get
			Return S_Top - S_Bottom
		End Get
		Set(h As Double)
			' Resizes about the current center: with Top 10, Bottom 0 and h = 4, the center is 5,
			' giving Top 7 and Bottom 3.
			Dim Center As Double = (S_Top + S_Bottom) / 2
			ScaleTop = Center + h * 0.5
			ScaleBottom = Center - h * 0.5
		End Set
	End Property

	Property ScaleLeft As Double
		Get
			Return S_Left
		End Get
		Set(value As Double)
			S_Left = value
		End Set
	End Property

	Property ScaleRight As Double
		Get
			Return S_Right
		End Get
		Set(value As Double)
			S_Right = value
		End Set
	End Property

	Property ScaleWidth As Double
		Get
			Return S_Right - S_Left
		End Get
		Set(w As Double)
			Dim Center As Double = (S_Right + S_Left) / 2
			ScaleRight = Center + w * 0.5
			ScaleLeft = Center - w * 0.5
		End Set
	End Property

	''' <summary>
	''' Each array is ordered (y, x): index 0 holds the top or bottom y and index 1 the left or
	''' right x.
	''' </summary>
	Public Sub Scale(TopLeft() As Double, BottomRight() As Double)
		ScaleTop = TopLeft(0)
		ScaleLeft = TopLeft(1)
		ScaleBottom = BottomRight(0)
		ScaleRight = BottomRight(1)
	End Sub
	'''''''''''''''''''''''''''''''''''''''''

	Property X_Center As Double
		Get
			Return (ScaleRight + ScaleLeft) * 0.5
		End Get
		Set(value As Double)
			' Both edges move by the same amount, so the width is kept and the view only pans.
			Dim CenterPrev As Double = X_Center
			Dim Adj As Double = value - CenterPrev
			ScaleLeft += Adj
			ScaleRight += Adj
		End Set
	End Property

	Property Y_Center As Double
		Get
			Return (ScaleTop + ScaleBottom) * 0.5
		End Get
		Set(value As Double)
			Dim CenterPrev As Double = Y_Center
			Dim Adj As Double = value - CenterPrev
			ScaleTop += Adj
			ScaleBottom += Adj
		End Set
	End Property
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Function Za_Convert(ByVal Arr() As Double) As Point	'White-Box 아마 이렇게 된다
		Dim Pnt As Point = Nothing
		Dim X As Double = Arr(0) - ScaleLeft, px As Integer = CInt(SideLength * (X / ScaleWidth))
		Dim Y As Double = ScaleTop - Arr(1), py As Integer = CInt(SideLength * (Y / ScaleHeight))
		Pnt.X = px
		Pnt.Y = py
		Return Pnt
	End Function

	Private Function X_Ratio() As Double
		Return SideLength / ScaleWidth
	End Function

	Private Function Y_Ratio() As Double
		Return SideLength / ScaleHeight
	End Function

	Public Function X_Cnv(ByVal Var As Double) As Integer
		Dim X As Double = Var - X_Center
		' With SideLength 200, Left 0 and Right 10, the ratio is 20 and the center is 5, so a
		' world x of 7 maps to 20·2 + 100 = 140.
		Return CInt(X_Ratio() * X + SideLength * 0.5)
	End Function

	Public Function Y_Cnv(ByVal Var As Double) As Integer
		' Subtracting the value from the center makes larger world y give a smaller pixel row, so
		' up in the world is up on screen.
		Dim Y As Double = Y_Center - Var
		Return CInt(Y_Ratio() * Y + SideLength * 0.5)
	End Function

	Public Sub AddLine(ByVal PntS() As Double, ByVal PntE() As Double)
		Dim p1 As Point = Nothing
		p1.X = X_Cnv(PntS(0))
		p1.Y = Y_Cnv(PntS(1))
		Dim p2 As Point = Nothing
		p2.X = X_Cnv(PntE(0))
		p2.Y = Y_Cnv(PntE(1))

		' Draws into the bitmap the control already shows, as created by DrawFrame, and reassigns
		' it afterwards so the control displays the change.
		Dim Stage As Bitmap = CType(Pict.Image, Bitmap)
		Dim g As Graphics = Graphics.FromImage(Stage) '이 둘은 항상 세트
		Dim pn As New Pen(Color.White, 1)

		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		g.DrawLine(pn, p1, p2)
		pn.Dispose()
		g.Dispose()

		Pict.Image = Stage
	End Sub

	Public Sub AddCircle(ByVal Pos() As Double)
		Dim PX As Integer = X_Cnv(Pos(0))
		Dim PY As Integer = Y_Cnv(Pos(1))
		'------------------------------------------------------------------
		Dim WH As Integer = CInt(SideLength * 0.02)
		Dim R As Integer = CInt(WH * 0.5)
		'------------------------------------------------------------------
		Dim Stage As Bitmap = CType(Pict.Image, Bitmap)
		Dim g As Graphics = Graphics.FromImage(Stage)
		Dim pn As New Pen(Color.Yellow, 1)

		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		g.DrawEllipse(pn, PX - R, PY - R, WH, WH)
		pn.Dispose()
		g.Dispose()

		Pict.Image = Stage
		' Keeps this picture, with every circle drawn so far, as the base for later red markers
		' and restores.
		MasterImg = CType(Stage.Clone, Bitmap)
	End Sub

	Public Sub AddCircleR(ByVal Pos() As Double)
		Dim PX As Integer = X_Cnv(Pos(0))
		Dim PY As Integer = Y_Cnv(Pos(1))
		'------------------------------------------------------------------
		Dim WH As Integer = CInt(SideLength * 0.02)
		Dim R As Integer = CInt(WH * 0.5)
		'------------------------------------------------------------------
		Dim Stage As Bitmap = CType(MasterImg.Clone, Bitmap)
		Dim g As Graphics = Graphics.FromImage(Stage)
		Dim pn As New Pen(Color.Red, 1)

		g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
		g.DrawEllipse(pn, PX - R, PY - R, WH, WH)
		pn.Dispose()
		g.Dispose()

		Dim Old As Image = Pict.Image
		Pict.Image = Stage
		If Old IsNot Nothing Then Old.Dispose()

	End Sub

	Public Sub RestoreImg()
		Dim Old As Image = Pict.Image
		Pict.Image = CType(MasterImg.Clone, Image)
		If Old IsNot Nothing Then Old.Dispose()
	End Sub

	Public Sub DrawFrame()
		Dim Stage As New Bitmap(Pict.Width, Pict.Height)
		Dim g As Graphics = Graphics.FromImage(Stage)
		' The rectangle starts at (1,1) with a side of SideLength − 3, so its far edges land at
		' SideLength − 2, inside the bitmap.
		Dim WH As Integer = SideLength - 3
		Dim pn As New Pen(Color.White, 1)

		g.FillRectangle(Brushes.Black, g.VisibleClipBounds)
		g.DrawRectangle(pn, 1, 1, WH, WH)
		pn.Dispose()
		g.Dispose()

		Pict.Image = Stage
	End Sub
End Class
