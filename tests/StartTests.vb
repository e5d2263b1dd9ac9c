<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests

    ''' <summary>
    ''' Form1 reads config.txt beside the executable when shown and puts the folder in Label8.
    ''' </summary>
    Private ReadOnly config As String = Path.Combine(Application.StartupPath, "config.txt")

    <Fact>
    Public Sub OutputFolderIsTheOneInConfigBesideTheExecutable()
        File.WriteAllText(config, "/tmp/crude downloads")
        Try
            Using form As New Crude_video_downloader.Form1
                form.Show()
                Assert.Equal("/tmp/crude downloads", form.Label8.Text)
            End Using
        Finally
            File.Delete(config)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutConfigTheDocumentsFolderIsCreatedAndShown()
        File.Delete(config)
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Crude video downloads"
        ' Removes the folder only when it is empty, so the check below proves Form1 created it
        ' without deleting any downloads.
        If Directory.Exists(folder) AndAlso Directory.GetFileSystemEntries(folder).Length = 0 Then Directory.Delete(folder)

        Using form As New Crude_video_downloader.Form1
            form.Show()
            Assert.Equal(folder, form.Label8.Text)
        End Using
        ' The folder must exist after the form has been shown and closed.
        Assert.True(Directory.Exists(folder))
    End Sub

End Class
