' Stand-in for Microsoft Excel's object model: opens .csv and .xlsx workbooks as sheets of cell texts
' and exports them as a PDF, each sheet's rows (its print area when set) from a new page.
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel
    Public Enum XlFixedFormatType
        xlTypePDF = 0
    End Enum

    Public Enum XlPaperSize
        xlPaperLetter = 1
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
    End Enum

    Public Class Application
        Public Property DisplayAlerts As Boolean = True
        Public Property ShowStartupDialog As Boolean = True
        Public Property ShowWindowsInTaskbar As Boolean = True
        Public Property AskToUpdateLinks As Boolean = True
        Public Property Interactive As Boolean = True
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
            Workbooks.m_items.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Inherits OfficeCollection(Of Workbook)

        ''' <summary>
        ''' UpdateLinks and ReadOnly are ignored here; Excel honors both.
        ''' </summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
            Dim book As New Workbook(Me, Filename)
            m_items.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly m_workbooks As Workbooks
        Public ReadOnly Property Worksheets As New Sheets
        Public Property DoNotPromptForConvert As Boolean
        Public Property Saved As Boolean

        Friend Sub New(workbooks As Workbooks, fileName As String)
            m_workbooks = workbooks
            Select Case Path.GetExtension(fileName).ToLower()
                Case ".csv"
                    ' Every CSV field stays text as written, so "007" keeps its zeros, whereas
                    ' Excel turns number-like fields into numbers.
                    Dim sheet As New Worksheet, cell As New StringBuilder, quoted = False, previous = " "c, row = 1, column = 1
                    Worksheets.m_items.Add(sheet)
                    For Each c In File.ReadAllText(fileName) & vbLf
                        If quoted Then
                            If c = """"c Then quoted = False Else cell.Append(c)
                        ElseIf c = """"c Then
                            If previous = """"c Then cell.Append(c)
                            quoted = True
                        ElseIf c = ","c Or c = vbLf Then
                            sheet.SetCell(row, column, cell.ToString())
                            cell.Clear()
                            column += 1
                            If c = vbLf Then row += 1 : column = 1
                        ElseIf c <> vbCr Then
                            cell.Append(c)
                        End If
                        previous = c
                    Next
                Case ".xlsx"
                    Using zip = ZipFile.OpenRead(fileName)
                        Dim sst = Part(zip, "xl/sharedStrings.xml"), strings As New List(Of String)
                        If sst IsNot Nothing Then strings = Named(sst, "si").Select(Function(si) String.Concat(Named(si, "t").Select(Function(t) t.Value))).ToList()
                        ' Sheets come in the order of their part numbers, not in the workbook's
                        ' tab order that Excel uses.
                        For Each entry In zip.Entries.Where(Function(e) e.FullName Like "xl/worksheets/sheet*.xml").OrderBy(Function(e) Val(Mid(e.Name, 6)))
                            Dim sheet As New Worksheet
                            Worksheets.m_items.Add(sheet)
                            For Each c In Named(Part(zip, entry.FullName), "c")
                                ' The stored value is kept unformatted, so a date cell gives its
                                ' serial number where Excel's Text gives the formatted date.
                                Dim value = Named(c, "v").Select(Function(v) v.Value).FirstOrDefault()
                                Select Case CStr(c.Attribute("t"))
                                    Case "s"
                                        value = strings(CInt(value))
                                    Case "inlineStr"
                                        value = String.Concat(Named(c, "t").Select(Function(t) t.Value))
                                    Case "b"
                                        value = If(value = "1", "TRUE", "FALSE")
                                End Select
                                Dim area = Worksheet.Area(CStr(c.Attribute("r")))
                                sheet.SetCell(area(0), area(1), value)
                            Next
                        Next
                    End Using
                ' Only .csv and .xlsx open in this stub; Excel also opens .xls, .txt and other
                ' formats.
                Case Else
                    Throw New COMException("Excel cannot open the file '" & Path.GetFileName(fileName) & "' because the file format or file extension is not valid.")
            End Select
        End Sub

        ''' <summary>
        ''' Paper size, orientation, zoom and fit-to-page settings are ignored: each row becomes one
        ''' line of cell texts, unlike Excel's laid-out pages.
        ''' </summary>
        Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Optional Filename As Object = Nothing)
            Dim pdf As New OfficePdf
            For Each sheet As Worksheet In Worksheets
                Dim a = Worksheet.Area(If(sheet.PageSetup.PrintArea <> "", sheet.PageSetup.PrintArea, sheet.UsedRange.Address))
                For row = a(0) To a(2)
                    Dim r = row
                    pdf.Add(String.Join("   ", Enumerable.Range(a(1), a(3) - a(1) + 1).Select(Function(c) sheet.CellText(r, c))).TrimEnd(), row = a(0))
                Next
            Next
            pdf.Save(Filename)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            m_workbooks.m_items.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Inherits OfficeCollection(Of Worksheet)
    End Class

    Public Class Worksheet
        Private ReadOnly m_cells As New Dictionary(Of Long, String)
        Private m_rows, m_columns As Integer
        Public ReadOnly Property PageSetup As New PageSetup

        Friend Sub SetCell(row As Integer, column As Integer, text As String)
            If text = "" Then Return
            m_cells(row * 16384L + column) = text
            m_rows = Math.Max(m_rows, row)
            m_columns = Math.Max(m_columns, column)
        End Sub

        Friend Function CellText(row As Integer, column As Integer) As String
            Dim text As String = Nothing
            Return If(m_cells.TryGetValue(row * 16384L + column, text), text, "")
        End Function

        ' {first row, first column, last row, last column} of an address such as "$A$1:$D$5". An address
        ' that is not a cell or a range of cells (e.g. "A1:[1") raises an error, as in Excel.
        Friend Shared Function Area(address As String) As Integer()
            address = address.Replace("$", "").ToUpper()
            If Not Regex.IsMatch(address, "^[A-Z]+\d+(:[A-Z]+\d+)?$") Then Throw New COMException("Exception from HRESULT: 0x800A03EC")
            Dim m = Regex.Matches(address, "([A-Z]+)(\d+)")
            Dim column = Function(letters As String) letters.Aggregate(0, Function(n, c) n * 26 + AscW(c) - 64)
            Return {CInt(m(0).Groups(2).Value), column(m(0).Groups(1).Value), CInt(m(m.Count - 1).Groups(2).Value), column(m(m.Count - 1).Groups(1).Value)}
        End Function

        Public ReadOnly Property Cells As Excel.Range
            Get
                Return New Excel.Range(Me, 1, 1, 1048576, 16384)
            End Get
        End Property

        ' From A1 to the last row and column holding text.
        Public ReadOnly Property UsedRange As Excel.Range
            Get
                ' Excel instead starts the used range at the first used cell and also counts cells
                ' that hold only formatting.
                Return New Excel.Range(Me, 1, 1, Math.Max(m_rows, 1), Math.Max(m_columns, 1))
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As String) As Excel.Range
            Get
                Dim a = Area(Cell1)
                Return New Excel.Range(Me, a(0), a(1), a(2), a(3))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly m_sheet As Worksheet
        Private ReadOnly m_row, m_column, m_lastRow, m_lastColumn, m_counts As Integer

        ' counts: what Count counts, 0 cells, 1 rows, 2 columns.
        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, lastRow As Integer, lastColumn As Integer, Optional counts As Integer = 0)
            m_sheet = sheet
            m_row = row
            m_column = column
            m_lastRow = lastRow
            m_lastColumn = lastColumn
            m_counts = counts
        End Sub

        Public ReadOnly Property Text As String
            Get
                ' For a range of several cells this gives the first cell's text, where Excel gives
                ' Null unless all of them show the same text.
                Return m_sheet.CellText(m_row, m_column)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Dim rows = m_lastRow - m_row + 1, columns = m_lastColumn - m_column + 1
                Return If(m_counts = 1, rows, If(m_counts = 2, columns, rows * columns))
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(m_sheet, m_row, m_column, m_lastRow, m_lastColumn, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(m_sheet, m_row, m_column, m_lastRow, m_lastColumn, 2)
            End Get
        End Property

        Default Public ReadOnly Property Item(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Return New Range(m_sheet, m_row + RowIndex - 1, m_column + ColumnIndex - 1, m_row + RowIndex - 1, m_column + ColumnIndex - 1)
            End Get
        End Property

        Public ReadOnly Property Address As String
            Get
                Dim name = Function(row As Integer, column As Integer)
                               Dim letters = ""
                               Do While column > 0
                                   column -= 1
                                   letters = ChrW(65 + column Mod 26) & letters
                                   column \= 26
                               Loop
                               Return "$" & letters & "$" & row
                           End Function
                Return name(m_row, m_column) & If(m_row <> m_lastRow Or m_column <> m_lastColumn, ":" & name(m_lastRow, m_lastColumn), "")
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here; in Excel it selects the range and fails when the range's sheet is not
        ''' active.
        ''' </summary>
        Public Sub [Select]()
        End Sub
    End Class

    Public Class PageSetup
        Public Property PaperSize As XlPaperSize = XlPaperSize.xlPaperLetter
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property PrintArea As String = ""
        Public Property FitToPagesWide As Object = 1
        Public Property FitToPagesTall As Object = 1
        Public Property Zoom As Object = 100
    End Class
End Namespace
