Namespace ElnetoShared
    ' Appends lines to Elneto.log in the application data folder.
    Public Class CLog
        ''' <summary>
        ''' Each call appends one tab-separated line of timestamp, section, module and message; the
        ''' message box, if wanted, comes after the write.
        ''' </summary>
        Public Sub SaveMessage(ByVal section As String, ByVal moduleName As String, ByVal message As String, ByVal showIt As Boolean)
            File.AppendAllText(YSUtil_GetAppDataFolder(False) & "Elneto.log",
                Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & section & vbTab & moduleName & vbTab & message & Environment.NewLine)
            If showIt Then MsgBox(message, MsgBoxStyle.OkOnly, section)
        End Sub
    End Class
End Namespace
