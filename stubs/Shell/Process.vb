' Stands in for the shell execute of Process.Start, which opens an address in the web browser and a
' folder in the file manager. Debian's Mono 6.8 finds xdg-open for an address or a folder and then
' fails without running it ("Cannot find the specified file"). Form1 and AboutBox1 are in this
' namespace, so their Process.Start binds to this class, which runs xdg-open itself.

Public Class Process

    Public Shared Function Start(ByVal fileName As String) As System.Diagnostics.Process
        ' A folder comes with the program's backslashes; MONO_IOMAP turns them into slashes only
        ' for the program's own file access.
        If Not fileName.Contains("://") Then fileName = fileName.Replace("\", "/")
        Dim info As New System.Diagnostics.ProcessStartInfo("xdg-open", """" & fileName & """")
        info.UseShellExecute = False
        Return System.Diagnostics.Process.Start(info)
    End Function

End Class
