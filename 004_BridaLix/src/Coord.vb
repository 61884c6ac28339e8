' Builds a coordinate-system description from a slash-separated settings string, with two or three
' Axis values parsed from comma-separated groups. SysVar reads or writes all the axes' SysVar
' strings at once.
Option Strict Off

Public Class DimensionSet
  Public Name As String
  Public AxisH, AxisV, AxisD As Axis
  Public G_Act() As String
  Public G_DimModal As String
  Public Order As Boolean
  Public Turn As Boolean

  Public Property SysVar() As String()
    Get
      ' An unset AxisD structure has a Nothing SysVar, which VB treats as equal to "", so the
      ' result has two elements.
      If AxisD.SysVar <> "" Then
        Return {AxisH.SysVar, AxisV.SysVar, AxisD.SysVar}
      Else
        Return {AxisH.SysVar, AxisV.SysVar}
      End If
    End Get
    Set(value As String())
      AxisH.SysVar = value(0)
      AxisV.SysVar = value(1)
      ' A two-element value throws here, and the catch leaves AxisD unchanged.
      Try
        AxisD.SysVar = value(2)
      Catch ex As Exception

      End Try
    End Set
  End Property

  Public Sub SetDimension(VarSetStr As String)
    Dim Dat() As String = Split(VarSetStr, "/")
    If UBound(Dat) < 6 Then
      MsgBox("座標系 " & Dat(0) & "の設定は不正です")
      Exit Sub
    End If
    Name = Dat(0)
    AxisH = New Axis : AxisH.SetAxis(Dat(1))
    AxisV = New Axis : AxisV.SetAxis(Dat(2))
    G_Act = Split(Dat(3), ",")
    G_DimModal = Dat(4)
    ' Order and Turn are only ever set True, never reset, so a repeated call keeps an earlier
    ' True.
    If LCase(Dat(5)) = "fwr" Then
      Order = True
    End If
    If LCase(Dat(5)) = "true" Then
      Order = True
    End If
    If LCase(Dat(6)).StartsWith("t", StringComparison.Ordinal) Then
      Turn = True
    End If
    If UBound(Dat) >= 7 Then
      AxisD = New Axis
      AxisD.SetAxis(Dat(7))
    End If

  End Sub
End Class

Public Structure Axis
  Public KeyAbs As String
  Public KeyInc As String
  Public KeyExt As String
  Public Ratio As Single
  Public SysVar As String
  Public Sub SetAxis(VarStr As String)
    Dim Dat() As String = Split(VarStr, ",")
    KeyAbs = Dat(0)
    KeyInc = Dat(1)
    KeyExt = Dat(2)
    ' Val reads leading numeric text: "0.5mm" gives 0.5, "abc" gives 0.
    Ratio = Val(Dat(3))
    SysVar = Dat(4)
  End Sub
End Structure
