Imports System.Runtime.InteropServices

Namespace ElnetoShared
    ' The maker's shared helpers: settings name, language strings, messages, paths and dialogs.
    Public Module CYSUtil

        ' Every setting is kept under this application name.
        Public Function YSUtil_GetAppTitle() As String
            Return "Elneto"
        End Function

        ' Reads "<section>.lng" (INI-like: [section], id=text, \n = line break) into strings keyed by id.
        Public Sub YSUtil_LoadLanguageStrings(ByRef strings As Collection, ByVal section As String)
            If strings Is Nothing Then strings = New Collection
            ' The .lng file is looked for beside this assembly first, then in the application's
            ' base directory; with neither present the collection is left as it is.
            Dim file As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(CLog).Assembly.Location), section & ".lng")
            If Not IO.File.Exists(file) Then file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, section & ".lng")
            If Not IO.File.Exists(file) Then Exit Sub
            Dim inSection As Boolean = False
            For Each line As String In IO.File.ReadAllLines(file)
                ' A header counts only when "[" is the first character; the section name is
                ' compared ignoring case, and lines before any matching header are skipped.
                If line.StartsWith("[") Then
                    inSection = String.Equals(line.Trim().Trim("["c, "]"c), section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso line.Contains("=") Then
                    Dim key As String = line.Substring(0, line.IndexOf("="c)).Trim()
                    ' The first occurrence of a key wins and later duplicates are skipped; the
                    ' value is everything after the first "=", untrimmed, so "235=a=b" stores
                    ' "a=b" under "235".
                    If Not strings.Contains(key) Then strings.Add(line.Substring(line.IndexOf("="c) + 1).Replace("\n", vbCrLf), key)
                End If
            Next
        End Sub

        Public Function YSUtil_GetHelpForControl(ByVal strings As Collection, ByVal id As Object) As String
            ' The id goes through CStr, so the number 235 looks up key "235"; a missing key or
            ' collection gives "".
            Dim key As String = CStr(id)
            If strings Is Nothing OrElse Not strings.Contains(key) Then Return ""
            Return CStr(strings(key))
        End Function

        Public Function YSUtil_MsgBox(ByVal prompt As String, ByVal buttons As MsgBoxStyle, ByVal title As String) As MsgBoxResult
            ' Every prompt is logged to Elneto.log, with the title as the module column, before it
            ' is shown.
            Call New CLog().SaveMessage("Elneto", title, prompt, False)
            Return MsgBox(prompt, buttons, title)
        End Function

        Public Sub YSUtil_DestroyComObject(ByVal obj As Object)
            ' Releases the runtime wrapper's reference; the caller must not use obj after this.
            If obj IsNot Nothing AndAlso Marshal.IsComObject(obj) Then Marshal.ReleaseComObject(obj)
        End Sub

        ' Nonzero (the position) when text contains filter, ignoring case; an empty filter matches nothing.
        Public Function YSUtil_Compare(ByVal text As String, ByVal filter As String) As Integer
            If filter = "" Then Return 0
            ' InStr gives the 1-based position or 0, so Compare("Invoice", "voice") returns 3.
            Return InStr(1, text, filter, CompareMethod.Text)
        End Function

        Public Function YSUtil_MakeValidFileName(ByVal name As String) As String
            Return YSUtil_NormalizePath(name, "-")
        End Function

        ' Replaces the characters Windows forbids in a file or folder name, then trims.
        Public Function YSUtil_NormalizePath(ByVal name As String, ByVal replacement As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In If(name, "")
                ' Control characters below a space are replaced as well; with "-", "a:b?.txt"
                ' becomes "a-b-.txt".
                If c < " "c OrElse "\/:*?""<>|".IndexOf(c) >= 0 Then sb.Append(replacement) Else sb.Append(c)
            Next
            Return sb.ToString().Trim()
        End Function

        Public Function YSUtil_GetAppDataFolder(ByVal allUsers As Boolean) As String
            ' allUsers picks the machine-wide data folder; otherwise the current user's roaming
            ' folder is used.
            Dim folder As String = Environment.GetFolderPath(If(allUsers, Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolder.ApplicationData))
            folder = YSUtil_FixPath(folder) & YSUtil_GetAppTitle() & IO.Path.DirectorySeparatorChar
            ' CreateDirectory does nothing when the folder exists; the result ends in a separator
            ' so a file name can be appended directly.
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        Public Function YSUtil_GetUserDefaultFolder(ByVal allUsers As Boolean) As String
            Dim folder As String = Environment.GetFolderPath(If(allUsers, Environment.SpecialFolder.CommonDocuments, Environment.SpecialFolder.MyDocuments))
            ' Used when the documents folder has no path on this system.
            If folder = "" Then folder = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Return YSUtil_FixPath(folder)
        End Function

        ' Folder browser; the chosen folder ending in a separator, "" on cancel.
        Public Function YSUtil_ChooseFolder_Display(ByVal hwnd As Integer, ByVal prompt As String, ByVal addOk As Boolean, ByVal startFolder As String) As String
            Using dlg As New FolderBrowserDialog
                dlg.Description = prompt
                dlg.ShowNewFolderButton = addOk
                dlg.SelectedPath = startFolder
                ' An OK with an empty path is treated like a cancel.
                If dlg.ShowDialog() <> DialogResult.OK OrElse dlg.SelectedPath = "" Then Return ""
                Return YSUtil_FixPath(dlg.SelectedPath)
            End Using
        End Function

        ''' <summary>
        ''' Creates every missing level of the path; an existing folder is not an error.
        ''' </summary>
        Public Sub YSUtil_MakeFullPath(ByVal folder As String)
            Directory.CreateDirectory(folder)
        End Sub

        Public Function YSUtil_FixPath(ByVal folder As String) As String
            folder = If(folder, "")
            ' Either slash style counts as already terminated; "C:\Data" becomes "C:\Data\".
            If folder.EndsWith("\") OrElse folder.EndsWith("/") Then Return folder
            Return folder & IO.Path.DirectorySeparatorChar
        End Function

        Public Sub YSUtil_CenterForm(ByVal form As Form)
            Dim area As Rectangle = Screen.FromControl(form).WorkingArea
            form.StartPosition = FormStartPosition.Manual
            ' Centred in the working area, which excludes the taskbar, using integer division; a
            ' 400-wide form on a 1920-wide area at Left 0 gets X 760.
            form.Location = New Point(area.Left + (area.Width - form.Width) \ 2, area.Top + (area.Height - form.Height) \ 2)
        End Sub

        ' The item's type name, e.g. MailItem; "" for Nothing.
        Public Function OutlookTypeName(ByVal item As Object) As String
            If item Is Nothing Then Return ""
            Return TypeName(item)
        End Function

    End Module
End Namespace
