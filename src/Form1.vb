' Fetches a YouTube watch page, pulls out the title, description, thumbnail and per-format URLs,
' and streams the chosen format to disk while the form stays responsive. Fetching runs on
' info_thread: load_page saves the page to temp.txt, getinfo passes that path to urlProcess and
' processurl_v2, and then marshals update_info or initial_control back to the UI thread with
' Invoke. Downloading runs on download_thread: Button2_Click picks a file name with gen_filename,
' and dwn_start copies the response in 4 KB blocks, reporting through down_progress and finishing
' with dwn_com. The request, response and stream objects are fields so the cancel buttons can
' abort them from the UI thread. config.txt beside the executable holds the output folder.
Imports System
Imports System.Net
Imports System.IO

Imports System.Threading

Imports Microsoft.WindowsAPICodePack.Taskbar

Public Class Form1

    ''' <summary>
    ''' Each array is replaced whole by the processor results in getinfo, so these declared bounds
    ''' only matter before the first fetch.
    ''' </summary>
    Dim video_inf(2) As String 'variable that stores the video information- title,description,thumbnail url
    ''' <summary>
    ''' The ComboBox index is used directly as an index into video_urls, so both arrays are read as
    ''' parallel by position.
    ''' </summary>
    Dim video_urls(20) As String 'variable that stores the url of the available video formats
    Dim video_tq(20) As String 'variable that stores the info about the available video formats

    Dim page_result As String 'variable that stores the path of the saved youtube web page, or "ERROR"
    ''' <summary>
    ''' dwn_start reads this copy instead of ComboBox1, which it must not touch from its worker
    ''' thread.
    ''' </summary>
    Dim combo_index As Integer = 0
    ''' <summary>
    ''' Set on the UI thread before download_thread starts; Button5_Click and the failure path in
    ''' dwn_start also delete this file.
    ''' </summary>
    Dim saveas As String = ""


    ''' <summary>
    ''' Kept as fields so Button6_Click and Button5_Click can abort the running work.
    ''' </summary>
    Public info_thread As Threading.Thread
    Public download_thread As Thread

    ''' <summary>
    ''' Shared between dwn_start and Button5_Click, which closes them to stop a download.
    ''' </summary>
    Public dwnrequest As HttpWebRequest
    Public dwnresponse As HttpWebResponse
    Public streamwr As FileStream

    ''' <summary>
    ''' Shared between load_page and Button6_Click, which closes them to stop a fetch.
    ''' </summary>
    Private pagehttreq As HttpWebRequest
    Private pagehttres As HttpWebResponse
    Private wr As StreamWriter

#Region "Video info stuff"
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If My.Computer.Network.IsAvailable Then
            If check_typed() = True Then

                PictureBox1.Image = My.Resources.loading2
                PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage

                ' Button6 cancels the fetch and is enabled only for its duration; update_info and
                ' initial_control disable it again.
                Button6.Enabled = True
                Label10.Enabled = False
                Button8.Enabled = False

                TextBox1.Enabled = False
                Button1.Enabled = False

                ComboBox1.Enabled = False
                Button2.Enabled = False

                TextBox2.Clear()
                TextBox3.Clear()
                ComboBox1.Items.Clear()

                info_thread = New Threading.Thread(AddressOf getinfo)
                info_thread.Start()

            Else 'if there isn't any text in the url textbox or the string is not in the correct form
                ' The pink background stays until TextBox1_TextChanged sets it back to white.
                TextBox1.BackColor = Color.Pink
                TextBox1.Focus()
            End If
        Else
            MsgBox("Check your network connection!", MsgBoxStyle.Exclamation)

        End If

    End Sub

    ''' <summary>
    ''' Runs on info_thread, so every UI change goes through Invoke; any exception from the
    ''' processors is reported and the form reset with initial_control.
    ''' </summary>
    Private Sub getinfo()

        Dim proc As New urlProcess
        Dim proc2 As New processurl_v2
        Dim updates As New changeinfo(AddressOf update_info)
        Dim reset_upd As New changeBack(AddressOf initial_control)

        ' page_result holds a file path or "ERROR", never the HTML itself; the processors receive
        ' this path string.
        page_result = load_page(TextBox1.Text)

        If page_result <> "ERROR" Then
            Try
                video_inf = proc.get_videoinfo(page_result)
                ' The title from video_inf(0) is passed on to full_url.
                video_urls = proc2.full_url(page_result, video_inf(0))
                video_tq = proc2.combo_filler(page_result)

                ' Invoke runs update_info on the UI thread and waits for it before getinfo
                ' returns.
                Me.Invoke(updates)
            Catch ex As Exception
                MsgBox("Fetching video info failed/cancelled by user!", MsgBoxStyle.Exclamation)
                Me.Invoke(reset_upd)
            End Try
        ElseIf page_result = "ERROR" Then
            MsgBox("Fetching video info failed/cancelled by user!", MsgBoxStyle.Exclamation)
            Me.Invoke(reset_upd)
        End If

    End Sub

    ''' <summary>
    ''' Reads the whole response into memory, overwrites temp.txt (append False) and returns its
    ''' path; a bad URL, network failure, cancel or disk error all return "ERROR" instead.
    ''' </summary>
    Function load_page(ByVal page_url As String) As String

        Dim savePath As String = Application.StartupPath & "\temp.txt"
        Dim webresult As String


        Try

            ' Assigned to fields, not locals, so Button6_Click can abort a read in progress.
            pagehttreq = WebRequest.Create(page_url)
            pagehttres = pagehttreq.GetResponse

            Using reader As StreamReader = New StreamReader(pagehttres.GetResponseStream)

                webresult = reader.ReadToEnd()

            End Using

            wr = New StreamWriter(savePath, False)

            Using wr
                wr.Write(webresult)
            End Using

            pagehttreq.Abort()
            pagehttres.Close()

        Catch ex As Exception
            savePath = "ERROR"
        End Try

        Return savePath

    End Function

    ''' <summary>
    ''' Runs on the UI thread through Invoke from getinfo.
    ''' </summary>
    Private Sub update_info()

        Button6.Enabled = False

        TextBox2.Text = video_inf(0)
        TextBox3.Text = video_inf(1)
        PictureBox1.ImageLocation = video_inf(2)
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

        Button1.Enabled = True
        TextBox1.Enabled = True

        ' Blank entries are skipped and the rest are added in array order.
        For Each f As String In video_tq
            If Not String.IsNullOrWhiteSpace(f) Then
                ComboBox1.Items.Add(f)
            End If
        Next

        ComboBox1.Enabled = True
        ' Setting index 0 raises SelectedIndexChanged, which resets combo_index to 0.
        ComboBox1.SelectedIndex = 0

        Button2.Enabled = True
        Label10.Enabled = True
        Button8.Enabled = True

    End Sub

    Private Function check_typed() As Boolean

        If TextBox1.Text.Contains("www.youtube.com/watch?v=") = False Then 'checks if the specified string is a Valid Youtube url
            MsgBox("Invalid Url!", MsgBoxStyle.Exclamation, "Check url")
            Return False
        Else
            If TextBox1.Text.StartsWith("www") Then
                ' Writing TextBox1.Text raises TextChanged, which also clears any pink background.
                TextBox1.Text = "http://" + TextBox1.Text
                Return True
            ElseIf TextBox1.Text.StartsWith("http://") Or TextBox1.Text.StartsWith("https://") Then
                Return True
            Else
                MsgBox("Invalid Url", MsgBoxStyle.Exclamation, "Check url")
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Example: Rnd gives 0.7055475 and the format text contains "Mp4", so numst is "007055475" and
    ''' the result is "&lt;folder&gt;\Video_crude 007055475.mp4". Only a "." decimal separator is
    ''' replaced, the first matching format decides the extension, the match is case-sensitive, and
    ''' anything else gets "flv".
    ''' </summary>
    Private Function gen_filename(ByVal type As String) As String

        ' Seeds from the system timer so names differ between runs.
        Randomize()

        Dim ext As String = "flv"
        Dim save_to As String

        Dim ranum As Single = Rnd()
        Dim numst As String = ranum.ToString.Replace(".", "0")

        If type.Contains("Webm") Then
            ext = "webm"
        ElseIf type.Contains("Mp4") Then
            ext = "mp4"
        ElseIf type.Contains("3gp") Then
            ext = "3gp"
        End If

        ' config.txt holds the folder written by Button3_Click; if it can't be read or the folder
        ' can't be created, the Documents fallback is used, which Form1_Load creates when it can't
        ' read config.txt.
        Try
            save_to = File.ReadAllText(Application.StartupPath + "\config.txt")
            If Not Directory.Exists(save_to) Then
                Directory.CreateDirectory(save_to)
            End If
        Catch ex As Exception
            save_to = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Crude video downloads"
        End Try

        Return save_to + "\Video_crude " + numst + "." + ext

    End Function

#End Region

#Region "Video download stuff"
    Public Delegate Sub dwnchangeback()
    Public Delegate Sub changedownloadinfo(ByVal total_size As Long, ByVal perc As String, ByVal total_read As Long)

    ''' <summary>
    ''' Undoes the pink highlight that Button1_Click sets for a rejected URL.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        TextBox1.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' If writing config.txt fails the error is ignored and Label8 keeps the previous folder.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                File.WriteAllText(Application.StartupPath + "\config.txt", FolderBrowserDialog1.SelectedPath)
                Label8.Text = FolderBrowserDialog1.SelectedPath
            Catch ex As Exception

            End Try


        End If

    End Sub

    ''' <summary>
    ''' Locks every input for the download and shows a marquee until down_progress reports the first
    ''' block; the file name is built here because ComboBox1 must be read on the UI thread.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Label10.Enabled = False
        Button8.Enabled = False

        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False

        TextBox1.Enabled = False
        ComboBox1.Enabled = False

        Button5.Enabled = True
        ProgressBar1.Enabled = True

        ProgressBar1.Style = ProgressBarStyle.Marquee
        Try
            ' The taskbar calls are wrapped because TaskbarManager can throw where taskbar
            ' progress isn't supported, and the download should go ahead regardless.
            TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Indeterminate)
        Catch ex As Exception

        End Try

        Label5.Enabled = True

        saveas = gen_filename(ComboBox1.SelectedItem)

        download_thread = New Thread(AddressOf dwn_start)

        download_thread.Start()

    End Sub

    ''' <summary>
    ''' Leaves through one of four paths (no response, file can't be opened, read error, normal
    ''' end), and each one resets the form with dwn_com through Invoke.
    ''' </summary>
    Private Sub dwn_start()

        Dim read As Long
        Dim bytebuff(4096 - 1) As Byte
        Dim filesize As Long = 0
        Dim totalread As Long = 0

        Dim perflt As Double
        Dim perint As Integer = 0

        Dim dwn_comp As New dwnchangeback(AddressOf dwn_com)

        Try
            dwnrequest = WebRequest.Create(video_urls(combo_index))
            dwnresponse = dwnrequest.GetResponse

            ' ContentLength is -1 when the server sends no length, and then only a zero-length
            ' read ends the loop.
            filesize = dwnresponse.ContentLength
        Catch ex As Exception
            MsgBox("The download could not be started. Try again later", MsgBoxStyle.Exclamation, "Download error")
            Me.Invoke(dwn_comp)
            Exit Sub
        End Try

        Dim down_update As New changedownloadinfo(AddressOf down_progress)

        Try
            ' Append mode adds to any existing file with the same name instead of truncating it.
            streamwr = New FileStream(saveas, FileMode.Append)
        Catch ex As Exception
            dwnresponse.Close()
            MsgBox("The video can't be saved to " + saveas, MsgBoxStyle.Exclamation, "Download error")
            Me.Invoke(dwn_comp)
            Exit Sub
        End Try

        Do

            Try
                ' Each Read blocks until data arrives or the response is closed by Button5_Click.
                read = dwnresponse.GetResponseStream.Read(bytebuff, 0, bytebuff.Length)
                If read = 0 Or totalread = filesize Then
                    Exit Do
                End If

                streamwr.Write(bytebuff, 0, CInt(read))

                totalread += read

                ' e.g. 2,097,152 of 8,388,608 bytes gives 25; without a declared size (-1) it stays 0.
                perflt = (totalread / filesize) * 100

                ' With no positive size perint keeps its previous value.
                If filesize > 0 Then perint = CInt(perflt)

            Catch ex As Exception

                ' After cleanup the thread aborts itself, so the Exit Sub below is not reached.
                MsgBox("The download was interrupted. Try againg later", MsgBoxStyle.Exclamation, "Download error")
                streamwr.Close()
                File.Delete(saveas)
                Me.Invoke(dwn_comp)
                Thread.CurrentThread.Abort()

                Exit Sub
            End Try


            ' Values above 100 are shown as "100"; e.g. 8,500,000 bytes of a declared 8,388,608
            ' gives 101, which displays as 100.
            If perint < 101 Then
                ' Invoke blocks this thread for each 4 KB block until the UI has been updated.
                Me.Invoke(down_update, filesize, perint.ToString, totalread)
            Else
                Me.Invoke(down_update, filesize, "100", totalread)
            End If

        Loop

        Try
            dwnresponse.Close()
            streamwr.Close()
        Catch ex As Exception

        End Try

        MsgBox("download completed successfully!", MsgBoxStyle.Information)

        Me.Invoke(dwn_comp)
    End Sub

    ''' <summary>
    ''' Converts byte counts to MB using 1,048,576 bytes per MB; e.g. 3,145,728 read of 10,485,760
    ''' with per "30" shows "30% (3.0 MB) of 10.0 MB". The first call switches the bar from marquee
    ''' to continuous.
    ''' </summary>
    Private Sub down_progress(ByVal tot As Long, ByVal per As String, ByVal read As Long)

        Dim dreadsize As Double = read / 1048576.0
        Dim dtotsize As Double = tot / 1048576.0

        ProgressBar1.Style = ProgressBarStyle.Continuous
        ProgressBar1.Value = CInt(per)

        Try
            TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
            TaskbarManager.Instance.SetProgressValue(CInt(per), 100)
        Catch ex As Exception

        End Try

        Me.Text = "Crude video downloader-" + per + "% complete"
        ' Both sizes are shown with one decimal; e.g. 12.345 gives "12.3".
        Label5.Text = per + "% (" + dreadsize.ToString("F1") + " MB) of " + dtotsize.ToString("F1") + " MB"

    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Kept in a field for dwn_start, which runs off the UI thread.
        combo_index = ComboBox1.SelectedIndex 'gets the selected format index
    End Sub

    ''' <summary>
    ''' All cancel steps share one Try, so the first that throws skips the rest, including deleting
    ''' the partial file.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        If MsgBox("You are about to cancel the current download operation.Cancel download?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Try
                dwnrequest.Abort()
                dwnresponse.Close()
                streamwr.Close()

                download_thread.Abort()

                File.Delete(saveas)

            Catch ex As Exception

            End Try

            ' The marquee style means no block was reported yet, so this message only appears when
            ' cancelling before the first progress update.
            If ProgressBar1.Style = ProgressBarStyle.Marquee Then
                MsgBox("Download was aborted!", MsgBoxStyle.Exclamation)
            End If

            Dim dwn_comp As New dwnchangeback(AddressOf dwn_com)

            ' Called on the UI thread here, so Invoke runs dwn_com directly.
            Me.Invoke(dwn_comp)
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Removes the page copy written by load_page; a missing file or a deletion error is ignored.
    ''' </summary>
    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            File.Delete(Application.StartupPath & "\temp.txt")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the format and download controls off until a fetch succeeds, then shows the output
    ''' folder from config.txt.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ComboBox1.Enabled = False
        Button2.Enabled = False

        Button5.Enabled = False
        ProgressBar1.Enabled = False

        Label5.Enabled = False

        Label10.Enabled = False
        Button8.Enabled = False

        Button6.Enabled = False

        Try
            Label8.Text = File.ReadAllText(Application.StartupPath + "\config.txt")
        Catch ex As Exception
            ' Without config.txt the Documents folder "Crude video downloads" is created if needed
            ' and shown.
            If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Crude video downloads") Then
                Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Crude video downloads")
                Label8.Text = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Crude video downloads"
            Else
                Label8.Text = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\Crude video downloads"
            End If

        End Try
        'Tooltips
        ToolTip1.SetToolTip(Me.Button1, "Fetch video information")
        ToolTip1.SetToolTip(Me.Button2, "Download video")
        ToolTip1.SetToolTip(Me.Button3, "Change output folder")
        ToolTip1.SetToolTip(Me.Button4, "About & check for updates")
        ToolTip1.SetToolTip(Me.Button5, "Cancel download")
        ToolTip1.SetToolTip(Me.Button6, "Cancel fetching")
        ToolTip1.SetToolTip(Me.Button7, "Save image")
        ToolTip1.SetToolTip(Me.Button8, "Copy link address")
        ToolTip1.SetToolTip(Me.Label10, "Click to open the direct video link in your default browser")
        ToolTip1.SetToolTip(Me.Label8, "Click to open the output folder")

    End Sub

    Public Delegate Sub changeinfo()
    Public Delegate Sub changeBack()

    ''' <summary>
    ''' Restores the state after a failed or cancelled fetch; Button3 and the format list contents
    ''' are left as they are.
    ''' </summary>
    Private Sub initial_control()

        PictureBox1.Image = My.Resources.Alert

        ComboBox1.Enabled = False
        Button2.Enabled = False

        Button5.Enabled = False
        ProgressBar1.Enabled = False

        Label5.Enabled = False
        TextBox1.Enabled = True
        Button1.Enabled = True


        Label10.Enabled = False
        Button8.Enabled = False
        Button6.Enabled = False
    End Sub

    ''' <summary>
    ''' Restores the state after any download ending; ComboBox1 and Button2 come back because the
    ''' fetched video info is still loaded.
    ''' </summary>
    Private Sub dwn_com()
        Me.Text = "Crude video downloader"
        ComboBox1.Enabled = True
        Button2.Enabled = True

        Button5.Enabled = False
        Button1.Enabled = True

        ProgressBar1.Enabled = False
        ProgressBar1.Style = ProgressBarStyle.Continuous
        ProgressBar1.Value = 0
        Try
            TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.NoProgress)
        Catch ex As Exception

        End Try

        Label5.Text = "0%"
        Label5.Enabled = False

        Button3.Enabled = True
        TextBox1.Enabled = True

        Label10.Enabled = True
        Button8.Enabled = True

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        AboutBox1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Steps run in order inside one Try; if one throws (for example while a field is still
    ''' Nothing) the rest are skipped, and only the picture reset after the Try runs in every case.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Try

            pagehttreq.Abort()
            pagehttres.Close()
            wr.Close()

            info_thread.Abort()

            File.Delete(Application.StartupPath & "\temp.txt")

            Dim reset_upd As New changeBack(AddressOf initial_control)

            Me.Invoke(reset_upd)
            ComboBox1.Items.Clear()
            TextBox2.Clear()
            TextBox3.Clear()
        Catch ex As Exception

        End Try

        PictureBox1.Image = My.Resources.Alert
        PictureBox1.SizeMode = PictureBoxSizeMode.CenterImage

    End Sub

    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        ' Button7 (save image) only appears once video info is loaded or a download runs;
        ' Form1_MouseMove hides it again.
        If Button2.Enabled = True Or Button5.Enabled = True Then 'checks if saving is available
            Button7.Visible = True
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Always saved as BMP, whatever extension the dialog gives.
            PictureBox1.Image.Save(SaveFileDialog1.FileName, Imaging.ImageFormat.Bmp)
        End If
    End Sub

    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles Label10.Click
        If MsgBox("You are about to download " & ComboBox1.SelectedItem & " video using your browser. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' SelectedIndex picks the URL that matches the visible format, as combo_index does for
            ' dwn_start.
            Process.Start(video_urls(ComboBox1.SelectedIndex))
        End If

    End Sub


    Private Sub Form1_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Button7.Visible = False
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Try
            Clipboard.SetText(video_urls(ComboBox1.SelectedIndex), TextDataFormat.Text)
            MsgBox("Video download link was copied to clipboard!", MsgBoxStyle.Information)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click
        Try
            ' Starting a folder path opens it in the shell; errors are ignored.
            Process.Start(Label8.Text)
        Catch ex As Exception

        End Try

    End Sub
End Class
