' Stand-in for Gnostice PDFOne's PDFDocument: PDF work through PdfPig, TIFF output through BitMiracle.LibTiff.NET.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports BitMiracle.LibTiff.Classic
Imports UglyToad.PdfPig
Imports PigDocument = UglyToad.PdfPig.PdfDocument
Imports UglyToad.PdfPig.Core
Imports UglyToad.PdfPig.Outline
Imports UglyToad.PdfPig.Outline.Destinations
Imports UglyToad.PdfPig.Writer

Namespace Gnostice.PDFOne
    Public Class PDFDocument
        Implements IDisposable

        Private ReadOnly m_licenseKey As String
        ' The document is its list of source pages; sources are read into memory, so no file stays open.
        Private ReadOnly m_sources As New List(Of PigDocument)
        Private ReadOnly m_pages As New List(Of (Source As PigDocument, Number As Integer))
        Private ReadOnly m_bookmarks As New List(Of BookmarkNode)
        Private ReadOnly m_attachments As New List(Of String)

        ''' <summary>
        ''' CompressionLevel is never read in this stub, so it has no effect on what Save writes,
        ''' unlike PDFOne, where it sets the compression of the output.
        ''' </summary>
        Public Property CompressionLevel As PDFCompressionLevel
        Public Property Version As PDFVersion = PDFVersion.v1_7

        Public Sub New(ByVal licenseKey As String)
            m_licenseKey = licenseKey
        End Sub

        Public Sub Load(ByVal fileName As String)
            Close()
            Merge(fileName)
        End Sub

        Public Sub Load(ByVal input As Stream)
            Close()
            Dim buffer As New MemoryStream()
            input.CopyTo(buffer)
            Append(buffer.ToArray())
        End Sub

        Public Sub Merge(ByVal fileName As String)
            Append(File.ReadAllBytes(fileName))
        End Sub

        Public Sub Merge(ByVal fileNames As ArrayList)
            For Each fileName In fileNames
                Merge(CStr(fileName))
            Next
        End Sub

        Private Sub Append(ByVal bytes As Byte())
            Dim source = PigDocument.Open(bytes)
            m_sources.Add(source)
            For n = 1 To source.NumberOfPages
                m_pages.Add((source, n))
            Next
        End Sub

        Public Sub AddBookmark(ByVal title As String, ByVal parent As Object, ByVal pageNumber As Integer)
            ' The parent argument is ignored here, so every bookmark becomes a top-level entry
            ' with no children, where PDFOne nests the new bookmark under the parent it is given.
            m_bookmarks.Add(New DocumentBookmarkNode(title, 0, New ExplicitDestination(pageNumber, ExplicitDestinationType.FitPage, ExplicitDestinationCoordinates.Empty), New BookmarkNode() {}))
        End Sub

        ' Kept only: PdfPig's builder has no embedded files.
        Public Sub AttachDocument(ByVal fileName As String)
            m_attachments.Add(fileName)
        End Sub

        Public Function GetPageCount() As Integer
            Return m_pages.Count
        End Function

        Public Function GetPageElements(ByVal pageRange As String, ByVal elementType As PDFPageElementType) As ArrayList
            Dim elements As New ArrayList()
            ' Only image elements are gathered in this stub; every other element type yields an
            ' empty list, unlike PDFOne, which returns elements of the requested type.
            If elementType = PDFPageElementType.Image Then
                For Each n In PageNumbers(pageRange)
                    elements.AddRange(m_pages(n - 1).Source.GetPage(m_pages(n - 1).Number).GetImages().ToList())
                Next
            End If
            Return elements
        End Function

        ' Appends a page the size of the image (72 pt per inch of the image's resolution) holding its first frame.
        Public Sub DrawImage(ByVal imageFile As String)
            Dim bytes = File.ReadAllBytes(imageFile)
            Using img = Image.FromStream(New MemoryStream(bytes))
                Dim w = img.Width * 72.0 / If(img.HorizontalResolution > 0, img.HorizontalResolution, 96)
                Dim h = img.Height * 72.0 / If(img.VerticalResolution > 0, img.VerticalResolution, 96)
                Using builder As New PdfDocumentBuilder()
                    Dim page = builder.AddPage(w, h)
                    If img.RawFormat.Equals(ImageFormat.Jpeg) Then
                        page.AddJpeg(bytes, New PdfRectangle(0, 0, w, h))
                    Else
                        Dim png As New MemoryStream()
                        img.Save(png, ImageFormat.Png)
                        page.AddPng(png.ToArray(), New PdfRectangle(0, 0, w, h))
                    End If
                    Append(builder.Build())
                End Using
            End Using
        End Sub

        Public Sub Save(ByVal fileName As String)
            Using builder As New PdfDocumentBuilder(1 + Version / 10)
                For Each p In m_pages
                    builder.AddPage(p.Source, p.Number)
                Next
                If m_bookmarks.Count > 0 Then builder.Bookmarks = New Bookmarks(m_bookmarks)
                File.WriteAllBytes(fileName, builder.Build())
            End Using
        End Sub

        ' Draws each page's images and text at dpi into a bitmap, written as one bilevel (CCITT G4) page of the TIFF.
        Public Sub SaveAsMultiPageTiff(ByVal pageRange As String, ByVal fileName As String, ByVal dpi As Integer)
            Dim numbers = PageNumbers(pageRange)
            Dim s = dpi / 72.0
            Using tif = Tiff.Open(fileName, "w")
                For i = 0 To numbers.Count - 1
                    Dim page = m_pages(numbers(i) - 1).Source.GetPage(m_pages(numbers(i) - 1).Number)
                    Using bmp As New Bitmap(CInt(Math.Ceiling(page.Width * dpi / 72)), CInt(Math.Ceiling(page.Height * dpi / 72)), PixelFormat.Format24bppRgb)
                        Using g = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            ' Vector paths and the page's own fonts are not drawn in this stub;
                            ' letters are redrawn in a generic sans-serif face, so the TIFF only
                            ' approximates a full rendering of the page such as PDFOne makes.
                            For Each pic In page.GetImages()
                                Dim png As Byte() = Nothing
                                Try
                                    Using img = Image.FromStream(New MemoryStream(If(pic.TryGetPng(png), png, pic.RawMemory.ToArray())))
                                        Dim box = pic.BoundingBox
                                        g.DrawImage(img, CSng(box.Left * s), CSng((page.Height - box.Top) * s), CSng(box.Width * s), CSng(box.Height * s))
                                    End Using
                                Catch ex As ArgumentException
                                    ' An image System.Drawing can't decode is left out.
                                End Try
                            Next
                            Dim fonts As New Dictionary(Of Single, Font)
                            For Each letter In page.Letters
                                If letter.RenderingMode = TextRenderingMode.Neither Then Continue For
                                Dim size = CSng(Math.Max(letter.PointSize, 1) * s)
                                Dim f As Font = Nothing
                                If Not fonts.TryGetValue(size, f) Then f = New Font(FontFamily.GenericSansSerif, size, GraphicsUnit.Pixel) : fonts(size) = f
                                Dim ascent = size * f.FontFamily.GetCellAscent(FontStyle.Regular) / f.FontFamily.GetEmHeight(FontStyle.Regular)
                                g.DrawString(letter.Value, f, Brushes.Black, CSng(letter.StartBaseLine.X * s), CSng((page.Height - letter.StartBaseLine.Y) * s - ascent), StringFormat.GenericTypographic)
                            Next
                            For Each f In fonts.Values
                                f.Dispose()
                            Next
                        End Using
                        WriteTiffPage(tif, bmp, dpi, i, numbers.Count)
                    End Using
                Next
            End Using
        End Sub

        Private Shared Sub WriteTiffPage(ByVal tif As Tiff, ByVal bmp As Bitmap, ByVal dpi As Integer, ByVal index As Integer, ByVal count As Integer)
            Dim w = bmp.Width, h = bmp.Height
            tif.SetField(TiffTag.IMAGEWIDTH, w)
            tif.SetField(TiffTag.IMAGELENGTH, h)
            tif.SetField(TiffTag.BITSPERSAMPLE, 1)
            tif.SetField(TiffTag.SAMPLESPERPIXEL, 1)
            tif.SetField(TiffTag.COMPRESSION, Compression.CCITTFAX4)
            tif.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE)
            tif.SetField(TiffTag.ROWSPERSTRIP, h)
            tif.SetField(TiffTag.XRESOLUTION, CDbl(dpi))
            tif.SetField(TiffTag.YRESOLUTION, CDbl(dpi))
            tif.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH)
            tif.SetField(TiffTag.SUBFILETYPE, FileType.PAGE)
            tif.SetField(TiffTag.PAGENUMBER, index, count)
            Dim data = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim row(data.Stride - 1) As Byte, bits((w + 7) \ 8 - 1) As Byte
            For y = 0 To h - 1
                Runtime.InteropServices.Marshal.Copy(IntPtr.Add(data.Scan0, y * data.Stride), row, 0, data.Stride)
                Array.Clear(bits, 0, bits.Length)
                For x = 0 To w - 1
                    If CInt(row(3 * x)) + row(3 * x + 1) + row(3 * x + 2) < 384 Then bits(x >> 3) = bits(x >> 3) Or CByte(&H80 >> (x And 7))
                Next
                tif.WriteScanline(bits, y)
            Next
            bmp.UnlockBits(data)
            tif.WriteDirectory()
        End Sub

        ' "-" is every page; otherwise comma-separated pages or ranges such as "1-3".
        Private Function PageNumbers(ByVal pageRange As String) As List(Of Integer)
            Dim numbers As New List(Of Integer)
            For Each part In pageRange.Split(","c)
                Dim ends = part.Split("-"c)
                Dim first = If(ends(0).Trim() = "", 1, CInt(ends(0)))
                Dim last = If(ends.Length = 1, first, If(ends(1).Trim() = "", m_pages.Count, CInt(ends(1))))
                For n = first To last
                    numbers.Add(n)
                Next
            Next
            Return numbers
        End Function

        Public Sub Close()
            For Each source In m_sources
                source.Dispose()
            Next
            m_sources.Clear()
            m_pages.Clear()
            m_bookmarks.Clear()
            m_attachments.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
