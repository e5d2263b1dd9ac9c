Imports System.Net
Imports System.Net.Sockets
Imports Crude_video_downloader

Public Class PageParsingTests

    ''' <summary>
    ''' The sample watch page is copied into a data folder beside the test output, and every parser
    ''' test below checks values taken from it.
    ''' </summary>
    Private ReadOnly page As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "watch.html")
    ''' <summary>
    ''' Older parser calls read temp.txt beside the executable, and load_page writes it there, so
    ''' tests delete it in Finally blocks to keep one test's file out of the next.
    ''' </summary>
    Private ReadOnly tempTxt As String = Path.Combine(Application.StartupPath, "temp.txt")

    ''' <summary>
    ''' Writes the text to a new temporary file and returns its path, so a parser can be given a
    ''' page without a player block or without some tags.
    ''' </summary>
    Private Shared Function SavedPage(ByVal text As String) As String
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    <Fact>
    Public Sub VideoInfoReadsTitleDescriptionAndImage()
        Assert.Equal({"Sample clip", "A short sample clip.", "http://i.example/vi/clip/thumbnail.jpg"}, New urlProcess().get_videoinfo(page))
    End Sub

    <Fact>
    Public Sub VideoInfoStopsAtTheFirstMissingTagAndIsEmptyForAnUnreadableFile()
        Dim noDescription As String = SavedPage("<meta property=""og:title"" content=""Clip""><meta property=""og:image"" content=""http://i.example/a.jpg"">")
        ' The image tag is present but still comes back Nothing, because reading stops once the
        ' description is not found.
        Assert.Equal({"Clip", Nothing, Nothing}, New urlProcess().get_videoinfo(noDescription))
        ' Appending ".missing" gives a path with no file behind it, so all three values are
        ' Nothing.
        Assert.Equal({Nothing, Nothing, Nothing}, New urlProcess().get_videoinfo(noDescription & ".missing"))
    End Sub

    <Fact>
    Public Sub FullUrlDecodesEscapesAddsSignatureAndTitleAndStopsAtTheFirstSlotWithoutUrl()
        Dim urls As String() = New processurl_v2().full_url(page, "Sample clip")

        ' The result always has 21 slots, and slots with no stream stay Nothing.
        Assert.Equal(21, urls.Length)
        ' The comma stays encoded as %2C inside the list value, while signature and title are
        ' appended after the decoded address.
        Assert.Equal("http://v.example/videoplayback?id=1&list=a%2Cb&signature=AAA111&title=Sample clip", urls(0))
        Assert.Equal("http://v.example/videoplayback?id=4&signature=DDD444&title=Sample clip", urls(3))
        ' The fifth slot has no URL, so it and every later slot are Nothing.
        Assert.All(urls.Skip(4), Sub(url) Assert.Null(url))
    End Sub

    <Fact>
    Public Sub ComboFillerNamesTypeAndQualityOfEachStream()
        Dim labels As String() = New processurl_v2().combo_filler(page)

        ' Each label is type, two spaces, then quality; an unrecognised stream gives "Unknown
        ' Unknown", and an empty slot gives just the two spaces.
        Assert.Equal({"Webm  hd720", "Flv  480p", "Mp4  360p", "3gp  240p", "Unknown  Unknown", "  "}, labels.Take(6))
        Assert.Equal(21, labels.Length)
    End Sub

    <Fact>
    Public Sub WithoutPlayerBlockThereAreNoLinksAndBlankLabels()
        Dim noPlayer As String = SavedPage("<html>no player here</html>")

        ' New String(20) {} is 21 Nothing entries, the same size as a page with streams.
        Assert.Equal(New String(20) {}, New processurl_v2().full_url(noPlayer, "Clip"))
        Assert.Equal(Enumerable.Repeat("  ", 21), New processurl_v2().combo_filler(noPlayer))
    End Sub

    <Fact>
    Public Sub OlderParserReadsTempTxtBesideTheExecutable()
        ' With no temp.txt present, rel_videourl returns Nothing rather than an array.
        File.Delete(tempTxt)
        Assert.Null(New urlProcess().rel_videourl())

        File.Copy(page, tempTxt)
        Try
            Dim urls As String() = New urlProcess().rel_videourl()
            Assert.Equal("http://v.example/videoplayback?id=1&list=a%2Cb&signature=AAA111&title=", urls(0))
            Assert.Null(urls(4))
            ' Unlike combo_filler, video_t_q shows quality names such as large and medium, and a
            ' stream of unknown type gets an empty type before the spaces.
            Assert.Equal({"Webm  hd720", "Flv  large", "Mp4  medium", "3gp  small", "  tiny", "  "}, New urlProcess().video_t_q().Take(6))
        Finally
            File.Delete(tempTxt)
        End Try
    End Sub

    <Fact>
    Public Sub LoadPageSavesThePageToTempTxtOrSaysError()
        Dim port As Integer = FreePort()
        Dim address As String = "http://127.0.0.1:" & port & "/watch"
        Using listener As New HttpListener
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
            listener.Start()
            ' The server task answers a single request only.
            Dim server As Task = Task.Run(Sub()
                                              Dim context As HttpListenerContext = listener.GetContext()
                                              Dim body As Byte() = Text.Encoding.UTF8.GetBytes("<html>saved page</html>")
                                              context.Response.OutputStream.Write(body, 0, body.Length)
                                              context.Response.Close()
                                          End Sub)
            Try
                Dim saved As String = New httreq().load_page(address)
                ' The returned path is built with a backslash separator.
                Assert.Equal(Application.StartupPath & "\temp.txt", saved)
                Assert.Equal("<html>saved page</html>", File.ReadAllText(saved))
            Finally
                File.Delete(tempTxt)
            End Try
        End Using

        ' The listener is disposed once the Using block ends, so this request fails and load_page
        ' returns "ERROR".
        Assert.Equal("ERROR", New httreq().load_page(address))
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick a free port, which is released on Stop before the
    ''' HttpListener claims it.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

End Class
