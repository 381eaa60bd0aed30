' Lets the user choose Outlook folders, keeps that choice in the application's registry settings,
' and on request walks every mail item in those folders, saving each one through CSaveManager. On
' load the form fills its text from localized strings and resolves the Outlook application, either
' from the setter or from the engine. InitializeIt then reads the saved folders into
' m_synchronizeFolderList and LoadIt shows their names. The folder-pick buttons redraw that list,
' and OK writes it back with SaveIt. The process button reads its options from settings and runs
' filter, save, exception, print and execute steps per item, checking m_keepGoing (cleared by
' Cancel) after each item and folder.
Imports IMS.IMSShared
Imports Microsoft.Office.Interop
Imports ElnetoInterfaceEngine
Imports ElnetoShared

Partial Class frmProcessNow
    ''' <summary>
    ''' Set once through OutlookApplication or in Load from Engine.olApp, and created in
    ''' cmdProcessNow_Click if it is still Nothing when a run starts.
    ''' </summary>
    Private m_olApp As Outlook.Application
    Private m_engine As IEngineAPI
    ''' <summary>
    ''' One-based Collection of CFolder shared by InitializeIt, the folder pickers, LoadIt, SaveIt
    ''' and the processing loop. Load creates it before InitializeIt fills it, and it is Nothing
    ''' again after the form closes.
    ''' </summary>
    Private m_synchronizeFolderList As Collection

    ''' <summary>
    ''' Declared WithEvents so its Progress event reaches m_saveManager_Progress. A new instance is
    ''' made for each run and dropped at the end of the run or in its error handler.
    ''' </summary>
    Private WithEvents m_saveManager As CSaveManager

    Private Const m_demoLimit As Integer = 10
    Private m_demoCount As Integer
    ''' <summary>
    ''' Set True at the start of each run and cleared only by cmdCancel_Click. The loops test it
    ''' after every item and after every folder, so a cancel ends the run at the next test rather
    ''' than immediately.
    ''' </summary>
    Private m_keepGoing As Boolean
    ''' <summary>
    ''' Filled in Load and read by numeric id through YSUtil_GetHelpForControl for every caption,
    ''' label and message on the form.
    ''' </summary>
    Private m_langStrings As Collection

    Public Property Engine() As IEngineAPI
        Get
            Return m_engine
        End Get
        Set(ByVal Value As IEngineAPI)
            m_engine = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts a value only while m_olApp is Nothing, so later assignments are ignored. Because
    ''' cmdOK_Click and FormClosed reset m_olApp to Nothing, the setter accepts a new value again
    ''' after either of them.
    ''' </summary>
    Public WriteOnly Property OutlookApplication() As Outlook.Application
        Set(ByVal Value As Outlook.Application)
            If m_olApp Is Nothing Then
                m_olApp = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hands the shared folder list to the picker with False as the selection flag. When the picker
    ''' returns True, LoadIt redraws the list box from m_synchronizeFolderList. Nothing is written
    ''' to the registry here; that waits for OK.
    ''' </summary>
    Private Sub cmdSingleFolder_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdSingleFolder.Click
        On Error GoTo ErrorHandler
        Dim exp As CExtendedMAPIProperties
        Dim helpString As String
        Dim olApp As Outlook.Application = m_olApp

        exp = New CExtendedMAPIProperties

        'get the list of folders - this was added because we cannot guarantee that because we are going through an
        'outlook add-in that the store id and entry id stay the same from one interop interval to the next
        'if ENTRYID changes all one-offs go away.
        helpString = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 184)
        With exp
            If .PickOutlookFolders(olApp, False, m_synchronizeFolderList, helpString) Then
                Call LoadIt()
            End If
        End With

ExitHere:
        exp = Nothing
        olApp = Nothing
        Exit Sub

' Any error is shown in a message box and cleared, and Resume ExitHere still releases the local
' references before leaving.
ErrorHandler:
        Call CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, _
            "IMS.ProcessNow.ChooseSingleFolder")
        Err.Clear()
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Same flow as cmdSingleFolder_Click, but it passes True where that handler passes False, and
    ''' it uses its own caption in the error box.
    ''' </summary>
    Private Sub cmdMultiFolders_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdMultiFolder.Click
        On Error GoTo ErrorHandler
        Dim exp As CExtendedMAPIProperties
        Dim helpString As String
        Dim olApp As Outlook.Application = m_olApp

        exp = New CExtendedMAPIProperties

        'get the list of folders - this was added because we cannot guarantee that because we are going through an
        'outlook add-in that the store id and entry id stay the same from one interop interval to the next
        'if ENTRYID changes all one-offs go away.
        helpString = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 184)
        With exp
            If .PickOutlookFolders(olApp, True, m_synchronizeFolderList, helpString) Then
                Call LoadIt()
            End If
        End With

ExitHere:
        exp = Nothing
        olApp = Nothing
        Exit Sub

ErrorHandler:
        Call CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, _
            "IMS.ProcessNow.ChooseMultiFolder")
        Err.Clear()
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Reads the saved count first, then the Name, EntryId and StoreId entries for indexes 1 to
    ''' that count, and appends each CFolder to the list. For example, a count of "2" reads
    ''' ProcessNowFolderName1 and ProcessNowFolderName2, and a missing entry comes back as "". It
    ''' appends without clearing, so Load creates a fresh list just before calling it.
    ''' </summary>
    Private Sub InitializeIt()
        Dim i As Integer
        Dim af As CFolder
        Dim cnt As Integer

        'fill from registry
        cnt = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderCount", "0"))
        For i = 1 To cnt
            af = New CFolder
            af.Name = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderName" & CStr(i), "")
            af.EntryId = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderEntryId" & CStr(i), "")
            af.StoreId = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderStoreId" & CStr(i), "")
            m_synchronizeFolderList.Add(af)
            af = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Clears the list box and adds each folder name in collection order, so the display always
    ''' mirrors m_synchronizeFolderList exactly.
    ''' </summary>
    Private Sub LoadIt()
        Dim i As Integer
        Dim af As CFolder

        lstFolderName.ColumnHeaders = False
        lstFolderName.ExtendRightColumn = True
        lstFolderName.ClearItems()
        'add strings for folders
        For i = 1 To m_synchronizeFolderList.Count()
            af = m_synchronizeFolderList(i)
            lstFolderName.AddItem(af.Name)
            af = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Writes the count, then entries 1 to Count. If three folders were saved earlier and one is
    ''' saved now, the entries for index 2 and 3 stay in the registry. InitializeIt reads only up to
    ''' the stored count, so they are ignored.
    ''' </summary>
    Private Sub SaveIt()
        Dim i As Integer
        Dim af As CFolder

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderCount", CStr(m_synchronizeFolderList.Count()))
        For i = 1 To m_synchronizeFolderList.Count()
            af = m_synchronizeFolderList(i)
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderName" & CStr(i), af.Name)
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderEntryId" & CStr(i), af.EntryId)
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ProcessNowFolderStoreId" & CStr(i), af.StoreId)
            af = Nothing
        Next
    End Sub

    ''' <summary>
    ''' This is the only path that persists the folder choice. Closing with Escape or the window's
    ''' close box goes through FormClosed, which does not call SaveIt.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
        SaveIt()
        m_saveManager = Nothing
        m_olApp = Nothing
        m_engine = Nothing
        Close()
    End Sub

    ''' <summary>
    ''' Runs the whole pass on the UI thread. lastLine is only a marker reported by the error
    ''' handler to show roughly where a failure happened; its values are labels and do not follow
    ''' code order.
    ''' </summary>
    Private Sub cmdProcessNow_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdProcessNow.Click
        On Error GoTo ErrorHandler
        Dim folder As Outlook.MAPIFolder
        Dim itm As Object
        Dim items As Outlook.Items
        Dim olMail As Outlook.MailItem
        Dim olNS As Outlook.NameSpace
        Dim totalFolderCount As Integer
        Dim folderName As String
        Dim folderEntryId As String
        Dim folderStoreId As String
        Dim folderIterator As Integer
        Dim itemIndex As Integer
        Dim itemIterator As Integer
        Dim savedFilename As String
        Dim postProcessChoice As Integer
        Dim theExceptionFolder As Outlook.Folder
        Dim iMimicOutlookFolders As Integer
        Dim savePath As String
        Dim folderSavePath As String
        Dim folderPathName As String
        Dim passedCleanCheck As Boolean
        Dim readWriteChange As Integer
        Dim automaticRename As Integer
        Dim lastLine As Integer
        Dim totalItemCount As Integer
        Dim saveAllEmails As Integer
        Dim setCategoryAsWanted As Boolean
        Dim execute As Integer

        folderSavePath = ""

        lastLine = 2
        ' Falls back to starting its own Outlook instance when neither the setter nor the engine
        ' supplied one.
        If m_olApp Is Nothing Then
            lastLine = 3
            m_olApp = New Outlook.Application()
        End If
        olNS = m_olApp.GetNamespace("MAPI")

        m_saveManager = New CSaveManager
        lastLine = 6

        'Save All overrides Read/Unread/Flagged filters
        saveAllEmails = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "SaveAll", "1"))

        lastLine = 8
        postProcessChoice = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "PostProcess", CStr(GlobalShared.m_optPostProcessing_unread)))

        lastLine = 10
        ' Nonzero makes each folder save into its own subdirectory that mirrors the Outlook folder
        ' path; zero sends everything to savePath.
        iMimicOutlookFolders = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ImitateOutlookFolders", "0"))

        lastLine = 12
        ' The default is the user's default folder plus "Saved PDFs\".
        savePath = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "SavePath", CYSUtil.YSUtil_GetUserDefaultFolder(False) & "Saved PDFs\")

        lastLine = 20
        automaticRename = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "AutomaticRename", "1"))

        Call GlobalShared.WriteToLog("ProcessNow", "Save All: " & CStr(saveAllEmails))
        Call GlobalShared.WriteToLog("ProcessNow", "Post Pocessing (read, unread, delete): " & CStr(postProcessChoice))
        Call GlobalShared.WriteToLog("ProcessNow", "Mimic Outlook Folders: " & CStr(iMimicOutlookFolders))
        Call GlobalShared.WriteToLog("ProcessNow", "Root Save Path: " & savePath)
        Call GlobalShared.WriteToLog("ProcessNow", "Read write change (none, ro, rw): " & CStr(readWriteChange))
        Call GlobalShared.WriteToLog("ProcessNow", "Automatic Rename: " & CStr(automaticRename))

        ' Disables Process and enables Cancel for the run. The no-folder exit, the normal end and
        ' the error handler each restore both buttons.
        m_keepGoing = True
        cmdProcessNow.Enabled = False
        cmdCancel.Enabled = True
        totalFolderCount = m_synchronizeFolderList.Count
        lastLine = 24
        ' With no folders chosen, the user is told, the event is logged, the buttons are reset and
        ' the method returns before any folder is touched.
        If (totalFolderCount = 0) Then
            Call MsgBox(CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 185), MsgBoxStyle.OkOnly, _
                "Imaging Made Simple")
            Call GlobalShared.WriteToLog("ProcessNow", "No Outlook folders chosen")
            cmdProcessNow.Enabled = True
            cmdCancel.Enabled = False
            Exit Sub
        End If

        lastLine = 26

        olNS = m_olApp.GetNamespace("MAPI")
        For folderIterator = 1 To totalFolderCount
            ' Read late-bound from each CFolder, one-based to match the Collection.
            folderName = CStr(m_synchronizeFolderList.Item(folderIterator).Name)
            folderEntryId = CStr(m_synchronizeFolderList.Item(folderIterator).EntryID)
            folderStoreId = CStr(m_synchronizeFolderList.Item(folderIterator).StoreID)

            lastLine = 28
            'get a handle to the folder
            On Error Resume Next
            ' Under Resume Next, a failed lookup leaves folder as Nothing. The entry id alone is
            ' tried first, then the entry id together with the store id. A folder that is still
            ' Nothing is logged and skipped instead of ending the run.
            folder = olNS.GetFolderFromID(folderEntryId)

            If (folder Is Nothing) Then
                If (folderStoreId <> "") Then
                    folder = olNS.GetFolderFromID(folderEntryId, folderStoreId)
                End If
                If folder Is Nothing Then
                    Call GlobalShared.WriteToLog("ProcessNow", "Could not find folder " & folderName & ".  Skipping it...")
                End If
            End If
            Err.Clear()
            ' Turns normal error handling back on once the tolerant lookup is done.
            On Error GoTo ErrorHandler

            lastLine = 30
            If folder IsNot Nothing Then
                ' Only folders whose default item type is mail or post are processed; any other
                ' folder is passed over without a log line.
                If (folder.DefaultItemType = Outlook.OlItemType.olMailItem) _
                    Or (folder.DefaultItemType = Outlook.OlItemType.olPostItem) _
                        Then
                    ' Example: with savePath "D:\Saved\" and FolderPath returning "Mailbox\Inbox",
                    ' folderSavePath becomes "D:\Saved\Mailbox\Inbox\" and YSUtil_MakeFullPath is
                    ' called on it. If FolderPath returns "", only the folder's own name is
                    ' appended.
                    If iMimicOutlookFolders <> 0 Then
                        lastLine = 322
                        folderPathName = FolderPath(folder)
                        lastLine = 324
                        If folderPathName <> "" Then
                            folderSavePath = savePath & folderPathName & "\"
                        Else
                            lastLine = 326
                            folderSavePath = savePath & folder.Name & "\"
                        End If
                        lastLine = 328
                        CYSUtil.YSUtil_MakeFullPath(folderSavePath)
                    Else
                        folderSavePath = savePath
                    End If

                    lastLine = 34
                    items = folder.Items
                    lastLine = 35
                    ProgressBar1.Minimum() = 1
                    lastLine = 36
                    ' Maximum is kept at least 2 so it stays above Minimum 1 even for a folder
                    ' with zero or one item. itemIterator runs from 1 upward, so each Value stays
                    ' in range.
                    If (items.Count <= 1) Then
                        ProgressBar1.Maximum() = 2
                    Else
                        ProgressBar1.Maximum() = items.Count
                    End If
                    itemIterator = 1

                    lblFolder.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 186) & _
                        CStr(folderIterator) & CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 187) & _
                        CStr(totalFolderCount) & ": " & folder.Name
                    ' Lets the new folder label paint and any pending window messages be handled
                    ' before the item loop starts.
                    System.Windows.Forms.Application.DoEvents()

                    setCategoryAsWanted = False

                    If folder.Name = "Sent Items" Then
                        setCategoryAsWanted = True
                    End If

                    Call GlobalShared.WriteToLog("ProcessNow", "Folder " & folderIterator & " of " & totalFolderCount & ": " & folder.Name)

                    lastLine = 38
                    totalItemCount = items.Count
                    Call GlobalShared.WriteToLog("ProcessNow", "Preparing to roll through " & totalItemCount & " items")
                    ' Counts down so that lower indexes stay valid if an item leaves the folder
                    ' during the pass, for example through MoveTheEmail. itemIterator counts up
                    ' separately to drive the progress bar.
                    For itemIndex = totalItemCount To 1 Step -1
                        itm = items.Item(itemIndex)
                        lastLine = 39
                        ProgressBar1.Value() = itemIterator
                        lastLine = 40
                        Call GlobalShared.WriteToLog("ProcessNow", "Item " & itemIndex & " of " & totalItemCount & ": " & itm.Subject)

                        ' Items that are not MailItem are only logged by the line above and are
                        ' otherwise skipped.
                        If CYSUtil.OutlookTypeName(itm) = "MailItem" Then
                            olMail = DirectCast(itm, Outlook.MailItem)
                            ' A nonzero SaveAll setting bypasses FilterCheck, so every mail item
                            ' goes on to the save step.
                            If saveAllEmails Then
                                passedCleanCheck = True
                            Else
                                lastLine = 42
                                passedCleanCheck = m_saveManager.FilterCheck(olMail)
                            End If
                            If passedCleanCheck Then
                                lastLine = 44
                                ' An empty returned filename is treated as a failed save and
                                ' routes the email to the exception category and move steps.
                                savedFilename = m_saveManager.SaveEmailAsPDF(olMail)
                                If (savedFilename = "") Then
                                    ' Save failed
                                    'First check to see if we should assign an exception category to the Email item
                                    lastLine = 46
                                    ' A nonzero ExceptionCategoryWanted setting turns on tagging
                                    ' of emails whose save failed.
                                    execute = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ExceptionCategoryWanted", "0"))
                                    If (execute) Then
                                        Dim exceptionCategory As String
                                        Dim categoryList As String
                                        Dim changeMade As Boolean

                                        exceptionCategory = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ExceptionCategory", "")


                                        If exceptionCategory <> "" Then
                                            'set the category
                                            categoryList = olMail.Categories()
                                            changeMade = False
                                            ' Categories is a "; "-separated list. The new
                                            ' category is appended only when it is not already
                                            ' one of its names, and Save is called only when
                                            ' something changed, so already-tagged emails are not
                                            ' rewritten.
                                            If categoryList = "" Then
                                                olMail.Categories() = exceptionCategory
                                                changeMade = True
                                            Else
                                                ' Example: "Red; Blue" becomes "Red;Blue", which
                                                ' splits into Red and Blue. Adding "Blue" finds a
                                                ' match, so nothing changes and there is no Save.
                                                ' Adding "Green" yields "Red; Blue; Green". The
                                                ' match is exact and case-sensitive.
                                                If Array.IndexOf(Split(categoryList.Replace("; ", ";"), ";"), exceptionCategory) < 0 Then
                                                    olMail.Categories() = categoryList & "; " & exceptionCategory
                                                    changeMade = True
                                                End If
                                            End If

                                            If changeMade = True Then
                                                'save
                                                lastLine = 48
                                                olMail.Save()
                                            End If

                                        End If
                                    End If

                                    'now move the email, if wanted, to the exception folder
                                    lastLine = 50
                                    ' GetExceptionFolder returns Nothing when moving is turned off
                                    ' or not configured. Its result is passed to MoveTheEmail
                                    ' either way.
                                    theExceptionFolder = GetExceptionFolder()

                                    m_saveManager.MoveTheEmail(olMail, theExceptionFolder)
                                Else
                                    Dim printWanted As Integer

                                    Call GlobalShared.WriteToLog("ProcessNow", "Successfully saved incoming email: " & olMail.Subject)
                                    printWanted = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "PrintWanted", "0"))
                                    If (printWanted) Then
                                        Call GlobalShared.WriteToLog("YSItemEvent", "Printing: " & savedFilename)
                                        ' Asks the engine to send the saved file's path, prefixed
                                        ' with "Print:", to the AutoPrint module.
                                        m_engine.YSSendMessageToModule("AutoPrint", "Print:" & savedFilename)
                                    End If
                                    ' ExecuteWanted works independently of PrintWanted; when
                                    ' nonzero, the saved file is handed to
                                    ' GlobalShared.ExecuteProgram.
                                    execute = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ExecuteWanted", "0"))
                                    If (execute) Then
                                        lastLine = 52
                                        Call GlobalShared.ExecuteProgram(savedFilename)
                                    End If
                                End If
                            Else
                                'failed filter check
                                Call GlobalShared.WriteToLog("ProcessNow", "MailItem failed filter check: '" & olMail.Subject & "'")
                            End If
                            ' Runs for every mail item whatever the outcome, so the COM reference
                            ' for each email is released before the next item is fetched.
                            Call CYSUtil.YSUtil_DestroyComObject(olMail)
                            olMail = Nothing
                        End If
                        lastLine = 56
                        itm = Nothing

                        'test for user cancel
                        lastLine = 62
                        ' Checked once per item, so a cancel leaves the current folder partly
                        ' processed.
                        If Not m_keepGoing Then
                            Call GlobalShared.WriteToLog("ProcessNow", "KeepGoing: " & CStr(m_keepGoing))
                            Exit For
                        End If

                        'end of loop action
                        lastLine = 64
                        itemIterator = itemIterator + 1
                    Next itemIndex
                    lastLine = 68
                    ' items.Count here may be lower than totalItemCount if emails were moved out
                    ' during the pass.
                    Call GlobalShared.WriteToLog("ProcessNow", "Completed rolling through " & items.Count & " items")
                    items = Nothing
                End If
                ' Resetting folder matters for the next lookup: under Resume Next a failed
                ' GetFolderFromID leaves the variable unchanged, and the skip test depends on it
                ' being Nothing.
                folder = Nothing
            End If
            'end of loop action
            lastLine = 42
            ' A cancel also stops the remaining folders. The run still falls through to the
            ' completion label and message below.
            If Not m_keepGoing Then
                Call GlobalShared.WriteToLog("ProcessNow", "keepGoing: " & CStr(m_keepGoing))
                Exit For
            End If
        Next folderIterator

        lblFolder.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 188)
        System.Windows.Forms.Application.DoEvents()

        Call MsgBox(CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 189), MsgBoxStyle.OkOnly, _
            "Imaging Made Simple" & CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 190))
        ' m_engine is kept for the next run in this form; it is released when the form closes.
        cmdProcessNow.Enabled = True
        cmdCancel.Enabled = False
        m_saveManager = Nothing
        olNS = Nothing
        itm = Nothing
        items = Nothing
        Exit Sub

' Ends the run with no Resume. It restores the buttons and drops the save manager, and the message
' includes the lastLine marker.
ErrorHandler:
        cmdProcessNow.Enabled = True
        cmdCancel.Enabled = False
        m_saveManager = Nothing
        Call CYSUtil.YSUtil_MsgBox("Error occurred.  LastLineNumber: " & lastLine & ";  Reason: " & _
            Err.Description, MsgBoxStyle.OkOnly, "ProcessNow")
    End Sub

    ''' <summary>
    ''' Returns Nothing unless ExceptionMoveWanted is nonzero and an ExceptionFolderEntryId is
    ''' stored; otherwise the engine resolves the folder from its entry and store ids. On an error
    ''' it shows a message and returns whatever was resolved so far.
    ''' </summary>
    Private Function GetExceptionFolder() As Outlook.Folder
        On Error GoTo ErrorHandler
        Dim exceptionFolder As Outlook.Folder = Nothing
        Dim execute As Integer

        execute = CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ExceptionMoveWanted", "0"))

        If (execute) Then
            Dim folderEntryId As String
            Dim folderStoreId As String

            folderEntryId = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ExceptionFolderEntryId")
            folderStoreId = GetSetting(CYSUtil.YSUtil_GetAppTitle, "IMS", "ExceptionFolderStoreId")

            If folderEntryId <> "" Then
                exceptionFolder = m_engine.YSGetFolder(folderEntryId, folderStoreId)
            End If
        End If
        Return exceptionFolder

ErrorHandler:
        Call CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.GetExceptionFolder")
        Return exceptionFolder
    End Function

    ''' <summary>
    ''' Returns "" for any object that is not a folder, and also on any error. When the first
    ''' character of the Outlook version string is "1", it uses the FolderPath property and strips
    ''' leading backslashes, so "\\Mailbox\Inbox" becomes "Mailbox\Inbox". In every other case it
    ''' recurses up through Parent until the parent is not a folder, joining each name after
    ''' normalizing it with "-", which gives "Mailbox\Inbox" with the top-level name first.
    ''' </summary>
    Private Function FolderPath(ByRef olFolderItem As Object) As String
        On Error GoTo ErrorHandler
        Const cpath_Separator As String = "\"
        Dim path As String
        Dim retVal As String

        'by default return the null string
        retVal = ""

        If olFolderItem.[Class] = Outlook.OlObjectClass.olFolder Then
            If Microsoft.VisualBasic.Left(m_olApp.Version, 1) = "1" Then
                path = olFolderItem.FolderPath
                'strip off leading '\'
                While Microsoft.VisualBasic.Left(path, 1) = "\"
                    path = Microsoft.VisualBasic.Right(path, Len(path) - 1)
                End While
            Else
                If olFolderItem.Parent.[Class] = Outlook.OlObjectClass.olFolder Then
                    path = FolderPath(olFolderItem.Parent) & cpath_Separator & _
                        CYSUtil.YSUtil_NormalizePath(olFolderItem.Name, "-")
                Else
                    path = CYSUtil.YSUtil_NormalizePath(olFolderItem.Name, "-")
                End If
            End If

            FolderPath = path
            Exit Function
        End If

        FolderPath = retVal
        Exit Function
ErrorHandler:
        FolderPath = retVal
        Exit Function
    End Function

    ''' <summary>
    ''' The order matters: strings load before controls are captioned, and the folder list is
    ''' created before InitializeIt appends to it. If there is neither an Outlook object nor an
    ''' engine, the user is warned but loading continues with m_olApp still Nothing.
    ''' </summary>
    Private Sub frmProcessNow_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        'load form controls with localized strings
        CYSUtil.YSUtil_LoadLanguageStrings(m_langStrings, "IMS")

        'change all of the controls
        Call SetControlsWithLocalStrings()

        If m_olApp Is Nothing Then
            If m_engine Is Nothing Then
                Call CYSUtil.YSUtil_MsgBox("Error occurred.  No valid Outlook object was found.", _
                    MsgBoxStyle.OkOnly, "ProcessNow.Load")
            Else
                m_olApp = Engine.olApp
            End If
        End If

        lstFolderName.ClearItems()
        m_synchronizeFolderList = New Collection

        Call InitializeIt()
        Call LoadIt()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Releases the shared references only. Folder changes since the last OK are not saved.
    ''' </summary>
    Private Sub frmProcessNow_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        m_synchronizeFolderList = Nothing
        m_olApp = Nothing
        m_engine = Nothing
        m_langStrings = Nothing
    End Sub

    ''' <summary>
    ''' Sets only the fixed captions; lblFolder and lblDetails are overwritten later during a run.
    ''' </summary>
    Private Sub SetControlsWithLocalStrings()
        'just do static text
        Me.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 100)

        With Me
            .Label1.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 101)
            .Frame2.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 102)
            .lblDetails.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 103)
            .cmdProcessNow.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 104)
            .Label3.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 105)
            .Frame1.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 106)
            .lblFolder.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 107)
            .cmdOK.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 108)
            .cmdSingleFolder.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 270)
            .cmdMultiFolder.Text = CYSUtil.YSUtil_GetHelpForControl(m_langStrings, 282)
        End With
    End Sub

    ''' <summary>
    ''' Escape (27) closes the form without saving. A key code of 0 is marked handled.
    ''' </summary>
    Private Sub frmProcessNow_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 27 Then
            Close()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Refresh repaints the detail label at once, because the processing loop holds the UI thread
    ''' while the save manager works.
    ''' </summary>
    Private Sub m_saveManager_Progress(ByVal workingOnFilename As String) Handles m_saveManager.Progress
        lblDetails.Text = workingOnFilename
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Only sets the flag; the running loop stops at its next m_keepGoing test.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        m_keepGoing = False
        Call GlobalShared.WriteToLog("cmdCancel", "Cancel requested...")
    End Sub
End Class
