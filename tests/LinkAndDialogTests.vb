Imports System.Drawing
Imports Crude_video_downloader

''' <summary>
''' Each test gets a new instance, so these fields run per test: StandInSite starts the site and
''' sets the default proxy only on its first call in the process, while RecordingBrowser points
''' BROWSER at a fresh record file every time, so a test sees only what it opened.
''' </summary>
Public Class LinkAndDialogTests
    Implements IDisposable

    Private ReadOnly site As String = StandInSite()
    Private ReadOnly browser As String = RecordingBrowser()
    ''' <summary>
    ''' Tests write the output folder into config.txt beside the executable before Form1 opens, and
    ''' the folder-picking test expects a picked folder to be written back here.
    ''' </summary>
    Private ReadOnly config As String = Path.Combine(Application.StartupPath, "config.txt")
    Private ReadOnly tempTxt As String = Path.Combine(Application.StartupPath, "temp.txt")

    ''' <summary>
    ''' Runs after every test so that one test's output folder or fetched page does not carry into
    ''' the next; File.Delete does nothing when the file is already gone.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(config)
        File.Delete(tempTxt)
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, "http://www.youtube.com/videoplayback?v=clip&file=small.3gp&signature=")>
    <InlineData(DialogResult.No, Nothing)>
    Public Sub DownloadWithTheBrowserOpensTheChosenStreamOnceConfirmed(ByVal answer As DialogResult, ByVal opens As String)
        Using form As New Form1, boxes As New MessageBoxAnswerer(answer)
            Fetch(form, "http://www.youtube.com/watch?v=clip")
            ' Index 1 is small.3gp, because the watch page lists files in sorted name order, so
            ' medium.mp4 comes first.
            form.ComboBox1.SelectedIndex = 1
            ' Label10 has no PerformClick, so Click raises its OnClick through reflection.
            Click(form.Label10)

            Assert.Equal({"You are about to download 3gp  240p video using your browser. Continue?"}, boxes.Texts)
            If opens Is Nothing Then
                ' Waits only 2 seconds for a record that should never appear, rather than the
                ' default 20.
                Assert.Null(Opened(browser, 2))
            Else
                ' Only the prefix is compared because the SHA-1 signature in hex follows it.
                Assert.StartsWith(opens, Opened(browser))
            End If
        End Using
    End Sub

    <Fact>
    Public Sub TheOutputFolderOpensWithSlashesForBackslashes()
        Directory.CreateDirectory(Path.Combine(site, "downloads"))
        ' The program's Windows-style backslash path; the Process class in stubs turns backslashes
        ' into slashes for anything that is not an address before handing it to xdg-open.
        File.WriteAllText(config, site & "\downloads")
        Using form As New Form1
            form.Show()
            Click(form.Label8)

            Assert.Equal(site & "/downloads", Opened(browser))
        End Using
    End Sub

    ''' <summary>
    ''' The fourth line of version.txt is the link; an http or https link reaches the browser, an
    ''' ftp one does not.
    ''' </summary>
    <Theory>
    <InlineData("https://update.example/get", "https://update.example/get")>
    <InlineData("ftp://update.example/get", Nothing)>
    Public Sub TheUpdateLinkOpensOnlyAnHttpAddress(ByVal link As String, ByVal opens As String)
        ' 101 is above the 100 that the update check treats as current, so the About box offers
        ' the update and Label3 becomes clickable.
        File.WriteAllLines(Path.Combine(site, "version.txt"), {"Crude video downloader", "101", "V 9.9", link})
        Using about As New AboutBox1
            about.Show()
            Assert.True(Pump(Function() about.Label3.Enabled))
            Click(about.Label3)

            Assert.Equal(opens, Opened(browser, If(opens Is Nothing, 2, 20)))
        End Using
    End Sub

    ''' <summary>
    ''' Fetching writes temp.txt beside the executable, and closing the form must remove it.
    ''' </summary>
    <Fact>
    Public Sub ClosingTheFormDeletesTheFetchedPage()
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            Fetch(form, "http://www.youtube.com/watch?v=clip")
            Assert.True(File.Exists(tempTxt))
            form.Close()

            Assert.False(File.Exists(tempTxt))
        End Using
    End Sub

    <Fact>
    Public Sub APickedOutputFolderIsKeptShownAndTakesTheNextDownload()
        ' Mono's folder dialog finds a folder from the home folder down, not from the root.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "crude picked " & Guid.NewGuid().ToString("N"))).FullName
        ' The picked folder lies under the home folder, outside the site folder, so Finally
        ' removes it even when an assertion fails.
        Try
            ' Once the dialog shows, DialogAnswerer sets the folder on the dialog's tree view and
            ' presses its OK button on the dialog's UI thread.
            Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK),
                  dialog As New DialogAnswerer(form.FolderBrowserDialog1, Sub(control)
                                                                               control("folderBrowserTreeView").SelectedPath = folder
                                                                               control("okButton").PerformClick()
                                                                           End Sub)
                form.Show()
                ' PerformClick returns only after the modal dialog is answered, so config.txt and
                ' Label8 can be checked right after it.
                form.Button3.PerformClick()

                Assert.Equal(folder, File.ReadAllText(config))
                Assert.Equal(folder, form.Label8.Text)
                Fetch(form, "http://www.youtube.com/watch?v=clip")
                form.ComboBox1.SelectedIndex = 1
                form.Button2.PerformClick()
                Assert.True(Pump(Function() form.Button2.Enabled))
                Assert.Matches("Video_crude \d+\.3gp$", Directory.GetFiles(folder).Single())
            End Using
        Finally
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub TheThumbnailIsSavedAsABitmap()
        ' The file name ends in .bmp, and the check below reads the bitmap header, so the saved
        ' file is a bitmap even though the site serves a JPEG.
        Dim saved As String = Path.Combine(site, "thumbnail " & Guid.NewGuid().ToString("N") & ".bmp")
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK),
              dialog As New DialogAnswerer(form.SaveFileDialog1, Sub(control)
                                                                     control("fileNameComboBox").Text = saved
                                                                     control("openSaveButton").PerformClick()
                                                                 End Sub)
            Fetch(form, "http://www.youtube.com/watch?v=clip")
            ' 32 is the width of the site's thumbnail, so this waits until that image has loaded.
            Assert.True(Pump(Function() form.PictureBox1.Image IsNot Nothing AndAlso form.PictureBox1.Image.Width = 32))
            ' Moves the real cursor to a point inside the picture box, and the test then waits for
            ' Button7 to show.
            Cursor.Position = form.PictureBox1.PointToScreen(New Point(80, 45))
            Assert.True(Pump(Function() form.Button7.Visible))
            form.Button7.PerformClick()
        End Using

        ' Checked after the form is disposed; "BM" is the signature that opens every BMP file.
        Assert.Equal("BM", System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(saved), 0, 2))
        Using image As New Bitmap(saved)
            Assert.Equal(New Size(32, 18), image.Size)
        End Using
    End Sub

End Class
