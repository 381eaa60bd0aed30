Imports NewOutlookApp = Microsoft.Office.Interop.Outlook.Application
Imports Path = System.IO.Path
Imports System.Environment
Imports Excel = Microsoft.Office.Interop.Excel
Imports ElnetoShared
Imports ElnetoShared.CYSUtil

Namespace IMSShared

Public Module GlobalShared

    ''' <summary>
    ''' Used as the section name in every GetSetting call in this module and as the first argument
    ''' WriteToLog hands to the log, so changing it moves where settings are read from and how log
    ''' entries are grouped.
    ''' </summary>
    Public Const m_section = "IMS"
    Public Const m_friendlyName = "Imaging Made Simple"

    ''' <summary>
    ''' The m_pref constants are value names; in this module, ExecuteProgram reads the DOS option,
    ''' destination path, command and manual command line through GetSetting with m_section, so
    ''' renaming one loses any value already stored under the old name.
    ''' </summary>
    Public Const m_prefFolderCount = "FolderCount"
    Public Const m_prefFolderName = "FolderName"
    Public Const m_prefFolderEntryId = "FolderEntryId"
    Public Const m_prefFolderStoreId = "FolderStoreId"
    Public Const m_prefSaveAll = "SaveAll"
    Public Const m_prefHotkeyKeystroke = "HotkeyKeystroke"
    Public Const m_prefHotkeyEnabled = "HotkeyEnabled"
    Public Const m_prefSubjectLine = "FilterSubjectLine"
    Public Const m_prefSubjectLineEnabled = "FilterSubjectLineEnabled"
    Public Const m_prefBody = "FilterBody"
    Public Const m_prefBodyEnabled = "FilterBodyEnabled"
    Public Const m_prefEmailFrom = "FilterEmailFrom"
    Public Const m_prefEmailFromEnabled = "FilterEmailFromEnabled"
    Public Const m_prefAutomaticMode = "AutomaticMode"
    Public Const m_prefSavePath = "SavePath"
    Public Const m_prefImitateOutlookFolders = "ImitateOutlookFolders"
    Public Const m_prefIncludeMailboxName = "IncludeMailboxName"
    Public Const m_prefPromptToSave = "PromptToSave"
    Public Const m_prefPostProcess = "PostProcess"
    Public Const m_prefExecuteWanted = "ExecuteWanted"
    Public Const m_prefExecuteCommandLine = "ExecuteCommandLine"
    Public Const m_prefPrintWanted = "PrintWanted"
    Public Const m_prefAutomaticRename = "AutomaticRename"
    Public Const m_prefAutomaticRenameKeywords = "AutomaticRenameKeywords"
    Public Const m_prefSaveAllAsOneWanted = "SaveAllAsOneWanted"
    Public Const m_prefSaveEmailWanted = "SaveEmailWanted"
    Public Const m_prefSaveAttachmentsWanted = "SaveAttachmentsWanted"
    Public Const m_prefIncludeEmailWithAttachments = "IncludeEmailWithAttachments"
    Public Const m_prefIncludeEmailPosition = "IncludeEmailPosition"
    Public Const m_prefIncludeFailedAttachments = "IncludeFailedAttachments"
    Public Const m_prefAutomaticRenameDateTimeFormat = "AutomaticRenameDateTimeFormat"
    Public Const m_prefOverwriteWanted = "OverwriteWanted"
    Public Const m_prefOptionalRenameWanted = "OptionalRenameWanted"
    Public Const m_prefExceptionMoveWanted = "ExceptionMoveWanted"
    Public Const m_prefExceptionFolderName = "ExceptionFolderName"
    Public Const m_prefExceptionFolderEntryId = "ExceptionFolderEntryId"
    Public Const m_prefExceptionFolderStoreId = "ExceptionFolderStoreId"
    Public Const m_prefExceptionCategoryWanted = "ExceptionCategoryWanted"
    Public Const m_prefExceptionCategory = "ExceptionCategory"
    Public Const m_prefExceptionSuppressWarningsWanted = "ExceptionSuppressWarningsWanted"
    Public Const m_prefExceptionSuppressSuccessWanted = "ExceptionSuppressSuccessWanted"
    Public Const m_prefCompressionLevel = "CompressionLevel"
    Public Const m_prefPDFVersion = "PDFVersion"
    Public Const m_prefRawAttachmentsAlwaysWanted = "RawAttachmentsAlwaysWanted"
    Public Const m_prefExceptForFileTypes = "ExceptForFileTypes"
    Public Const m_prefRemoveEmailHeaderWanted = "RemoveEmailHeaderWanted"
    Public Const m_prefAccountNameWanted = "AccountNameWanted"
    Public Const m_prefPageNumbersWanted = "PageNumbersWanted"
    Public Const m_prefPaperSize = "PaperSize"
    Public Const m_prefDOSCommand = "DOSCommand"
    Public Const m_prefDOSDestinationPath = "DOSDestinationPath"
    Public Const m_prefDOSManualOption = "DOSManualOption"
    Public Const m_prefDOSSelectedOption = "DOSSelectedOption"
    Public Const m_prefScaleToResolution = "ScaleToResolution"

    Public Const m_prefOldHotkeyKeystroke = "OldHotkeyKeystroke"

    Public Const m_msgRefreshButton = "RefreshButton"
    Public Const m_msgRefreshHotkey = "RefreshHotkey"

    ''' <summary>
    ''' Numbered choices stored for the PostProcess preference; keep the numbers fixed because they
    ''' are the values that get saved.
    ''' </summary>
    Public Const m_optPostProcessing_read = 0
    Public Const m_optPostProcessing_unread = 1
    Public Const m_optPostProcessing_delete = 2

    ''' <summary>
    ''' Prefers the SMTP address of the resolved Sender entry and falls back to the raw
    ''' SenderEmailAddress when there is no Sender; on any error it shows a message box and returns
    ''' Nothing, so callers must handle a Nothing result.
    ''' </summary>
    Public Function FetchSenderSMTPAddress(ByVal myRDOMail As Redemption.RDOMail) As String

        On Error GoTo ErrorHandler

        Dim retValue As String
        Dim msgAddressEntry As Redemption.RDOAddressEntry

        If Not myRDOMail.Sender Is Nothing Then
            msgAddressEntry = myRDOMail.Sender
            retValue = msgAddressEntry.SMTPAddress
            msgAddressEntry = Nothing
        Else
            retValue = myRDOMail.SenderEmailAddress
        End If

        Return retValue

ErrorHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.FetchSenderSMTPAddress")
        Exit Function

    End Function

    ''' <summary>
    ''' The ampersand is replaced first so the entities added by the later replacements are not
    ''' escaped again: "a&lt;b" gives "a&amp;lt;b", whereas doing "&amp;" last would give
    ''' "a&amp;amp;lt;b".
    ''' </summary>
    Public Function XMLEncode(ByVal expression As String) As String
        Dim retValue As String

        retValue = expression
        retValue = Replace(retValue, "&", "&amp;")
        retValue = Replace(retValue, "<", "&lt;")
        retValue = Replace(retValue, ">", "&gt;")

        XMLEncode = retValue

    End Function

    Public Function XMLDecode(ByVal expression As String) As String
        Dim retValue As String

        retValue = expression
        ' "&amp;" goes last, so that an encoded "&lt;" ("&amp;lt;") is not decoded twice.
        retValue = Replace(retValue, "&lt;", "<")
        retValue = Replace(retValue, "&gt;", ">")
        retValue = Replace(retValue, "&amp;", "&")

        XMLDecode = retValue

    End Function

    'strips all illegal characters and returns valid path
    Public Function MakeValidPath(ByRef newDir As String, Optional ByRef replacementChar As String = "-") As String

        On Error Resume Next

        Dim thePath As String
        thePath = newDir

        Dim foundProtocol As Boolean
        foundProtocol = False
        ' A colon in position 2 is taken as a drive letter; the flag is needed because the loop
        ' below replaces every colon, including this one.
        If Mid(thePath, 2, 1) = ":" Then
            foundProtocol = True
        End If

        Dim myForbiddenChars As String
        ' The backslash is left out so directory separators are kept.
        myForbiddenChars = "#/:*?<>|""" 'minus the first back slash to accommodate check for ":" drive designation

        Dim i_count As Integer
        For i_count = 1 To Len(myForbiddenChars)
            thePath = Replace(thePath, Mid(myForbiddenChars, i_count, 1), replacementChar)
        Next

        Dim illegals() As Char
        illegals = Path.GetInvalidPathChars()

        Dim illegal As Char
        For Each illegal In illegals
            ' Each Char is passed where Replace expects a string, so it is converted to a
            ' one-character string before matching.
            thePath = Replace(thePath, illegal, replacementChar)
        Next illegal

        ' Collapses one run of two backslashes into one, for instance where a joined path ended up
        ' with a doubled separator.
        thePath = thePath.Replace("\\", "\")

        If foundProtocol Then
            ' The Mid statement overwrites the single character at position 2, restoring the drive
            ' colon that the forbidden-character loop changed into replacementChar.
            Mid(thePath, 2, 1) = ":"
        End If

        MakeValidPath = thePath

    End Function

    ''' <summary>
    ''' Returns True whenever it reaches the end, including when the file is missing or no command
    ''' was built; it returns False only through the error handler, after showing a message that
    ''' includes the lastLineNumber breadcrumb.
    ''' </summary>
    Public Function ExecuteProgram(ByRef pathName As String) As Boolean

        On Error GoTo ErrorHandler

        Dim execCmd As String = String.Empty
        Dim dosCommandName As String
        Dim selectedOption As String
        Dim message As String
        Dim moduleName As String
        Dim destFolderPath As String
        Dim lastLineNumber As Integer
        ' lastLineNumber is bumped at each stage only so the error message shows how far execution
        ' got.
        lastLineNumber = 2

        moduleName = "ExecuteProgram"

        If (My.Computer.FileSystem.FileExists(pathName)) Then

            lastLineNumber = 4

            selectedOption = GetSetting(YSUtil_GetAppTitle(), m_section, m_prefDOSSelectedOption, "0")
            ' Only "1" selects the DOS-command mode; any other number selects the manual command
            ' line, and a stored value that is not numeric makes CInt fail and jumps to the error
            ' handler.
            If CInt(selectedOption) = 1 Then
                'dos command 
                message = "DOS Command Selected"
                WriteToLog(moduleName, message)

                Dim fileName As String
                fileName = Path.GetFileName(pathName)

                lastLineNumber = 6
                destFolderPath = GetSetting(YSUtil_GetAppTitle(), m_section, m_prefDOSDestinationPath, "")
                dosCommandName = GetSetting(YSUtil_GetAppTitle(), m_section, m_prefDOSCommand, "")
                If dosCommandName <> String.Empty AndAlso destFolderPath <> String.Empty Then
                    If System.IO.Directory.Exists(destFolderPath) Then
                        ' With command "copy", file "C:\a\f.pdf" and destination "D:\out", this
                        ' builds: cmd.exe /c copy "C:\a\f.pdf" "D:\out\f.pdf". Both paths are
                        ' quoted so spaces survive, and the destination keeps the source file
                        ' name.
                        execCmd = "cmd.exe /c " + dosCommandName + " """ + pathName + """ """ + destFolderPath + "\" + fileName + """"
                    Else
                        'the folder is checked again because the user may have deleted it after running once
                        message = "Directory " + destFolderPath + " does not exists"
                        WriteToLog(moduleName, message)
                    End If
                Else
                    'somethig is wrong
                    message = "dosCommandName: " + dosCommandName + " destFolderPath: " + destFolderPath
                    WriteToLog(moduleName, message)
                End If
            Else
                'manual command
                Dim commandLine As String
                message = "Manual Command Selected"
                WriteToLog(moduleName, message)
                lastLineNumber = 8
                commandLine = GetSetting(YSUtil_GetAppTitle(), m_section, m_prefExecuteCommandLine, "")

                If commandLine <> "" Then
                    lastLineNumber = 10
                    ' Every "%1" is replaced by the bare path without quotes, so the saved command
                    ' line must supply its own quotes if the path can contain spaces.
                    execCmd = commandLine.Replace("%1", pathName)
                End If
            End If

            'now execute the command
            If execCmd <> String.Empty Then
                message = "Executing " & execCmd
                WriteToLog(moduleName, message)
                lastLineNumber = 12
                ' Shell starts the process hidden and does not wait for it, so the function
                ' returns before the command finishes.
                Shell(execCmd, AppWinStyle.Hide)
            End If
        Else
            message = "File not found: " & pathName
            WriteToLog("Execute", message)
        End If

        Return True

ErrorHandler:
        YSUtil_MsgBox("Error occurred. lastLineNumber = " & lastLineNumber & " Reason: " & Err.Description, MsgBoxStyle.OkOnly, "IMS.ExecuteProgram")

        Exit Function

    End Function

    ''' <summary>
    ''' Returns True only when the file existed beforehand and is gone afterwards; a missing file
    ''' returns False without logging.
    ''' </summary>
    Public Function MyDeleteFile(ByVal myFileName As String) As Boolean

        Dim myReturnValue As Boolean
        myReturnValue = False

        'Deleting a file in .NET is a simple command. However, it throws an error if the file doesn’t exists,
        'or it is currently being used by another process. In such situations, a simple way is to catch the
        'error raised by DeleteFile command. However, the downside of this approach is to stop the execution
        'of our code in our catch block.

        On Error Resume Next
        If (My.Computer.FileSystem.FileExists(myFileName)) Then
            My.Computer.FileSystem.DeleteFile(myFileName)
            ' Clears any error that DeleteFile raised under Resume Next, so the existence check
            ' that follows decides the result.
            Err.Clear()

            If (My.Computer.FileSystem.FileExists(myFileName)) Then
                ' // Probably the file is not deleted so that is why file exist in the folder.
                WriteToLog("MyDeleteFile", "Failed to remove " & myFileName)
            Else
                myReturnValue = True
            End If
        End If

        Return myReturnValue

    End Function

    Public Sub WriteToLog(ByRef moduleName As String, ByRef message As String)

        ' A new CLog is made on each call, and m_section is always passed along with the caller's
        ' module name and message.
        Dim myLog As New CLog
        myLog.SaveMessage(m_section, moduleName, message, False)
        myLog = Nothing

    End Sub

End Module

End Namespace
