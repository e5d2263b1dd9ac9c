' Stands in for the Windows taskbar (the taskbar part of the Windows API Code Pack), which this
' machine lacks: only the members Form1 calls. With no taskbar button to show progress on, the
' Set methods do nothing.

Public Enum TaskbarProgressBarState
    NoProgress
    Indeterminate
    Normal
End Enum

Public Class TaskbarManager

    Public Shared ReadOnly Property Instance As New TaskbarManager

    Public Sub SetProgressState(ByVal state As TaskbarProgressBarState)
    End Sub

    Public Sub SetProgressValue(ByVal currentValue As Integer, ByVal maximumValue As Integer)
    End Sub

End Class
