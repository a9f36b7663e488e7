' Makes the input folders and files that the tests run the program on.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Friend Module TestData

    Friend Function NewFolder(ByVal ParamArray parts() As String) As String
        Dim folder As String = Path.Combine({Path.GetTempPath(), "elvovel-tests", Guid.NewGuid().ToString("N")}.Concat(parts).ToArray())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>An .xls workbook; each sheet is "name" or "name:A1 text;B2 text" with cells given by row and column.</summary>
    Friend Sub MakeBook(ByVal file As String, ByVal ParamArray sheets() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim book As New HSSFWorkbook()
        For Each spec As String In sheets
            Dim parts() As String = spec.Split({":"c}, 2)
            Dim sheet As ISheet = book.CreateSheet(parts(0))
            If parts.Length = 1 Then Continue For
            For Each cellSpec As String In parts(1).Split(";"c)
                Dim at() As String = cellSpec.Split({" "c}, 2)
                Dim row As Integer = CInt(at(0).Split(","c)(0)), col As Integer = CInt(at(0).Split(","c)(1))
                Dim r As IRow = If(sheet.GetRow(row), sheet.CreateRow(row))
                If IsNumeric(at(1)) Then r.CreateCell(col).SetCellValue(CDbl(at(1))) Else r.CreateCell(col).SetCellValue(at(1))
            Next
        Next
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
    End Sub

    Friend Function SheetNames(ByVal file As String) As List(Of String)
        Dim book As New Aspose.Cells.Workbook(file)
        Return Enumerable.Range(0, book.Worksheets.Count).Select(Function(i) book.Worksheets(i).Name).ToList()
    End Function

    Friend Function CellText(ByVal file As String, ByVal sheet As String, ByVal row As Integer, ByVal col As Integer) As String
        Return New Aspose.Cells.Workbook(file).Worksheets(sheet).Cells(row, col).StringValue
    End Function

    ''' <summary>Presses 执行 as a user does: the per-mode code prompt is answered empty, then OK to each message.</summary>
    Friend Function Run(ByVal form As ElvoVel.Form1, ByVal input As String) As List(Of String)
        form.LIn.Text = input
        form.BCmdDo.Enabled = True
        Using answers As New Dialogs("=", "OK", "OK", "OK")
            form.BCmdDo.PerformClick()
            Return answers.Seen
        End Using
    End Function
End Module
