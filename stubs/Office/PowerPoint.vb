' Stand-in for Microsoft PowerPoint's object model: opens .pptx presentations and exports them as a
' PDF of the slide size, one page a slide with the slide's text.
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint
    Public Enum PpAlertLevel
        ppAlertsNone = 1
    End Enum

    Public Enum PpFixedFormatType
        ppFixedFormatTypePDF = 2
    End Enum

    Public Enum PpFixedFormatIntent
        ppFixedFormatIntentPrint = 2
    End Enum

    Public Class Application
        Public Property DisplayAlerts As PpAlertLevel
        Public ReadOnly Property Presentations As New Presentations

        Public Sub Quit()
            Presentations.m_items.Clear()
        End Sub
    End Class

    Public Class Presentations
        Inherits OfficeCollection(Of Presentation)

        Public Function Open(FileName As String, Optional [ReadOnly] As MsoTriState = MsoTriState.msoFalse,
                             Optional Untitled As MsoTriState = MsoTriState.msoFalse, Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            ' ReadOnly, Untitled and WithWindow are ignored here, while PowerPoint honours them,
            ' for example opening without a window when WithWindow is msoFalse.
            Dim presentation As New Presentation(Me, FileName)
            m_items.Add(presentation)
            Return presentation
        End Function
    End Class

    Public Class Presentation
        Private ReadOnly m_presentations As Presentations
        Private ReadOnly m_pdf As New OfficePdf
        Public Property Saved As MsoTriState

        ' Slides are ppt/slides/slideN.xml in N order; their a:p paragraphs of a:t runs are the text.
        Friend Sub New(presentations As Presentations, fileName As String)
            m_presentations = presentations
            ' Only .pptx files open here; PowerPoint itself also opens other formats such as .ppt.
            If Path.GetExtension(fileName).ToLower() <> ".pptx" Then Throw New COMException("PowerPoint can't read " & fileName & ".")
            Using zip = ZipFile.OpenRead(fileName)
                Dim size = Named(Part(zip, "ppt/presentation.xml"), "sldSz").First()
                m_pdf.PageWidth = CLng(size.Attribute("cx")) / 12700
                m_pdf.PageHeight = CLng(size.Attribute("cy")) / 12700
                For Each entry In zip.Entries.Where(Function(e) e.FullName Like "ppt/slides/slide*.xml").OrderBy(Function(e) Val(Mid(e.Name, 6)))
                    Dim first = True
                    For Each p In Named(Part(zip, entry.FullName), "p")
                        Dim text = String.Concat(Named(p, "t").Select(Function(t) t.Value))
                        If text <> "" Then m_pdf.Add(text, first) : first = False
                    Next
                    If first Then m_pdf.Add("", True)
                Next
            End Using
        End Sub

        Public Sub ExportAsFixedFormat(Path As String, FixedFormatType As PpFixedFormatType, Optional Intent As PpFixedFormatIntent = 1)
            ' FixedFormatType and Intent are ignored, so a PDF is always written, unlike
            ' PowerPoint, which writes XPS when asked for ppFixedFormatTypeXPS.
            m_pdf.Save(Path)
        End Sub

        Public Sub Close()
            m_presentations.m_items.Remove(Me)
        End Sub
    End Class
End Namespace
