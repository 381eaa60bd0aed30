Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.EventSelectors
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>The module CIMS as the engine drives it: startup, explorer and inspector, the two buttons, new mail.</summary>
Public Class ModuleTests
    ''' <summary>
    ''' These are button ids as the module registers them and as YSButtonAction receives them: the
    ''' explorer button is expected with Id 1 and the inspector one with Id 2. Saved is the start of
    ''' the message shown after a save, which the tests complete with the saved file's path.
    ''' </summary>
    Private Const ExplorerButton = 1, InspectorButton = 2, Saved = "Imaging Made Simple: The email was saved to: "
    ''' <summary>
    ''' Start sets these afresh for each test: a new on-disk mailbox, a new engine host, and a
    ''' module created through its ProgID.
    ''' </summary>
    Private m_mailbox As String, m_engine As EngineHost.Engine, m_module As IModuleAPI
    ''' <summary>
    ''' Run fills these for the last call only: m_seen holds what the answerer recorded from each
    ''' dialog, and m_suggested holds the names the Save As prompts offered, in prompt order.
    ''' </summary>
    Private ReadOnly m_seen As New List(Of String), m_suggested As New List(Of String)
    ''' <summary>
    ''' This is the console output of the last Run; the engine writes the messages meant for other
    ''' modules there, as lines such as "to AutoPrint: Print:" followed by a path.
    ''' </summary>
    Private m_printed As StringWriter

    <Fact>
    Public Sub StartupKeepsTheEngineAndShutdownLogs()
        Start()
        SetPref("UserName", "Uma")
        ' A second engine is handed to YSStartup; the button counts below show that the module
        ' still works with the first one.
        Dim other As Object = New EngineHost.Engine()
        m_module.YSStartup(other)
        ' Startup also writes the key to the AddInId preference.
        Assert.Equal({"65", "Imaging Made Simple", "IMS", "Uma", "65"}, {m_module.Key, m_module.FriendlyName, m_module.RegistryName, m_module.User, GetPref("AddInId")})
        Assert.Equal("noerror", m_module.YSSendMessage("Print:anything"))
        ' The second startup's engine is not taken: the button goes to the first.
        Run(Function() m_module.YSExplorerOpen(m_engine.App.ActiveExplorer()))
        Assert.Single(m_engine.Buttons)
        Assert.Empty(CType(other, EngineHost.Engine).Buttons)
        ' Only log text written after this offset is searched, so shutdown lines from earlier runs
        ' cannot satisfy the check.
        Dim logStart = LogText().Length
        Run(Function() m_module.YSShutdown())
        Assert.Empty(m_seen)
        Assert.Contains(vbTab & "IMS" & vbTab & "Shutdown" & vbTab & "IMS is stopping", LogText().Substring(logStart))
        ' The module's own version (My.Application.Info gives the entry program's under a managed host).
        Assert.Equal(GetType(IMS.CIMS).Assembly.GetName().Version.ToString(), m_module.Version)
    End Sub

    ''' <summary>
    ''' The first explorer open writes default preferences and adds the button. A second open keeps
    ''' what is already stored and, with AutomaticMode on, subscribes to inbox events.
    ''' </summary>
    <Fact>
    Public Sub ExplorerOpenWritesDefaultsOnceAddsTheButtonAndSubscribes()
        Start()
        Dim inbox = m_engine.App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        Run(Function() m_module.YSExplorerOpen(m_engine.App.ActiveExplorer()))
        Assert.Empty(m_seen)
        ' The default folder list holds one entry, pointing at the inbox by its path, entry ID and
        ' store ID.
        Assert.Equal({"1", inbox.FolderPath, inbox.EntryID, inbox.StoreID}, {GetPref("FolderCount"), GetPref("FolderName1"), GetPref("FolderEntryId1"), GetPref("FolderStoreId1")})
        Dim docs = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' Only the two ends of the path are checked, so the separators in between do not matter.
        Assert.True(GetPref("SavePath").StartsWith(docs) And GetPref("SavePath").EndsWith("IMS\"), GetPref("SavePath"))
        Dim button = Assert.Single(m_engine.Buttons)
        Assert.Equal({"1", "Imaging Made Simple", "explorer"}, {CStr(button.Id), button.Caption, button.Kind})
        Assert.Empty(m_engine.Subscriptions)
        ' A second open keeps changed values; AutomaticMode on subscribes to the inbox.
        SetPref("SavePath", "/elsewhere/") : SetPref("FolderName1", "Changed") : SetPref("AutomaticMode", 1)
        Run(Function() m_module.YSExplorerOpen(m_engine.App.ActiveExplorer()))
        ' FolderCount stays "1", so the second open did not rewrite the folder list.
        Assert.Equal({"/elsewhere/", "Changed", "1"}, {GetPref("SavePath"), GetPref("FolderName1"), GetPref("FolderCount")})
        Dim s = Assert.Single(m_engine.Subscriptions)
        Assert.Same(m_module, s.Module)
        Assert.Equal(EventSelectorType.FolderInboxEvent, s.Selector)
    End Sub

    ''' <summary>
    ''' Each tuple gives a folder, the mail content, and whether an inspector button is expected.
    ''' The third mail lies in the Inbox but carries an X-Unsent header, so the expected result
    ''' follows the mail's sent state, not its folder.
    ''' </summary>
    <Fact>
    Public Sub InspectorOpenAddsTheButtonOnlyToReceivedMail()
        Start()
        For Each c In {("Inbox", Eml("Received", "Body"), True), ("Drafts", Eml("Draft", "Body"), False), ("Inbox", "X-Unsent: 1" & vbCrLf & Eml("Composed", "Body"), False)}
            ' The buttons are cleared each round so that only this inspector's button is seen; the
            ' GUID name keeps the files apart, and Display makes the mail the active inspector.
            m_engine.Buttons.Clear()
            Add(c.Item1, Guid.NewGuid().ToString("N") & ".eml", c.Item2).Display()
            Run(Function() m_module.YSInspectorOpen(m_engine.App.ActiveInspector()))
            Assert.Empty(m_seen)
            ' The check passes when the presence of button 2 equals the expected flag, so a button
            ' on a draft fails just as a missing one does.
            Assert.True(c.Item3 = m_engine.Buttons.Any(Function(b) b.Id = InspectorButton And b.Kind = "inspector"), c.Item1 & " " & c.Item3)
        Next
    End Sub

    <Fact>
    Public Sub ExplorerButtonPromptsAndSavesEachSelectedMailFromLastToFirst()
        Start()
        Dim chosen = Path.Combine(Path.GetDirectoryName(m_mailbox), "Chosen"), copies = Path.Combine(Path.GetDirectoryName(m_mailbox), "Copies")
        Directory.CreateDirectory(chosen) : Directory.CreateDirectory(copies)
        Dim one = Add("Inbox", "one.eml", Eml("One", "Body")), two = Add("Inbox", "two.eml", Eml("Two", "Body"))
        ' Two starts read and one unread, so the later unread check covers both states.
        two.UnRead = False : two.Save()
        ' The command's %1 becomes the saved file, so each save is also copied into copies;
        ' /bin/cp needs a Unix host.
        SetPref("PrintWanted", 1) : SetPref("ExecuteWanted", 1) : SetPref("ExecuteCommandLine", "/bin/cp ""%1"" " & copies & "/")
        SetPref("PrintSuccessCategory", "Done")
        Select2(one, two)
        ' Pick answers each prompt with "picked-" plus the suggested name inside chosen. Because
        ' the selection is one, two, the prompts come for Two and then One.
        Assert.Equal(1, Run(Function() m_module.YSButtonAction(ExplorerButton, False), Pick(chosen)))
        Dim names = {"Two", "One"}.Select(Function(n) n & " - " & Stamp() & ".tif").ToArray()
        Assert.Equal(names, m_suggested)
        Dim picked = names.Select(Function(n) Path.Combine(chosen, "picked-" & n)).ToArray()
        Assert.Equal({"Save As", Saved & picked(0), "Save As", Saved & picked(1)}, m_seen)
        Assert.Equal(picked.OrderBy(Function(n) n), Directory.GetFiles(chosen).OrderBy(Function(n) n))
        ' Nothing goes to the default save folder when a path was picked, and the folder of the
        ' last pick is remembered.
        Assert.Empty(SavedFiles("*.tif"))
        Assert.Equal(chosen, GetPref("SaveAsMRUPath"))
        ' Carriage returns are dropped so that the two lines match whatever newline the console
        ' writes.
        Assert.Contains("to AutoPrint: Print:" & picked(0) & vbLf & "to AutoPrint: Print:" & picked(1), m_printed.ToString().Replace(vbCr, ""))
        ' The copies come from the executed command rather than from the save itself, so the test
        ' polls for them.
        WaitFor(Function() Directory.GetFiles(copies).Length = 2)
        Assert.Equal(picked.Select(AddressOf Path.GetFileName).OrderBy(Function(n) n), Directory.GetFiles(copies).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        ' PostProcess 1 (the default) keeps each mail's unread state; the category is set on the item after its Save.
        Assert.Equal({True, False}, {Reread(one).UnRead, Reread(two).UnRead})
        Assert.Equal({"Done", "Done"}, {one.Categories, two.Categories})
        ' Cancelling a prompt stops the run: the mails before it (in selection order) are not reached.
        Dim three = Add("Inbox", "three.eml", Eml("Three", "Body")), four = Add("Inbox", "four.eml", Eml("Four", "Body"))
        ' The prompts run Four, Three, One. Pick cancels the second (Three), so One is never
        ' prompted and the call returns 0.
        Select2(one, three, four)
        Assert.Equal(0, Run(Function() m_module.YSButtonAction(ExplorerButton, False), Pick(chosen, 2)))
        Assert.Equal({"Four", "Three"}.Select(Function(n) n & " - " & Stamp() & ".tif"), m_suggested)
        ' Only Four was saved in this run: the two earlier files plus one.
        Assert.Equal(3, Directory.GetFiles(chosen).Length)
        Assert.Contains("User selected to cancel while choosing where to save", LogText())
        ' A progress window still visible after the cancel fails the test; it is closed before the
        ' assert so it does not outlive this test.
        Dim progress = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible And f.GetType().Name = "frmProgress").ToList()
        progress.ForEach(Sub(f) f.Close())
        Assert.True(progress.Count = 0, "progress window left open after the cancel")
    End Sub

    <Fact>
    Public Sub ExplorerButtonPostProcessesAndMovesFailuresToTheExceptionFolder()
        Start()
        Directory.CreateDirectory(Path.Combine(m_mailbox, "Errors"))
        ' PromptToSave 0 saves into SavePath without asking. IncludeFailedAttachments 0 makes the
        ' mail with the unknown .xyz attachment fail as a whole, and ExceptionMoveWanted sends it
        ' to Errors, named by its folder path as this mailbox's entry IDs are.
        SetPref("PromptToSave", 0) : SetPref("ExceptionSuppressSuccessWanted", 1) : SetPref("PostProcess", 0) : SetPref("IncludeFailedAttachments", 0)
        SetPref("ExceptionMoveWanted", 1) : SetPref("ExceptionFolderEntryId", "Errors") : SetPref("ExceptionFolderStoreId", m_engine.App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox).StoreID)
        SetPref("PrintFailureCategory", "Failed")
        Dim good = Add("Inbox", "good.eml", Eml("Good", "Body")), bad = Add("Inbox", "bad.eml", Eml("Bad", "Body", "odd.xyz", Bytes("raw")))
        Select2(good, bad)
        Assert.Equal(1, Run(Function() m_module.YSButtonAction(ExplorerButton, False)))
        Assert.DoesNotContain(m_seen, Function(s) s.Contains("saved to"))
        Dim name = "Good - " & Stamp()
        ' The good mail gives a .tif and an .xml named by its subject and the stamp; the failed
        ' mail adds nothing.
        Assert.Equal({name & ".tif", name & ".xml"}, SavedFiles())
        Assert.False(Reread(good).UnRead)
        ' No success category is set, so the good mail stays uncategorised, while the failed one
        ' gets PrintFailureCategory; PostProcess 0 has marked the good mail read.
        Assert.Equal({"", "Failed"}, {good.Categories, bad.Categories})
        Assert.Equal({"bad.eml"}, Directory.GetFiles(Path.Combine(m_mailbox, "Errors")).Select(AddressOf Path.GetFileName))
        Assert.Equal("Good", Reread(good).Subject)
        ' PostProcess 2 deletes each mail: it moves to Deleted Items, with no category.
        SetPref("PostProcess", 2) : SetPref("PrintSuccessCategory", "Done")
        Dim other = Add("Inbox", "other.eml", Eml("Other", "Body"))
        Select2(good, other)
        Assert.Equal(1, Run(Function() m_module.YSButtonAction(ExplorerButton, False)))
        Assert.Empty(m_seen)
        Assert.Equal({"good.eml", "other.eml"}, Directory.GetFiles(Path.Combine(m_mailbox, "Deleted Items"), "*.eml").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        ' The Inbox ends empty: bad went to Errors, and good and other went to Deleted Items.
        Assert.Empty(Directory.GetFiles(Path.Combine(m_mailbox, "Inbox"), "*.eml"))
    End Sub

    <Fact>
    Public Sub InspectorButtonSavesTheOpenMailWithoutPrompt()
        Start()
        Dim mail = Add("Inbox", "a.eml", Eml("Open", "Body"))
        SetPref("PostProcess", 0) : SetPref("PrintSuccessCategory", "Done")
        mail.Display()
        Run(Function() m_module.YSInspectorOpen(m_engine.App.ActiveInspector()))
        Assert.Equal(1, Run(Function() m_module.YSButtonAction(InspectorButton, False)))
        Dim name = "Open - " & Stamp()
        Assert.Equal({name & ".tif", name & ".xml"}, SavedFiles())
        Assert.Equal({Saved & Path.Combine(SaveFolder(), name & ".tif")}, m_seen)
        Assert.False(Reread(mail).UnRead)
        ' A failed save: the message unless suppressed, the failure category, the mail left in its folder.
        SetPref("IncludeFailedAttachments", 0) : SetPref("ExceptionMoveWanted", 1) : SetPref("ExceptionFolderEntryId", "Drafts")
        For Each suppress In {0, 1}
            SetPref("ExceptionSuppressWarningsWanted", suppress)
            Dim bad = Add("Inbox", "bad" & suppress & ".eml", Eml("Bad", "Body", "odd.xyz", Bytes("raw")))
            bad.Display()
            Assert.Equal(1, Run(Function() m_module.YSButtonAction(InspectorButton, False)))
            ' The failure message appears only when warnings are not suppressed.
            Assert.True((suppress = 0) = m_seen.Contains("Imaging Made Simple: The email could not be saved. It remains in its folder."), String.Join("|", m_seen))
            Assert.Equal("", bad.Categories)
            Assert.True(Reread(bad).UnRead)
        Next
        ' Still only the first mail's two files, because failed saves write nothing.
        Assert.Equal(2, SavedFiles().Length)
        Assert.Empty(Directory.GetFiles(Path.Combine(m_mailbox, "Drafts")))
    End Sub

    <Fact>
    Public Sub AutomaticModeSavesDeliveredMailThatPassesTheFilter()
        Start()
        ' Setting AutomaticMode before the explorer opens makes the open subscribe to inbox
        ' events.
        SetPref("AutomaticMode", 1) : SetPref("FolderCount", 1)
        Run(Function() m_module.YSExplorerOpen(m_engine.App.ActiveExplorer()))
        ' The filter is lower case while the subject is "Invoice 1", so the match is expected to
        ' ignore case.
        SetPref("FilterSubjectLineEnabled", 1) : SetPref("FilterSubjectLine", "invoice") : SetPref("PostProcess", 0) : SetPref("PrintWanted", 1)
        Dim invoice = Deliver("a.eml", Eml("Invoice 1", "Body"))
        Dim name = "Invoice 1 - " & Stamp()
        Assert.Equal({name & ".tif", name & ".xml"}, SavedFiles())
        Assert.Empty(m_seen)
        Assert.False(Reread(invoice).UnRead)
        Assert.Equal("", invoice.Categories)
        Assert.Contains("to AutoPrint: Print:" & Path.Combine(SaveFolder(), name & ".tif"), m_printed.ToString())
        Dim logStart = LogText().Length
        ' The log offset isolates this delivery: "Hello" fails the filter, nothing is saved, and
        ' the failure is logged.
        Deliver("b.eml", Eml("Hello", "Body"))
        Assert.Equal(2, SavedFiles().Length)
        Assert.Contains("Failed filter check for email: Hello", LogText().Substring(logStart))
        ' SaveAll 1 saves without applying the filter, and PostProcess 2 moves the saved mail to
        ' Deleted Items; only c lands there because a was saved under PostProcess 0.
        SetPref("SaveAll", 1) : SetPref("PostProcess", 2) : SetPref("PrintSuccessCategory", "Done")
        Deliver("c.eml", Eml("Hello again", "Body"))
        Assert.Empty(m_seen)
        Assert.Contains("Hello again - " & Stamp() & ".tif", SavedFiles())
        Assert.Equal({"c.eml"}, Directory.GetFiles(Path.Combine(m_mailbox, "Deleted Items"), "*.eml").Select(AddressOf Path.GetFileName))
        ' AutomaticMode off: nothing is saved, though the subscription stays.
        SetPref("AutomaticMode", 0)
        Deliver("d.eml", Eml("Invoice 2", "Body"))
        ' The subscription made at the open remains, but the count below shows that nothing more
        ' was saved: the mode is read when the mail arrives.
        Assert.Single(m_engine.Subscriptions)
        Assert.Equal(4, SavedFiles().Length)
    End Sub

    ''' <summary>
    ''' YSStartup must return 0 for each fresh module.
    ''' </summary>
    Private Sub Start()
        m_mailbox = NewMailbox()
        m_engine = New EngineHost.Engine()
        m_module = CreateObject("CIMS_NET.CIMS")
        Dim engine As Object = m_engine
        Assert.Equal(0, m_module.YSStartup(engine))
    End Sub

    ''' <summary>
    ''' The mail file is written into the folder and then fetched through MAPI by "folder/name", the
    ''' entry ID form this mailbox uses.
    ''' </summary>
    Private Function Add(folder As String, name As String, content As String) As Outlook.MailItem
        AddMail(m_mailbox, folder, name, content)
        Return m_engine.App.GetNamespace("MAPI").GetItemFromID(folder & "/" & name)
    End Function

    ''' <summary>
    ''' A new Application reads the item from disk again, so the checks see what was saved rather
    ''' than the original object's state.
    ''' </summary>
    Private Function Reread(mail As Outlook.MailItem) As Outlook.MailItem
        Return New Outlook.Application().GetNamespace("MAPI").GetItemFromID(mail.EntryID)
    End Function

    ''' <summary>
    ''' The explorer selection is replaced by the given mails in their order, and the explorer
    ''' button works through it from last to first.
    ''' </summary>
    Private Sub Select2(ParamArray mails() As Outlook.MailItem)
        m_engine.App.ActiveExplorer().ClearSelection()
        For Each mail In mails
            m_engine.App.ActiveExplorer().AddToSelection(mail)
        Next
    End Sub

    ' As the host delivers: the file lands in the Inbox and each inbox subscription gets the item event.
    Private Function Deliver(name As String, content As String) As Outlook.MailItem
        Dim item As Object = Add("Inbox", name, content)
        Dim inbox = m_engine.App.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        ' ToList takes a snapshot so that a handler changing the subscriptions cannot break the
        ' loop.
        For Each s In m_engine.Subscriptions.Where(Function(x) x.Selector = EventSelectorType.FolderInboxEvent).ToList()
            Run(Function() s.Module.YSItemEvent(EventSelectorType.FolderInboxEvent, item, False, inbox.EntryID, inbox.StoreID))
        Next
        Return item
    End Function

    ' Runs a call with the dialogs answered; keeps their captions and what the engine printed.
    Private Function Run(action As Func(Of Integer), Optional answer As Func(Of Form, Boolean) = Nothing) As Integer
        m_seen.Clear() : m_suggested.Clear()
        m_printed = New StringWriter()
        Dim out = Console.Out
        Console.SetOut(m_printed)
        Try
            Using answerer As New DialogAnswerer(answer)
                ' Assigning to Run sets the function's result, and the captions are copied before
                ' the answerer is disposed.
                Run = action()
                m_seen.AddRange(answerer.Seen)
            End Using
        Finally
            ' The console is restored even when the action throws, so later tests print to the
            ' real output.
            Console.SetOut(out)
        End Try
    End Function

    ' Answers Mono's SaveFileDialog: "picked-" and the suggested name in the folder, or cancels prompt number cancelAt.
    Private Function Pick(folder As String, Optional cancelAt As Integer = 0) As Func(Of Form, Boolean)
        Return Function(form)
                   ' Mono's Save As dialog is recognised by its editable combo box holding the
                   ' name; any other form returns False and is left to the answerer.
                   Dim box = form.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   If box Is Nothing Then Return False
                   m_suggested.Add(box.Text)
                   ' With cancelAt 0 nothing matches, since the count is at least 1 here;
                   ' Pick(chosen, 2) cancels the second prompt.
                   If m_suggested.Count = cancelAt Then
                       form.CancelButton.PerformClick()
                   Else
                       ' The "picked-" prefix lets the saved path prove that the typed name, not
                       ' the suggestion, was used.
                       box.Text = Path.Combine(folder, "picked-" & box.Text)
                       form.AcceptButton.PerformClick()
                   End If
                   Return True
               End Function
    End Function

    Private Shared Function Stamp() As String
        ' The names the tests expect end with this stamp; it is taken in local time, so the
        ' expected names follow the machine's time zone.
        Return New DateTimeOffset(2024, 1, 3, 13, 30, 0, TimeSpan.Zero).LocalDateTime.ToString("yyyy-MM-dd HH-mm")
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' The loop polls at most 30 times at 100 ms, about 3 seconds, and returns quietly on
        ' timeout so the assertion after it reports the failure.
        For i = 1 To 30
            If condition() Then Exit Sub
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Private Shared Function LogText() As String
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Elneto", "Elneto.log")
        ' A missing log gives "", so an offset taken before any logging is 0.
        Return If(File.Exists(log), File.ReadAllText(log), "")
    End Function
End Class
