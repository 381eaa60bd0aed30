' Turns an Outlook email and its attachments into multi-page TIFF images with XML index files, in
' a save folder chosen from registry settings. SaveEmailAsPDF is the entry point: it saves the
' mail as MHTML through a shared RDO session, opens that in a shared Word instance, reshapes it
' and saves it as a PDF, then has SaveAttachmentsAsPDF convert each attachment by extension into
' temporary PDFs. The converters append to four shared lists: converted PDFs with their original
' names, and raw failed files with theirs. SaveEmailAsPDF resets those lists before each mail and
' drops them after it. The PDFs are then merged or rasterised with PDFOne into TIFFs, XML indexes
' are written, and the temporary files are deleted.
Imports System.IO
Imports System.Text.RegularExpressions

Imports C1.C1Zip

Imports ElnetoShared
Imports ElnetoShared.CYSUtil
Imports ElnetoInterfaceEngine

Imports Redemption
Imports Gnostice.PDFOne
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Word = Microsoft.Office.Interop.Word
Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Publisher = Microsoft.Office.Interop.Publisher


Namespace IMSShared
Partial Public Class CSaveManager
    ''' <summary>
    ''' Registry section passed to every GetSetting and SaveSetting call in this class, and the
    ''' prefix of most message box captions, so changing it moves where all options are read from
    ''' and written to.
    ''' </summary>
    Private m_section As String = "IMS"
#Region "Members"
    ''' <summary>
    ''' Created on first need by SaveEmailAsPDF or FetchMailboxOwnerName from the mail's own Outlook
    ''' session, then reused for every later mail. SaveMSGAsPDF and FillDocInfo use it without
    ''' creating it, so they rely on one of those two having run first.
    ''' </summary>
    Private m_RDOSession As RDOSession
    ''' <summary>
    ''' One Word instance, created on first need by SaveEmailAsPDF or SaveMSGAsPDF and kept for
    ''' later mails. SaveDOCAsPDF, SaveTXTAsPDF and PrependAccountName use it without creating it;
    ''' they are only reached from inside SaveEmailAsPDF after it exists.
    ''' </summary>
    Private m_wordApp As Word.Application
    ''' <summary>
    ''' Paths of the temporary PDFs made from attachments, in the order they were converted. Each
    ''' converter appends here on success, and SaveEmailAsPDF merges, rasterises and finally deletes
    ''' every entry.
    ''' </summary>
    Private m_listOfAttachments As ArrayList
    ''' <summary>
    ''' Original attachment names, paired by index with m_listOfAttachments. Merge bookmarks,
    ''' attachment TIFF names and the XML index all read index i of both lists, so names must be
    ''' added in the same order as the PDFs; the Insert calls for messages and zips keep that order
    ''' when one attachment yields several PDFs.
    ''' </summary>
    Private m_listOfOriginalAttachments As ArrayList
    ''' <summary>
    ''' Temporary raw copies of attachments that were not converted. They can be embedded as file
    ''' attachments in the merged PDF, and are deleted at the end of SaveEmailAsPDF.
    ''' </summary>
    Private m_listOfFailedAttachments As ArrayList
    ''' <summary>
    ''' Original names of the failed attachments, paired by index with m_listOfFailedAttachments.
    ''' They name the copies embedded in the merged PDF, and the clean-up rebuilds those copies'
    ''' paths from them.
    ''' </summary>
    Private m_listOfOriginalFailedAttachments As ArrayList
    ''' <summary>
    ''' Most characters of the To line that RenameIt puts in place of &lt;to&gt;. A 150-character
    ''' recipient list is cut to its first 120 characters followed by three dots.
    ''' </summary>
    Private Const m_replacementToEmailAddressLimit As Integer = 120

    ''' <summary>
    ''' ANSI form of the shell32 ShellExecute call, used only by ConvertToTiff to start the helper
    ''' program. The final argument 0 is SW_HIDE, so the helper starts without a visible window, and
    ''' the call returns without waiting for the helper to finish.
    ''' </summary>
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
#End Region

    ''' <summary>
    ''' Raised synchronously with a readable label, such as the email subject, an attachment name or
    ''' a zipped entry path, before that item is worked on, so a caller can show what is being
    ''' processed.
    ''' </summary>
    Public Event Progress(ByVal workingOnFilename As String)
#Region "Close"

    ''' <summary>
    ''' Runs Finalize as a direct, synchronous call on the caller's thread.
    ''' </summary>
    Public Sub Dispose()
        Finalize()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Moves the mail into destFolder when a folder is given. On Error Resume Next swallows any
    ''' failure of the move, and the result is set to True before anything else, so the function
    ''' returns True in every case, including a Nothing folder, where nothing is moved.
    ''' </summary>
    Public Function MoveTheEmail(ByVal olEmail As Outlook.MailItem, ByVal destFolder As Outlook.Folder) As Boolean
        MoveTheEmail = True

        On Error Resume Next

        If destFolder IsNot Nothing Then
            GlobalShared.WriteToLog("MoveTheEmail", "Moving email to folder " & destFolder.FolderPath)
            olEmail.Move(destFolder)
        End If

    End Function

#Region "SaveEmailAsPDF"

    ''' <summary>
    ''' Decides whether a mail matches any enabled filter. The subject, the body and the sender are
    ''' each tested with YSUtil_Compare against a lower-cased pattern from the settings, and any
    ''' single hit makes the result True; later tests still run and are logged. Non-mail items, and
    ''' mails with all three filters off, give False. On an error a message box is shown and the
    ''' function returns its default False.
    ''' </summary>
    Public Function FilterCheck(ByVal item As Object) As Boolean
        Dim strItemType As String
        Dim strBody As String
        Dim strSubject As String
        Dim strEmailFrom As String
        Dim varTestFlag As Integer
        Dim varFilterSubjectLineEnabled As Integer
        Dim varFilterEmailFromEnabled As Integer
        Dim varFilterBodyEnabled As Integer

        Dim strTestSubject As String
        Dim strTestBody As String
        Dim strTestEmailFrom As String
        Dim olEmail As Outlook.MailItem

        Dim result As Boolean = False

        On Error GoTo CatchAll

        ' Only items whose OutlookTypeName is MailItem are tested; any other item skips every
        ' filter and returns False.
        strItemType = OutlookTypeName(item)
        If strItemType = "MailItem" Then
            olEmail = CType(item, Outlook.MailItem)

            ' Each flag is stored as text such as 0 or 1. CInt of a non-numeric value raises an
            ' error, which lands in CatchAll and makes the result False.
            varFilterSubjectLineEnabled = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "FilterSubjectLineEnabled", "0"))
            varFilterEmailFromEnabled = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "FilterEmailFromEnabled", "0"))
            varFilterBodyEnabled = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "FilterBodyEnabled", "0"))

            ' The integer is used as a condition, so any non-zero value turns this filter on, not
            ' only 1.
            If varFilterSubjectLineEnabled Then
                strTestSubject = GetSetting(YSUtil_GetAppTitle(), m_section, "FilterSubjectLine", "")
                ' Only the pattern is lower-cased here. The subject is passed on as read, so any
                ' further case handling rests with YSUtil_Compare.
                strTestSubject = LCase(strTestSubject)
                strSubject = olEmail.Subject

                'Log the contents of the email
                GlobalShared.WriteToLog("FilterCheck", "EmailSubject: " & strSubject)

                varTestFlag = YSUtil_Compare(strSubject, strTestSubject)
                GlobalShared.WriteToLog("FilterCheck", "Matched: " & CStr(varTestFlag))

                If varTestFlag Then
                    result = True
                End If
            End If

            If varFilterBodyEnabled Then
                strTestBody = GetSetting(YSUtil_GetAppTitle(), m_section, "FilterBody", "")
                strTestBody = LCase(strTestBody)
                strBody = olEmail.Body

                'Log the contents of the email
                GlobalShared.WriteToLog("FilterCheck", "EmailBody: " & strBody)

                varTestFlag = YSUtil_Compare(strBody, strTestBody)
                If varTestFlag Then
                    result = True
                End If
            End If

            ' One pattern is tested twice, first against the display name and then against the
            ' address, so it can name either form of the sender.
            If varFilterEmailFromEnabled Then
                strTestEmailFrom = GetSetting(YSUtil_GetAppTitle(), m_section, "FilterEmailFrom", "")
                strTestEmailFrom = LCase(strTestEmailFrom)
                strEmailFrom = olEmail.SenderName

                'Log the contents of the email
                GlobalShared.WriteToLog("FilterCheck", "Email Sender Name: " & strEmailFrom)

                varTestFlag = YSUtil_Compare(strEmailFrom, strTestEmailFrom)
                If varTestFlag Then
                    result = True
                End If

                strEmailFrom = olEmail.SenderEmailAddress

                'Log the contents of the email
                GlobalShared.WriteToLog("FilterCheck", "Email Sender Address: " & strEmailFrom)

                varTestFlag = YSUtil_Compare(strEmailFrom, strTestEmailFrom)
                If varTestFlag Then
                    result = True
                End If
            End If
        End If

        FilterCheck = result
        Exit Function


CatchAll:
        strEmailFrom = "Error occurred.  Reason: " & Err.Description
        YSUtil_MsgBox(strEmailFrom, MsgBoxStyle.OkOnly, m_section & ".FilterCheck")

    End Function

    ''' <summary>
    ''' Classifies a mail as signed or encrypted in two stages. First the lower-cased MessageClass
    ''' is matched against four secure note classes. If none matches and the item is a MailItem or
    ''' PostItem, the flag word read through the property accessor decides: bit 2 set gives True,
    ''' clear gives False, and bit 1 only adds a log line. For an RDO item the same flags are read
    ''' from Fields and decide the result even over a class match. Errors show a message box and
    ''' return False.
    ''' </summary>
    Private Function IsItSignedOrEncrypted(ByVal olEmail As Object) As Boolean
        Dim pa As Outlook.PropertyAccessor
        Dim propValue As Long
        Dim MessageClass As String
        Dim bResult As Boolean

        On Error GoTo CatchAll

        MessageClass = olEmail.MessageClass
        MessageClass = MessageClass.ToLower

        If MessageClass = "ipm.note.smime.multipartsigned" Then
            bResult = True
        ElseIf MessageClass = "ipm.note.secure.sign" Then
            bResult = True
        ElseIf MessageClass = "ipm.note.secure" Then
            bResult = True
        ElseIf MessageClass = "ipm.note.smime" Then
            bResult = True
        Else
            bResult = False
        End If

        'Log the message class
        GlobalShared.WriteToLog("SignedOrEncrypted", "MessageClass: " & MessageClass & "; Signed: " & CStr(bResult))

        ' For Outlook items the flags are consulted only when the class test gave False, so a
        ' class match is never turned back to False for them.
        If (OutlookTypeName(olEmail) = "MailItem" Or OutlookTypeName(olEmail) = "PostItem") Then
            If bResult = False Then
                pa = olEmail.PropertyAccessor
                propValue = CLng(pa.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x6E010003"))

                GlobalShared.WriteToLog("IsItSigned", "Original flag value is: " & CStr(propValue))

                ' And with 1 tests the lowest bit, and any non-zero result counts as True in VB. A
                ' value of 3 logs both lines and gives True; a value of 1 logs only the encrypted
                ' line and leaves the result False.
                If (propValue And 1) Then
                    GlobalShared.WriteToLog("IsItSigned", "Encrypted: True")
                End If

                If (propValue And 2) Then
                    GlobalShared.WriteToLog("IsItSigned", "Signed: True")
                    bResult = True
                Else
                    GlobalShared.WriteToLog("IsItSigned", "Signed: False")
                    bResult = False
                End If

                YSUtil_DestroyComObject(pa)
                pa = Nothing
            End If

        ElseIf OutlookTypeName(olEmail).StartsWith("RDO") Then
            ' An RDO item exposes MAPI properties through Fields, so the same flag word is read
            ' here without a PropertyAccessor, and it decides the result whatever the class test
            ' found.
            propValue = CLng(olEmail.Fields("http://schemas.microsoft.com/mapi/proptag/0x6E010003"))

            GlobalShared.WriteToLog("IsItSignedRDO", "Original flag value is: " & CStr(propValue))

            If (propValue And 1) Then
                GlobalShared.WriteToLog("IsItSignedRDO", "Encrypted: True")
            End If

            If (propValue And 2) Then
                GlobalShared.WriteToLog("IsItSignedRDO", "Signed: True")
                bResult = True
            Else
                GlobalShared.WriteToLog("IsItSignedRDO", "Signed: False")
                bResult = False
            End If

        End If

        IsItSignedOrEncrypted = bResult
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".IsItSignedOrEncrypted")

    End Function

    ''' <summary>
    ''' Main flow for one mail. The mail is saved as MHTML through RDO (decrypted first when signed
    ''' or encrypted), opened read-only in Word, reshaped and saved as a PDF named from the subject
    ''' or the rename template. Attachments are then converted into the shared lists. Depending on
    ''' the settings, the mail and attachments are merged into one TIFF with an XML index, the mail
    ''' alone becomes a TIFF with its own index, and each attachment becomes its own TIFF. Temporary
    ''' files are deleted at the end.
    ''' </summary>
    Public Function SaveEmailAsPDF(ByVal olEmail As Outlook.MailItem) As String
        Dim myOutlookName As String
        Dim myHTMLExtension As String
        Dim myFileName As String
        Dim myTempHTMLFullPath As String
        Dim myPDFFullPath As String = ""
        Dim myPath As String = ""
        Dim myAppendix As Integer = 0
        ' errorLine is a stage marker set before each risky step and shown by CatchAll, so a
        ' failure message tells which stage failed. The numbers are only labels and do not follow
        ' the order of the code.
        Dim errorLine As Integer = 2
        Dim saveAllAsOneWanted As Integer
        Dim saveEmailWanted As Integer
        Dim saveAttachmentWanted As Integer
        Dim includeEmailWithAttachments As Integer
        Dim includeEmailPosition As String
        Dim strFileCompressionLevel As String
        Dim strPDFVersion As String
        Dim rdoMyEmail As RDOMail
        Dim olMAPIatts As RDOAttachments
        Dim myWordDoc As Word.Document
        Dim myFolder As Outlook.Folder
        Dim strSavePath As String = ""
        Dim olNamespace As Outlook.NameSpace
        Dim olImitateOutlookFoldersWanted As Integer
        Dim includeMailboxName As Integer
        Dim nOverwriteWanted As Integer
        Dim bAutomaticRename As Integer
        Dim myPDFSaved As Boolean = False
        Dim strPDFEmailFileName As String = ""
        Dim strFileToDelete As String = ""
        Dim i As Integer
        Dim wordInlineShape As Word.InlineShape
        Dim scale As Single
        Dim wordTable As Word.Table
        Dim allWordTables As Microsoft.Office.Interop.Word.Tables
        Dim j As Integer
        Dim strMyDecryptedPDFName As String
        Dim outApp As Outlook.Application
        Dim outView As Outlook.Explorer
        Dim outCurrentFolder As Outlook.MAPIFolder

        Dim nAttachment As Integer
        Dim strFileNameOnly As String
        Dim strAttachmentsXml As String
        Dim strMyTextFileName As String
        Dim rdoECMail As Redemption.RDOEncryptedMessage
        Dim saverequest As System.IO.StreamWriter
        Dim numberOfPages As Integer
        Dim strTIFFileName As String
        Dim strSenderEmailAddress As String
        Dim myOutput As String
        Dim strIndexXml As String

        ' From here any run-time error jumps to CatchAll, which shows the stage marker and returns
        ' an empty string.
        On Error GoTo CatchAll

        Dim myProgressText As String = "Email: " & olEmail.Subject
        RaiseEvent Progress(myProgressText)

        GlobalShared.WriteToLog("SaveEmailAsPDF", "Working on email with subject '" & myProgressText & "'")

        ' By default the mail alone is saved (SaveEmailWanted 1) and attachments are saved
        ' separately (SaveAttachmentsWanted 1), while the merged output is off.
        ' includeEmailWithAttachments only decides, together with the other two, whether the mail
        ' PDF gets written.
        saveAllAsOneWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "SaveAllAsOneWanted", "0"))
        saveEmailWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "SaveEmailWanted", "1"))
        saveAttachmentWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "SaveAttachmentsWanted", "1"))
        includeEmailWithAttachments = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "IncludeEmailWithAttachments", "0"))
        includeEmailPosition = GetSetting(YSUtil_GetAppTitle(), m_section, "IncludeEmailPosition", "before")

        GlobalShared.WriteToLog("SaveEmail", "SaveAllAsOneWanted: " & CStr(saveAllAsOneWanted))
        GlobalShared.WriteToLog("SaveEmail", "SaveEmailWanted: " & CStr(saveEmailWanted))
        GlobalShared.WriteToLog("SaveEmail", "SaveAttachmentsWanted: " & CStr(saveAttachmentWanted))
        GlobalShared.WriteToLog("SaveEmail", "IncludeEmailWithAttachments: " & CStr(includeEmailWithAttachments))
        GlobalShared.WriteToLog("SaveEmail", "IncludeEmailPosition: " & includeEmailPosition)

        errorLine = 18

        ' The RDO session is made once per CSaveManager and attached to Outlook's own MAPI session
        ' through MAPIOBJECT, so RDO works on the same profile without logging on again.
        If m_RDOSession Is Nothing Then
            olNamespace = olEmail.Session
            m_RDOSession = CreateObject("SSOutlook.SSRDOSession")
            m_RDOSession.MAPIOBJECT = olNamespace.MAPIOBJECT
            olNamespace = Nothing
        End If

        errorLine = 4

        ' GetTempFileName creates an empty .tmp file. It is deleted at once and only its name is
        ' reused, with the extension swapped to .mhtml; GetUniqueFileName then adds -1, -2 and so
        ' on if that name is already taken, so tmpA1.mhtml would become tmpA1-1.mhtml.
        myTempHTMLFullPath = My.Computer.FileSystem.GetTempFileName
        GlobalShared.MyDeleteFile(myTempHTMLFullPath)

        myHTMLExtension = ".mhtml"
        Dim asFileType As Outlook.OlSaveAsType = Outlook.OlSaveAsType.olMHTML

        myTempHTMLFullPath = myTempHTMLFullPath.Replace(".tmp", myHTMLExtension)
        myTempHTMLFullPath = GetUniqueFileName(myTempHTMLFullPath)

        errorLine = 5

        Dim bSignedOrEncrypted As Boolean
        ' The result is passed on to GetRDOObjectFromOutlookObject and also decides whether the
        ' decryption steps below run.
        bSignedOrEncrypted = IsItSignedOrEncrypted(olEmail)

        rdoMyEmail = m_RDOSession.GetRDOObjectFromOutlookObject(olEmail, bSignedOrEncrypted)

        If bSignedOrEncrypted Then
            errorLine = 500

            errorLine = 502
            ' The RDO object is cast to RDOEncryptedMessage and replaced by its decrypted copy, so
            ' the MHTML written below holds the readable body rather than the secured wrapper.
            rdoECMail = rdoMyEmail
            rdoMyEmail = Nothing

            errorLine = 504
            rdoMyEmail = rdoECMail.GetDecryptedMessage

            errorLine = 506
            ' For a plain-text mail whose decrypted copy has an empty body, the decrypted object
            ' is dropped and the mail is fetched again with False, so the saved page is not blank.
            If olEmail.BodyFormat = Outlook.OlBodyFormat.olFormatPlain Then
                If rdoMyEmail.Body = "" Then
                    errorLine = 508
                    rdoMyEmail = m_RDOSession.GetRDOObjectFromOutlookObject(olEmail, False)
                End If
            End If

        End If

        errorLine = 510

        ' The MHTML holds the body and its inline images in one file, which is what Word opens and
        ' turns into the PDF.
        rdoMyEmail.SaveAs(myTempHTMLFullPath, asFileType)

        errorLine = 6

        If m_wordApp Is Nothing Then
            m_wordApp = New Word.Application
        End If

        ' Opened read-only and without adding to recent files, so the temporary MHTML is never
        ' written back; the document is closed further down with SaveChanges False.
        myWordDoc = _
            m_wordApp.Documents.Open(myTempHTMLFullPath, ConfirmConversions:=False, ReadOnly:=True, AddToRecentFiles:=False, Visible:=True)

        If Not myWordDoc Is Nothing Then

            errorLine = 8
            ' SavePath defaults to the application data folder. Folder names are appended straight
            ' onto this text below, and any doubled backslash that produces is collapsed
            ' afterwards.
            myPath = GetSetting(YSUtil_GetAppTitle(), m_section, "SavePath", YSUtil_GetAppDataFolder(False))

            strSavePath = myPath
            olImitateOutlookFoldersWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ImitateOutlookFolders", "0"))

            ' When ImitateOutlookFolders is non-zero, the mail's Outlook folder path is appended
            ' to SavePath, so saved files mirror the mailbox folder tree.
            If olImitateOutlookFoldersWanted Then
                ' Create a folder path all by oneself
                If Not olEmail.Parent Is Nothing Then
                    ' A mail embedded in another mail has a MailItem as its parent rather than a
                    ' folder, and then no folder path is added.
                    If OutlookTypeName(olEmail.Parent) <> "MailItem" Then
                        Dim myFolderPath As String
                        myFolder = olEmail.Parent

                        myFolderPath = myFolder.FolderPath

                        ' The active explorer's folder is read only for the log. Resume Next lets
                        ' any failure here pass, for example when Outlook has no explorer window,
                        ' and Err is cleared before the normal handler is restored.
                        On Error Resume Next
                        outApp = olEmail.Application
                        outView = outApp.ActiveExplorer
                        outCurrentFolder = outView.CurrentFolder
                        myOutput = outCurrentFolder.FolderPath

                        GlobalShared.WriteToLog("SaveEmail", "Current explorer folder: " & myOutput)
                        GlobalShared.WriteToLog("SaveEmail", "Email's parent folder: " & myFolderPath)

                        outCurrentFolder = Nothing
                        outView = Nothing
                        outApp = Nothing
                        Err.Clear()

                        On Error GoTo CatchAll
                        includeMailboxName = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "IncludeMailboxName", "1"))
                        ' With IncludeMailboxName 0 the store name is cut off. The search for the
                        ' next backslash starts at index 3, past the leading pair, so
                        ' \\Mailbox\Inbox\Sub finds index 9 and becomes \Inbox\Sub.
                        If includeMailboxName = 0 Then
                            If myFolderPath.StartsWith("\\") Then
                                myAppendix = myFolderPath.IndexOf("\"c, 3)
                                myFolderPath = myFolderPath.Substring(myAppendix)
                            End If
                        End If

                        myFolderPath = GlobalShared.MakeValidPath(myFolderPath, "-")
                        strSavePath &= myFolderPath

                        Dim bIsServer As Boolean
                        bIsServer = False
                        ' A save path on a network share starts with two backslashes, which the
                        ' Replace below would shrink to one, so one is put back afterwards. For
                        ' example \\srv\share\\Inbox becomes \srv\share\Inbox and then
                        ' \\srv\share\Inbox.
                        If strSavePath.StartsWith("\\") Then
                            bIsServer = True
                        End If
                        strSavePath = strSavePath.Replace("\\", "\")
                        If bIsServer Then
                            strSavePath = "\" & strSavePath
                        End If
                    End If
                End If

            End If

            ' YSUtil_FixPath runs whether or not folders were appended. CreateDirectory makes any
            ' missing levels and does nothing when the folder already exists.
            strSavePath = YSUtil_FixPath(strSavePath)
            My.Computer.FileSystem.CreateDirectory(strSavePath)

            errorLine = 10

            ' The subject is trimmed and cut to 100 characters for the fallback name, and an empty
            ' subject gives the literal name [no email subject] before invalid characters are
            ' removed.
            myOutlookName = Left$(Trim(olEmail.Subject), 100)
            If myOutlookName = "" Then
                myOutlookName = "[no email subject]"
            End If

            errorLine = 102

            myFileName = YSUtil_MakeValidFileName(myOutlookName)

            errorLine = 104

            bAutomaticRename = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "AutomaticRename", "1"))

            errorLine = 106

            ' AutomaticRename defaults to on, so the name normally comes from RenameIt's template;
            ' the plain subject name is used only when RenameIt returns an empty string after an
            ' error.
            If bAutomaticRename Then
                errorLine = 108

                Dim attachmentNameWithoutExtension As String = String.Empty
                olMAPIatts = rdoMyEmail.Attachments

                If Not olMAPIatts Is Nothing Then
                    If olMAPIatts.Count > 0 Then
                        ' Only the first attachment's name, without its extension, is offered for
                        ' the <attachment name> keyword. RDO collections are 1-based, hence
                        ' Item(1), and hidden attachments are not excluded here.
                        attachmentNameWithoutExtension = System.IO.Path.GetFileNameWithoutExtension(olMAPIatts.Item(1).FileName)
                    End If
                End If
                olMAPIatts = Nothing

                myFileName = RenameIt(olEmail, attachmentNameWithoutExtension)

                If myFileName = "" Then
                    errorLine = 110
                    myFileName = YSUtil_MakeValidFileName(myOutlookName)
                End If

            End If

            errorLine = 112

            myFileName = myFileName.Trim

            ' Keeps the folder plus the name under 244 characters, which leaves room within the
            ' usual 260-character Windows path limit for the extension and the numeric suffixes
            ' added below. A 200-character folder with a 60-character name totals 260, so the name
            ' is cut to 44 characters.
            Dim filenameReplacementLimit As Integer = Len(strSavePath) + Len(myFileName)
            If filenameReplacementLimit >= 244 Then
                GlobalShared.WriteToLog("SaveEmail", "Filename " & myFileName & " is too long.")
                filenameReplacementLimit = 244 - Len(strSavePath)
                myFileName = Left(myFileName, filenameReplacementLimit)
                GlobalShared.WriteToLog("SaveEmail", "New Filename: " & myFileName)
            End If

            errorLine = 120

            myPDFFullPath = Path.Combine(strSavePath, myFileName & ".pdf")

            nOverwriteWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "OverwriteWanted", "1"))
            ' OverwriteWanted (default 1) deletes an existing PDF of the same name. With 0 the
            ' existing file (the PDF, or the TIFF that stays of it) is kept and "-1", "-2" and so on
            ' are tried until a name is free, for example "Subject.pdf" then "Subject-1.pdf".
            If nOverwriteWanted <> 0 Then
                If My.Computer.FileSystem.FileExists(myPDFFullPath) Then
                    My.Computer.FileSystem.DeleteFile(myPDFFullPath)
                End If
            Else
                myAppendix = 0
                ' Each try rebuilds the path from the unsuffixed name, so suffixes do not pile up:
                ' the third try is Subject-2.pdf, never Subject-1-2.pdf.
                Do While My.Computer.FileSystem.FileExists(myPDFFullPath) Or My.Computer.FileSystem.FileExists(myPDFFullPath.Replace(".pdf", ".tif"))
                    myAppendix += 1
                    myPDFFullPath = Path.Combine(strSavePath, myFileName & "-" & CStr(myAppendix) & ".pdf")
                Loop
            End If

            errorLine = 122

            ' Inline pictures wider than the whole page are scaled down to fit between the
            ' margins; horizontal rules are skipped.
            For i = 1 To myWordDoc.InlineShapes.Count

                wordInlineShape = myWordDoc.InlineShapes(i)

                If wordInlineShape.Type <> Word.WdInlineShapeType.wdInlineShapeHorizontalLine Then
                    If wordInlineShape.Width > myWordDoc.PageSetup.PageWidth Then
                        errorLine = 1000
                        wordInlineShape.Select()
                        On Error Resume Next
                        errorLine = 1002
                        ' Locking the aspect ratio before scaling makes the height follow the
                        ' width. A failure to set the lock is ignored and cleared, and scaling
                        ' still goes ahead.
                        wordInlineShape.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue
                        Err.Clear()

                        On Error GoTo CatchAll

                        errorLine = 1004
                        ' The scale is the usable width as a percentage of the picture's width: a
                        ' 612-point page with 90-point margins and an 864-point picture gives
                        ' (612-90-90)/864*100 = 50. A Scale setting, when present, replaces this
                        ' value, and CInt rounds it to a whole percent.
                        scale = (myWordDoc.PageSetup.PageWidth - myWordDoc.PageSetup.RightMargin - myWordDoc.PageSetup.LeftMargin) / wordInlineShape.Width * 100
                        scale = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "Scale", CStr(scale)))

                        GlobalShared.WriteToLog("SaveEmailAsPDF", "Inline shape found, adjusting the width to " & CStr(scale))
                        On Error Resume Next
                        wordInlineShape.ScaleWidth = scale
                        Err.Clear()

                        On Error GoTo CatchAll

                    End If
                End If

                YSUtil_DestroyComObject(wordInlineShape)
                wordInlineShape = Nothing
            Next

            errorLine = 124

            ' Every table gets autofit off and a preferred width of 100 percent of the page, so
            ' wide HTML tables fit within the page width of the PDF.
            allWordTables = myWordDoc.Tables
            If allWordTables.Count > 0 Then
                For j = 1 To allWordTables.Count
                    GlobalShared.WriteToLog("SaveEmailAsPDF", "Table found, adjusting the width")
                    wordTable = allWordTables.Item(j)
                    wordTable.AllowAutoFit = False
                    wordTable.Select()
                    wordTable.PreferredWidthType = Word.WdPreferredWidthType.wdPreferredWidthPercent
                    wordTable.PreferredWidth = 100.0F
                    YSUtil_DestroyComObject(wordTable)
                    wordTable = Nothing
                Next
                YSUtil_DestroyComObject(allWordTables)
            End If
            allWordTables = Nothing

            errorLine = 126

            'To remove the Email Header
            Dim removeEmailHeaderWanted As Boolean
            ' Header removal runs before the account name is inserted, so the sentences it deletes
            ' from the top are only the mail's own header lines and never the inserted name.
            removeEmailHeaderWanted = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "RemoveEmailHeaderWanted", "False"))
            If removeEmailHeaderWanted Then
                RemoveEmailHeader(myWordDoc)
            End If

            errorLine = 128
            'To Prepend the Account Name.....
            Dim accountnameWanted As Boolean
            accountnameWanted = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "AccountNameWanted", "False"))
            If accountnameWanted Then
                PrependAccountName(olEmail, myWordDoc)
            End If

            errorLine = 130

            'To Prepend Page Numbers....
            Dim pageNumbersWanted As Boolean
            ' Page numbers default to on, unlike the two options above, which default to off.
            pageNumbersWanted = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "PageNumbersWanted", "True"))
            If pageNumbersWanted Then
                AddPageNumbers(myWordDoc)
            End If

            'Initialize Save flag.
            myPDFSaved = True

            ' The mail PDF is needed whenever any of these is set: the merged output loads it
            ' first, the mail-only TIFF is made from it, and includeEmailWithAttachments asks for
            ' it directly.
            If saveAllAsOneWanted <> 0 Or saveEmailWanted <> 0 Or includeEmailWithAttachments <> 0 Then
                GlobalShared.WriteToLog("SaveEmail", "Saving email to " & myPDFFullPath)

                errorLine = 14

                ' SafeSaveAsPDF gives False only after both Word save methods fail, and that skips
                ' all attachment work, outputs and clean-up below for this mail.
                myPDFSaved = SafeSaveAsPDF(myWordDoc, myPDFFullPath)

            End If

            ' Marking the document saved before closing keeps Word from prompting about the
            ' changes made above.
            myWordDoc.Saved = True
            myWordDoc.Close(SaveChanges:=False)
            YSUtil_DestroyComObject(myWordDoc)
            myWordDoc = Nothing
        End If

        errorLine = 16

        ' The MHTML is no longer needed once Word has produced the PDF; it is deleted even when
        ' Word returned no document.
        GlobalShared.MyDeleteFile(myTempHTMLFullPath)

        If myPDFSaved Then

            ' The four lists are made fresh for each mail. Converters called below append to them,
            ' nested messages and zips included, so every entry belongs to this mail.
            m_listOfAttachments = Nothing
            m_listOfAttachments = New ArrayList()
            m_listOfOriginalAttachments = Nothing
            m_listOfOriginalAttachments = New ArrayList()
            m_listOfFailedAttachments = Nothing
            m_listOfFailedAttachments = New ArrayList()
            m_listOfOriginalFailedAttachments = Nothing
            m_listOfOriginalFailedAttachments = New ArrayList()

            If Not rdoMyEmail Is Nothing Then
                errorLine = 26
                ' myPDFSaved now holds whether the attachment loop ran to its end; nothing below
                ' tests it again, so the outputs still run after a failed loop.
                myPDFSaved = SaveAttachmentsAsPDF(rdoMyEmail)
            End If

            Dim nIncludeFailedAttachmentsWanted As Integer

            nIncludeFailedAttachmentsWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "IncludeFailedAttachments", "1"))

            ' With IncludeFailedAttachments 0, any attachment left raw cancels every output for
            ' this mail: merged, mail-only and attachment TIFFs are all skipped and an empty path
            ' is returned. With the default 1 the outputs go ahead, and raw files are embedded in
            ' the merged PDF.
            If nIncludeFailedAttachmentsWanted = 0 And m_listOfFailedAttachments.Count > 0 Then
                strPDFEmailFileName = ""

                GlobalShared.WriteToLog("SaveEmailAsPDF", "Number of raw attachments added to PDF: " & CStr(m_listOfFailedAttachments.Count))

            Else
                ' The mail PDF path is the return value unless the mail-only TIFF below replaces
                ' it.
                strPDFEmailFileName = myPDFFullPath

                ' Merged output: the mail PDF comes first, each converted attachment is appended
                ' in list order with a bookmark at its first page, and the whole is rasterised
                ' into one TIFF.
                If saveAllAsOneWanted Then
                    Dim myMergedPDFDoc As PDFDocument

                    Dim nBookmarkPage As Integer

                    errorLine = 30
                    myMergedPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")
                    errorLine = 32
                    myMergedPDFDoc.Load(myPDFFullPath)

                    errorLine = 33
                    myFileName = Path.GetFileNameWithoutExtension(myPDFFullPath)
                    ' The first bookmark points to page 1 and carries the stem of the mail PDF,
                    ' which is the file name chosen above.
                    myMergedPDFDoc.AddBookmark(myFileName, Nothing, 1)

                    errorLine = 34
                    For i = 0 To m_listOfAttachments.Count - 1
                        ' The start page is taken before the merge. With a 3-page mail and a
                        ' 2-page attachment, the first attachment's bookmark goes to page 4 and
                        ' the next attachment's to page 6.
                        nBookmarkPage = myMergedPDFDoc.GetPageCount + 1

                        myMergedPDFDoc.Merge(m_listOfAttachments(i))

                        ' The bookmark label is the original attachment name at the same index,
                        ' which is why the two lists must stay aligned.
                        myFileName = Path.GetFileName(CStr(m_listOfOriginalAttachments(i)))
                        myMergedPDFDoc.AddBookmark(myFileName, Nothing, nBookmarkPage)
                    Next

                    errorLine = 36

                    ' Each raw attachment is copied beside its temp file under its original,
                    ' cleaned name, so the file embedded in the PDF carries a readable name:
                    ' C:\Temp\tmp12.bin with original name Report.bin is copied to
                    ' C:\Temp\Report.bin, overwriting any file already there.
                    If nIncludeFailedAttachmentsWanted Then
                        For i = 1 To m_listOfFailedAttachments.Count
                            errorLine = 380
                            strMyDecryptedPDFName = m_listOfFailedAttachments(i - 1)
                            strFileNameOnly = Path.GetFileName(strMyDecryptedPDFName)
                            myFileName = CStr(m_listOfOriginalFailedAttachments(i - 1))
                            errorLine = 382
                            myFileName = YSUtil_MakeValidFileName(myFileName)
                            errorLine = 384
                            myFileName = strMyDecryptedPDFName.Replace(strFileNameOnly, myFileName)

                            errorLine = 386
                            My.Computer.FileSystem.CopyFile(strMyDecryptedPDFName, myFileName, True)

                            errorLine = 388
                            myMergedPDFDoc.AttachDocument(myFileName)

                        Next

                    End If

                    ' Setting names map to PDFOne compression values by number. Default leaves the
                    ' library's own setting, and an unrecognised name changes nothing.
                    strFileCompressionLevel = GetSetting(YSUtil_GetAppTitle(), m_section, "CompressionLevel", "Default")
                    If strFileCompressionLevel <> "Default" Then
                        If strFileCompressionLevel = "Best" Then
                            myMergedPDFDoc.CompressionLevel = CType(0, PDFCompressionLevel)
                        ElseIf strFileCompressionLevel = "Normal" Then
                            myMergedPDFDoc.CompressionLevel = CType(3, PDFCompressionLevel)
                        ElseIf strFileCompressionLevel = "Low" Then
                            myMergedPDFDoc.CompressionLevel = CType(1, PDFCompressionLevel)
                        ElseIf strFileCompressionLevel = "Lowest" Then
                            myMergedPDFDoc.CompressionLevel = CType(2, PDFCompressionLevel)
                        End If
                    End If

                    errorLine = 38

                    ' Only v1.4, v1.5 and v1.6 change the version; any other text, including
                    ' Default, leaves it as the library set it.
                    strPDFVersion = GetSetting(YSUtil_GetAppTitle(), m_section, "PDFVersion", "Default")
                    If strPDFVersion <> "Default" Then
                        If strPDFVersion = "v1.4" Then
                            myMergedPDFDoc.Version = CType(4, PDFVersion)
                        ElseIf strPDFVersion = "v1.5" Then
                            myMergedPDFDoc.Version = CType(5, PDFVersion)
                        ElseIf strPDFVersion = "v1.6" Then
                            myMergedPDFDoc.Version = CType(6, PDFVersion)
                        End If
                    End If

                    errorLine = 40

                    ' The TIFF takes the mail PDF's path with .pdf swapped for .tif. The page
                    ' range covers every page, for example 1-5 for a five-page document.
                    strTIFFileName = myPDFFullPath.Replace(".pdf", ".tif")
                    Dim bestResolution As Integer
                    ' 300 DPI by default because 400 DPI TIFF increases the size of the fax
                    bestResolution = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ScaleToResolution", "300"))

                    Dim countPages As Integer
                    countPages = myMergedPDFDoc.GetPageCount
                    myMergedPDFDoc.SaveAsMultiPageTiff("1-" & CStr(countPages), strTIFFileName, bestResolution)

                    errorLine = 41
                    GlobalShared.WriteToLog("SaveEmailAsPDF", "Successfully Saved Email with attachments as TIFF: " & strTIFFileName)

                    ' The From element uses FetchSenderSMTPAddress; To, CC and Subject come
                    ' straight from the RDO message and are XML-encoded, while the date is written
                    ' in VB's default text form of ReceivedTime without encoding.
                    strSenderEmailAddress = GlobalShared.FetchSenderSMTPAddress(rdoMyEmail)

                    strFileNameOnly = Path.GetFileName(strTIFFileName)
                    ' The index lists the mail fields, then the TIFF's own file name as the
                    ' message body entry, then one numbered element for each converted attachment.
                    strIndexXml =
                     "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "Windows-1252" & Chr(
                         34) & "?>" & vbNewLine &
                     "<!--DocumentProfile-->" & vbNewLine &
                     "<DocumentProfile>" & vbNewLine &
                     "<Index>" & vbNewLine &
                     "<To>" & GlobalShared.XMLEncode(rdoMyEmail.To) & "</To>" & vbNewLine &
                     "<From>" & GlobalShared.XMLEncode(strSenderEmailAddress) & "</From>" & vbNewLine &
                     "<CC>" & GlobalShared.XMLEncode(rdoMyEmail.CC) & "</CC>" & vbNewLine &
                     "<Subject>" & GlobalShared.XMLEncode(rdoMyEmail.Subject) & "</Subject>" & vbNewLine &
                     "<Date>" & rdoMyEmail.ReceivedTime & "</Date>" & vbNewLine &
                     "</Index>" & vbNewLine &
                     "<FileList>" & vbNewLine &
                     "<MessageBody>" & GlobalShared.XMLEncode(strFileNameOnly) & "</MessageBody>" & vbNewLine

                    strAttachmentsXml = ""
                    ' Element names carry the number, as in <Attachment1>Report.pdf</Attachment1>
                    ' followed by <Attachment2>; the values are the original attachment names, not
                    ' the temp PDF paths.
                    For nAttachment = 1 To m_listOfOriginalAttachments.Count
                        strAttachmentsXml = _
                            strAttachmentsXml &
                             "<Attachment" & nAttachment & ">" & GlobalShared.XMLEncode(
                                 CStr(m_listOfOriginalAttachments(nAttachment - 1))) &
                             "</Attachment" & nAttachment & ">" & vbNewLine
                    Next
                    strIndexXml = strIndexXml & strAttachmentsXml
                    strIndexXml = strIndexXml & "</FileList>"
                    strIndexXml = strIndexXml & "</DocumentProfile>"

                    ' The index sits beside the TIFF with the same stem, so Subject.tif gets
                    ' Subject.xml, and the StreamWriter overwrites any existing file of that name.
                    strMyTextFileName = strTIFFileName.Replace(".tif", ".xml")
                    saverequest = New System.IO.StreamWriter(strMyTextFileName)
                    saverequest.Write(strIndexXml)
                    saverequest.Flush()
                    saverequest.Close()
                    saverequest.Dispose()
                    saverequest = Nothing

                    errorLine = 42
                    myMergedPDFDoc.Close()
                    myMergedPDFDoc.Dispose()
                    myMergedPDFDoc = Nothing

                End If

                ' Mail-only output: the mail PDF, without attachments, is rasterised to the same
                ' .tif and .xml names that the merged output uses.
                If saveEmailWanted Then
                    Dim myPDFDoc As PDFDocument

                    errorLine = 300
                    myPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")

                    errorLine = 320
                    myPDFDoc.Load(myPDFFullPath)

                    errorLine = 340

                    errorLine = 350

                    strFileCompressionLevel = GetSetting(YSUtil_GetAppTitle(), m_section, "CompressionLevel", "Default")
                    If strFileCompressionLevel <> "Default" Then
                        If strFileCompressionLevel = "Best" Then
                            myPDFDoc.CompressionLevel = CType(0, PDFCompressionLevel)
                        ElseIf strFileCompressionLevel = "Normal" Then
                            myPDFDoc.CompressionLevel = CType(3, PDFCompressionLevel)
                        ElseIf strFileCompressionLevel = "Low" Then
                            myPDFDoc.CompressionLevel = CType(1, PDFCompressionLevel)
                        ElseIf strFileCompressionLevel = "Lowest" Then
                            myPDFDoc.CompressionLevel = CType(2, PDFCompressionLevel)
                        End If
                    End If

                    errorLine = 360

                    strPDFVersion = GetSetting(YSUtil_GetAppTitle(), m_section, "PDFVersion", "Default")
                    If strPDFVersion <> "Default" Then
                        If strPDFVersion = "v1.4" Then
                            myPDFDoc.Version = CType(4, PDFVersion)
                        ElseIf strPDFVersion = "v1.5" Then
                            myPDFDoc.Version = CType(5, PDFVersion)
                        ElseIf strPDFVersion = "v1.6" Then
                            myPDFDoc.Version = CType(6, PDFVersion)
                        End If
                    End If

                    errorLine = 370
                    strTIFFileName = myPDFFullPath.Replace(".pdf", ".tif")
                    Dim bestResolution As Integer

                    ' 300 DPI by default because 400 DPI TIFF increases the size of the fax
                    bestResolution = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ScaleToResolution", "300"))

                    numberOfPages = myPDFDoc.GetPageCount
                    myPDFDoc.SaveAsMultiPageTiff("1-" & CStr(numberOfPages), strTIFFileName, bestResolution)

                    errorLine = 371

                    GlobalShared.WriteToLog("SaveEmailAsPDF", "Successfully saved email (only) as TIFF: " & strTIFFileName)

                    ' Set up pointer to return as the 'email'
                    strPDFEmailFileName = strTIFFileName

                    errorLine = 375

                    strSenderEmailAddress = GlobalShared.FetchSenderSMTPAddress(rdoMyEmail)

                    strFileNameOnly = Path.GetFileName(strTIFFileName)
                    strIndexXml =
                      "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "Windows-1252" & Chr(
                          34) & "?>" & vbNewLine &
                      "<!--DocumentProfile-->" & vbNewLine &
                      "<DocumentProfile>" & vbNewLine &
                      "<Index>" & vbNewLine &
                      "<To>" & GlobalShared.XMLEncode(rdoMyEmail.To) & "</To>" & vbNewLine &
                      "<From>" & GlobalShared.XMLEncode(strSenderEmailAddress) & "</From>" & vbNewLine &
                      "<CC>" & GlobalShared.XMLEncode(rdoMyEmail.CC) & "</CC>" & vbNewLine &
                      "<Subject>" & GlobalShared.XMLEncode(rdoMyEmail.Subject) & "</Subject>" & vbNewLine &
                      "<Date>" & rdoMyEmail.ReceivedTime & "</Date>" & vbNewLine &
                      "</Index>" & vbNewLine &
                      "<FileList>" & vbNewLine &
                      "<MessageBody>" & GlobalShared.XMLEncode(strFileNameOnly) & "</MessageBody>" & vbNewLine

                    strAttachmentsXml = ""
                    ' The index lists every converted attachment's original name, although this
                    ' TIFF holds only the mail.
                    For nAttachment = 1 To m_listOfOriginalAttachments.Count
                        strAttachmentsXml = _
                            strAttachmentsXml &
                             "<Attachment" & nAttachment & ">" & GlobalShared.XMLEncode(
                                 CStr(m_listOfOriginalAttachments(nAttachment - 1))) &
                             "</Attachment" & nAttachment & ">" &
                             vbNewLine
                    Next
                    strIndexXml = strIndexXml & strAttachmentsXml
                    strIndexXml = strIndexXml & "</FileList>"
                    strIndexXml = strIndexXml & "</DocumentProfile>"


                    strMyTextFileName = strTIFFileName.Replace(".tif", ".xml")
                    saverequest = New System.IO.StreamWriter(strMyTextFileName)
                    saverequest.Write(strIndexXml)
                    saverequest.Flush()
                    saverequest.Close()
                    saverequest.Dispose()
                    saverequest = Nothing

                    errorLine = 400
                    myPDFDoc.Close()
                    myPDFDoc.Dispose()
                    myPDFDoc = Nothing
                End If

                ' Attachment output: each converted PDF becomes its own TIFF named after the mail
                ' file plus the attachment stem, so Subject.pdf with Report.docx gives
                ' Subject-Report.tif. No XML index is written for these.
                If saveAttachmentWanted Then
                    Dim nDocInfo As Integer
                    Dim docToSave As String
                    Dim tiffAttachmentFileName As String

                    errorLine = 410
                    GlobalShared.WriteToLog("SaveEmailAsPDF", "Preparing to roll through " & CStr(m_listOfAttachments.Count) & " attachments")

                    For nDocInfo = 1 To m_listOfAttachments.Count

                        docToSave = Path.GetFileNameWithoutExtension(CStr(m_listOfOriginalAttachments(nDocInfo - 1)))
                        docToSave = YSUtil_MakeValidFileName(docToSave)
                        tiffAttachmentFileName = myPDFFullPath.Replace(".pdf", "-" & docToSave & ".tif")

                        ' OverwriteWanted is read again for each attachment. With 0,
                        ' GetUniqueFileName appends -1, -2 and so on to a taken TIFF name;
                        ' otherwise the same name is reused.
                        nOverwriteWanted = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "OverwriteWanted", "1"))
                        If nOverwriteWanted = 0 Then
                            tiffAttachmentFileName = GetUniqueFileName(tiffAttachmentFileName)
                        End If

                        Dim attachPDFDoc As PDFDocument
                        Dim attachCountPages As Integer

                        attachPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")
                        errorLine = 4110
                        ' Item(nDocInfo - 1) because the loop counts from 1 while ArrayList
                        ' indexes start at 0.
                        attachPDFDoc.Load(m_listOfAttachments.Item(nDocInfo - 1))
                        errorLine = 4120
                        Dim otherBestResolution As Integer
                        ' 300 DPI by default because 400 DPI TIFF increases the size of the fax
                        otherBestResolution = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ScaleToResolution", "300"))
                        attachCountPages = attachPDFDoc.GetPageCount
                        errorLine = 4130
                        attachPDFDoc.SaveAsMultiPageTiff("1-" & CStr(attachCountPages), tiffAttachmentFileName, otherBestResolution)
                        errorLine = 4140
                        GlobalShared.WriteToLog("SaveEmailAsPDF", "Successfully saved attachment (only) as TIFF: " & tiffAttachmentFileName)
                        attachPDFDoc.Close()
                        attachPDFDoc.Dispose()
                        attachPDFDoc = Nothing
                    Next

                End If
            End If

            ' Clean-up runs only when the mail PDF was saved: the mail PDF, every converted and
            ' raw temp file, and the renamed copies made for embedding are deleted, while the
            ' TIFFs and XML files stay.
            YSUtil_DestroyComObject(rdoMyEmail)
            rdoMyEmail = Nothing

            GlobalShared.WriteToLog("SaveEmail", "Deleting PDF email: " & myPDFFullPath)
            GlobalShared.MyDeleteFile(myPDFFullPath)

            Dim item As Integer
            errorLine = 420
            For item = 1 To m_listOfAttachments.Count
                strFileToDelete = CStr(m_listOfAttachments(item - 1))
                GlobalShared.MyDeleteFile(strFileToDelete)
            Next
            errorLine = 422
            For item = 1 To m_listOfFailedAttachments.Count
                strFileToDelete = CStr(m_listOfFailedAttachments(item - 1))
                GlobalShared.MyDeleteFile(strFileToDelete)
            Next
            errorLine = 424
            ' The copies named after the original attachments sit beside the temp files.
            For item = 1 To m_listOfOriginalFailedAttachments.Count
                ' The copy's path is rebuilt the same way it was made above: the folder of the raw
                ' temp file plus the cleaned original name.
                strFileToDelete = Path.Combine(Path.GetDirectoryName(CStr(m_listOfFailedAttachments(item - 1))), YSUtil_MakeValidFileName(CStr(m_listOfOriginalFailedAttachments(item - 1))))
                GlobalShared.MyDeleteFile(strFileToDelete)
            Next
        End If

        ' The lists are dropped after every mail, so converters only have lists to append to while
        ' SaveEmailAsPDF is running.
        m_listOfAttachments = Nothing
        m_listOfOriginalAttachments = Nothing
        m_listOfFailedAttachments = Nothing
        m_listOfOriginalFailedAttachments = Nothing

        ' Returns the mail-only TIFF path when that output ran, otherwise the mail PDF path; it is
        ' empty when Word returned no document, the PDF could not be saved, or failed attachments
        ' cancelled the outputs.
        SaveEmailAsPDF = strPDFEmailFileName
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveEmail")

        SaveEmailAsPDF = ""

    End Function

    ''' <summary>
    ''' Joins a mail PDF and one attachment PDF in the order given by includeEmailPosition and
    ''' rasterises the result into a .tiff beside the mail PDF, using the four-letter extension
    ''' rather than the .tif of SaveEmailAsPDF. Compression and version settings are applied as in
    ''' SaveEmailAsPDF before the TIFF is written. Returns True when it reaches the end, or False
    ''' after a message box showing the stage marker.
    ''' </summary>
    Private Function SaveEmailWithAttachment(ByVal myPDFEmailFilePath As String, ByVal pdfFileName As String, ByVal includeEmailPosition As String) As Boolean
        Dim nBestResolution As Integer
        Dim errorLine As Integer
        Dim myAllOfTheDocs As ArrayList
        Dim strMyTiffFileName As String
        Dim myMergedPDFDoc As PDFDocument
        Dim nPages As Integer
        Dim nStartsAtPage As Integer
        Dim strFileCompressionLevel As String
        Dim strPDFVersion As String

        Dim result As Boolean = False

        On Error GoTo CatchAll

        errorLine = 300
        myMergedPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")

        myAllOfTheDocs = New ArrayList()

        ' The text must be exactly before, in lower case, for the mail to come first; any other
        ' value loads the attachment first and merges the mail after it.
        If includeEmailPosition = "before" Then
            GlobalShared.WriteToLog("SaveEmailAsPDF", "Loading (before): " & myPDFEmailFilePath)
            GlobalShared.WriteToLog("SaveEmailAsPDF", "Merging (before): " & pdfFileName)

            errorLine = 310
            myMergedPDFDoc.Load(myPDFEmailFilePath)

            errorLine = 320
            myAllOfTheDocs.Add(pdfFileName)

            errorLine = 330
            ' Here Merge receives a one-item ArrayList of paths rather than a single path.
            myMergedPDFDoc.Merge(myAllOfTheDocs)
        Else
            GlobalShared.WriteToLog("SaveEmailAsPDF", "Loading (after): " & pdfFileName)
            GlobalShared.WriteToLog("SaveEmailAsPDF", "Merging (after): " & myPDFEmailFilePath)

            errorLine = 340
            myMergedPDFDoc.Load(pdfFileName)

            errorLine = 350
            myAllOfTheDocs.Add(myPDFEmailFilePath)

            errorLine = 360
            myMergedPDFDoc.Merge(myAllOfTheDocs)
        End If

        errorLine = 370

        strFileCompressionLevel = GetSetting(YSUtil_GetAppTitle(), m_section, "CompressionLevel", "Default")
        If strFileCompressionLevel <> "Default" Then
            If strFileCompressionLevel = "Best" Then
                myMergedPDFDoc.CompressionLevel = CType(0, PDFCompressionLevel)
            ElseIf strFileCompressionLevel = "Normal" Then
                myMergedPDFDoc.CompressionLevel = CType(3, PDFCompressionLevel)
            ElseIf strFileCompressionLevel = "Low" Then
                myMergedPDFDoc.CompressionLevel = CType(1, PDFCompressionLevel)
            ElseIf strFileCompressionLevel = "Lowest" Then
                myMergedPDFDoc.CompressionLevel = CType(2, PDFCompressionLevel)
            End If
        End If

        errorLine = 380

        strPDFVersion = GetSetting(YSUtil_GetAppTitle(), m_section, "PDFVersion", "Default")
        If strPDFVersion <> "Default" Then
            If strPDFVersion = "v1.4" Then
                myMergedPDFDoc.Version = CType(4, PDFVersion)
            ElseIf strPDFVersion = "v1.5" Then
                myMergedPDFDoc.Version = CType(5, PDFVersion)
            ElseIf strPDFVersion = "v1.6" Then
                myMergedPDFDoc.Version = CType(6, PDFVersion)
            End If
        End If

        If includeEmailPosition = "before" Then
            errorLine = 390
            ' Both branches write the same file name and every page at the ScaleToResolution
            ' setting; they differ only in their stage markers.
            strMyTiffFileName = myPDFEmailFilePath.Replace(".pdf", ".tiff")
            ' 300 DPI by default because 400 DPI TIFF increases the size of the fax
            nBestResolution = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ScaleToResolution", "300"))
            nPages = myMergedPDFDoc.GetPageCount
            myMergedPDFDoc.SaveAsMultiPageTiff("1-" & CStr(nPages), strMyTiffFileName, nBestResolution)
        Else
            errorLine = 394
            strMyTiffFileName = myPDFEmailFilePath.Replace(".pdf", ".tiff")
            ' 300 DPI by default because 400 DPI TIFF increases the size of the fax
            nBestResolution = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ScaleToResolution", "300"))
            nStartsAtPage = myMergedPDFDoc.GetPageCount
            myMergedPDFDoc.SaveAsMultiPageTiff("1-" & CStr(nStartsAtPage), strMyTiffFileName, nBestResolution)
        End If

        errorLine = 400
        GlobalShared.WriteToLog("SaveEmailWithAttachment", "Successfully saved attachment with email as TIFF: " & strMyTiffFileName)

        errorLine = 410
        myMergedPDFDoc.Close()
        myMergedPDFDoc.Dispose()
        myMergedPDFDoc = Nothing

        If includeEmailPosition = "before" Then
            'Copy the Merged File as the Email PDF for the future reference.
            errorLine = 420
            My.Computer.FileSystem.CopyFile(myPDFEmailFilePath, pdfFileName, True)
        End If

        result = True
        SaveEmailWithAttachment = result
        Exit Function


CatchAll:
        YSUtil_MsgBox("Error occurred at " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveEmailWithAttachment")

        SaveEmailWithAttachment = result

    End Function

    ''' <summary>
    ''' Deletes the header block that Word shows at the top of a saved mail. If the first sentence
    ''' starts with From and contains Subject, the header is one sentence and only that is deleted.
    ''' Otherwise up to the first nine sentences are searched for one starting with Subject, and
    ''' that sentence and every one before it are deleted. The text checks are case-sensitive and
    ''' use the English words. Errors show a message box and leave the document as it is at that
    ''' point.
    ''' </summary>
    Private Sub RemoveEmailHeader(ByVal myWordDoc As Word.Document)
        Dim myWordLine As Integer = 0
        Dim myWordRange As Microsoft.Office.Interop.Word.Range
        Dim myWordSentences As Microsoft.Office.Interop.Word.Sentences
        Dim mySentenceText As String
        Dim mySentenceIndex As Integer

        On Error GoTo CatchAll

        myWordSentences = myWordDoc.Sentences

        If Not myWordSentences Is Nothing Then
            GlobalShared.WriteToLog("RemoveEmailHeader", "Number of lines: " & CStr(myWordSentences.Count))

            ' Word's Sentences collection is 1-based; a whole header block without sentence breaks
            ' comes back as this single first item.
            myWordRange = myWordSentences.Item(1)

            mySentenceText = myWordRange.Text
            GlobalShared.WriteToLog("RemoveEmailHeader", "Checking line: " & mySentenceText)

            If mySentenceText.StartsWith("From") And mySentenceText.Contains("Subject") Then
                GlobalShared.WriteToLog("RemoveEmailHeader", "Removing " & myWordRange.Text)
                myWordRange.Delete()
                myWordRange = Nothing

            Else
                For mySentenceIndex = 1 To myWordSentences.Count
                    myWordRange = myWordDoc.Sentences.Item(mySentenceIndex)
                    If Not myWordRange Is Nothing Then
                        mySentenceText = myWordRange.Text
                        GlobalShared.WriteToLog("RemoveEmailHeader", "Checking line: " & mySentenceText)
                        If mySentenceText.StartsWith("Subject") Then
                            myWordLine = mySentenceIndex
                            Exit For
                        End If
                    End If
                    myWordRange = Nothing
                    ' The test comes after the check, so sentence 9 is still examined before the
                    ' search stops.
                    If mySentenceIndex > 8 Then
                        Exit For
                    End If
                Next

                If myWordLine > 0 Then
                    GlobalShared.WriteToLog("RemoveEmailHeader", "Removing the first " & CStr(myWordLine) & " lines")
                    ' Deleting from the highest index down keeps the lower sentences at their
                    ' numbers; deleting upward would shift each next sentence into the slot just
                    ' emptied. With Subject at sentence 4, sentences 4, 3, 2 and 1 are removed.
                    For mySentenceIndex = myWordLine To 1 Step -1
                        myWordRange = myWordDoc.Sentences.Item(mySentenceIndex)
                        GlobalShared.WriteToLog("RemoveEmailHeader", "Removing " & myWordRange.Text)
                        myWordRange.Delete()
                        myWordRange = Nothing
                    Next
                End If

            End If
        End If

        Exit Sub


CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".RemoveEmailHeader")

    End Sub
    ''' <summary>
    ''' Puts the mailbox owner's name in bold at the top of the mail document with a black 3-point
    ''' line. When Word's Version starts with 12, a blank paragraph is inserted first, the line is
    ''' anchored at the start at 80 percent of the margin width, and then the name is written. Other
    ''' versions write the name first and anchor a full-width line to that paragraph. An empty owner
    ''' name leaves the document unchanged, and errors show the stage marker.
    ''' </summary>
    Private Sub PrependAccountName(ByVal olEmail As Outlook.MailItem, ByVal myWordDoc As Word.Document)
        Dim errorLine As Integer = 2
        Dim accountName As String
        Dim myDocumentRange As Word.Range
        Dim docLine As Word.LineFormat
        Dim docShape As Word.Shape
        Dim myTextRange As Word.Range

        On Error GoTo CatchAll
        accountName = FetchMailboxOwnerName(olEmail)
        If accountName <> "" Then
            GlobalShared.WriteToLog("PrependAccountName", "Word Version: " & m_wordApp.Version)
            If m_wordApp.Version.StartsWith("12") Then
                errorLine = 4
                myDocumentRange = myWordDoc.Range(0, 0)
                myDocumentRange.InsertAfter(" " & vbCrLf)
                myDocumentRange = Nothing

                errorLine = 6

                myTextRange = myWordDoc.Range(0, 0)

                ' AddLine(0, 0, 300, 0) draws a horizontal line anchored to the collapsed range at
                ' the start of the document; the relative size settings below then replace that
                ' fixed width.
                docShape = myWordDoc.Shapes.AddLine(0, 0, 300, 0, myTextRange)

                With docShape
                    .RelativeHorizontalSize = Microsoft.Office.Interop.Word.WdRelativeHorizontalSize.wdRelativeHorizontalSizeMargin
                    .RelativeHorizontalPosition = _
                        Microsoft.Office.Interop.Word.WdRelativeHorizontalPosition.wdRelativeHorizontalPositionCharacter
                    .LeftRelative = 0
                    .WidthRelative = 80
                End With
                docLine = docShape.Line
                docLine.ForeColor.RGB = RGB(0, 0, 0)
                docLine.Style = Microsoft.Office.Core.MsoLineStyle.msoLineSingle
                docLine.Weight = 3
                docLine.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

                errorLine = 8

                ' myTextRange was taken at position 0 before the line was added, so setting its
                ' Text puts the name at the very start, ahead of the blank line inserted earlier.
                myTextRange.Font.Bold = True
                myTextRange.Text = accountName
                myTextRange.InsertParagraphAfter()
                myTextRange = Nothing

            Else
                errorLine = 4
                myDocumentRange = myWordDoc.Range(0, 0)
                myDocumentRange.Font.Bold = True
                myDocumentRange.Text = accountName
                myDocumentRange.InsertAfter(" " & vbCrLf)
                myDocumentRange.InsertParagraphAfter()

                errorLine = 6
                ' Here the line is anchored to the range that now holds the name, and TopRelative
                ' with the paragraph-relative position places it against that paragraph.
                docShape = myWordDoc.Shapes.AddLine(0, 0, 300, 0, myDocumentRange)

                With docShape
                    .RelativeVerticalPosition = _
                        Microsoft.Office.Interop.Word.WdRelativeVerticalPosition.wdRelativeVerticalPositionParagraph
                    .TopRelative = 2
                    .RelativeHorizontalSize = Microsoft.Office.Interop.Word.WdRelativeHorizontalSize.wdRelativeHorizontalSizeMargin
                    .RelativeHorizontalPosition = _
                     Microsoft.Office.Interop.Word.WdRelativeHorizontalPosition.wdRelativeHorizontalPositionCharacter
                    .LeftRelative = 0
                    .WidthRelative = 100
                End With
                docLine = docShape.Line
                docLine.ForeColor.RGB = RGB(0, 0, 0)
                docLine.Style = Microsoft.Office.Core.MsoLineStyle.msoLineSingle
                docLine.Weight = 3
                docLine.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

                myDocumentRange = Nothing

            End If
        End If
        Exit Sub

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".PrependAccountName")

    End Sub
    ''' <summary>
    ''' Adds centred page numbers to the primary footer of the first section; the True argument
    ''' includes the first page. LinkToPrevious is set before the numbers are added. Returns True on
    ''' success, or False after a message box on error.
    ''' </summary>
    Private Function AddPageNumbers(ByVal myWordDoc As Word.Document) As Boolean
        Dim res As Boolean = False
        Dim myDocumentSection As Word.Section
        Dim wordDocHeadersFooters As Word.HeadersFooters
        Dim wordDocPageNumbers As Word.PageNumbers

        On Error GoTo CatchAll
        myDocumentSection = myWordDoc.Sections.Item(1)
        wordDocHeadersFooters = myDocumentSection.Footers
        wordDocHeadersFooters.Item(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).LinkToPrevious = True

        wordDocPageNumbers = _
            wordDocHeadersFooters.Item(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).PageNumbers
        wordDocPageNumbers.Add(Word.WdPageNumberAlignment.wdAlignPageNumberCenter, True)

        wordDocPageNumbers = Nothing
        wordDocHeadersFooters = Nothing
        myDocumentSection = Nothing

        res = True
        AddPageNumbers = res
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".AddPageNumbers")

        AddPageNumbers = res
    End Function
    ''' <summary>
    ''' Returns findIn with every case-insensitive match of pattern replaced by replace, or findIn
    ''' unchanged when nothing matches or findIn is empty. An empty pattern shows a message box and
    ''' returns findIn. An invalid pattern is reported in two message boxes and also returns findIn.
    ''' With findIn RE: Invoice, pattern ^re:\s* and an empty replace, the result is Invoice.
    ''' </summary>
    Private Function ReplaceRegularExpressionMatch(ByVal findIn As String, ByVal pattern As String, ByVal replace As String) As String
        Dim replaceWith As String = findIn
        Dim r As System.Text.RegularExpressions.Regex

        On Error GoTo CatchAll

        If findIn <> "" Then
            If pattern <> "" Then
                r = New System.Text.RegularExpressions.Regex(pattern, RegexOptions.IgnoreCase)
                If r.IsMatch(findIn) Then
                    replaceWith = System.Text.RegularExpressions.Regex.Replace(findIn, pattern, replace, RegexOptions.IgnoreCase)
                End If
                r = Nothing
            Else
                YSUtil_MsgBox("Error occurred.  Reason: No pattern specified.", MsgBoxStyle.OkOnly, m_section & ".FindRegularExpressionMatch")
            End If
        End If

        ReplaceRegularExpressionMatch = replaceWith
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".FindRegularExpressionMatch")

        Err.Clear()

        YSUtil_MsgBox("Continuing...", MsgBoxStyle.OkOnly, m_section & ".FindRegularExpressionMatch")

        ReplaceRegularExpressionMatch = replaceWith

    End Function
    ''' <summary>
    ''' Finds the name to print as the account. For a mail in a delegate Exchange mailbox it is that
    ''' mailbox owner's name; otherwise it is the current profile user's name. The RDO session is
    ''' created here too if it does not exist yet. On an error the current user's name read at the
    ''' start is returned, or Nothing if the error came before that read, which PrependAccountName
    ''' treats like an empty string.
    ''' </summary>
    Private Function FetchMailboxOwnerName(ByVal olEmail As Outlook.MailItem) As String
        Dim myOwnerName As String
        Dim myMailboxName As String
        Dim errorLine As Integer = 2
        Dim rdoCurrentUser As RDOAddressEntry
        Dim rdoStore As RDOStore
        Dim rdoExchangeMailboxStore As RDOExchangeMailboxStore
        Dim rdoCurrentMessage As RDOMail
        Dim olNamespace As Outlook.NameSpace

        On Error GoTo CatchAll

        If m_RDOSession Is Nothing Then
            olNamespace = olEmail.Session
            m_RDOSession = CreateObject("SSOutlook.SSRDOSession")
            m_RDOSession.MAPIOBJECT = olNamespace.MAPIOBJECT
            olNamespace = Nothing
        End If

        errorLine = 4

        rdoCurrentUser = m_RDOSession.CurrentUser
        myOwnerName = rdoCurrentUser.Name

        rdoCurrentUser = Nothing
        errorLine = 6

        rdoCurrentMessage = m_RDOSession.GetRDOObjectFromOutlookObject(olEmail)
        rdoStore = rdoCurrentMessage.Store
        ' Only stores of kind skDelegateExchangeMailbox report their owner; every other kind of
        ' store gives the current user.
        If rdoStore.StoreKind = TxStoreKind.skDelegateExchangeMailbox Then
            errorLine = 8
            ' The store is cast to RDOExchangeMailboxStore to reach Owner, which the plain
            ' RDOStore does not expose.
            rdoExchangeMailboxStore = rdoStore
            rdoCurrentUser = rdoExchangeMailboxStore.Owner
            myMailboxName = rdoCurrentUser.Name
            rdoCurrentUser = Nothing
            rdoExchangeMailboxStore = Nothing


        Else
            errorLine = 10
            rdoCurrentUser = m_RDOSession.CurrentUser
            myMailboxName = rdoCurrentUser.Name
            rdoCurrentUser = Nothing

        End If
        rdoStore = Nothing
        rdoCurrentMessage = Nothing

        FetchMailboxOwnerName = myMailboxName
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " &
            Err.Description, MsgBoxStyle.OkOnly, m_section & ".FetchMailboxOwnerName")

        FetchMailboxOwnerName = myOwnerName
    End Function

    ''' <summary>
    ''' Copies mail details into a PDFOne document info: the sender name as author, the sender
    ''' address as both keywords and title, the subject, and the current Windows user's name as
    ''' creator, then logs each. It needs m_RDOSession to exist already. Returns True, or False
    ''' after a message box on error.
    ''' </summary>
    Private Function FillDocInfo(ByVal olEmail As Outlook.MailItem, ByVal myPDFDocInfo As PDFDocInfo) As Boolean
        Dim res As Boolean = False
        Dim strSenderEmailBOX As String
        Dim strMessage As String
        Dim rdoCurrentUser As RDOAddressEntry

        On Error GoTo CatchAll

        With myPDFDocInfo
            .Author = olEmail.SenderName
            strSenderEmailBOX = olEmail.SenderEmailAddress
            .Keywords = strSenderEmailBOX
            .Subject = olEmail.Subject
            .Title = strSenderEmailBOX

            rdoCurrentUser = m_RDOSession.CurrentWindowsUser
            .Creator = rdoCurrentUser.Name

            GlobalShared.WriteToLog("FillDocInfo", "Author: " & .Author)
            GlobalShared.WriteToLog("FillDocInfo", "Keywords: " & .Keywords)
            GlobalShared.WriteToLog("FillDocInfo", "Subject: " & .Subject)
            GlobalShared.WriteToLog("FillDocInfo", "Title: " & .Title)
            GlobalShared.WriteToLog("FillDocInfo", "Creator: " & .Creator)
        End With

        rdoCurrentUser = Nothing

        res = True
        FillDocInfo = res
        Exit Function

CatchAll:
        strMessage = "Error occurred. Reason: " & Err.Description
        YSUtil_MsgBox(strMessage, MsgBoxStyle.OkOnly, m_section & ".FillDocInfo")

        FillDocInfo = res
    End Function

    ''' <summary>
    ''' Saves the Word document as a PDF with a fallback: SaveAs with the PDF format first, and
    ''' ExportAsFixedFormat to the same path if an error is pending after that. Each failure shows a
    ''' message box, and only when both fail is False returned. The paper size from the PaperSize
    ''' setting, Letter by default, is applied before saving.
    ''' </summary>
    Private Function SafeSaveAsPDF(ByVal myWordDoc As Word.Document, ByVal myPDFEmailFilePath As String) As Boolean
        Dim strMessage As String
        Dim myPageSetup As Word.PageSetup

        On Error Resume Next

        Err.Clear()

        Dim myPDFSaved As Boolean = True

        myPageSetup = myWordDoc.PageSetup
        ' PaperSize is stored as the numeric WdPaperSize value; the default is the Letter member
        ' turned into text.
        myPageSetup.PaperSize = _
            CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "PaperSize", CStr(Word.WdPaperSize.wdPaperLetter)))

        myWordDoc.SaveAs(myPDFEmailFilePath, Word.WdSaveFormat.wdFormatPDF,
                     AddToRecentFiles:=False)
        If Err.Number Then
            strMessage = "Error occurred: Could not save as PDF.  Reason: " & Err.Description &
                "; Saving to " & myPDFEmailFilePath & "; " & "Continuing..."
            YSUtil_MsgBox(strMessage, MsgBoxStyle.OkOnly, m_section & ".SafeSaveAsPDF")
            Err.Clear()

            myWordDoc.ExportAsFixedFormat(myPDFEmailFilePath, Word.WdExportFormat.wdExportFormatPDF)
            If Err.Number Then
                strMessage = "Error occurred.  Could not export as PDF.  Reason: " & Err.Description
                YSUtil_MsgBox(strMessage, MsgBoxStyle.OkOnly, m_section & ".SafeSaveAsPDF")

                myPDFSaved = False
            End If
        End If

        myPageSetup = Nothing
        SafeSaveAsPDF = myPDFSaved
    End Function

    ''' <summary>
    ''' When a compression level or PDF version other than Default is set, loads the PDF, applies
    ''' them and writes every page into a .tiff beside it at the ScaleToResolution setting. With
    ''' both settings at Default nothing is loaded or written and True is returned. On error it
    ''' shows the stage marker, closes the document if one was made, and returns False.
    ''' </summary>
    Private Function AdjustCompressionLevelAndPDFVersion(ByVal pdfFileName As String) As Boolean
        Dim result As Boolean = False

        Dim errorLine As Integer
        Dim strPDFCompressionLevel As String
        Dim strPDFVersion As String
        Dim myPDFDoc As PDFDocument
        Dim strTiffFullPath As String
        Dim resolution As Integer
        Dim numberOfPages As Integer

        On Error GoTo CatchAll

        strPDFCompressionLevel = GetSetting(YSUtil_GetAppTitle(), m_section, "CompressionLevel", "Default")
        strPDFVersion = GetSetting(YSUtil_GetAppTitle(), m_section, "PDFVersion", "Default")
        If strPDFCompressionLevel <> "Default" Or strPDFVersion <> "Default" Then

            myPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")
            errorLine = 32
            myPDFDoc.Load(pdfFileName)

            errorLine = 34
            If strPDFCompressionLevel <> "Default" Then
                If strPDFCompressionLevel = "Best" Then
                    myPDFDoc.CompressionLevel = CType(0, PDFCompressionLevel)
                ElseIf strPDFCompressionLevel = "Normal" Then
                    myPDFDoc.CompressionLevel = CType(3, PDFCompressionLevel)
                ElseIf strPDFCompressionLevel = "Low" Then
                    myPDFDoc.CompressionLevel = CType(1, PDFCompressionLevel)
                ElseIf strPDFCompressionLevel = "Lowest" Then
                    myPDFDoc.CompressionLevel = CType(2, PDFCompressionLevel)
                End If
            End If

            errorLine = 36

            If strPDFVersion <> "Default" Then
                If strPDFVersion = "v1.4" Then
                    myPDFDoc.Version = CType(4, PDFVersion)
                ElseIf strPDFVersion = "v1.5" Then
                    myPDFDoc.Version = CType(5, PDFVersion)
                ElseIf strPDFVersion = "v1.6" Then
                    myPDFDoc.Version = CType(6, PDFVersion)
                End If
            End If

            errorLine = 37
            strTiffFullPath = pdfFileName.Replace(".pdf", ".tiff")
            ' 300 DPI by default because 400 DPI TIFF increases the size of the fax
            resolution = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "ScaleToResolution", "300"))

            numberOfPages = myPDFDoc.GetPageCount
            myPDFDoc.SaveAsMultiPageTiff("1-" & CStr(numberOfPages), strTiffFullPath, resolution)
            errorLine = 38
            myPDFDoc.Close()
            myPDFDoc.Dispose()
            myPDFDoc = Nothing

        End If
        result = True
        AdjustCompressionLevelAndPDFVersion = result
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly,
            m_section & ".AdjustCompressionAndVersion")
        If Not myPDFDoc Is Nothing Then
            myPDFDoc.Close()
        End If

        AdjustCompressionLevelAndPDFVersion = result
    End Function
    ''' <summary>
    ''' Builds the base file name, without folder or extension, the way SaveEmailAsPDF does: the
    ''' cleaned subject, or RenameIt's template result when AutomaticRename is on, falling back to
    ''' the subject when RenameIt fails. It reads attachments through Outlook rather than RDO and
    ''' does not cut the subject to 100 characters. On error it shows the stage marker and returns
    ''' Nothing.
    ''' </summary>
    Public Function PreparePDFFileName(ByVal olEmail As Outlook.MailItem) As String
        Dim myOutlookName As String
        Dim myFileName As String
        Dim bAutomaticRename As Integer
        Dim errorLine As Integer

        On Error GoTo CatchAll
        errorLine = 10
        myOutlookName = Trim(olEmail.Subject)
        If myOutlookName = "" Then
            myOutlookName = "[no email subject]"
        End If

        errorLine = 102

        myFileName = YSUtil_MakeValidFileName(myOutlookName)

        errorLine = 104

        bAutomaticRename = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "AutomaticRename", "1"))

        errorLine = 106

        If bAutomaticRename Then
            errorLine = 108
            Dim attachmentNameWithoutExtension As String = String.Empty
            Dim olAttachments As Outlook.Attachments
            olAttachments = olEmail.Attachments

            If Not olAttachments Is Nothing Then
                If olAttachments.Count > 0 Then
                    attachmentNameWithoutExtension = System.IO.Path.GetFileNameWithoutExtension(olAttachments.Item(1).FileName)
                End If
            End If
            myFileName = RenameIt(olEmail, attachmentNameWithoutExtension)

            If myFileName = "" Then
                errorLine = 110
                myFileName = YSUtil_MakeValidFileName(myOutlookName)
            End If
        End If

        errorLine = 120

        PreparePDFFileName = myFileName.Trim
        Exit Function

CatchAll:

        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ". Reason: " &
             Err.Description, MsgBoxStyle.OkOnly, m_section & ".PreparePDFFileName")

    End Function
    ''' <summary>
    ''' Fills the AutomaticRenameKeywords template, by default &lt;subject&gt; - &lt;received
    ''' date&gt;. Keywords are matched without regard to case and replaced in this order: received
    ''' date, sender name, sender address, to, subject, attachment name, and the result is passed
    ''' through YSUtil_MakeValidFileName. On an error it shows a message and returns an empty
    ''' string, which both callers take as the sign to fall back to the plain subject.
    ''' </summary>
    Private Function RenameIt(ByVal olEmail As Outlook.MailItem, Optional ByVal attachmentNameWithoutExtension As String = "") As String
        Dim myOutlookName As String
        Dim myNewDateTime As String
        Dim senderName As String
        Dim senderAddress As String
        Dim toAddress As String
        Dim limit As Integer
        Dim lLen As Integer
        Dim mySafeMailItem As SafeMailItem
        Dim senderEntry As AddressEntry
        Dim outlookMessageFormat As String
        Dim errorLine As Integer
        Dim myExtendedMAPIProperties As CExtendedMAPIProperties
        Dim replacementAttachmentSave As String

        On Error GoTo CatchAll


        outlookMessageFormat = GetSetting(YSUtil_GetAppTitle(), m_section, "AutomaticRenameKeywords", "<subject> - <received date>")

        GlobalShared.WriteToLog("RenameIt", "Rename Keywords: " & outlookMessageFormat)

        ' The date is only read and formatted when the template asks for it; the same holds for
        ' every keyword below.
        If outlookMessageFormat.IndexOf("<received date>", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Dim customFormat As String
            Dim myOriginalDateTime As Date

            ' AutomaticRenameDateTimeFormat is a .NET custom date format string applied with
            ' ToString.
            customFormat = GetSetting(YSUtil_GetAppTitle(), m_section, "AutomaticRenameDateTimeFormat", "yyyy/MM/dd HH:mm")
            myOriginalDateTime = olEmail.ReceivedTime
            GlobalShared.WriteToLog("RenameIt", "Replacement Date: " & myOriginalDateTime.ToString(customFormat))

            If myOriginalDateTime.Year = 4501 Then
                ' No receipt date (e.g. drafts), so use the sent date
                myOriginalDateTime = olEmail.SentOn
                GlobalShared.WriteToLog("RenameIt", "New Replacement Date: " & myOriginalDateTime.ToString(customFormat))
            End If

            myNewDateTime = myOriginalDateTime.ToString(customFormat)
            ' Slashes and colons may not appear in a Windows file name, so they become hyphens.
            ' With the default format yyyy/MM/dd HH:mm the text comes out as yyyy-MM-dd HH-mm.
            myNewDateTime = Replace(myNewDateTime, "/", "-")
            myNewDateTime = Replace(myNewDateTime, ":", "-")
            ' Replace with CompareMethod.Text swaps every occurrence regardless of case, so
            ' <Received Date> is filled as well.
            outlookMessageFormat = Replace(outlookMessageFormat, "<received date>", myNewDateTime, , , CompareMethod.Text)
        End If

        ' InStr returns a 1-based position and 0 when not found, so any match is non-zero and
        ' counts as True.
        If InStr(1, outlookMessageFormat, "<sender name>", CompareMethod.Text) Then
            senderName = olEmail.SenderName
            outlookMessageFormat = Replace(outlookMessageFormat, "<sender name>", senderName, , , CompareMethod.Text)
        End If

        If InStr(1, outlookMessageFormat, "<sender address>", CompareMethod.Text) Then
            myExtendedMAPIProperties = New CExtendedMAPIProperties

            ' The COM object created here is given the mail as its Item and supplies the sender
            ' entry and the To line used below.
            mySafeMailItem = CreateObject("SSOutlook.SSSafeMailItem")
            mySafeMailItem.Item = olEmail
            If Not mySafeMailItem.Sender Is Nothing Then
                senderEntry = mySafeMailItem.Sender
                ' An EX sender entry holds an Exchange address, so GetSMTPAddress is asked for the
                ' SMTP form; other types, and a missing sender, use GetSenderEmailAddress.
                If senderEntry.Type = "EX" Then
                    senderAddress = myExtendedMAPIProperties.GetSMTPAddress(senderEntry)
                Else
                    senderAddress = myExtendedMAPIProperties.GetSenderEmailAddress(mySafeMailItem)
                End If
                senderEntry = Nothing
            Else
                senderAddress = myExtendedMAPIProperties.GetSenderEmailAddress(mySafeMailItem)
            End If

            mySafeMailItem = Nothing
            outlookMessageFormat = Replace(outlookMessageFormat, "<sender address>", senderAddress, , , CompareMethod.Text)
            myExtendedMAPIProperties = Nothing
        End If


        If InStr(1, outlookMessageFormat, "<to>", CompareMethod.Text) Then
            myExtendedMAPIProperties = New CExtendedMAPIProperties
            mySafeMailItem = CreateObject("SSOutlook.SSSafeMailItem")
            mySafeMailItem.Item = olEmail
            toAddress = ""
            ' An empty To line replaces the keyword with nothing.
            If mySafeMailItem.To <> "" Then
                toAddress = mySafeMailItem.To
                If toAddress.Length > m_replacementToEmailAddressLimit Then
                    toAddress = Left(toAddress, m_replacementToEmailAddressLimit) & "..."
                End If
            End If
            mySafeMailItem = Nothing
            outlookMessageFormat = Replace(outlookMessageFormat, "<to>", toAddress, , , CompareMethod.Text)
            myExtendedMAPIProperties = Nothing
        End If


        errorLine = 4380

        myOutlookName = olEmail.Subject
        myOutlookName = YSUtil_MakeValidFileName(myOutlookName)

        errorLine = 4382
        ' The subject fills what is left of 127 characters after the rest of the template. lLen
        ' counts the template as it now stands, with the other keywords already filled and the 9
        ' characters of <subject> itself, so a 30-character template cuts the subject to 97. At
        ' 127 characters or more, <subject> is not replaced here.
        lLen = Len(outlookMessageFormat)

        limit = 127

        If lLen < limit Then
            errorLine = 4384
            myOutlookName = Left(myOutlookName, limit - lLen)

            errorLine = 4386
            outlookMessageFormat = Replace(outlookMessageFormat, "<subject>", myOutlookName, , , CompareMethod.Text)
        End If

        ' Without an attachment name the <attachment name> keyword is not replaced here.
        If attachmentNameWithoutExtension <> "" Then
            replacementAttachmentSave = YSUtil_MakeValidFileName(attachmentNameWithoutExtension)
            GlobalShared.WriteToLog("RenameIt", "Replacement attachment save: " & replacementAttachmentSave)
            Dim result As Integer = outlookMessageFormat.IndexOf("<attachment name>", System.StringComparison.OrdinalIgnoreCase)
            If result <> -1 Then
                outlookMessageFormat = Replace(outlookMessageFormat, "<attachment name>", replacementAttachmentSave, , , CompareMethod.Text)
            End If
        End If

        RenameIt = YSUtil_MakeValidFileName(outlookMessageFormat)
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".RenameIt")

        RenameIt = ""
    End Function

    ''' <summary>
    ''' Converts every visible attachment of an RDO message by its lower-cased extension. Each is
    ''' saved to a temp file and handed to the matching converter; on success the converter has
    ''' added its PDF to m_listOfAttachments and the original name is recorded, while a failure or
    ''' an unknown type keeps the raw temp file in the failed lists. It runs again through
    ''' SaveMSGAsPDF for nested messages. Returns True when the loop ends, or False after a message
    ''' box, leaving later attachments unprocessed.
    ''' </summary>
    Private Function SaveAttachmentsAsPDF(ByVal myRDOEmail As RDOMail) As Boolean
        Dim item As Integer
        Dim skipAttachment As Boolean
        Dim tempFileName As String
        Dim strDocument As String
        Dim strMyPDFName As String
        Dim strDocumentType As String
        Dim errorLine As Integer
        Dim strMyDecryptedPDFName As String
        Dim strMyTextFileName As String
        Dim strTempOutlookMSGName As String
        Dim rdoAttachment As RDOAttachment
        Dim rdoAttachments As RDOAttachments

        Dim result As Boolean = False
        Dim rawFailedAttachmentsAlwaysWanted As Boolean

        On Error GoTo CatchAll

        ' RawAttachmentsAlwaysWanted keeps every attachment raw instead of converting it, but only
        ' while SaveAttachmentsWanted reads as False; when separate attachment TIFFs are wanted,
        ' conversion goes ahead.
        rawFailedAttachmentsAlwaysWanted = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "RawAttachmentsAlwaysWanted", "False"))
        If rawFailedAttachmentsAlwaysWanted Then
            Dim saveattachmentsWanted As Boolean
            saveattachmentsWanted = CBool(GetSetting(YSUtil_GetAppTitle(), m_section, "SaveAttachmentsWanted", "False"))
            If saveattachmentsWanted Then
                rawFailedAttachmentsAlwaysWanted = False
            End If
        End If

        rdoAttachments = myRDOEmail.Attachments
        ' RDO collections are 1-based, so the loop runs from 1 to Count.
        For item = 1 To rdoAttachments.Count

            errorLine = 4
            rdoAttachment = rdoAttachments.Item(item)
            skipAttachment = rdoAttachment.Hidden
            If skipAttachment = False Then
                RaiseEvent Progress("Attachment: " & rdoAttachment.FileName)
                GlobalShared.WriteToLog("SaveAttachmentsAsPDF", "Working on " & "Attachment: " & rdoAttachment.FileName)

                strDocumentType = Path.GetExtension(rdoAttachment.FileName)
                strDocumentType = strDocumentType.ToLower

                ' A PDF attachment is used as it is when PDFOne can load it. If loading fails it
                ' goes through ConvertToTiff and SaveIMGAsPDF; if that also gives nothing, the
                ' original temp PDF is kept as a raw file.
                If strDocumentType = ".pdf" Then
                    errorLine = 60
                    tempFileName = My.Computer.FileSystem.GetTempFileName
                    tempFileName = tempFileName.Replace(".tmp", ".pdf")
                    rdoAttachment.SaveAsFile(tempFileName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        m_listOfFailedAttachments.Add(tempFileName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        errorLine = 62
                        Dim myPDFDoc As PDFDocument
                        Dim fs As System.IO.FileStream
                        Dim myImages As ArrayList

                        myPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")
                        ' The PDF is loaded from a read-only stream, which both branches below
                        ' close before the temp file is used again.
                        fs = New System.IO.FileStream(tempFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                        Dim numberOfImages As Integer = 0
                        Dim loadFailed As Boolean = False
                        On Error Resume Next
                        Err.Clear()
                        myPDFDoc.Load(fs)
                        If Err.Number <> 0 Then
                            loadFailed = True
                            Err.Clear()
                        End If
                        errorLine = 64
                        GlobalShared.WriteToLog("SaveAttachmentsAsPDF", "LoadFailed: " & CStr(loadFailed))

                        If loadFailed = False Then
                            ' Image elements are counted and logged, but the count is then reset
                            ' to 0, so images alone never send a PDF to conversion; only a load
                            ' failure does.
                            myImages = myPDFDoc.GetPageElements("-", CType(29, PDFPageElementType))
                            numberOfImages = myImages.Count
                            If numberOfImages > 0 Then
                                GlobalShared.WriteToLog("SaveAttachmentsAsPDF", "Ignoring images and attempting to process")
                                numberOfImages = 0
                            End If
                        End If

                        On Error GoTo CatchAll

                        errorLine = 66
                        If numberOfImages > 0 Or loadFailed = True Then
                            GlobalShared.WriteToLog("SaveAttachmentsAsPDF", "PDF Conversion required")

                            myImages = Nothing
                            myPDFDoc.Close()
                            myPDFDoc.Dispose()
                            myPDFDoc = Nothing
                            fs.Close()
                            fs.Dispose()
                            fs = Nothing

                            errorLine = 68
                            ' The conversion goes through the external helper and can wait up to
                            ' two minutes. The TIFF it returns is made into a PDF by SaveIMGAsPDF
                            ' and then deleted whether or not that worked.
                            strDocument = ConvertToTiff(tempFileName)
                            If strDocument <> "" Then
                                Dim saveAttachment As Boolean

                                saveAttachment = SaveIMGAsPDF(strDocument)

                                If saveAttachment = False Then
                                    m_listOfFailedAttachments.Add(tempFileName)
                                    m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                                    GlobalShared.MyDeleteFile(strDocument)
                                Else
                                    m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                                    GlobalShared.MyDeleteFile(strDocument)
                                End If
                            Else
                                m_listOfFailedAttachments.Add(tempFileName)
                                m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                            End If
                        Else
                            myImages = Nothing
                            myPDFDoc.Close()
                            myPDFDoc.Dispose()
                            myPDFDoc = Nothing
                            fs.Close()
                            fs.Dispose()
                            fs = Nothing

                            ' A loadable PDF is used directly as the converted file without
                            ' copying, and it is deleted with the other converted files at the end
                            ' of SaveEmailAsPDF.
                            m_listOfAttachments.Add(tempFileName)
                            m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        End If
                    End If

                ElseIf strDocumentType = ".htm" Or strDocumentType = ".html" Or strDocumentType = ".rtf" Or strDocumentType = ".doc" Or strDocumentType = ".docx" Then
                    Dim saveAttachment As Boolean

                    errorLine = 80
                    strMyPDFName = My.Computer.FileSystem.GetTempFileName
                    strMyPDFName = strMyPDFName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyPDFName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        saveAttachment = SaveDOCAsPDF(strMyPDFName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strMyPDFName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        GlobalShared.MyDeleteFile(strMyPDFName)
                    End If

                ElseIf strDocumentType = ".xls" Or strDocumentType = ".xlsx" Or strDocumentType = ".xlsm" Or strDocumentType = ".csv" Then
                    Dim saveAttachment As Boolean

                    errorLine = 90
                    strMyDecryptedPDFName = My.Computer.FileSystem.GetTempFileName
                    strMyDecryptedPDFName = strMyDecryptedPDFName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyDecryptedPDFName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        saveAttachment = SaveXLSAsPDF(strMyDecryptedPDFName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strMyDecryptedPDFName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        GlobalShared.MyDeleteFile(strMyDecryptedPDFName)
                    End If

                ElseIf strDocumentType = ".ppt" Or strDocumentType = ".pptx" Then
                    Dim saveAttachment As Boolean
                    errorLine = 100
                    strMyPDFName = My.Computer.FileSystem.GetTempFileName
                    strMyPDFName = strMyPDFName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyPDFName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        saveAttachment = SavePPTAsPDF(strMyPDFName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strMyPDFName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        GlobalShared.MyDeleteFile(strMyPDFName)
                    End If

                ElseIf strDocumentType = ".jpg" Or strDocumentType = ".jpeg" Or strDocumentType = ".gif" Or strDocumentType = ".tif" Or strDocumentType = ".tiff" Or strDocumentType = ".png" Or strDocumentType =
                    ".bmp" Or strDocumentType = ".fax" Or strDocumentType = ".emf" Or strDocumentType = ".psd" Or strDocumentType = ".pcd" Or strDocumentType = ".pcx" Or strDocumentType = ".pnm" Or strDocumentType =
                    ".tga" Or strDocumentType = ".tla" Or strDocumentType = ".wbmp" Or strDocumentType = ".wmf" Then
                    ' Images go straight to SaveIMGAsPDF, which draws the picture on a PDF page;
                    ' ConvertToTiff is used only for PDFs that fail to load.
                    Dim saveAttachment As Boolean
                    errorLine = 110
                    strMyPDFName = My.Computer.FileSystem.GetTempFileName
                    strMyPDFName = strMyPDFName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyPDFName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        saveAttachment = SaveIMGAsPDF(strMyPDFName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strMyPDFName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        GlobalShared.MyDeleteFile(strMyPDFName)
                    End If

                ElseIf strDocumentType = ".txt" Or strDocumentType = ".vcf" Then
                    ' Text and vCard files are opened in Word like documents, so a vCard comes out
                    ' as its raw text.
                    errorLine = 120
                    Dim saveAttachment As Boolean
                    strMyTextFileName = My.Computer.FileSystem.GetTempFileName
                    strMyTextFileName = strMyTextFileName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyTextFileName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        saveAttachment = SaveTXTAsPDF(strMyTextFileName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strMyTextFileName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        GlobalShared.MyDeleteFile(strMyTextFileName)
                    End If

                ElseIf strDocumentType = ".msg" Then
                    Dim saveAttachment As Boolean
                    Dim msgNameIndex As Integer

                    errorLine = 130
                    strTempOutlookMSGName = My.Computer.FileSystem.GetTempFileName
                    strTempOutlookMSGName = strTempOutlookMSGName.Replace(".tmp", ".msg")
                    rdoAttachment.SaveAsFile(strTempOutlookMSGName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        ' SaveMSGAsPDF adds the message's own PDF and then converts the nested
                        ' attachments, so this message's name goes in at the place of its PDF.
                        msgNameIndex = m_listOfOriginalAttachments.Count
                        saveAttachment = SaveMSGAsPDF(strTempOutlookMSGName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strTempOutlookMSGName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)
                    Else
                        ' Insert at msgNameIndex puts this message's name before the names of its
                        ' own attachments, which SaveMSGAsPDF added after its PDF. With two names
                        ' already in the list, the message PDF is the third entry, so its name is
                        ' inserted at index 2.
                        m_listOfOriginalAttachments.Insert(msgNameIndex, rdoAttachment.FileName)
                        rdoAttachment = Nothing

                        GlobalShared.MyDeleteFile(strTempOutlookMSGName)
                    End If

                ElseIf strDocumentType = ".zip" Then
                    Dim saveAttachment As Boolean

                    errorLine = 140
                    strMyPDFName = My.Computer.FileSystem.GetTempFileName
                    strMyPDFName = strMyPDFName.Replace(".tmp", ".zip")
                    rdoAttachment.SaveAsFile(strMyPDFName)

                    If rawFailedAttachmentsAlwaysWanted Then
                        saveAttachment = False
                    Else
                        ' A zip adds no name of its own on success: SaveZIPAsPDF inserts its
                        ' entries' names itself.
                        saveAttachment = SaveZIPAsPDF(strMyPDFName)
                    End If

                    If saveAttachment = False Then
                        m_listOfFailedAttachments.Add(strMyPDFName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)

                    Else
                        GlobalShared.MyDeleteFile(strMyPDFName)
                    End If

                ElseIf strDocumentType = ".pub" Then
                    Dim saveattachment As Boolean
                    errorLine = 140
                    GlobalShared.WriteToLog("SaveAttachmentsAsPDF ", "File Extension :" & strDocumentType)

                    strMyTextFileName = My.Computer.FileSystem.GetTempFileName
                    strMyTextFileName = strMyTextFileName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyTextFileName)

                    GlobalShared.WriteToLog("SaveAttachmentsAsPDF ", " myTempPUBFullPath :" & strMyTextFileName)
                    If rawFailedAttachmentsAlwaysWanted Then
                        saveattachment = False
                    Else
                        ' Publisher files go through SavePUBAsPDF, which starts its own Publisher
                        ' instance.
                        saveattachment = SavePUBAsPDF(strMyTextFileName)
                    End If

                    If saveattachment = False Then
                        m_listOfFailedAttachments.Add(strMyTextFileName)
                        m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)

                    Else
                        m_listOfOriginalAttachments.Add(rdoAttachment.FileName)
                        GlobalShared.MyDeleteFile(strMyTextFileName)
                    End If

                Else
                    ' Cannot save the attachment as is
                    errorLine = 150
                    ' Any other extension is saved raw so it can still be embedded in the merged
                    ' PDF or deleted at the end.
                    strMyPDFName = My.Computer.FileSystem.GetTempFileName
                    strMyPDFName = strMyPDFName.Replace(".tmp", strDocumentType)
                    rdoAttachment.SaveAsFile(strMyPDFName)

                    m_listOfFailedAttachments.Add(strMyPDFName)
                    m_listOfOriginalFailedAttachments.Add(rdoAttachment.FileName)

                End If
            End If
            YSUtil_DestroyComObject(rdoAttachment)
            rdoAttachment = Nothing
        Next
        rdoAttachments = Nothing

        result = True
        SaveAttachmentsAsPDF = result
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveAttachmentsAsPDF")

        SaveAttachmentsAsPDF = result
    End Function

    ''' <summary>
    ''' Opens a document read-only in the shared Word instance and saves it as a temp PDF, trying
    ''' SaveAs first and ExportAsFixedFormat if that raises. A document holding an embedded Excel
    ''' object or a chart is closed, its source file deleted and False returned without converting.
    ''' On success the PDF path is added to m_listOfAttachments and True returned. When Word returns
    ''' no document a message box is shown and False returned.
    ''' </summary>
    Private Function SaveDOCAsPDF(ByVal wordDocFileName As String) As Boolean
        Dim errorLine As Integer
        Dim result As Boolean
        Dim containsExcel As Boolean
        Dim myPDFFullPath As String
        Dim myWordDoc As Word.Document
        Dim myWordDocs As Word.Documents
        Dim myPageSetup As Word.PageSetup

        On Error GoTo CatchAll

        result = False

        errorLine = 2
        GlobalShared.WriteToLog("SaveDOCAsPDF", "Attempting to open " & wordDocFileName)
        myWordDocs = m_wordApp.Documents

        myWordDoc = _
            myWordDocs.Open(FileName:=wordDocFileName, ConfirmConversions:=False, _
                ReadOnly:=True, AddToRecentFiles:=False, Visible:=True)

        If Not myWordDoc Is Nothing Then
            GlobalShared.WriteToLog("SaveDOCAsPDF", "Successfully opened " & wordDocFileName)

            errorLine = 4
            containsExcel = ContainsEmbeddedExcel(myWordDoc)
            If containsExcel Then
                GlobalShared.WriteToLog("SaveDOCAsPDF", "This document contains embedded Excel (unhandled)...skipping")

                errorLine = 6
                myWordDoc.Saved = True
                myWordDoc.Close(SaveChanges:=False)
                myWordDoc = Nothing
                myWordDocs = Nothing
                YSUtil_DestroyComObject(myWordDoc)
                GlobalShared.MyDeleteFile(wordDocFileName)

                result = False
                SaveDOCAsPDF = result
                Exit Function
            End If

            errorLine = 8
            myPDFFullPath = My.Computer.FileSystem.GetTempFileName
            myPDFFullPath = myPDFFullPath.Replace(".tmp", ".pdf")

            result = True
            ' From here Resume Next lets the fallback run: Err.Number after SaveAs decides whether
            ' ExportAsFixedFormat is tried, and after that whether both failed.
            On Error Resume Next
            Err.Clear()

            myWordDoc.SaveAs(myPDFFullPath, Word.WdSaveFormat.wdFormatPDF,
                     AddToRecentFiles:=False)

            If Err.Number Then
                YSUtil_MsgBox("Error occurred: Could not save as PDF.  Reason: " & Err.Description &
                    "; Continuing...", MsgBoxStyle.OkOnly, m_section & ".SafeSaveDOCAsPDF")
                Err.Clear()

                myWordDoc.ExportAsFixedFormat(myPDFFullPath, Word.WdExportFormat.wdExportFormatPDF)
                If Err.Number Then
                    YSUtil_MsgBox("Error occurred.  Could not export as PDF.  Reason: " & Err.Description, MsgBoxStyle.OkOnly,
                        m_section & ".SafeSaveDOCAsPDF")
                    result = False
                End If
            End If

            Err.Clear()
            On Error Resume Next
            If result = True Then
                myWordDoc.Saved = True
                myWordDoc.Close(SaveChanges:=False)
                YSUtil_DestroyComObject(myWordDoc)
                myPageSetup = Nothing
                myWordDoc = Nothing
                m_listOfAttachments.Add(myPDFFullPath)
                GlobalShared.WriteToLog("SaveDOCAsPDF", "Successfully saved " & myPDFFullPath)
            End If
        Else
            YSUtil_MsgBox("Error occurred.  Failed to open " & wordDocFileName, MsgBoxStyle.OkOnly, "")
            ' keep going
        End If

        myWordDocs = Nothing
        SaveDOCAsPDF = result

        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " &
            Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveDOCAsPDF")

        SaveDOCAsPDF = result

    End Function

    ''' <summary>
    ''' Scans the inline shapes for anything from Excel: a chart, an OLE object whose class type
    ''' starts with Excel, or an icon label containing xls. The first hit returns True and stops the
    ''' scan. Shapes whose OLEFormat is Nothing are passed over. Errors show a message box and
    ''' return what was found so far.
    ''' </summary>
    Private Function ContainsEmbeddedExcel(ByRef myWordDoc As Word.Document) As Boolean
        Dim retval As Boolean = False
        Dim wordInlineShape As Word.InlineShape
        Dim index As Integer
        Dim wordInlineShapes As Word.InlineShapes
        Dim wordOleFormat As Word.OLEFormat

        On Error GoTo CatchAll
        wordInlineShapes = myWordDoc.InlineShapes
        For index = 1 To wordInlineShapes.Count
            wordInlineShape = myWordDoc.InlineShapes.Item(index)
            ' HasChart is an Office tri-state where msoTrue is -1, so any non-zero value counts as
            ' a chart.
            If CInt(wordInlineShape.HasChart) Then
                wordInlineShape = Nothing
                retval = True
                Exit For
            Else
                wordOleFormat = wordInlineShape.OLEFormat
                If Not wordOleFormat Is Nothing Then
                    If wordOleFormat.ClassType.StartsWith("Excel") Then
                        wordOleFormat = Nothing
                        wordInlineShape = Nothing
                        retval = True
                        Exit For
                    ElseIf wordOleFormat.IconLabel.Contains("xls") Then
                        wordOleFormat = Nothing
                        wordInlineShape = Nothing
                        retval = True
                        Exit For
                    ElseIf wordOleFormat.IconLabel.Contains("xlsx") Then
                        wordOleFormat = Nothing
                        wordInlineShape = Nothing
                        retval = True
                        Exit For
                    End If
                End If
                wordOleFormat = Nothing
                wordInlineShape = Nothing
            End If
        Next

        wordInlineShapes = Nothing

        ContainsEmbeddedExcel = retval
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".ContainsEmbeddedExcel")
        ContainsEmbeddedExcel = retval

    End Function

    ''' <summary>
    ''' Opens a workbook read-only in a new, hidden, non-interactive Excel with alerts off, sets
    ''' each filled sheet's print area to the block from A1, fits it one page wide on portrait
    ''' Letter, and exports the workbook as a temp PDF that is added to m_listOfAttachments. Excel
    ''' is quit only when no workbook is left open in it. Returns True at the end, also when the
    ''' workbook did not open; on error it shows a message and returns False.
    ''' </summary>
    Private Function SaveXLSAsPDF(ByVal excelXLSFileName As String) As Boolean
        Dim myExcelApp As Excel.Application
        Dim myExcelWorkbook As Excel.Workbook
        Dim myWorkBooks As Excel.Workbooks
        Dim myWorkSheet As Excel.Worksheet
        Dim myPageSetup As Excel.PageSetup
        Dim myRange As Excel.Range
        Dim myAddress As String

        Dim updateLinks As Integer = 2
        Dim readOnly_ As Boolean = True

        Dim fileFormat As Excel.XlFixedFormatType = Excel.XlFixedFormatType.xlTypePDF

        On Error GoTo CatchAll

        SaveXLSAsPDF = False

        myExcelApp = New Excel.Application
        myExcelApp.DisplayAlerts = False
        myExcelApp.ShowStartupDialog = False
        myExcelApp.ShowWindowsInTaskbar = False
        myExcelApp.AskToUpdateLinks = False
        myExcelApp.Interactive = False
        myExcelApp.Visible = False

        myWorkBooks = myExcelApp.Workbooks

        myExcelWorkbook = myWorkBooks.Open(excelXLSFileName, readOnly_, updateLinks)

        If Not myExcelWorkbook Is Nothing Then

            For Each myWorkSheet In myExcelWorkbook.Worksheets
                ' The print area runs from A1 to the last filled column of row 1 and the last used
                ' row, for example A1:D57. A sheet whose result is A1:A1 is treated as empty and
                ' keeps its own print settings.
                myAddress = "A1:" & ExcelGetLastColumn(myWorkSheet)

                myAddress = myAddress & CStr(ExcelGetLastRow(myWorkSheet, 1))

                GlobalShared.WriteToLog("SaveXLSAsPDF", "Range: " & myAddress)
                If myAddress <> "A1:A1" Then
                    myRange = myWorkSheet.Range(myAddress)
                    myRange.Select()
                    myPageSetup = myWorkSheet.PageSetup
                    myPageSetup.PaperSize = Excel.XlPaperSize.xlPaperLetter
                    myPageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
                    myPageSetup.PrintArea = myRange.Address
                    myPageSetup.FitToPagesWide = 1
                    ' FitToPagesTall False and Zoom False leave the scale to FitToPagesWide: one
                    ' page across and as many pages down as the rows need.
                    myPageSetup.FitToPagesTall = False
                    myPageSetup.Zoom = False
                    myRange = Nothing
                    myPageSetup = Nothing
                End If
            Next

            myExcelWorkbook.DoNotPromptForConvert = True

            Dim myPDFFullName As String
            myPDFFullName = My.Computer.FileSystem.GetTempFileName
            myPDFFullName = myPDFFullName.Replace(".tmp", ".pdf")
            myExcelWorkbook.ExportAsFixedFormat(fileFormat, myPDFFullName)

            myExcelWorkbook.Saved = True
            myExcelWorkbook.Close(SaveChanges:=False)
            YSUtil_DestroyComObject(myExcelWorkbook)
            myExcelWorkbook = Nothing

            m_listOfAttachments.Add(myPDFFullName)
        End If

        ' A Workbooks count above zero means this Excel instance still has something open, and
        ' then Quit is not called.
        If myWorkBooks.Count = 0 Then
            myExcelApp.Quit()
        End If

        YSUtil_DestroyComObject(myWorkBooks)
        myWorkBooks = Nothing
        YSUtil_DestroyComObject(myExcelApp)
        myExcelApp = Nothing

        SaveXLSAsPDF = True
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveXLSAsPDF")
    End Function

    ''' <summary>
    ''' i starts at the used-range width and moves right while row 1 has text. An empty cell or a
    ''' read error steps i back by one. The result is the letters of column i (1 is A, 27 is AA),
    ''' and A when row 1 is empty.
    ''' </summary>
    Private Function ExcelGetLastColumn(ByVal myExcelWorkSheet As Excel.Worksheet) As String
        Dim i As Integer
        Dim checkAgain As Boolean
        Dim strCellContents As String
        Dim myRange As Excel.Range

        Err.Clear()
        On Error Resume Next

        i = myExcelWorkSheet.UsedRange.Columns.Count

        checkAgain = True
        Do While checkAgain
            ' Resume Next carries on past a failed Cells or Text call, so Err is tested after the
            ' read to tell an error from an empty cell.
            myRange = myExcelWorkSheet.Cells(1, i)
            strCellContents = myRange.Text

            If Err.Number = 0 Then
                If strCellContents Is Nothing Then
                    i = i - 1
                    checkAgain = False
                    Exit Do
                ElseIf strCellContents = "" Then
                    i = i - 1
                    checkAgain = False
                    Exit Do
                End If
            Else
                i = i - 1
                checkAgain = False
                Exit Do
            End If

            i = i + 1

            myRange = Nothing

        Loop

        Err.Clear()

        If i < 1 Then i = 1
        ExcelGetLastColumn = ""
        Do While i > 0
            ' Column numbers become letters in base 26 without a zero digit: (i-1) Mod 26 picks
            ' the last letter and (i-1)\26 the rest, so 28 gives B then A for AB, and 52 gives AZ.
            ExcelGetLastColumn = Chr(65 + (i - 1) Mod 26) & ExcelGetLastColumn
            i = (i - 1) \ 26
        Loop
    End Function

    ''' <summary>
    ''' Takes the used-range row count and checks the cell in the given column of that row. If its
    ''' Text is Nothing the row before is used; otherwise, and also on a read error, the count
    ''' stands. An empty cell gives an empty string rather than Nothing, so it keeps the count too.
    ''' </summary>
    Private Function ExcelGetLastRow(ByVal myExcelWorkSheet As Excel.Worksheet, ByVal columnIndex As Integer) As Integer
        Dim result As Integer
        Dim myRange As Excel.Range
        Dim strCellContents As String

        Err.Clear()
        On Error Resume Next

        result = myExcelWorkSheet.UsedRange.Rows.Count
        myRange = myExcelWorkSheet.Cells(result, columnIndex)
        strCellContents = myRange.Text

        If Err.Number = 0 Then
            If strCellContents Is Nothing Then
                result = result - 1
            Else
                ' keep result as is
            End If
        Else
            ' keep result as is
        End If

        Err.Clear()

        ExcelGetLastRow = result
    End Function

    ''' <summary>
    ''' Opens the presentation read-only and without a window in a new PowerPoint with alerts off,
    ''' exports it as a print-quality PDF to a temp file, adds that to m_listOfAttachments, and
    ''' quits PowerPoint when no presentation is left open. Returns True at the end, or False after
    ''' a message box showing the stage marker.
    ''' </summary>
    Private Function SavePPTAsPDF(ByVal powerpointPPTFileName As String) As Boolean
        Dim errorLine As Integer = 2
        Dim myPowerPointApp As PowerPoint.Application
        Dim myPresentation As PowerPoint.Presentation
        Dim myPDFFullPath As String
        Dim fileFormat As PowerPoint.PpFixedFormatType
        Dim printIntent As PowerPoint.PpFixedFormatIntent

        On Error GoTo CatchAll

        SavePPTAsPDF = False

        myPowerPointApp = New PowerPoint.Application
        myPowerPointApp.DisplayAlerts = PowerPoint.PpAlertLevel.ppAlertsNone
        myPresentation = _
            myPowerPointApp.Presentations.Open(powerpointPPTFileName, Microsoft.Office.Core.MsoTriState.msoTrue,
            Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)

        If Not myPresentation Is Nothing Then
            myPDFFullPath = My.Computer.FileSystem.GetTempFileName
            myPDFFullPath = myPDFFullPath.Replace(".tmp", ".pdf")

            errorLine = 4

            printIntent = PowerPoint.PpFixedFormatIntent.ppFixedFormatIntentPrint
            fileFormat = PowerPoint.PpFixedFormatType.ppFixedFormatTypePDF

            myPresentation.ExportAsFixedFormat(myPDFFullPath, fileFormat, printIntent)

            errorLine = 6
            myPresentation.Saved = Microsoft.Office.Core.MsoTriState.msoTrue
            myPresentation.Close()

            YSUtil_DestroyComObject(myPresentation)
            myPresentation = Nothing

            m_listOfAttachments.Add(myPDFFullPath)
        End If

        errorLine = 8
        If myPowerPointApp.Presentations.Count = 0 Then
            myPowerPointApp.Quit()
        End If

        myPowerPointApp = Nothing

        SavePPTAsPDF = True

        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly,
            m_section & ".SavePPTAsPDF")

    End Function

    ''' <summary>
    ''' Sends the image through ConvertToTiff and, when a TIFF path comes back, makes a PDF of it
    ''' with SaveIMGAsPDF. Returns False when the conversion gives nothing, and False after a
    ''' message box on error.
    ''' </summary>
    Private Function SaveGIFAsPDF(ByVal graphicsIMGFileName As String) As Boolean
        Dim errorLine As Integer = 2
        Dim strFirstFrameAsTIFF As String

        On Error GoTo CatchAll

        SaveGIFAsPDF = False

        errorLine = 4

        strFirstFrameAsTIFF = ConvertToTiff(graphicsIMGFileName)

        If strFirstFrameAsTIFF <> "" Then
            errorLine = 6
            SaveGIFAsPDF = SaveIMGAsPDF(strFirstFrameAsTIFF)
        End If

        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveGIFAsPDF")
    End Function

    ''' <summary>
    ''' Makes a one-page PDF of the image and adds it to m_listOfAttachments. Returns False when
    ''' the image can't be read.
    ''' </summary>
    Private Function SaveIMGAsPDF(ByVal graphicsIMGFileName As String) As Boolean
        Dim myPDFDoc As PDFDocument
        Dim myPDFFullPath As String

        On Error GoTo CatchAll

        SaveIMGAsPDF = False

        myPDFDoc = New PDFDocument("PDFONE-LICENSE-KEY-PLACEHOLDER")
        myPDFDoc.DrawImage(graphicsIMGFileName)

        myPDFFullPath = My.Computer.FileSystem.GetTempFileName
        myPDFFullPath = myPDFFullPath.Replace(".tmp", ".pdf")
        myPDFDoc.Save(myPDFFullPath)
        myPDFDoc.Close()
        myPDFDoc.Dispose()
        myPDFDoc = Nothing

        m_listOfAttachments.Add(myPDFFullPath)

        SaveIMGAsPDF = True
        Exit Function

CatchAll:
        ' Failures are only logged, with no message box, and the function keeps its False result,
        ' so the caller records the file as a raw failed attachment.
        GlobalShared.WriteToLog("SaveIMGAsPDF", "Failed to convert " & graphicsIMGFileName & ": " & Err.Description)
    End Function

    ''' <summary>
    ''' Opens the publication in a new Publisher instance and exports every page to a temp PDF,
    ''' which is added to m_listOfAttachments. Unlike the other converters it uses Try and Catch;
    ''' any exception is shown with its base exception text and gives False. The closing log line is
    ''' written whether or not the export worked.
    ''' </summary>
    Private Function SavePUBAsPDF(ByVal publicationFileName As String) As Boolean
        Dim errorLine As Integer
        Dim myPubApp As Publisher.Application
        Dim myPubPDFFileName As String
        Dim myPublication As Publisher.Document
        Dim pubSaveSucess As Boolean = False
        Dim strMessage As String
        Try
            GlobalShared.WriteToLog("SavePUBAsPDF", "Saving the publisher file to pdf")

            errorLine = 2
            myPubApp = New Publisher.Application
            myPublication = myPubApp.Open(publicationFileName, True, True, Publisher.PbSaveOptions.pbDoNotSaveChanges)

            errorLine = 4
            If Not myPublication Is Nothing Then
                errorLine = 8
                myPubPDFFileName = My.Computer.FileSystem.GetTempFileName
                myPubPDFFileName = myPubPDFFileName.Replace(".tmp", ".pdf")

                errorLine = 10
                ' The page range runs from 1 to the publication's page count; the remaining
                ' arguments are passed to Publisher as given.
                myPublication.ExportAsFixedFormat(Publisher.PbFixedFormatType.pbFixedFormatTypePDF, myPubPDFFileName, Publisher.PbFixedFormatIntent.pbIntentPrinting, True, 300, 450, 1200, 1800, 1, myPublication.Pages.Count, 1, False, Publisher.PbPrintStyle.pbPrintStyleDefault, False, False, False)

                errorLine = 12
                m_listOfAttachments.Add(myPubPDFFileName)
                GlobalShared.WriteToLog("SavePUBAsPDF", "Count" & m_listOfAttachments.Count)
                pubSaveSucess = True
                myPublication.Close()
                myPublication = Nothing

            End If

        Catch ex As Exception
            strMessage = "Error occurred at line " & CStr(errorLine) & ".  Reason: " & ex.GetBaseException.ToString
            YSUtil_MsgBox(strMessage, MsgBoxStyle.OkOnly, m_section & ".SavePUBAsPDF")
        End Try
        GlobalShared.WriteToLog("SavePUBAsPDF", "Saved the publisher file to pdf")
        SavePUBAsPDF = pubSaveSucess
    End Function

    ''' <summary>
    ''' Opens a text or vCard file in the shared Word instance and saves it as a temp PDF that is
    ''' added to m_listOfAttachments. Returns True also when Word returns no document, with nothing
    ''' added, and False after a message box on error.
    ''' </summary>
    Private Function SaveTXTAsPDF(ByVal plainTXTFileName As String) As Boolean
        Dim myPDFFullPath As String
        Dim myWordDoc As Word.Document
        Dim myWordDocs As Word.Documents
        Dim fileFormat As Word.WdSaveFormat

        On Error GoTo CatchAll

        SaveTXTAsPDF = False

        myWordDocs = _
            m_wordApp.Documents

        myWordDoc = _
            myWordDocs.Open(FileName:=plainTXTFileName, ConfirmConversions:=False, _
                ReadOnly:=True, AddToRecentFiles:=False, Visible:=True)

        If Not myWordDoc Is Nothing Then
            myPDFFullPath = My.Computer.FileSystem.GetTempFileName
            myPDFFullPath = myPDFFullPath.Replace(".tmp", ".pdf")

            fileFormat = Word.WdSaveFormat.wdFormatPDF
            myWordDoc.SaveAs(myPDFFullPath, fileFormat,
                     AddToRecentFiles:=False)

            myWordDoc.Saved = True
            myWordDoc.Close(SaveChanges:=False)
            YSUtil_DestroyComObject(myWordDoc)
            myWordDoc = Nothing

            m_listOfAttachments.Add(myPDFFullPath)

        End If

        SaveTXTAsPDF = True
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveTXTAsPDF")
    End Function

    ''' <summary>
    ''' Converts an attached .msg. RDO loads the file and saves it as HTML; Word opens that, shrinks
    ''' wide pictures, sets tables to PreferredWidthPercent (100 by default) and saves a temp PDF,
    ''' which goes into m_listOfAttachments first. SaveAttachmentsAsPDF then runs on the inner
    ''' message, so its attachments follow its PDF in the lists, and its result becomes this
    ''' function's result. Errors show a message and return False.
    ''' </summary>
    Private Function SaveMSGAsPDF(ByVal outlookMSGFileName As String) As Boolean
        Dim myTempMessage As RDOMail
        Dim myTempHTMLFullPath As String
        Dim myTempPDFFullPath As String
        Dim myWordDoc As Word.Document
        Dim fileFormat As Word.WdSaveFormat

        On Error GoTo CatchAll

        SaveMSGAsPDF = False

        ' Now for the MSG file
        myTempMessage = m_RDOSession.GetMessageFromMsgFile(outlookMSGFileName, False)

        myTempHTMLFullPath = My.Computer.FileSystem.GetTempFileName
        myTempHTMLFullPath = myTempHTMLFullPath.Replace(".tmp", ".html")
        ' Plain HTML here, where the top-level mail uses MHTML; this file is what Word opens below
        ' and is deleted once the PDF exists.
        myTempMessage.SaveAs(myTempHTMLFullPath, Outlook.OlSaveAsType.olHTML)

        Dim i As Integer
        Dim wordInlineShape As Word.InlineShape
        Dim scale As Single
        Dim wordTable As Word.Table
        Dim allWordTables As Word.Tables
        Dim j As Integer

        If m_wordApp Is Nothing Then
            m_wordApp = New Word.Application
        End If

        myWordDoc = _
            m_wordApp.Documents.Open(myTempHTMLFullPath, ConfirmConversions:=False, ReadOnly:=True, AddToRecentFiles:=False, Visible:=True)

        If Not myWordDoc Is Nothing Then

            For i = 1 To myWordDoc.InlineShapes.Count
                wordInlineShape = myWordDoc.InlineShapes.Item(i)

                If wordInlineShape.Width > myWordDoc.PageSetup.PageWidth Then

                    ' Same fit-to-margins formula as in SaveEmailAsPDF, but with no Scale setting
                    ' override, no aspect-ratio lock, and horizontal rules included.
                    scale = (myWordDoc.PageSetup.PageWidth - myWordDoc.PageSetup.RightMargin - myWordDoc.PageSetup.LeftMargin) / wordInlineShape.Width * 100
                    wordInlineShape.ScaleWidth = scale
                End If

                wordInlineShape = Nothing
            Next

            allWordTables = myWordDoc.Tables
            If allWordTables.Count > 0 Then
                For j = 1 To allWordTables.Count
                    wordTable = allWordTables.Item(j)
                    wordTable = allWordTables.Item(j)
                    wordTable.AllowAutoFit = False
                    wordTable.Select()
                    wordTable.PreferredWidthType = Word.WdPreferredWidthType.wdPreferredWidthPercent
                    wordTable.PreferredWidth = CInt(GetSetting(YSUtil_GetAppTitle(), m_section, "PreferredWidthPercent", "100"))

                    GlobalShared.WriteToLog("SaveMsgAsPDF", "Table found, adjusting the width to " & CStr(wordTable.PreferredWidth) & "%")
                    wordTable = Nothing
                Next
            End If
            allWordTables = Nothing

            myTempPDFFullPath = My.Computer.FileSystem.GetTempFileName
            myTempPDFFullPath = myTempPDFFullPath.Replace(".tmp", ".pdf")

            fileFormat = Word.WdSaveFormat.wdFormatPDF
            myWordDoc.SaveAs(myTempPDFFullPath, fileFormat,
                     AddToRecentFiles:=False)

            myWordDoc.Saved = True
            myWordDoc.Close(SaveChanges:=False)
            YSUtil_DestroyComObject(myWordDoc)
            myWordDoc = Nothing

            m_listOfAttachments.Add(myTempPDFFullPath)
        End If

        GlobalShared.MyDeleteFile(myTempHTMLFullPath)

        ' A message inside a message recurses through here again, so nesting of any depth is
        ' converted, with each message's PDF ahead of its attachments.
        SaveMSGAsPDF = SaveAttachmentsAsPDF(myTempMessage)
        myTempMessage = Nothing

        myWordDoc = Nothing

        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveMSGAsPDF")
    End Function

    ''' <summary>
    ''' Extracts each plain, unencrypted entry of a zip to a temp file with the entry's extension
    ''' and converts it with the same converters as top-level attachments, nested zips and messages
    ''' included. Entries are converted in order until one fails, and the result is that of the last
    ''' entry tried; an archive with no usable entries gives False. Extracted files other than PDFs
    ''' are deleted afterwards.
    ''' </summary>
    Private Function SaveZIPAsPDF(ByVal zipFileName As String) As Boolean
        Dim zipSaved As Boolean
        Dim strResult As String
        Dim strPDFFullPath As String
        Dim myNewFilename As String

        On Error GoTo CatchAll

        Dim myZipFile As C1ZipFile
        Dim myEntry As C1ZipEntry
        Dim myEntries As C1ZipEntryCollection
        Dim i As Integer
        Dim listOfOriginalFilenames As New ArrayList()
        Dim listOfAttachments As New ArrayList()
        Dim nameIndex As Integer

        If (C1.C1Zip.C1ZipFile.IsZipFile(zipFileName)) Then
            GlobalShared.WriteToLog("SaveZIPAsPDF", "Zip file candidate: " & zipFileName)

            myZipFile = New C1.C1Zip.C1ZipFile(zipFileName)
            myEntries = myZipFile.Entries
            For i = 0 To myEntries.Count - 1
                strPDFFullPath = My.Computer.FileSystem.GetTempFileName
                myEntry = myEntries(i)

                If myEntry IsNot Nothing Then
                    GlobalShared.WriteToLog("SaveZIPAsPDF", "Zip entry candidate: " & myEntry.FileName & " (" & CInt(myEntry.Attributes) & ", " & myEntry.IsEncrypted & ")")

                    ' Entries pass when they carry the Normal or Archive attribute, or no
                    ' attributes at all, and are not encrypted. An attribute value of 32 (Archive)
                    ' passes; 16 (Directory) alone does not.
                    If ((myEntry.Attributes And System.IO.FileAttributes.Normal) > 0 Or (myEntry.Attributes And System.IO.FileAttributes.Archive) > 0 Or myEntry.Attributes = 0) AndAlso myEntry.IsEncrypted = False Then
                        GlobalShared.WriteToLog("SaveZIPAsPDF", "Zip entry candidate: " & myEntry.FileName)

                        strResult = myEntry.FileName
                        listOfOriginalFilenames.Add(strResult)

                        Dim attachmentExtension As String
                        attachmentExtension = System.IO.Path.GetExtension(strResult)
                        strResult = strPDFFullPath.Replace(".tmp", attachmentExtension)
                        myEntry.Extract(strResult)
                        listOfAttachments.Add(strResult)
                    End If
                End If

                myEntry = Nothing
            Next

            myEntries = Nothing
            myZipFile.Close()
            myZipFile = Nothing
        End If

        Dim ext As String
        Dim hasFiles As Integer = 0

        GlobalShared.WriteToLog("SaveZIPAsPDF", "Total zip entry candidates: " & CStr(listOfAttachments.Count))
        For i = 0 To listOfAttachments.Count - 1
            strResult = listOfAttachments(i)
            myNewFilename = "Zipped Attachment: " & strResult
            RaiseEvent Progress(myNewFilename)
            GlobalShared.WriteToLog("SaveZipAsPDF", "Working on " & strResult)
            ext = Path.GetExtension(strResult)
            ' The name count is taken before converting, so the entry's name can be inserted at
            ' the position of its first PDF, ahead of any names a nested message adds after it.
            nameIndex = m_listOfOriginalAttachments.Count

            ext = ext.ToLower
            ' An extracted PDF is used as it is, without the load check that top-level PDF
            ' attachments get.
            If ext = ".pdf" Then
                ' PDF only
                m_listOfAttachments.Add(strResult)

                zipSaved = True

            ElseIf ext = ".htm" Or ext = ".html" Or ext = ".rtf" Or ext = ".doc" Or ext = ".docx" Then
                ' HTM, HTML, RTF, DOC, DOCX
                zipSaved = SaveDOCAsPDF(strResult)

            ElseIf ext = ".xls" Or ext = ".xlsx" Or ext = ".xlsm" Or ext = ".csv" Then
                ' XLS, XLSX, XLSM, CSV
                zipSaved = SaveXLSAsPDF(strResult)

            ElseIf ext = ".ppt" Or ext = ".pptx" Then
                ' PPT, PPTX
                zipSaved = SavePPTAsPDF(strResult)

            ElseIf ext = ".jpg" Or ext = ".jpeg" Or ext = ".gif" Or ext = ".tif" Or ext = ".tiff" Or ext = ".png" Or
             ext = ".bmp" Or ext = ".fax" Or ext = ".emf" Or ext = ".psd" Or ext = ".pcd" Or ext = ".pcx" Or ext = ".pnm" Or
             ext = ".tga" Or ext = ".tla" Or ext = ".wbmp" Or ext = ".wmf" Then
                zipSaved = SaveIMGAsPDF(strResult)

            ElseIf ext = ".txt" Or ext = ".vcf" Then
                zipSaved = SaveTXTAsPDF(strResult)

            ElseIf ext = ".msg" Then
                zipSaved = SaveMSGAsPDF(strResult)

            ElseIf ext = ".zip" Then
                zipSaved = SaveZIPAsPDF(strResult)

            ElseIf ext = ".pub" Then
                zipSaved = SavePUBAsPDF(strResult)
            Else
                ' Cannot save
                zipSaved = False
            End If

            ' Original names are added only for entries that converted. A message's name goes in
            ' at the place of its own PDF, before its attachments' names; a nested zip has added
            ' its entries' names and adds none of its own.
            If zipSaved = False Then
                ' The first failure stops the loop, so later entries are neither converted nor
                ' named, and the zip's result becomes False.
                Exit For
            ElseIf ext <> ".zip" Then
                myNewFilename = CStr(listOfOriginalFilenames.Item(i))
                m_listOfOriginalAttachments.Insert(nameIndex, myNewFilename)
            End If
        Next

        For i = 0 To listOfAttachments.Count - 1

            strResult = listOfAttachments(i)
            ' Extracted PDFs are kept because a processed one is itself the converted file listed
            ' in m_listOfAttachments.
            If strResult.EndsWith(".pdf", System.StringComparison.OrdinalIgnoreCase) Then
                Continue For
            End If
            GlobalShared.MyDeleteFile(strResult)
        Next

        SaveZIPAsPDF = zipSaved

        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".SaveZIPAsPDF")
        If myZipFile IsNot Nothing Then myZipFile.Close()
    End Function
    ''' <summary>
    ''' Asks the external helper program to convert a file and waits for the answer through the
    ''' settings store. It clears SavedTIFFilename, writes PrinterRequest.xml in the app data
    ''' folder, starts the helper with that file as its argument, then polls SavedTIFFilename every
    ''' 100 ms. A path found there is returned; the text Error, or 120 seconds without an answer,
    ''' returns an empty string. A helper still running from an earlier job only causes a warning.
    ''' </summary>
    Private Function ConvertToTiff(ByVal myTempPDFFullPath As String) As String
        Dim strSavedPath As String
        Dim tifftimerstarted As Date
        Dim tifftimernow As Date
        Dim elapsedTime As TimeSpan
        Dim checkAgain As Boolean

        On Error GoTo CatchAll

        Dim errorLine As Integer = 2
        ConvertToTiff = ""

        ' Clearing the value first keeps an answer left by an earlier job from being taken as this
        ' job's result.
        SaveSetting(YSUtil_GetAppTitle(), m_section, "SavedTIFFilename", "")

        errorLine = 4
        Dim processList As New ElnetoShared.CProcessList()
        If processList.IsProcessRunning("PrintHelperEx") Then
            YSUtil_MsgBox("Error occurred.  Trying to convert a new file before the previous one has fully exited. " &
                          "Increase the delay between print jobs. Continuing anyway...", MsgBoxStyle.OkOnly, m_section & ".PrintItem")
        End If
        processList = Nothing

        errorLine = 6

        Dim imsPrinterRequestMethod As String
        Dim mySW As StreamWriter
        Dim requestFullPath As String

        requestFullPath = _
            YSUtil_GetAppDataFolder(False) & "PrinterRequest.xml"

        ' The request file has a fixed name and is overwritten on each call, so only one
        ' conversion can be pending at a time.
        mySW = New StreamWriter(requestFullPath, False)
        mySW.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>")
        mySW.WriteLine("<PrinterRequest>")
        mySW.WriteLine("<Section>" & m_section & "</Section>")
        mySW.WriteLine("<FriendlyName>" & "Imaging Made Simple" & "</FriendlyName>")

        imsPrinterRequestMethod = "Convert"

        mySW.WriteLine("<PrintStyle>" & imsPrinterRequestMethod & "</PrintStyle>")

        GlobalShared.WriteToLog("PrintItem", "New strPath: " & myTempPDFFullPath)
        mySW.WriteLine("<FileToPrint>CDATA[" & myTempPDFFullPath & "]</FileToPrint>")

        mySW.WriteLine("</PrinterRequest>")

        mySW.Flush()
        mySW.Close()

        mySW.Dispose()
        mySW = Nothing

        errorLine = 8

        GlobalShared.WriteToLog("PrintItem", "Preparing PDF at " & myTempPDFFullPath)
        ' ShellExecute returns without waiting for the helper, which is why the loop below polls
        ' for its result.
        ShellExecute(0, "Open", Chr(34) & My.Application.Info.DirectoryPath & "\" & "PrintHelperEx.exe " & Chr(34), Chr(34) & requestFullPath & Chr(34), "", 0)
        GlobalShared.WriteToLog("PrintItem", "Successfully submitted PDF conversion job")

        errorLine = 10

        tifftimerstarted = Date.Now
        checkAgain = True
        Do While checkAgain
            strSavedPath = GetSetting(YSUtil_GetAppTitle(), m_section, "SavedTIFFilename", "")
            If strSavedPath = "Error" Then
                checkAgain = False
                Exit Do
            End If
            If strSavedPath <> "" Then
                ConvertToTiff = strSavedPath
                checkAgain = False
                Exit Do
            End If

            errorLine = 12

            Threading.Thread.Sleep(100)

            tifftimernow = Date.Now
            elapsedTime = tifftimernow.Subtract(tifftimerstarted)
            ' 120 seconds at 100 ms per poll is about 1200 checks before giving up with an empty
            ' result.
            If elapsedTime.TotalSeconds > 120 Then
                checkAgain = False
                Exit Do
            End If
        Loop

        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred at line " & CStr(errorLine) & ".  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".ConvertToTiff")

    End Function
    ''' <summary>
    ''' Returns fullPathName when no file exists there, otherwise the first free name made by adding
    ''' -1, -2 and so on before the extension: with a.pdf and a-1.pdf taken in C:\T, the result is
    ''' C:\T\a-2.pdf. Only files count, not folders. On error it shows a message and returns
    ''' Nothing.
    ''' </summary>
    Private Function GetUniqueFileName(ByVal fullPathName As String) As String
        Dim strFileName As String
        Dim myAppendix As String
        Dim myFirstPart As String
        Dim myExtension As String
        Dim myPath As String

        On Error GoTo CatchAll

        strFileName = fullPathName
        myAppendix = "0"
        myPath = System.IO.Path.GetDirectoryName(strFileName)
        myFirstPart = System.IO.Path.GetFileNameWithoutExtension(strFileName)
        myExtension = System.IO.Path.GetExtension(strFileName)

        Do While (My.Computer.FileSystem.FileExists(strFileName))
            myAppendix = CStr(CDbl(myAppendix) + 1)
            strFileName = myPath & Path.DirectorySeparatorChar & myFirstPart & "-" & myAppendix & myExtension
        Loop

        GetUniqueFileName = strFileName
        Exit Function

CatchAll:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, m_section & ".GetUniqueFileName")
    End Function

#End Region

#End Region
End Class
End Namespace
