Imports System.Drawing
Imports System.IO.Compression
Imports System.Text
Imports UglyToad.PdfPig.Writer
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' What the tests share: a mailbox on disk for the Outlook stand-in, mails and attachment files made
''' from text, the module's settings, and an answerer for the dialogs the code shows.
''' </summary>
Public Module TestSupport
    Public Const AppTitle As String = "Elneto"

    ''' <summary>
    ''' A new mailbox with a save folder beside it; the section's settings are cleared, and TIFF pages
    ''' are made at a low resolution so the tests run fast.
    ''' </summary>
    Public Function NewMailbox() As String
        Dim root = Path.Combine(Path.GetTempPath(), "ims-" & Guid.NewGuid().ToString("N").Substring(0, 8), "Mailbox")
        Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("OUTLOOK_MAILBOX", root)
        Try
            DeleteSetting(AppTitle, "IMS")
        Catch
        End Try
        SetPref("SavePath", Path.Combine(Path.GetDirectoryName(root), "Saved") & "/")
        SetPref("ScaleToResolution", 30)
        Return root
    End Function

    Public Sub SetPref(key As String, value As Object)
        SaveSetting(AppTitle, "IMS", key, CStr(value))
    End Sub

    Public Function GetPref(key As String, Optional defaultValue As String = "") As String
        Return GetSetting(AppTitle, "IMS", key, defaultValue)
    End Function

    Public Function SaveFolder() As String
        Return GetPref("SavePath")
    End Function

    Public Function SavedFiles(Optional pattern As String = "*") As String()
        Dim folder = SaveFolder()
        If Not Directory.Exists(folder) Then Return New String() {}
        Return Directory.GetFiles(folder, pattern, SearchOption.AllDirectories).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n).ToArray()
    End Function

    ''' <summary>
    ''' A mail as .eml text: a plain body (or an HTML one when it starts with "&lt;"), and attachments
    ''' given as name and bytes pairs.
    ''' </summary>
    Public Function Eml(subject As String, body As String, ParamArray attachments() As Object) As String
        Dim sb As New StringBuilder()
        sb.Append("From: Ann Sender <ann@example.com>" & vbCrLf & "To: Bob <bob@example.com>" & vbCrLf & "Cc: Carl <carl@example.com>" & vbCrLf)
        sb.Append("Subject: " & subject & vbCrLf & "Date: Wed, 03 Jan 2024 13:30:00 +0000" & vbCrLf & "MIME-Version: 1.0" & vbCrLf)
        sb.Append("Content-Type: multipart/mixed; boundary=""b1""" & vbCrLf & vbCrLf)
        sb.Append("--b1" & vbCrLf & "Content-Type: text/" & If(body.StartsWith("<"), "html", "plain") & "; charset=utf-8" & vbCrLf & vbCrLf & body & vbCrLf)
        For i = 0 To attachments.Length - 1 Step 2
            sb.Append("--b1" & vbCrLf & "Content-Type: application/octet-stream; name=""" & attachments(i) & """" & vbCrLf)
            sb.Append("Content-Disposition: attachment; filename=""" & attachments(i) & """" & vbCrLf)
            sb.Append("Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf)
            sb.Append(Convert.ToBase64String(CType(attachments(i + 1), Byte()), Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
        Next
        sb.Append("--b1--" & vbCrLf)
        Return sb.ToString()
    End Function

    ''' <summary>Writes the mail into a folder of the mailbox and gives it back as Outlook's item.</summary>
    Public Function AddMail(mailbox As String, folder As String, fileName As String, content As String) As Outlook.MailItem
        Directory.CreateDirectory(Path.Combine(mailbox, folder))
        File.WriteAllText(Path.Combine(mailbox, folder, fileName), content)
        Return New Outlook.Application().GetNamespace("MAPI").GetItemFromID(folder & "/" & fileName)
    End Function

    Public Function Bytes(text As String) As Byte()
        Return Encoding.UTF8.GetBytes(text)
    End Function

    Public Function PdfBytes(ParamArray pages() As String) As Byte()
        Dim builder As New PdfDocumentBuilder()
        Dim font = builder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica)
        For Each pageText In pages
            builder.AddPage(UglyToad.PdfPig.Content.PageSize.Letter).AddText(pageText, 12, New UglyToad.PdfPig.Core.PdfPoint(72, 700), font)
        Next
        Return builder.Build()
    End Function

    Public Function ImageBytes(format As Imaging.ImageFormat) As Byte()
        Using bmp As New Bitmap(60, 40), g = Graphics.FromImage(bmp), ms As New MemoryStream()
            g.Clear(Color.White)
            g.FillRectangle(Brushes.Black, 10, 10, 30, 20)
            bmp.Save(ms, format)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>A zip of name and bytes pairs.</summary>
    Public Function ZipBytes(ParamArray entries() As Object) As Byte()
        Using ms As New MemoryStream()
            Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                For i = 0 To entries.Length - 1 Step 2
                    Using s = zip.CreateEntry(CStr(entries(i))).Open()
                        Dim data = CType(entries(i + 1), Byte())
                        s.Write(data, 0, data.Length)
                    End Using
                Next
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Public Function DocxBytes(text As String) As Byte()
        Return ZipBytes("word/document.xml", Bytes("<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body><w:p><w:r><w:t>" & text & "</w:t></w:r></w:p></w:body></w:document>"))
    End Function

    Public Function XlsxBytes(text As String) As Byte()
        Return ZipBytes("xl/worksheets/sheet1.xml", Bytes("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData><row r=""1""><c r=""A1"" t=""inlineStr""><is><t>" & text & "</t></is></c><c r=""B1""><v>42</v></c></row></sheetData></worksheet>"))
    End Function

    Public Function PptxBytes(ParamArray slides() As String) As Byte()
        Dim entries As New List(Of Object) From {"ppt/presentation.xml", Bytes("<p:presentation xmlns:p=""http://schemas.openxmlformats.org/presentationml/2006/main""><p:sldSz cx=""9144000"" cy=""6858000""/></p:presentation>")}
        For i = 0 To slides.Length - 1
            entries.Add("ppt/slides/slide" & (i + 1) & ".xml")
            entries.Add(Bytes("<p:sld xmlns:p=""http://schemas.openxmlformats.org/presentationml/2006/main"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main""><p:cSld><p:spTree><p:sp><p:txBody><a:p><a:r><a:t>" & slides(i) & "</a:t></a:r></a:p></p:txBody></p:sp></p:spTree></p:cSld></p:sld>"))
        Next
        Return ZipBytes(entries.ToArray())
    End Function

    ''' <summary>The pages of a multi-page TIFF, as bitmaps.</summary>
    Public Function TiffPages(file As String) As List(Of Bitmap)
        Dim pages As New List(Of Bitmap)
        Using img = Image.FromFile(file)
            For i = 0 To img.GetFrameCount(Imaging.FrameDimension.Page) - 1
                img.SelectActiveFrame(Imaging.FrameDimension.Page, i)
                pages.Add(New Bitmap(img))
            Next
        End Using
        Return pages
    End Function

    ''' <summary>Dark pixels in a band of a page, given as fractions of its height.</summary>
    Public Function Ink(page As Bitmap, fromTop As Double, toTop As Double) As Integer
        Dim count = 0
        For y = CInt(page.Height * fromTop) To CInt(page.Height * toTop) - 1
            For x = 0 To page.Width - 1
                If page.GetPixel(x, y).GetBrightness() < 0.5 Then count += 1
            Next
        Next
        Return count
    End Function
End Module

''' <summary>
''' Answers the modal dialogs and message boxes the code shows while a test runs: a WinForms timer on
''' the test's thread (a modal loop keeps pumping it) hands each one to the answer given, or presses its
''' default button, and keeps their captions.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Private ReadOnly m_timer As New Timer With {.Interval = 100}
    Private ReadOnly m_answer As Func(Of Form, Boolean)
    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly m_visits As New Dictionary(Of Form, Integer)

    Public Sub New(Optional answer As Func(Of Form, Boolean) = Nothing)
        m_answer = answer
        AddHandler m_timer.Tick, AddressOf OnTick
        m_timer.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            If form.Modal AndAlso form.Visible Then
                m_visits(form) = If(m_visits.ContainsKey(form), m_visits(form), 0) + 1
                If m_visits(form) > 300 Then
                    form.Close()
                    Continue For
                End If
                ' Mono's file dialog hangs when closed while its thumbnail thread is still at work.
                If form.GetType().Name = "DialogForm" AndAlso m_visits(form) < 5 Then Continue For
                Dim field = form.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                Seen.Add(form.Text & If(field Is Nothing, "", ": " & CStr(field.GetValue(form))))
                If m_answer Is Nothing OrElse Not m_answer(form) Then
                    If form.AcceptButton IsNot Nothing Then
                        form.AcceptButton.PerformClick()
                    Else
                        form.Close()
                    End If
                End If
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class
