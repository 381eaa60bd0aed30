' Stands in for Outlook's object model: the on-disk mailbox (a folder whose subfolders hold .eml/.msg
' files) and the reading of one mail file with MsgReader, shared by the Outlook and Redemption stand-ins.
Imports System.Text.RegularExpressions
Imports MsgStorage = MsgReader.Outlook.Storage

Namespace Microsoft.Office.Interop.Outlook

    ' The mailbox folder: OUTLOOK_MAILBOX, else $HOME/Mailbox; per-item state in "<file>.props".
    Friend Module Mailbox
        Friend ReadOnly NoDate As Date = #1/1/4501#
        Friend ReadOnly DefaultFolderNames As String() = {"Inbox", "Outbox", "Drafts", "Sent Items", "Deleted Items"}

        Friend Function RootPath() As String
            Dim root = Environment.GetEnvironmentVariable("OUTLOOK_MAILBOX")
            If String.IsNullOrEmpty(root) Then root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Mailbox")
            root = Path.GetFullPath(root).TrimEnd(Path.DirectorySeparatorChar)
            For Each name In DefaultFolderNames
                Directory.CreateDirectory(Path.Combine(root, name))
            Next
            Return root
        End Function

        Friend Function IsMailFile(file As String) As Boolean
            Dim ext = Path.GetExtension(file).ToLowerInvariant()
            Return ext = ".eml" Or ext = ".msg"
        End Function

        Friend Function ReadProps(file As String) As Dictionary(Of String, String)
            Dim props As New Dictionary(Of String, String)
            If System.IO.File.Exists(file & ".props") Then
                For Each line In System.IO.File.ReadAllLines(file & ".props")
                    Dim i = line.IndexOf("="c)
                    If i > 0 Then props(line.Substring(0, i)) = line.Substring(i + 1)
                Next
            End If
            Return props
        End Function

        Friend Sub WriteProps(file As String, props As Dictionary(Of String, String))
            System.IO.File.WriteAllLines(file & ".props", props.Select(Function(p) p.Key & "=" & p.Value).ToArray())
        End Sub

        ' Moves a mail file and its sidecar into a folder, keeping names unique; returns the new path.
        Friend Function MoveMail(file As String, destDir As String) As String
            Dim name = Path.GetFileNameWithoutExtension(file), ext = Path.GetExtension(file)
            Dim dest = Path.Combine(destDir, name & ext), n = 2
            While System.IO.File.Exists(dest)
                dest = Path.Combine(destDir, name & " (" & n & ")" & ext) : n += 1
            End While
            System.IO.File.Move(file, dest)
            If System.IO.File.Exists(file & ".props") Then System.IO.File.Move(file & ".props", dest & ".props")
            Return dest
        End Function
    End Module

    ' One attachment of a mail: its name, its own bytes and its Content-ID.
    Friend Class MailPart
        Public FileName As String, Data As Byte(), ContentId As String
    End Class

    ' One .eml or .msg file read with MsgReader (told apart by content, so a .msg-named mail works).
    Friend Class MailFile
        Public Subject As String = "", SenderName As String = "", SenderAddress As String = ""
        Public [To] As String = "", CC As String = "", TextBody As String = "", HtmlBody As String = ""
        Public SentOn As Date = NoDate, ReceivedOn As Date = NoDate, Unsent As Boolean
        ' Security flags (PR_SECURITY_FLAGS): 1 encrypted, 2 signed.
        Public Flags As Integer
        Public Parts As New List(Of MailPart)

        Public Shared Function Load(file As String) As MailFile
            Dim data = System.IO.File.ReadAllBytes(file)
            If data.Length > 4 AndAlso data(0) = &HD0 AndAlso data(1) = &HCF AndAlso data(2) = &H11 AndAlso data(3) = &HE0 Then
                Using msg As New MsgStorage.Message(New MemoryStream(data), FileAccess.Read, False)
                    Return FromMsg(msg)
                End Using
            End If
            Return FromEml(New Global.MsgReader.Mime.Message(data, True, False, True))
        End Function

        Private Shared Function FromEml(m As Global.MsgReader.Mime.Message) As MailFile
            Dim h = m.Headers, r As New MailFile
            r.Subject = If(h.Subject, "")
            If h.From IsNot Nothing Then
                r.SenderAddress = If(h.From.Address, "")
                r.SenderName = If(String.IsNullOrEmpty(h.From.DisplayName), r.SenderAddress, h.From.DisplayName)
            End If
            r.To = String.Join("; ", h.To.Select(Function(a) If(String.IsNullOrEmpty(a.DisplayName), a.Address, a.DisplayName)))
            r.CC = String.Join("; ", h.Cc.Select(Function(a) If(String.IsNullOrEmpty(a.DisplayName), a.Address, a.DisplayName)))
            r.Unsent = h.UnknownHeaders("X-Unsent") = "1"
            If h.DateSent.Year > 1 And Not r.Unsent Then r.SentOn = h.DateSent.LocalDateTime
            r.ReceivedOn = r.SentOn
            If h.Received.Count > 0 AndAlso h.Received(0).Date.HasValue And Not r.Unsent Then r.ReceivedOn = h.Received(0).Date.Value.LocalDateTime
            If m.TextBody IsNot Nothing Then r.TextBody = m.TextBody.GetBodyAsText()
            If m.HtmlBody IsNot Nothing Then r.HtmlBody = m.HtmlBody.GetBodyAsText()
            Select Case h.ContentType.MediaType.ToLowerInvariant()
                Case "multipart/signed" : r.Flags = 2
                Case "application/pkcs7-mime", "application/x-pkcs7-mime" : r.Flags = 1
            End Select
            For Each p In m.Attachments
                r.Parts.Add(New MailPart With {.FileName = p.FileName, .Data = p.Body, .ContentId = If(p.ContentId, "")})
            Next
            Return r
        End Function

        Private Shared Function FromMsg(m As MsgStorage.Message) As MailFile
            Dim r As New MailFile
            r.Subject = If(m.Subject, "")
            If m.Sender IsNot Nothing Then
                r.SenderAddress = If(m.Sender.Email, "")
                r.SenderName = If(String.IsNullOrEmpty(m.Sender.DisplayName), r.SenderAddress, m.Sender.DisplayName)
            End If
            r.To = String.Join("; ", m.Recipients.Where(Function(a) a.Type.Equals(Global.MsgReader.Outlook.RecipientType.To)).Select(Function(a) If(a.DisplayName, a.Email)))
            r.CC = String.Join("; ", m.Recipients.Where(Function(a) a.Type.Equals(Global.MsgReader.Outlook.RecipientType.Cc)).Select(Function(a) If(a.DisplayName, a.Email)))
            If m.SentOn.HasValue Then r.SentOn = m.SentOn.Value.LocalDateTime
            r.ReceivedOn = If(m.ReceivedOn.HasValue, m.ReceivedOn.Value.LocalDateTime, r.SentOn)
            r.TextBody = If(m.BodyText, "")
            r.HtmlBody = If(m.BodyHtml, "")
            Dim kind = m.Type.ToString()
            If kind.StartsWith("EmailClearSigned") Then r.Flags = 2
            If kind.StartsWith("EmailEncrypted") Then r.Flags = 1
            For Each a In m.Attachments
                If TypeOf a Is MsgStorage.Message Then
                    Dim s As New MemoryStream
                    a.Save(s)
                    r.Parts.Add(New MailPart With {.FileName = a.FileName, .Data = s.ToArray(), .ContentId = ""})
                Else
                    r.Parts.Add(New MailPart With {.FileName = a.FileName, .Data = a.Data, .ContentId = If(a.ContentId, "")})
                End If
            Next
            Return r
        End Function

        Public ReadOnly Property MessageClass As String
            Get
                Return If(Flags = 2, "IPM.Note.SMIME.MultipartSigned", If(Flags = 1, "IPM.Note.SMIME", "IPM.Note"))
            End Get
        End Property

        ' The text body, or the HTML body's text when there is none.
        Public ReadOnly Property Body As String
            Get
                If TextBody <> "" Or HtmlBody = "" Then Return TextBody
                Dim text = Regex.Replace(HtmlBody, "<(head|style|script)[\s\S]*?</\1>", "", RegexOptions.IgnoreCase)
                text = Regex.Replace(text, "<br\s*/?>|</p>|</div>", vbCrLf, RegexOptions.IgnoreCase)
                Return Net.WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]+>", "")).Trim()
            End Get
        End Property

        Public Function GetProperty(name As String) As Object
            If name.EndsWith("0x6E010003", StringComparison.OrdinalIgnoreCase) Then Return Flags
            ' Every other property gives Nothing here, whereas Outlook's
            ' PropertyAccessor.GetProperty raises an error for a property it can't find.
            Return Nothing
        End Function

        ' Inline parts referenced from the HTML body are hidden attachments.
        Public Function IsHidden(part As MailPart) As Boolean
            Return part.ContentId <> "" AndAlso HtmlBody.Contains("cid:" & part.ContentId)
        End Function
    End Class

End Namespace
