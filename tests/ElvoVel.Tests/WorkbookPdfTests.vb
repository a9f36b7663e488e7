Imports ElvoVel

<TestFixture>
Public Class WorkbookPdfTests

    ''' <summary>
    ''' Each entry is a sheet name, a colon, then cells separated by semicolons, each written as
    ''' "row,column text". For example, "3,2 青松村" is what CellText later reads back from row 3,
    ''' column 2 of 宗地基本信息.
    ''' </summary>
    Private Shared ReadOnly SheetSpecs() As String = {"首页:0,0 表0 青松村", "宗地基本信息:0,0 表1 青松村民委员会;3,2 青松村;150,0 青松村", "界址标示表:0,0 表2", "界址点成果:0,0 表3 青松村",
                                                      "界址说明表:0,0 表4", "宗地面积分摊:0,0 表5", "房屋基本信息:0,0 表6", "宅基地信息:0,0 表7;2,6 青松村;5,1 青松村"}

    ''' <summary>A parcel folder with its survey workbook, the three scans and a two-page 宗地图.pdf.</summary>
    Private Shared Sub MakeParcel(ByVal parcel As String)
        Dim folder As String = Path.Combine(parcel, "宗地图、权调表")
        ' The merged 权籍调查表.pdf is expected beside this workbook, in the same folder and with the
        ' same base name.
        MakeBook(Path.Combine(folder, "权籍调查表.xls"), SheetSpecs)
        ' The first scan is wider than tall and the other two are taller than wide; the tests
        ' expect only the wide one to be turned.
        MakeJpeg(Path.Combine(folder, "4.界址签章表.jpg"), 60, 40)
        MakeJpeg(Path.Combine(folder, "8.调查审核表.jpg"), 40, 60)
        MakeJpeg(Path.Combine(folder, "12.指界通知书.jpg"), 40, 60)
        ' This PDF has two pages, so every slot after 6 moves down one page in the merged PDF.
        MakePdf(Path.Combine(folder, "6.宗地图.pdf"), 2)
    End Sub

    <Test>
    Public Sub EachParcelBecomesOnePdfInPlace()
        Dim input As String = NewFolder("村三")
        For Each name As String In {"0001", "0002", "0003", "0004"}
            Directory.CreateDirectory(Path.Combine(input, name))
        Next
        ' In the order the program lists them: an empty folder, a parcel, a folder holding only a
        ' subfolder of another name, a parcel. Neither odd folder keeps the parcels from being made.
        Dim folders() As String = Directory.GetDirectories(input)
        MakeParcel(folders(1))
        Directory.CreateDirectory(Path.Combine(folders(2), "扫描件"))
        MakeParcel(folders(3))
        Dim f As Form1 = OpenClass(2, NewFolder("out"))
        Assert.That(Run(f, input).Last(), Does.Contain("地籍资料整理合并完毕"))
        For Each parcel As String In {folders(1), folders(3)}
            Dim pdf As String = Path.Combine(parcel, "宗地图、权调表", "权籍调查表.pdf")
            ' Keeping the first word of each page and removing the village name turns "表0 青松村"
            ' into "表0". Pages 6 and 7 come from 宗地图.pdf and give empty strings.
            Assert.That(PageTexts(pdf).Select(Function(t) t.Split(" "c)(0).Replace("青松村", "")),
                        Iz.EqualTo({"表0", "表1", "表2", "表0", "表3", "", "", "表4", "表0", "表5", "表6", "表7", "表0"}))
            ' These page numbers count from one. Scans 4, 8 and 12 land on pages 4, 9 and 13
            ' because the two-page 宗地图.pdf fills pages 6 and 7.
            Assert.That(ImagesTurned(pdf, 4), Iz.EqualTo({True}))
            Assert.That(ImagesTurned(pdf, 9), Iz.EqualTo({False}))
            Assert.That(ImagesTurned(pdf, 13), Iz.EqualTo({False}))
        Next
        ' An unreadable scan in a parcel after the first saved one stops the run.
        File.WriteAllText(Path.Combine(folders(3), "宗地图、权调表", "8.调查审核表.jpg"), "not an image")
        ' The same form is reused for this second run, over parcels that were already merged once.
        Assert.Catch(Sub() Run(f, input))
        Shut(f)
    End Sub

    <Test>
    Public Sub ReplacementGoesToPdfWorkbookAndPropertyBooks()
        Dim input As String = NewFolder("村四")
        Dim parcel As String = Path.Combine(input, "0001")
        MakeParcel(parcel)
        Dim report As String = Path.Combine(parcel, "FCdata", "F0001", "不动产测量报告书.xls")
        MakeBook(report, "首页:0,0 青松村", "房屋信息:1,1 青松村民委员会")
        Dim f As Form1 = OpenClass(2, NewFolder("out"))
        f.ChReplace.Checked = True
        f.TFCXX.Text = "FCdata"
        ' Each line holds one "old|new" pair. 表5 is the whole text of the 宗地面积分摊 cell, so that
        ' cell becomes just 第五表.
        f.TReplace.Text = "青松村|青菘村" & vbLf & "表5|第五表"
        Run(f, input)
        Dim book As String = Path.Combine(parcel, "宗地图、权调表", "权籍调查表.xls")
        ' 首页 and 界址点成果 keep their text, so the workbook replacement passes over these sheets.
        Assert.That(CellText(book, "首页", 0, 0), Iz.EqualTo("表0 青松村"))
        Assert.That(CellText(book, "宗地基本信息", 0, 0), Iz.EqualTo("表1 青菘村民委员会"))
        Assert.That(CellText(book, "宗地基本信息", 3, 2), Iz.EqualTo("青菘村"))
        Assert.That(CellText(book, "宗地基本信息", 150, 0), Iz.EqualTo("青松村"), "outside A1:U101")
        Assert.That(CellText(book, "界址点成果", 0, 0), Iz.EqualTo("表3 青松村"))
        Assert.That(CellText(book, "宗地面积分摊", 0, 0), Iz.EqualTo("第五表"))
        Assert.That(CellText(book, "宅基地信息", 2, 6), Iz.EqualTo("青菘村"))
        Assert.That(CellText(book, "宅基地信息", 5, 1), Iz.EqualTo("青松村"), "宅基地信息 takes one replacement, as in the PDF")
        Dim texts As List(Of String) = PageTexts(Path.Combine(parcel, "宗地图、权调表", "权籍调查表.pdf"))
        ' These indexes count from zero, so 1 is the 宗地基本信息 page and 9 is the 宗地面积分摊 page.
        Assert.That(texts(1), Does.Contain("青菘村民委员会"))
        Assert.That(texts(9), Does.Contain("第五表"))
        ' In the property report only 房屋信息 takes the replacement, and its 首页 stays as it was.
        Assert.That(CellText(report, "房屋信息", 1, 1), Iz.EqualTo("青菘村民委员会"))
        Assert.That(CellText(report, "首页", 0, 0), Iz.EqualTo("青松村"))
        Shut(f)
    End Sub

    <Test>
    Public Sub WithoutInSiteTheOutputFolderHoldsThePdfs()
        Dim input As String = NewFolder("村五")
        MakeParcel(Path.Combine(input, "0001"))
        Dim output As String = NewFolder("out")
        Dim f As Form1 = OpenClass(2, output)
        f.ChInSite.Checked = False
        Run(f, input)
        ' Without in-site output, the PDF goes to output\<input folder>_Pdfs\<parcel>.pdf and
        ' still has all 13 pages.
        Assert.That(PageTexts(Path.Combine(output, "村五_Pdfs", "0001.pdf")).Count, Iz.EqualTo(13))
        Dim units As String = NewFolder("县")
        MakeParcel(Path.Combine(units, "一村", "0007"))
        ' With ChMul the input holds one folder per unit, each holding parcels, and the output
        ' gains a level named after the input folder.
        f.ChMul.Checked = True
        Run(f, units)
        Assert.That(File.Exists(Path.Combine(output, "县", "一村_Pdfs", "0007.pdf")), Iz.True)
        Shut(f)
    End Sub
End Class
