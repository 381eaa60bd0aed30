Namespace ElnetoShared
    Public Class CProcessList
        ''' <summary>
        ''' name is the process name without ".exe"; True when at least one such process exists.
        ''' </summary>
        Public Function IsProcessRunning(ByVal name As String) As Boolean
            Return Diagnostics.Process.GetProcessesByName(name).Length > 0
        End Function
    End Class
End Namespace
