Imports IMS.IMSShared.GlobalShared
Imports Word = Microsoft.Office.Interop.Word
Imports ElnetoShared
Imports ElnetoShared.CYSUtil

Partial Public Class UC1
    Inherits System.Windows.Forms.UserControl
    Implements ElnetoInterfaceEngine.IModulePropAPI

    ''' <summary>
    ''' The status texts are both the items of cboPrintEmailStatus and the values its TextChanged
    ''' handler compares against, so which of the two category fields gets shown or edited depends
    ''' on these exact strings.
    ''' </summary>
    Private Const m_statusSuccess As String = "successfully"
    Private Const m_statusFailure As String = "unsuccessfully"
    ''' <summary>
    ''' Category kept for the "successfully" status; the failure field below works the same way.
    ''' LoadValues reads both under literal keys with "(none)" as the default, Apply writes them
    ''' back, and the two combo handlers swap them in and out of cboAssignCategory.
    ''' </summary>
    Private m_printSuccessCategory As String
    Private m_printFailureCategory As String

#Region " Lists "

    ''' <summary>
    ''' "before" must stay an item here because LoadValues falls back to it for
    ''' cboIncludeEmailPosition.
    ''' </summary>
    Private Sub LoadIncludeEmailPosition()
        cboIncludeEmailPosition.ClearItems()
        cboIncludeEmailPosition.AddItem("before")
        cboIncludeEmailPosition.AddItem("after")
    End Sub

    ''' <summary>
    ''' Rebuilds the category list from the categories of Outlook's MAPI namespace. "(none)" goes in
    ''' first so the stored default matches an item, and with no Outlook categories it is the only
    ''' entry.
    ''' </summary>
    Private Sub LoadCategories()
        Dim pCategory As Object

        cboAssignCategory.ClearItems()
        cboAssignCategory.AddItem("(none)")
        ' pCategory is an Object, so .Name is resolved late, at run time.
        For Each pCategory In m_host.OutlookApplication.GetNamespace("MAPI").Categories
            cboAssignCategory.AddItem(pCategory.Name)
        Next
        ' The status combo is refilled here as well, with the two status constants, so it always
        ' holds exactly these two entries.
        cboPrintEmailStatus.ClearItems()
        cboPrintEmailStatus.AddItem(m_statusSuccess)
        cboPrintEmailStatus.AddItem(m_statusFailure)
    End Sub

    Private Sub LoadCompressionLevels()
        cboCompressionLevel.ClearItems()
        ' The item text is also the stored value, because Apply saves cboCompressionLevel.Text and
        ' LoadValues assigns it back. "Default" is the fallback LoadValues uses, so it must stay
        ' in this list.
        For Each pLevel As String In New String() {"Default", "Best", "Normal", "Low", "Lowest"}
            cboCompressionLevel.AddItem(pLevel)
        Next
    End Sub

    Private Sub LoadPDFVersions()
        cboPDFVersion.ClearItems()
        ' As with compression, the selected text itself is saved, and "Default" is LoadValues'
        ' fallback.
        For Each pVersion As String In New String() {"Default", "v1.4", "v1.5", "v1.6"}
            cboPDFVersion.AddItem(pVersion)
        Next
    End Sub

    Private Sub LoadDOSCommands()
        cboDOSCommands.ClearItems()
        ' "Copy" is the fallback LoadValues uses for cboDOSCommands, so it must stay an item.
        For Each pCommand As String In New String() {"Copy", "Move", "XCopy"}
            cboDOSCommands.AddItem(pCommand)
        Next
    End Sub

#End Region

#Region " Values "

    ''' <summary>
    ''' Reads through VB's GetSetting under the application title and m_section, and returns
    ''' defaultValue when the key has never been written.
    ''' </summary>
    Private Function GetPref(ByVal key As String, ByVal defaultValue As String) As String
        GetPref = GetSetting(YSUtil_GetAppTitle(), m_section, key, defaultValue)
    End Function

    ''' <summary>
    ''' Check boxes are stored "1"/"0", which both the CInt and the CBool readers take.
    ''' </summary>
    Private Sub SavePref(ByVal key As String, ByVal value As Object)
        If TypeOf value Is Boolean Then
            value = IIf(value, "1", "0")
        End If
        ' Every value reaches storage as text. Integers passed by Apply, such as the 1/0 DOS
        ' option, become digit strings that LoadValues converts back with CInt.
        SaveSetting(YSUtil_GetAppTitle(), m_section, key, CStr(value))
    End Sub

    ''' <summary>
    ''' Fills every control from storage, with each read supplying its own default for a missing
    ''' key. Keys and value formats must mirror Apply exactly, or a saved setting silently reverts
    ''' to its default.
    ''' </summary>
    Private Sub LoadValues()
        Dim pIndex As Integer
        Dim pFolder As CFolder

        txtSaveBySubject.Text = GetPref(m_prefSubjectLine, "")
        chkSaveBySubject.Checked = CBool(GetPref(m_prefSubjectLineEnabled, "0"))
        txtSaveByBody.Text = GetPref(m_prefBody, "")
        chkSaveByBody.Checked = CBool(GetPref(m_prefBodyEnabled, "0"))
        txtSaveByFrom.Text = GetPref(m_prefEmailFrom, "")
        chkSaveByFrom.Checked = CBool(GetPref(m_prefEmailFromEnabled, "0"))
        ' Only the "save all" choice is stored. The "save only" option is set as its opposite
        ' rather than read.
        optFilteringRuleSaveAll.Checked = CBool(GetPref(m_prefSaveAll, "0"))
        optFilteringRuleSaveOnly.Checked = Not optFilteringRuleSaveAll.Checked
        chkAutomatic.Checked = CBool(GetPref(m_prefAutomaticMode, "0"))

        ' Both the list box and the collection are rebuilt from scratch, so calling LoadValues
        ' again does not duplicate folders.
        lstFolderName.ClearItems()
        m_synchronizeFolderList = New Collection
        ' Folders are stored under numbered keys from 1 to the stored count, such as name & "1"
        ' and name & "2". A count of "0" or a missing count skips the loop.
        For pIndex = 1 To CInt(GetPref(m_prefFolderCount, "0"))
            pFolder = New CFolder
            pFolder.Name = GetPref(m_prefFolderName & CStr(pIndex), "")
            pFolder.EntryId = GetPref(m_prefFolderEntryId & CStr(pIndex), "")
            pFolder.StoreId = GetPref(m_prefFolderStoreId & CStr(pIndex), "")
            ' Entries with a blank name are dropped from both places together, which keeps list
            ' item i (0-based) paired with collection item i+1. With a count of 3 and folder 2
            ' blank, each holds folders 1 and 3.
            If pFolder.Name <> "" Then
                lstFolderName.AddItem(pFolder.Name)
                m_synchronizeFolderList.Add(pFolder)
            End If
        Next

        txtSaveFolder.Text = GetPref(m_prefSavePath, YSUtil_GetAppDataFolder(False))
        chkImitate.Checked = CBool(GetPref(m_prefImitateOutlookFolders, "0"))
        chkIncludeMailboxName.Checked = CBool(GetPref(m_prefIncludeMailboxName, "1"))
        chkPromptToSave.Checked = CBool(GetPref(m_prefPromptToSave, "1"))
        ' Post-processing is stored as a number. Any stored value other than the read or delete
        ' constants, including the unread default, falls through to "mark as unread".
        Select Case CInt(GetPref(m_prefPostProcess, CStr(m_optPostProcessing_unread)))
            Case m_optPostProcessing_read
                optPostProcessMarkAsRead.Checked = True
            Case m_optPostProcessing_delete
                optPostProcessDelete.Checked = True
            Case Else
                optPostProcessMarkAsUnread.Checked = True
        End Select
        chkExecute.Checked = CBool(GetPref(m_prefExecuteWanted, "0"))
        txtExecuteCommandLine.Text = GetPref(m_prefExecuteCommandLine, "")
        chkPrintWanted.Checked = CBool(GetPref(m_prefPrintWanted, "0"))
        chkAutomaticRename.Checked = CBool(GetPref(m_prefAutomaticRename, "1"))

        chkSaveAllAsOneWanted.Checked = CBool(GetPref(m_prefSaveAllAsOneWanted, "0"))
        chkSaveEmailWanted.Checked = CBool(GetPref(m_prefSaveEmailWanted, "1"))
        chkSaveAttachmentsWanted.Checked = CBool(GetPref(m_prefSaveAttachmentsWanted, "1"))
        chkIncludeEmailWithAttachments.Checked = CBool(GetPref(m_prefIncludeEmailWithAttachments, "0"))
        cboIncludeEmailPosition.Text = GetPref(m_prefIncludeEmailPosition, "before")
        chkIncludeFailedAttachments.Checked = CBool(GetPref(m_prefIncludeFailedAttachments, "1"))

        chkExceptionMoveWanted.Checked = CBool(GetPref(m_prefExceptionMoveWanted, "0"))
        txtExceptionMoveFolder.Text = GetPref(m_prefExceptionFolderName, "")
        ' The exception folder's ids are kept only in fields, not in any control, and Apply writes
        ' them back as they stand.
        m_exceptionMoveFolderEntryId = GetPref(m_prefExceptionFolderEntryId, "")
        m_exceptionMoveFolderStoreId = GetPref(m_prefExceptionFolderStoreId, "")
        chkExceptionSuppressWarningsWanted.Checked = CBool(GetPref(m_prefExceptionSuppressWarningsWanted, "0"))
        chkExceptionsSuppressSuccessPromptsWanted.Checked = CBool(GetPref(m_prefExceptionSuppressSuccessWanted, "0"))

        cboCompressionLevel.Text = GetPref(m_prefCompressionLevel, "Default")
        cboPDFVersion.Text = GetPref(m_prefPDFVersion, "Default")
        ' These defaults are "False"/"True" while SavePref writes "1"/"0". CBool accepts both
        ' forms, so either reads back correctly.
        chkRawAttachmentsAlwaysWanted.Checked = CBool(GetPref(m_prefRawAttachmentsAlwaysWanted, "False"))
        chkRemoveEmailHeader.Checked = CBool(GetPref(m_prefRemoveEmailHeaderWanted, "False"))
        chkAccountNameWanted.Checked = CBool(GetPref(m_prefAccountNameWanted, "False"))
        chkPageNumbersWanted.Checked = CBool(GetPref(m_prefPageNumbersWanted, "True"))
        ' A4 is checked only when the stored number equals wdPaperA4. Any other value, including
        ' the Letter default, selects Letter.
        optPaperSizeA4.Checked = (CInt(GetPref(m_prefPaperSize, CStr(Word.WdPaperSize.wdPaperLetter))) = Word.WdPaperSize.wdPaperA4)
        optPaperSizeLetter.Checked = Not optPaperSizeA4.Checked

        cboDOSCommands.Text = GetPref(m_prefDOSCommand, "Copy")
        txtDOSDestinationPath.Text = GetPref(m_prefDOSDestinationPath, "")
        ' Only a stored 1 selects the DOS command option; 0 or any other number selects the manual
        ' command line.
        optDOSCommand.Checked = (CInt(GetPref(m_prefDOSSelectedOption, "0")) = 1)
        optManualCommand.Checked = Not optDOSCommand.Checked

        ' These keys are literals rather than key fields, and they must match the two literals in
        ' Apply.
        m_printSuccessCategory = GetPref("PrintSuccessCategory", "(none)")
        m_printFailureCategory = GetPref("PrintFailureCategory", "(none)")
        ' Assigning the text raises TextChanged when it differs from the current text. That
        ' handler then shows m_printSuccessCategory in cboAssignCategory without counting it as a
        ' user edit.
        cboPrintEmailStatus.Text = m_statusSuccess

        ' The default is whatever lblHotkey shows at this point. The label is then rewritten from
        ' the parsed keystroke, so it shows the same text form that Apply saves.
        m_hotkeyKeystroke = HookLibrary.KeyStroke.Parse(GetPref(m_prefHotkeyKeystroke, lblHotkey.Text))
        lblHotkey.Text = m_hotkeyKeystroke.ToString()
        chkEnableHotkey.Checked = CBool(GetPref(m_prefHotkeyEnabled, "0"))
    End Sub

    ''' <summary>
    ''' Writes every setting back under the same keys and formats LoadValues reads. Check boxes
    ''' become "1"/"0" through SavePref.
    ''' </summary>
    Public Sub Apply() Implements ElnetoInterfaceEngine.IModulePropAPI.Apply
        SavePref(m_prefSubjectLine, txtSaveBySubject.Text)
        SavePref(m_prefSubjectLineEnabled, chkSaveBySubject.Checked)
        SavePref(m_prefBody, txtSaveByBody.Text)
        SavePref(m_prefBodyEnabled, chkSaveByBody.Checked)
        SavePref(m_prefEmailFrom, txtSaveByFrom.Text)
        SavePref(m_prefEmailFromEnabled, chkSaveByFrom.Checked)
        SavePref(m_prefSaveAll, optFilteringRuleSaveAll.Checked)
        SavePref(m_prefAutomaticMode, chkAutomatic.Checked)
        SavePref(m_prefSavePath, txtSaveFolder.Text)
        SavePref(m_prefImitateOutlookFolders, chkImitate.Checked)
        SavePref(m_prefIncludeMailboxName, chkIncludeMailboxName.Checked)
        SavePref(m_prefPromptToSave, chkPromptToSave.Checked)
        ' Read and delete are tested first, so "mark as unread" is also what gets saved when
        ' neither of the other two options is checked.
        If optPostProcessMarkAsRead.Checked Then
            SavePref(m_prefPostProcess, m_optPostProcessing_read)
        ElseIf optPostProcessDelete.Checked Then
            SavePref(m_prefPostProcess, m_optPostProcessing_delete)
        Else
            SavePref(m_prefPostProcess, m_optPostProcessing_unread)
        End If
        SavePref(m_prefExecuteWanted, chkExecute.Checked)
        SavePref(m_prefExecuteCommandLine, txtExecuteCommandLine.Text)
        SavePref(m_prefPrintWanted, chkPrintWanted.Checked)
        SavePref(m_prefAutomaticRename, chkAutomaticRename.Checked)

        SavePref(m_prefSaveAllAsOneWanted, chkSaveAllAsOneWanted.Checked)
        SavePref(m_prefSaveEmailWanted, chkSaveEmailWanted.Checked)
        SavePref(m_prefSaveAttachmentsWanted, chkSaveAttachmentsWanted.Checked)
        SavePref(m_prefIncludeEmailWithAttachments, chkIncludeEmailWithAttachments.Checked)
        SavePref(m_prefIncludeEmailPosition, cboIncludeEmailPosition.Text)
        SavePref(m_prefIncludeFailedAttachments, chkIncludeFailedAttachments.Checked)

        SavePref(m_prefExceptionMoveWanted, chkExceptionMoveWanted.Checked)
        SavePref(m_prefExceptionFolderName, txtExceptionMoveFolder.Text)
        SavePref(m_prefExceptionFolderEntryId, m_exceptionMoveFolderEntryId)
        SavePref(m_prefExceptionFolderStoreId, m_exceptionMoveFolderStoreId)
        SavePref(m_prefExceptionSuppressWarningsWanted, chkExceptionSuppressWarningsWanted.Checked)
        SavePref(m_prefExceptionSuppressSuccessWanted, chkExceptionsSuppressSuccessPromptsWanted.Checked)

        SavePref(m_prefCompressionLevel, cboCompressionLevel.Text)
        SavePref(m_prefPDFVersion, cboPDFVersion.Text)
        SavePref(m_prefRawAttachmentsAlwaysWanted, chkRawAttachmentsAlwaysWanted.Checked)
        SavePref(m_prefRemoveEmailHeaderWanted, chkRemoveEmailHeader.Checked)
        SavePref(m_prefAccountNameWanted, chkAccountNameWanted.Checked)
        SavePref(m_prefPageNumbersWanted, chkPageNumbersWanted.Checked)
        ' The A4/Letter choice is saved as the Word paper-size number, which LoadValues reads back
        ' with CInt and compares to wdPaperA4.
        SavePref(m_prefPaperSize, IIf(optPaperSizeA4.Checked, Word.WdPaperSize.wdPaperA4, Word.WdPaperSize.wdPaperLetter))

        SavePref(m_prefDOSCommand, cboDOSCommands.Text)
        SavePref(m_prefDOSDestinationPath, txtDOSDestinationPath.Text)
        ' Saved as 1 or 0; LoadValues treats only 1 as the DOS command option.
        SavePref(m_prefDOSSelectedOption, IIf(optDOSCommand.Checked, 1, 0))

        ' Both categories come from fields rather than from cboAssignCategory, because the combo
        ' only ever shows the one for the current status.
        SavePref("PrintSuccessCategory", m_printSuccessCategory)
        SavePref("PrintFailureCategory", m_printFailureCategory)

        SavePref(m_prefHotkeyKeystroke, m_hotkeyKeystroke.ToString())
        SavePref(m_prefHotkeyEnabled, chkEnableHotkey.Checked)

        ' The dirty flag is cleared only after every write has run, so it stays set if a
        ' SaveSetting call throws.
        m_isDirty = False
    End Sub

#End Region

#Region " Texts and state "

    ''' <summary>
    ''' Each control's caption is fetched from m_langStrings by a number, one per control, running
    ''' from 300 to 362. LoadHelpText continues with 363 and 364, and the hotkey dialog uses 365, so
    ''' reassigning a number changes another control's text.
    ''' </summary>
    Private Sub SetControlsWithLocalStrings()
        Me.C1DockingTabPage1.Text = YSUtil_GetHelpForControl(m_langStrings, 300)
        Me.frmFilteringRules.Text = YSUtil_GetHelpForControl(m_langStrings, 301)
        Me.optFilteringRuleSaveUsingMultipleFilters.Text = YSUtil_GetHelpForControl(m_langStrings, 302)
        Me.cmdAdvancedFilters.Text = YSUtil_GetHelpForControl(m_langStrings, 303)
        Me.chkSaveByFrom.Text = YSUtil_GetHelpForControl(m_langStrings, 304)
        Me.chkSaveByBody.Text = YSUtil_GetHelpForControl(m_langStrings, 305)
        Me.chkSaveBySubject.Text = YSUtil_GetHelpForControl(m_langStrings, 306)
        Me.optFilteringRuleSaveOnly.Text = YSUtil_GetHelpForControl(m_langStrings, 307)
        Me.optFilteringRuleSaveAll.Text = YSUtil_GetHelpForControl(m_langStrings, 308)
        Me.frmWhenToSave.Text = YSUtil_GetHelpForControl(m_langStrings, 309)
        Me.chkAutomaticallyMonitor.Text = YSUtil_GetHelpForControl(m_langStrings, 310)
        Me.chkEnableHotkey.Text = YSUtil_GetHelpForControl(m_langStrings, 311)
        Me.cmdChooseHotkeys.Text = YSUtil_GetHelpForControl(m_langStrings, 312)
        Me.cmdMultiFolders.Text = YSUtil_GetHelpForControl(m_langStrings, 313)
        Me.cmdSingleFolder.Text = YSUtil_GetHelpForControl(m_langStrings, 314)
        Me.chkAutomatic.Text = YSUtil_GetHelpForControl(m_langStrings, 315)
        Me.C1DockingTabPage2.Text = YSUtil_GetHelpForControl(m_langStrings, 316)
        Me.frmWhatToSaveAsPDF.Text = YSUtil_GetHelpForControl(m_langStrings, 317)
        Me.lblIncludeEmailWithAttachments.Text = YSUtil_GetHelpForControl(m_langStrings, 318)
        Me.chkIncludeEmailWithAttachments.Text = YSUtil_GetHelpForControl(m_langStrings, 319)
        Me.chkSaveAllAsOneWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 320)
        Me.chkSaveAttachmentsWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 321)
        Me.chkSaveEmailWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 322)
        Me.frameSaveOptions.Text = YSUtil_GetHelpForControl(m_langStrings, 323)
        Me.chkIncludeMailboxName.Text = YSUtil_GetHelpForControl(m_langStrings, 324)
        Me.optPostProcessDelete.Text = YSUtil_GetHelpForControl(m_langStrings, 325)
        Me.optPostProcessMarkAsUnread.Text = YSUtil_GetHelpForControl(m_langStrings, 326)
        Me.optPostProcessMarkAsRead.Text = YSUtil_GetHelpForControl(m_langStrings, 327)
        Me.Label1.Text = YSUtil_GetHelpForControl(m_langStrings, 328)
        Me.chkPrintWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 329)
        Me.chkPromptToSave.Text = YSUtil_GetHelpForControl(m_langStrings, 330)
        Me.chkImitate.Text = YSUtil_GetHelpForControl(m_langStrings, 331)
        Me.cmdRenameOptions.Text = YSUtil_GetHelpForControl(m_langStrings, 332)
        Me.chkAutomaticRename.Text = YSUtil_GetHelpForControl(m_langStrings, 333)
        Me.frmWhereToSave.Text = YSUtil_GetHelpForControl(m_langStrings, 334)
        Me.cmdSaveFolder.Text = YSUtil_GetHelpForControl(m_langStrings, 335)
        Me.C1DockingTabPage4.Text = YSUtil_GetHelpForControl(m_langStrings, 336)
        Me.grpPDFGenerationOptions.Text = YSUtil_GetHelpForControl(m_langStrings, 337)
        Me.frmCategorizeEmails.Text = YSUtil_GetHelpForControl(m_langStrings, 338)
        Me.C1SuperLabel3.Text = YSUtil_GetHelpForControl(m_langStrings, 339)
        Me.C1SuperLabel4.Text = YSUtil_GetHelpForControl(m_langStrings, 340)
        Me.C1SuperLabel5.Text = YSUtil_GetHelpForControl(m_langStrings, 341)
        Me.cmdBrowseForDOSCommand.Text = YSUtil_GetHelpForControl(m_langStrings, 342)
        Me.cmdExecuteBrowseForProgram.Text = YSUtil_GetHelpForControl(m_langStrings, 343)
        Me.chkRemoveEmailHeader.Text = YSUtil_GetHelpForControl(m_langStrings, 344)
        Me.optPaperSizeA4.Text = YSUtil_GetHelpForControl(m_langStrings, 345)
        Me.optPaperSizeLetter.Text = YSUtil_GetHelpForControl(m_langStrings, 346)
        Me.chkPageNumbersWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 347)
        Me.chkExecute.Text = YSUtil_GetHelpForControl(m_langStrings, 348)
        Me.chkAccountNameWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 349)
        Me.chkRawAttachmentsAlwaysWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 350)
        Me.C1SuperLabel2.Text = YSUtil_GetHelpForControl(m_langStrings, 351)
        Me.C1SuperLabel1.Text = YSUtil_GetHelpForControl(m_langStrings, 352)
        Me.grpBatchMode.Text = YSUtil_GetHelpForControl(m_langStrings, 353)
        Me.cmdProcessNow2.Text = YSUtil_GetHelpForControl(m_langStrings, 354)
        Me.lblSaveAlreadyReceivedEmails.Text = YSUtil_GetHelpForControl(m_langStrings, 355)
        Me.C1DockingTabPage3.Text = YSUtil_GetHelpForControl(m_langStrings, 356)
        Me.grpExceptions.Text = YSUtil_GetHelpForControl(m_langStrings, 357)
        Me.chkIncludeFailedAttachments.Text = YSUtil_GetHelpForControl(m_langStrings, 358)
        Me.chkExceptionsSuppressSuccessPromptsWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 359)
        Me.chkExceptionSuppressWarningsWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 360)
        Me.cmdExceptionChooseFolder.Text = YSUtil_GetHelpForControl(m_langStrings, 361)
        Me.chkExceptionMoveWanted.Text = YSUtil_GetHelpForControl(m_langStrings, 362)
    End Sub

    Private Sub LoadHelpText()
        Me.lblExceptionInstructions.Text = YSUtil_GetHelpForControl(m_langStrings, 363)
        Me.Label2.Text = YSUtil_GetHelpForControl(m_langStrings, 364)
    End Sub

    ''' <summary>
    ''' Enables controls from the current check and option states. For example, with Execute checked
    ''' and the DOS option chosen, the DOS combo, its path and its browse button are enabled, while
    ''' the command line and its browse button are disabled. Clearing Execute disables both groups.
    ''' </summary>
    Private Sub RefreshErrorState()
        grpExecuteProgramOptions.Enabled = chkExecute.Checked
        txtExecuteCommandLine.Enabled = chkExecute.Checked And optManualCommand.Checked
        cmdExecuteBrowseForProgram.Enabled = txtExecuteCommandLine.Enabled
        cboDOSCommands.Enabled = chkExecute.Checked And optDOSCommand.Checked
        txtDOSDestinationPath.Enabled = cboDOSCommands.Enabled
        cmdBrowseForDOSCommand.Enabled = cboDOSCommands.Enabled
        txtExceptionMoveFolder.Enabled = chkExceptionMoveWanted.Checked
        cmdExceptionChooseFolder.Enabled = chkExceptionMoveWanted.Checked
    End Sub

#End Region

#Region " Event procs "

    ''' <summary>
    ''' Choosing the status shows the category kept for it.
    ''' </summary>
    Private Sub cboPrintEmailStatus_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPrintEmailStatus.TextChanged
        ' The flag is raised while cboAssignCategory is set from code. That stops its TextChanged
        ' handler from writing the value back into a category field and marking the page dirty.
        m_manualSetting = True
        ' Any text other than the failure status, including typed text, shows the success
        ' category.
        If cboPrintEmailStatus.Text = m_statusFailure Then
            cboAssignCategory.Text = m_printFailureCategory
        Else
            cboAssignCategory.Text = m_printSuccessCategory
        End If
        m_manualSetting = False
    End Sub

    ''' <summary>
    ''' Choosing a category keeps it for the status shown.
    ''' </summary>
    Private Sub cboAssignCategory_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAssignCategory.TextChanged
        ' Only user changes are recorded. For example, with "unsuccessfully" showing, picking a
        ' category stores it in m_printFailureCategory and marks the page dirty; switching the
        ' status back shows the success category and changes neither field.
        If Not m_manualSetting Then
            If cboPrintEmailStatus.Text = m_statusFailure Then
                m_printFailureCategory = cboAssignCategory.Text
            Else
                m_printSuccessCategory = cboAssignCategory.Text
            End If
            SetDirty()
        End If
    End Sub

    ''' <summary>
    ''' Only marks the page as changed.
    ''' </summary>
    Private Sub chkAutomaticallyMonitor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutomaticallyMonitor.CheckedChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Waits in a small dialog for the user to press the new hotkey; Esc keeps the old one.
    ''' </summary>
    Private Sub cmdChooseHotkeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChooseHotkeys.Click
        ' Stays Nothing unless a non-modifier key is pressed; the lambda below writes to it from
        ' inside the dialog.
        Dim pNewKeystroke As HookLibrary.KeyStroke = Nothing
        Dim pForm As New Form

        pForm.Text = YSUtil_GetHelpForControl(m_langStrings, 365)
        ' KeyPreview makes the form's KeyDown see every key, whatever has focus.
        pForm.KeyPreview = True
        pForm.FormBorderStyle = FormBorderStyle.FixedDialog
        pForm.StartPosition = FormStartPosition.CenterParent
        pForm.ClientSize = New Size(300, 40)
        AddHandler pForm.KeyDown,
            Sub(keySender As Object, keyArgs As KeyEventArgs)
                Select Case keyArgs.KeyCode
                    ' A modifier pressed alone (Ctrl, Shift, or Alt, which is Keys.Menu) is
                    ' ignored so the dialog waits for the main key. That key's KeyData then
                    ' includes the held modifiers, so Ctrl+Shift+P is captured as one keystroke.
                    Case Keys.ControlKey, Keys.ShiftKey, Keys.Menu
                    Case Keys.Escape
                        pForm.Close()
                    Case Else
                        pNewKeystroke = New HookLibrary.KeyStroke(keyArgs.KeyData)
                        pForm.Close()
                End Select
            End Sub
        ' ShowDialog blocks until the form closes, whether by a key or by the window's close
        ' button.
        pForm.ShowDialog()

        ' Closing by Esc or the close button leaves pNewKeystroke as Nothing. The new hotkey lives
        ' only in the field and label until Apply saves it.
        If pNewKeystroke IsNot Nothing Then
            m_hotkeyKeystroke = pNewKeystroke
            lblHotkey.Text = pNewKeystroke.ToString()
            SetDirty()
        End If
    End Sub

    Private Sub cmdProcessNow2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProcessNow2.Click
        Dim xform As New frmProcessNow

        ' The modal processing window gets its Outlook application and engine from the host.
        xform.OutlookApplication = m_host.OutlookApplication
        xform.Engine = m_host.Engine
        xform.ShowDialog()
    End Sub

#End Region
End Class
