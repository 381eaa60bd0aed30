' Acts as the host-facing settings page for the IMS module: it reacts to edits on its controls,
' keeps the message-filter options consistent with each other, and lets the user pick Outlook
' folders and file system paths. Nearly every change handler ends by calling SetDirty, and the
' Dirty property reports m_isDirty so the host can tell whether the page holds unsaved edits. The
' host is expected to call SetHost before the folder buttons are used, because those handlers read
' m_host.OutlookApplication. Both SetHost and the Load handler raise m_initializing while they
' fill controls. This stops the cross-control rules in the filter handlers from firing on loaded
' values, and both reset m_isDirty to False afterwards. Picked synchronization folders are written
' immediately with SaveSetting under the application title and the "IMS" section, not deferred
' until the page is saved.
Imports Microsoft.Office.Interop
Imports IMS.IMSShared.GlobalShared
Imports ElnetoInterfaceEngine
Imports ElnetoShared
Imports ElnetoShared.CYSUtil


Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements ElnetoInterfaceEngine.IModulePropAPI

#Region " Event procs "

    ''' <summary>
    ''' Like most handlers in this region, this one only records that a setting changed by calling
    ''' SetDirty.
    ''' </summary>
    Private Sub chkPrintWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintWanted.CheckedChanged
        SetDirty()
    End Sub

    Private Sub chkImitate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkImitate.CheckStateChanged
        SetDirty()
    End Sub

    Private Sub chkIncludeMailboxName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeMailboxName.CheckedChanged
        SetDirty()
    End Sub

    Private Sub chkPageNumbersWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPageNumbersWanted.CheckedChanged
        SetDirty()
    End Sub
    Private Sub chkPromptToSave_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkPromptToSave.CheckStateChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Shows the rename options dialog modally with the current language strings; nothing is read
    ''' back from it, and this handler does not call SetDirty.
    ''' </summary>
    Private Sub cmdRenameOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRenameOptions.Click
        Dim xform As New frmRenameOptions

        xform.LangStrings = m_langStrings
        xform.ShowDialog()
    End Sub

    ''' <summary>
    ''' eventSender is typed Object, so .Checked is resolved late-bound at run time. Selecting "save
    ''' all" clears the three criterion checkboxes. Leaving it re-checks each criterion whose text
    ''' box is non-empty; for example, subject "invoice" with empty body and from boxes re-checks
    ''' only chkSaveBySubject. These CheckState changes in turn fire the chkSaveBy handlers below.
    ''' </summary>
    Private Sub optFilteringRuleSaveAll_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFilteringRuleSaveAll.CheckedChanged
        If eventSender.Checked Then
            chkSaveBySubject.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkSaveByBody.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkSaveByFrom.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            If Not txtSaveBySubject.Text = "" Then
                chkSaveBySubject.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            If Not txtSaveByBody.Text = "" Then
                chkSaveByBody.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            If Not txtSaveByFrom.Text = "" Then
                chkSaveByFrom.CheckState = System.Windows.Forms.CheckState.Checked
            End If
        End If
        SetDirty()
    End Sub

    Private Sub optPostProcessMarkAsRead_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPostProcessMarkAsRead.CheckedChanged
        SetDirty()
    End Sub
    Private Sub optPostProcessMarkAsUnread_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPostProcessMarkAsUnread.CheckedChanged
        SetDirty()
    End Sub
    Private Sub optPostProcessDelete_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optPostProcessDelete.CheckedChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Typing a non-empty subject filter checks its box and switches to "save only". Clearing the
    ''' text does not uncheck the box. The m_initializing guard keeps values set during load from
    ''' overriding the stored option choices.
    ''' </summary>
    Private Sub txtSaveBySubject_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSaveBySubject.TextChanged
        If Not m_initializing Then
            If Not txtSaveBySubject.Text = "" Then
                chkSaveBySubject.CheckState = System.Windows.Forms.CheckState.Checked
                optFilteringRuleSaveOnly.Checked = True
            End If
        End If
        SetDirty()
    End Sub

    ''' <summary>
    ''' Follows the same rule as the subject filter, applied to the body criterion.
    ''' </summary>
    Private Sub txtSaveByBody_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSaveByBody.TextChanged
        If Not m_initializing Then
            If Not txtSaveByBody.Text = "" Then
                chkSaveByBody.CheckState = System.Windows.Forms.CheckState.Checked
                optFilteringRuleSaveOnly.Checked = True
            End If
        End If
        SetDirty()
    End Sub

    ''' <summary>
    ''' Follows the same rule as the subject filter, applied to the sender criterion.
    ''' </summary>
    Private Sub txtSaveByFrom_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSaveByFrom.TextChanged
        If Not m_initializing Then
            If Not txtSaveByFrom.Text = "" Then
                chkSaveByFrom.CheckState = System.Windows.Forms.CheckState.Checked
                optFilteringRuleSaveOnly.Checked = True
            End If
        End If
        SetDirty()
    End Sub

    ''' <summary>
    ''' Checking a criterion forces "save only" and moves focus to its text box so the user can type
    ''' the value; unchecking only marks the page dirty. And is not short-circuiting, so both
    ''' operands are always evaluated.
    ''' </summary>
    Private Sub chkSaveBySubject_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSaveBySubject.CheckStateChanged
        If Not m_initializing And chkSaveBySubject.CheckState = CheckState.Checked Then
            optFilteringRuleSaveOnly.Checked = True
            txtSaveBySubject.Focus()
        End If
        SetDirty()
    End Sub
    ''' <summary>
    ''' Applies the same rule as the subject checkbox to the body criterion.
    ''' </summary>
    Private Sub chkSaveByBody_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSaveByBody.CheckStateChanged
        If Not m_initializing And chkSaveByBody.CheckState = CheckState.Checked Then
            optFilteringRuleSaveOnly.Checked = True
            txtSaveByBody.Focus()
        End If
        SetDirty()
    End Sub

    ''' <summary>
    ''' Applies the same rule to the sender criterion, but here focus moves before the option is
    ''' switched.
    ''' </summary>
    Private Sub chkSaveByFrom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSaveByFrom.CheckStateChanged
        If Not m_initializing And chkSaveByFrom.CheckState = CheckState.Checked Then
            txtSaveByFrom.Focus()
            optFilteringRuleSaveOnly.Checked = True
        End If
        SetDirty()
    End Sub

    Private Sub txtSaveFolder_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSaveFolder.TextChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Opens the folder picker in single-selection mode (False) and then rebuilds the folder list
    ''' and the stored folder settings from the selection. Any runtime error jumps to ErrorHandler.
    ''' If that happens after ClearItems, the list and settings may be only partly rewritten.
    ''' </summary>
    Private Sub cmdSingleFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSingleFolder.Click
        On Error GoTo ErrorHandler
        Dim bDialogResult As Boolean
        Dim pIndex As Integer
        Dim pFolder As Outlook.MAPIFolder
        Dim pNamespace As Outlook.NameSpace
        Dim pOutlookApp As Outlook.Application
        Dim sPickFolderMsg As String
        Dim sName As String
        Dim sEntry As String
        Dim sStore As String

        pOutlookApp = m_host.OutlookApplication
        With New ElnetoShared.CExtendedMAPIProperties

            ' Entry 191 of m_langStrings supplies the picker's prompt text.
            sPickFolderMsg = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 191)
            ' The loop below reads the selection back from m_synchronizeFolderList, which is
            ' handed to the picker here.
            bDialogResult = .PickOutlookFolders(pOutlookApp, False, m_synchronizeFolderList, sPickFolderMsg)
        End With

        If bDialogResult = True Then

            lstFolderName.ClearItems()
            ' FolderCount is the full selection count, written before any folder is filtered out.
            ' If folder 2 of 3 is Drafts, FolderCount is 3 but keys are written only for indexes 1
            ' and 3, so the index range can contain gaps.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderCount", CStr(m_synchronizeFolderList.Count))

            ' EntryIDs of the default Outbox, Drafts and Deleted Items are collected so those
            ' folders can be excluded. Only the default store's folders are matched this way.
            pNamespace = pOutlookApp.GetNamespace("MAPI")
            Dim sOutbox As String
            pFolder = pNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderOutbox)
            sOutbox = pFolder.EntryID
            pFolder = Nothing

            Dim sDrafts As String
            pFolder = pNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDrafts)
            sDrafts = pFolder.EntryID
            pFolder = Nothing

            Dim sDeletedItems As String
            pFolder = pNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems)
            sDeletedItems = pFolder.EntryID
            pFolder = Nothing

            pNamespace = Nothing


            ' The collection is read 1-based from Item(1) to Count, and pIndex doubles as the key
            ' suffix, as in "FolderName1" or "FolderEntryId1".
            For pIndex = 1 To m_synchronizeFolderList.Count
                sEntry = CStr(m_synchronizeFolderList.Item(pIndex).EntryID)

                If (sEntry <> sOutbox) And (sEntry <> sDrafts) And (sEntry <> sDeletedItems) Then

                    sName = CStr(m_synchronizeFolderList.Item(pIndex).Name)

                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderName" & CStr(pIndex), sName)
                    ' Entry and store IDs are saved next to the display name so the folder can be
                    ' located again without relying on its name.
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderEntryId" & CStr(pIndex), sEntry)
                    sStore = CStr(m_synchronizeFolderList.Item(pIndex).StoreID)
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderStoreId" & CStr(pIndex), sStore)

                    lstFolderName.AddItem(sName)


                    WriteToLog("ChooseFolder", "Storing folder: " & sName)

                End If

            Next
            ' m_needToWarn is raised after any confirmed pick, even one in which every chosen
            ' folder was excluded.
            m_needToWarn = True

            SetDirty()
        End If 'result test
        Exit Sub

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.ChooseSingleFolder")
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Works the same way as the single-folder handler but allows multiple selection (True) and
    ''' uses prompt entry 192. There is no On Error handler here, so a COM failure raises an
    ''' exception out of this click handler instead of showing a message box.
    ''' </summary>
    Private Sub cmdMultiFolders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMultiFolders.Click
        Dim bDialogResult As Boolean
        Dim pIndex As Integer
        Dim pFolder As Outlook.MAPIFolder
        Dim pNamespace As Outlook.NameSpace
        Dim pOutlookApp As Outlook.Application
        Dim sPickFolderMsg As String
        Dim sName As String
        Dim sEntry As String
        Dim sStore As String

        pOutlookApp = m_host.OutlookApplication
        With New ElnetoShared.CExtendedMAPIProperties

            sPickFolderMsg = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 192)
            bDialogResult = .PickOutlookFolders(pOutlookApp, True, m_synchronizeFolderList, sPickFolderMsg)
        End With

        If bDialogResult = True Then

            lstFolderName.ClearItems()
            ' FolderCount again counts excluded folders as well, so the saved indexes can have
            ' gaps.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderCount", CStr(m_synchronizeFolderList.Count))

            pNamespace = pOutlookApp.GetNamespace("MAPI")
            Dim sOutbox As String
            pFolder = pNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderOutbox)
            sOutbox = pFolder.EntryID
            pFolder = Nothing

            Dim sDrafts As String
            pFolder = pNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDrafts)
            sDrafts = pFolder.EntryID
            pFolder = Nothing

            Dim sDeletedItems As String
            pFolder = pNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems)
            sDeletedItems = pFolder.EntryID
            pFolder = Nothing

            pNamespace = Nothing

            ' Each selected folder that is not Outbox, Drafts or Deleted Items gets its name,
            ' entry ID and store ID saved under its own 1-based index.
            For pIndex = 1 To m_synchronizeFolderList.Count
                sEntry = CStr(m_synchronizeFolderList.Item(pIndex).EntryID)

                If (sEntry <> sOutbox) And (sEntry <> sDrafts) And (sEntry <> sDeletedItems) Then

                    sName = CStr(m_synchronizeFolderList.Item(pIndex).Name)

                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderName" & CStr(pIndex), sName)
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderEntryId" & CStr(pIndex), sEntry)
                    sStore = CStr(m_synchronizeFolderList.Item(pIndex).StoreID)
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "FolderStoreId" & CStr(pIndex), sStore)

                    lstFolderName.AddItem(sName)


                    WriteToLog("ChooseFolder", "Storing folder: " & sName)
                End If

            Next
            m_needToWarn = True

            SetDirty()
        End If 'result test
    End Sub
    ''' <summary>
    ''' Lets the user choose the output folder. The dialog starts from the last folder chosen,
    ''' stored as SaveMRUFolder, or from YSUtil_GetAppDataFolder(False) the first time.
    ''' </summary>
    Private Sub cmdSaveFolder_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveFolder.Click
        On Error GoTo ErrorHandler
        Dim pHwnd As Integer
        Dim pHelpString As String
        Dim bAddOk As Boolean
        Dim sTarget As String
        Dim sSaveFolderMRU As String

        sSaveFolderMRU = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "SaveMRUFolder", YSUtil_GetAppDataFolder(False))

        WriteToLog("cmdSaveFolder", "SaveMRUFolder: " & sSaveFolderMRU)

        pHwnd = GetActiveWindow()
        pHelpString = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 193)
        bAddOk = True
        sTarget = CYSUtil.YSUtil_ChooseFolder_Display(pHwnd, pHelpString, bAddOk, sSaveFolderMRU)

        ' An empty result leaves both the text box and the stored folder unchanged. Setting
        ' txtSaveFolder.Text fires its TextChanged handler, which marks the page dirty.
        If sTarget <> "" Then

            txtSaveFolder.Text = sTarget
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "SaveMRUFolder", sTarget)
        End If

        Exit Sub
ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.cmdSaveFolder_Click")
    End Sub
    Private Sub cboCompressionLevel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCompressionLevel.TextChanged
        SetDirty()
    End Sub
    Private Sub cboPDFVersion_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPDFVersion.TextChanged
        SetDirty()
    End Sub
    Private Sub chkRawAttachmentsAlwaysWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRawAttachmentsAlwaysWanted.CheckedChanged
        SetDirty()
    End Sub
    Private Sub optPaperSizeLetter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPaperSizeLetter.CheckedChanged
        SetDirty()
    End Sub

    Private Sub optPaperSizeA4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPaperSizeA4.CheckedChanged
        SetDirty()
    End Sub
    Private Sub chkRemoveEmailHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemoveEmailHeader.CheckedChanged
        SetDirty()
    End Sub

    Private Sub chkAccountNameWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAccountNameWanted.CheckedChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' SetDirty runs before the enable update. Any state other than Unchecked, including
    ''' Indeterminate, enables the execute-program controls.
    ''' </summary>
    Private Sub chkExecute_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkExecute.CheckStateChanged

        SetDirty()
        If chkExecute.CheckState <> CheckState.Unchecked Then
            grpExecuteProgramOptions.Enabled = True
            txtExecuteCommandLine.Enabled = True
            cmdExecuteBrowseForProgram.Enabled = True
        Else
            grpExecuteProgramOptions.Enabled = False
            txtExecuteCommandLine.Enabled = False
            cmdExecuteBrowseForProgram.Enabled = False
        End If

    End Sub
    Private Sub txtExecuteCommandLine_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtExecuteCommandLine.TextChanged
        SetDirty()
    End Sub
    ''' <summary>
    ''' Lets the user browse for the program to run, starting in the application's own folder. The
    ''' title comes from language entry 194 and the filter from entry 195, and the file must exist.
    ''' </summary>
    Private Sub cmdExecuteBrowseForProgram_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExecuteBrowseForProgram.Click
        Dim pCommandLine As String
        Dim sResult As System.Windows.Forms.DialogResult

        pCommandLine = ""
        With OpenFileDialog1
            .Multiselect = False
            .InitialDirectory = My.Application.Info.DirectoryPath
            .FileName = ""
            .DefaultExt = ""
            .Title = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 194)
            .Filter = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 195)
            .CheckFileExists = True

            sResult = .ShowDialog()
            If sResult = Windows.Forms.DialogResult.OK Then
                pCommandLine = .FileName
            End If
        End With
        If pCommandLine <> "" Then
            ' The chosen path gets " %1" appended, so C:\Tools\conv.exe becomes "C:\Tools\conv.exe
            ' %1". Setting the text already fires txtExecuteCommandLine_TextChanged, so SetDirty
            ' runs twice on this path.
            txtExecuteCommandLine.Text = pCommandLine & " %1"
            SetDirty()
        End If
    End Sub
    Private Sub cboDOSCommands_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDOSCommands.TextChanged
        SetDirty()
    End Sub
    Private Sub txtDOSDestinationPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDOSDestinationPath.TextChanged
        SetDirty()
    End Sub
    Private Sub optManualCommand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optManualCommand.CheckedChanged
        SetDirty()
    End Sub

    Private Sub optDOSCommand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDOSCommand.CheckedChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Unlike the save-folder browse, this one starts with no initial folder and stores no MRU
    ''' value. Help entry 286 is the prompt. The page becomes dirty only through
    ''' txtDOSDestinationPath_TextChanged when a folder is chosen.
    ''' </summary>
    Private Sub cmdBrowseForDOSCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForDOSCommand.Click
        Dim pHwnd As Integer
        Dim pHelpString As String
        Dim bAddOk As Boolean
        Dim sTarget As String

        pHwnd = GetActiveWindow()

        pHelpString = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 286)
        bAddOk = True

        sTarget = CYSUtil.YSUtil_ChooseFolder_Display(pHwnd, pHelpString, bAddOk, "")
        If sTarget <> "" Then
            txtDOSDestinationPath.Text = sTarget
        End If

    End Sub

    ''' <summary>
    ''' The move-target folder button and text box are usable only while exception moving is
    ''' checked.
    ''' </summary>
    Private Sub chkExceptionMoveWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExceptionMoveWanted.CheckedChanged
        SetDirty()
        If chkExceptionMoveWanted.Checked Then
            cmdExceptionChooseFolder.Enabled = True
            txtExceptionMoveFolder.Enabled = True
        Else
            cmdExceptionChooseFolder.Enabled = False
            txtExceptionMoveFolder.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Uses Outlook's own PickFolder dialog. The box shows only the folder name, while the entry
    ''' and store IDs kept in the fields identify the folder.
    ''' </summary>
    Private Sub cmdExceptionChooseFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExceptionChooseFolder.Click
        On Error GoTo ErrorHandler
        Dim pOutlookApp As Microsoft.Office.Interop.Outlook.Application
        Dim pNamespace As Microsoft.Office.Interop.Outlook.NameSpace
        Dim olFolder As Microsoft.Office.Interop.Outlook.Folder

        pOutlookApp = m_host.OutlookApplication
        pNamespace = pOutlookApp.GetNamespace("MAPI")

        olFolder = CType(pNamespace.PickFolder(), Microsoft.Office.Interop.Outlook.Folder)
        ' Cancelling returns Nothing, which keeps the previous IDs and text; SetDirty still runs
        ' afterwards.
        If Not (olFolder Is Nothing) Then
            txtExceptionMoveFolder.Text = olFolder.Name
            m_exceptionMoveFolderEntryId = olFolder.EntryID
            m_exceptionMoveFolderStoreId = olFolder.StoreID
        End If
        SetDirty()


        Exit Sub

ErrorHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.cmdExceptionChooseFolder_Click")
        Err.Clear()

    End Sub

    Private Sub chkExceptionSuppressWarningsWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExceptionSuppressWarningsWanted.CheckedChanged
        SetDirty()
    End Sub

    Private Sub chkExceptionsSuppressSuccessPromptsWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExceptionsSuppressSuccessPromptsWanted.CheckedChanged
        SetDirty()
    End Sub


    Private Sub chkIncludeFailedAttachments_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeFailedAttachments.CheckedChanged
        SetDirty()
    End Sub


#End Region

#Region " Private functions "

    ''' <summary>
    ''' Runs the page load sequence with m_initializing raised so the cross-control rules stay
    ''' silent while values are filled in. Language strings are loaded first because the label and
    ''' help-text steps use m_langStrings. The values are loaded next, and then the error state is
    ''' refreshed.
    ''' </summary>
    Private Sub UserControl_Show() Handles MyBase.Load
        On Error GoTo ErrorHandler
        Dim pLineNumberN As Integer
        Dim sMyMsg As String


        m_initializing = True
        m_isDirty = False

        ' pLineNumberN is a step marker (2, 4, 6, 8, 10, 12). The error message reports it to show
        ' which load step failed.
        pLineNumberN = 2

        vsIndexTab1.SelectedIndex = 0

        pLineNumberN = 4
        CYSUtil.YSUtil_LoadLanguageStrings(m_langStrings, "IMS")
        pLineNumberN = 6
        SetControlsWithLocalStrings()
        pLineNumberN = 8
        LoadHelpText()
        pLineNumberN = 10
        LoadValues()
        pLineNumberN = 12
        RefreshErrorState()


        ' Filling controls fires change handlers that call SetDirty, so the flag is cleared again
        ' once loading completes. The error path clears m_initializing but leaves m_isDirty as it
        ' was.
        m_isDirty = False
        m_initializing = False
        Exit Sub
ErrorHandler:
        m_initializing = False
        sMyMsg = "Error occurred at line " & CStr(pLineNumberN) & ".  Reason: " & Err.Description
        CYSUtil.YSUtil_MsgBox(sMyMsg, MsgBoxStyle.OkOnly, "IMS.Show")
    End Sub
    ''' <summary>
    ''' Drops the references to the folder list, help texts and host.
    ''' </summary>
    Private Sub UserControl_Terminate()
        Me.m_synchronizeFolderList = Nothing
        m_helpTexts = Nothing
        m_host = Nothing
    End Sub

    ''' <summary>
    ''' Reloads only the help texts; m_langStrings itself is not reloaded here.
    ''' </summary>
    Private Sub LoadLanguageStrings()
        LoadHelpText()
    End Sub
#End Region
#Region " Public functions "

    ''' <summary>
    ''' Receives the host object and fills the page's choice lists with m_initializing raised, then
    ''' clears the dirty flag. The fill may fire TextChanged handlers such as those for compression
    ''' level and PDF version. The folder buttons depend on m_host being set here first.
    ''' </summary>
    Public Sub SetHost(ByRef theHost As Object) Implements ElnetoInterfaceEngine.IModulePropAPI.SetHost

        m_initializing = True

        m_host = theHost
        LoadIncludeEmailPosition()
        LoadCategories()
        LoadCompressionLevels()
        LoadPDFVersions()
        LoadDOSCommands()
        m_isDirty = False
        m_initializing = False

    End Sub

    ''' <summary>
    ''' Returns m_isDirty, which is set through SetDirty and cleared after SetHost and after load.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean Implements ElnetoInterfaceEngine.IModulePropAPI.Dirty
        Get
            Dirty = m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' Declaring Enabled here hides the inherited Control.Enabled for callers that use this class's
    ''' type. The setter sets Enabled, late-bound, on each direct child in Me.Controls rather than
    ''' on the user control itself. An error is reported with step marker 2 and leaves the remaining
    ''' children unchanged.
    ''' </summary>
    Public WriteOnly Property Enabled() As Boolean
        Set(ByVal Value As Boolean)
            On Error GoTo ErrorHandler
            Dim pControl As Object
            Dim pLineNumberN As Integer

            pLineNumberN = 2
            For Each pControl In Me.Controls
                pControl.Enabled = Value
            Next

            Exit Property
ErrorHandler:
            Dim sMyMsg As String = "Error occurred at line " & CStr(pLineNumberN) & ".  Reason: " & Err.Description
            CYSUtil.YSUtil_MsgBox(sMyMsg, MsgBoxStyle.OkOnly, "IMS.Enabled")
        End Set
    End Property
#End Region
End Class
