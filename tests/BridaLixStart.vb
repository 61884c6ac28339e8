''' <summary>
''' Starts BridaLix's main form in the test process, the default instance as My.Application does,
''' with Files beside the exe prepared (Config.ini from the built-in defaults) so that no first-run
''' question is asked.
''' </summary>
Public Module BridaLixStart
    Public ReadOnly Property FilesDir As String
        Get
            Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(BridaLix.Form1).Assembly.Location), "Files")
        End Get
    End Property

    Public Function MainForm() As BridaLix.Form1
        Dim f As BridaLix.Form1 = BridaLix.My.MyProject.Forms.Form1
        If Not f.Visible Then
            IO.Directory.CreateDirectory(FilesDir)
            Dim ini As String = IO.Path.Combine(FilesDir, "Config.ini")
            If Not IO.File.Exists(ini) Then
                Dim c As New BridaLix.FormConfig
                c.SetData(BridaLix.My.Resources.DefaultConfig)
                c.TgtFilePath = ini
                c.DataSaveing()
            End If
            f.Show()
        End If
        Return f
    End Function

    ''' <summary>A key pressed in the drawing window's command box (FormDraw.TextBox1_KeyDown).</summary>
    Public Sub Press(k As Keys, Optional x As Double = 0, Optional y As Double = 0)
        BridaLix.Common.SnapPnt = New BridaLix.Point2D With {.X = x, .Y = y}
        GetType(BridaLix.FormDraw).GetMethod("TextBox1_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(BridaLix.Common.MyPict, {BridaLix.Common.MyPict.TextBox1, New KeyEventArgs(k)})
    End Sub

    Public Function Call_(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function
End Module
