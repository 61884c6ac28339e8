''' <summary>
''' Holds a 2D coordinate with a Tag label and a Layer name, and offers the distance, midpoint,
''' offset and tolerance checks that EntDraw uses. As a structure it is copied on assignment, so
''' SetXY and ArrayXY change only the variable they are called on.
''' </summary>
Public Structure Point2D
    Dim X As Double
    Dim Y As Double
    Dim Tag As String
    Dim Layer As String
    ''' <summary>
    ''' Returns the copy boxed as Object, so callers must cast it.
    ''' </summary>
    ReadOnly Property Clone As Object
        Get
            Dim Ret As New Point2D
            With Me
                Ret.X = .X
                Ret.Y = .Y
                Ret.Tag = .Tag
                Ret.Layer = .Layer
            End With
            Return Ret
        End Get
    End Property
    Function Distance(ByVal VarXY As Point2D) As Double
        Dim DiffX As Double = VarXY.X - Me.X
        Dim DiffY As Double = VarXY.Y - Me.Y
        Return (DiffX ^ 2 + DiffY ^ 2) ^ 0.5
    End Function
    Function MidPnt(ByVal Var As Point2D) As Point2D
        Dim Ret As New Point2D
        Ret.X = (X + Var.X) * 0.5
        Ret.Y = (Y + Var.Y) * 0.5
        Return Ret
    End Function
    ''' <summary>
    ''' Uses strictly less than ErrRng, unlike the &lt;= that EntDraw uses for lines and rings.
    ''' </summary>
    Function OnCheck(ByVal TgtXY As Point2D) As Boolean
        If Distance(TgtXY) < ErrRng Then
            Return True
        Else
            Return False
        End If
    End Function
    Sub SetXY(ByVal VarX As Double, ByVal VarY As Double)
        Me.X = VarX
        Me.Y = VarY
    End Sub
    ''' <summary>
    ''' The new point carries no Tag or Layer.
    ''' </summary>
    Function ShiftPnt(ByVal DiffX As Double, ByVal DiffY As Double) As Point2D
        Dim Accu As New Point2D
        Accu.X = X + DiffX
        Accu.Y = Y + DiffY
        Return Accu
    End Function
    Function GetArrXY() As Double()
        Return {X, Y}
    End Function
    ''' <summary>
    ''' The setter reads only the first two elements, so the array needs at least two.
    ''' </summary>
    Property ArrayXY As Double()
        Get
            Return {X, Y}
        End Get
        Set(value As Double())
            X = value(0)
            Y = value(1)
        End Set
    End Property
End Structure
