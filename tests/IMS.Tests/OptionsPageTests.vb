Imports System.Reflection
Imports ElnetoInterfaceEngine
Imports IMS.IMSShared
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>The options page UC1 as the engine shows it (SetHost, in a form, Apply when dirty) and the dialogs it opens.</summary>
Public Class OptionsPageTests
    Implements IDisposable

    ''' <summary>
    ''' m_out is restored by Dispose. m_error keeps an exception raised inside Later. m_browseTo
    ''' names the node that Accept selects in Mono's folder browser; when it is Nothing, the
    ''' browser's start node stays selected.
    ''' </summary>
    Private m_host As EngineHost.Host, m_printed As New StringWriter, m_out As TextWriter = Console.Out, m_form As Form, m_page As IMSProp.UC1, m_error As Exception, m_browseTo As String
    ''' <summary>
    ''' These are the forms already answered once: when the answerer is called again for the same
    ''' form, the form stayed open after its answer and is closed.
    ''' </summary>
    Private ReadOnly m_answered As New HashSet(Of Form)

    ''' <summary>Opens the page as the engine does: SetHost, then shown in a form (Load reads the settings).</summary>
    Private Sub Open()
        m_host = New EngineHost.Host(New EngineHost.Engine())
        ' The console is redirected before the page exists, so every message the page sends
        ' through the host is captured.
        Console.SetOut(m_printed)
        m_page = New IMSProp.UC1()
        ' SetHost comes before Show because Load reads the settings through the host.
        m_page.SetHost(m_host)
        m_form = New Form With {.Width = 720, .Height = 640}
        m_form.Controls.Add(m_page)
        m_form.Show()
        ' DoEvents lets the form's pending messages run, so the page is loaded before the test
        ' touches it.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' This also runs in the middle of the first test, so that a second Open starts from a
        ' closed form and a restored console.
        If m_form IsNot Nothing Then m_form.Close()
        Console.SetOut(m_out)
    End Sub

    ' The messages the engine printed for other modules.
    Private Function Printed() As List(Of String)
        ' The messages for other modules are lines starting "to ", such as "to AutoPrint: Print:"
        ' and a path. Both newline styles are split on, and blank lines are dropped.
        Return m_printed.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("to ")).ToList()
    End Function

    Private Function Ctl(Of T As Control)(name As String, Optional root As Control = Nothing) As T
        ' Find searches nested controls, and Single throws when the name is missing or repeated,
        ' so a mistyped name fails the test. Passing root searches a dialog instead of the page.
        Return DirectCast(If(root, m_page).Controls.Find(name, True).Single(), T)
    End Function

    Private Function Items(name As String, Optional root As Control = Nothing) As String
        ' Items is reached late-bound through CObj, so the same helper serves combo boxes and list
        ' boxes.
        Dim list As IEnumerable = CObj(Ctl(Of Control)(name, root)).Items
        Return String.Join(",", list.Cast(Of Object)())
    End Function

    ''' <summary>Stores settings given as "key value,key value".</summary>
    Private Shared Sub SetPrefs(pairs As String)
        For Each p In pairs.Split(","c)
            ' Only the first space splits key from value, so "ExceptionCategory IMS Failed" stores
            ' "IMS Failed"; values cannot contain commas.
            SetPref(p.Substring(0, p.IndexOf(" "c)), p.Substring(p.IndexOf(" "c) + 1))
        Next
    End Sub

    Private Shared Function Prefs(ParamArray keys() As String) As String
        ' Each key's value is joined with "|", so an unset key leaves an empty slot, as the
        ' trailing "|" at 791 shows.
        Return String.Join("|", keys.Select(Function(k) GetPref(k)))
    End Function

    ''' <summary>Clicks a button as a user does, its tab brought up first (a hidden button takes no click).</summary>
    Private Sub Press(name As String, Optional root As Control = Nothing)
        Dim b = Ctl(Of Button)(name, root), tab = b.Parent
        ' Panels may sit between the button and its tab, so the loop climbs until it reaches a
        ' TabPage or the top.
        While tab IsNot Nothing AndAlso Not TypeOf tab Is TabPage
            tab = tab.Parent
        End While
        If tab IsNot Nothing Then
            ' A TabPage's parent is its TabControl; selecting the tab and pumping messages makes
            ' the button visible before it is clicked.
            CType(tab.Parent, TabControl).SelectedTab = tab
            Application.DoEvents()
        End If
        b.PerformClick()
    End Sub

    ''' <summary>A click on a check box: Mono raises CheckStateChanged only when CheckState is set.</summary>
    Private Sub Tick(name As String, value As Boolean)
        Ctl(Of CheckBox)(name).CheckState = If(value, CheckState.Checked, CheckState.Unchecked)
    End Sub

    ''' <summary>Calls a control's protected On... method, e.g. the click of a button the page hides.</summary>
    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        ' The method is looked up by name and by the exact runtime type of e, so OnKeyDown is
        ' matched with a KeyEventArgs.
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ''' <summary>Runs steps in a dialog's modal loop, keeping their error (Mono drops BeginInvoke's errors).</summary>
    Private Function Later(f As Form, steps As Action) As Boolean
        ' BeginInvoke queues the steps to run once the dialog's modal loop takes messages, that is
        ' after ShowDialog has begun.
        f.BeginInvoke(Sub()
                          Try
                              steps()
                          Catch e As Exception
                              m_error = e
                              ' Closing the dialog on an error ends its modal loop, so the test
                              ' goes on to its Assert.Null(m_error).
                              f.Close()
                          End Try
                      End Sub)
        ' True tells the answerer the form is handled, so it presses nothing itself.
        Return True
    End Function

    Private Shared Iterator Function Nodes(items As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Nodes are yielded depth-first, each node before its children.
        For Each n As TreeNode In items
            Yield n
            For Each c In Nodes(n.Nodes)
                Yield c
            Next
        Next
    End Function

    ''' <summary>Answers a folder tree: selects (or, with check boxes, checks) the named folders; OK is then pressed.</summary>
    Private Shared Function PickFolders(f As Form, ParamArray names() As String) As Boolean
        Dim tree = f.Controls.OfType(Of TreeView)().FirstOrDefault()
        ' A form without a tree loops over nothing, and only OK is pressed.
        For Each n In If(tree Is Nothing, {}, Nodes(tree.Nodes))
            If tree.CheckBoxes Then
                ' With check boxes every node is set, so names left out of the list are unchecked.
                n.Checked = names.Contains(n.Text)
            ElseIf names.Contains(n.Text) Then
                ' Without check boxes each match becomes the selection, so the last matching node
                ' in tree order wins.
                tree.SelectedNode = n
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Answers the browse dialogs: Outlook's folder trees pick "Archive", Mono's folder browser the node
    ''' m_browseTo (else its start), its file dialog the path typed in; OK or Open is then pressed, and a
    ''' dialog still open after that is closed.
    ''' </summary>
    Private Function Accept(f As Form, fileName As String) As Boolean
        ' A second call for a form means it is still open after its answer, so it is closed and
        ' reported as handled.
        If Not m_answered.Add(f) Then
            f.Close()
            Return True
        End If
        Dim tree = f.Controls.OfType(Of TreeView)().FirstOrDefault()
        ' A tree of exactly TreeView type is treated as an Outlook folder tree; a tree of a
        ' derived type falls through to the folder-browser case.
        If tree IsNot Nothing AndAlso tree.GetType() Is GetType(TreeView) Then Return PickFolders(f, "Archive")
        ' First throws when no node carries the name in m_browseTo.
        If tree IsNot Nothing AndAlso m_browseTo IsNot Nothing Then tree.SelectedNode = Nodes(tree.Nodes).First(Function(n) n.Text = m_browseTo)
        ' The file dialog's name box is an exact ComboBox in DropDown style; the path typed there
        ' is what Open takes.
        Dim nameBox = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
        If nameBox IsNot Nothing Then nameBox.Text = fileName
        ' Returning False leaves the answerer to press OK or Open.
        Return False
    End Function

    ''' <summary>
    ''' Every setting is stored before the page opens, checked as loaded, flipped or retyped,
    ''' applied, and read back both from the preferences and from a freshly opened page.
    ''' </summary>
    <Fact>
    Public Sub OpensWithEverySettingAndApplyWritesWhatImsReads()
        Dim mailbox = NewMailbox()
        ' categories.txt supplies the mailbox's categories, which the category box lists after
        ' "(none)".
        File.WriteAllLines(Path.Combine(mailbox, "categories.txt"), {"Clients", "Done"})
        ' check box (and key when not its name); stored "0", "1" in turn, then each ticked the other way
        Dim checks = ("chkAutomatic AutomaticMode,chkImitate ImitateOutlookFolders,chkIncludeMailboxName,chkPromptToSave,chkPrintWanted,chkExecute ExecuteWanted," &
            "chkAutomaticRename,chkSaveAllAsOneWanted,chkSaveEmailWanted,chkSaveAttachmentsWanted,chkIncludeEmailWithAttachments,chkIncludeFailedAttachments," &
            "chkExceptionMoveWanted,chkExceptionSuppressWarningsWanted,chkExceptionsSuppressSuccessPromptsWanted ExceptionSuppressSuccessWanted,chkRawAttachmentsAlwaysWanted," &
            "chkRemoveEmailHeader RemoveEmailHeaderWanted,chkAccountNameWanted,chkPageNumbersWanted,chkEnableHotkey HotkeyEnabled").Split(","c).Select(Function(s, i) {s.Split(" "c)(0), (s & " " & s.Substring(3)).Split(" "c)(1), CStr(i Mod 2)}).ToArray()
        ' control, key, stored value, value typed in
        Dim texts = ("txtSaveBySubject|FilterSubjectLine|Invoice|Bill,txtSaveFolder|SavePath|/tmp/a/|/tmp/b/,txtExecuteCommandLine|ExecuteCommandLine|run %1|go %1," &
            "txtExceptionMoveFolder|ExceptionFolderName|Failed|Held,txtDOSDestinationPath|DOSDestinationPath|/tmp/c|/tmp/d,cboIncludeEmailPosition|IncludeEmailPosition|after|before," &
            "cboCompressionLevel|CompressionLevel|Best|Low,cboPDFVersion|PDFVersion|v1.5|v1.6,cboDOSCommands|DOSCommand|Move|XCopy").Split(","c).Select(Function(s) s.Split("|"c)).ToArray()
        ' A check entry without a key derives it by dropping "chk": "chkPromptToSave" becomes
        ' "chkPromptToSave PromptToSave", and item 1 is PromptToSave. With a key, "chkAutomatic
        ' AutomaticMode" becomes "chkAutomatic AutomaticMode Automatic AutomaticMode", and item 1
        ' is AutomaticMode. Stored values alternate "0", "1" by index. Text entries split on "|"
        ' into control, key, stored value and typed value.
        For Each c In checks.Concat(texts)
            SetPref(c(1), c(2))
        Next
        ' a folder list with a gap where a skipped folder was
        SetPrefs("FilterSubjectLineEnabled 1,PostProcess 0,PaperSize 7,DOSSelectedOption 1,PrintSuccessCategory Clients,PrintFailureCategory Done,ExceptionFolderEntryId Failed,ExceptionFolderStoreId store,HotkeyKeystroke Ctrl+Shft+F9,FolderCount 3,FolderName1 Inbox,FolderName3 Archive")
        ' FolderCount 3 with no FolderName2 must list only Inbox and Archive. PostProcess 0,
        ' PaperSize 7 and DOSSelectedOption 1 must select mark-as-read, A4 and the DOS command
        ' option.
        Using answerer As New DialogAnswerer()
            Open()
            Assert.Empty(answerer.Seen)
            ' Loading the settings does not make the page dirty.
            Assert.False(m_page.Dirty)
            For Each c In checks
                Assert.True(Ctl(Of CheckBox)(c(0)).Checked = (c(2) = "1"), c(0))
            Next
            For Each t In texts
                Assert.Equal(t(2), Ctl(Of Control)(t(0)).Text)
            Next
            ' The compression and PDF-version lists open with a Default entry, and the stored
            ' "Best" and "v1.5" are shown as they are.
            Assert.Equal("(none),Clients,Done;successfully,unsuccessfully;before,after;Default,Best,Normal,Low,Lowest;Default,v1.4,v1.5,v1.6;Copy,Move,XCopy;Inbox,Archive",
                String.Join(";", {"cboAssignCategory", "cboPrintEmailStatus", "cboIncludeEmailPosition", "cboCompressionLevel", "cboPDFVersion", "cboDOSCommands", "lstFolderName"}.Select(Function(n) Items(n))))
            Assert.True({"chkSaveBySubject", "optFilteringRuleSaveOnly", "optPostProcessMarkAsRead", "optPaperSizeA4", "optDOSCommand"}.All(Function(n) CObj(Ctl(Of Control)(n)).Checked))
            Assert.Equal("Clients", Ctl(Of Control)("cboAssignCategory").Text)
            Assert.Equal("Ctrl+Shft+F9", Ctl(Of Control)("lblHotkey").Text)
            Assert.True(Ctl(Of Button)("cmdBrowseForDOSCommand").Enabled)
            Assert.False(Ctl(Of Button)("cmdExecuteBrowseForProgram").Enabled)

            For Each c In checks
                ' Each box is set to the opposite of its stored value: boxes stored "0" are ticked
                ' and boxes stored "1" are unticked.
                Tick(c(0), c(2) = "0")
            Next
            For Each t In texts
                Ctl(Of Control)(t(0)).Text = t(3)
            Next
            Ctl(Of RadioButton)("optPostProcessDelete").Checked = True
            Ctl(Of RadioButton)("optPaperSizeLetter").Checked = True
            Ctl(Of RadioButton)("optManualCommand").Checked = True
            Assert.True(m_page.Dirty)
            ' A change makes the page send an "options changed" message through the host, which
            ' lands in the captured console.
            Assert.Contains("options changed", m_printed.ToString())
            m_page.Apply()
            Assert.False(m_page.Dirty)
        End Using
        For Each c In checks
            Assert.True(GetPref(c(1)) = If(c(2) = "1", "0", "1"), c(1))
        Next
        For Each t In texts
            Assert.Equal(t(3), GetPref(t(1)))
        Next
        ' The changed radio buttons come back as numbers: PostProcess 2 for delete, PaperSize 2
        ' for Letter, DOSSelectedOption 0 for a manual command. SaveAll stays 0 because save-only
        ' remains chosen.
        Assert.Equal("2|2|0|1|0|Clients|Done|Failed|store|Ctrl+Shft+F9", Prefs("PostProcess", "PaperSize", "DOSSelectedOption", "FilterSubjectLineEnabled", "SaveAll",
            "PrintSuccessCategory", "PrintFailureCategory", "ExceptionFolderEntryId", "ExceptionFolderStoreId", "HotkeyKeystroke"))
        ' The page is reopened from the written settings; each box should now load in its flipped
        ' state.
        Dispose()
        Using answerer As New DialogAnswerer()
            Open()
        End Using
        Assert.All(checks, Sub(c) Assert.True(Ctl(Of CheckBox)(c(0)).Checked = (c(2) = "0"), c(0)))
    End Sub

    ''' <summary>
    ''' Settings applied from the page steer the next save, here a single TIFF holding the email, a
    ''' text file and a two-page PDF, laid out on A4.
    ''' </summary>
    <Fact>
    Public Sub TheSaveAfterApplyFollowsThePage()
        Dim mailbox = NewMailbox()
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("Quarterly report", "Hello Bob.", "notes.txt", Bytes("Some notes"), "summary.pdf", PdfBytes("Page one", "Page two")))
        Using answerer As New DialogAnswerer()
            Open()
            Tick("chkSaveAllAsOneWanted", True)
            Tick("chkSaveEmailWanted", False)
            Tick("chkSaveAttachmentsWanted", False)
            Ctl(Of RadioButton)("optPaperSizeA4").Checked = True
            ' Apply is called only when the page is dirty, as the engine does.
            If m_page.Dirty Then m_page.Apply()
            Assert.Equal("1|0|0|7", Prefs("SaveAllAsOneWanted", "SaveEmailWanted", "SaveAttachmentsWanted", "PaperSize"))
            ' A new CSaveManager reads the settings just applied; no dialog may appear during the
            ' save.
            Call New CSaveManager().SaveEmailAsPDF(mail)
            Assert.Empty(answerer.Seen)
        End Using
        Dim saved = SavedFiles()
        Assert.Equal(2, saved.Length)
        Dim pages = TiffPages(Path.Combine(SaveFolder(), saved.Single(Function(n) n.EndsWith(".tif"))))
        ' the email, the text file and the two pages of the PDF in one TIFF; the email on A4
        Assert.Equal(4, pages.Count)
        ' A4 is 297 by 210 mm, a height-to-width ratio of about 1.414. Letter, at 11 by 8.5
        ' inches, gives about 1.294 and falls outside the range.
        Assert.InRange(pages(0).Height / pages(0).Width, 1.39, 1.44)
    End Sub

    <Fact>
    Public Sub SaveAllKeepsTheFilterTextsAndTypingAFilterSelectsSaveOnly()
        Dim mailbox = NewMailbox()
        SetPrefs("FilterSubjectLine Invoice,FilterSubjectLineEnabled 1,FilterBody urgent,FilterBodyEnabled 1")
        Dim filters = {"FilterSubjectLineEnabled", "FilterBodyEnabled", "FilterEmailFromEnabled", "SaveAll", "FilterSubjectLine", "FilterBody", "FilterEmailFrom"}
        Using answerer As New DialogAnswerer()
            Open()
            ' Choosing save-all unticks all three filter boxes.
            Ctl(Of RadioButton)("optFilteringRuleSaveAll").Checked = True
            Assert.False({"chkSaveBySubject", "chkSaveByBody", "chkSaveByFrom"}.Any(Function(n) Ctl(Of CheckBox)(n).Checked))
            m_page.Apply()
            ' The enable flags drop to 0, but the filter texts stay stored; FilterEmailFrom was
            ' never set and comes back empty.
            Assert.Equal("0|0|0|1|Invoice|urgent|", Prefs(filters))
            Ctl(Of TextBox)("txtSaveByFrom").Text = "carl"
            ' Typing into a filter box switches the rule back to save-only and marks the page
            ' dirty.
            Assert.True(Ctl(Of RadioButton)("optFilteringRuleSaveOnly").Checked)
            Assert.True(m_page.Dirty)
            m_page.Apply()
            Assert.Empty(answerer.Seen)
        End Using
        ' the filters whose text was kept come back with the one typed, and the save follows them
        Assert.Equal("1|1|1|0|Invoice|urgent|carl", Prefs(filters))
        Dim manager As New CSaveManager()
        ' A fresh CSaveManager reads the applied filters: the Invoice subject passes and the Lunch
        ' one fails.
        Assert.True(manager.FilterCheck(AddMail(mailbox, "Inbox", "a.eml", Eml("Invoice 42", "Hello."))))
        Assert.False(manager.FilterCheck(AddMail(mailbox, "Inbox", "b.eml", Eml("Lunch", "Hello."))))
    End Sub

    <Fact>
    Public Sub ChoosingFoldersStoresThemAndSkipsOutboxDraftsAndDeletedItems()
        Dim mailbox = NewMailbox()
        Directory.CreateDirectory(Path.Combine(mailbox, "Archive"))
        Using answerer As New DialogAnswerer(Function(f) PickFolders(f, "Sent Items"))
            Open()
            ' The single-folder tree is answered by selecting Sent Items.
            Press("cmdSingleFolder")
        End Using
        ' A folder's entry ID here is its path under the mailbox, and its store ID is the mailbox
        ' path.
        Assert.Equal("1|Sent Items|Sent Items|" & mailbox, Prefs("FolderCount", "FolderName1", "FolderEntryId1", "FolderStoreId1"))
        Assert.Equal("Sent Items", Items("lstFolderName"))
        ' The choice is already written to the preferences, yet the page is still marked dirty.
        Assert.True(m_page.Dirty)
        ' The multi-folder tree has check boxes, so all five named folders are ticked.
        Using answerer As New DialogAnswerer(Function(f) PickFolders(f, "Archive", "Deleted Items", "Drafts", "Inbox", "Outbox"))
            Press("cmdMultiFolders")
        End Using
        ' the count is of every folder picked; the skipped ones leave gaps
        Assert.Equal("5|Archive||||Inbox|Inbox|" & mailbox, Prefs("FolderCount", "FolderName1", "FolderName2", "FolderName3", "FolderName5", "FolderName4", "FolderEntryId4", "FolderStoreId4"))
        ' Only Archive and Inbox are kept. The preferences above place Archive at 1 and Inbox at
        ' 4, while positions 2, 3 and 5 (Deleted Items, Drafts and Outbox, in tree order) are
        ' empty, and FolderCount still counts all 5.
        Assert.Equal("Archive,Inbox", Items("lstFolderName"))
    End Sub

    <Fact>
    Public Sub BrowsingFillsTheSaveFolderProgramDosDestinationAndExceptionFolder()
        Dim mailbox = NewMailbox()
        Dim root = Path.GetDirectoryName(mailbox), last = Path.Combine(root, "Last"), program = Path.Combine(root, "tool.exe")
        File.WriteAllText(program, "")
        Directory.CreateDirectory(Path.Combine(mailbox, "Archive"))
        Directory.CreateDirectory(last)
        ' SaveMRUFolder is where the save-folder browser starts, and with m_browseTo unset Accept
        ' leaves that start selected.
        SetPrefs("ExecuteWanted 1,SaveMRUFolder " & last)
        Using answerer As New DialogAnswerer(Function(f) Accept(f, program))
            Open()
            Press("cmdSaveFolder")
            ' The chosen folder gains a trailing "/" in both the text box and the remembered
            ' SaveMRUFolder.
            Assert.Equal(last & "/|" & last & "/", Ctl(Of TextBox)("txtSaveFolder").Text & "|" & GetPref("SaveMRUFolder"))
            Press("cmdExecuteBrowseForProgram")
            ' The chosen program is followed by " %1", the place where the saved file is put.
            Assert.Equal(program & " %1", Ctl(Of TextBox)("txtExecuteCommandLine").Text)
            Ctl(Of RadioButton)("optDOSCommand").Checked = True
            ' In Mono's folder browser this node resolves to the Personal special folder, which
            ' comes back at 847 with a trailing "/".
            m_browseTo = "Personal"
            Press("cmdBrowseForDOSCommand")
            Tick("chkExceptionMoveWanted", True)
            ' The exception folder is picked in an Outlook folder tree, which Accept answers with
            ' Archive.
            Press("cmdExceptionChooseFolder")
            Assert.Equal("Archive", Ctl(Of TextBox)("txtExceptionMoveFolder").Text)
            m_page.Apply()
            ' The four dialogs are the save-folder browser, the program file dialog, the DOS
            ' destination browser and the exception folder tree.
            Assert.Equal(4, answerer.Seen.Count)
        End Using
        Assert.Equal(last & "/|" & program & " %1|1|" & Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "/", Prefs("SavePath", "ExecuteCommandLine", "DOSSelectedOption", "DOSDestinationPath"))
        Assert.Equal("1|Archive|Archive|" & mailbox, Prefs("ExceptionMoveWanted", "ExceptionFolderName", "ExceptionFolderEntryId", "ExceptionFolderStoreId"))
    End Sub

    ''' <summary>
    ''' The rename dialog loads the stored formats, template and overwrite flag; its edits are saved
    ''' and then name the next saves.
    ''' </summary>
    <Fact>
    Public Sub RenameOptionsLoadAndSaveTheTemplateFormatsAndOverwrite()
        Dim mailbox = NewMailbox()
        SetPrefs("DateFormat dd/MM/yy,TimeFormat H:mm,AutomaticRenameKeywords <subject>")
        Dim loaded = ""
        ' These steps run inside the rename dialog: they record the loaded values, type new ones,
        ' validate, and exit.
        Dim steps = Sub(f As Form)
                        loaded = String.Join("|", {"cboDateFormat", "cboTimeFormat", "txtTemplateFileName"}.Select(Function(n) Ctl(Of Control)(n, f).Text)) & "|" & Ctl(Of CheckBox)("chkOverwriteWanted", f).Checked
                        Ctl(Of Control)("cboDateFormat", f).Text = "MM/dd/yyyy"
                        Ctl(Of Control)("cboTimeFormat", f).Text = "HH:mm"
                        Ctl(Of Control)("txtTemplateFileName", f).Text = "<sender name> <received date>"
                        Ctl(Of CheckBox)("chkOverwriteWanted", f).Checked = False
                        Press("btnValidateFormat", f)
                        Press("cmdExit", f)
                    End Sub
        ' Only the rename dialog gets the steps, and only once. Other forms, such as the
        ' validation message, return False and are answered with OK.
        Using answerer As New DialogAnswerer(Function(f) f.GetType().Name = "frmRenameOptions" AndAlso (Not m_answered.Add(f) OrElse Later(f, Sub() steps(f))))
            Open()
            Press("cmdRenameOptions")
            Assert.Null(m_error)
            ' Substring drops the last six characters, a space and the HH:mm time, so only the
            ' date part is compared and a minute passing cannot fail the check.
            Assert.Equal({"Valid Format: This is a valid format.  Current date and time in that format: " & Now.ToString("MM/dd/yyyy")}, answerer.Seen.Where(Function(s) s.StartsWith("Valid")).Select(Function(s) s.Substring(0, s.Length - 6)))
        End Using
        ' OverwriteWanted was never stored, yet its box loaded ticked.
        Assert.Equal("dd/MM/yy|H:mm|<subject>|True", loaded)
        ' AutomaticRenameDateTimeFormat joins the date and time formats with a space.
        Assert.Equal("MM/dd/yyyy|HH:mm|MM/dd/yyyy HH:mm|<sender name> <received date>|0", Prefs("DateFormat", "TimeFormat", "AutomaticRenameDateTimeFormat", "AutomaticRenameKeywords", "OverwriteWanted"))
        ' the next saves are named by the template and, with overwriting off, kept side by side
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("Report", "Hello."))
        Using answerer As New DialogAnswerer()
            ' The same mail is saved twice. With overwriting off, the second name gets "-1" before
            ' the extension, and the slashes of the date format show as hyphens in the name.
            Dim first = New CSaveManager().SaveEmailAsPDF(mail), second = New CSaveManager().SaveEmailAsPDF(mail)
            Assert.StartsWith("Ann Sender 01-03-2024 ", Path.GetFileName(first))
            Assert.Equal(Path.GetFileNameWithoutExtension(first) & "-1.tif", Path.GetFileName(second))
        End Using
        ' Two saves of two files each.
        Assert.Equal(4, SavedFiles().Length)
    End Sub

    ''' <summary>
    ''' The hotkey dialog takes the pressed keys, and Escape keeps the previous ones. The category
    ''' box shows and sets the category of whichever print status is selected.
    ''' </summary>
    <Fact>
    Public Sub HotkeyDialogTakesTheKeyAndEachStatusKeepsItsCategory()
        NewMailbox()
        SetPref("PrintFailureCategory", "Blue Category")
        Dim key As Keys
        ' At first sight the dialog gets a KeyDown carrying the current key; if it is still open
        ' on the next call, it is closed.
        Using answerer As New DialogAnswerer(Function(f)
                                                 If Not m_answered.Add(f) Then f.Close() Else Raise(f, "OnKeyDown", New KeyEventArgs(key))
                                                 Return True
                                             End Function)
            Open()
            ' the designer hides the hotkey controls: the click is raised directly; Esc keeps the key
            For Each key In {Keys.F8 Or Keys.Control, Keys.Escape}
                Raise(Ctl(Of Button)("cmdChooseHotkeys"), "OnClick", EventArgs.Empty)
                Assert.Equal("Ctrl+F8", Ctl(Of Control)("lblHotkey").Text)
            Next
            Dim status = Ctl(Of ComboBox)("cboPrintEmailStatus"), category = Ctl(Of ComboBox)("cboAssignCategory")
            Dim shown = ""
            ' Tracing the choices: unsuccessfully shows the stored Blue Category; picking Green
            ' makes Green the failure category; successfully shows (none), as no success category
            ' is stored; picking Red makes Red the success category; unsuccessfully shows Green
            ' again.
            For Each choice In {"unsuccessfully", "Green Category", "successfully", "Red Category", "unsuccessfully"}
                If status.Items.Contains(choice) Then status.SelectedItem = choice Else category.SelectedItem = choice
                shown &= category.Text & ";"
            Next
            Assert.Equal("Blue Category;Green Category;(none);Red Category;Green Category;", shown)
            Assert.True(m_page.Dirty)
            m_page.Apply()
        End Using
        Assert.Equal("Ctrl+F8|Red Category|Green Category", Prefs("HotkeyKeystroke", "PrintSuccessCategory", "PrintFailureCategory"))
    End Sub

    ''' <summary>
    ''' Process Now saves the chosen folders through the filter, moves and categorises failures,
    ''' prints and runs the command, remembers its folder list, and stops on Cancel.
    ''' </summary>
    <Fact>
    Public Sub ProcessNowSavesTheChosenFoldersAndHandlesFailuresPrintingAndCancel()
        Dim mailbox = NewMailbox()
        Dim ran = Path.Combine(Path.GetDirectoryName(mailbox), "Ran")
        Directory.CreateDirectory(ran)
        Directory.CreateDirectory(Path.Combine(mailbox, "Failed"))
        ' The subject filter keeps only Invoice mails. IncludeFailedAttachments 0 makes the
        ' data.bin mails fail whole, and those are moved to Failed with the exception category.
        SetPrefs("SaveAll 0,FilterSubjectLineEnabled 1,FilterSubjectLine Invoice,IncludeFailedAttachments 0,ExceptionCategoryWanted 1,ExceptionCategory IMS Failed," &
            "ExceptionMoveWanted 1,ExceptionFolderEntryId Failed,PrintWanted 1,ExecuteWanted 1,ExecuteCommandLine cp ""%1"" " & ran & ",ExceptionFolderStoreId " & mailbox)
        AddMail(mailbox, "Inbox", "a.eml", Eml("Invoice 1", "Hello.", "notes.txt", Bytes("Some notes")))
        AddMail(mailbox, "Inbox", "b.eml", Eml("Invoice 2", "Hello.", "data.bin", Bytes("1234")))
        AddMail(mailbox, "Inbox", "c.eml", Eml("Newsletter", "Hello."))
        AddMail(mailbox, "Archive", "d.eml", Eml("Invoice 3", "Hello."))
        ' per opening: list noted, folders chosen (1st) or Cancel pressed at once (2nd: it then closes), run, progress, OK;
        ' the 1st runs again with a failing mail whose category holds the exception category's name
        Dim runs = 0, seen = ""
        ' This runs once for each opening of the Process Now dialog.
        Dim steps = Sub(f As Form)
                        runs += 1
                        seen &= Items("lstFolderName", f) & ";"
                        ' On the first opening, the folders are chosen through cmdMultiFolder and
                        ' answered by PickFolders. On the second, the Cancel click is queued with
                        ' Later, so it cannot come before the run that cmdProcessNow starts.
                        If runs = 1 Then Press("cmdMultiFolder", f) Else Later(f, Sub() Press("cmdCancel", f))
                        Press("cmdProcessNow", f)
                        If runs = 1 Then
                            ' This mail already holds a category starting with the exception
                            ' category's name; 950 expects "; IMS Failed" to be appended to it.
                            Dim late = AddMail(mailbox, "Inbox", "f.eml", Eml("Invoice 5", "Hello.", "data.bin", Bytes("1234")))
                            late.Categories = "IMS Failed before" : late.Save()
                            Press("cmdProcessNow", f)
                        End If
                        Dim bar = Ctl(Of ProgressBar)("ProgressBar1", f)
                        seen &= bar.Value & "/" & bar.Maximum & ";"
                        If runs = 1 Then Press("cmdOK", f) Else seen &= f.DialogResult.ToString() & ";"
                        ' The dialog is closed if it is still open, so ShowDialog returns.
                        If f.DialogResult = DialogResult.None Then f.Close()
                    End Sub
        ' Forms other than the Process Now dialog are folder trees, answered with Archive and
        ' Inbox and then OK.
        Using answerer As New DialogAnswerer(Function(f) If(f.GetType().Name = "frmProcessNow", Not m_answered.Add(f) OrElse Later(f, Sub() steps(f)), PickFolders(f, "Archive", "Inbox")))
            Open()
            Press("cmdProcessNow2")
            Assert.Null(m_error)
            ' saved (twice): Invoice 1 and its attachment, Invoice 3; Invoice 2's and 5's attachments fail; the newsletter is filtered out
            Assert.Equal(5, SavedFiles().Length)
            Assert.Equal(4, Printed().Count)
            ' "to AutoPrint: Print:" is 20 characters long, so Substring(20) leaves the printed
            ' file's path.
            Assert.All(Printed(), Sub(m) Assert.True(m.StartsWith("to AutoPrint: Print:") AndAlso File.Exists(m.Substring(20))))
            Assert.Equal("IMS Failed", New Outlook.Application().GetNamespace("MAPI").GetItemFromID("Failed/b.eml").Categories)
            Assert.Equal("IMS Failed before; IMS Failed", New Outlook.Application().GetNamespace("MAPI").GetItemFromID("Failed/f.eml").Categories)
            ' The Inbox keeps the saved Invoice 1 and the filtered newsletter; the two failing
            ' mails were moved out.
            Assert.Equal({"a.eml", "c.eml"}, Directory.GetFiles(Path.Combine(mailbox, "Inbox"), "*.eml").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            ' Process Now keeps its own folder list under separate keys, apart from the FolderName
            ' keys.
            Assert.Equal("2|Archive|Inbox|Inbox|" & mailbox, Prefs("ProcessNowFolderCount", "ProcessNowFolderName1", "ProcessNowFolderName2", "ProcessNowFolderEntryId2", "ProcessNowFolderStoreId2"))
            ' The copies come from the executed cp command; the test polls up to 50 times at 100
            ' ms.
            For i = 1 To 50
                If Directory.GetFiles(ran).Length = 2 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(2, Directory.GetFiles(ran).Length)

            ' again, with the kept list: Cancel stops after the item being saved (the last one of Archive)
            AddMail(mailbox, "Archive", "e.eml", Eml("Invoice 4", "Hello."))
            ' The dialog reopens with the kept list, which is noted as "Archive,Inbox" in seen.
            Press("cmdProcessNow2")
        End Using
        Assert.Null(m_error)
        ' Each opening adds its folder list and the progress value over maximum to seen; the
        ' second opening also adds its DialogResult.
        Assert.Equal(";3/3;Archive,Inbox;1/2;OK;", seen)
        Assert.Equal(5, Printed().Count)
        Assert.Contains("Invoice 4", Printed()(4))
    End Sub
End Class
