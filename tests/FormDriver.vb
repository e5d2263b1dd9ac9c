Imports System.Net
Imports System.Reflection
Imports Crude_video_downloader

''' <summary>Drives the program's forms from a test as a user would.</summary>
Friend Module FormDriver

    ''' <summary>Handles the forms' messages until the condition holds, for at most 20 seconds unless told.</summary>
    Friend Function Pump(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 20) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>Shows the form, types the address and presses the fetch button.</summary>
    Friend Sub StartFetch(ByVal form As Form1, ByVal address As String)
        form.Show()
        form.TextBox1.Text = address
        form.Button1.PerformClick()
    End Sub

    Friend Sub Fetch(ByVal form As Form1, ByVal address As String)
        StartFetch(form, address)
        Assert.True(Pump(Function() form.ComboBox1.Enabled))
    End Sub

    ''' <summary>Clicks a control that, like a label, has no PerformClick.</summary>
    Friend Sub Click(ByVal control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Points BROWSER, to which xdg-open hands addresses and folders here, at a recorder that writes
    ''' the one it is asked to open into a new file, and returns that file's path.
    ''' </summary>
    Friend Function RecordingBrowser() As String
        Dim record As String = Path.Combine(StandInSite(), "opened-" & Guid.NewGuid().ToString("N"))
        File.WriteAllText(record & ".sh", "printf '%s' ""$1"" > " & record & ".part && mv " & record & ".part " & record & vbLf)
        Environment.SetEnvironmentVariable("BROWSER", "sh " & record & ".sh")
        Return record
    End Function

    ''' <summary>What the recording browser was asked to open within the given seconds, or Nothing.</summary>
    Friend Function Opened(ByVal record As String, Optional ByVal seconds As Double = 20) As String
        Return If(Pump(Function() File.Exists(record), seconds), File.ReadAllText(record), Nothing)
    End Function

    Private siteFolder As String

    ''' <summary>
    ''' The folder that the stand-in site (stubs/VideoSite) serves to every request of this process,
    ''' started on first use with one video, "clip", in two formats with a thumbnail.
    ''' </summary>
    Friend Function StandInSite() As String
        If siteFolder Is Nothing Then
            Dim folder As String = Path.Combine(Path.GetTempPath(), "crude-site-" & Guid.NewGuid().ToString("N"))
            AddVideo(folder, "clip", "Test clip", "Served to the tests.")
            File.WriteAllBytes(Path.Combine(folder, "clip", "medium.mp4"), Enumerable.Range(0, 400000).Select(Function(i) CByte(i Mod 251)).ToArray())
            File.WriteAllBytes(Path.Combine(folder, "clip", "small.3gp"), Enumerable.Range(0, 30000).Select(Function(i) CByte(i Mod 7)).ToArray())
            Using thumbnail As New Drawing.Bitmap(32, 18)
                thumbnail.Save(Path.Combine(folder, "clip", "thumbnail.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            Dim port As Integer = New VideoSite.VideoSite(0, folder).Start()
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port, True)
            siteFolder = folder
        End If
        Return siteFolder
    End Function

    ''' <summary>
    ''' Adds a video with no streams yet to a site folder, its info.txt holding title and description,
    ''' and returns the video's folder.
    ''' </summary>
    Friend Function AddVideo(ByVal site As String, ByVal id As String, ByVal title As String, ByVal description As String) As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(site, id)).FullName
        File.WriteAllLines(Path.Combine(folder, "info.txt"), {title, description})
        Return folder
    End Function

End Module

''' <summary>Answers every message box shown while it lives with one answer, and keeps their texts.</summary>
Friend Class MessageBoxAnswerer
    Implements IDisposable

    Private Shared ReadOnly BoxType As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
    Private Shared ReadOnly BoxText As FieldInfo = BoxType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)

    Public ReadOnly Texts As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly watcher As Threading.Timer

    Public Sub New(ByVal answer As DialogResult)
        watcher = New Threading.Timer(Sub() AnswerOpenBoxes(answer), Nothing, 100, 100)
    End Sub

    Private Sub AnswerOpenBoxes(ByVal result As DialogResult)
        SyncLock answered
            Try
                For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If box.GetType() Is BoxType AndAlso box.Visible AndAlso answered.Add(box) Then
                        Texts.Enqueue(CStr(BoxText.GetValue(box)))
                        box.BeginInvoke(Sub() box.DialogResult = result)
                    End If
                Next
            Catch ex As InvalidOperationException
                ' The list of open forms changed while it was read; the next tick reads it again.
            End Try
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        watcher.Dispose()
    End Sub

End Class

''' <summary>
''' Answers one of the program's file or folder dialogs once it shows, through its own controls: the
''' answer gets each of them by the name of the dialog's field that holds it.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Private ReadOnly watcher As Threading.Timer
    Private answered As Boolean

    Public Sub New(ByVal dialog As CommonDialog, ByVal answer As Action(Of Func(Of String, Object)))
        Dim control As Func(Of String, Object) =
            Function(name)
                Dim type As Type = dialog.GetType()
                Do While type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic) Is Nothing
                    type = type.BaseType
                Loop
                Return type.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog)
            End Function
        Dim window As Form = control("form")
        watcher = New Threading.Timer(Sub()
                                          If window.Visible AndAlso Not answered Then
                                              answered = True
                                              window.BeginInvoke(Sub() answer(control))
                                          End If
                                      End Sub, Nothing, 100, 100)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        watcher.Dispose()
    End Sub

End Class
