''' <summary>
''' Fetches a URL with HttpWebRequest, writes the whole response body to temp.txt in the
''' application's startup folder, overwriting any earlier copy, and returns that path. If any step
''' fails it returns the string "ERROR" instead. urlProcess reads this same file.
''' </summary>
Public Class httreq
    Function load_page(ByVal page_url As String) As String

        Dim MyHttpWebRequest As System.Net.HttpWebRequest
        Dim MyHttpWebResponse As System.Net.HttpWebResponse
        Dim tmp_path As String = Application.StartupPath & "\temp.txt"
        Try
            Dim page_source As String
            MyHttpWebRequest = CType(
            System.Net.WebRequest.Create(page_url),
            System.Net.HttpWebRequest)
            MyHttpWebResponse = CType(
            MyHttpWebRequest.GetResponse(),
            System.Net.HttpWebResponse)

            'load response content to string value
            Using sr As System.IO.StreamReader = New System.IO.StreamReader(MyHttpWebResponse.GetResponseStream())
                page_source = sr.ReadToEnd()
            End Using

            'Write page_source to file
            Using sw As New IO.StreamWriter(tmp_path, False)
                sw.Write(page_source)
            End Using

            ' Release resources of response object.
            MyHttpWebRequest.Abort()
            MyHttpWebResponse.Close()

        Catch ex As Exception
            ' GetResponse also throws for error HTTP statuses, so callers must check for "ERROR"
            ' before opening the file.
            tmp_path = "ERROR"
        End Try

        Return (tmp_path)
    End Function
End Class
