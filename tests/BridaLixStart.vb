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
End Module
