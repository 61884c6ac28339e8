' Keeps a list of path strings with the most recent entry last. Setting TargetFile loads the list
' from a CRLF-separated file, keeping only lines that name existing files. SaveHistory writes at
' most the 20 newest entries back to that file in the same oldest-first order.
Imports System.IO

Public Class ClsHistory
    Private MyHistory As List(Of String)
    Private MyFilePath As String

    Public Sub SetHistory(VarStr As String)
        ' The list stays Nothing until an existing file is loaded or the first entry is added
        ' here.
        If MyHistory Is Nothing Then
            MyHistory = New List(Of String)
            MyHistory.Add(VarStr)
            Exit Sub
        End If
        '重複する場合は消して再度追加する
        If MyHistory.IndexOf(VarStr) = -1 Then
            MyHistory.Add(VarStr)
            Exit Sub
        End If
        '重複している場合
        Dim IntIndx As Integer = MyHistory.IndexOf(VarStr)
        ' A repeat is moved to the end, so [a,b,c] plus b gives [a,c,b].
        MyHistory.RemoveAt(IntIndx)
        MyHistory.Add(VarStr)
    End Sub
    Public Property TargetFile As String
        Set(value As String)
            MyFilePath = value
            ' For a missing file the path is still stored so SaveHistory can create it, and the
            ' current list is kept.
            If File.Exists(value) = False Then Exit Property
            Dim StrAry() As String = Split(File.ReadAllText(value), vbCrLf)
            Dim StrList As New List(Of String)
            For Each StrItem As String In StrAry
                If File.Exists(StrItem) = True Then
                    StrList.Add(StrItem)
                End If
            Next
            MyHistory = StrList
        End Set
        Get
            Return MyFilePath
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            If MyHistory Is Nothing Then
                ' -1 tells "never loaded or added" apart from an empty list.
                Return -1
            Else
                Return MyHistory.Count
            End If
        End Get
    End Property
    Public ReadOnly Property DatList() As List(Of String)
        Get
            If MyHistory Is Nothing Then Return New List(Of String)
            Dim StrAry() As String = MyHistory.ToArray
            Array.Reverse(StrAry)
            Return StrAry.ToList
        End Get
    End Property
    Public Sub RemoveData(VarPath As String)
        ' Needs MyHistory to exist first.
        If MyHistory.IndexOf(VarPath) <> -1 Then
            MyHistory.Remove(VarPath)
        End If
    End Sub
    Public Sub SaveHistory()
        If MyHistory Is Nothing Then Exit Sub
        If MyHistory.Count = 0 Then Exit Sub
        Dim NewDatList As List(Of String) = DatList
        Dim EndIndxNum As Integer = NewDatList.Count - 1
        ' With 25 entries, indices 0 to 19 of the newest-first list are the 20 newest; reversing
        ' them keeps the file oldest-first.
        If EndIndxNum > 19 Then EndIndxNum = 19
        Dim NewLst As New List(Of String)
        For IntI As Integer = 0 To EndIndxNum
            NewLst.Add(NewDatList(IntI))
        Next
        NewLst.Reverse()
        Dim StrJoin As String = Join(NewLst.ToArray, vbCrLf)
        If MyFilePath <> "" Then
            File.WriteAllText(MyFilePath, StrJoin)
        End If
    End Sub
End Class
