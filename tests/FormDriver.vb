Imports System.Net
Imports System.Reflection

''' <summary>Drives the program's forms from a test as a user would.</summary>
Friend Module FormDriver

    ''' <summary>Handles the forms' messages until the condition holds, for at most 20 seconds.</summary>
    Friend Function Pump(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(20)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    Private siteFolder As String

    ''' <summary>
    ''' The folder that the stand-in site (stubs/VideoSite) serves to every request of this process,
    ''' started on first use with one video, "clip", in two formats.
    ''' </summary>
    Friend Function StandInSite() As String
        If siteFolder Is Nothing Then
            Dim folder As String = Path.Combine(Path.GetTempPath(), "crude-site-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Path.Combine(folder, "clip"))
            File.WriteAllLines(Path.Combine(folder, "clip", "info.txt"), {"Test clip", "Served to the tests."})
            File.WriteAllBytes(Path.Combine(folder, "clip", "medium.mp4"), Enumerable.Range(0, 400000).Select(Function(i) CByte(i Mod 251)).ToArray())
            File.WriteAllBytes(Path.Combine(folder, "clip", "small.3gp"), Enumerable.Range(0, 30000).Select(Function(i) CByte(i Mod 7)).ToArray())
            Dim port As Integer = New VideoSite.VideoSite(0, folder).Start()
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port, True)
            siteFolder = folder
        End If
        Return siteFolder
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
