' Every control edit on this property page flows into one dirty-tracking step. Each change handler
' calls SetDirty, which marks the page modified and tells the host when m_initializing is not set.
' SetDirty then refreshes the error display in every case. The automatic-mode checkbox also shows
' a help message first, but only for changes made outside initialization.
Partial Public Class UC1
	Inherits System.Windows.Forms.UserControl
	
	Private Sub SetDirty()
		On Error GoTo ErrorHandler
		
		' While controls are being filled in during initialization, changes must neither mark the
		' page dirty nor notify the host.
		If Not m_initializing Then
			m_isDirty = True
			
			If Not (m_host Is Nothing) Then
				m_host.OnStatusChange()
			End If
		End If

        ' This runs even during initialization, so the error display follows whatever values were
        ' just loaded.
        RefreshErrorState()

		Exit Sub
' Errors end up in a message box rather than escaping the event handler.
ErrorHandler: 
		MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "IMS.SetDirty")
	End Sub
	
	
	Private Sub lstFolderName_Change() Handles lstFolderName.TextChanged
		SetDirty()
	End Sub
    
	Private Sub chkSaveAllAsOneWanted_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveAllAsOneWanted.CheckedChanged
		SetDirty()
	End Sub
	
	Private Sub chkSaveEmailWanted_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveEmailWanted.CheckedChanged
		SetDirty()
	End Sub
	
	
	Private Sub chkSaveAttachmentsWanted_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveAttachmentsWanted.CheckedChanged
		SetDirty()
	End Sub
    Private Sub chkIncludeEmailWithAttachments_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeEmailWithAttachments.CheckedChanged
        SetDirty()
    End Sub
    Private Sub cboIncludeEmailPosition_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboIncludeEmailPosition.TextChanged
        SetDirty()
    End Sub

    
    Private Sub chkAutomatic_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutomatic.CheckStateChanged
        ' The help message appears only on user toggles, not when values are loaded into the
        ' control.
        If Not m_initializing Then
            MsgBox(ElnetoShared.CYSUtil.YSUtil_GetHelpForControl(m_langStrings, "182"), MsgBoxStyle.OkOnly, "Imaging Made Simple")
        End If

        SetDirty()
    End Sub
    Private Sub chkAutomaticRename_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutomaticRename.CheckStateChanged
        SetDirty()
    End Sub
    Private Sub chkEnableHotkey_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEnableHotkey.CheckStateChanged
        SetDirty()
    End Sub
    
End Class
