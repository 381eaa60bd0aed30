' Shared by the Office stand-ins (no Office counterpart): lays paragraphs of text out on pages in
' Helvetica 11 pt and writes them as a PDF with PdfPig; reads the XML parts of Office zip files.
Imports System.IO.Compression
Imports System.Xml.Linq
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer

Namespace Microsoft.Office.Core
    Friend Class OfficeParagraph
        Friend Text As String
        Friend Bold, NewPage As Boolean
        ' A line drawn under the paragraph when RuleWeight > 0; RuleColor is an RGB() value.
        Friend RuleWidth, RuleWeight As Double
        Friend RuleColor As Integer
    End Class

    Friend Class OfficePdf
        Friend PageWidth As Double = 612, PageHeight As Double = 792, Margin As Double = 72
        Friend Paragraphs As New List(Of OfficeParagraph)
        ' Footer page numbers: -1 none, 0 left, 1 centered, 2 right.
        Friend NumberAlignment As Integer = -1, NumberFirstPage As Boolean
        Private Const Size As Double = 11, Lead As Double = 13.2
        Private m_page As PdfPageBuilder, m_fonts As PdfDocumentBuilder.AddedFont()
        Private ReadOnly m_fits As New Dictionary(Of Char, Boolean)

        Friend Sub Add(text As String, Optional newPage As Boolean = False)
            Paragraphs.Add(New OfficeParagraph With {.Text = text, .NewPage = newPage})
        End Sub

        ' Writes the PDF to path (Nothing: only lays it out) and returns its number of pages.
        Friend Function Save(path As String) As Integer
            Dim pages = 0, y As Double
            Using b As New PdfDocumentBuilder()
                m_fonts = {b.AddStandard14Font(Standard14Font.Helvetica), b.AddStandard14Font(Standard14Font.HelveticaBold)}
                m_page = Nothing
                Dim newPage = Sub()
                                  m_page = b.AddPage(PageWidth, PageHeight)
                                  pages += 1
                                  y = PageHeight - Margin - Size
                                  If NumberAlignment >= 0 AndAlso (pages > 1 OrElse NumberFirstPage) Then
                                      Dim n = CStr(pages), w = Width(n, False)
                                      m_page.AddText(n, Size, New PdfPoint(If(NumberAlignment = 0, Margin, If(NumberAlignment = 1, (PageWidth - w) / 2, PageWidth - Margin - w)), Margin / 2), m_fonts(0))
                                  End If
                              End Sub
                For Each p In Paragraphs
                    If m_page Is Nothing OrElse p.NewPage Then newPage()
                    For Each line In Wrap(Clean(p.Text), p.Bold)
                        If y < Margin Then newPage()
                        If line <> "" Then m_page.AddText(line, Size, New PdfPoint(Margin, y), m_fonts(If(p.Bold, 1, 0)))
                        y -= Lead
                    Next
                    If p.RuleWeight > 0 Then
                        m_page.SetStrokeColor(CByte(p.RuleColor And 255), CByte(p.RuleColor >> 8 And 255), CByte(p.RuleColor >> 16 And 255))
                        m_page.DrawLine(New PdfPoint(Margin, y + Lead - 5), New PdfPoint(Margin + p.RuleWidth, y + Lead - 5), p.RuleWeight)
                        m_page.ResetColor()
                    End If
                Next
                If m_page Is Nothing Then newPage()
                If path IsNot Nothing Then File.WriteAllBytes(path, b.Build())
            End Using
            Return pages
        End Function

        Private Function Width(text As String, bold As Boolean) As Double
            Dim letters = m_page.MeasureText(text, Size, New PdfPoint(0, 0), m_fonts(If(bold, 1, 0)))
            Return If(letters.Count = 0, 0, letters(letters.Count - 1).EndBaseLine.X)
        End Function

        ' Words go on a line while they fit between the margins; a longer word is cut.
        Private Function Wrap(text As String, bold As Boolean) As List(Of String)
            Dim lines As New List(Of String), line = "", max = PageWidth - 2 * Margin
            For Each word In text.Split(" "c)
                Dim candidate = If(line = "", word, line & " " & word)
                If line <> "" AndAlso Width(candidate, bold) > max Then lines.Add(line) : candidate = word
                Do While candidate.Length > 1 AndAlso Width(candidate, bold) > max
                    Dim n = candidate.Length - 1
                    Do While n > 1 AndAlso Width(candidate.Substring(0, n), bold) > max
                        n -= 1
                    Loop
                    lines.Add(candidate.Substring(0, n))
                    candidate = candidate.Substring(n)
                Loop
                line = candidate
            Next
            lines.Add(line)
            Return lines
        End Function

        ' Characters the standard fonts lack lose their accents, or become "?".
        Private Function Clean(text As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c In text.Replace(vbTab, "    ").Replace(ChrW(160), " ")
                If c < " "c Then Continue For
                Dim ch = c
                If Not Fits(ch) Then ch = ch.ToString().Normalize(System.Text.NormalizationForm.FormD)(0)
                sb.Append(If(Fits(ch), ch, "?"c))
            Next
            Return sb.ToString()
        End Function

        ' PdfPig writes U+007F-U+00FF under codes that read back as other glyphs: those don't fit.
        Private Function Fits(c As Char) As Boolean
            If c >= ChrW(127) AndAlso c <= ChrW(255) Then Return False
            If Not m_fits.ContainsKey(c) Then
                Try
                    For Each f In m_fonts
                        m_page.MeasureText(c, Size, New PdfPoint(0, 0), f)
                    Next
                    m_fits(c) = True
                Catch
                    m_fits(c) = False
                End Try
            End If
            Return m_fits(c)
        End Function
    End Class

    Friend Module OfficeXml
        ' The elements under x with this local name, whatever their namespace.
        Friend Function Named(x As XContainer, name As String) As IEnumerable(Of XElement)
            Return x.Descendants().Where(Function(e) e.Name.LocalName = name)
        End Function

        Friend Function Part(zip As ZipArchive, name As String) As XDocument
            Dim entry = zip.GetEntry(name)
            If entry Is Nothing Then Return Nothing
            Using s = entry.Open()
                Return XDocument.Load(s)
            End Using
        End Function
    End Module
End Namespace
