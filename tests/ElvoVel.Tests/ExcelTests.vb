Imports ElvoVel

<TestFixture>
Public Class ExcelTests

    ''' <summary>
    ''' Opens the form through Open, so its load step has already run. It then switches to mode 1,
    ''' which brings up the Excel panel, and picks the Excel job by index. The input folder and the
    ''' press of 执行 are left to Run.
    ''' </summary>
    Private Shared Function ExcelForm(ByVal job As Integer) As Form1
        Dim form As Form1 = Open()
        form.CmbMode.SelectedIndex = 1
        form.CmbExcel.SelectedIndex = job
        Return form
    End Function

    <Test>
    Public Sub MoveSheetFromFirstReportIntoSurveyBook()
        ' P1 and P2 each get one survey book and two reports. The point text in their reports
        ' differs, so a sheet moved into the wrong parcel's book would fail the cell checks below.
        Dim input As String = NewFolder("移动")
        For Each parcel As String In {"P1", "P2"}
            ' The survey book starts with the sheets 首页, 界址标示表 and 宗地图. The test expects 界址点成果 to
            ' land between the last two, not at the end.
            MakeBook(Path.Combine(input, parcel, "宗地图、权调表", "权籍调查表.xls"), "首页:0,0 " & parcel, "界址标示表", "宗地图")
            MakeBook(Path.Combine(input, parcel, "房产信息", "F0002", "不动产测量报告书.xls"), "封面", "界址点成果:0,0 F2")
            ' F0002 is written before F0001, yet the expected cells are F0001's. So the copied
            ' sheet does not simply come from the report written first. The text 12.5 is numeric,
            ' so MakeBook stores it as a number, and CellText reads it back as "12.5".
            MakeBook(Path.Combine(input, parcel, "房产信息", "F0001", "不动产测量报告书.xls"), "封面", "界址点成果:0,0 界址点;2,1 " & parcel & "-J1;2,3 12.5")
        Next
        ' P3's 房产信息 folder is empty, so P3 is left as it was.
        Dim third As String = Path.Combine(input, "P3", "宗地图、权调表", "权籍调查表.xls")
        MakeBook(third, "首页", "界址标示表", "宗地图")
        Directory.CreateDirectory(Path.Combine(input, "P3", "房产信息"))
        ' One form serves both passes, so any state the job leaves on the form carries over into
        ' the second run.
        Dim form As Form1 = ExcelForm(0)
        ' The second pass runs on the already-moved folders. The reports no longer hold 界址点成果, and
        ' the survey books must still show exactly one copy in the same place, so a repeated run
        ' has to neither duplicate nor lose the sheet.
        For pass As Integer = 1 To 2
            Dim seen As List(Of String) = Run(form, input)
            ' Run answers the code prompt and every message. The last window the run opens carries
            ' the completion text.
            Assert.That(seen.Last(), Does.Contain("Excel文档整理完毕"))
            For Each parcel As String In {"P1", "P2"}
                Dim survey As String = Path.Combine(input, parcel, "宗地图、权调表", "权籍调查表.xls")
                Assert.That(SheetNames(survey), Iz.EqualTo({"首页", "界址标示表", "界址点成果", "宗地图"}))
                Assert.That(CellText(survey, "界址点成果", 2, 1), Iz.EqualTo(parcel & "-J1"))
                Assert.That(CellText(survey, "界址点成果", 2, 3), Iz.EqualTo("12.5"))
                For Each report As String In {"F0001", "F0002"}
                    Assert.That(SheetNames(Path.Combine(input, parcel, "房产信息", report, "不动产测量报告书.xls")), Iz.EqualTo({"封面"}))
                Next
            Next
            ' P3 is checked in both passes: with nothing under 房产信息, its book keeps its three
            ' sheets.
            Assert.That(SheetNames(third), Iz.EqualTo({"首页", "界址标示表", "宗地图"}))
        Next
        Shut(form)
    End Sub

    ''' <summary>A 界址标示表 sheet as the summary reads it: J1 with its segment on row 3, then a point every other row.</summary>
    Private Shared Function MarkSheet(ByVal points As Integer) As String
        ' Row 2 is the header. Columns 9 and 10 name the line kinds, and columns 17 and 18 name
        ' the positions. A √ in a segment row picks that column's label. J1's segment on row 3 has
        ' length 10 in column 8 and ticks columns 10 and 18, which gives "10|中|栅栏" in the expected
        ' summary.
        Dim cells As New List(Of String) From {"2,9 围墙", "2,10 栅栏", "2,17 内", "2,18 中", "3,0 J1", "3,8 10", "3,10 √", "3,18 √"}
        ' Point p sits on row 2p, and its segment sits on row 2p+1 with length 10p and ticks in
        ' columns 9 and 17. For example, points = 3 puts J2 on row 4 with 20 on row 5, and J3 on
        ' row 6 with 30 on row 7.
        For p As Integer = 2 To points
            cells.Add((2 * p) & ",0 J" & p)
            cells.Add((2 * p + 1) & ",8 " & (10 * p))
            cells.Add((2 * p + 1) & ",9 √")
            cells.Add((2 * p + 1) & ",17 √")
        Next
        ' J1 is repeated after the last segment so that the last line closes back to it. For
        ' points = 3 this is row 8, which yields the expected J3|J1|30 row.
        cells.Add((2 * points + 2) & ",0 J1")
        Return "界址标示表:" & String.Join(";", cells)
    End Function

    <Test>
    Public Sub SummaryOfBoundaryPointsWithoutLicenceHandlesFiveFolders()
        Dim input As String = NewFolder("汇总")
        Dim total As String = "标示表生成入库表"
        ' All six folders get the same three books. The expected rows hold no line from the 其他
        ' book, and the parcel number in column 0 matches the digits that lead the file name.
        For n As Integer = 1 To 6
            Dim folder As String = Path.Combine(input, "村" & n, total)
            ' This book has a 首页 sheet before 界址标示表. Its lines are still expected, so the sheet is
            ' not found by position zero.
            MakeBook(Path.Combine(folder, "5101010010010000001地籍调查表.xls"), "首页", MarkSheet(3))
            MakeBook(Path.Combine(folder, "5101010010010000002地籍调查表.xls"), MarkSheet(2))
            MakeBook(Path.Combine(folder, "5101010010010000003其他.xls"), MarkSheet(2))
        Next
        Dim form As Form1 = ExcelForm(1)
        ' Without a licence, the first window of the run asks for 请输入您的授权码. Run answers it empty,
        ' and the job still proceeds.
        Assert.That(Run(form, input)(0), Does.Contain("请输入您的授权码"))
        Dim summary As String = Directory.GetFiles(input, total & ".xls", SearchOption.AllDirectories).First()
        Assert.That(SheetNames(summary), Iz.EqualTo({"界址点汇总表"}))
        Dim rows As New List(Of String)
        For r As Integer = 0 To 6
            rows.Add(String.Join("|", Enumerable.Range(0, 6).Select(Function(c) CellText(summary, "界址点汇总表", r, c))))
        Next
        ' Seven rows are read, and the last must be blank: there are exactly five data lines under
        ' the header, three for ...001 and two for ...002.
        Assert.That(rows, Iz.EqualTo({
            "宗地号|起点|终点|界址线长|界址线位置|界址线类别",
            "5101010010010000001|J1|J2|10|中|栅栏",
            "5101010010010000001|J2|J3|20|内|围墙",
            "5101010010010000001|J3|J1|30|内|围墙",
            "5101010010010000002|J1|J2|10|中|栅栏",
            "5101010010010000002|J2|J1|20|内|围墙",
            "|||||"}))
        ' Six folders were prepared, but exactly five summaries are expected. This pins how many
        ' folders an unlicensed run handles.
        Dim made As Integer = Enumerable.Range(1, 6).Count(Function(n) File.Exists(Path.Combine(input, "村" & n, total, total & ".xls")))
        Assert.That(made, Iz.EqualTo(5))
        ' A summary that cannot be saved, and then an unreadable data workbook, stop the run.
        File.Delete(summary)
        ' A directory at the summary's path makes the save fail. Assert.Catch accepts any
        ' exception, so it only proves the failure reaches the caller instead of being swallowed.
        Directory.CreateDirectory(summary)
        Assert.Catch(Sub() Run(form, input))
        Directory.Delete(summary)
        ' The file carries a 地籍调查表 name but plain text content. The run must still fail when it
        ' meets this book.
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(summary), "5101010010010000009地籍调查表.xls"), "not a workbook")
        Assert.Catch(Sub() Run(form, input))
        Shut(form)
    End Sub
End Class
