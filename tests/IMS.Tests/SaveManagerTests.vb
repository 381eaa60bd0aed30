Imports System.Drawing.Imaging
Imports IMS.IMSShared
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class SaveManagerTests
    ''' <summary>
    ''' A fixed UTC instant converted to local time. The expected file names and the XML Date value
    ''' are built from it, so the assertions hold in any machine time zone.
    ''' </summary>
    Private Shared ReadOnly Received As Date = New DateTimeOffset(2024, 1, 3, 13, 30, 0, TimeSpan.Zero).LocalDateTime

    <Fact>
    Public Sub SavesEmailAndAttachmentsAsTiffWithIndex()
        ' One mail carrying a plain text attachment and a two-page PDF, so both the single-page
        ' and the multi-page conversion paths are covered.
        Dim mail = AddMail(NewMailbox(), "Inbox", "a.eml", Eml("R&D report", "Hello Bob, the figures are attached.", "notes.txt", Bytes("Some notes"), "summary.pdf", PdfBytes("Summary page one", "Summary page two")))
        Dim result = Save(mail)
        ' The default name is the subject, " - ", then the received time. The format uses "HH-mm"
        ' rather than "HH:mm", so a received time of 13:30 appears as "13-30" and the name stays
        ' valid on disk.
        Dim name = "R&D report - " & Received.ToString("yyyy-MM-dd HH-mm")
        Assert.Equal(Path.Combine(SaveFolder(), name & ".tif"), result)
        ' Each attachment gets its own tif, named as the base name, a hyphen, and the attachment's
        ' name without its extension. For example, notes.txt becomes "<base>-notes.tif".
        AssertSaved(name & ".tif", name & ".xml", name & "-notes.tif", name & "-summary.tif")
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        ' Values in the index are XML-escaped, so "&" in the subject and in the MessageBody file
        ' name appears as "&amp;". Attachments are numbered from 1 in the order they appear in the
        ' mail.
        For Each part In {"<To>Bob</To>", "<From>ann@example.com</From>", "<CC>Carl</CC>", "<Subject>R&amp;D report</Subject>", "<Date>" & CStr(Received) & "</Date>",
                          "<MessageBody>" & name.Replace("&", "&amp;") & ".tif</MessageBody>", "<Attachment1>notes.txt</Attachment1>", "<Attachment2>summary.pdf</Attachment2>"}
            Assert.Contains(part, xml)
        Next
        ' The short email body renders to a single page, while the PDF keeps its two pages.
        Assert.Equal(1, TiffPages(result).Count)
        Assert.Equal(2, TiffPages(Path.Combine(SaveFolder(), name & "-summary.tif")).Count)
    End Sub

    <Fact>
    Public Sub SaveAllAsOneMergesEmailThenAttachmentPages()
        Dim mailbox = NewMailbox()
        ' Turns on merging everything into one document and turns off the separate email and
        ' attachment files. PaperSize 7 gives the A4 email page whose width is checked below.
        SetPref("SaveAllAsOneWanted", 1) : SetPref("SaveEmailWanted", 0) : SetPref("SaveAttachmentsWanted", 0) : SetPref("PaperSize", 7)
        ' A random name with an unknown extension, so each run's copy in the temp folder is unique
        ' and can be deleted at the end.
        Dim odd = "odd-" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xyz"
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("All in one", "Body", "summary.pdf", PdfBytes("One", "Two"), odd, Bytes("raw data"), "pic.png", ImageBytes(ImageFormat.Png)))
        Dim result = Save(mail)
        ' The returned path ends in ".pdf", yet AssertSaved shows that only a .tif and an .xml of
        ' that base name exist in the save folder.
        Assert.EndsWith(".pdf", result)
        Dim name = Path.GetFileNameWithoutExtension(result)
        AssertSaved(name & ".tif", name & ".xml")
        ' A4 email page, the PDF's two letter pages, the image's small page.
        Dim widths = TiffPages(Path.ChangeExtension(result, ".tif")).Select(Function(p) p.Width).ToList()
        ' The first width is the A4 email page and the next two are the PDF's letter pages. The
        ' unknown .xyz attachment adds no page, so the fourth page comes from the image.
        Assert.Equal({248, 255, 255}, widths.Take(3))
        Assert.Equal(4, widths.Count)
        Assert.InRange(widths(3), 1, 30)
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        Assert.Contains("<Attachment1>summary.pdf</Attachment1>", xml)
        Assert.Contains("<Attachment2>pic.png</Attachment2>", xml)
        ' The unconvertible attachment is left out of the index entirely. Numbering continues
        ' without it, so pic.png is Attachment2 rather than Attachment3.
        Assert.DoesNotContain(odd, xml)
        ' The copy made under the attachment's own name for attaching is left in the temp folder.
        File.Delete(Path.Combine(Path.GetTempPath(), odd))
    End Sub

    <Fact>
    Public Sub ConvertsEachAttachmentTypeToItsOwnTiff()
        Dim mailbox = NewMailbox()
        ' Flat triples of file name, file content and expected page count. For example, the deck
        ' with two slides must give two pages, and the 27-column sheet must still fit on one.
        Dim cases As Object() = {"report.pdf", PdfBytes("P1", "P2"), 2, "letter.docx", DocxBytes("Docx text"), 1, "page.html", Bytes("<html><body><p>Html text</p></body></html>"), 1,
            "rich.rtf", Bytes("{\rtf1\ansi Rtf text\par}"), 1, "plain.txt", Bytes("Plain text"), 1, "table.csv", Bytes("a,b" & vbCrLf & "1,2"), 1,
            "book.xlsx", XlsxBytes("Cell text"), 1, "deck.pptx", PptxBytes("Slide one", "Slide two"), 2, "pic.png", ImageBytes(ImageFormat.Png), 1,
            "photo.jpg", ImageBytes(ImageFormat.Jpeg), 1, "anim.gif", ImageBytes(ImageFormat.Gif), 1, "bitmap.bmp", ImageBytes(ImageFormat.Bmp), 1,
            "scan.tif", ImageBytes(ImageFormat.Tiff), 1, "flyer.pub", Bytes("Publisher flyer text"), 1, "wide.xlsx", WideXlsxBytes(27), 1}
        Dim attachments As New List(Of Object)
        ' Stepping by 3 copies only the name and content of each triple into Eml's attachment
        ' arguments.
        For i = 0 To cases.Length - 1 Step 3
            attachments.Add(cases(i)) : attachments.Add(cases(i + 1))
        Next
        Dim result = Save(AddMail(mailbox, "Inbox", "a.eml", Eml("Types", "Body", attachments.ToArray())))
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        For i = 0 To cases.Length - 1 Step 3
            Dim name As String = cases(i)
            ' i \ 3 + 1 turns the triple index into the 1-based attachment number; for example,
            ' the index of "plain.txt" (12) gives Attachment5. The match stops at "</Attachment",
            ' so the closing tag's number is not checked.
            Assert.Contains("<Attachment" & (i \ 3 + 1) & ">" & name & "</Attachment", xml)
            ' The attachment's tif path is derived from the email's path by inserting "-" and the
            ' attachment's base name before ".tif".
            Dim pages = TiffPages(result.Replace(".tif", "-" & Path.GetFileNameWithoutExtension(name) & ".tif"))
            Assert.True(cases(i + 2) = pages.Count, name & ": " & pages.Count & " pages")
            ' The range 0 to 1 spans the whole page as fractions of its height. Every converted
            ' first page must carry some ink, not just exist.
            Assert.True(Ink(pages(0), 0, 1) > 0, name & ": blank")
        Next
        ' The email's tif and xml plus one tif per attachment: 2 + 15 = 17 files, so no extra or
        ' leftover files are allowed.
        Assert.Equal(2 + cases.Length \ 3, SavedFiles().Length)
    End Sub

    <Fact>
    Public Sub ZipAttachmentConvertsEachEntryAndReportsProgress()
        Dim mailbox = NewMailbox()
        ' The zip holds a nested zip (itself holding an RTF), a .msg whose own attachment is
        ' deep.txt, a text file and a PNG.
        Dim zip = ZipBytes("nested.zip", ZipBytes("c.rtf", Bytes("{\rtf1 Nested\par}")), "inner.msg", MsgBytes(), "a.txt", Bytes("Zipped text"), "b.png", ImageBytes(ImageFormat.Png))
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("Zip", "Body", "bundle.zip", zip))
        Dim seen As New List(Of String), manager As New CSaveManager()
        AddHandler manager.Progress, Sub(text) seen.Add(text)
        ' The manager with the Progress handler is passed in so its messages are collected in
        ' seen.
        Dim result = Save(mail, manager)
        ' Each name stands at the place of its own file: a nested zip's entries, a message before its attachment.
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        ' Expected index order: the nested zip's entry first, then inner.msg immediately followed
        ' by its attachment deep.txt, then a.txt and b.png. The zip files themselves are never
        ' listed.
        Dim names = {"c.rtf", "inner.msg", "deep.txt", "a.txt", "b.png"}
        For i = 0 To names.Length - 1
            Assert.Contains("<Attachment" & (i + 1) & ">" & names(i) & "</Attachment", xml)
        Next
        ' deep.txt has 60 lines and needs two pages; every other entry renders on one.
        Assert.Equal({1, 1, 2, 1, 1}, names.Select(Function(n) TiffPages(result.Replace(".tif", "-" & Path.GetFileNameWithoutExtension(n) & ".tif")).Count))
        Assert.DoesNotContain("zip<", xml)
        Assert.Equal({"Email: Zip", "Attachment: bundle.zip"}, seen.Take(2))
        ' "Zipped Attachment: " messages are compared by extension only, so the rest of their text
        ' does not matter. deep.txt, reached through the message, is reported as a plain
        ' "Attachment: " instead.
        Assert.Equal({".zip", ".rtf", ".msg", "Attachment: deep.txt", ".txt", ".png"}, seen.Skip(2).Select(Function(t) If(t.StartsWith("Zipped Attachment: "), Path.GetExtension(t), t)))
    End Sub

    <Fact>
    Public Sub MsgAttachmentConvertsTheMessageAndItsOwnAttachment()
        Dim mailbox = NewMailbox()
        Dim result = Save(AddMail(mailbox, "Inbox", "a.eml", Eml("Forward", "Body", "inner.msg", MsgBytes())))
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        Assert.Contains(">inner.msg</Attachment", xml)
        Assert.Contains(">deep.txt</Attachment", xml)
        ' The message renders on one page, its 60-line attachment on two.
        Assert.Equal({1, 2}, {TiffPages(result.Replace(".tif", "-inner.tif")).Count, TiffPages(result.Replace(".tif", "-deep.tif")).Count})
    End Sub

    <Fact>
    Public Sub FailedAttachmentsAreLeftOutOrCancelTheSave()
        ' A file with the attachment's bare name is placed in the current folder. If cleanup
        ' deleted by name alone instead of by full temp path, this file would vanish.
        Dim odd = "odd-" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".xyz", mine = Path.Combine(Environment.CurrentDirectory, odd)
        File.WriteAllText(mine, "not the attachment")
        ' Name and content pairs that each fail in a different way: an unknown extension, a PDF
        ' header with no PDF body, a .docx that is not a zip, and a zip containing only an
        ' unknown-type entry.
        Dim failing As Object() = {odd, Bytes("raw"), "broken.pdf", Bytes("%PDF-1.4 not a pdf"), "broken.docx", Bytes("not a zip"), "bundle.zip", ZipBytes("odd.xyz", Bytes("raw"))}
        Dim seen As New List(Of String)
        ' The whole save with four failures must finish within 20 seconds, so a failing conversion
        ' cannot stall it.
        Dim watch = Diagnostics.Stopwatch.StartNew()
        ' Passing seen collects the dialogs instead of failing the test when one appears.
        Dim result = Save(AddMail(NewMailbox(), "Inbox", "a.eml", Eml("Failing", "Body", failing.Concat({"notes.txt", Bytes("Notes")}).ToArray())), Nothing, seen)
        Assert.True(watch.Elapsed.TotalSeconds < 20, "took " & watch.Elapsed.TotalSeconds)
        Dim name = Path.GetFileNameWithoutExtension(result)
        AssertSaved(name & ".tif", name & ".xml", name & "-notes.tif")
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        Assert.Contains("<Attachment1>notes.txt</Attachment1>", xml)
        ' Under the settings in effect here, failed attachments are dropped from the index and do
        ' not shift numbering, so the only entry is notes.txt.
        Assert.DoesNotContain("<Attachment2>", xml)
        ' The failures surface as dialogs whose text starts with the name of the routine that
        ' failed.
        Assert.Contains(seen, Function(s) s.StartsWith("IMS.ConvertToTiff: "))
        Assert.Contains(seen, Function(s) s.StartsWith("IMS.SaveDOCAsPDF: "))
        ' Each failing attachment is tried alone next to a good one with IncludeFailedAttachments
        ' 0. The whole save is cancelled: it returns an empty path and leaves no files, not even
        ' the good attachment's.
        For i = 0 To failing.Length - 1 Step 2
            Dim mailbox = NewMailbox()
            SetPref("IncludeFailedAttachments", 0)
            Assert.Equal("", Save(AddMail(mailbox, "Inbox", "a.eml", Eml("Failing", "Body", "notes.txt", Bytes("Notes"), failing(i), failing(i + 1))), Nothing, seen))
            Assert.True(SavedFiles().Length = 0, CStr(failing(i)))
        Next
        ' Cleaning up must not touch a file of the attachment's name in the current folder.
        Assert.True(File.Exists(mine), "deleted " & mine)
        File.Delete(mine)
    End Sub

    <Fact>
    Public Sub SignedMailIsSavedFromItsSignedContent()
        Dim mailbox = NewMailbox()
        Dim plain = Eml("Signed note", "Signed body", "notes.txt", Bytes("Signed notes"))
        ' The plain message is split at its multipart/mixed header. The headers before that point
        ' are kept, the mixed part becomes the first part of a multipart/signed body with boundary
        ' s1, and a p7s signature part follows.
        Dim at = plain.IndexOf("Content-Type: multipart/mixed")
        Dim signed = plain.Substring(0, at) & "Content-Type: multipart/signed; protocol=""application/pkcs7-signature""; micalg=sha-256; boundary=""s1""" & vbCrLf & vbCrLf &
            "--s1" & vbCrLf & plain.Substring(at) & "--s1" & vbCrLf & "Content-Type: application/pkcs7-signature; name=""signature.p7s""" & vbCrLf &
            "Content-Disposition: attachment; filename=""signature.p7s""" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "MIAGCSqGSIb3DQEHAqCAMIACAQE=" & vbCrLf & "--s1--" & vbCrLf
        ' Only log text written after this point is searched, so older entries in the shared log
        ' cannot satisfy the assertion.
        Dim logStart = LogText().Length
        Dim result = Save(AddMail(mailbox, "Inbox", "a.eml", signed))
        Assert.Contains("MessageClass: ipm.note.smime.multipartsigned; Signed: True", LogText().Substring(logStart))
        Dim xml = File.ReadAllText(Path.ChangeExtension(result, ".xml"))
        Assert.Contains("<Subject>Signed note</Subject>", xml)
        ' The signature part does not take the first attachment slot; the signed content's own
        ' attachment does.
        Assert.Contains("<Attachment1>notes.txt</Attachment1>", xml)
        Assert.True(Ink(TiffPages(result)(0), 0, 1) > 0)
        Assert.True(File.Exists(result.Replace(".tif", "-notes.tif")))
    End Sub

    <Fact>
    Public Sub FileNameFollowsTheRenameTemplate()
        Dim mailbox = NewMailbox()
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("Budget: Q1", "Body", "plan.txt", Bytes("Plan")))
        ' Keywords in angle brackets are replaced by mail fields, and the literal underscores
        ' between them are kept.
        SetPref("AutomaticRenameKeywords", "<Received Date>_<sender name>_<sender address>_<to>_<subject>_<attachment name>")
        SetPref("AutomaticRenameDateTimeFormat", "yyyyMMdd HH:mm")
        ' The date format's "HH:mm" produces a colon, which appears as "-" in the name, as does
        ' the colon in "Budget: Q1". The attachment keyword gives "plan" without its extension.
        Dim expected = Received.ToString("yyyyMMdd HH-mm") & "_Ann Sender_ann@example.com_Bob_Budget- Q1_plan"
        Assert.Equal(expected, New CSaveManager().PreparePDFFileName(mail))
        Assert.Equal(expected & ".tif", Path.GetFileName(Save(mail)))
        SetPref("AutomaticRenameKeywords", "<subject>")
        Dim longMail = AddMail(mailbox, "Inbox", "b.eml", Eml(New String("x"c, 200), "Body"))
        ' A 200-character subject is cut to 118 characters.
        Assert.Equal(New String("x"c, 118), New CSaveManager().PreparePDFFileName(longMail))
        ' With automatic renaming off, the name is the subject alone, made valid. An empty subject
        ' is replaced by "[no email subject]".
        SetPref("AutomaticRename", 0)
        Assert.Equal("Budget- Q1", New CSaveManager().PreparePDFFileName(mail))
        Assert.Equal("[no email subject]", New CSaveManager().PreparePDFFileName(AddMail(mailbox, "Inbox", "c.eml", Eml("", "Body"))))
    End Sub

    <Fact>
    Public Sub OverwriteSettingReplacesOrNumbersTheFiles()
        Dim mail = AddMail(NewMailbox(), "Inbox", "a.eml", Eml("Same", "Body", "notes.txt", Bytes("Notes")))
        SetPref("AutomaticRename", 0)
        ' Under the settings here, a second save of the same mail replaces the first set of files
        ' instead of adding another.
        Save(mail) : Save(mail)
        AssertSaved("Same.tif", "Same.xml", "Same-notes.tif")
        ' With overwriting off, each further save adds "-1", "-2" and so on to the base name. The
        ' attachment suffix follows the number, as in "Same-1-notes.tif".
        SetPref("OverwriteWanted", 0)
        Assert.Equal("Same-1.tif", Path.GetFileName(Save(mail)))
        Assert.Equal("Same-2.tif", Path.GetFileName(Save(mail)))
        AssertSaved("Same.tif", "Same.xml", "Same-notes.tif", "Same-1.tif", "Same-1.xml", "Same-1-notes.tif", "Same-2.tif", "Same-2.xml", "Same-2-notes.tif")
    End Sub

    <Fact>
    Public Sub ImitatedOutlookFoldersMirrorTheMailsFolder()
        Dim mailbox = NewMailbox()
        ' The saved file's folder repeats the mail's folder chain below the save folder.
        SetPref("ImitateOutlookFolders", 1) : SetPref("AutomaticRename", 0)
        Dim mail = AddMail(mailbox, "Inbox/Projects", "a.eml", Eml("Filed", "Body"))
        Save(mail)
        Assert.True(File.Exists(Path.Combine(SaveFolder(), "Mailbox", "Inbox", "Projects", "Filed.tif")))
        ' Turning off the mailbox name drops the top "Mailbox" level and keeps the folder chain.
        SetPref("IncludeMailboxName", 0)
        Save(mail)
        Assert.True(File.Exists(Path.Combine(SaveFolder(), "Inbox", "Projects", "Filed.tif")))
    End Sub

    <Fact>
    Public Sub DocumentOptionsShowOnTheEmailPage()
        Dim mailbox = NewMailbox()
        ' At 72 dpi one pixel is one point. That makes the page sizes read directly as points: 612
        ' by 792 by default, and 595 by 842 with PaperSize 7.
        SetPref("ScaleToResolution", 72) : SetPref("AutomaticRename", 0)
        Dim plain = TiffPages(Save(AddMail(mailbox, "Inbox", "a.eml", Eml("Plain", "Body text"))))(0)
        SetPref("PaperSize", 7) : SetPref("PageNumbersWanted", 0) : SetPref("RemoveEmailHeaderWanted", 1) : SetPref("AccountNameWanted", 1)
        ' The variable is set only around the styled save and cleared right after, so later saves
        ' in the run cannot pick it up.
        Environment.SetEnvironmentVariable("OUTLOOK_USER", "Olivia Owner")
        Dim styled = TiffPages(Save(AddMail(mailbox, "Inbox", "b.eml", Eml("Styled", "Body text"))))(0)
        Environment.SetEnvironmentVariable("OUTLOOK_USER", Nothing)
        Assert.Equal({612, 792}, {plain.Width, plain.Height})
        Assert.Equal({595, 842}, {styled.Width, styled.Height})
        ' Page number in the footer band.
        Assert.True(InkPt(plain, plain.Height - 50, plain.Height - 25) > 0)
        Assert.Equal(0, InkPt(styled, styled.Height - 50, styled.Height - 25))
        ' Header lines gone: the account name, a blank line, then the body.
        Assert.True(InkPt(styled, 74, 86) > 0)
        Assert.Equal(0, InkPt(styled, 88, 98))
        Assert.True(InkPt(styled, 101, 112) > 0)
        Assert.Equal(0, InkPt(styled, 115, 160))
        Assert.True(InkPt(plain, 88, 98) > 0 And InkPt(plain, 115, 160) > 0)
    End Sub

    <Fact>
    Public Sub FilterCheckMatchesOnlyEnabledFilters()
        Dim mail = AddMail(NewMailbox(), "Inbox", "a.eml", Eml("Invoice 42", "Please pay soon"))
        Dim manager As New CSaveManager()
        ' With no filter enabled, nothing matches.
        Assert.False(manager.FilterCheck(mail))
        ' Each case is the filter key and value with the expected match. "INVOICE" shows subject
        ' matching ignores case. The sender cases match either the display name or part of the
        ' address.
        For Each c In {({"FilterSubjectLine", "INVOICE"}, True), ({"FilterSubjectLine", "receipt"}, False), ({"FilterBody", "pay"}, True),
                       ({"FilterEmailFrom", "ann sender"}, True), ({"FilterEmailFrom", "@EXAMPLE.com"}, True), ({"FilterEmailFrom", "zed"}, False)}
            ' Only the filter under test is enabled, so values left over from earlier cases cannot
            ' affect the result.
            For Each key In {"FilterSubjectLine", "FilterBody", "FilterEmailFrom"}
                SetPref(key & "Enabled", If(key = c.Item1(0), 1, 0))
            Next
            SetPref(c.Item1(0), c.Item1(1))
            Assert.True(c.Item2 = manager.FilterCheck(mail), c.Item1(0) & "=" & c.Item1(1))
        Next
        ' An object that is not a mail item gives False instead of an error.
        Assert.False(manager.FilterCheck("not a mail"))
    End Sub

    <Fact>
    Public Sub MoveTheEmailMovesItIntoTheFolderOrLeavesIt()
        Dim mailbox = NewMailbox()
        ' The destination folder must exist in the mailbox before it can be looked up by its ID.
        Directory.CreateDirectory(Path.Combine(mailbox, "Done"))
        Dim mail = AddMail(mailbox, "Inbox", "a.eml", Eml("Move me", "Body"))
        Dim stay = AddMail(mailbox, "Inbox", "b.eml", Eml("Stay", "Body"))
        Dim manager As New CSaveManager()
        ' Both calls return True: one moves the mail into Done, while a missing destination leaves
        ' the mail where it is.
        Assert.True(manager.MoveTheEmail(mail, mail.Session.GetFolderFromID("Done")))
        Assert.True(manager.MoveTheEmail(stay, Nothing))
        Assert.Equal({"b.eml"}, Directory.GetFiles(Path.Combine(mailbox, "Inbox")).Select(AddressOf Path.GetFileName))
        ' The moved mail is found again under its new ID through a fresh Application, with its
        ' subject intact.
        Assert.Equal("Move me", New Outlook.Application().GetNamespace("MAPI").GetItemFromID("Done/a.eml").Subject)
    End Sub

    <Fact>
    Public Sub PathAndXmlHelpersReplaceForbiddenCharacters()
        ' Each of : * ? < > | " and # becomes "-" by default. The doubled backslash before "i"
        ' collapses to one, and only one leading backslash is kept.
        Assert.Equal("C:\a-b-c-d-e-f-g-h-\i", GlobalShared.MakeValidPath("C:\a:b*c?d<e>f|g""h#\\i"))
        ' The second argument sets the replacement character, so the "/" inside a segment becomes
        ' "_".
        Assert.Equal("\Box\In_box", GlobalShared.MakeValidPath("\\Box\In/box", "_"))
        Assert.Equal("a &amp; &lt;b&gt;", GlobalShared.XMLEncode("a & <b>"))
        Assert.Equal("a & <b>", GlobalShared.XMLDecode("a &amp; &lt;b&gt;"))
    End Sub

    <Fact>
    Public Sub ExecuteProgramRunsTheCommandOnTheSavedFile()
        Dim mailbox = NewMailbox()
        Dim saved = Save(AddMail(mailbox, "Inbox", "a.eml", Eml("Run it", "Body")))
        Dim dest = Path.Combine(Path.GetDirectoryName(mailbox), "copy.tif")
        ' The command line's "%1" stands for the saved file's path.
        SetPref("DOSSelectedOption", 0)
        SetPref("ExecuteCommandLine", "/bin/cp ""%1"" " & dest)
        Dim logStart = LogText().Length
        ' No dialog may appear for either call, even for a path that does not exist.
        Using answerer As New DialogAnswerer()
            Assert.True(GlobalShared.ExecuteProgram(saved))
            ' A missing file still returns True. It is only reported in the log, which the final
            ' assertion checks.
            Assert.True(GlobalShared.ExecuteProgram(saved & ".missing"))
            Assert.Empty(answerer.Seen)
        End Using
        ' The copy is not awaited here, so the test polls up to 30 times at 100 ms intervals
        ' before comparing the bytes.
        For i = 1 To 30
            If File.Exists(dest) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(File.ReadAllBytes(saved), File.ReadAllBytes(dest))
        Assert.Contains("File not found: " & saved & ".missing", LogText().Substring(logStart))
    End Sub

    <Fact>
    Public Sub DeleteFileAndSenderAddressHelpers()
        Dim mail = AddMail(NewMailbox(), "Inbox", "a.eml", Eml("Who", "Body"))
        Dim rdo = New Redemption.RDOSession().GetRDOObjectFromOutlookObject(mail)
        Assert.Equal("ann@example.com", GlobalShared.FetchSenderSMTPAddress(rdo))
        Dim file = Path.GetTempFileName()
        ' MyDeleteFile returns True when it removes an existing file, and False when the file is
        ' already gone.
        Assert.True(GlobalShared.MyDeleteFile(file))
        Assert.False(IO.File.Exists(file))
        Assert.False(GlobalShared.MyDeleteFile(file))
    End Sub

    ' A .msg with a 60-line attachment deep.txt.
    Private Shared Function MsgBytes() As Byte()
        Dim msg As New MemoryStream()
        Using inner As New MsgKit.Email(New MsgKit.Sender("carl@example.com", "Carl"), "Inner subject")
            inner.Recipients.AddTo("bob@example.com", "Bob")
            inner.BodyText = "Inner body"
            ' Sixty lines joined by CRLF, enough to need a second page when converted.
            inner.Attachments.Add(New MemoryStream(Bytes(String.Join(vbCrLf, Enumerable.Repeat("Long nested line", 60)))), "deep.txt")
            inner.Save(msg)
        End Using
        Return msg.ToArray()
    End Function

    ' A workbook whose first row holds the numbers 1 to columns, in columns A, B, ... Z, AA, ...
    Private Shared Function WideXlsxBytes(columns As Integer) As Byte()
        ' Column letters: (c - 1) Mod 26 + 1 gives 1 to 26, and adding 64 gives "A" to "Z", with
        ' an "A" prefix after column 26. For c = 27: prefix "A", then (26 Mod 26) + 1 = 1 gives
        ' "A", so the cell is "AA1". Columns through AZ are covered.
        Dim cells = Enumerable.Range(1, columns).Select(Function(c) "<c r=""" & If(c > 26, "A", "") & ChrW(64 + (c - 1) Mod 26 + 1) & "1""><v>" & c & "</v></c>")
        ' The package holds only the sheet's XML entry.
        Return ZipBytes("xl/worksheets/sheet1.xml", Bytes("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData><row r=""1"">" & String.Concat(cells) & "</row></sheetData></worksheet>"))
    End Function

    Private Shared Function Save(mail As Outlook.MailItem, Optional manager As CSaveManager = Nothing, Optional seen As List(Of String) = Nothing) As String
        Using answerer As New DialogAnswerer()
            ' Assigning to Save sets the return value. When seen is Nothing, any dialog fails the
            ' test; otherwise the dialogs are handed to the caller to check.
            Save = If(manager, New CSaveManager()).SaveEmailAsPDF(mail)
            If seen Is Nothing Then Assert.Empty(answerer.Seen) Else seen.AddRange(answerer.Seen)
        End Using
    End Function

    Private Shared Sub AssertSaved(ParamArray names() As String)
        ' The names may be given in any order. They are sorted, then must equal exactly the list
        ' SavedFiles returns, so extra files also fail.
        Assert.Equal(names.OrderBy(Function(n) n), SavedFiles())
    End Sub

    Private Shared Function LogText() As String
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Elneto", "Elneto.log")
        ' Returns an empty string when no log exists yet, so callers can still take a substring
        ' from their starting length.
        Return If(File.Exists(log), File.ReadAllText(log), "")
    End Function

    ' Ink between two rows given in pixels (the tests that use it save at 72 dpi: pixels are points).
    Private Shared Function InkPt(page As Drawing.Bitmap, fromRow As Integer, toRow As Integer) As Integer
        ' Pixel rows are divided by the page height to give the fractions Ink takes. For example,
        ' rows 74 to 86 on an 842-row page become about 0.088 to 0.102.
        Return Ink(page, fromRow / page.Height, toRow / page.Height)
    End Function

End Class
