' Inserts detour blocks into the edited point path from the menu. A right or left off/on cycle
' leaves the selected point along an arc, can add a section-break point, returns, and then arcs
' back onto the point. PickPnt, IncH, IncV, PathCode, PathCodeSelect and ExtPathCode are parallel
' lists: each inserted point gets one entry in all six at the same index, after SetOld and before
' RefreshOutPut. Each cycle is also saved as text offsets under a unique name in PutOnName2, with
' the text in PutOnXac2, so the block-insert menu can replay it after the current point.
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class EditForm
    Inherits Form

    ''' <summary>
    ''' Break distance kept between right cycles; 0 means unset, and the first break then defaults
    ''' to twice the clearance.
    ''' </summary>
    Private LastBrkR As Double
    ''' <summary>
    ''' Clearance kept between left cycles; 0 means unset, and the first prompt then offers twice
    ''' the radius.
    ''' </summary>
    Private LastClrL As Double
    ''' <summary>
    ''' Break distance kept between left cycles, defaulted like LastBrkR.
    ''' </summary>
    Private LastBrkL As Double

#Region "オフセットON/OFFサイクル"
    ''' <summary>
    ''' Inserts up to four points after the point at NcdIndex: an arc exit offset along the exit
    ''' angle, an optional break point, a return offset along the entry angle, and an arc back onto
    ''' the original point. When ChkZero flags the radius or the clearance, the routine returns
    ''' before any list changes.
    ''' </summary>
    Private Sub RightOg()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim idx As Integer = NcdIndex
        ' Index 0 and indexes past the end are rejected, so the first point cannot host a cycle.
        If idx = 0 Or idx >= PickPnt.Count Then
            Exit Sub
        End If
        Dim spnt As Point2D = PickPnt(idx)
        Dim tlist As New List(Of Point2D)
        Dim tstr As New List(Of String)
        Dim tsel As New List(Of Integer)
        Dim tincH As Boolean = IncH(idx)
        Dim ttincH As New List(Of Boolean)
        Dim tincV As Boolean = IncV(idx)
        Dim ttincV As New List(Of Boolean)
        Dim ExLinesL As New List(Of String)
        Dim Xac As New List(Of String)
        LastRadR = Val(NumInput("半径(右旋回)", NumNC(LastRadR), 1.0R))
        If ChkZero(LastRadR) Then Exit Sub
        If LastClrR = 0 Then LastClrR = 2.0R * LastRadR '初回時は倍ピッチ
        LastClrR = Val(NumInput("クリアランス", NumNC(LastClrR), 1.0R))
        If ChkZero(LastClrR) Then Exit Sub
        Dim rad As Double = Math.PI
        ' Below a clearance of twice the radius, rad is chosen so that R - cos(rad)*R equals the
        ' clearance. For R=5 and T=4, rad = acos(0.2), which makes jogY=4 and jogX≈4.9. At 2R or
        ' more the arc is a half turn: jogX≈0 and jogY=2R.
        If LastClrR < LastRadR * 2 Then
            rad = Math.Acos((LastRadR - LastClrR) / LastRadR)
        End If
        Dim jogX As Double = Math.Sin(rad) * LastRadR
        Dim jogY As Double = LastRadR - (Math.Cos(rad) * LastRadR)
        ' Arc path code used on both arc points; in the recorded text its tab becomes "\" so each
        ' record keeps exactly four tab-separated fields.
        Dim arcTxt As String = "2,R" & LastRadR & vbTab & "0"
        '右アプローチ
        Dim ang As Double = GetExAng(idx)
        ' The offset is rotated by the exit angle. The right cycle uses -jogY and the left uses
        ' +jogY, so the point lands on the opposite side of the path.
        Dim x As Double = SpinX(jogX, -jogY, ang)
        Dim y As Double = SpinY(jogX, -jogY, ang)
        ' The exit point is the picked point shifted by the rotated offset; with R=5, T=4 and an
        ' exit angle of 0 it lies at (4.9, -4) from the point.
        tlist.Add(PickPnt(idx).ShiftPnt(x, y))
        ttincH.Add(tincH)
        ttincV.Add(tincV)
        tstr.Add(arcTxt)
        tsel.Add(0)
        ExLinesL.Add("")

        ' Record layout: x with "i" when IncH is set, else "a", then y with the same flag for
        ' IncV, then the path code, then the extra line. For example, an incremental x of 4.9 is
        ' written as "4.9i".
        Xac.Add(x & IIf(tincH, "i", "a") & vbTab & y & IIf(tincV, "i", "a") & vbTab & Replace(arcTxt, vbTab, "\") & vbTab & "")
        If MsgBox("ブレークを設定しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' For example, a clearance of 4 gives a first break distance of 8; Math.Abs on the
            ' next line turns a negative entry positive.
            If LastBrkR = 0 Then LastBrkR = LastClrR * 2
            LastBrkR = Math.Abs(Val(NumInput("クリアランス" & vbCrLf & "　本線-ブレーク位置の間隔", LastBrkR, 1.0R)))
            Dim ang1 As Double = GetExAng(idx)
            Dim ang2 As Double = GetInAng(idx)
            ' The break direction is the average of the exit and entry angles, turned a quarter
            ' turn to the right. When both angles are 0, ang3 = -PI/2 and the break lies LastBrkR
            ' straight down.
            Dim ang3 As Double = ((ang1 + ang2) / 2.0R) - (Math.PI / 2.0R)
            Dim x1 As Double = Math.Cos(ang3) * LastBrkR
            Dim y1 As Double = Math.Sin(ang3) * LastBrkR
            PickPnt(idx).ShiftPnt(x1, y1)
            tlist.Add(PickPnt(idx).ShiftPnt(x1, y1))
            ttincH.Add(tincH)
            ttincV.Add(tincV)
            tstr.Add("0")
            tsel.Add(0)
            ' This extra line marks the inserted point as the section break.
            ExLinesL.Add("(----SectionBreak----)")

            Xac.Add(x1 & IIf(tincH, "i", "a") & vbTab & y1 & IIf(tincV, "i", "a") & vbTab &
                    "0" & vbTab & "(----SectionBreak----)")
        End If

        Dim x2 As Double
        Dim y2 As Double
        Dim ang2_ As Double = GetInAng(idx)
        ' The return point uses -jogX and is rotated by the entry angle, so it sits before the
        ' point along the incoming direction, on the same side as the exit point. For R=5, T=4 and
        ' both angles 0 it is (-4.9, -4).
        x2 = SpinX(-jogX, -jogY, ang2_)
        y2 = SpinY(-jogX, -jogY, ang2_)
        tlist.Add(PickPnt(idx).ShiftPnt(x2, y2))
        ttincH.Add(tincH)
        ttincV.Add(tincV)
        tstr.Add("0")
        tsel.Add(0)
        ExLinesL.Add("")

        Xac.Add(x2 & IIf(tincH, "i", "a") & vbTab & y2 & IIf(tincV, "i", "a") & vbTab &
                "0" & vbTab & "")

        ' The last entry is a copy of the point itself carrying the arc code, so the path arcs
        ' back onto it; its recorded offset is 0,0.
        tlist.Add(PickPnt(idx).Clone)
        ttincH.Add(tincH)
        ttincV.Add(tincV)
        tstr.Add(arcTxt)
        tsel.Add(0)
        ExLinesL.Add("")
        Xac.Add("0" & IIf(tincH, "i", "a") & vbTab & "0" & IIf(tincV, "i", "a") & vbTab &
                Replace(arcTxt, vbTab, "\") & vbTab & "")

        SetOld()
        ' Every list gets the same number of entries at idx+1, which keeps each index pointing at
        ' the same point across all six lists.
        PickPnt.InsertRange(idx + 1, tlist)
        IncH.InsertRange(idx + 1, ttincH)
        IncV.InsertRange(idx + 1, ttincV)
        PathCode.InsertRange(idx + 1, tstr)
        PathCodeSelect.InsertRange(idx + 1, tsel)
        ExtPathCode.InsertRange(idx + 1, ExLinesL)
        RefreshOutPut()
        ' Picks the first free name: "ROG", then "ROG00", "ROG01", and so on. If ROG and ROG00
        ' already exist, ROG01 is added.
        Dim c As String = "ROG"
        Dim num As String = ""
        If PutOnName2 Is Nothing Then PutOnName2 = New List(Of String)
        Do
            Dim cmd As String = c & num
            If PutOnName2.IndexOf(cmd) = -1 Then
                PutOnName2.Add(cmd)
                Exit Do
            End If
            If num <> "" Then num = (Val(num) + 1).ToString("00")
            If num = "" Then num = 0.ToString("00")
        Loop
        If PutOnXac2 Is Nothing Then PutOnXac2 = New List(Of String)
        ' The record text is appended right after its name, so a name and its text share an index
        ' while both lists grow together; XacToolStripMenuItem_Click looks the text up by that
        ' shared index.
        PutOnXac2.Add(Join(Xac.ToArray, vbCrLf))
    End Sub
    ''' <summary>
    ''' Mirrors RightOg for a left turn: arc code "3,R", +jogY so the offsets fall on the other side
    ''' of the path, a break angle of +PI/2, and names based on "LOG".
    ''' </summary>
    Private Sub LeftOg()
        If PickPnt Is Nothing OrElse PickPnt.Count = 0 Then Exit Sub
        Dim idx As Integer = NcdIndex
        If idx = 0 Or idx >= PickPnt.Count Then Exit Sub
        Dim spnt As Point2D = PickPnt(idx)
        Dim tlist As New List(Of Point2D)
        Dim tstr As New List(Of String)
        Dim tsel As New List(Of Integer)
        Dim tincH As Boolean = IncH(idx)
        Dim ttincH As New List(Of Boolean)
        Dim tincV As Boolean = IncV(idx)
        Dim ttincV As New List(Of Boolean)
        Dim ExLinesL As New List(Of String)
        Dim Xac As New List(Of String)
        LastRadL = Val(NumInput("半径(左旋回)", NumNC(LastRadL), 1.0R))
        If ChkZero(LastRadL) Then Exit Sub
        If LastClrL = 0 Then LastClrL = 2.0R * LastRadL '初回時は倍ピッチ
        LastClrL = Val(NumInput("クリアランス", NumNC(LastClrL), 1.0R))
        If ChkZero(LastClrL) Then Exit Sub
        Dim rad As Double = Math.PI
        ' Same rule as the right cycle, using LastRadL as the radius and LastClrL as the clearance.
        If LastClrL < LastRadL * 2 Then
            rad = Math.Acos((LastRadL - LastClrL) / LastRadL)
        End If
        Dim jogX As Double = Math.Sin(rad) * LastRadL
        Dim jogY As Double = LastRadL - (Math.Cos(rad) * LastRadL)
        Dim arcTxt As String = "3,R" & LastRadL & vbTab & "0"
        '左アプローチ
        Dim ang As Double = GetExAng(idx)
        Dim x As Double = SpinX(jogX, jogY, ang)
        Dim y As Double = SpinY(jogX, jogY, ang)
        tlist.Add(PickPnt(idx).ShiftPnt(x, y))
        ttincH.Add(tincH)
        ttincV.Add(tincV)
        tstr.Add(arcTxt)
        tsel.Add(0)
        ExLinesL.Add("")

        Xac.Add(x & IIf(tincH, "i", "a") & vbTab & y & IIf(tincV, "i", "a") & vbTab &
                Replace(arcTxt, vbTab, "\") & vbTab & "")
        If MsgBox("ブレークを設定しますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If LastBrkL = 0 Then LastBrkL = LastClrL * 2
            LastBrkL = Math.Abs(Val(NumInput("クリアランス" & vbCrLf & "　本線-ブレーク位置の間隔", LastBrkL, 1.0R)))
            Dim ang1 As Double = GetExAng(idx)
            Dim ang2 As Double = GetInAng(idx)
            ' With both angles 0, ang3 = PI/2, so the break lies LastBrkL straight up.
            Dim ang3 As Double = ((ang1 + ang2) / 2.0R) + (Math.PI / 2.0R)
            Dim x1 As Double = Math.Cos(ang3) * LastBrkL
            Dim y1 As Double = Math.Sin(ang3) * LastBrkL
            PickPnt(idx).ShiftPnt(x1, y1)
            tlist.Add(PickPnt(idx).ShiftPnt(x1, y1))
            ttincH.Add(tincH)
            ttincV.Add(tincV)
            tstr.Add("0")
            tsel.Add(0)
            ExLinesL.Add("(----SectionBreak----)")

            Xac.Add(x1 & IIf(tincH, "i", "a") & vbTab & y1 & IIf(tincV, "i", "a") & vbTab &
                    "0" & vbTab & "(----SectionBreak----)")
        End If

        Dim x2 As Double
        Dim y2 As Double
        Dim ang2_ As Double = GetInAng(idx)
        ' For R=5, T=4 and both angles 0, the exit point is (4.9, 4) and this return point is
        ' (-4.9, 4).
        x2 = SpinX(-jogX, jogY, ang2_)
        y2 = SpinY(-jogX, jogY, ang2_)
        tlist.Add(PickPnt(idx).ShiftPnt(x2, y2))
        ttincH.Add(tincH)
        ttincV.Add(tincV)
        tstr.Add("0")
        tsel.Add(0)
        ExLinesL.Add("")

        Xac.Add(x2 & IIf(tincH, "i", "a") & vbTab & y2 & IIf(tincV, "i", "a") & vbTab &
                "0" & vbTab & "")

        tlist.Add(PickPnt(idx).Clone)
        ttincH.Add(tincH)
        ttincV.Add(tincV)
        tstr.Add(arcTxt)
        tsel.Add(0)
        ExLinesL.Add("")
        Xac.Add("0" & IIf(tincH, "i", "a") & vbTab & "0" & IIf(tincV, "i", "a") & vbTab &
                Replace(arcTxt, vbTab, "\") & vbTab & "")

        SetOld()
        PickPnt.InsertRange(idx + 1, tlist)
        IncH.InsertRange(idx + 1, ttincH)
        IncV.InsertRange(idx + 1, ttincV)
        PathCode.InsertRange(idx + 1, tstr)
        PathCodeSelect.InsertRange(idx + 1, tsel)
        ExtPathCode.InsertRange(idx + 1, ExLinesL)
        RefreshOutPut()
        Dim c As String = "LOG"
        Dim num As String = ""
        If PutOnName2 Is Nothing Then PutOnName2 = New List(Of String)
        Do
            Dim cmd As String = c & num
            If PutOnName2.IndexOf(cmd) = -1 Then
                PutOnName2.Add(cmd)
                Exit Do
            End If
            If num <> "" Then num = (Val(num) + 1).ToString("00")
            If num = "" Then num = 0.ToString("00")
        Loop
        If PutOnXac2 Is Nothing Then PutOnXac2 = New List(Of String)
        PutOnXac2.Add(Join(Xac.ToArray, vbCrLf))
    End Sub


    ''' <summary>
    ''' The menu handlers only forward to the cycle routines, or to PntList with True.
    ''' </summary>
    Private Sub 右OffOnサイクルToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 右OffOnサイクルToolStripMenuItem.Click
        RightOg()
    End Sub

    Private Sub 左OffOnサイクルToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左OffOnサイクルToolStripMenuItem.Click
        LeftOg()
    End Sub

    Private Sub 右区切りOnOffToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 右区切りOnOffToolStripMenuItem.Click
        PntList.JCT_CW(True)
    End Sub

    Private Sub 左区切りOnOffToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 左区切りOnOffToolStripMenuItem.Click
        PntList.JCT_CCW(True)
    End Sub

    ''' <summary>
    ''' The tooltips are reassigned every time the insert menu is hovered.
    ''' </summary>
    Private Sub 挿入ToolStripMenuItem_MouseHover(sender As Object, e As EventArgs) Handles 挿入ToolStripMenuItem.MouseHover
        右OffOnサイクルToolStripMenuItem.ToolTipText = "次ブロック間に右退避、右進入を追加" & vbCrLf & "ブロック間に区切り生成"
        左OffOnサイクルToolStripMenuItem.ToolTipText = "次ブロック間に左退避、左進入を追加" & vbCrLf & "ブロック間に区切り生成"
        右区切りOnOffToolStripMenuItem.ToolTipText = "ブロック前に右回りリリース、区切り、ブロック後に右回りアプローチを追加" & vbCrLf & "NCデータで区切りエフェクトが追加される"
        左区切りOnOffToolStripMenuItem.ToolTipText = "ブロック前に左回りリリース、区切り、ブロック後に左回りアプローチを追加" & vbCrLf & "NCデータで区切りエフェクトが追加される"
    End Sub
#End Region

#Region "ブロック挿入"

    ''' <summary>
    ''' Replays a saved cycle record as new points inserted after NcdIndex, using the same six-list
    ''' insertion as the cycles.
    ''' </summary>
    Private Sub XacToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles XacToolStripMenuItem.Click
        If PutOnName2 Is Nothing OrElse PutOnName2.Count = 0 Then Exit Sub
        Dim dilg As New FormSelect
        dilg.Text = "Xacを選択"
        ' The dialog opens 30 pixels above the cursor, centred horizontally on it, with its top
        ' kept at or below 0.
        dilg.Location = Cursor.Position
        With dilg
            .Top -= 30
            If .Top < 0 Then .Top = 0
            .Left -= .Width / 2
        End With
        Dim idx As Integer = dilg.ReturnIndex(PutOnName2.ToArray, -1)
        ' A return of -1 means nothing was chosen, and the lists stay unchanged.
        If idx = -1 Then Exit Sub
        ' Line breaks are first reduced to LF, so the records split the same way whether they end
        ' in CRLF or LF.
        Dim Xac() As String = Split(Replace(PutOnXac2(idx), vbCrLf, vbLf), vbLf)
        Dim spnt As Point2D = PickPnt(NcdIndex)
        Dim tlist As New List(Of Point2D)
        Dim ttincH As New List(Of Boolean)
        Dim ttincV As New List(Of Boolean)
        Dim tstr As New List(Of String)
        Dim tsel As New List(Of Integer)
        Dim ExLinesL As New List(Of String)
        For Each NcPath As String In Xac
            ' Blank records, such as a trailing empty line, are skipped.
            If Trim(NcPath) = "" Then Continue For
            Dim f() As String = Split(NcPath, vbTab)
            ' Val reads only the leading number and stops at the flag letter, so "4.9i" gives 4.9.
            Dim x As Double = Val(f(0))
            Dim y As Double = Val(f(1))
            ' Offsets are applied to the current point. They already contain the rotation from the
            ' angles at the recording point and are not rotated again here.
            tlist.Add(spnt.ShiftPnt(x, y))
            ' The last character of each coordinate field restores the incremental flag: "i" sets
            ' it, and any other letter clears it.
            ttincH.Add(StrReverse(f(0)).Substring(0, 1) = "i")
            ttincV.Add(StrReverse(f(1)).Substring(0, 1) = "i")
            ' Turning "\" back into a tab restores the path code's original form.
            tstr.Add(Replace(f(2), "\", vbTab))
            tsel.Add(0)
            ExLinesL.Add(f(3))
        Next
        SetOld()
        Dim idx2 As Integer = NcdIndex + 1
        PickPnt.InsertRange(idx2, tlist)
        PathCode.InsertRange(idx2, tstr)
        IncH.InsertRange(idx2, ttincH)
        IncV.InsertRange(idx2, ttincV)
        PathCodeSelect.InsertRange(idx2, tsel)
        ExtPathCode.InsertRange(idx2, ExLinesL)
        RefreshOutPut()
    End Sub
#End Region

End Class
