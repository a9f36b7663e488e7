' Stand-in for the paid Aspose.Cells: the members ElvoVel calls, over NPOI (.xls and .xlsx).
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel

Namespace Aspose.Cells

    Public Enum SaveFormat
        Excel97To2003
        Pdf
    End Enum

    Public Enum SheetType
        Worksheet
    End Enum

    Public Enum LookInType
        Values
    End Enum

    Public Enum LookAtType
        Contains
    End Enum

    Public Structure CellArea
        Public StartRow As Integer
        Public StartColumn As Integer
        Public EndRow As Integer
        Public EndColumn As Integer
    End Structure

    Public Class FindOptions
        Public Property RegexKey As Boolean
        Public Property LookInType As LookInType
        Public Property LookAtType As LookAtType
        Friend Range As CellArea?

        Public Sub SetRange(ByVal area As CellArea)
            Range = area
        End Sub
    End Class

    Public Class PdfSaveOptions
        Public Property OnePagePerSheet As Boolean

        Public Sub New(ByVal format As SaveFormat)
        End Sub
    End Class

    Public Class Workbook
        Friend Book As IWorkbook

        ''' <summary>A new workbook has one empty sheet and is saved as .xls.</summary>
        Public Sub New()
            Book = New HSSFWorkbook()
            Book.CreateSheet("Sheet1")
        End Sub

        Public Sub New(ByVal file As String)
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                Book = WorkbookFactory.Create(stream)
            End Using
        End Sub

        Public ReadOnly Property Worksheets As WorksheetCollection
            Get
                Return New WorksheetCollection(Me)
            End Get
        End Property

        ''' <summary>Keeps the workbook's own format.</summary>
        Public Sub Save(ByVal file As String)
            Using stream As New FileStream(file, FileMode.Create, FileAccess.Write)
                ' Writes the workbook's own format (.xls or .xlsx) whatever the file extension,
                ' where Aspose.Cells picks the format from the extension.
                Book.Write(stream, True)
            End Using
        End Sub

        Public Sub Save(ByVal file As String, ByVal format As SaveFormat)
            If format = SaveFormat.Pdf Then
                SaveAsPdf(file)
            Else
                ' Excel97To2003 writes the same bytes as Save(file), so a workbook opened from
                ' .xlsx stays .xlsx in this stub, unlike Aspose.Cells, which converts it to .xls.
                Save(file)
            End If
        End Sub

        Public Sub Save(ByVal file As String, ByVal options As PdfSaveOptions)
            ' The options are ignored and each sheet goes on exactly one page, unlike
            ' Aspose.Cells, where OnePagePerSheet False lets a sheet run over several pages.
            SaveAsPdf(file)
        End Sub

        ''' <summary>One page per sheet, its non-empty cells as text rows.</summary>
        Private Sub SaveAsPdf(ByVal file As String)
            Dim pages As New List(Of List(Of String))
            For s As Integer = 0 To Book.NumberOfSheets - 1
                Dim sheet As ISheet = Book.GetSheetAt(s)
                Dim lines As New List(Of String)
                For r As Integer = sheet.FirstRowNum To sheet.LastRowNum
                    Dim row As IRow = sheet.GetRow(r)
                    If row Is Nothing Then Continue For
                    Dim texts As New List(Of String)
                    For Each c As ICell In row.Cells
                        Dim text As String = New Cell(sheet, r, c.ColumnIndex).StringValue
                        If text.Trim() <> "" Then texts.Add(text)
                    Next
                    If texts.Count > 0 Then lines.Add(String.Join("  ", texts))
                Next
                pages.Add(lines)
            Next
            ' Only the cell texts reach the PDF, joined by two spaces per row, without the fonts,
            ' borders, layout or print settings that Aspose.Cells renders.
            TextPdf.Write(file, pages, True)
        End Sub
    End Class

    Public Class WorksheetCollection
        Private ReadOnly Owner As Workbook

        Friend Sub New(ByVal book As Workbook)
            Owner = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Book.NumberOfSheets
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Worksheet
            Get
                Return New Worksheet(Owner.Book, Owner.Book.GetSheetAt(index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Worksheet
            Get
                Dim sheet As ISheet = Owner.Book.GetSheet(name)
                If sheet Is Nothing Then Return Nothing
                Return New Worksheet(Owner.Book, sheet)
            End Get
        End Property

        Public Function Insert(ByVal index As Integer, ByVal type As SheetType, ByVal name As String) As Worksheet
            Dim sheet As ISheet = Owner.Book.CreateSheet(name)
            Owner.Book.SetSheetOrder(name, index)
            Return New Worksheet(Owner.Book, sheet)
        End Function

        Public Sub RemoveAt(ByVal index As Integer)
            Owner.Book.RemoveSheetAt(index)
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly Book As IWorkbook
        Friend ReadOnly Sheet As ISheet

        Friend Sub New(ByVal owner As IWorkbook, ByVal source As ISheet)
            Book = owner
            Sheet = source
        End Sub

        Public Property Name As String
            Get
                Return Sheet.SheetName
            End Get
            Set(ByVal value As String)
                Book.SetSheetName(Book.GetSheetIndex(Sheet), value)
            End Set
        End Property

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Sheet)
            End Get
        End Property

        ''' <summary>Takes the values, merged areas and column widths of a sheet of any workbook.</summary>
        Public Sub Copy(ByVal source As Worksheet)
            For r As Integer = Sheet.LastRowNum To 0 Step -1
                Dim old As IRow = Sheet.GetRow(r)
                If old IsNot Nothing Then Sheet.RemoveRow(old)
            Next
            For m As Integer = Sheet.NumMergedRegions - 1 To 0 Step -1
                Sheet.RemoveMergedRegion(m)
            Next
            Dim lastColumn As Integer = 0
            For r As Integer = source.Sheet.FirstRowNum To source.Sheet.LastRowNum
                Dim row As IRow = source.Sheet.GetRow(r)
                If row Is Nothing Then Continue For
                For Each c As ICell In row.Cells
                    ' Formulas arrive as their cached results, and no cell styles or row heights
                    ' are copied, whereas Aspose.Cells Copy also copies formulas and formats.
                    Cells(r, c.ColumnIndex).Value = source.Cells(r, c.ColumnIndex).Value
                    lastColumn = Math.Max(lastColumn, c.ColumnIndex)
                Next
            Next
            For m As Integer = 0 To source.Sheet.NumMergedRegions - 1
                Sheet.AddMergedRegion(source.Sheet.GetMergedRegion(m).Copy())
            Next
            For c As Integer = 0 To lastColumn
                Sheet.SetColumnWidth(c, source.Sheet.GetColumnWidth(c))
            Next
        End Sub
    End Class

    Public Class Cells
        Private ReadOnly Sheet As ISheet

        Friend Sub New(ByVal owner As ISheet)
            Sheet = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Cell
            Get
                Return New Cell(Sheet, row, column)
            End Get
        End Property

        ''' <summary>Width in characters, as Excel shows it.</summary>
        Public Sub SetColumnWidth(ByVal column As Integer, ByVal width As Double)
            Sheet.SetColumnWidth(column, CInt(width * 256))
        End Sub

        ''' <summary>
        ''' The next cell in row order after previousCell (from the start when Nothing) whose text
        ''' matches what, inside the options' range; Nothing when there is none.
        ''' </summary>
        Public Function Find(ByVal what As Object, ByVal previousCell As Cell, ByVal options As FindOptions) As Cell
            Dim key As String = CStr(what)
            Dim area As CellArea
            If options.Range.HasValue Then
                area = options.Range.Value
            Else
                area.EndRow = Sheet.LastRowNum
                area.EndColumn = Integer.MaxValue - 1
            End If
            For r As Integer = Math.Max(area.StartRow, Sheet.FirstRowNum) To Math.Min(area.EndRow, Sheet.LastRowNum)
                If previousCell IsNot Nothing AndAlso r < previousCell.Row Then Continue For
                Dim row As IRow = Sheet.GetRow(r)
                If row Is Nothing Then Continue For
                For Each c As ICell In row.Cells.OrderBy(Function(x) x.ColumnIndex)
                    Dim col As Integer = c.ColumnIndex
                    If col < area.StartColumn OrElse col > area.EndColumn Then Continue For
                    If previousCell IsNot Nothing AndAlso r = previousCell.Row AndAlso col <= previousCell.Column Then Continue For
                    Dim found As New Cell(Sheet, r, col)
                    Dim text As String = found.StringValue
                    If If(options.RegexKey, Regex.IsMatch(text, key), text.Contains(key)) Then Return found
                Next
            Next
            Return Nothing
        End Function
    End Class

    Public Class Cell
        Private ReadOnly Sheet As ISheet
        Friend ReadOnly Row As Integer
        Friend ReadOnly Column As Integer

        Friend Sub New(ByVal owner As ISheet, ByVal rowIndex As Integer, ByVal columnIndex As Integer)
            Sheet = owner
            Row = rowIndex
            Column = columnIndex
        End Sub

        Private Function Existing() As ICell
            Dim r As IRow = Sheet.GetRow(Row)
            If r Is Nothing Then Return Nothing
            Return r.GetCell(Column)
        End Function

        ''' <summary>Text, number or Boolean; Nothing for a blank cell.</summary>
        Public Property Value As Object
            Get
                Dim c As ICell = Existing()
                If c Is Nothing Then Return Nothing
                Dim type As CellType = c.CellType
                If type = CellType.Formula Then type = c.CachedFormulaResultType
                Select Case type
                    Case CellType.String
                        Return c.StringCellValue
                    Case CellType.Numeric
                        Return c.NumericCellValue
                    Case CellType.Boolean
                        Return c.BooleanCellValue
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal value As Object)
                Dim r As IRow = If(Sheet.GetRow(Row), Sheet.CreateRow(Row))
                Dim c As ICell = If(r.GetCell(Column), r.CreateCell(Column))
                If value Is Nothing Then
                    c.SetBlank()
                ElseIf TypeOf value Is Boolean Then
                    c.SetCellValue(CBool(value))
                ElseIf TypeOf value Is String OrElse Not IsNumeric(value) Then
                    c.SetCellValue(CStr(value))
                Else
                    c.SetCellValue(CDbl(value))
                End If
            End Set
        End Property

        Public ReadOnly Property StringValue As String
            Get
                Dim v As Object = Value
                If v Is Nothing Then Return ""
                ' Numbers come out as plain invariant-culture digits, ignoring the cell's number
                ' format, whereas Aspose.Cells StringValue gives the formatted text as Excel shows
                ' it.
                If TypeOf v Is Double Then Return CDbl(v).ToString(Globalization.CultureInfo.InvariantCulture)
                Return CStr(v)
            End Get
        End Property
    End Class

End Namespace
