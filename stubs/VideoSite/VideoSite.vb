' Stands in for the video site and the update server that the program talks to, neither of which
' can be reached from here. It listens on 127.0.0.1 and answers proxied requests (an absolute address
' in the request line, any host) as well as plain ones, so the program reaches it through
' http_proxy=http://127.0.0.1:PORT with no change to its code.
'
' Usage: VideoSite.exe PORT FOLDER. FOLDER holds version.txt (the four lines the About box reads)
' and a folder per video ID with info.txt (the title on the first line, the description on the
' second), thumbnail.jpg, and video files named by quality (hd720, large, medium or small) with the
' extension mp4, webm, flv or 3gp.
'   /watch?v=ID               the watch page: og: tags and a yt.playerConfig block, one stream a file
'   /videoplayback?v=ID&file=NAME&signature=SIG   the file's bytes, at a limited rate (403 on a wrong SIG)
'   /vi/ID/thumbnail.jpg      the thumbnail
'   /version.txt              FOLDER's version.txt
' Anything else is 404.
Public Class VideoSite

    ' The MIME type a watch page gives for each video extension, codecs as real pages give them.
    Private Shared ReadOnly VideoTypes As New Dictionary(Of String, String) From {
        {".mp4", "video/mp4; codecs=""avc1.42001E, mp4a.40.2"""},
        {".webm", "video/webm; codecs=""vp8.0, vorbis"""},
        {".flv", "video/x-flv"},
        {".3gp", "video/3gpp; codecs=""mp4v.20.3, mp4a.40.2"""}}

    ' Streams go out in chunks of this size, one every tenth of a second, and a watch page waits this
    ' long, so that both can be cancelled part-way.
    Private Const StreamChunk As Integer = 12800
    Private Const PageDelay As Integer = 1500

    Private ReadOnly folder As String
    Private ReadOnly listener As TcpListener

    Public Sub New(ByVal port As Integer, ByVal folder As String)
        Me.folder = folder
        listener = New TcpListener(IPAddress.Loopback, port)
    End Sub

    Public Shared Sub Main(ByVal args As String())
        Dim site As New VideoSite(Integer.Parse(args(0)), args(1))
        Console.WriteLine("Serving " & args(1) & " on http://127.0.0.1:" & site.Start())
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening in the background and returns the port.</summary>
    Public Function Start() As Integer
        listener.Start()
        Dim accepting As New Thread(AddressOf Accept) With {.IsBackground = True}
        accepting.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Sub Accept()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim serving As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            serving.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                Dim host As String = "localhost"
                Dim header As String = reader.ReadLine()
                Do While header <> ""
                    If header.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = header.Substring(5).Trim()
                    header = reader.ReadLine()
                Loop
                Respond(stream, New Uri(New Uri("http://" & host), target))
            End Using
        Catch ex As IOException
            ' The client went away, as when a download or a fetch is cancelled.
        End Try
    End Sub

    Private Sub Respond(ByVal stream As Stream, ByVal address As Uri)
        Dim id As String = QueryValue(address, "v")
        Dim parts As String() = address.AbsolutePath.Split("/"c)
        If address.AbsolutePath = "/watch" AndAlso id <> "" AndAlso Directory.Exists(Path.Combine(folder, id)) Then
            Thread.Sleep(PageDelay)
            Send(stream, "200 OK", "text/html; charset=utf-8", Encoding.UTF8.GetBytes(WatchPage(address, id)))
        ElseIf address.AbsolutePath = "/videoplayback" Then
            SendStream(stream, id, QueryValue(address, "file"), QueryValue(address, "signature"))
        ElseIf parts.Length = 4 AndAlso parts(1) = "vi" AndAlso parts(3) = "thumbnail.jpg" AndAlso File.Exists(Path.Combine(folder, parts(2), parts(3))) Then
            Send(stream, "200 OK", "image/jpeg", File.ReadAllBytes(Path.Combine(folder, parts(2), parts(3))))
        ElseIf address.AbsolutePath = "/version.txt" AndAlso File.Exists(Path.Combine(folder, "version.txt")) Then
            Send(stream, "200 OK", "text/plain", File.ReadAllBytes(Path.Combine(folder, "version.txt")))
        Else
            Send(stream, "404 Not Found", "text/plain", Encoding.ASCII.GetBytes("Not found"))
        End If
    End Sub

    Private Function WatchPage(ByVal address As Uri, ByVal id As String) As String
        Dim info As String() = File.ReadAllLines(Path.Combine(folder, id, "info.txt"))
        Dim streams As New StringBuilder
        For Each video As String In Directory.GetFiles(Path.Combine(folder, id)).OrderBy(Function(f) f)
            Dim name As String = Path.GetFileName(video)
            Dim type As String = Nothing
            If Not VideoTypes.TryGetValue(Path.GetExtension(name), type) Then Continue For
            Dim url As String = "http://" & address.Authority & "/videoplayback?v=" & id & "&file=" & name
            streams.Append("\u0026url=" & Uri.EscapeDataString(url) & "\u0026sig=" & Signature(id, name) &
                           "\u0026type=" & Uri.EscapeDataString(type) & "\u0026quality=" & Path.GetFileNameWithoutExtension(name) & ",")
        Next
        Return "<!DOCTYPE html>" & vbLf & "<html><head>" & vbLf &
            "<meta property=""og:title"" content=""" & info(0) & """>" & vbLf &
            "<meta property=""og:description"" content=""" & info(1) & """>" & vbLf &
            "<meta property=""og:image"" content=""http://" & address.Authority & "/vi/" & id & "/thumbnail.jpg"">" & vbLf &
            "<title>" & info(0) & "</title></head><body>" & vbLf &
            "<script>var yt = {};" & vbLf &
            "yt.playerConfig = {""args"": {""url_encoded_fmt_stream_map"": """ & streams.ToString() & """}});" & vbLf &
            "</script></body></html>" & vbLf
    End Function

    Private Sub SendStream(ByVal stream As Stream, ByVal id As String, ByVal name As String, ByVal givenSignature As String)
        Dim video As String = Path.Combine(folder, id, name)
        If id = "" OrElse name = "" OrElse Not File.Exists(video) Then
            Send(stream, "404 Not Found", "text/plain", Encoding.ASCII.GetBytes("Not found"))
        ElseIf givenSignature <> Signature(id, name) Then
            Send(stream, "403 Forbidden", "text/plain", Encoding.ASCII.GetBytes("Bad signature"))
        Else
            Dim bytes As Byte() = File.ReadAllBytes(video)
            Send(stream, "200 OK", "application/octet-stream", New Byte() {}, bytes.Length)
            For offset As Integer = 0 To bytes.Length - 1 Step StreamChunk
                stream.Write(bytes, offset, Math.Min(StreamChunk, bytes.Length - offset))
                Thread.Sleep(100)
            Next
        End If
    End Sub

    ''' <summary>Writes the status line and headers, then body; length is the Content-Length.</summary>
    Private Shared Sub Send(ByVal stream As Stream, ByVal status As String, ByVal contentType As String, ByVal body As Byte(), Optional ByVal length As Integer = -1)
        If length < 0 Then length = body.Length
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & contentType & vbCrLf &
                                                    "Content-Length: " & length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub

    ''' <summary>The signature a watch page gives for one file, and that its stream address must carry.</summary>
    Private Shared Function Signature(ByVal id As String, ByVal name As String) As String
        Using sha As Security.Cryptography.SHA1 = Security.Cryptography.SHA1.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(id & "/" & name))).Replace("-", "")
        End Using
    End Function

    Private Shared Function QueryValue(ByVal address As Uri, ByVal name As String) As String
        For Each pair As String In address.Query.TrimStart("?"c).Split("&"c)
            Dim parts As String() = pair.Split({"="c}, 2)
            If parts.Length = 2 AndAlso parts(0) = name Then Return Uri.UnescapeDataString(parts(1))
        Next
        Return ""
    End Function

End Class
