' Checks a web text file for a newer version on a background thread when the box loads, then hands
' the outcome back to the form's thread to update a status label. The thread stores the first four
' lines of the response in a shared array. change_label compares the second line as a number and
' shows the third; clicking the label opens the fourth. Closing the box aborts the thread.
Imports System.IO
Imports System.Net
Imports System.Threading.Thread

Public NotInheritable Class AboutBox1
    Dim updatecheck As System.Threading.Thread
    ''' <summary>
    ''' Bounds 0 to 3 give four slots, matching the four reads in check_update.
    ''' </summary>
    Dim upinfo(3) As String
    Delegate Sub updtinfo(ByVal result As Boolean)
    Private Sub AboutBox1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            ' updatecheck stays Nothing when the network was unavailable at load, so Abort throws
            ' here and the empty catch absorbs it.
            updatecheck.Abort()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label3.Enabled = False
        Label3.Text = "Checking for update...."
        If My.Computer.Network.IsAvailable = True Then
            updatecheck = New Threading.Thread(AddressOf Me.check_update)

            updatecheck.Start()
            PictureBox2.Visible = True
            Label3.Visible = True
        Else
            Label3.Text = "Connection error. Try again"
            Label3.Visible = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reached only through Invoke from check_update, so it runs on the form's thread. A value of
    ''' False means the request or read threw.
    ''' </summary>
    Private Sub change_label(ByVal res As Boolean)
        Try
            If res = True Then
                ' A missing or non-numeric line makes Parse throw, and the check is shown as failed.
                If Integer.Parse(upinfo(1)) > 100 Then
                    Label3.Text = "Update available- " + upinfo(2) + ". Click here to download"
                    Label3.Enabled = True
                    Label3.ForeColor = Color.Blue
                    PictureBox2.Visible = False
                Else
                    PictureBox2.Visible = False
                    Label3.Text = "You have the latest version"
                End If
            Else
                PictureBox2.Visible = False
                Label3.Text = "Connection error. Try again"
            End If
        Catch ex As Exception
            PictureBox2.Visible = False
            Label3.Text = "Connection error. Try again"
        End Try
    End Sub

    Private Sub check_update()
        Dim count As Integer = 0
        Dim invoker As New updtinfo(AddressOf change_label)
        Dim MyWebResponse As HttpWebResponse
        Dim MyStreamReader As StreamReader
        Dim MyWebRequest As HttpWebRequest
        Try
            'Creating an HttpWebrequest
            MyWebRequest = DirectCast(WebRequest.Create("http://update.example/version.txt"), HttpWebRequest)
            'Getting the Webrespone

            MyWebResponse = DirectCast(MyWebRequest.GetResponse(), HttpWebResponse)
            'Getting the Webresponse into a Datastream
            MyStreamReader = New StreamReader(MyWebResponse.GetResponseStream())
            ' ReadLine returns Nothing past the end of the stream, so a shorter file leaves
            ' Nothing in the later slots instead of throwing.
            While count < 4
                upinfo(count) = MyStreamReader.ReadLine()
                count += 1

            End While
            ' Worker threads may not touch the controls, so Invoke runs change_label on the form's
            ' thread.
            Invoke(invoker, True)

        Catch ex As Exception
            ' Closing the box aborts this thread, and Invoke on the closed box throws.
            Try
                Invoke(invoker, False)
            Catch
            End Try
        End Try
        ' Close on a variable never assigned throws, and the catch then skips the remaining calls.
        Try
            MyWebResponse.Close()
            MyStreamReader.Close()
            MyWebRequest.Abort()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        Dim link As Uri = Nothing
        ' A Nothing or relative entry fails TryCreate, so the click does nothing; only http and
        ' https links are opened.
        If Uri.TryCreate(upinfo(3), UriKind.Absolute, link) AndAlso (link.Scheme = Uri.UriSchemeHttp OrElse link.Scheme = Uri.UriSchemeHttps) Then
            Process.Start(link.AbsoluteUri)
        End If
    End Sub
End Class
