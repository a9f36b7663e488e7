' Makes the input folders and files that the tests run the program on.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XWPF.UserModel
Imports UglyToad.PdfPig

Friend Module TestData

    Friend Function NewFolder(ByVal ParamArray parts() As String) As String
        ' Each call makes a new GUID folder under the temp path, so tests never share files. The
        ' parts become subfolders; for example, NewFolder("移动") gives <temp>/elvovel-tests/<32
        ' hex>/移动.
        Dim folder As String = Path.Combine({Path.GetTempPath(), "elvovel-tests", Guid.NewGuid().ToString("N")}.Concat(parts).ToArray())
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>An .xls workbook; each sheet is "name" or "name:A1 text;B2 text" with cells given by row and column.</summary>
    Friend Sub MakeBook(ByVal file As String, ByVal ParamArray sheets() As String)
        ' The parent folders are created first, so callers can name deep paths such as
        ' parcel/房产信息/F0001/file.xls.
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim book As New HSSFWorkbook()
        For Each spec As String In sheets
            ' Only the first ':' splits the name from the cells, so cell text may contain ':'.
            Dim parts() As String = spec.Split({":"c}, 2)
            Dim sheet As ISheet = book.CreateSheet(parts(0))
            If parts.Length = 1 Then Continue For
            ' Cells are split on ';', so cell text cannot hold ';'. Splitting once on ' ' lets the
            ' text itself hold spaces.
            For Each cellSpec As String In parts(1).Split(";"c)
                Dim at() As String = cellSpec.Split({" "c}, 2)
                Dim row As Integer = CInt(at(0).Split(","c)(0)), col As Integer = CInt(at(0).Split(","c)(1))
                ' An existing row is reused, so several cells on one row, such as 2,9 and 2,10 in
                ' MarkSheet, end up together.
                Dim r As IRow = If(sheet.GetRow(row), sheet.CreateRow(row))
                ' Numeric-looking text is stored as a double. "12.5" and "10" become numbers,
                ' while "J1" and "√" stay text.
                If IsNumeric(at(1)) Then r.CreateCell(col).SetCellValue(CDbl(at(1))) Else r.CreateCell(col).SetCellValue(at(1))
            Next
        Next
        ' FileMode.Create overwrites any earlier file at the same path.
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
    End Sub

    ''' <summary>A .docx: pages split by a page break; in a page, lines starting with "|" are table rows with "|" between cells.</summary>
    Friend Sub MakeDocx(ByVal file As String, ByVal ParamArray pages() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim docx As New XWPFDocument()
        For p As Integer = 0 To pages.Length - 1
            ' Pages are split on LF only, so a CR in the text would remain in the line.
            Dim lines() As String = pages(p).Split(ChrW(10))
            For l As Integer = 0 To lines.Length - 1
                If lines(l).StartsWith("|") Then
                    ' Each "|" line becomes its own one-row table. Trimming the outer bars first
                    ' stops empty cells appearing at either end.
                    Dim cells() As String = lines(l).Trim("|"c).Split("|"c)
                    Dim table As XWPFTable = docx.CreateTable(1, cells.Length)
                    For c As Integer = 0 To cells.Length - 1
                        table.GetRow(0).GetCell(c).SetText(cells(c))
                    Next
                Else
                    Dim run As XWPFRun = docx.CreateParagraph().CreateRun()
                    ' The page break goes on the first paragraph of each page after the first.
                    If p > 0 AndAlso l = 0 Then run.AddBreak(BreakType.PAGE)
                    run.SetText(lines(l))
                End If
            Next
        Next
        Using stream As New FileStream(file, FileMode.Create)
            docx.Write(stream)
        End Using
    End Sub

    Friend Sub MakeJpeg(ByVal file As String, ByVal width As Integer, ByVal height As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The bitmap is left blank; only its size matters to the callers.
        Using picture As New System.Drawing.Bitmap(width, height)
            picture.Save(file, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    Friend Sub MakePdf(ByVal file As String, ByVal pages As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim document As New PdfSharp.Pdf.PdfDocument()
        For p As Integer = 1 To pages
            document.AddPage()
        Next
        document.Save(file)
    End Sub

    ''' <summary>The text of each page of a PDF.</summary>
    Friend Function PageTexts(ByVal file As String) As List(Of String)
        Using pdf As PdfDocument = PdfDocument.Open(file)
            ' ToList runs before the Using ends, so the page texts are read while the document is
            ' still open.
            Return pdf.GetPages().Select(Function(page) page.Text).ToList()
        End Using
    End Function

    ''' <summary>For each image on a page: True when it is drawn turned.</summary>
    Friend Function ImagesTurned(ByVal file As String, ByVal page As Integer) As List(Of Boolean)
        Using pdf As PdfDocument = PdfDocument.Open(file)
            ' Any rotation above 1 degree counts as turned, so small rounding in the bounds is
            ' ignored.
            Return pdf.GetPage(page).GetImages().Select(Function(image) Math.Abs(image.Bounds.Rotation) > 1).ToList()
        End Using
    End Function

    Friend Function SheetNames(ByVal file As String) As List(Of String)
        Dim book As New Aspose.Cells.Workbook(file)
        Return Enumerable.Range(0, book.Worksheets.Count).Select(Function(i) book.Worksheets(i).Name).ToList()
    End Function

    Friend Function CellText(ByVal file As String, ByVal sheet As String, ByVal row As Integer, ByVal col As Integer) As String
        ' StringValue gives the cell as text, so numbers written by MakeBook compare as strings
        ' like "12.5".
        Return New Aspose.Cells.Workbook(file).Worksheets(sheet).Cells(row, col).StringValue
    End Function

    ''' <summary>Presses 执行 as a user does: the per-mode code prompt is answered empty, then OK to each message.</summary>
    Friend Function Run(ByVal form As ElvoVel.Form1, ByVal input As String) As List(Of String)
        ' The folder pickers are skipped: LIn is set directly, and 执行 is enabled by hand.
        form.LIn.Text = input
        form.BCmdDo.Enabled = True
        ' Windows beyond these four answers get Cancel. Seen stays readable after Dispose, because
        ' Dispose only stops the clock.
        Using answers As New Dialogs("=", "OK", "OK", "OK")
            form.BCmdDo.PerformClick()
            Return answers.Seen
        End Using
    End Function
End Module
