' Stand-in for Microsoft Publisher's object model: opens a publication, takes the runs of printable
' text in its bytes (ASCII and UTF-16LE, 4 characters or more) as its text and exports it as a PDF.
Imports System.Text
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Publisher
    Public Enum PbSaveOptions
        pbDoNotSaveChanges = 3
    End Enum

    Public Enum PbFixedFormatType
        pbFixedFormatTypePDF = 2
    End Enum

    Public Enum PbFixedFormatIntent
        pbIntentPrinting = 3
    End Enum

    Public Enum PbPrintStyle
        pbPrintStyleDefault = 0
    End Enum

    Public Class Application
        Public Function Open(Filename As String, Optional [ReadOnly] As Boolean = False, Optional AddToRecentFiles As Boolean = True,
                             Optional SaveChanges As PbSaveOptions = PbSaveOptions.pbDoNotSaveChanges) As Document
            Return New Document(Filename)
        End Function
    End Class

    Public Class Document
        Private ReadOnly m_pdf As New OfficePdf
        Public ReadOnly Property Pages As Pages

        Friend Sub New(fileName As String)
            Dim b = File.ReadAllBytes(fileName), i = 0
            Dim printable = Function(x As Byte) x >= 32 AndAlso x < 127
            Do While i < b.Length
                Dim n = 0
                Do While i + 2 * n + 1 < b.Length AndAlso printable(b(i + 2 * n)) AndAlso b(i + 2 * n + 1) = 0
                    n += 1
                Loop
                If n >= 4 Then
                    m_pdf.Add(Encoding.Unicode.GetString(b, i, 2 * n))
                    i += 2 * n
                Else
                    n = 0
                    Do While i + n < b.Length AndAlso printable(b(i + n))
                        n += 1
                    Loop
                    If n >= 4 Then m_pdf.Add(Encoding.ASCII.GetString(b, i, n))
                    i += Math.Max(n, 1)
                End If
            Loop
            Pages = New Pages(m_pdf.Save(Nothing))
        End Sub

        Public Sub ExportAsFixedFormat(Format As PbFixedFormatType, Filename As String, Optional Intent As PbFixedFormatIntent = PbFixedFormatIntent.pbIntentPrinting,
                                       Optional IncludeDocumentProperties As Boolean = True, Optional ColorDownsampleTarget As Integer = 0,
                                       Optional ColorDownsampleThreshold As Integer = 0, Optional OneBitDownsampleTarget As Integer = 0,
                                       Optional OneBitDownsampleThreshold As Integer = 0, Optional From As Integer = 1, Optional [To] As Integer = -1,
                                       Optional Copies As Integer = 1, Optional Collate As Boolean = True, Optional PrintStyle As PbPrintStyle = PbPrintStyle.pbPrintStyleDefault,
                                       Optional DocStructureTags As Boolean = True, Optional BitmapMissingFonts As Boolean = True, Optional UseISO19005_1 As Boolean = False)
            ' Only Filename is used, so every page is always written as a PDF; Format, From, To
            ' and the other options are ignored, unlike Publisher, which honours the format and
            ' the page range.
            m_pdf.Save(Filename)
        End Sub

        ''' <summary>
        ''' This Close has an empty body and the publication is left as it was, unlike Publisher's
        ''' Close, which closes it.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Pages
        Public ReadOnly Property Count As Integer

        Friend Sub New(count As Integer)
            Me.Count = count
        End Sub
    End Class
End Namespace
