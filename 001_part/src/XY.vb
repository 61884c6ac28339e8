''' <summary>
''' A mutable 2D point with shared helpers for plane geometry. Spin rotates a point about the
''' origin. GetSpinXY builds on it to rotate about any centre. DistCalc measures distance, and
''' GetAng gives a direction angle from 0 up to 2π. GetP3RadiasCenter finds the centre of the circle
''' through three points, and GetP3Radias combines it with DistCalc to get the radius.
''' </summary>
Public Class XY
    Public Property X() As Double
    Public Property Y() As Double
    Public Sub SetXY(ByVal X_ As Double, ByVal Y_ As Double)
        X = X_
        Y = Y_
    End Sub
    Public ReadOnly Property Clone() As XY
        Get
            ' Returns a new instance, so changing the copy leaves this point unchanged.
            Return XY.CreateXY(X, Y)
        End Get
    End Property
    Public Sub Spin(ByVal AngRad As Double)
        ' Counter-clockwise rotation about the origin. Both results are computed before X is
        ' overwritten, so Y_ still uses the old X. For example, (1, 0) turned by π/2 gives about
        ' (0, 1).
        Dim X_ As Double = X * Math.Cos(AngRad) - (Y * Math.Sin(AngRad))
        Dim Y_ As Double = X * Math.Sin(AngRad) + (Y * Math.Cos(AngRad))
        X = X_
        Y = Y_
    End Sub
    Public ReadOnly Property ToListD() As List(Of Double)
        Get
            Return New List(Of Double) From {X, Y}
        End Get
    End Property
    Public Shared Function CreateXY(ByVal X_ As Double, ByVal Y_ As Double) As XY
        Dim WXY As New XY
        WXY.SetXY(X_, Y_)
        Return WXY
    End Function
    Public Shared Function DistCalc(ByVal Pnt1 As XY, ByVal Pnt2 As XY) As Double
        Dim DXX As Double = Math.Pow(Pnt2.X - Pnt1.X, 2)
        Dim DYY As Double = Math.Pow(Pnt2.Y - Pnt1.Y, 2)
        Return Math.Pow(DXX + DYY, 0.5)
    End Function
    Public Shared Function GetSpinXY(ByVal Pnt As XY, ByVal Cent As XY, ByVal AngRad As Double) As XY
        ' Shifts so that Cent becomes the origin, rotates, then shifts back, leaving Pnt itself
        ' unchanged.
        Dim RetP As XY = CreateXY(Pnt.X - Cent.X, Pnt.Y - Cent.Y)
        RetP.Spin(AngRad)
        Return CreateXY(RetP.X + Cent.X, RetP.Y + Cent.Y)
    End Function
    Private Shared Function ChkEQ(ByVal Chk1 As Double, ByVal Chk2 As Double) As Boolean
        ' Values closer than 0.001 count as equal, whatever their size.
        Dim Chk As Single = 0.001
        Return (Math.Abs(Chk1 - Chk2) < Chk)
    End Function
    Public Shared Function GetAng(ByVal VarX As Double, ByVal VarY As Double) As Double
        Dim RetVal As Double = Math.Atan2(VarY, VarX)
        ' Atan2 returns -π to π, and adding 2π moves negative results into 0 to 2π: (0, -1) gives
        ' -π/2, which becomes 3π/2.
        If RetVal < 0 Then RetVal = RetVal + (2 * Math.PI)
        Return RetVal
    End Function
    Public Shared Function GetP3Radias(ByVal Pnt1 As XY, ByVal Pnt2 As XY, ByVal Pnt3 As XY) As Double
        ' All three points lie on the circle, so the distance from the centre to Pnt2 is the
        ' radius.
        Return (XY.DistCalc(XY.GetP3RadiasCenter(Pnt1, Pnt2, Pnt3), Pnt2))
    End Function
    ''' <summary>
    ''' Intersects the perpendicular bisectors of P1-P2 and P2-P3. (MidX12, MidY12) is the midpoint
    ''' of P1-P2 and (MidX23, MidY23) is the midpoint of P2-P3. Example: (1,0), (0,1), (-1,0) give
    ''' the centre (0,0).
    ''' </summary>
    Public Shared Function GetP3RadiasCenter(ByVal Pnt1 As XY, ByVal Pnt2 As XY, ByVal Pnt3 As XY) As XY
        Dim x1 As Double = Pnt1.X
        Dim y1 As Double = Pnt1.Y
        Dim x2 As Double = Pnt2.X
        Dim y2 As Double = Pnt2.Y
        Dim x3 As Double = Pnt3.X
        Dim y3 As Double = Pnt3.Y
        Dim MidX12 As Double = (x1 + x2) / 2
        Dim MidY12 As Double = (y1 + y2) / 2
        Dim MidX23 As Double = (x2 + x3) / 2
        Dim MidY23 As Double = (y2 + y3) / 2
        Dim RetCrd As XY = Nothing
        ' A chord with equal x has a horizontal bisector, y = its mid Y, and a chord with equal y
        ' has a vertical bisector, x = its mid X. These branches use those lines directly, because
        ' the slope tan(angle + π/2) of a vertical bisector cannot be used.
        If ChkEQ(x1, x2) And ChkEQ(y2, y3) Then
            RetCrd = CreateXY(MidX23, MidY12)
        ElseIf ChkEQ(y1, y2) And ChkEQ(x2, x3) Then
            RetCrd = CreateXY(MidX12, MidY23)
        ElseIf ChkEQ(x1, x2) Then
            ' Writes the P2-P3 bisector as y = a1·x + b1 and meets it with the horizontal line y =
            ' MidY12.
            Dim a1 As Double = Math.Tan(XY.GetAng(x3 - x2, y3 - y2) + Math.PI / 2)
            Dim b1 As Double = (MidY23) - a1 * (MidX23)
            RetCrd = CreateXY((MidY12 - b1) / a1, MidY12)
        ElseIf ChkEQ(y1, y2) Then
            Dim a1 As Double = Math.Tan(XY.GetAng(x3 - x2, y3 - y2) + Math.PI / 2)
            Dim b1 As Double = (MidY23) - a1 * (MidX23)
            RetCrd = CreateXY(MidX12, a1 * MidX12 + b1)
        ElseIf ChkEQ(x2, x3) Then
            Dim a2 As Double = Math.Tan(XY.GetAng(x2 - x1, y2 - y1) + Math.PI / 2)
            Dim b2 As Double = (MidY12) - a2 * (MidX12)
            RetCrd = CreateXY((MidY23 - b2) / a2, MidY23)
        ElseIf ChkEQ(y2, y3) Then
            Dim a2 As Double = Math.Tan(XY.GetAng(x2 - x1, y2 - y1) + Math.PI / 2)
            Dim b2 As Double = (MidY12) - a2 * (MidX12)
            RetCrd = CreateXY(MidX23, a2 * MidX23 + b2)
        Else
            Dim A2 As Double = Math.Tan(XY.GetAng(x2 - x1, y2 - y1) + Math.PI / 2)
            Dim B2 As Double = (MidY12) - A2 * (MidX12)
            Dim A1 As Double = Math.Tan(XY.GetAng(x3 - x2, y3 - y2) + Math.PI / 2)
            Dim B1 As Double = (MidY23) - A1 * (MidX23)
            ' Solves A2·x + B2 = A1·x + B1. The divisor is zero when the two chords are parallel.
            Dim xx As Double = (B1 - B2) / (A2 - A1)
            Dim yy As Double = A2 * (xx) + B2
            RetCrd = CreateXY(xx, yy)
        End If
        If RetCrd Is Nothing Then
            Stop
        End If
        Return RetCrd
    End Function
End Class
