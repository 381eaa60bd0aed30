' Stands in for Redemption (namespace Redemption): RDO objects over the same on-disk mailbox files as
' the Outlook stand-in, read with MsgReader (see stubs/Outlook/Mailbox.vb).
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Outlook

Namespace Redemption

    Public Enum TxStoreKind
        skUnknown = 0
        skPstAnsi = 1
        skPstUnicode = 2
        skPrimaryExchangeMailbox = 3
        skDelegateExchangeMailbox = 4
        skPublicFolders = 5
    End Enum

    <ProgId("SSOutlook.SSRDOSession")>
    Public Class RDOSession
        Public Property MAPIOBJECT As Object

        ' The mail's RDOMail; with Secure an RDOEncryptedMessage.
        Public Function GetRDOObjectFromOutlookObject(OutlookObject As Object, Optional Secure As Boolean = False) As Object
            Dim mail = CType(OutlookObject, MailItem).Mail
            Return If(Secure, New RDOEncryptedMessage(mail), New RDOMail(mail))
        End Function

        ''' <summary>
        ''' CreateNew is ignored here and Path is always loaded, whereas Redemption creates a new
        ''' MSG file at Path when CreateNew is True.
        ''' </summary>
        Public Function GetMessageFromMsgFile(Path As String, Optional CreateNew As Boolean = False) As RDOMail
            Return New RDOMail(MailFile.Load(Path))
        End Function

        ' The mailbox owner: OUTLOOK_USER, else the login name.
        Public ReadOnly Property CurrentUser As RDOAddressEntry
            Get
                Dim owner = Environment.GetEnvironmentVariable("OUTLOOK_USER")
                Return New RDOAddressEntry(If(String.IsNullOrEmpty(owner), Environment.UserName, owner), "")
            End Get
        End Property

        Public ReadOnly Property CurrentWindowsUser As RDOAddressEntry
            Get
                Return CurrentUser
            End Get
        End Property
    End Class

    Public Class RDOMail
        Friend ReadOnly Mail As MailFile

        Friend Sub New(mail As MailFile)
            Me.Mail = mail
        End Sub

        Public ReadOnly Property [To] As String
            Get
                Return Mail.To
            End Get
        End Property

        Public ReadOnly Property CC As String
            Get
                Return Mail.CC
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

        Public ReadOnly Property MessageClass As String
            Get
                Return Mail.MessageClass
            End Get
        End Property

        Public ReadOnly Property ReceivedTime As Date
            Get
                Return Mail.ReceivedOn
            End Get
        End Property

        Public ReadOnly Property Sender As RDOAddressEntry
            Get
                If Mail.SenderName = "" And Mail.SenderAddress = "" Then Return Nothing
                Return New RDOAddressEntry(Mail.SenderName, Mail.SenderAddress)
            End Get
        End Property

        Public ReadOnly Property SenderEmailAddress As String
            Get
                Return Mail.SenderAddress
            End Get
        End Property

        Public ReadOnly Property Attachments As RDOAttachments
            Get
                Dim a As New RDOAttachments
                For Each p In Mail.Parts
                    a.m_items.Add(New RDOAttachment(p, Mail.IsHidden(p)))
                Next
                Return a
            End Get
        End Property

        ' The disk mailbox is a plain local store.
        Public ReadOnly Property Store As RDOStore
            Get
                ' Every mail reports a Unicode PST store in this stub; Redemption reports the kind
                ' of the store that actually holds the mail.
                Return New RDOStore(TxStoreKind.skPstUnicode)
            End Get
        End Property

        Public ReadOnly Property Fields(PropTag As Object) As Object
            Get
                Return Mail.GetProperty(CStr(PropTag))
            End Get
        End Property

        ' Writes HTML (for olHTML and olMHTML): Outlook's From/Sent/To/Cc/Subject block, then the body.
        Public Sub SaveAs(Path As String, Optional Type As Object = Nothing)
            Dim enc = Function(s As String) Net.WebUtility.HtmlEncode(s)
            Dim from = If(Mail.SenderAddress <> "" And Mail.SenderAddress <> Mail.SenderName, Mail.SenderName & " <" & Mail.SenderAddress & ">", Mail.SenderName)
            Dim head = "<p>From: " & enc(from) & "</p>" & vbCrLf &
                "<p>Sent: " & If(Mail.SentOn = NoDate, "", Mail.SentOn.ToString("dddd, MMMM d, yyyy h:mm tt")) & "</p>" & vbCrLf &
                "<p>To: " & enc(Mail.To) & "</p>" & vbCrLf &
                If(Mail.CC <> "", "<p>Cc: " & enc(Mail.CC) & "</p>" & vbCrLf, "") &
                "<p>Subject: " & enc(Mail.Subject) & "</p>" & vbCrLf
            Dim html As String
            Dim bodyTag = Regex.Match(Mail.HtmlBody, "<body[^>]*>", RegexOptions.IgnoreCase)
            If bodyTag.Success Then
                html = Mail.HtmlBody.Insert(bodyTag.Index + bodyTag.Length, vbCrLf & head)
            Else
                Dim body = If(Mail.HtmlBody <> "", Mail.HtmlBody, "<p>" & enc(Mail.TextBody).Replace(vbCrLf, vbLf).Replace(vbLf, "<br>" & vbCrLf) & "</p>")
                html = "<html><head><meta charset=""utf-8""></head><body>" & vbCrLf & head & body & vbCrLf & "</body></html>"
            End If
            ' Type is ignored: olMSG and every other format are written as this HTML, whereas
            ' Redemption writes the format asked for.
            IO.File.WriteAllText(Path, html, Text.Encoding.UTF8)
        End Sub
    End Class

    Public Class RDOEncryptedMessage
        Inherits RDOMail

        Friend Sub New(mail As MailFile)
            MyBase.New(mail)
        End Sub

        ' MsgReader already gives a signed mail's signed content.
        Public Function GetDecryptedMessage() As RDOMail
            Return New RDOMail(Mail)
        End Function
    End Class

    Public Class RDOAttachments
        Inherits Microsoft.Office.Core.OfficeCollection(Of RDOAttachment)
    End Class

    Public Class RDOAttachment
        Private ReadOnly m_part As MailPart

        Friend Sub New(part As MailPart, hidden As Boolean)
            m_part = part
            Me.Hidden = hidden
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return m_part.FileName
            End Get
        End Property

        Public ReadOnly Property Hidden As Boolean

        ' The attachment's own bytes (an attached mail as its original file).
        Public Sub SaveAsFile(Path As String)
            IO.File.WriteAllBytes(Path, m_part.Data)
        End Sub
    End Class

    Public Class RDOStore
        Friend Sub New(kind As TxStoreKind)
            StoreKind = kind
        End Sub

        Public ReadOnly Property StoreKind As TxStoreKind
    End Class

    Public Class RDOExchangeMailboxStore
        Inherits RDOStore

        Friend Sub New(owner As RDOAddressEntry)
            MyBase.New(TxStoreKind.skDelegateExchangeMailbox)
            Me.Owner = owner
        End Sub

        Public ReadOnly Property Owner As RDOAddressEntry
    End Class

    Public Class AddressEntry
        Friend Sub New(name As String, address As String)
            Me.Name = name
            Me.Address = address
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Address As String

        Public ReadOnly Property SMTPAddress As String
            Get
                Return Address
            End Get
        End Property

        Public ReadOnly Property Type As String
            Get
                ' Fixed at "SMTP" in this stub; Redemption gives the entry's real address type,
                ' such as "EX" for Exchange entries.
                Return "SMTP"
            End Get
        End Property
    End Class

    Public Class RDOAddressEntry
        Inherits AddressEntry

        Friend Sub New(name As String, address As String)
            MyBase.New(name, address)
        End Sub
    End Class

    <ProgId("SSOutlook.SSMAPIUtils")>
    Public Class MAPIUtils
        ''' <summary>
        ''' Empty here; in Redemption Cleanup releases the MAPI resources the library holds.
        ''' </summary>
        Public Sub Cleanup()
        End Sub
    End Class

    ' Redemption's safe wrapper of an Outlook MailItem.
    <ProgId("SSOutlook.SSSafeMailItem")>
    Public Class SafeMailItem
        Public Property Item As Object

        Public ReadOnly Property Sender As AddressEntry
            Get
                Dim mail = CType(Item, MailItem).Mail
                If mail.SenderName = "" And mail.SenderAddress = "" Then Return Nothing
                Return New AddressEntry(mail.SenderName, mail.SenderAddress)
            End Get
        End Property

        Public ReadOnly Property [To] As String
            Get
                Return CType(Item, MailItem).Mail.To
            End Get
        End Property
    End Class

End Namespace
