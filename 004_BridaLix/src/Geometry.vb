Imports System.IO

''' <summary>
''' Output coordinate systems read from Files\Geometry.dat, one DimensionSet.SetDimension line
''' each (Name/H-axis/V-axis/G-codes/G-modal/Order/Turn[/D-axis]). Blank lines are skipped. Crt
''' selects the current set, and the Key*/Axis*/Crt* members all read that set. The Key arrays
''' are always in H,V order.
''' </summary>
Public Class Geometry
    Private FilePath_ As String = ""
    Public Dimension As New DimList
    Public Crt As Integer = 0

    ''' <summary>
    ''' The list of sets. Callers use both UBound(Dimension) and Dimension.Item(i), so it is a
    ''' List that also widens to an array.
    ''' </summary>
    Public Class DimList
        Inherits List(Of DimensionSet)
        Public Shared Widening Operator CType(ByVal VarList As DimList) As DimensionSet()
            Return VarList.ToArray
        End Operator
    End Class

    'ファイルパス (セット時に読み込む)
    Public Property FilePath As String
        Get
            Return FilePath_
        End Get
        Set(value As String)
            FilePath_ = value
            Dimension = New DimList
            For Each Line As String In Split(Replace(File.ReadAllText(value), vbCrLf, vbLf), vbLf)
                If Trim(Line) = "" Then Continue For
                Dim DimSet As New DimensionSet
                DimSet.SetDimension(Trim(Line))
                ' SetDimension has already reported a line with too few fields; it is left out.
                If DimSet.G_Act IsNot Nothing Then Dimension.Add(DimSet)
            Next
            ' A reload with fewer sets falls back to the first one.
            If Crt > Dimension.Count - 1 Then Crt = 0
        End Set
    End Property

    Public Function GetDimNameArray() As String()
        Dim Names As New List(Of String)
        For Each DimSet In Dimension
            Names.Add(DimSet.Name)
        Next
        Return Names.ToArray
    End Function

    Public Function GetCrtDimName() As String
        Return Dimension(Crt).Name
    End Function

    Public ReadOnly Property KeyAbsArray As String()
        Get
            Return {Dimension(Crt).AxisH.KeyAbs, Dimension(Crt).AxisV.KeyAbs}
        End Get
    End Property

    Public ReadOnly Property KeyIncArray As String()
        Get
            Return {Dimension(Crt).AxisH.KeyInc, Dimension(Crt).AxisV.KeyInc}
        End Get
    End Property

    Public ReadOnly Property KeyExtArray As String()
        Get
            Return {Dimension(Crt).AxisH.KeyExt, Dimension(Crt).AxisV.KeyExt}
        End Get
    End Property

    '深さ軸のキー (深さ軸が無ければ "")
    Public ReadOnly Property KeyDepth As String
        Get
            If Dimension(Crt).AxisD.KeyAbs Is Nothing Then Return ""
            Return Dimension(Crt).AxisD.KeyAbs
        End Get
    End Property

    '図面単位 → NC単位の倍率 (H, V)
    Public ReadOnly Property AxisRngArr As Single()
        Get
            Return {Dimension(Crt).AxisH.Ratio, Dimension(Crt).AxisV.Ratio}
        End Get
    End Property

    'True: H軸を先に出力
    Public ReadOnly Property Order As Boolean
        Get
            Return Dimension(Crt).Order
        End Get
    End Property

    'True: 旋盤 (turn)
    Public ReadOnly Property FlgTurn As Boolean
        Get
            Return Dimension(Crt).Turn
        End Get
    End Property

    '移動コード (早送り, 直線, 円弧CW, 円弧CCW ...)
    Public ReadOnly Property CrtPathCodeArray As String()
        Get
            Return Dimension(Crt).G_Act
        End Get
    End Property

    '平面指定コード (G17~G19)
    Public ReadOnly Property CrtDimCode As String
        Get
            Return Dimension(Crt).G_DimModal
        End Get
    End Property

    Public ReadOnly Property SysVarArray As String()
        Get
            Return Dimension(Crt).SysVar
        End Get
    End Property
End Class
