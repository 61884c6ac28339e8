' Edits the taught point sequence from the point list: it sets per-point H/V flags, moves the
' selected point up or down one place, and reverses all or part of the order. Six lists in
' ModuleOutPut (PickPnt, IncH, IncV, PathCode, PathCodeSelect, ExtPathCode) are used as parallel
' columns, so every move or reversal rewrites all six at the same indices. Each public action
' calls ModuleOutPut.SetOld before its first change and RefreshOutPut afterwards. The order
' actions then call IndexChange so the list selection follows NcdIndex.
Partial Public Class FormPntList
    Inherits System.Windows.Forms.Form

    'リストで選択中の点はその前の教示も含abs傾きモード
    Private Sub ActInc()
        ' GetIndex returns -1 when nothing is selected, and nothing is changed then.
        Dim Idx As Integer = GetIndex()
        If Idx = -1 Then Exit Sub

        ' An index past the last point changes no per-point flag. It only raises a trigger flag
        ' and leaves without SetOld or RefreshOutPut. The cases are tried in order, and And on two
        ' Booleans is a plain logical and. FlgTurn and Order both True picks H, FlgTurn alone
        ' picks V, and anything else picks H.
        If Idx > UBound(ModuleOutPut.PickPnt.ToArray) Then
            Select Case True
                Case Geom.FlgTurn And Geom.Order
                    ModuleOutPut.TgrAbsH = True
                Case Geom.FlgTurn
                    ModuleOutPut.TgrAbsV = True
                Case Else
                    ModuleOutPut.TgrAbsH = True
            End Select
            Exit Sub
        End If
        If Geom.FlgTurn Then
            If Geom.Order Then
                ' A flag that is already set is not cleared. Instead the user is offered to set it
                ' on every later point. No question is asked when Idx is the last point, since
                ' there is nothing after it.
                If ModuleOutPut.IncH(Idx) Then
                    If Idx = UBound(ModuleOutPut.PickPnt.ToArray) OrElse MsgBox("以下倣いますか？", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    ModuleOutPut.SetOld()
                    ' The loop starts at Idx+1 because Idx's own flag is already True.
                    For i As Integer = Idx + 1 To UBound(ModuleOutPut.PickPnt.ToArray)
                        ModuleOutPut.IncH(i) = True
                    Next
                Else
                    ' SetOld comes before the first write on each path that changes data. It is
                    ' skipped on every early exit.
                    ModuleOutPut.SetOld()
                    ModuleOutPut.IncH(Idx) = True
                End If
            Else
                If ModuleOutPut.IncV(Idx) Then
                    If Idx = UBound(ModuleOutPut.PickPnt.ToArray) OrElse MsgBox("以下倣いますか？", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    ModuleOutPut.SetOld()
                    For i As Integer = Idx + 1 To UBound(ModuleOutPut.PickPnt.ToArray)
                        ModuleOutPut.IncV(i) = True
                    Next
                Else
                    ModuleOutPut.SetOld()
                    ModuleOutPut.IncV(Idx) = True
                End If
            End If
        Else
            ' Without FlgTurn, IncH and IncV are written together but only IncH is tested. A point
            ' with only IncV set therefore takes the "not yet set" branch.
            If ModuleOutPut.IncH(Idx) Then
                If Idx = UBound(ModuleOutPut.PickPnt.ToArray) OrElse MsgBox("以下倣いますか？", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.No Then
                    Exit Sub
                End If
                ModuleOutPut.SetOld()
                For i As Integer = Idx + 1 To UBound(ModuleOutPut.PickPnt.ToArray)
                    ModuleOutPut.IncH(i) = True
                    ModuleOutPut.IncV(i) = True
                Next
            Else
                ModuleOutPut.SetOld()
                ModuleOutPut.IncH(Idx) = True
                ModuleOutPut.IncV(Idx) = True
            End If
        End If
        ' This is reached only after at least one flag was written.
        ModuleOutPut.RefreshOutPut()
    End Sub

    'リストで選択中の点はその前の教示も含abs傾きモード2nd
    Private Sub ActInc2nd()
        Dim Idx As Integer = GetIndex()
        If Idx = -1 Then Exit Sub

        ' Past the last point, Order picks the V trigger and its absence picks H. FlgTurn plays no
        ' part in this method.
        If Idx > UBound(ModuleOutPut.PickPnt.ToArray) Then
            Select Case True
                Case Geom.Order
                    ModuleOutPut.TgrAbsV = True
                Case Else
                    ModuleOutPut.TgrAbsH = True
            End Select
            Exit Sub
        End If
        ' Order alone decides which list is handled. True means IncV and False means IncH, with
        ' the same propagate-or-set logic as ActInc.
        If Geom.Order Then
            If ModuleOutPut.IncV(Idx) Then
                If Idx = UBound(ModuleOutPut.PickPnt.ToArray) OrElse MsgBox("以下倣いますか？", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.No Then
                    Exit Sub
                End If
                ModuleOutPut.SetOld()
                For i As Integer = Idx + 1 To UBound(ModuleOutPut.PickPnt.ToArray)
                    ModuleOutPut.IncV(i) = True
                Next
            Else
                ModuleOutPut.SetOld()
                ModuleOutPut.IncV(Idx) = True
            End If
        Else
            If ModuleOutPut.IncH(Idx) Then
                If Idx = UBound(ModuleOutPut.PickPnt.ToArray) OrElse MsgBox("以下倣いますか？", MsgBoxStyle.YesNo, "確認") = MsgBoxResult.No Then
                    Exit Sub
                End If
                ModuleOutPut.SetOld()
                For i As Integer = Idx + 1 To UBound(ModuleOutPut.PickPnt.ToArray)
                    ModuleOutPut.IncH(i) = True
                Next
            Else
                ModuleOutPut.SetOld()
                ModuleOutPut.IncH(Idx) = True
            End If
        End If
        ModuleOutPut.RefreshOutPut()
    End Sub

    '選択point順序入れ替え
    Public Sub ActOrderUp()
        If ModuleOutPut.PickPnt Is Nothing OrElse ModuleOutPut.PickPnt.Count = 0 Then Exit Sub
        ' NcdIndex is the position being moved. A value past the last point leaves everything
        ' untouched.
        Dim m As Integer = NcdIndex
        If m > ModuleOutPut.PickPnt.Count - 1 Then Exit Sub
        ModuleOutPut.SetOld()
        ' Moving the first point up wraps it to the end. Each list appends a copy of element 0 and
        ' then removes the original. For example, [A,B,C] becomes [B,C,A].
        If m = 0 Then
            ModuleOutPut.PickPnt.Add(ModuleOutPut.PickPnt(m))
            ModuleOutPut.PickPnt.RemoveAt(m)
            ModuleOutPut.IncH.Add(ModuleOutPut.IncH(m))
            ModuleOutPut.IncH.RemoveAt(m)
            ModuleOutPut.IncV.Add(ModuleOutPut.IncV(m))
            ModuleOutPut.IncV.RemoveAt(m)
            ModuleOutPut.PathCode.Add(ModuleOutPut.PathCode(m))
            ModuleOutPut.PathCode.RemoveAt(m)
            ModuleOutPut.PathCodeSelect.Add(ModuleOutPut.PathCodeSelect(m))
            ModuleOutPut.PathCodeSelect.RemoveAt(m)
            ' SetPathCode is rerun for the new first point, the one after it, and the moved point
            ' now at the end. This happens after PickPnt to PathCodeSelect have moved but before
            ' ExtPathCode has. With a single point, only index 0 is redone.
            ModuleOutPut.SetPathCode(m)
            If m <> UBound(ModuleOutPut.PickPnt.ToArray) Then ModuleOutPut.SetPathCode(m + 1)
            ModuleOutPut.SetPathCode(ModuleOutPut.PickPnt.Count - 1)
            ModuleOutPut.ExtPathCode.Add(ModuleOutPut.ExtPathCode(m))
            ModuleOutPut.ExtPathCode.RemoveAt(m)
            ModuleOutPut.RefreshOutPut()
            NcdIndex = ModuleOutPut.PickPnt.Count - 1
        Else
            ' A copy is inserted one place earlier, which shifts the original to m+1, where it is
            ' removed. For example, m=2 on [A,B,C,D] gives [A,C,B,C,D] and then [A,C,B,D].
            ModuleOutPut.PickPnt.Insert(m - 1, ModuleOutPut.PickPnt(m))
            ModuleOutPut.PickPnt.RemoveAt(m + 1)
            ModuleOutPut.IncH.Insert(m - 1, ModuleOutPut.IncH(m))
            ModuleOutPut.IncH.RemoveAt(m + 1)
            ModuleOutPut.IncV.Insert(m - 1, ModuleOutPut.IncV(m))
            ModuleOutPut.IncV.RemoveAt(m + 1)
            ModuleOutPut.PathCode.Insert(m - 1, ModuleOutPut.PathCode(m))
            ModuleOutPut.PathCode.RemoveAt(m + 1)
            ModuleOutPut.PathCodeSelect.Insert(m - 1, ModuleOutPut.PathCodeSelect(m))
            ModuleOutPut.PathCodeSelect.RemoveAt(m + 1)
            ' The two swapped positions and the following point, if any, get their path code
            ' rebuilt.
            ModuleOutPut.SetPathCode(m - 1)
            ModuleOutPut.SetPathCode(m)
            If m <> UBound(ModuleOutPut.PickPnt.ToArray) Then ModuleOutPut.SetPathCode(m + 1)
            ModuleOutPut.ExtPathCode.Insert(m - 1, ModuleOutPut.ExtPathCode(m))
            ModuleOutPut.ExtPathCode.RemoveAt(m + 1)
            ModuleOutPut.RefreshOutPut()
            ' NcdIndex follows the moved point so that IndexChange reselects it.
            NcdIndex = m - 1
        End If
        IndexChange()
    End Sub

    '選択point順序入れ替え
    Public Sub ActOrderDown()
        If ModuleOutPut.PickPnt Is Nothing OrElse ModuleOutPut.PickPnt.Count = 0 Then Exit Sub

        Dim m As Integer = NcdIndex
        If m > ModuleOutPut.PickPnt.Count - 1 Then Exit Sub
        ModuleOutPut.SetOld()
        ' Moving the last point down wraps it to the front. Insert at 0 shifts the original to
        ' m+1, which is then removed.
        If m = ModuleOutPut.PickPnt.Count - 1 Then
            ModuleOutPut.PickPnt.Insert(0, ModuleOutPut.PickPnt(m))
            ModuleOutPut.PickPnt.RemoveAt(m + 1)
            ModuleOutPut.IncH.Insert(0, ModuleOutPut.IncH(m))
            ModuleOutPut.IncH.RemoveAt(m + 1)
            ModuleOutPut.IncV.Insert(0, ModuleOutPut.IncV(m))
            ModuleOutPut.IncV.RemoveAt(m + 1)
            ModuleOutPut.PathCode.Insert(0, ModuleOutPut.PathCode(m))
            ModuleOutPut.PathCode.RemoveAt(m + 1)
            ModuleOutPut.PathCodeSelect.Insert(0, ModuleOutPut.PathCodeSelect(m))
            ModuleOutPut.PathCodeSelect.RemoveAt(m + 1)
            ModuleOutPut.SetPathCode(m)
            ModuleOutPut.SetPathCode(0)
            ' The m>=1 guard covers a one-point list, where index 1 does not exist.
            If m >= 1 Then ModuleOutPut.SetPathCode(1)
            ModuleOutPut.ExtPathCode.Insert(0, ModuleOutPut.ExtPathCode(m))
            ModuleOutPut.ExtPathCode.RemoveAt(m + 1)
            ModuleOutPut.RefreshOutPut()
            NcdIndex = 0
        Else
            ' Insert at m+2 is valid even when m+2 equals Count, because that appends. Removing
            ' index m then leaves the point at m+1. For example, m=1 on [A,B,C,D] gives
            ' [A,B,C,B,D] and then [A,C,B,D].
            ModuleOutPut.PickPnt.Insert(m + 2, ModuleOutPut.PickPnt(m))
            ModuleOutPut.PickPnt.RemoveAt(m)
            ModuleOutPut.IncH.Insert(m + 2, ModuleOutPut.IncH(m))
            ModuleOutPut.IncH.RemoveAt(m)
            ModuleOutPut.IncV.Insert(m + 2, ModuleOutPut.IncV(m))
            ModuleOutPut.IncV.RemoveAt(m)
            ModuleOutPut.PathCode.Insert(m + 2, ModuleOutPut.PathCode(m))
            ModuleOutPut.PathCode.RemoveAt(m)
            ModuleOutPut.PathCodeSelect.Insert(m + 2, ModuleOutPut.PathCodeSelect(m))
            ModuleOutPut.PathCodeSelect.RemoveAt(m)
            ModuleOutPut.SetPathCode(m)
            ModuleOutPut.SetPathCode(m + 1)
            ' The point that now follows the moved one is refreshed only if it exists.
            If m + 2 <= ModuleOutPut.PickPnt.Count - 1 Then ModuleOutPut.SetPathCode(m + 2)
            ModuleOutPut.ExtPathCode.Insert(m + 2, ModuleOutPut.ExtPathCode(m))
            ModuleOutPut.ExtPathCode.RemoveAt(m)
            ModuleOutPut.RefreshOutPut()
            NcdIndex = m + 1
        End If
        IndexChange()
    End Sub

    '選択point順序逆転全体
    Public Sub OrderReverseAll()
        ' This does no SetOld or RefreshOutPut itself, since ActOrderReverse does both. It reads
        ' index 0 of each list, so at least one point is needed.
        Dim RevPickPnt As Point2D() = ModuleOutPut.PickPnt.ToArray
        Array.Reverse(RevPickPnt)
        Dim RevIncH As New List(Of Boolean)
        ' The new first point keeps the original first point's IncH and IncV. Its path data is
        ' reset to "0", selection 0 and an empty extension.
        RevIncH.Add(ModuleOutPut.IncH(0))
        Dim RevIncV As New List(Of Boolean)
        RevIncV.Add(ModuleOutPut.IncV(0))

        Dim RevPathCode As New List(Of String)
        RevPathCode.Add("0")
        Dim RevPathCodeSelect As New List(Of Integer)
        RevPathCodeSelect.Add(0)
        Dim RevExtPathCode As New List(Of String)
        RevExtPathCode.Add("")

        ' New entry i takes the data stored at original n2 = UBound-i+1, which is the leg between
        ' originals n2-1 and n2. For example, with UBound=3, i=1 reads 3, i=2 reads 2 and i=3
        ' reads 1.
        For i As Integer = 1 To UBound(RevPickPnt)
            Dim n2 As Integer = UBound(RevPickPnt) - i
            n2 += 1
            RevIncH.Add(ModuleOutPut.IncH(n2))
            RevIncV.Add(ModuleOutPut.IncV(n2))
            Dim Pth As String() = Split(ModuleOutPut.PathCode(n2), vbTab)
            For j As Integer = 0 To UBound(Pth)
                ' Tab-separated entries starting with "2" and "3" swap that leading digit. Any
                ' other entry is skipped by Continue For and kept as is, without the H/V rebasing
                ' below.
                Select Case Pth(j).Substring(0, 1)
                    Case "2"
                        Pth(j) = "3" & Pth(j).Substring(1)
                    Case "3"
                        Pth(j) = "2" & Pth(j).Substring(1)
                    Case Else
                        Continue For
                End Select
                Dim Com As String() = Split(Pth(j), ",")
                For k As Integer = 0 To UBound(Com)
                    ' An H or V value relative to point n2-1 is turned into an absolute value and
                    ' then made relative to point n2. For example, a value of 5 with X of 10 and
                    ' 30 gives 15, then -15.
                    Dim Tmp As String() = Split(SeparateClm(Com(k)), "\")
                    If Tmp(0) = "H" Then
                        Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(n2 - 1).X
                        Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(n2).X
                    ElseIf Tmp(0) = "V" Then
                        Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(n2 - 1).Y
                        Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(n2).Y
                    End If
                    ' The parts are rejoined with no separator.
                    Com(k) = Join(Tmp, "")
                Next
                Pth(j) = Join(Com, ",")
            Next
            RevPathCode.Add(Join(Pth, vbTab))
            RevPathCodeSelect.Add(ModuleOutPut.PathCodeSelect(n2))
            RevExtPathCode.Add(ModuleOutPut.ExtPathCode(n2))
        Next
        ' All six lists are replaced together, so they stay the same length.
        ModuleOutPut.PickPnt = RevPickPnt.ToList
        ModuleOutPut.IncH = RevIncH
        ModuleOutPut.IncV = RevIncV
        ModuleOutPut.PathCode = RevPathCode
        ModuleOutPut.PathCodeSelect = RevPathCodeSelect
        ModuleOutPut.ExtPathCode = RevExtPathCode
    End Sub

    '選択point順序逆転選択前
    Public Sub OrderReversePrv(ByVal Crt As Integer)
        ' Each array is a separate copy, so the loop reads the original values through
        ' ModuleOutPut while it writes into the arrays.
        Dim RevPickPnt As Point2D() = ModuleOutPut.PickPnt.ToArray
        ModuleOutPut.PickPnt = RevPickPnt.ToList
        Dim RevIncH As Boolean() = ModuleOutPut.IncH.ToArray
        ModuleOutPut.IncH = RevIncH.ToList
        Dim RevIncV As Boolean() = ModuleOutPut.IncV.ToArray
        ModuleOutPut.IncV = RevIncV.ToList
        Dim RevPathCode As String() = ModuleOutPut.PathCode.ToArray
        ModuleOutPut.PathCode = RevPathCode.ToList
        Dim RevPathCodeSelect As Integer() = ModuleOutPut.PathCodeSelect.ToArray
        ModuleOutPut.PathCodeSelect = RevPathCodeSelect.ToList
        Dim RevExtPathCode As String() = ModuleOutPut.ExtPathCode.ToArray
        ModuleOutPut.ExtPathCode = RevExtPathCode.ToList
        ' This reverses indices 0 to Crt-1 and leaves Crt and later untouched. For example, with
        ' Crt=3, new 0 is old 2, new 1 is old 1 with leg data from old 2, and new 2 is old 0 with
        ' leg data from old 1.
        For i As Integer = 0 To Crt - 1
            Dim n As Integer = Crt - 1 - i
            RevPickPnt(i) = ModuleOutPut.PickPnt(n)
            If i = 0 Then
                ' The new first entry keeps original index 0's flags and gets reset path data, as
                ' in OrderReverseAll.
                RevIncH(i) = ModuleOutPut.IncH(0)
                RevIncV(i) = ModuleOutPut.IncV(0)
                RevPathCode(i) = "0"
                RevPathCodeSelect(i) = 0
                RevExtPathCode(i) = ""

            Else
                RevIncH(i) = ModuleOutPut.IncH(n + 1)
                RevIncV(i) = ModuleOutPut.IncV(n + 1)
                Dim Pth As String() = Split(ModuleOutPut.PathCode(n + 1), vbTab)
                For j As Integer = 0 To UBound(Pth)
                    ' There is no Continue For here, so every entry is rebased, not only those
                    ' starting with "2" or "3".
                    Select Case Pth(j).Substring(0, 1)
                        Case "2"
                            Pth(j) = "3" & Pth(j).Substring(1)
                        Case "3"
                            Pth(j) = "2" & Pth(j).Substring(1)
                    End Select
                    Dim Com As String() = Split(Pth(j), ",")
                    For k As Integer = 0 To UBound(Com)
                        Dim Tmp As String() = Split(SeparateClm(Com(k)), "\")
                        If Tmp(0) = "H" Then
                            Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(n).X
                            Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(n + 1).X
                        ElseIf Tmp(0) = "V" Then
                            Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(n).Y
                            Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(n + 1).Y
                        End If
                        Com(k) = Join(Tmp, "")
                    Next
                    Pth(j) = Join(Com, ",")
                Next
                RevPathCode(i) = Join(Pth, vbTab)
                RevPathCodeSelect(i) = ModuleOutPut.PathCodeSelect(n + 1)
                RevExtPathCode(i) = ModuleOutPut.ExtPathCode(n + 1)
            End If
        Next
        ModuleOutPut.PickPnt = RevPickPnt.ToList
        ModuleOutPut.IncH = RevIncH.ToList
        ModuleOutPut.IncV = RevIncV.ToList
        ModuleOutPut.PathCode = RevPathCode.ToList
        ModuleOutPut.PathCodeSelect = RevPathCodeSelect.ToList
        ModuleOutPut.ExtPathCode = RevExtPathCode.ToList
    End Sub

    '選択point順序逆転選択後
    Public Sub OrderReverseAft(ByVal Crt As Integer)
        Dim RevPickPnt As Point2D() = ModuleOutPut.PickPnt.ToArray
        ModuleOutPut.PickPnt = RevPickPnt.ToList
        Dim RevIncH As Boolean() = ModuleOutPut.IncH.ToArray
        ModuleOutPut.IncH = RevIncH.ToList
        Dim RevIncV As Boolean() = ModuleOutPut.IncV.ToArray
        ModuleOutPut.IncV = RevIncV.ToList
        Dim RevPathCode As String() = ModuleOutPut.PathCode.ToArray
        ModuleOutPut.PathCode = RevPathCode.ToList
        Dim RevPathCodeSelect As Integer() = ModuleOutPut.PathCodeSelect.ToArray
        ModuleOutPut.PathCodeSelect = RevPathCodeSelect.ToList
        Dim RevExtPathCode As String() = ModuleOutPut.ExtPathCode.ToArray
        ModuleOutPut.ExtPathCode = RevExtPathCode.ToList

        ' This reverses indices Crt to UBound. It reads Crt-1, so Crt must be at least 1, which
        ' ActOrderReverse ensures. For example, with UBound=4 and Crt=2, new 2 is old 4, new 3 is
        ' old 3 and new 4 is old 2.
        For i As Integer = 0 To UBound(RevPickPnt) - Crt
            If i = 0 Then
                Dim ii As Integer = ModuleOutPut.PickPnt.Count - 1
                ' The last point moves to Crt. It reuses Crt's own data, rebased between Crt-1 and
                ' Crt with the 2/3 digits swapped.
                RevPickPnt(Crt) = ModuleOutPut.PickPnt(ii)
                RevIncH(Crt) = ModuleOutPut.IncH(Crt)
                RevIncV(Crt) = ModuleOutPut.IncV(Crt)
                Dim Pth As String() = Split(ModuleOutPut.PathCode(Crt), vbTab)
                For j As Integer = 0 To UBound(Pth)
                    Select Case Pth(j).Substring(0, 1)
                        Case "2"
                            Pth(j) = "3" & Pth(j).Substring(1)
                        Case "3"
                            Pth(j) = "2" & Pth(j).Substring(1)
                    End Select
                    Dim Com As String() = Split(Pth(j), ",")
                    For k As Integer = 0 To UBound(Com)
                        Dim Tmp As String() = Split(SeparateClm(Com(k)), "\")
                        If Tmp(0) = "H" Then
                            Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(Crt - 1).X
                            Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(Crt).X
                        ElseIf Tmp(0) = "V" Then
                            Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(Crt - 1).Y
                            Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(Crt).Y
                        End If
                        Com(k) = Join(Tmp, "")
                    Next
                    Pth(j) = Join(Com, ",")
                Next
                RevPathCode(Crt) = Join(Pth, vbTab)
                RevPathCodeSelect(Crt) = ModuleOutPut.PathCodeSelect(Crt)
                RevExtPathCode(Crt) = ModuleOutPut.ExtPathCode(Crt)
            Else
                ' For i of 1 or more, n = UBound-i. Position Crt+i gets point n and the leg data
                ' stored at n+1, rebased between n and n+1.
                Dim n As Integer = ModuleOutPut.PickPnt.Count - 1 - i
                If n >= UBound(RevPickPnt) Then n = Crt - 1
                Dim m As Integer = Crt + i
                RevPickPnt(m) = ModuleOutPut.PickPnt(n)
                RevIncH(m) = ModuleOutPut.IncH(n + 1)
                RevIncV(m) = ModuleOutPut.IncV(n + 1)
                Dim Pth As String() = Split(ModuleOutPut.PathCode(n + 1), vbTab)
                For j As Integer = 0 To UBound(Pth)
                    Select Case Pth(j).Substring(0, 1)
                        Case "2"
                            Pth(j) = "3" & Pth(j).Substring(1)
                        Case "3"
                            Pth(j) = "2" & Pth(j).Substring(1)
                    End Select
                    Dim Com As String() = Split(Pth(j), ",")
                    For k As Integer = 0 To UBound(Com)
                        Dim Tmp As String() = Split(SeparateClm(Com(k)), "\")
                        Select Case Tmp(0)
                            Case "H"
                                Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(n).X
                                Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(n + 1).X
                            Case "V"
                                Dim Tmp1 As Double = Val(Tmp(1)) + ModuleOutPut.PickPnt(n).Y
                                Tmp(1) = Tmp1 - ModuleOutPut.PickPnt(n + 1).Y
                        End Select
                        Com(k) = Join(Tmp, "")
                    Next
                    Pth(j) = Join(Com, ",")
                Next
                RevPathCode(m) = Join(Pth, vbTab)
                RevPathCodeSelect(m) = ModuleOutPut.PathCodeSelect(n + 1)
                RevExtPathCode(m) = ModuleOutPut.ExtPathCode(n + 1)
            End If
        Next
        ' The arrays, which are the same lengths as the originals, replace all six lists together.
        ModuleOutPut.PickPnt = RevPickPnt.ToList
        ModuleOutPut.IncH = RevIncH.ToList
        ModuleOutPut.IncV = RevIncV.ToList
        ModuleOutPut.PathCode = RevPathCode.ToList
        ModuleOutPut.PathCodeSelect = RevPathCodeSelect.ToList
        ModuleOutPut.ExtPathCode = RevExtPathCode.ToList
    End Sub

    '選択pointの逆順ActOrderReverse
    Public Sub ActOrderReverse()
        If ModuleOutPut.PickPnt Is Nothing OrElse ModuleOutPut.PickPnt.Count = 0 Then Exit Sub
        Dim Idx As Integer = GetIndex()
        Dim Slc As Integer = 0
        ' With nothing selected or the first row selected, the whole list is reversed without
        ' asking.
        If Idx <> 0 And Idx <> -1 Then
            Dim Sub1 As New FormSelect
            Sub1.Text = "逆順範囲を指定"
            Sub1.Location = Cursor.Position
            Dim rtnStr As String() = {"全体", "カーソル前(カーソル含まない)", "カーソル後(カーソル含む)"}
            ' The three choices map to Slc 0 (whole list), 1 (before the cursor, cursor excluded)
            ' and 2 (from the cursor on, cursor included). A result of -1 cancels before SetOld.
            Slc = Sub1.ReturnIndex(rtnStr, 0)
        End If
        If Slc = -1 Then Exit Sub

        ' SetOld runs once before whichever reversal is chosen, and RefreshOutPut and IndexChange
        ' run after it. NcdIndex is not changed here.
        ModuleOutPut.SetOld()
        Select Case Slc
            Case 0
                OrderReverseAll()
            Case 1
                OrderReversePrv(Idx)
            Case 2
                OrderReverseAft(Idx)
        End Select
        ModuleOutPut.RefreshOutPut()

        IndexChange()
    End Sub

End Class
