' Stands in for Outlook's object model (Microsoft.Office.Interop.Outlook): the mailbox is a folder on
' disk (see Mailbox.vb) whose subfolders are the Outlook folders and whose .eml/.msg files, read with
' MsgReader, are the mail items.
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderOutbox = 4
        olFolderSentMail = 5
        olFolderInbox = 6
        olFolderDrafts = 16
    End Enum

    Public Enum OlItemType
        olMailItem = 0
        olPostItem = 6
    End Enum

    Public Enum OlObjectClass
        olNamespace = 1
        olFolder = 2
    End Enum

    Public Enum OlBodyFormat
        olFormatPlain = 1
        olFormatHTML = 2
    End Enum

    Public Enum OlSaveAsType
        olHTML = 5
        olMHTML = 10
    End Enum

    Public Class Application
        Private m_session As [NameSpace], m_explorer As Explorer
        Friend m_inspector As Inspector

        ''' <summary>
        ''' The Type argument is ignored in this stub, and every call returns the same session;
        ''' Outlook supports only "MAPI" as a namespace type.
        ''' </summary>
        Public Function GetNamespace(Type As String) As [NameSpace]
            If m_session Is Nothing Then m_session = New [NameSpace](Me)
            Return m_session
        End Function

        Public Function ActiveExplorer() As Explorer
            If m_explorer Is Nothing Then m_explorer = New Explorer(Me)
            Return m_explorer
        End Function

        Public Function ActiveInspector() As Inspector
            Return m_inspector
        End Function

        Public ReadOnly Property Version As String
            Get
                ' This stub always reports this fixed string, whatever is installed, where Outlook
                ' returns the version of the running application.
                Return "16.0.0.0"
            End Get
        End Property
    End Class

    Public Class [NameSpace]
        Friend ReadOnly App As Application, Root As String, StoreName As String

        Friend Sub New(app As Application)
            Me.App = app
            Root = RootPath()
            StoreName = Path.GetFileName(Root)
        End Sub

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olNamespace
            End Get
        End Property

        ' Redemption's RDOSession takes the session itself through this.
        Public ReadOnly Property MAPIOBJECT As Object
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Dim f As New Folders
                f.m_items.Add(New Folder(Me, ""))
                Return f
            End Get
        End Property

        ' The mailbox's categories: categories.txt in its root, else Outlook's defaults.
        Public ReadOnly Property Categories As Categories
            Get
                Dim file = Path.Combine(Root, "categories.txt"), c As New Categories
                Dim names = If(System.IO.File.Exists(file), System.IO.File.ReadAllLines(file).Where(Function(n) n.Trim() <> "").ToArray(),
                    {"Red Category", "Orange Category", "Yellow Category", "Green Category", "Blue Category", "Purple Category"})
                For Each n In names
                    c.m_items.Add(New Category With {.Name = n.Trim()})
                Next
                Return c
            End Get
        End Property

        Public Function GetDefaultFolder(FolderType As OlDefaultFolders) As Folder
            Dim names As New Dictionary(Of OlDefaultFolders, String) From {
                {OlDefaultFolders.olFolderInbox, "Inbox"}, {OlDefaultFolders.olFolderOutbox, "Outbox"},
                {OlDefaultFolders.olFolderDrafts, "Drafts"}, {OlDefaultFolders.olFolderSentMail, "Sent Items"},
                {OlDefaultFolders.olFolderDeletedItems, "Deleted Items"}}
            ' Only these five default folders exist in this stub, so any other OlDefaultFolders
            ' value throws KeyNotFoundException from the dictionary, where Outlook also returns
            ' folders such as Calendar and Contacts.
            Return New Folder(Me, names(FolderType))
        End Function

        ' A folder's EntryID is its path under the mailbox root, e.g. "Inbox/Sub".
        Public Function GetFolderFromID(EntryIDFolder As String, Optional EntryIDStore As Object = Nothing) As Folder
            ' EntryIDStore is ignored in this stub, so only the mailbox's own root is searched,
            ' whereas Outlook uses it to pick the store.
            If Not Directory.Exists(Path.Combine(Root, EntryIDFolder)) Then Throw New System.Runtime.InteropServices.COMException("The folder was not found: " & EntryIDFolder)
            Return New Folder(Me, EntryIDFolder)
        End Function

        ' An item's EntryID is its file's path under the mailbox root, e.g. "Inbox/a.eml".
        Public Function GetItemFromID(EntryIDItem As String, Optional EntryIDStore As Object = Nothing) As Object
            If Not System.IO.File.Exists(Path.Combine(Root, EntryIDItem)) Then Throw New System.Runtime.InteropServices.COMException("The item was not found: " & EntryIDItem)
            Return New MailItem(Me, Path.Combine(Root, EntryIDItem))
        End Function

        ' A small dialog with the folder tree; Nothing when cancelled.
        Public Function PickFolder() As Folder
            Using form As New Form With {.Text = "Select Folder", .Width = 320, .Height = 400, .StartPosition = FormStartPosition.CenterScreen}
                Dim tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
                form.Controls.AddRange(New Control() {tree, ok, cancel})
                form.AcceptButton = ok
                form.CancelButton = cancel
                Dim picked As Folder = Nothing
                AddHandler tree.AfterSelect, Sub(s, e) picked = e.Node.Tag
                AddNodes(tree.Nodes, Folders)
                tree.ExpandAll()
                If form.ShowDialog() = DialogResult.OK Then Return picked
            End Using
            Return Nothing
        End Function

        Private Sub AddNodes(nodes As TreeNodeCollection, folders As Folders)
            For Each f As Folder In folders
                Dim node = nodes.Add(f.Name)
                node.Tag = f
                AddNodes(node.Nodes, f.Folders)
            Next
        End Sub
    End Class

    Public Class Categories
        Inherits Microsoft.Office.Core.OfficeCollection(Of Category)
    End Class

    Public Class Category
        Public Property Name As String
    End Class

    Public Class Folders
        Inherits Microsoft.Office.Core.OfficeCollection(Of Folder)
    End Class

    ' A folder of the mailbox: a directory under its root.
    Public MustInherit Class MAPIFolder
        Friend ReadOnly Session As [NameSpace], RelPath As String

        Friend Sub New(session As [NameSpace], relPath As String)
            Me.Session = session
            Me.RelPath = relPath.Replace("\", "/").Trim("/"c)
        End Sub

        Friend ReadOnly Property Dir As String
            Get
                Return Path.Combine(Session.Root, RelPath)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(RelPath = "", Session.StoreName, Path.GetFileName(RelPath))
            End Get
        End Property

        Public ReadOnly Property FolderPath As String
            Get
                Return "\\" & Session.StoreName & If(RelPath = "", "", "\" & RelPath.Replace("/", "\"))
            End Get
        End Property

        Public ReadOnly Property EntryID As String
            Get
                Return RelPath
            End Get
        End Property

        Public ReadOnly Property StoreID As String
            Get
                ' Here the store ID is the mailbox root's directory path, where Outlook gives an
                ' opaque identifier of the store.
                Return Session.Root
            End Get
        End Property

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olFolder
            End Get
        End Property

        Public ReadOnly Property DefaultItemType As OlItemType
            Get
                Return OlItemType.olMailItem
            End Get
        End Property

        ' The store's root folder has the NameSpace as its parent.
        Public ReadOnly Property Parent As Object
            Get
                If RelPath = "" Then Return Session
                Return New Folder(Session, Path.GetDirectoryName(RelPath))
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Dim f As New Folders
                For Each d In Directory.GetDirectories(Dir).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase)
                    f.m_items.Add(New Folder(Session, If(RelPath = "", "", RelPath & "/") & Path.GetFileName(d)))
                Next
                Return f
            End Get
        End Property

        ' The folder's .eml and .msg files, sorted by file name.
        Public ReadOnly Property Items As Items
            Get
                Dim i As New Items
                For Each file In Directory.GetFiles(Dir).Where(AddressOf IsMailFile).OrderBy(Function(x) Path.GetFileName(x), StringComparer.OrdinalIgnoreCase)
                    i.m_items.Add(New MailItem(Session, file))
                Next
                Return i
            End Get
        End Property
    End Class

    Public Class Folder
        Inherits MAPIFolder

        Friend Sub New(session As [NameSpace], relPath As String)
            MyBase.New(session, relPath)
        End Sub
    End Class

    Public Class Items
        Inherits Microsoft.Office.Core.OfficeCollection(Of MailItem)
    End Class

    ' A mail file of the mailbox. UnRead and Categories live in the sidecar "<file>.props" (Save writes it).
    ' After Delete the item is gone: setting Categories or saving it raises an error, as in Outlook.
    Public Class MailItem
        Private ReadOnly m_session As [NameSpace]
        Private m_file As String, m_mail As MailFile, m_props As Dictionary(Of String, String), m_deleted As Boolean

        Friend Sub New(session As [NameSpace], file As String)
            m_session = session
            m_file = file
            m_props = ReadProps(file)
        End Sub

        Friend ReadOnly Property Mail As MailFile
            Get
                If m_mail Is Nothing Then m_mail = MailFile.Load(m_file)
                Return m_mail
            End Get
        End Property

        Public ReadOnly Property EntryID As String
            Get
                Return m_file.Substring(m_session.Root.Length + 1).Replace("\", "/")
            End Get
        End Property

        Private ReadOnly Property FolderID As String
            Get
                Return Path.GetDirectoryName(EntryID).Replace("\", "/")
            End Get
        End Property

        Public ReadOnly Property Subject As String
            Get
                Return Mail.Subject
            End Get
        End Property

        Public ReadOnly Property Body As String
            Get
                Return Mail.Body
            End Get
        End Property

        Public ReadOnly Property BodyFormat As OlBodyFormat
            Get
                Return If(Mail.HtmlBody <> "", OlBodyFormat.olFormatHTML, OlBodyFormat.olFormatPlain)
            End Get
        End Property

        Public ReadOnly Property SenderName As String
            Get
                Return Mail.SenderName
            End Get
        End Property

        Public ReadOnly Property SenderEmailAddress As String
            Get
                Return Mail.SenderAddress
            End Get
        End Property

        ' Mail in Drafts or Outbox, or marked X-Unsent, has not been sent.
        Public ReadOnly Property Sent As Boolean
            Get
                Return Not (Mail.Unsent Or FolderID = "Drafts" Or FolderID = "Outbox")
            End Get
        End Property

        Public ReadOnly Property ReceivedTime As Date
            Get
                Return If(Sent, Mail.ReceivedOn, NoDate)
            End Get
        End Property

        Public ReadOnly Property SentOn As Date
            Get
                Return If(Sent, Mail.SentOn, NoDate)
            End Get
        End Property

        Public ReadOnly Property MessageClass As String
            Get
                Return Mail.MessageClass
            End Get
        End Property

        Public Property UnRead As Boolean
            Get
                Return Not m_props.ContainsKey("UnRead") OrElse CBool(m_props("UnRead"))
            End Get
            Set(value As Boolean)
                m_props("UnRead") = value.ToString()
            End Set
        End Property

        Public Property Categories As String
            Get
                Return If(m_props.ContainsKey("Categories"), m_props("Categories"), "")
            End Get
            Set(value As String)
                Gone()
                m_props("Categories") = value
            End Set
        End Property

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return New PropertyAccessor With {.Mail = Mail}
            End Get
        End Property

        Public ReadOnly Property Attachments As Attachments
            Get
                Dim a As New Attachments
                For Each p In Mail.Parts
                    a.m_items.Add(New Attachment With {.FileName = p.FileName})
                Next
                Return a
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return New Folder(m_session, FolderID)
            End Get
        End Property

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return m_session
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return m_session.App
            End Get
        End Property

        Public Sub Save()
            Gone()
            WriteProps(m_file, m_props)
        End Sub

        Private Sub Gone()
            If m_deleted Then Throw New System.Runtime.InteropServices.COMException("The item was deleted: " & EntryID)
        End Sub

        Public Function Move(DestFldr As MAPIFolder) As Object
            m_file = MoveMail(m_file, DestFldr.Dir)
            Return Me
        End Function

        ' To Deleted Items; deleting from Deleted Items removes the file.
        Public Sub Delete()
            If FolderID = "Deleted Items" Then
                System.IO.File.Delete(m_file)
                System.IO.File.Delete(m_file & ".props")
            Else
                Move(m_session.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems))
            End If
            m_deleted = True
        End Sub

        ' Opens an inspector on the item, which becomes the application's active inspector.
        Public Sub Display(Optional Modal As Object = Nothing)
            ' Nothing is shown in this stub and Modal is ignored; Outlook opens the item in its
            ' own window.
            m_session.App.m_inspector = New Inspector With {.CurrentItem = Me}
        End Sub
    End Class

    Public Class PropertyAccessor
        Friend Mail As MailFile

        Public Function GetProperty(SchemaName As String) As Object
            Return Mail.GetProperty(SchemaName)
        End Function
    End Class

    Public Class Attachments
        Inherits Microsoft.Office.Core.OfficeCollection(Of Attachment)
    End Class

    Public Class Attachment
        Public Property FileName As String
    End Class

    Public Class Explorer
        Private ReadOnly m_app As Application, m_selection As New Selection
        Private m_folder As MAPIFolder

        Friend Sub New(app As Application)
            m_app = app
        End Sub

        Public Property CurrentFolder As MAPIFolder
            Get
                If m_folder Is Nothing Then m_folder = m_app.GetNamespace("MAPI").GetDefaultFolder(OlDefaultFolders.olFolderInbox)
                Return m_folder
            End Get
            Set(value As MAPIFolder)
                m_folder = value
            End Set
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return m_selection
            End Get
        End Property

        Public Sub AddToSelection(Item As Object)
            m_selection.m_items.Add(Item)
        End Sub

        Public Sub ClearSelection()
            m_selection.m_items.Clear()
        End Sub
    End Class

    Public Class Selection
        Inherits Microsoft.Office.Core.OfficeCollection(Of Object)
    End Class

    Public Class Inspector
        Public Property CurrentItem As Object
    End Class

End Namespace
