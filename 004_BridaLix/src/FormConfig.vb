Imports System.IO
Imports System.Text

''' <summary>
''' Settings store for Files\Config.ini. The entries live in the lists below, not in the grid, so
''' they stay readable and savable after the form has been closed (Form1_Closing saves last).
''' File format: one "Key=Value" a line, split at the first "="; a line starting with ";" is a
''' comment kept with the key below it. Line breaks inside a value are written as "\n".
''' Show the form with ShowDialog: the grid lists the keys and values for editing, and 保存 writes
''' them back through DataSaveing.
''' </summary>
Partial Public Class FormConfig
    Private KeyList As New List(Of String)
    Private ValueList As New List(Of String)
    Private CommentList As New List(Of String)
    Private TgtFilePath_ As String = ""

    '設定ファイルのパス (セット時にファイルがあれば読み込む)
    Public Property TgtFilePath As String
        Get
            Return TgtFilePath_
        End Get
        Set(value As String)
            TgtFilePath_ = value
            ' A missing file keeps what SetData loaded; DataSaveing creates the file at exit.
            If File.Exists(value) Then SetData(File.ReadAllText(value))
        End Set
    End Property

    '設定テキスト全体を読み込む (既存の項目は破棄)
    Public Sub SetData(VarText As String)
        KeyList.Clear() : ValueList.Clear() : CommentList.Clear()
        Dim Comment As String = ""
        For Each Line As String In Split(Replace(VarText, vbCrLf, vbLf), vbLf)
            If Trim(Line) = "" Then Continue For
            If Line.StartsWith(";") Then
                Comment &= IIf(Comment = "", "", vbLf) & Line.Substring(1)
                Continue For
            End If
            Dim Pos As Integer = Line.IndexOf("=")
            If Pos = -1 Then Continue For
            AddData(Trim(Line.Substring(0, Pos)), Line.Substring(Pos + 1), Comment)
            Comment = ""
        Next
    End Sub

    Public Function SearchIndex(VarKey As String) As Integer
        Return KeyList.IndexOf(VarKey)
    End Function

    Public Function GetKeyIndex(VarKey As String) As Integer
        Return SearchIndex(VarKey)
    End Function

    '値の取得 (キーが無ければ既定値)
    Public Function SearchData(VarKey As String, VarDefault As String) As Object
        Dim Index As Integer = SearchIndex(VarKey)
        If Index = -1 Then Return VarDefault
        Return ValueList(Index)
    End Function

    '追加 (既存のキーは値を更新)
    Public Sub AddData(VarKey As String, VarValue As String, VarComment As String)
        Dim Index As Integer = SearchIndex(VarKey)
        If Index = -1 Then
            KeyList.Add(VarKey) : ValueList.Add(VarValue) : CommentList.Add(VarComment)
        Else
            ValueList(Index) = VarValue
            If VarComment <> "" Then CommentList(Index) = VarComment
        End If
    End Sub

    Public Sub SetValue(VarKey As String, VarValue As String)
        AddData(VarKey, VarValue, "")
    End Sub

    Public Sub RenameKey(VarOldKey As String, VarNewKey As String)
        Dim Index As Integer = SearchIndex(VarOldKey)
        If Index = -1 Then Exit Sub
        ' An entry already under the new name gives way, so the renamed value is the one kept.
        Dim NewIndex As Integer = SearchIndex(VarNewKey)
        If NewIndex <> -1 Then
            KeyList.RemoveAt(NewIndex) : ValueList.RemoveAt(NewIndex) : CommentList.RemoveAt(NewIndex)
            Index = SearchIndex(VarOldKey)
        End If
        KeyList(Index) = VarNewKey
    End Sub

    'ファイルへ保存 (UTF-8 BOM付き: 桁数 等の日本語キー用)
    Public Sub DataSaveing()
        Dim Lines As New List(Of String)
        For i As Integer = 0 To KeyList.Count - 1
            If CommentList(i) <> "" Then
                For Each Cmt As String In Split(CommentList(i), vbLf)
                    Lines.Add(";" & Cmt)
                Next
            End If
            Lines.Add(KeyList(i) & "=" & Replace(Replace(ValueList(i) & "", vbCrLf, "\n"), vbLf, "\n"))
        Next
        File.WriteAllText(TgtFilePath_, Join(Lines.ToArray, vbCrLf) & vbCrLf, New UTF8Encoding(True))
    End Sub

    '表示のたびに現在の設定を一覧に並べる
    Private Sub FormConfig_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible = False Then Exit Sub
        DataGridView1.Rows.Clear()
        For i As Integer = 0 To KeyList.Count - 1
            DataGridView1.Rows.Add(KeyList(i), ValueList(i))
        Next
    End Sub

    '保存: 一覧の内容で置き換えて書き出す (項目名が空の行は捨てる)
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        DataGridView1.EndEdit()
        Dim OldKey As New List(Of String)(KeyList)
        Dim OldComment As New List(Of String)(CommentList)
        KeyList.Clear() : ValueList.Clear() : CommentList.Clear()
        For Each Row As DataGridViewRow In DataGridView1.Rows
            If Row.IsNewRow Then Continue For
            Dim Key As String = Trim(CStr(Row.Cells(0).Value))
            If Key = "" Then Continue For
            Dim Index As Integer = OldKey.IndexOf(Key)
            AddData(Key, CStr(Row.Cells(1).Value), If(Index = -1, "", OldComment(Index)))
        Next
        DataSaveing()
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
