#Region "Imports"
Imports IMS.IMSShared.GlobalShared
Imports ElnetoShared.CYSUtil
#End Region

''' <summary>
''' Progress form whose caption and label text come from localized strings; callers close it through
''' Done.
''' </summary>
Friend Class frmProgress

    ''' <summary>
    ''' Filled during Load, then read by SetControlsWithLocalStrings.
    ''' </summary>
    Private m_langStrings As Collection

#Region "Public Interface"
    Public Sub Done()
        Me.Close()
    End Sub
#End Region

#Region "Private Subroutines"
    Private Sub frmProgress_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrorHandler

        ' The strings must load before SetControlsWithLocalStrings reads them.
        YSUtil_LoadLanguageStrings(m_langStrings, m_section)

        SetControlsWithLocalStrings()

        Exit Sub

ErrorHandler:
        ' Any load failure only shows a message box, so the form still opens.
        YSUtil_MsgBox("Error occurred loading form.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.frmProgress.Load")

    End Sub

    Private Sub SetControlsWithLocalStrings()
        Me.Text = YSUtil_GetHelpForControl(m_langStrings, 230)
        Me.lblProcessing.Text = YSUtil_GetHelpForControl(m_langStrings, 231)
    End Sub
#End Region
End Class
