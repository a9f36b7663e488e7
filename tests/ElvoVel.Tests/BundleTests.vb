Imports ElvoVel

<TestFixture>
Public Class BundleTests

    ''' <summary>
    ''' Gives count page texts: first, then 第2页 up to 第count页, so Pages(x, 3) is {x, 第2页, 第3页}; a
    ''' count of 0 throws, as Enumerable.Range rejects a count of -1.
    ''' </summary>
    Private Shared Function Pages(ByVal first As String, ByVal count As Integer) As String()
        Return {first}.Concat(Enumerable.Range(2, count - 1).Select(Function(n) "第" & n & "页")).ToArray()
    End Function

    <Test>
    Public Sub ClassOneBuildsTheStandardSetForTwoForms()
        Dim input As String = NewFolder("村一")
        Dim caseFolder As String = Path.Combine(input, "甲组")
        Dim sub12 As Func(Of String, String) = Function(name) Path.Combine(caseFolder, "甲组-" & name)
        For Each name As String In {"510101001", "510101002", "510101003"}
            ' Page 1 names the owner as 张 plus the number's last digit, so 510101002 belongs to
            ' 张2; that name reappears in the output folder checked below.
            MakeDocx(Path.Combine(sub12("不动产权籍调查表"), name & ".docx"), Pages("|使用权|张" & Right(name, 1) & "|权利人类型|个人|" & vbLf & name, 6))
            MakePdf(Path.Combine(sub12("宗地"), name & ".pdf"), 1)
            MakePdf(Path.Combine(sub12("房产分户"), name & "_1.pdf"), 2)
            MakeJpeg(Path.Combine(sub12("房屋调查表"), name & ".jpg"), 40, 60)
            If name = "510101001" Then MakeJpeg(Path.Combine(sub12("指界通知书"), name & ".jpg"), 40, 60)
            MakeJpeg(Path.Combine(sub12("权属来源"), name & "_1.jpg"), 40, 60)
            MakeBook(Path.Combine(sub12("界址成果"), name & ".xls"), "界址点成果:0,0 J1")
            ' 签章 and the 身份证 front a.jpg are landscape (60 by 40), while every other image is
            ' portrait, which the ImagesTurned checks rely on.
            MakeJpeg(Path.Combine(sub12("签章"), name & ".jpg"), 60, 40)
            MakeJpeg(Path.Combine(sub12("草图"), name & ".jpg"), 40, 60)
            MakeJpeg(Path.Combine(sub12("调查审核表"), name & ".jpg"), 40, 60)
            MakeJpeg(Path.Combine(sub12("身份证"), name & "_张" & Right(name, 1), "a.jpg"), 60, 40)
            MakeJpeg(Path.Combine(sub12("身份证"), name & "_张" & Right(name, 1), "b.jpg"), 40, 60)
            MakeJpeg(Path.Combine(sub12("身份证证明"), name & ".jpg"), 40, 60)
        Next
        ' A second case folder holds one form alone, its other subfolders empty.
        Dim lone As String = Path.Combine(input, "乙组")
        For Each folder As String In Directory.GetDirectories(caseFolder)
            ' Substring(2) drops the 甲组 prefix, so 甲组-宗地 becomes 乙组-宗地; every mirrored folder
            ' stays empty except the form folder filled next.
            Directory.CreateDirectory(Path.Combine(lone, "乙组" & Path.GetFileName(folder).Substring(2)))
        Next
        MakeDocx(Path.Combine(lone, "乙组-不动产权籍调查表", "510101009.docx"), Pages("|使用权|王九|权利人类型|个人|" & vbLf & "510101009", 6))
        Dim output As String = NewFolder("out")
        Dim f As Form1 = OpenClass(0, output)
        Dim seen As List(Of String) = Run(f, input)
        Assert.That(seen.Last(), Does.Contain("地籍资料整理合并完毕"))
        ' The short form keeps all its pages, with the blank slot after page 3.
        Dim loneTexts As List(Of String) = PageTexts(Path.Combine(output, "村一_Pdf", "510101009_王九", "510101009_BDCQJDCB.pdf"))
        ' Page 1 carries the owner header and is left out of the comparison.
        Assert.That(loneTexts.Skip(1), Iz.EqualTo({"第2页", "第3页", "", "第4页", "第5页", "第6页"}))
        Dim made() As String = Directory.GetDirectories(Path.Combine(output, "村一_Pdf"), "*_张*")
        Assert.That(made.Length, Iz.EqualTo(2), "two forms each without a licence")
        ' GetDirectories gives no set order, so the bundle checked in detail is whichever comes
        ' first, and every name below is built from its Q.
        Dim bundle As String = made(0)
        Dim Q As String = Path.GetFileName(bundle).Split("_"c)(0)
        ' The folder is named by number and owner, the owner being 张 plus the number's last digit,
        ' as written on the form's first page.
        Assert.That(Path.GetFileName(bundle), Iz.EqualTo(Q & "_张" & Right(Q, 1)))
        ' Ordinal sorting gives the comparison a fixed order; every file carries the Q prefix, so
        ' only the suffixes are listed.
        Dim files = Directory.GetFiles(bundle).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x, StringComparer.Ordinal)
        Assert.That(files, Iz.EqualTo({"_BDCQJDCB.pdf", "_FCFHT.pdf", "_JZDB.xls", "_QY.pdf", "_ZDT.pdf", "_ZJRZMZL.pdf", "_ZJWJ.pdf"}.Select(Function(x) Q & x)))
        Dim texts As List(Of String) = PageTexts(Path.Combine(bundle, Q & "_BDCQJDCB.pdf"))
        ' 签章 on page 4, 草图 on 5, form page 4 on 6, 调查审核表 on 7, page 6 on 8, 房屋调查表 on 9.
        Assert.That(texts.Select(Function(t) If(t.StartsWith("第"), t, t.Substring(0, Math.Min(t.Length, 3)))), Iz.EqualTo({"使用权", "第2页", "第3页", "", "", "第4页", "", "第6页", ""}))
        ' Page 4 holds the landscape 签章 image, expected turned; page 5 holds the portrait 草图
        ' image, expected upright.
        Assert.That(ImagesTurned(Path.Combine(bundle, Q & "_BDCQJDCB.pdf"), 4), Iz.EqualTo({True}))
        Assert.That(ImagesTurned(Path.Combine(bundle, Q & "_BDCQJDCB.pdf"), 5), Iz.EqualTo({False}))
        Dim identity As String = Path.Combine(bundle, Q & "_ZJRZMZL.pdf")
        Assert.That(PageTexts(identity).Count, Iz.EqualTo(2))
        ' The landscape 身份证 image is turned, as in the other slots.
        Assert.That(ImagesTurned(identity, 1).Concat(ImagesTurned(identity, 2)), Iz.EquivalentTo({True, False}))
        ' Only 510101001 has a 指界通知书 image; the others keep their 身份证证明 page alone.
        For Each other As String In made
            Dim otherQ As String = Path.GetFileName(other).Split("_"c)(0)
            ' 510101001 gets its 指界通知书 image plus the 身份证证明 page; each other form gets one page.
            Assert.That(PageTexts(Path.Combine(other, otherQ & "_ZJWJ.pdf")).Count, Iz.EqualTo(If(otherQ = "510101001", 2, 1)))
        Next
        ' The 2-page 房产分户 PDF is expected to be copied whole.
        Assert.That(PageTexts(Path.Combine(bundle, Q & "_FCFHT.pdf")).Count, Iz.EqualTo(2))
        Shut(f)
    End Sub

    <Test>
    Public Sub CaseFoldersOfTheWrongShapeAreSkippedAfterOneWarning()
        Dim input As String = NewFolder("村错")
        For Each caseName As String In {"甲", "乙"}
            For Each name As String In {"不动产权籍调查表", "草图", "签章"}
                Directory.CreateDirectory(Path.Combine(input, caseName, caseName & "-" & name))
            Next
        Next
        Dim output As String = NewFolder("out")
        Dim f As Form1 = OpenClass(0, output)
        Dim seen As List(Of String) = Run(f, input)
        ' Both case folders hold only three subfolders, yet the warning is expected once and the
        ' run still reaches its closing message.
        Assert.That(seen.Where(Function(text) text.Contains("主目录指定错误")).Count(), Iz.EqualTo(1))
        Assert.That(seen.Last(), Does.Contain("地籍资料整理合并完毕"))
        ' The village's _Pdf folder exists but nothing is written into it.
        Assert.That(Directory.GetFileSystemEntries(Path.Combine(output, "村错_Pdf")), Iz.Empty)
        Shut(f)
    End Sub

    <Test>
    Public Sub ClassTwoBuildsItsSetWithBlankCopiesAndSharedPages()
        Dim input As String = NewFolder("村二")
        Dim caseFolder As String = Path.Combine(input, "乙组")
        Dim sub15 As Func(Of String, String, String) = Function(folder, file) Path.Combine(caseFolder, "乙组-" & folder, file)
        Const Q As String = "510101001"
        ' The shared application holds a 510101002 section before the one for Q; the checks below
        ' expect the page naming Q and the 签字页 after it.
        MakeDocx(sub15("不动产申请书", "申请书.docx"), "不动产登记申请书 510101002", "第二页", "不动产登记申请书 " & Q, "签字页")
        MakePdf(sub15("分户", Q & ".pdf"), 2)
        MakePdf(sub15("土地申请书", Q & ".pdf"), 1)
        ' 待替换 is the page after 界址说明表 that the 调查审核表 image replaces; the last page is expected
        ' alone in _FWDCB.
        MakeDocx(sub15("地籍调查表", Q & "_调查表.docx"), "|使用权|李四|" & vbLf & Q, "宗地基本信息", "界址标示表", "界址说明表", "待替换", "房屋基本信息调查表")
        MakePdf(sub15("宗地", Q & ".pdf"), 1)
        ' An empty 房屋权属界线图 folder, like the empty 权属来源 one, is expected to yield a file marked
        ' (空白) rather than no file.
        Directory.CreateDirectory(Path.Combine(caseFolder, "乙组-房屋权属界线图"))
        MakeJpeg(sub15("指界通知书", Q & ".jpg"), 40, 60)
        MakeJpeg(sub15("收件单", Q & ".jpg"), 40, 60)
        Directory.CreateDirectory(Path.Combine(caseFolder, "乙组-权属来源"))
        MakeJpeg(sub15("法人代表证明书", Q & ".jpg"), 40, 60)
        MakeBook(sub15("界址成果表", Q & "界址.xls"), "界址点成果:0,0 J1", "界址说明")
        MakeJpeg(sub15("签章", Q & ".jpg"), 60, 40)
        MakePdf(sub15("草图", Q & ".pdf"), 1)
        MakeJpeg(sub15("调查审核表", Q & ".jpg"), 40, 60)
        MakeDocx(sub15("身份证", Q & "_身份证.docx"), "身份证复印件")
        ' This docx sits at the case folder's top level, outside every subfolder; its page is
        ' expected last in _BDCQJDCB.
        MakeDocx(Path.Combine(caseFolder, "共有宗地.docx"), "共有宗地面积分摊说明")
        Dim output As String = NewFolder("out")
        Dim f As Form1 = OpenClass(1, output)
        Run(f, input)
        Dim bundle As String = Path.Combine(output, "村二_Pdf", Q & "_李四")
        ' Substring strips the Q prefix, so only the suffixes are compared.
        Dim files = Directory.GetFiles(bundle).Select(Function(x) Path.GetFileName(x).Substring(Q.Length)).OrderBy(Function(x) x, StringComparer.Ordinal)
        Assert.That(files, Iz.EqualTo({"_BDCDJSQS.pdf", "_BDCQJDCB.pdf", "_FCFHT.pdf", "_FWDCB.pdf", "_FWQSJXSYT(空白).pdf", "_JZDB.pdf", "_QY(空白).pdf", "_SJD.pdf", "_TDDJSQS.pdf", "_ZDT.pdf", "_ZJRZMZL.pdf", "_ZJWJ.pdf"}))
        Dim texts As List(Of String) = PageTexts(Path.Combine(bundle, Q & "_BDCQJDCB.pdf"))
        ' 签章 image at 4, 草图 PDF at 5, 调查审核表 image in place of the page after 界址说明表, 共有 pages last.
        Assert.That(texts.Skip(1), Iz.EqualTo({"宗地基本信息", "界址标示表", "", "", "界址说明表", "", "共有宗地面积分摊说明"}))
        Assert.That(ImagesTurned(Path.Combine(bundle, Q & "_BDCQJDCB.pdf"), 4), Iz.EqualTo({True}))
        ' Page 7 is the portrait 调查审核表 image, which is not turned.
        Assert.That(ImagesTurned(Path.Combine(bundle, Q & "_BDCQJDCB.pdf"), 7), Iz.EqualTo({False}))
        Assert.That(PageTexts(Path.Combine(bundle, Q & "_FWDCB.pdf")), Iz.EqualTo({"房屋基本信息调查表"}))
        Dim application As List(Of String) = PageTexts(Path.Combine(bundle, Q & "_BDCDJSQS.pdf"))
        Assert.That(application(0), Does.Contain(Q))
        Assert.That(application(1), Iz.EqualTo("签字页"))
        Assert.That(PageTexts(Path.Combine(bundle, Q & "_ZJRZMZL.pdf")), Iz.EqualTo({"", "身份证复印件"}))
        ' The 界址成果表 workbook is expected as two pages, the first reading J1 and the second empty.
        Assert.That(PageTexts(Path.Combine(bundle, Q & "_JZDB.pdf")), Iz.EqualTo({"J1", ""}))
        ' Empty 签章, 草图 and 调查审核表 folders give no pages, and the set is still written.
        For Each folder As String In {"签章", "草图", "调查审核表"}
            ' Emptying three image folders and running again into the same output checks that the
            ' set is rewritten without them.
            Array.ForEach(Directory.GetFiles(Path.Combine(caseFolder, "乙组-" & folder)), AddressOf File.Delete)
        Next
        Assert.That(Run(f, input).Last(), Does.Contain("地籍资料整理合并完毕"))
        ' With no 调查审核表 image, the 待替换 page is kept in its place.
        Assert.That(PageTexts(Path.Combine(bundle, Q & "_BDCQJDCB.pdf")).Skip(1), Iz.EqualTo({"宗地基本信息", "界址标示表", "界址说明表", "待替换", "共有宗地面积分摊说明"}))
        ' An unreadable scan stops the run instead of leaving a blank page.
        File.WriteAllText(sub15("签章", Q & ".jpg"), "not an image")
        ' Assert.Catch passes on any exception type.
        Assert.Catch(Sub() Run(f, input))
        Shut(f)
    End Sub
End Class
