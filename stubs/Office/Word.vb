' Stand-in for Microsoft Word's object model: opens HTML/MHTML, text, vCard, RTF and .docx files as
' paragraphs of text, takes the edits the add-in makes (sentences deleted, bold text and a line at
' the top, page numbers, paper size) and saves the text as a PDF.
Imports System.IO.Compression
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Word
    Public Enum WdInlineShapeType
        wdInlineShapePicture = 3
        wdInlineShapeHorizontalLine = 6
    End Enum

    Public Enum WdPreferredWidthType
        wdPreferredWidthPercent = 2
    End Enum

    Public Enum WdRelativeHorizontalSize
        wdRelativeHorizontalSizeMargin = 0
    End Enum

    Public Enum WdRelativeHorizontalPosition
        wdRelativeHorizontalPositionCharacter = 3
    End Enum

    Public Enum WdRelativeVerticalPosition
        wdRelativeVerticalPositionParagraph = 2
    End Enum

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
    End Enum

    Public Enum WdPageNumberAlignment
        wdAlignPageNumberCenter = 1
    End Enum

    Public Enum WdExportFormat
        wdExportFormatPDF = 17
    End Enum

    Public Enum WdSaveFormat
        wdFormatPDF = 17
    End Enum

    Public Enum WdPaperSize
        wdPaperLetter = 2
        wdPaperA4 = 7
    End Enum

    Public Class Application
        Public ReadOnly Property Documents As New Documents
        ''' <summary>
        ''' This is a fixed value, whereas Word reports the version that is actually installed.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"

        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            Documents.m_items.Clear()
        End Sub
    End Class

    Public Class Documents
        Inherits OfficeCollection(Of Document)

        ''' <summary>
        ''' ConfirmConversions, ReadOnly, AddToRecentFiles and Visible are ignored, while Word
        ''' honours them.
        ''' </summary>
        Public Function Open(FileName As String, Optional ConfirmConversions As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional AddToRecentFiles As Object = Nothing, Optional Visible As Object = Nothing) As Document
            Dim doc As New Document(Me, FileName)
            m_items.Add(doc)
            Return doc
        End Function
    End Class

    Public Class Document
        Private ReadOnly m_documents As Documents
        ' The text as Word keeps it: every paragraph ends in vbCr. m_bold holds one flag a character.
        Private ReadOnly m_text As New StringBuilder
        Private ReadOnly m_bold As New List(Of Boolean)
        Public ReadOnly Property InlineShapes As New InlineShapes
        Public ReadOnly Property Tables As New Tables
        Public ReadOnly Property Shapes As New Shapes
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Sections As New Sections
        ''' <summary>
        ''' This holds only what the caller sets: edits and saves here never change it, unlike Word,
        ''' which clears it on an edit and sets it on a save.
        ''' </summary>
        Public Property Saved As Boolean

        Friend Sub New(documents As Documents, fileName As String)
            m_documents = documents
            Sections.m_items.Add(New Section)
            Dim text As String
            Select Case Path.GetExtension(fileName).ToLower()
                Case ".htm", ".html", ".mht", ".mhtml"
                    text = File.ReadAllText(fileName)
                    If Not text.TrimStart().StartsWith("<") Then text = Global.MsgReader.Mime.Message.Load(New FileInfo(fileName)).HtmlBody.GetBodyAsText()
                    text = FromHtml(text)
                Case ".txt", ".vcf"
                    text = File.ReadAllText(fileName)
                Case ".rtf"
                    text = FromRtf(File.ReadAllText(fileName))
                Case ".docx"
                    text = FromDocx(fileName)
                Case Else
                    ' Every other format, .doc among them, throws here, though Word itself opens
                    ' those formats.
                    Throw New COMException("Word was unable to open the file " & fileName & ".")
            End Select
            Insert(0, text, False)
            If Not m_text.ToString().EndsWith(vbCr) Then Insert(m_text.Length, vbCr, False)
        End Sub

        Public ReadOnly Property Sentences As Sentences
            Get
                Return New Sentences(Me)
            End Get
        End Property

        Public Function Range(Optional Start As Integer = 0, Optional [End] As Integer = -1) As Range
            Return New Range(Me, Start, If([End] < 0, m_text.Length, [End]))
        End Function

        Public Sub SaveAs(FileName As String, Optional FileFormat As Object = Nothing, Optional AddToRecentFiles As Object = Nothing)
            ' FileFormat is ignored and a PDF is always written, unlike Word, which saves in the
            ' format it is asked for.
            ToPdf().Save(FileName)
        End Sub

        Public Sub ExportAsFixedFormat(OutputFileName As String, ExportFormat As WdExportFormat)
            ' ExportFormat is ignored, so even wdExportFormatXPS gives a PDF here.
            ToPdf().Save(OutputFileName)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored and nothing is written on close, whereas Word saves first
            ' when asked to.
            m_documents.m_items.Remove(Me)
        End Sub

        Friend ReadOnly Property Content As String
            Get
                Return m_text.ToString()
            End Get
        End Property

        ' Inserts text (line breaks become paragraph marks) and returns its length.
        Friend Function Insert(at As Integer, text As String, bold As Boolean) As Integer
            text = text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            m_text.Insert(at, text)
            m_bold.InsertRange(at, Enumerable.Repeat(bold, text.Length))
            Return text.Length
        End Function

        Friend Sub Remove(at As Integer, length As Integer)
            m_text.Remove(at, length)
            m_bold.RemoveRange(at, length)
        End Sub

        Friend Sub SetBold(start As Integer, [end] As Integer, bold As Boolean)
            For i = start To [end] - 1
                m_bold(i) = bold
            Next
        End Sub

        ' Where each sentence ends: after ". ", "! " or "? " and their spaces, and at each paragraph mark.
        Friend Function SentenceEnds() As List(Of Integer)
            Dim t = m_text.ToString(), ends As New List(Of Integer)
            For i = 0 To t.Length - 1
                If t(i) = vbCr Then
                    ends.Add(i + 1)
                ElseIf ".!?".IndexOf(t(i)) >= 0 AndAlso t(i + 1) = " "c Then
                    Dim j = i + 1
                    Do While t(j) = " "c
                        j += 1
                    Loop
                    If t(j) <> vbCr Then ends.Add(j)
                End If
            Next
            Return ends
        End Function

        ' One PDF paragraph a Word paragraph, bold when its first character is; a line under the
        ' paragraph each visible shape is anchored to; the footer's page numbers.
        Private Function ToPdf() As OfficePdf
            Dim pdf As New OfficePdf With {.PageWidth = PageSetup.PageWidth, .PageHeight = PageSetup.PageHeight, .Margin = PageSetup.LeftMargin}
            Dim t = m_text.ToString(), start = 0
            Do While start < t.Length
                Dim e = t.IndexOf(vbCr, start)
                pdf.Paragraphs.Add(New OfficeParagraph With {.Text = t.Substring(start, e - start), .Bold = e > start AndAlso m_bold(start)})
                start = e + 1
            Loop
            For Each s As Shape In Shapes
                If s.Line.Visible = MsoTriState.msoFalse Then Continue For
                Dim p = pdf.Paragraphs(Math.Min(t.Substring(0, Math.Min(s.m_anchor.m_start, t.Length)).Count(Function(c) c = vbCr), pdf.Paragraphs.Count - 1))
                p.RuleWeight = s.Line.Weight
                p.RuleColor = s.Line.ForeColor.RGB
                p.RuleWidth = If(s.WidthRelative > 0, (PageSetup.PageWidth - PageSetup.LeftMargin - PageSetup.RightMargin) * s.WidthRelative / 100, s.m_length)
            Next
            Dim numbers = Sections(1).Footers.m_footer.PageNumbers
            pdf.NumberAlignment = numbers.m_alignment
            pdf.NumberFirstPage = numbers.m_firstPage
            Return pdf
        End Function

        ' Block tags end a paragraph, <br> always starts a new one, cells are tab-separated, other
        ' tags are dropped; <img> and <hr> become inline shapes and <table> a table.
        Private Function FromHtml(html As String) As String
            Dim sb As New StringBuilder, pos = 0
            html = Regex.Replace(html, "<!--.*?-->|<(head|style|script|title)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase) & "<end>"
            For Each m As Match In Regex.Matches(html, "<(/?)([a-z][a-z0-9]*)([^>]*)>", RegexOptions.IgnoreCase)
                Dim s = WebUtility.HtmlDecode(Regex.Replace(html.Substring(pos, m.Index - pos), "[ \t\r\n]+", " "))
                If sb.Length = 0 OrElse sb(sb.Length - 1) = vbCr Then s = s.TrimStart(" "c)
                sb.Append(s)
                pos = m.Index + m.Length
                Dim tag = m.Groups(2).Value.ToLower(), open = m.Groups(1).Value = ""
                Dim inParagraph = sb.Length > 0 AndAlso sb(sb.Length - 1) <> vbCr
                Select Case tag
                    Case "br"
                        sb.Append(vbCr)
                    Case "td", "th"
                        If open And inParagraph Then sb.Append(vbTab)
                    Case "p", "div", "tr", "li", "h1", "h2", "h3", "h4", "h5", "h6", "table", "hr", "ul", "ol", "blockquote"
                        If inParagraph Then sb.Append(vbCr)
                End Select
                If open And tag = "img" Then
                    Dim w = Regex.Match(m.Groups(3).Value, "\bwidth\s*=\s*[""']?(\d+)", RegexOptions.IgnoreCase)
                    InlineShapes.m_items.Add(New InlineShape(WdInlineShapeType.wdInlineShapePicture, If(w.Success, CSng(w.Groups(1).Value) * 0.75F, 0)))
                ElseIf open And tag = "hr" Then
                    InlineShapes.m_items.Add(New InlineShape(WdInlineShapeType.wdInlineShapeHorizontalLine, 0))
                ElseIf open And tag = "table" Then
                    Tables.m_items.Add(New Table)
                End If
            Next
            Return String.Join(vbCr, sb.ToString().Split(ChrW(13)).Select(Function(p) p.TrimEnd(" "c)))
        End Function

        ' Keeps the text of an RTF file: groups such as {\fonttbl ...} and {\*\...} are skipped,
        ' \par and \line end paragraphs, \'hh and \uN give characters.
        Private Shared Function FromRtf(rtf As String) As String
            Dim sb As New StringBuilder, groups As New Stack(Of Boolean), skip = False, fallback = 0, i = 0
            Dim put = Sub(s As String)
                          If fallback > 0 Then
                              fallback -= 1
                          ElseIf Not skip Then
                              sb.Append(s)
                          End If
                      End Sub
            Do While i < rtf.Length
                Dim c = rtf(i)
                If c = "{"c Then
                    groups.Push(skip)
                ElseIf c = "}"c Then
                    If groups.Count > 0 Then skip = groups.Pop()
                ElseIf c = "\"c Then
                    Dim m = Regex.Match(rtf.Substring(i, Math.Min(40, rtf.Length - i)), "^\\(?:([a-zA-Z]+)(-?\d+)? ?|'([0-9a-fA-F]{2})|([\s\S]))")
                    If m.Groups(3).Success Then
                        put(ChrW(Convert.ToInt32(m.Groups(3).Value, 16)))
                    Else
                        Select Case m.Groups(1).Value & m.Groups(4).Value
                            Case "par", "line", vbCr, vbLf
                                put(vbCr)
                            Case "tab"
                                put(vbTab)
                            Case "u"
                                put(ChrW(CInt(m.Groups(2).Value) And &HFFFF))
                                fallback = 1
                            Case "\", "{", "}"
                                put(m.Groups(4).Value)
                            Case "~"
                                put(" ")
                            Case "*", "fonttbl", "colortbl", "stylesheet", "info", "pict", "header", "footer", "listtable", "listoverridetable",
                                 "rsidtbl", "generator", "themedata", "colorschememapping", "datastore", "latentstyles", "fldinst", "object"
                                skip = True
                        End Select
                    End If
                    i += Math.Max(m.Length, 1) - 1
                ElseIf c <> vbCr And c <> vbLf Then
                    put(c)
                End If
                i += 1
            Loop
            Return sb.ToString()
        End Function

        ' The w:t runs of word/document.xml, a paragraph mark after each w:p.
        Private Shared Function FromDocx(fileName As String) As String
            Dim sb As New StringBuilder
            Using zip = ZipFile.OpenRead(fileName), r = XmlReader.Create(zip.GetEntry("word/document.xml").Open())
                Do While r.Read()
                    If r.NodeType = XmlNodeType.Element Then
                        Select Case r.LocalName
                            Case "t"
                                sb.Append(r.ReadString())
                            Case "tab"
                                If Not r.HasAttributes Then sb.Append(vbTab)
                            Case "br", "cr"
                                sb.Append(vbCr)
                            Case "p"
                                If r.IsEmptyElement Then sb.Append(vbCr)
                        End Select
                    ElseIf r.NodeType = XmlNodeType.EndElement AndAlso r.LocalName = "p" Then
                        sb.Append(vbCr)
                    End If
                Loop
            End Using
            Return sb.ToString()
        End Function
    End Class

    Public Class Sentences
        Private ReadOnly m_document As Document

        Friend Sub New(document As Document)
            m_document = document
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_document.SentenceEnds().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Integer) As Range
            Get
                Dim ends = m_document.SentenceEnds()
                Return New Range(m_document, If(Index > 1, ends(Index - 2), 0), ends(Index - 1))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly m_document As Document
        ''' <summary>
        ''' These are fixed offsets that edits made through other ranges don't move, unlike Word's
        ''' ranges, which shift with text inserted or deleted before them.
        ''' </summary>
        Friend m_start, m_end As Integer
        Public ReadOnly Property Font As Font

        Friend Sub New(document As Document, start As Integer, [end] As Integer)
            m_document = document
            m_start = start
            m_end = [end]
            Font = New Font(Me)
        End Sub

        ' Text set replaces the range's text and the range then covers the new text.
        Public Property Text As String
            Get
                Return m_document.Content.Substring(m_start, m_end - m_start)
            End Get
            Set(value As String)
                Delete()
                m_end += m_document.Insert(m_start, value, Font.Bold <> 0)
            End Set
        End Property

        Public Sub InsertAfter(Text As String)
            m_end += m_document.Insert(m_end, Text, Font.Bold <> 0)
        End Sub

        Public Sub InsertParagraphAfter()
            InsertAfter(vbCr)
        End Sub

        Public Sub Delete()
            m_document.Remove(m_start, m_end - m_start)
            m_end = m_start
        End Sub

        Friend Sub SetBold(bold As Boolean)
            m_document.SetBold(m_start, m_end, bold)
        End Sub
    End Class

    ' Bold set on a range makes its text, and text later put in through it, bold.
    Public Class Font
        Private ReadOnly m_range As Range
        Private m_bold As Integer

        Friend Sub New(range As Range)
            m_range = range
        End Sub

        Public Property Bold As Integer
            Get
                ' This gives the value last set through this Font, or 0 before that, whatever the
                ' text's formatting is; Word reads the value from the text and gives wdUndefined
                ' when the formatting is mixed.
                Return m_bold
            End Get
            Set(value As Integer)
                m_bold = value
                m_range.SetBold(value <> 0)
            End Set
        End Property
    End Class

    Public Class InlineShapes
        Inherits OfficeCollection(Of InlineShape)
    End Class

    Public Class InlineShape
        Private ReadOnly m_width As Single
        Public ReadOnly Property Type As WdInlineShapeType
        Public Property ScaleWidth As Single = 100
        Public Property LockAspectRatio As MsoTriState
        Public ReadOnly Property HasChart As MsoTriState
        Public ReadOnly Property OLEFormat As OLEFormat

        Friend Sub New(type As WdInlineShapeType, width As Single)
            Me.Type = type
            m_width = width
        End Sub

        Public ReadOnly Property Width As Single
            Get
                Return m_width * ScaleWidth / 100
            End Get
        End Property

        ''' <summary>
        ''' This has an empty body and nothing is selected, unlike Word.
        ''' </summary>
        Public Sub [Select]()
        End Sub
    End Class

    Public Class OLEFormat
        Public ReadOnly Property ClassType As String
        Public ReadOnly Property IconLabel As String
    End Class

    Public Class Tables
        Inherits OfficeCollection(Of Table)
    End Class

    Public Class Table
        ''' <summary>
        ''' Table settings are only stored here and the PDF ignores them, while Word lays the table
        ''' out by them.
        ''' </summary>
        Public Property AllowAutoFit As Boolean = True
        Public Property PreferredWidthType As WdPreferredWidthType
        Public Property PreferredWidth As Single

        ''' <summary>
        ''' This has an empty body and nothing is selected, unlike Word.
        ''' </summary>
        Public Sub [Select]()
        End Sub
    End Class

    Public Class Shapes
        Inherits OfficeCollection(Of Shape)

        Public Function AddLine(BeginX As Single, BeginY As Single, EndX As Single, EndY As Single, Optional Anchor As Object = Nothing) As Shape
            ' Only the horizontal length EndX - BeginX is kept; the start point and the Y
            ' coordinates are ignored, unlike Word, which places the line at them.
            Dim s As New Shape With {.m_length = EndX - BeginX, .m_anchor = If(Anchor, New Range(Nothing, 0, 0))}
            m_items.Add(s)
            Return s
        End Function
    End Class

    ' A line; drawn under the paragraph of its anchor, WidthRelative percent of the width between
    ' the margins wide (or EndX - BeginX when not set).
    Public Class Shape
        Friend m_length As Single, m_anchor As Range
        Public Property RelativeHorizontalSize As WdRelativeHorizontalSize
        Public Property RelativeHorizontalPosition As WdRelativeHorizontalPosition
        Public Property RelativeVerticalPosition As WdRelativeVerticalPosition
        Public Property LeftRelative As Single
        Public Property TopRelative As Single
        Public Property WidthRelative As Single
        Public ReadOnly Property Line As New LineFormat
    End Class

    Public Class LineFormat
        Public ReadOnly Property ForeColor As New ColorFormat
        ''' <summary>
        ''' Style is stored but never drawn, so each visible line comes out as a single solid rule.
        ''' </summary>
        Public Property Style As MsoLineStyle = MsoLineStyle.msoLineSingle
        Public Property Weight As Single = 0.75
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
    End Class

    Public Class PageSetup
        Private m_paperSize As WdPaperSize = WdPaperSize.wdPaperLetter
        Public Property PageWidth As Single = 612
        Public Property PageHeight As Single = 792
        Public Property LeftMargin As Single = 72
        Public Property RightMargin As Single = 72

        Public Property PaperSize As WdPaperSize
            Get
                Return m_paperSize
            End Get
            Set(value As WdPaperSize)
                m_paperSize = value
                If value = WdPaperSize.wdPaperA4 Then
                    PageWidth = 595
                    PageHeight = 842
                Else
                    PageWidth = 612
                    PageHeight = 792
                End If
            End Set
        End Property
    End Class

    Public Class Sections
        Inherits OfficeCollection(Of Section)
    End Class

    Public Class Section
        Public ReadOnly Property Footers As New HeadersFooters
    End Class

    ' The section has one footer, whatever the index.
    Public Class HeadersFooters
        Friend ReadOnly m_footer As New HeaderFooter

        Default Public ReadOnly Property Item(Index As WdHeaderFooterIndex) As HeaderFooter
            Get
                Return m_footer
            End Get
        End Property
    End Class

    Public Class HeaderFooter
        Public Property LinkToPrevious As Boolean
        Public ReadOnly Property PageNumbers As New PageNumbers
    End Class

    Public Class PageNumbers
        Friend m_alignment As Integer = -1, m_firstPage As Boolean

        ''' <summary>
        ''' Only the last call's settings are kept and nothing is returned; Word's Add returns the
        ''' PageNumber it adds.
        ''' </summary>
        Public Sub Add(PageNumberAlignment As WdPageNumberAlignment, FirstPage As Boolean)
            m_alignment = PageNumberAlignment
            m_firstPage = FirstPage
        End Sub
    End Class
End Namespace
