' Stands in for the Outlook add-in engine (the maker's host program, not rebuilt): starts the IMS module
' on a mailbox folder and does, on typed commands, what Outlook and the engine would do.
Imports ElnetoInterfaceEngine
Imports ElnetoInterfaceEngine.EventSelectors
Imports Outlook = Microsoft.Office.Interop.Outlook

Module Program
    Private ReadOnly Help As String =
        "explorer | folders | items [folder] | folder <name> | select <n> [<n>...] | open <n> | buttons | click <id>" & vbLf &
        "deliver <file.eml> | options | send <text> | log | help | quit"

    Private m_engine As Engine, m_module As IModuleAPI, m_mailbox As String

    <STAThread>
    Sub Main(args As String())
        If args.Length <> 1 Then
            Console.WriteLine("usage: EngineHost.exe <mailbox folder>")
            Environment.Exit(2)
        End If
        m_mailbox = Path.GetFullPath(args(0))
        Environment.SetEnvironmentVariable("OUTLOOK_MAILBOX", m_mailbox)
        ' CreateObject finds a ProgId only in loaded assemblies: both are loaded here.
        Dim loaded = {GetType(IMS.CIMS).Assembly, GetType(IMSProp.UC1).Assembly}

        m_engine = New Engine
        m_module = CreateObject("CIMS_NET.CIMS")
        Dim engineObject As Object = m_engine
        m_module.YSStartup(engineObject)
        Console.WriteLine("Key: " & m_module.Key)
        Console.WriteLine("FriendlyName: " & m_module.FriendlyName)
        Console.WriteLine("RegistryName: " & m_module.RegistryName)
        Console.WriteLine("User: " & m_module.User)
        Console.WriteLine("Version: " & m_module.Version)
        Console.WriteLine("mailbox: " & m_mailbox)

        Do
            If Not Console.IsInputRedirected Then Console.Write("> ")
            Dim line = Console.ReadLine()
            If line Is Nothing Then Exit Do
            line = line.Trim()
            If Console.IsInputRedirected And line <> "" Then Console.WriteLine("> " & line)
            If line = "quit" Then Exit Do
            Try
                Run(line)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
            End Try
            Application.DoEvents()
        Loop
        m_module.YSShutdown()
    End Sub

    Private ReadOnly Property Explorer As Outlook.Explorer
        Get
            Return m_engine.App.ActiveExplorer()
        End Get
    End Property

    Private Sub Run(line As String)
        Dim i = line.IndexOf(" "c)
        Dim cmd = If(i < 0, line, line.Substring(0, i)), arg = If(i < 0, "", line.Substring(i + 1).Trim())
        Select Case cmd
            Case ""
            Case "help"
                Console.WriteLine(Help)
            Case "explorer"
                Console.WriteLine("result " & m_module.YSExplorerOpen(Explorer))
            Case "folders"
                ListFolders(m_engine.App.GetNamespace("MAPI").Folders, "")
            Case "items"
                Dim folder = If(arg = "", Explorer.CurrentFolder, FindFolder(arg))
                Console.WriteLine(folder.FolderPath)
                Dim n = 1
                For Each item As Outlook.MailItem In folder.Items
                    Console.WriteLine(n & ". " & item.Subject & " | unread " & item.UnRead & " | categories " & item.Categories)
                    n += 1
                Next
            Case "folder"
                Explorer.CurrentFolder = FindFolder(arg)
                Console.WriteLine(Explorer.CurrentFolder.FolderPath)
            Case "select"
                Dim items = Explorer.CurrentFolder.Items
                Explorer.ClearSelection()
                For Each n In arg.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Explorer.AddToSelection(items(CInt(n)))
                Next
                Console.WriteLine(Explorer.Selection.Count & " selected")
            Case "open"
                Dim item As Outlook.MailItem = Explorer.CurrentFolder.Items(CInt(arg))
                item.Display()
                Console.WriteLine("result " & m_module.YSInspectorOpen(m_engine.App.ActiveInspector()))
            Case "buttons"
                For Each b In m_engine.Buttons
                    Console.WriteLine(b.Id & ": " & b.Caption & " (" & b.Kind & ")")
                Next
            Case "click"
                Dim cancel As Boolean
                Console.WriteLine("result " & m_module.YSButtonAction(CInt(arg), cancel))
            Case "deliver"
                Deliver(arg)
            Case "options"
                ShowOptions()
            Case "send"
                Console.WriteLine("answer " & m_module.YSSendMessage(arg))
            Case "log"
                If File.Exists(Engine.LogFile) Then
                    For Each l In File.ReadAllLines(Engine.LogFile).Reverse().Take(20).Reverse()
                        Console.WriteLine(l)
                    Next
                End If
            Case Else
                Console.WriteLine("unknown command: " & cmd & vbLf & Help)
        End Select
    End Sub

    Private Sub ListFolders(folders As Outlook.Folders, indent As String)
        For Each f As Outlook.Folder In folders
            Console.WriteLine(indent & f.Name & "  (" & f.EntryID & ")")
            ListFolders(f.Folders, indent & "  ")
        Next
    End Sub

    ' A folder by its path under the mailbox ("Inbox/Sub") or by its name.
    Private Function FindFolder(name As String) As Outlook.Folder
        Dim ns = m_engine.App.GetNamespace("MAPI")
        If Directory.Exists(Path.Combine(m_mailbox, name)) Then Return ns.GetFolderFromID(name.Replace("\", "/").Trim("/"c))
        Dim found = FindByName(ns.Folders, name)
        If found Is Nothing Then Throw New ArgumentException("no folder " & name)
        Return found
    End Function

    Private Function FindByName(folders As Outlook.Folders, name As String) As Outlook.Folder
        For Each f As Outlook.Folder In folders
            If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
            Dim found = FindByName(f.Folders, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' A new mail arrives in the Inbox: its file is copied in and each inbox subscription gets the item event.
    Private Sub Deliver(file As String)
        Dim ns = m_engine.App.GetNamespace("MAPI")
        Dim inbox = ns.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
        Dim name = Path.GetFileName(file), n = 2
        While IO.File.Exists(Path.Combine(m_mailbox, "Inbox", name))
            name = Path.GetFileNameWithoutExtension(file) & " (" & n & ")" & Path.GetExtension(file) : n += 1
        End While
        IO.File.Copy(file, Path.Combine(m_mailbox, "Inbox", name))
        Dim item As Object = ns.GetItemFromID("Inbox/" & name)
        Console.WriteLine("delivered Inbox/" & name)
        For Each s In m_engine.Subscriptions.Where(Function(x) x.Selector = EventSelectorType.FolderInboxEvent).ToList()
            Dim cancel As Boolean
            Console.WriteLine("result " & s.Module.YSItemEvent(EventSelectorType.FolderInboxEvent, item, cancel, inbox.EntryID, inbox.StoreID))
        Next
    End Sub

    ' The options page in a window with OK and Cancel; OK applies a changed page.
    Private Sub ShowOptions()
        Dim page As Object = CreateObject("UC1_NET.UC1")
        Dim host As Object = New Host(m_engine)
        page.SetHost(host)
        Using form As New Form With {.Text = "IMS options", .StartPosition = FormStartPosition.CenterScreen}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            form.ClientSize = New Drawing.Size(page.Width, page.Height + ok.Height * 2)
            page.Dock = DockStyle.Fill
            form.Controls.AddRange(New Control() {page, ok, cancel})
            form.CancelButton = cancel
            If form.ShowDialog() <> DialogResult.OK Then
                Console.WriteLine("cancelled")
            ElseIf page.Dirty Then
                page.Apply()
                Console.WriteLine("applied")
            Else
                Console.WriteLine("unchanged")
            End If
        End Using
    End Sub
End Module
