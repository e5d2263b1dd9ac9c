Imports System.Drawing
Imports System.Net
Imports System.Net.Sockets
Imports Crude_video_downloader

''' <summary>
''' Shares the site started by StandInSite with the other test class; each test that downloads
''' writes its own config.txt and deletes it in Finally.
''' </summary>
Public Class NetworkJobTests
    Implements IDisposable

    ''' <summary>
    ''' Reading StandInSite here makes sure the default proxy routes the program's requests to the
    ''' local site before any Form1 fetches.
    ''' </summary>
    Private ReadOnly site As String = StandInSite()
    Private ReadOnly config As String = Path.Combine(Application.StartupPath, "config.txt")

    ''' <summary>Removes the temp.txt that fetching leaves beside the executable until the form closes.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Path.Combine(Application.StartupPath, "temp.txt"))
    End Sub

    <Fact>
    Public Sub FetchFillsTitleDescriptionAndOneFormatPerStream()
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            Fetch(form, "www.youtube.com/watch?v=clip")

            Assert.Equal("http://www.youtube.com/watch?v=clip", form.TextBox1.Text)
            Assert.Equal("Test clip", form.TextBox2.Text)
            Assert.Equal("Served to the tests.", form.TextBox3.Text)
            Assert.Equal({"Mp4  360p", "3gp  240p"}, form.ComboBox1.Items.Cast(Of String)())
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub AnAddressThatIsNoWatchPageIsRefused()
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            ' Uses StartFetch, not Fetch, because the combo box never enables after a refused
            ' address.
            StartFetch(form, "http://example.com/video")

            Assert.Equal({"Invalid Url!"}, boxes.Texts)
            Assert.Equal(Color.Pink, form.TextBox1.BackColor)
            Assert.True(form.Button1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ASecureWatchPageAddressIsAccepted()
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            StartFetch(form, "https://www.youtube.com/watch?v=clip")

            ' Checking that Button1 is disabled right after the click shows the fetch began; the
            ' test then waits only for it to end and checks that no refusal message appeared.
            Assert.False(form.Button1.Enabled)
            Assert.True(Pump(Function() form.Button1.Enabled))
            Assert.DoesNotContain("Invalid Url", boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub FetchOfAVideoWithoutFormatsSaysItFailedAndResets()
        ' The video has info.txt but no stream files, so its watch page carries an empty stream
        ' map.
        AddVideo(site, "noformats", "No formats", "Unavailable.")
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            StartFetch(form, "www.youtube.com/watch?v=noformats")

            ' Waits for both the message and a disabled combo box, because the message can show
            ' before the form has reset.
            Assert.True(Pump(Function() boxes.Texts.Any() AndAlso Not form.ComboBox1.Enabled))
            Assert.Equal({"Fetching video info failed/cancelled by user!"}, boxes.Texts)
            Assert.True(form.Button1.Enabled)
            Assert.False(form.Button6.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CancelFetchingStopsBeforeThePageArrives()
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            StartFetch(form, "http://www.youtube.com/watch?v=clip")
            ' The site holds a watch page for PageDelay, 1500 ms, so a click at 0.5 s lands while
            ' the page is still in transit; the site's IOException catch absorbs the dropped
            ' connection.
            Dim underway As Date = Date.Now.AddSeconds(0.5)
            Pump(Function() Date.Now > underway)
            form.Button6.PerformClick()

            Assert.True(Pump(Function() form.Button1.Enabled))
            Assert.Empty(form.ComboBox1.Items)
            Assert.Equal("", form.TextBox2.Text)
            Assert.True(form.Button1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadWritesTheStreamToTheOutputFolderWithProgress()
        Dim folder As String = NewOutputFolderInConfig()
        Try
            Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
                Fetch(form, "http://www.youtube.com/watch?v=clip")
                form.ComboBox1.SelectedIndex = 1
                form.Button2.PerformClick()

                Dim reached100 As Boolean = False
                ' The label is sampled on every pump tick, because it passes through 100% before
                ' the button re-enables. Sent in 12800-byte chunks every 100 ms, the 30000-byte
                ' small.3gp arrives as 12800, 12800 and 4400 bytes, in about 0.3 s.
                Assert.True(Pump(Function()
                                     reached100 = reached100 OrElse form.Label5.Text.StartsWith("100% (")
                                     Return form.Button2.Enabled
                                 End Function))
                Assert.True(reached100)
                Assert.Equal({"download completed successfully!"}, boxes.Texts)
                Dim saved As String = Directory.GetFiles(folder).Single()
                Assert.Matches("Video_crude \d+\.3gp$", saved)
                ' A byte-for-byte comparison with the served file.
                Assert.Equal(File.ReadAllBytes(Path.Combine(site, "clip", "small.3gp")), File.ReadAllBytes(saved))
            End Using
        Finally
            File.Delete(config)
        End Try
    End Sub

    <Fact>
    Public Sub DownloadWithoutDeclaredSizeCompletes()
        Dim folder As String = NewOutputFolderInConfig()
        Dim video As Byte() = File.ReadAllBytes(Path.Combine(site, "clip", "small.3gp"))
        ' DefaultWebProxy is shared by the whole process and StandInSite sets it only once, so it
        ' is kept here and restored in Finally.
        Dim standIn As IWebProxy = WebRequest.DefaultWebProxy
        Try
            Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
                Fetch(form, "http://www.youtube.com/watch?v=clip")
                ' Swapped in after the fetch, so the watch page still came from the site and only
                ' later requests reach the proxy without Content-Length.
                WebRequest.DefaultWebProxy = ProxyAnsweringWithoutLength(video)
                form.ComboBox1.SelectedIndex = 1
                form.Button2.PerformClick()

                Assert.True(Pump(Function() form.Button2.Enabled))
                Assert.Equal({"download completed successfully!"}, boxes.Texts)
                Assert.Equal(video, File.ReadAllBytes(Directory.GetFiles(folder).Single()))
            End Using
        Finally
            File.Delete(config)
            WebRequest.DefaultWebProxy = standIn
        End Try
    End Sub

    <Fact>
    Public Sub DownloadThatCannotStartOrBeSavedSaysSoAndResets()
        Dim gone As String = AddVideo(site, "gone", "Gone", "Its stream expires.")
        ' A 3-byte stream is enough: the first attempt fails on saving, not on fetching.
        File.WriteAllBytes(Path.Combine(gone, "small.3gp"), {1, 2, 3})
        ' /proc exists but takes no new file, even from root.
        File.WriteAllText(config, "/proc")
        Try
            Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
                Fetch(form, "http://www.youtube.com/watch?v=gone")
                ' The video has a single stream, so nothing is selected before Button2.
                form.Button2.PerformClick()
                Assert.True(Pump(Function() form.Button2.Enabled))
                ' The expected text joins the folder and file name with a backslash, since the
                ' program builds the path Windows-style.
                Assert.StartsWith("The video can't be saved to /proc\Video_crude ", boxes.Texts.Single())

                ' With the file gone, /videoplayback answers 404 even though the fetched page
                ' still lists the stream.
                File.Delete(Path.Combine(gone, "small.3gp"))
                form.Button2.PerformClick()
                Assert.True(Pump(Function() form.Button2.Enabled))
                Assert.Equal("The download could not be started. Try again later", boxes.Texts.Last())
                Assert.False(form.Button5.Enabled)
            End Using
        Finally
            File.Delete(config)
        End Try
    End Sub

    <Fact>
    Public Sub CancelDownloadDeletesThePartialFile()
        Dim folder As String = NewOutputFolderInConfig()
        Try
            ' The answerer says Yes, so the cancel confirmation is accepted.
            Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.Yes)
                Fetch(form, "http://www.youtube.com/watch?v=clip")
                ' No selection is made, so the first stream, medium.mp4, is used, as the copy-link
                ' test also shows. At 400000 bytes it takes 32 chunks, about 3.2 s, which leaves
                ' time to cancel.
                form.Button2.PerformClick()
                Assert.True(Pump(Function() form.ProgressBar1.Value > 0))
                form.Button5.PerformClick()

                ' Waits for download_thread to end as well, so that the partial file has been
                ' deleted before the folder is checked.
                Assert.True(Pump(Function() form.Button2.Enabled AndAlso Not form.download_thread.IsAlive))
                Assert.Equal("You are about to cancel the current download operation.Cancel download?", boxes.Texts.First())
                Assert.Empty(Directory.GetFiles(folder))
            End Using
        Finally
            File.Delete(config)
        End Try
    End Sub

    <Fact>
    Public Sub CopyLinkPutsTheStreamAddressOnTheClipboard()
        Using form As New Form1, boxes As New MessageBoxAnswerer(DialogResult.OK)
            Fetch(form, "http://www.youtube.com/watch?v=clip")
            form.Button8.PerformClick()

            ' The address carries the host the program requested, because the site builds it from
            ' the request's authority.
            Assert.StartsWith("http://www.youtube.com/videoplayback?v=clip&file=medium.mp4&signature=", Clipboard.GetText())
            Assert.EndsWith("&title=Test clip", Clipboard.GetText())
            Assert.Equal({"Video download link was copied to clipboard!"}, boxes.Texts)
        End Using
    End Sub

    ''' <summary>Writes a new output folder, below the site's, into config.txt and returns it.</summary>
    Private Function NewOutputFolderInConfig() As String
        ' The folder is not created here; the GUID keeps each test's folder apart inside the
        ' shared site folder.
        Dim folder As String = Path.Combine(site, "downloads " & Guid.NewGuid().ToString("N"))
        File.WriteAllText(config, folder)
        Return folder
    End Function

    ''' <summary>A proxy that answers one request with the body and no Content-Length, then closes.</summary>
    Private Shared Function ProxyAnsweringWithoutLength(ByVal body As Byte()) As WebProxy
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint below.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Task.Run(Sub()
                     Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                         Dim reader As New StreamReader(stream)
                         ' Discards the request line and headers up to the blank line. Because
                         ' Nothing equals "" in VB, the loop also stops if the client closes
                         ' before sending that line.
                         Do While reader.ReadLine() <> ""
                         Loop
                         ' Without Content-Length, the end of the body is marked only by closing
                         ' the connection, which ending the Using block does.
                         Dim head As Byte() = System.Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                         stream.Write(head, 0, head.Length)
                         stream.Write(body, 0, body.Length)
                     End Using
                     ' Serves only one request, then stops listening.
                     listener.Stop()
                 End Sub)
        Return New WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port, True)
    End Function

    <Theory>
    <InlineData("101", "Update available- V 9.9. Click here to download")>
    <InlineData("100", "You have the latest version")>
    <InlineData(Nothing, "Connection error. Try again")>
    Public Sub UpdateCheckComparesTheServersNumberWith100(ByVal number As String, ByVal shown As String)
        Dim versionFile As String = Path.Combine(site, "version.txt")
        ' Deleting version.txt first makes the Nothing case get the site's 404, which shows up as
        ' a connection error.
        File.Delete(versionFile)
        If number IsNot Nothing Then File.WriteAllLines(versionFile, {"Crude video downloader", number, "V 9.9", "http://update.example/get"})

        Using about As New AboutBox1
            about.Show()
            ' Waits until the label leaves its checking text, whatever result follows.
            Assert.True(Pump(Function() about.Label3.Text <> "Checking for update...."))
            Assert.Equal(shown, about.Label3.Text)
        End Using
    End Sub

End Class
