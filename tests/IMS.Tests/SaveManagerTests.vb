Imports IMS.IMSShared

Public Class SaveManagerTests

    <Fact>
    Public Sub SavesEmailAndAttachmentsAsTiffWithIndex()
        Dim mailbox = NewMailbox()
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("Quarterly report", "Hello Bob, the figures are attached.", "notes.txt", Bytes("Some notes"), "summary.pdf", PdfBytes("Summary page one", "Summary page two")))
        Dim result As String
        Using answerer As New DialogAnswerer()
            result = New CSaveManager().SaveEmailAsPDF(mail)
            Assert.Empty(answerer.Seen)
        End Using
        Assert.EndsWith(".tif", result)
        Assert.True(File.Exists(result))
        Dim saved = SavedFiles()
        Assert.Equal(4, saved.Length)
        Assert.DoesNotContain(saved, Function(n) n.EndsWith(".pdf"))
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        Assert.Contains("<Subject>Quarterly report</Subject>", xml)
        Assert.Contains("<Attachment1>notes.txt</Attachment1>", xml)
        Assert.Contains("<Attachment2>summary.pdf</Attachment2>", xml)
        Assert.Equal(2, TiffPages(saved.Where(Function(n) n.Contains("-summary")).Select(Function(n) Path.Combine(SaveFolder(), n)).Single()).Count)
    End Sub
End Class
