Imports ElnetoInterfaceEngine.EventSelectors 'Define the item and folder item event selector
Imports HookLibrary 'Define key hook 
Imports ElnetoShared
Imports IMS.IMSShared
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Word = Microsoft.Office.Interop.Word

<System.Runtime.InteropServices.ProgId("CIMS_NET.CIMS")> _
Public Class CIMS
    Implements ElnetoInterfaceEngine.IModuleAPI

    ' global constants --------------------------------------
    Private Const m_addInId As Integer = 65

    Private Const m_section As String = "IMS"
    Private Const m_friendlyName As String = "Imaging Made Simple"
    Private Const m_microsoftPDFDownloadURL As String = "http://www.microsoft.com/download/en/details.aspx?displaylang=en&id=9943"

    Private m_explorerButton As Integer = 1                 ' btn IDs (used when we allow this add-in to be added to different 
    Private m_inspectorButton As Integer = 2               ' cards more than once)
    Private m_frmProgress As frmProgress
    Private WithEvents m_saveManager As IMS.IMSShared.CSaveManager

    ' ----------------------------------------------------------------
    ' module-level (private) variables
    ' ----------------------------------------------------------------
    Private m_engine As ElnetoInterfaceEngine.IEngineAPI    'This interface is set when the add-in starts up
    Private m_langStrings As Collection

    ' ----------------------------------------------------------------
    Private Sub Class_Terminate()
        m_engine = Nothing
    End Sub

    ' ----------------------------------------------------------------
    'Key to identify this add-in in the engine
    Private ReadOnly Property Key() As String Implements ElnetoInterfaceEngine.IModuleAPI.Key
        Get
            ' The Integer id is returned as its text form, "65".
            Key = m_addInId
        End Get
    End Property

    ' ----------------------------------------------------------------
    'Section used to store settings.  Keys MUST correspond to those found in CRegistryFolderList
    Private ReadOnly Property RegistryName() As String Implements ElnetoInterfaceEngine.IModuleAPI.RegistryName
        Get
            RegistryName = m_section
        End Get
    End Property

    ' ----------------------------------------------------------------
    'Text to display in the start or stop prompt
    Private ReadOnly Property FriendlyName() As String Implements ElnetoInterfaceEngine.IModuleAPI.FriendlyName
        Get
            FriendlyName = m_friendlyName
        End Get
    End Property

    ' ----------------------------------------------------------------
    Private ReadOnly Property User() As String Implements ElnetoInterfaceEngine.IModuleAPI.User
        Get
            ' Returns "" when no user name is stored.
            User = GetSetting(YSUtil_GetAppTitle, m_section, "UserName", "")
        End Get
    End Property

    ' ----------------------------------------------------------------
    Private ReadOnly Property Version() As String Implements ElnetoInterfaceEngine.IModuleAPI.Version
        Get
            ' The module's own version, whichever program hosts it.
            Version = GetType(CIMS).Assembly.GetName().Version.ToString
        End Get
    End Property

    ' ----------------------------------------------------------------
    'First sub executed by the engine when the add-in starts.  Add additional startup function calls to the bottom of this function.
    Private Function YSStartup(ByRef Engine As Object) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSStartup
        On Error GoTo ErrHandler:

        YSUtil_LoadLanguageStrings(m_langStrings, m_section)

        ' Only the first engine passed in is kept; later startups keep it.
        If m_engine Is Nothing Then
            m_engine = Engine   'Set engine variable
        End If

        ' The id is written on every startup.
        SaveSetting(YSUtil_GetAppTitle, m_section, "AddInId", m_addInId)

        Exit Function
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.Startup")
        Err.Clear()
    End Function

    ' ----------------------------------------------------------------
    'Last sub executed when engine is stopped or Outlook is closed.
    Private Function YSShutdown() As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSShutdown

        On Error GoTo ErrHandler:

        Dim objLog As CLog
        Dim olInstance As Redemption.MAPIUtils = CreateObject("SSOutlook.SSMAPIUtils")
        'The MAPIUtils object maintains a static collection of MAPI session objects. 
        'The count of sessions is incremented every time MAPIUtils.Cleanup() is called, 
        'and it is decremented every time the MAPIUtils object is dereferenced by a client.
        olInstance.Cleanup()
        olInstance = Nothing

        objLog = New CLog
        objLog.SaveMessage(m_section, "Shutdown", "IMS is stopping", False)
        objLog = Nothing

        ' The engine is cleared last because WriteToLog needs it.
        m_engine = Nothing
        Exit Function
ErrHandler:
        YSUtil_MsgBox("Error ocurred during shutdown.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.YSShutdown")
    End Function

    ' ----------------------------------------------------------------
    Private Sub EnsureDefaultSettings()
        On Error GoTo ErrHandler:
        Dim iCount As Integer
        Dim sFolderEntryId As String
        Dim sFolderStoreId As String
        Dim sFolderPath As String
        Dim lastStep As Integer

        lastStep = 4
        ' -1 marks settings that were never written. The first explorer to open stores the default
        ' store's Inbox as folder 1 and an "IMS\" save path.
        iCount = GetSetting(YSUtil_GetAppTitle, m_section, "FolderCount", -1)

        If iCount = -1 Then
            Dim olFolder As Outlook.MAPIFolder
            Dim olNamespace As Outlook.NameSpace
            Dim sPath As String

            lastStep = 6
            olNamespace = m_engine.olApp.GetNamespace("MAPI")
            lastStep = 8
            olFolder = olNamespace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
            lastStep = 10
            sFolderPath = olFolder.FolderPath
            lastStep = 12
            sFolderEntryId = olFolder.EntryID
            lastStep = 14
            sFolderStoreId = olFolder.StoreID

            lastStep = 16
            SaveSetting(YSUtil_GetAppTitle, m_section, "FolderCount", 1)
            ' The folder keys are numbered 1 to FolderCount, so the count and the numbered keys
            ' must be kept in step.
            SaveSetting(YSUtil_GetAppTitle, m_section, "FolderName1", sFolderPath)
            SaveSetting(YSUtil_GetAppTitle, m_section, "FolderEntryId1", sFolderEntryId)
            SaveSetting(YSUtil_GetAppTitle, m_section, "FolderStoreId1", sFolderStoreId)
            sPath = YSUtil_GetUserDefaultFolder(False) & "IMS\"
            SaveSetting(YSUtil_GetAppTitle, m_section, "SavePath", sPath)

            olFolder = Nothing
            olNamespace = Nothing
        End If
        Exit Sub
ErrHandler:
        ' The message shows the last step value reached.
        YSUtil_MsgBox("Error occurred at line " & lastStep & ".  Reason:" & Err.Description, MsgBoxStyle.OkOnly, "IMS.EnsureDefaultSettings")
        Err.Clear()
    End Sub


    ' ----------------------------------------------------------------
    'This function is called whenever the other Add-Ins need to communicate with this one
    Private Function YSSendMessage(ByRef theMessage As String) As String Implements ElnetoInterfaceEngine.IModuleAPI.YSSendMessage
        On Error GoTo ErrHandler:

        ' Every message is answered with "noerror", whatever it contains.
        YSSendMessage = "noerror"
        Exit Function
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.SendMessage")
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an explorer window is opened.
    Private Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerOpen
        Dim iAutomatic As Integer

        ' This runs on every explorer open, but it writes only while FolderCount is missing. It
        ' must run before the button and the subscription, which rely on these settings.
        EnsureDefaultSettings()

        m_engine.YSAddButtonExplorer(Me, m_explorerButton, 0, m_friendlyName, False, explorer, m_section, m_section)

        iAutomatic = GetSetting(YSUtil_GetAppTitle, m_section, "AutomaticMode", "0")

        ' Any nonzero stored value subscribes this add-in to inbox item events.
        If iAutomatic Then
            m_engine.YSSubscribeToMultipleItemEvents(Me, EventSelectorType.FolderInboxEvent, YSUtil_GetAppTitle, m_section)
        End If
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an explorer window is closed.
    Private Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerClose
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an explorer window is activated.  Activation occurs when an inspector window is closed.
    Private Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerActivate
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an explorer window is deactivated.  Deactivation occurs when an inspector window is opened.
    Private Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSExplorerDeactivate
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an inspector window is deactivated.  Deactivation occurs when an explorer window is opened.
    Private Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an inspector window is opened.
    Private Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorOpen
        On Error GoTo ErrHandler:

        'If the open item is a mail item, 
        If OutlookTypeName(inspector.CurrentItem) = "MailItem" Or _
            OutlookTypeName(inspector.CurrentItem) = "MeetingItem" Then        'MeetingItem has no email address!!!
            ' Only items with Sent set get the button, so an email still being composed gets none.
            If inspector.CurrentItem.Sent = True Then
                m_engine.YSAddButtonInspector(Me, m_inspectorButton, 0, m_friendlyName, False, inspector, m_section, m_section)
            End If
        End If
        Exit Function
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.YSInspectorOpen")
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an inspector window is closed.
    Private Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorClose
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an inspector window is activated.  Activation occurs when an explorer window is closed.
    Private Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorActivate
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever an inspector window is deactivated
    Private Function IModuleAPI_YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSInspectorDeactivate
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever the user clicks an icon or button associated with the Add-In.
    'If the event is part of the addins card, this event will return the associated button Id
    Private Function ButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSButtonAction
        On Error GoTo ErrHandler:

        Dim olExceptionFolder As Outlook.Folder
        Dim objOutlook As Outlook.Application
        Dim objOL As Outlook.MailItem
        Dim objCurrItem As Object
        Dim iItem As Integer
        Dim selObjects As Outlook.Selection
        Dim savename As String
        Dim sMarkEmailCategoryValue As String
        Dim lastStep As Integer

        Dim iSuppressMessage As Integer
        Dim filename As String
        Dim iPrintWanted As Integer
        Dim bUnReadWanted As Boolean
        Dim iExecuteWanted As Integer
        Dim inspector As Outlook.Inspector
        Dim iPostProcess As Integer
        Dim bFileExists As Boolean

        lastStep = 2

        ' m_saveManager is declared WithEvents, so its Progress events reach
        ' m_saveManager_Progress. A new instance is made on every click.
        m_saveManager = New IMS.IMSShared.CSaveManager

        ' Any button id other than the inspector button is handled as the explorer button.
        If buttonId = m_inspectorButton Then 'The save button on the inspector was clicked

            lastStep = 4
            objOutlook = m_engine.olApp
            inspector = objOutlook.ActiveInspector()

            ' The button is also added for MeetingItem, but only a MailItem is saved. For any
            ' other item the click just returns 1.
            If OutlookTypeName(inspector.CurrentItem) = "MailItem" Then
                objOL = inspector.CurrentItem

                'Capture unread flag
                filename = ""
                ' The unread state is read before saving so that PostProcess mode 1 can put it
                ' back afterwards.
                bUnReadWanted = objOL.UnRead

                ' PromptToSave defaults to "0" here, so with no stored setting an open email is
                ' saved without asking where.
                iPostProcess = GetSetting(YSUtil_GetAppTitle, m_section, "PromptToSave", "0")

                If iPostProcess Then
                    ' The suggested file name is the prepared name with ".tif" added, matching the
                    ' dialog's default extension.
                    filename = m_saveManager.PreparePDFFileName(objOL) & ".tif"
                    filename = SaveAs(filename)

                    If filename = "" Then
                        WriteToLog("ButtonAction", "User selected to cancel while choosing where to save")
                        ButtonAction = 0 'Function return value must be set
                        Exit Function
                    End If

                End If

                lastStep = 6
                'Instantiate here in case user cancels above
                m_frmProgress = New frmProgress

                savename = m_saveManager.SaveEmailAsPDF(objOL)

                ' An empty name from SaveEmailAsPDF means the save failed. Unlike the explorer and
                ' automatic paths, this path never moves the email to the exception folder.
                If savename = "" Then
                    lastStep = 8
                    iSuppressMessage = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionSuppressWarningsWanted", "0")

                    If iSuppressMessage = 0 Then
                        'Display a message indicating the email failed to save and remains in inbox
                        MsgBox(YSUtil_GetHelpForControl(m_langStrings, 235), MsgBoxStyle.OkOnly, m_friendlyName)
                    End If

                    lastStep = 10
                    ' An empty stored value, or the default "(none)" that the options page offers,
                    ' skips the category.
                    sMarkEmailCategoryValue = GetSetting(YSUtil_GetAppTitle, m_section, "PrintFailureCategory", "(none)")
                    WriteToLog("YSItemEvent", "MarkEmailCategoryValue: " & sMarkEmailCategoryValue)
                    If sMarkEmailCategoryValue <> "" And sMarkEmailCategoryValue <> "(none)" Then
                        objOL.Categories = sMarkEmailCategoryValue
                    End If

                Else
                    'savename contains the full pathname to the file to be printed or emailed
                    'The file to be printed needs to be moved to a permanent location.  It is deleted in the autoprint process

                    lastStep = 14
                    If filename <> "" Then
                        If My.Computer.FileSystem.FileExists(savename) Then
                            bFileExists = True
                            WriteToLog("ButtonAction", "Preparing to move " & savename & " to " & filename)
                            ' When the chosen path is the generated file itself, there is nothing
                            ' to copy.
                            If savename <> filename Then
                                ' Copy with overwrite, then delete the original only if the copy
                                ' is found. If the copy fails, the generated file stays where it
                                ' was.
                                My.Computer.FileSystem.CopyFile(savename, filename, bFileExists)
                                If My.Computer.FileSystem.FileExists(filename) Then     'Was the file successfully saved?
                                    MyDeleteFile(savename)
                                End If
                            End If
                        End If

                        iSuppressMessage = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionSuppressSuccessWanted", "0")
                        If iSuppressMessage = 0 Then
                            'Display a message indicating the email was saved
                            MsgBox(YSUtil_GetHelpForControl(m_langStrings, 236) & filename, MsgBoxStyle.OkOnly, m_friendlyName)
                        End If
                        WriteToLog("ButtonAction", "Successfully saved incoming email: " & objOL.Subject)
                        WriteToLog("ButtonAction", "File saved to " & filename)
                        ' From here on, printing, running and post-processing use the user's
                        ' chosen path, not the generated one.
                        savename = filename
                    Else
                        iSuppressMessage = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionSuppressSuccessWanted", "0")
                        If iSuppressMessage = 0 Then
                            'Display a message indicating the email was saved
                            MsgBox(YSUtil_GetHelpForControl(m_langStrings, 236) & savename, MsgBoxStyle.OkOnly, m_friendlyName)
                        End If
                        WriteToLog("ButtonAction", "Successfully saved incoming email: " & objOL.Subject)
                        WriteToLog("ButtonAction", "File saved to " & savename)

                    End If

                    lastStep = 16
                    iExecuteWanted = GetSetting(YSUtil_GetAppTitle, m_section, "ExecuteWanted", "0")
                    ' This path runs the program before printing. The explorer path prints first.
                    If iExecuteWanted Then
                        ExecuteProgram(savename)
                    End If

                    lastStep = 18
                    iPrintWanted = GetSetting(YSUtil_GetAppTitle, m_section, "PrintWanted", "0")
                    If iPrintWanted Then
                        WriteToLog("ButtonAction", "Printing: " & savename)
                        ' AutoPrint receives "Print:" followed by the full path, for example
                        ' "Print:C:\Mail\note.tif".
                        m_engine.YSSendMessageToModule("AutoPrint", "Print:" & savename)
                    End If
                End If

                m_frmProgress.Close()
                m_frmProgress = Nothing

                lastStep = 20
                If savename <> "" Then
                    ' PostProcess defaults to 1. Mode 0 marks the email read, 1 restores the
                    ' unread state captured before saving, and 2 deletes the email. Any other
                    ' value leaves the email as it is.
                    iPostProcess = GetSetting(YSUtil_GetAppTitle, m_section, "PostProcess", m_optPostProcessing_unread)
                    If iPostProcess = m_optPostProcessing_read Then
                        If objOL.UnRead Then
                            objOL.UnRead = False
                            objOL.Save()
                        End If
                    ElseIf iPostProcess = m_optPostProcessing_unread Then
                        If bUnReadWanted Then
                            If objOL.UnRead = False Then
                                objOL.UnRead = True
                                objOL.Save()
                            End If
                        End If
                    ElseIf iPostProcess = m_optPostProcessing_delete Then
                        'Disable YPFilterCheck function to prevent the double saving of this email
                        SaveSetting(YSUtil_GetAppTitle, YSUtil_GetAppTitle, "YPTemporarilyDisabled", CStr(True))
                        objOL.Delete()
                        System.Windows.Forms.Application.DoEvents()
                        SaveSetting(YSUtil_GetAppTitle, YSUtil_GetAppTitle, "YPTemporarilyDisabled", CStr(False))
                        WriteToLog("SaveAttachment", "Deleting email")
                    End If
                End If
                objOL = Nothing
            End If

            inspector = Nothing
            objOutlook = Nothing

        Else
            'The save button on the explorer window was clicked
            lastStep = 200
            ' Looked up once for the whole selection, not once per item.
            olExceptionFolder = GetExceptionFolder()
            selObjects = CType(m_engine.olApp, Outlook.Application).ActiveExplorer.Selection

            'Instantiate the progress bar here so that it can used with the save all process below
            m_frmProgress = New frmProgress
            m_frmProgress.ProgressBar1.Minimum = 0
            ' With nothing selected, Maximum is 0 and the loop does not run.
            m_frmProgress.ProgressBar1.Maximum = selObjects.Count
            m_frmProgress.ProgressBar1.Value = 0
            m_frmProgress.ProgressBar1.Visible = True

            ' The loop walks the selection from the last item to the first. The progress value
            ' still climbs: with 5 items selected, iItem 5 gives 1 and iItem 1 gives 5, which
            ' equals Maximum.
            For iItem = selObjects.Count To 1 Step -1
                lastStep = 202
                m_frmProgress.ProgressBar1.Value = selObjects.Count - iItem + 1

                objCurrItem = selObjects.Item(iItem)
                If OutlookTypeName(objCurrItem) = "MailItem" Then
                    objOL = objCurrItem

                    'Capture unread flag
                    bUnReadWanted = objOL.UnRead

                    WriteToLog("ButtonAction", "Saving email from explorer: " & objOL.Subject)

                    filename = ""
                    ' The default here is "1" but the inspector path defaults to "0". With no
                    ' stored setting, a save from the explorer prompts for a location and a save
                    ' from an open email does not.
                    iPostProcess = GetSetting(YSUtil_GetAppTitle, m_section, "PromptToSave", "1")

                    If iPostProcess Then
                        filename = m_saveManager.PreparePDFFileName(objOL) & ".tif"
                        filename = SaveAs(filename)

                        If filename = "" Then
                            WriteToLog("ButtonAction", "User selected to cancel while choosing where to save")
                            ' Cancelling one prompt ends the whole run. Selected items not yet
                            ' reached are not processed, and the function returns 0.
                            m_frmProgress.Close()
                            m_frmProgress = Nothing
                            ButtonAction = 0 'Function return value must be set
                            Exit Function
                        End If
                        
                    End If

                    lastStep = 204

                    savename = m_saveManager.SaveEmailAsPDF(objOL)

                    ' On failure the email is categorized and then handed to MoveTheEmail. The
                    ' exception folder is Nothing unless exception moving is enabled and a folder
                    ' entry id is stored.
                    If savename = "" Then
                        WriteToLog("ButtonAction", "Failed to save email from explorer selection: " & objOL.Subject)
                        lastStep = 206
                        sMarkEmailCategoryValue = GetSetting(YSUtil_GetAppTitle, m_section, "PrintFailureCategory", "(none)")
                        WriteToLog("YSItemEvent", "MarkEmailCategoryValue: " & sMarkEmailCategoryValue)
                        If sMarkEmailCategoryValue <> "" And sMarkEmailCategoryValue <> "(none)" Then
                            objOL.Categories = sMarkEmailCategoryValue
                        End If

                        lastStep = 210
                        m_saveManager.MoveTheEmail(objOL, olExceptionFolder)

                    Else
                        'savename contains the full pathname to the file to be printed or emailed
                        'The file to be printed needs to be moved to a permanent location.  It is deleted in the autoprint process
                        lastStep = 212
                        ' If the generated file is missing, nothing below runs: no message, no
                        ' printing, no post-processing and no success category.
                        If My.Computer.FileSystem.FileExists(savename) Then
                            If filename <> "" Then
                                lastStep = 214
                                If My.Computer.FileSystem.FileExists(savename) Then
                                    bFileExists = True
                                    If savename <> filename Then
                                        ' The explorer path moves with overwrite, where the
                                        ' inspector path copies and deletes.
                                        My.Computer.FileSystem.MoveFile(savename, filename, bFileExists)
                                    End If
                                End If

                                iSuppressMessage = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionSuppressSuccessWanted", "0")
                                If iSuppressMessage = 0 Then
                                    'Display a message indicating the email was saved
                                    MsgBox(YSUtil_GetHelpForControl(m_langStrings, 236) & filename, MsgBoxStyle.OkOnly, m_friendlyName)
                                End If
                                WriteToLog("ButtonAction", "Successfully saved from explorer selection: " & savename)
                                WriteToLog("ButtonAction", "File moved to " & filename)
                                savename = filename
                            Else
                                iSuppressMessage = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionSuppressSuccessWanted", "0")
                                If iSuppressMessage = 0 Then
                                    'Display a message indicating the email was saved
                                    MsgBox(YSUtil_GetHelpForControl(m_langStrings, 236) & savename, MsgBoxStyle.OkOnly, m_friendlyName)
                                End If
                                WriteToLog("ButtonAction", "Successfully saved incoming email: " & objOL.Subject)
                                WriteToLog("ButtonAction", "File saved to " & savename)
                            End If

                            lastStep = 216
                            iPrintWanted = GetSetting(YSUtil_GetAppTitle, m_section, "PrintWanted", "0")
                            If iPrintWanted Then
                                WriteToLog("ButtonAction", "Printing: " & savename)
                                m_engine.YSSendMessageToModule("AutoPrint", "Print:" & savename)
                            End If

                            lastStep = 218
                            iExecuteWanted = GetSetting(YSUtil_GetAppTitle, m_section, "ExecuteWanted", "0")
                            If iExecuteWanted Then
                                ExecuteProgram(savename)
                            End If

                            lastStep = 220
                            If savename <> "" Then
                                iPostProcess = GetSetting(YSUtil_GetAppTitle, m_section, "PostProcess", m_optPostProcessing_unread)
                                If iPostProcess = m_optPostProcessing_read Then
                                    If objOL.UnRead Then
                                        objOL.UnRead = False
                                        objOL.Save()
                                    End If
                                ElseIf iPostProcess = m_optPostProcessing_unread Then
                                    If bUnReadWanted Then
                                        If objOL.UnRead = False Then
                                            objOL.UnRead = True
                                            objOL.Save()
                                        End If
                                    End If
                                ElseIf iPostProcess = m_optPostProcessing_delete Then
                                    'Disable YPFilterCheck function to prevent the double saving of this email
                                    SaveSetting(YSUtil_GetAppTitle, YSUtil_GetAppTitle, "YPTemporarilyDisabled", CStr(True))
                                    objOL.Delete()
                                    System.Windows.Forms.Application.DoEvents()
                                    SaveSetting(YSUtil_GetAppTitle, YSUtil_GetAppTitle, "YPTemporarilyDisabled", CStr(False))
                                    WriteToLog("SaveAttachment", "Deleting email")
                                End If

                                sMarkEmailCategoryValue = GetSetting(YSUtil_GetAppTitle, m_section, "PrintSuccessCategory", "(none)")
                                WriteToLog("YSItemEvent", "MarkEmailCategoryValue: " & sMarkEmailCategoryValue)
                                ' A deleted email (PostProcess 2) is gone and takes no category.
                                If sMarkEmailCategoryValue <> "" And sMarkEmailCategoryValue <> "(none)" And iPostProcess <> m_optPostProcessing_delete Then
                                    objOL.Categories = sMarkEmailCategoryValue
                                End If

                            End If
                        End If
                    End If

                    lastStep = 222
                    YSUtil_DestroyComObject(objOL)
                    objOL = Nothing

                End If
                YSUtil_DestroyComObject(objCurrItem)
                objCurrItem = Nothing

            Next

            m_frmProgress.Close()
            m_frmProgress = Nothing

        End If

        m_saveManager = Nothing

        ' 1 reports that the click was handled.
        ButtonAction = 1 'Function return value must be set
        Exit Function

ErrHandler:
        ' lastStep is the last checkpoint reached, not a source line number.
        YSUtil_MsgBox("Error occurred at line " & lastStep & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.ButtonAction")
        If m_frmProgress IsNot Nothing Then
            m_frmProgress.Close()
        End If
        m_frmProgress = Nothing
        ' An error always returns 0.
        ButtonAction = 0 'Function return value must be set
    End Function


    ' ----------------------------------------------------------------
    'Executed whenever the user clicks a menu option associated with the Add-In.
    Private Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSMenuAction
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever the user clicks a hotkey associated with the Add-In.
    Private Function YSHotkeyAction(ByRef theHotkey As KeyStroke) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSHotkeyAction
    End Function

    ' ----------------------------------------------------------------
    'Executed whenever the user selects an item, like mail item, that has been sent to this add-in for review.
    Private Function YSItemEvent(ByRef EventSelector As EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer Implements ElnetoInterfaceEngine.IModuleAPI.YSItemEvent
        On Error GoTo ErrHandler:

        Dim iAuto As Integer
        Dim olExceptionFolder As Outlook.Folder
        Dim objOL As Outlook.MailItem
        Dim filename As String
        Dim iPrintWanted As Integer
        Dim iExecuteWanted As Integer
        Dim iSaveAll As Integer
        Dim iPostProcess As Integer
        Dim bFilterCheck As Boolean
        Dim bUnReadWanted As Boolean
        Dim saveManager As IMS.IMSShared.CSaveManager
        Dim sMarkEmailCategoryValue As String

        ' Only inbox events are handled; all other selectors return 0 without doing anything.
        If EventSelector = EventSelectorType.FolderInboxEvent Then
            saveManager = New IMS.IMSShared.CSaveManager

            ' AutomaticMode is read again for every event. Turning it off stops saving even while
            ' the inbox subscription is still in place.
            iAuto = GetSetting(YSUtil_GetAppTitle, m_section, "AutomaticMode", "0")
            If iAuto Then
                ' When SaveAll is on, FilterCheck is skipped and every incoming email is saved.
                iSaveAll = GetSetting(YSUtil_GetAppTitle, m_section, "SaveAll", "0")
                If iSaveAll Then
                    bFilterCheck = True
                Else
                    bFilterCheck = saveManager.FilterCheck(item)
                End If

                If bFilterCheck Then
                    objOL = item

                    'Capture unread flag
                    bUnReadWanted = objOL.UnRead

                    ' The automatic path never prompts. The file stays where SaveEmailAsPDF put
                    ' it.
                    filename = saveManager.SaveEmailAsPDF(objOL)

                    If filename = "" Then
                        sMarkEmailCategoryValue = GetSetting(YSUtil_GetAppTitle, m_section, "PrintFailureCategory", "(none)")
                        WriteToLog("YSItemEvent", "MarkEmailCategoryValue: " & sMarkEmailCategoryValue)
                        If sMarkEmailCategoryValue <> "" And sMarkEmailCategoryValue <> "(none)" Then
                            item.Categories = sMarkEmailCategoryValue
                        End If

                        ' Failed automatic saves are handed to MoveTheEmail with the exception
                        ' folder, which is Nothing unless configured.
                        olExceptionFolder = GetExceptionFolder()
                        saveManager.MoveTheEmail(objOL, olExceptionFolder)
                    Else
                        'filename contains the full pathname to the file to be printed or emailed
                        'The file to be printed needs to be moved to a permanent location.  It is deleted in the autoprint process
                        WriteToLog("YSItemEvent", "Successfully saved (automatic) incoming email: " & objOL.Subject)

                        iPrintWanted = GetSetting(YSUtil_GetAppTitle, m_section, "PrintWanted", "0")
                        If iPrintWanted Then
                            WriteToLog("YSItemEvent", "Printing: " & filename)
                            m_engine.YSSendMessageToModule("AutoPrint", "Print:" & filename)
                        End If

                        iExecuteWanted = GetSetting(YSUtil_GetAppTitle, m_section, "ExecuteWanted", "0")
                        If iExecuteWanted Then
                            ExecuteProgram(filename)
                        End If

                        If filename <> "" Then
                            iPostProcess = GetSetting(YSUtil_GetAppTitle, m_section, "PostProcess", m_optPostProcessing_unread)
                            If iPostProcess = m_optPostProcessing_read Then
                                If objOL.UnRead Then
                                    objOL.UnRead = False
                                    objOL.Save()
                                End If
                            ElseIf iPostProcess = m_optPostProcessing_unread Then
                                If bUnReadWanted Then
                                    If objOL.UnRead = False Then
                                        objOL.UnRead = True
                                        objOL.Save()
                                    End If
                                End If
                            ElseIf iPostProcess = m_optPostProcessing_delete Then
                                'Disable YPFilterCheck function to prevent the double saving of this email
                                SaveSetting(YSUtil_GetAppTitle, YSUtil_GetAppTitle, "YPTemporarilyDisabled", CStr(True))
                                objOL.Delete()
                                System.Windows.Forms.Application.DoEvents()
                                SaveSetting(YSUtil_GetAppTitle, YSUtil_GetAppTitle, "YPTemporarilyDisabled", CStr(False))
                                WriteToLog("YSItemEvent", "Deleting email")
                            End If
                            sMarkEmailCategoryValue = GetSetting(YSUtil_GetAppTitle, m_section, "PrintSuccessCategory", "(none)")
                            WriteToLog("YSItemEvent", "MarkEmailCategoryValue: " & sMarkEmailCategoryValue)
                            ' A deleted email (PostProcess 2) is gone and takes no category.
                            If sMarkEmailCategoryValue <> "" And sMarkEmailCategoryValue <> "(none)" And iPostProcess <> m_optPostProcessing_delete Then
                                item.Categories = sMarkEmailCategoryValue
                            End If
                        End If
                    End If
                    saveManager = Nothing
                    objOL = Nothing
                Else
                    WriteToLog("YSItemEvent", "Failed filter check for email: " & item.Subject)
                End If
            End If
            saveManager = Nothing
        End If
        Exit Function
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.YSItemEvent")
    End Function

    ' ----------------------------------------------------------------
    'Called to return the exception folder to which invalid emails are moved.
    Private Function GetExceptionFolder() As Outlook.Folder
        Dim iMove As Integer
        Dim exceptionFolder As Outlook.Folder = Nothing
        Dim sEntryId As String
        Dim sStoreId As String

        ' If exception moving is off or no entry id is stored, Nothing is returned.
        iMove = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionMoveWanted", "0")
        If iMove Then
            sEntryId = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionFolderEntryId", "")
            sStoreId = GetSetting(YSUtil_GetAppTitle, m_section, "ExceptionFolderStoreId", "")

            If sEntryId <> "" Then
                exceptionFolder = m_engine.YSGetFolder(sEntryId, sStoreId)
            End If
        End If
        GetExceptionFolder = exceptionFolder
    End Function

    ' ----------------------------------------------------------------
    Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
        ' Every log line goes through the engine, tagged with this add-in.
        m_engine.WriteToLog(Me, functionName, msg)
    End Sub

    ' ----------------------------------------------------------------
    Private Sub m_saveManager_Progress(workingOnFilename As String) _
            Handles m_saveManager.Progress
        On Error GoTo ErrHandler:
        If m_frmProgress Is Nothing Then
            m_frmProgress = New frmProgress
        End If

        ' A form that has been closed after Show is disposed and cannot be shown again, so a new
        ' one is made.
        If m_frmProgress.IsDisposed = True Then
            m_frmProgress = Nothing  'Needed in case it was closed
            m_frmProgress = New frmProgress
        End If

        m_frmProgress.lblEmailAddress.Text = workingOnFilename
        ' The form is shown on the first event; after that it is only repainted, so the new label
        ' text appears while the save runs.
        If m_frmProgress.Visible = True Then
            m_frmProgress.Refresh()
        Else
            m_frmProgress.Show()
        End If

        Exit Sub
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.saveManager.Progress")
    End Sub

    ' ----------------------------------------------------------------
    Private Function CreateTestPDF() As Boolean
        On Error GoTo ErrHandler:

        Dim tempFile As String
        Dim filename As String
        Dim objWordApp As Word.Application
        Dim objWord As Word.Document
        Dim lastStep As Integer

        CreateTestPDF = False
        lastStep = 4

        ' The test needs PDFTest.docx in the add-in's own folder.
        filename = My.Application.Info.DirectoryPath & "\PDFTest.docx"
        If Not My.Computer.FileSystem.FileExists(filename) Then
            MsgBox(YSUtil_GetHelpForControl(m_langStrings, 237) & filename, MsgBoxStyle.OkOnly, m_friendlyName)
            YSUtil_MsgBox("Error occurred: Testing system failed to find " & filename, MsgBoxStyle.OkOnly, m_friendlyName)
            Exit Function
        End If

        lastStep = 6
        objWordApp = New Word.Application
        ' Opened read-only, without conversion prompts and without adding the file to the recent
        ' files list.
        objWord = objWordApp.Documents.Open(filename, False, True, False, Visible:=True)

        If Not (objWord Is Nothing) Then

            lastStep = 12
            'Insert email into outlook for save as pdf
            tempFile = My.Computer.FileSystem.GetTempFileName
            ' GetTempFileName creates an empty .tmp file. Changing the extension to .pdf gives a
            ' different path, so the existence check below sees only the PDF Word wrote.
            tempFile = tempFile.Replace(".tmp", ".pdf")

            WriteToLog("CreateTestPDF", "Saving to " & tempFile)

            lastStep = 14
            objWord.SaveAs(FileName:=tempFile, FileFormat:=Word.WdSaveFormat.wdFormatPDF, AddToRecentFiles:=False)

            objWord.Close(False)
            objWord = Nothing
            ' Word is quit only when it has no other documents open, so documents the user has
            ' open are not closed.
            If objWordApp.Documents.Count = 0 Then objWordApp.Quit(False)
            objWordApp = Nothing

            'Verify the filename exists
            If My.Computer.FileSystem.FileExists(tempFile) Then
                CreateTestPDF = True
                WriteToLog("CreateTestPDF", "Successfully created " & tempFile)
            Else
                WriteToLog("CreateTestPDF", "Error occurred: Failed to create " & tempFile)
            End If

        End If
        Exit Function
ErrHandler:
        YSUtil_MsgBox("Error occurred at line " & lastStep & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.CreateTestPDF")
        ' The document is closed and, as above, the Word started here is quit when it holds no
        ' other document, so no hidden Word is left running.
        If Not (objWord Is Nothing) Then objWord.Close(False)
        If Not (objWordApp Is Nothing) AndAlso objWordApp.Documents.Count = 0 Then objWordApp.Quit(False)
    End Function

    ' ----------------------------------------------------------------
    Public Function SaveAs(ByRef savePath As String) As String
        On Error GoTo ErrHandler:

        ' An empty result means the user cancelled or an error occurred; callers stop the save on
        ' it.
        SaveAs = ""

        Dim saveAsDlg As System.Windows.Forms.SaveFileDialog
        Dim MRUPath As String = GetSetting(YSUtil_GetAppTitle, m_section, "SaveAsMRUPath", "")
        Dim savepathdir = IO.Path.GetDirectoryName(savePath)
        Dim savepathfilename = IO.Path.GetFileName(savePath)

        saveAsDlg = New System.Windows.Forms.SaveFileDialog
        ' A name typed without an extension gets one added.
        saveAsDlg.AddExtension = True
        ' Folders that do not exist are rejected in the dialog.
        saveAsDlg.CheckPathExists = True
        saveAsDlg.DefaultExt = "tif"
        saveAsDlg.FileName = savepathfilename
        saveAsDlg.Filter = YSUtil_GetHelpForControl(m_langStrings, 238) 'Support filters based on the selected file types
        saveAsDlg.Title = YSUtil_GetHelpForControl(m_langStrings, 239)

        ' A remembered folder takes precedence. The suggested name's own folder is used only when
        ' none has been stored.
        If MRUPath <> "" Then
            saveAsDlg.InitialDirectory = MRUPath
        Else
            saveAsDlg.InitialDirectory = savepathdir
        End If

        If saveAsDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            SaveAs = saveAsDlg.FileName

            ' The folder of the chosen file is remembered for the next prompt.
            MRUPath = IO.Path.GetDirectoryName(saveAsDlg.FileName)
            SaveSetting(YSUtil_GetAppTitle, m_section, "SaveAsMRUPath", MRUPath)
        End If

        Exit Function
ErrHandler:
        ' On error the result is also empty, so callers treat it as a cancel.
        SaveAs = "" 'Return value must be assigned
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.SaveAs")
    End Function

End Class
