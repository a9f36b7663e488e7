Option Explicit On
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Text.RegularExpressions
Imports Aspose.pdf
Imports Aspose.pdf.Text
Imports System.Management
Imports System.Windows.Forms.ControlPaint
Imports vb = Microsoft.VisualBasic

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " 合成PDF文件 "
    ''' <summary>
    ''' For each case folder under folder, writes one subfolder per survey form under the output
    ''' root, holding a fixed set of named PDFs. Every return except the missing-folder one
    ''' yields Nothing.
    ''' </summary>
    Public Function SearchFile(folder As String, Optional ByVal PdfMerge As Boolean = False) As Object
        ' QjIndex is a scratch position reused all through the method. It holds a separator
        ' position in a path, an upper bound of DbFolder, and character positions in the form text
        ' and in file names. Each use reads it right after setting it, so no value carries from
        ' one step to the next.
        Dim QjIndex As Integer
        Dim QjPath As String, QjName As String
        ' legalRepFiles is filled from DbFolder(9) in ChMode2 mode. Every file whose name contains
        ' QjName is loaded as an image stamp and becomes one page of _ZJRZMZL.pdf.
        Dim legalRepFiles() As String
        ' Bh2 holds the case folders directly under folder. They are processed in the order
        ' Directory.GetDirectories returns them; only the subfolders inside each case folder are
        ' sorted.
        Dim Bh2() As String
        ' twoBoundaryTables and bh2kb are recomputed for every survey form. bh2kb is 0 or 1, and
        ' in standard mode it is added to each fixed page position of the survey PDF.
        Dim twoBoundaryTables As Boolean
        Dim bh2kb As Integer = 0
        ' TmpIndex is the upper bound of Bh2 and so the last case-folder index processed. It also
        ' supplies the total in the progress caption, so a capped run shows "/5" however many case
        ' folders exist.
        Dim TmpIndex As Integer
        Dim qjtmp As String
        ' Doc and Page are declared As Object, so their members are resolved at run time. Page
        ' holds either one page or a whole Pages collection, depending on the step, and
        ' Pages.Insert binds to the matching overload at that moment.
        Dim Doc As Object
        Dim Page As Object
        Dim Mydoc As Aspose.Pdf.Document
        ' ww and hh are the page width and height of the current survey PDF. They are read once
        ' per survey form and reused for every image page made for that parcel, in every output
        ' file.
        Dim ww As Integer, hh As Integer, imageWidth As Integer, imageHeight As Integer
        Dim QjZm As String
        Dim QjPath2 As String
        ' pagesAdded records whether anything was inserted into the Blank.pdf-based document for
        ' _ZJRZMZL.pdf, which decides whether the trailing blank page is deleted before saving.
        Dim pagesAdded As Boolean
        Dim TeVld As Boolean
        ' These flags come from plain text searches of the survey form. hasHouseSurvey decides the
        ' _FWDCB split, and hasBoundaryNote decides whether the 说明 document stands in for a page.
        Dim hasHouseSurvey As Boolean, hasSharedArea As Boolean, hasBoundaryNote As Boolean
        ' applicationConverted marks that TmpDoc.pdf has been built for the current case folder.
        ' Later parcels of the same folder reuse that file instead of converting the DbFolder(0)
        ' document again.
        Dim applicationConverted As Boolean
        Dim BFCom As Boolean
        ' MsgRet keeps the result of the last prompt of any kind for the whole run, including the
        ' disk-full prompts.
        Dim MsgRet As Integer
        ' SaveErr carries the exception of a guarded save past On Error GoTo 0. Any error other
        ' than disk full is then raised again, with its original details, once normal error
        ' handling is back on.
        Dim SaveErr As Exception

        ' A missing input folder returns an empty string instead of Nothing.
        If Not IO.Directory.Exists(folder) Then Return String.Empty

        ' Tag keeps the original caption, so each progress line is rebuilt from it rather than
        ' appended to earlier progress text.
        Me.Tag = Me.Text

        ' The output root is named after the last segment of LIn plus "_Pdf". For example, LIn
        ' "D:\Data\Town01" with LOut "E:\Out" gives "E:\Out\Town01_Pdf". If LIn has no path separator,
        ' the whole text is used.
        QjIndex = InStrRev(LIn.Text, IO.Path.DirectorySeparatorChar)
        qjtmp = LOut.Text & "\" & Mid(LIn.Text, QjIndex + 1) & "_Pdf"
        ' Directory.CreateDirectory also creates missing parent folders and does nothing when the
        ' folder already exists, so a rerun into the same output root reuses it.
        IO.Directory.CreateDirectory(qjtmp)
        Bh2 = IO.Directory.GetDirectories(folder)
        ' With no case folders, TmpIndex is -1, the loop body never runs, and the method returns
        ' Nothing.
        TmpIndex = Bh2.GetUpperBound(0)

        ' Blank.pdf is read from the executable's directory. It serves both as the placeholder
        ' copy and as the one-page base for image-only PDFs.
        Dim exeFolder As String = Application.ExecutablePath
        ' GetDirectoryName drops the executable's file name, leaving the folder that must hold
        ' Blank.pdf. Every placeholder and every image-only output depends on that file being
        ' there.
        exeFolder = IO.Path.GetDirectoryName(exeFolder)

        ' Vld2Test is evaluated on every call, while VLD is only ORed with MyVLD here, so within
        ' this method VLD can be switched on but never off.
        TeVld = Vld2Test()
        VLD = VLD Or MyVLD
        ' Unless VLD or Vld2Test is True, only the first five case folders (upper bound 4) are
        ' processed.
        If Not VLD And Not TeVld And TmpIndex > 4 Then
            TmpIndex = 4
        End If

        ' Each pass handles one case folder. It checks the shape of the folder's subfolders, then
        ' runs either the ChMode2 branch or the standard branch over the survey forms found.
        For bhIndex = 0 To TmpIndex
            ' Resetting applicationConverted here makes the first parcel of each case folder
            ' convert that folder's own DbFolder(0) document into TmpDoc.pdf.
            applicationConverted = False
            ' Stopping through ShutMe between case folders returns at once. Output folders and
            ' files already written stay in place.
            If ShutMe Then Return Nothing
            Dim wrongShapeWarned As Boolean
            Dim DbFolder() As String = System.IO.Directory.GetDirectories(Bh2(bhIndex))
            ' Ordinal sorting compares character codes one by one, so "10_x" sorts before "2_x".
            ' Folder names with numeric prefixes need the same width, such as "01" to "12", to
            ' land in the positions the code expects.
            Array.Sort(DbFolder, StringComparer.Ordinal)
            QjIndex = DbFolder.GetUpperBound(0)
            ' Subfolder positions are fixed by index. Standard mode needs exactly 12 subfolders
            ' (upper bound 11) and ChMode2 needs exactly 15 (upper bound 14). Every DbFolder(n)
            ' below relies on the ordinal order of the names, so subfolder names must sort into
            ' the expected positions.
            If (QjIndex <> 11 And ChMode2.Checked = False) Or (QjIndex <> 14 And ChMode2.Checked) Then
                ' wrongShapeWarned is declared inside the loop without an initializer, so it keeps
                ' its value across iterations. Once it is set to True, later nonconforming case
                ' folders are skipped without showing the prompt again.
                If wrongShapeWarned = False Then
                    ' Retry and Cancel are the only buttons. Retry does not check the folder
                    ' again; the lines below turn it into an immediate return from the method.
                    MsgRet = MsgBox("主目录指定错误，请尝试指定现有主目录的上一级或者下一级目录作为主目录！" & vbCrLf & _
                                                 "取消则自动忽略不处理不符合规范的主目录。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                End If
                ' Only a Retry result ends the whole run here. Any other result skips this case
                ' folder and moves on to the next one.
                If MsgRet = MsgBoxResult.Retry And Not wrongShapeWarned Then Return Nothing
                wrongShapeWarned = True

            ElseIf ChMode2.Checked Then
                ' CurBh collects the first page numbers of application page pairs already used in
                ' this case folder. It starts empty here because this block runs once per case
                ' folder.
                Dim CurBh As String
                Dim bh2img1() As String
                CurBh = ""
                ' bh2img1 lists every file of DbFolder(3), and each one is opened as a Word survey
                ' form. Directory.GetFiles does not promise an order, so the two forms kept by the
                ' cap are whichever it lists first.
                bh2img1 = System.IO.Directory.GetFiles(DbFolder(3))
                legalRepFiles = System.IO.Directory.GetFiles(DbFolder(9))

                Dim Bh11() As String
                ' When DbFolder(14) has subfolders, Bh11 keeps those folder paths and the listing
                ' below is skipped. The later name match then tests the folder names.
                Bh11 = System.IO.Directory.GetDirectories(DbFolder(14))
                ' With no subfolders, this lists the .doc and .docx files of DbFolder(14) as full
                ' paths, one per line. Split leaves a trailing empty element, so the array always
                ' has at least one entry. If nothing matches, that entry is an empty string.
                If Bh11.Length = 0 Then
                    Dim sktmp As String
                    sktmp = ""
                    Dim Tmp12 As String
                    Tmp12 = ""
                    ' Dir keeps one search state for the whole program. Each listing here is
                    ' therefore collected completely into a string before another Dir pattern is
                    ' started, because starting a new pattern midway would end the previous
                    ' search.
                    Tmp12 = Dir(DbFolder(14) & "\*.*")
                    Do
                        ' Comparing in lowercase makes ".DOC" and ".Docx" match as well. The test
                        ' only looks for ".doc" anywhere in the name, not just at the end.
                        If InStr(Tmp12.ToLower, ".doc") <> 0 Then
                            sktmp = sktmp & DbFolder(14) & "\" & Tmp12 & vbCrLf
                        End If
                        ' The guard skips the argument-less Dir call once a search has returned an
                        ' empty string, because calling Dir() after the list is exhausted raises a
                        ' run-time error.
                        If Tmp12 <> "" Then Tmp12 = Dir()
                    Loop While Tmp12 <> ""
                    ' For two matches, a.doc and b.docx, sktmp ends with a line break, so Bh11
                    ' gets three elements with an empty last one. That empty element has an empty
                    ' file name, which cannot contain a non-empty QjName.
                    Bh11 = Split(sktmp, vbCrLf)
                End If

                Dim bh5() As String
                ' DbFolder(2) holds the _TDDJSQS source PDFs. Only bh5(0) is read later, and only
                ' for its folder part.
                bh5 = System.IO.Directory.GetDirectories(DbFolder(2))
                If bh5.Length = 0 Then
                    Dim Sy1 As String, aktmp1 As String
                    aktmp1 = ""
                    Sy1 = ""
                    Sy1 = Dir(DbFolder(2) & "\*.pdf")
                    Do
                        ' The append runs before the emptiness test. With no PDF at all, bh5(0) is
                        ' DbFolder(2) plus "\" and still yields the right folder. With PDFs, the
                        ' loop ends as soon as Dir returns "", and nothing extra is appended.
                        aktmp1 = aktmp1 & DbFolder(2) & "\" & Sy1 & vbCrLf
                        If Sy1 <> "" Then Sy1 = Dir()
                    Loop While Sy1 <> ""
                    bh5 = Split(aktmp1, vbCrLf)
                End If

                Dim Bh10() As String
                Bh10 = System.IO.Directory.GetDirectories(DbFolder(0))
                If Bh10.Length = 0 Then
                    Dim aold As String, aolftmp As String
                    aolftmp = ""
                    aold = ""
                    aold = Dir(DbFolder(0) & "\*.*")
                    Do
                        If InStr(aold.ToLower, ".doc") <> 0 Then
                            aolftmp = aolftmp & DbFolder(0) & "\" & aold & vbCrLf
                            Exit Do
                        End If
                        If aold <> "" Then aold = Dir()
                    Loop While aold <> ""
                    Bh10 = Split(aolftmp, vbCrLf)
                End If

                ' Bh10 now lists DbFolder(10), whose spreadsheets become _JZDB.pdf. Only Bh10(0)
                ' is used later, for its folder part.
                Bh10 = System.IO.Directory.GetDirectories(DbFolder(10))
                If Bh10.Length = 0 Then
                    Dim aold As String, aolftmp As String
                    aolftmp = ""
                    aold = ""
                    aold = Dir(DbFolder(10) & "\*.*")
                    Do
                        ' ".xls" also matches .xlsx.
                        If InStr(aold.ToLower, ".xls") <> 0 Then
                            aolftmp = aolftmp & DbFolder(10) & "\" & aold & vbCrLf
                        End If
                        If aold <> "" Then aold = Dir()
                    Loop While aold <> ""
                    Bh10 = Split(aolftmp, vbCrLf)
                End If

                Dim Bh7() As String
                ' Bh7 lists DbFolder(7), the source of the _SJD.pdf images.
                Bh7 = System.IO.Directory.GetDirectories(DbFolder(7))
                ' ".jp" matches .jpg and .jpeg. If no image matches, Bh7(0) is an empty string,
                ' Path0 later becomes empty, and Dir then looks for QjName.jpg relative to the
                ' current directory.
                If Bh7.Length = 0 Then
                    Dim szm1 As String, aoltmp2 As String
                    aoltmp2 = ""
                    szm1 = ""
                    szm1 = Dir(DbFolder(7) & "\*.*")
                    Do
                        If InStr(szm1.ToLower, ".jp") <> 0 Then
                            aoltmp2 = aoltmp2 & DbFolder(7) & "\" & szm1 & vbCrLf
                        End If
                        If szm1 <> "" Then szm1 = Dir()
                    Loop While szm1 <> ""
                    Bh7 = Split(aoltmp2, vbCrLf)
                End If

                Dim Bh1Pdf() As String
                Bh1Pdf = System.IO.Directory.GetDirectories(DbFolder(1))
                ' DbFolder(1) holds the _FCFHT source PDFs. Like bh5, an empty folder still leaves
                ' its own path in Bh1Pdf(0).
                If Bh1Pdf.Length = 0 Then
                    Dim Bh1 As String, aoltmp As String
                    aoltmp = ""
                    Bh1 = ""
                    Bh1 = Dir(DbFolder(1) & "\*.pdf")
                    Do
                        aoltmp = aoltmp & DbFolder(1) & "\" & Bh1 & vbCrLf
                        If Bh1 <> "" Then Bh1 = Dir()
                    Loop While Bh1 <> ""
                    Bh1Pdf = Split(aoltmp, vbCrLf)
                End If

                Dim Tmpbh3() As String
                Tmpbh3 = System.IO.Directory.GetDirectories(DbFolder(8))
                ' DbFolder(8) feeds _QY.pdf. As with Bh7, when no image matches, Tmpbh3(0) is
                ' empty and the later lookup runs against the current directory.
                If Tmpbh3.Length = 0 Then
                    Dim aoldpdf As String, aoltmpjpg As String
                    aoltmpjpg = ""
                    aoldpdf = ""
                    aoldpdf = Dir(DbFolder(8) & "\*.*")
                    Do
                        If InStr(aoldpdf.ToLower, ".jp") <> 0 Then
                            aoltmpjpg = aoltmpjpg & DbFolder(8) & "\" & aoldpdf & vbCrLf
                        End If
                        If aoldpdf <> "" Then aoldpdf = Dir()
                    Loop While aoldpdf <> ""
                    Tmpbh3 = Split(aoltmpjpg, vbCrLf)
                End If

                Dim tmpcq() As String
                tmpcq = System.IO.Directory.GetDirectories(DbFolder(6))
                ' DbFolder(6) feeds _ZJWJ.pdf and behaves like DbFolder(8) when it holds no image.
                If tmpcq.Length = 0 Then
                    Dim aoldpdfc As String, aoltmpjpqc As String
                    aoltmpjpqc = ""
                    aoldpdfc = ""
                    aoldpdfc = Dir(DbFolder(6) & "\*.*")
                    Do
                        If InStr(aoldpdfc.ToLower, ".jp") <> 0 Then
                            aoltmpjpqc = aoltmpjpqc & DbFolder(6) & "\" & aoldpdfc & vbCrLf
                        End If
                        If aoldpdfc <> "" Then aoldpdfc = Dir()
                    Loop While aoldpdfc <> ""
                    tmpcq = Split(aoltmpjpqc, vbCrLf)
                End If

                Dim BdcZT() As String
                BdcZT = System.IO.Directory.GetDirectories(DbFolder(4))
                ' DbFolder(4) holds the _ZDT source PDFs and is listed the same way as
                ' DbFolder(1).
                If BdcZT.Length = 0 Then
                    Dim aoldb As String, aoltmpj As String
                    aoltmpj = ""
                    aoldb = ""
                    aoldb = Dir(DbFolder(4) & "\*.pdf")
                    Do
                        aoltmpj = aoltmpj & DbFolder(4) & "\" & aoldb & vbCrLf
                        If aoldb <> "" Then aoldb = Dir()
                    Loop While aoldb <> ""
                    BdcZT = Split(aoltmpj, vbCrLf)
                End If

                Dim BdcZT_zd() As String
                BdcZT_zd = System.IO.Directory.GetDirectories(DbFolder(5))
                ' DbFolder(5) holds the _FWQSJXSYT source PDFs and is listed the same way, so an
                ' empty folder still leaves its own path in BdcZT_zd(0).
                If BdcZT_zd.Length = 0 Then '宗地图
                    Dim aoldb As String, aoltmpj As String
                    aoltmpj = ""
                    aoldb = ""
                    aoldb = Dir(DbFolder(5) & "\*.pdf")
                    Do
                        aoltmpj = aoltmpj & DbFolder(5) & "\" & aoldb & vbCrLf
                        If aoldb <> "" Then aoldb = Dir()
                    Loop While aoldb <> ""
                    BdcZT_zd = Split(aoltmpj, vbCrLf)
                End If

                Dim FileMax As Integer
                ' FileMax is the last survey-form index. An empty DbFolder(3) makes it -1, so no
                ' parcel of this case folder is processed, though the shared documents below are
                ' still converted and then deleted.
                FileMax = bh2img1.GetUpperBound(0)
                ' Unless MyVLD is True, at most two survey forms (upper bound 1) are processed per
                ' case folder.
                If FileMax > 1 And Not MyVLD Then
                    FileMax = 1
                End If

                ' DocCom and DocSay stay Nothing unless the matching document exists in the case
                ' folder root. Both later uses check for Nothing first.
                Dim DocCom As Aspose.Pdf.Document = Nothing
                Dim DocSay As Aspose.Pdf.Document = Nothing

                ' The trailing wildcard in "*.doc*" matches both .doc and .docx.
                Dim dtDoc As Boolean = Not (Dir(Bh2(bhIndex) & "\共有*.doc*") = "") '共有文档 存在判断
                If dtDoc Then
                    Dim ADc As Aspose.Words.Document
                    ' Dir is called again with the same pattern to get the actual file name. When
                    ' several files match, the first one Dir returns is used.
                    Dim sCom As String = Dir(Bh2(bhIndex) & "\共有*.doc*")
                    If Not sCom = "" Then
                        ADc = New Aspose.Words.Document(Bh2(bhIndex) & "\" & sCom)
                        ' The shared and 说明 documents are converted once per case folder through
                        ' fixed files in LOut and reused for every parcel. Say.pdf is looked for
                        ' only when a 共有 document exists.
                        ADc.Save(LOut.Text & "\Com.pdf", Aspose.Words.SaveFormat.Pdf)
                        ADc = Nothing
                        DocCom = New Aspose.Pdf.Document(LOut.Text & "\Com.pdf")
                    End If
                    ' The 说明 file is searched separately from the 共有 file, also in the case folder
                    ' root, and only inside this branch.
                    sCom = Dir(Bh2(bhIndex) & "\说明*.doc*")
                    If Not sCom = "" Then
                        ADc = New Aspose.Words.Document(Bh2(bhIndex) & "\" & sCom)
                        ADc.Save(LOut.Text & "\Say.pdf", Aspose.Words.SaveFormat.Pdf)
                        ADc = Nothing
                        DocSay = New Aspose.Pdf.Document(LOut.Text & "\Say.pdf")
                    End If
                Else
                    DocCom = Nothing
                    DocSay = Nothing
                End If

                ' Each pass turns one survey form into one output folder holding the survey PDF
                ' and the other named PDFs. Most are either built from matching sources or copied
                ' from Blank.pdf as a placeholder; _JZDB.pdf and _SJD.pdf are simply not written
                ' when no source matches.
                For FileIndex = 0 To FileMax
                    hasHouseSurvey = False
                    If ShutMe Then
                        Exit For
                    End If
                    ' Progress caption example: with Tag "Main", step 1 of form 2 of 3 in case
                    ' folder 1 of 5 shows "Main：1/12;2/3之1/5".
                    Me.Text = Me.Tag & "：1/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    Application.DoEvents()
                    ' QjPath first holds the survey form's source path. A few lines later it is
                    ' reassigned to the parcel's output folder.
                    QjPath = bh2img1(FileIndex)
                    ' The form is loaded through Aspose.Words, so every file in DbFolder(3) must
                    ' be a Word document it can open.
                    Dim ADoc As Aspose.Words.Document = New Aspose.Words.Document(QjPath)
                    QjName = IO.Path.GetFileNameWithoutExtension(QjPath)
                    ' QjName is the file name up to its last underscore; for example
                    ' "510101001_调查表" gives "510101001". A survey file name without an underscore
                    ' makes QjIndex 0, and Left is then called with -1.
                    QjIndex = InStrRev(QjName, "_")
                    QjName = Strings.Left(QjName, QjIndex - 1)

                    ' codex is the 1-based page position for the next inserted page. It is 3 when
                    ' 界址标示表 is absent, 4 when it appears once, and 5 when it appears twice or
                    ' more.
                    Dim codex As Integer = 3
                    Dim Mydoc2 As Aspose.Pdf.Document

                    ' Range.Text is the whole text of the document, including table contents, so
                    ' the table titles searched below are found wherever they sit.
                    Dim strBody As String = ADoc.Document.Range.Text
                    hasHouseSurvey = (InStr(strBody, "房屋基本信息调查表") <> 0)
                    hasSharedArea = (InStr(strBody, "共有/共用宗地面积分摊表") <> 0)
                    hasBoundaryNote = (InStr(strBody, "界址说明表") <> 0)
                    ' InStr gives the position of 使. Adding 4 skips the three characters of 使用权
                    ' and one separator, then the text is cut at Chr(7), Word's end-of-cell mark
                    ' in Range.Text. If no Chr(7) appears within 100 characters, Left receives -1.
                    QjIndex = InStr(strBody, "使用权")
                    QjZm = Mid(strBody, QjIndex + 4, 100)
                    QjIndex = InStr(QjZm, Chr(7))
                    QjZm = Strings.Left(QjZm, QjIndex - 1)
                    ' The output folder is QjName, an underscore and the cut text. For example,
                    ' QjName "510101001" and cut text "ABC" give "510101001_ABC" under qjtmp.
                    IO.Directory.CreateDirectory(qjtmp & "\" & QjName & "_" & QjZm)

                    QjIndex = InStr(strBody, "界址标示表")
                    Dim QjIndex2 As Integer
                    ' For a single occurrence, InStr and InStrRev return the same position. When
                    ' the title is absent both are 0, so twoBoundaryTables is False in that case
                    ' too.
                    QjIndex2 = InStrRev(strBody, "界址标示表")
                    ' twoBoundaryTables is True when 界址标示表 occurs more than once. bh2kb then shifts
                    ' every fixed page slot down by one.
                    twoBoundaryTables = (QjIndex <> QjIndex2)
                    If twoBoundaryTables Then
                        bh2kb = 1
                    Else
                        bh2kb = 0
                    End If

                    ' codex is settled before any insertion, because every later insert position
                    ' in the survey PDF is counted from it.
                    If QjIndex <> 0 Then
                        codex = 4
                        If QjIndex2 > QjIndex Then
                            codex = 5
                        End If
                    End If

                    ' From here on, QjPath names the parcel's output folder. Each output file is
                    ' QjPath, a backslash, QjName and a suffix.
                    QjPath = qjtmp & "\" & QjName & "_" & QjZm
                    ' Each save or copy below is guarded on its own. After the Err.Number check for
                    ' error 61, the guard is switched off and any other error of that step is raised.
                    On Error Resume Next
SavedocTop:
                    ' Executing On Error Resume Next again resets Err. A stale 61 from an earlier
                    ' step therefore cannot trigger this prompt. Error 61 is the Visual Basic
                    ' "Disk full" error, and Retry jumps back to re-save the same file.
                    On Error Resume Next
                    ' The first save writes the form as Aspose.Words converts it. The file is
                    ' reopened as a PDF next and overwritten at the end, once pages have been
                    ' added.
                    ADoc.Save(QjPath & "\" & QjName & "_BDCQJDCB.pdf", Aspose.Words.SaveFormat.Pdf)
                    If Err.Number = 61 Then
                        MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                        If MsgRet = MsgBoxResult.Retry Then
                            GoTo SavedocTop
                        Else
                            Return Nothing
                        End If
                    End If
                    ' SaveErr stays Nothing when the save raised no error, so the Throw runs only
                    ' for failures other than the handled disk-full case.
                    SaveErr = Err.GetException()
                    On Error GoTo 0
                    If SaveErr IsNot Nothing Then Throw SaveErr

                    ADoc = Nothing
                    ' Reopening the saved file gives an Aspose.Pdf document whose pages can be
                    ' inserted and deleted.
                    Mydoc = New Aspose.Pdf.Document(QjPath & "\" & QjName & "_BDCQJDCB.pdf")

                    Me.Text = Me.Tag & "：2/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' When the form contains the house survey table, its last page moves into
                    ' _FWDCB.pdf. The page is inserted before the single page of Blank.pdf, and
                    ' that blank, now page 2, is deleted. The survey PDF is then re-saved without
                    ' the moved page.
                    If hasHouseSurvey Then
                        Dim Mydocc As Aspose.Pdf.Document
                        Mydocc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                        ' Page is taken from the last page of the survey PDF before that page is
                        ' deleted from Mydoc.
                        Page = Mydoc.Pages(Mydoc.Pages.Count)
                        Mydocc.Pages.Insert(1, Page)
                        Mydocc.Pages.Delete(2)
                        ' From here to On Error GoTo 0, errors are passed over with no disk-full
                        ' prompt. This covers saving _FWDCB.pdf, deleting the moved page and
                        ' re-saving the survey PDF.
                        On Error Resume Next
                        Mydocc.Save(QjPath & "\" & QjName & "_FWDCB.pdf")
                        Mydoc.Pages.Delete(Mydoc.Pages.Count)
                        Mydoc.Save(QjPath & "\" & QjName & "_BDCQJDCB.pdf")
                    Else
                        On Error Resume Next
                        ' Without the house table, Blank.pdf is copied under the (无房) name, so the
                        ' folder still holds a file for this slot. A copy error is passed over.
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_FWDCB(无房).pdf")
                    End If
                    On Error GoTo 0

                    ' Page size is read after the FWDCB split. Every image page created later for
                    ' this parcel, in every output file, uses this width and height.
                    ww = Mydoc.PageInfo.Width
                    hh = Mydoc.PageInfo.Height
                    ' Path0 is DbFolder(11) with its trailing separator. The image is picked by exact
                    ' name: QjName.jpg first, then QjName.jpeg. An empty DbFolder(11), (12) or (13)
                    ' gives no page, like one without that form's file.
                    Dim Path0 As String = DbFolder(11) & IO.Path.DirectorySeparatorChar
                    Dim Tmpr As String = ""
                    ' Dir returns only the file name when the file exists, or an empty string.
                    ' Tmpr is therefore joined back onto Path0 before loading.
                    Tmpr = Dir(Path0 & QjName & ".jpg")
                    If Tmpr = "" Then Tmpr = Dir(Path0 & QjName & ".jpeg")
                    Dim imgStamp As Object = Nothing
                    If Tmpr <> "" Then
                        imgStamp = New Aspose.Pdf.ImageStamp(Path0 & Tmpr)
                        ' Insert(codex) places a new empty page at that position and moves the
                        ' page there, and every later page, down by one.
                        Page = Mydoc.Pages.Insert(codex)
                        Page.SetPageSize(ww, hh)

                        ' A landscape image is turned to fill the portrait page. On a 595×842 page,
                        ' a 3000×2000 image gets a stamp of 842×595 rotated 270 degrees.
                        imageWidth = imgStamp.Width
                        imageHeight = imgStamp.Height
                        ' Zero margins let the stamp cover the full page.
                        Mydoc.Pages(codex).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                        imgStamp.Background = False
                        ' The stamp id is set to the current page count, so the ids differ as
                        ' pages are added.
                        imgStamp.setStampId(Mydoc.Pages.Count)

                        ' Only a strictly wider image is rotated. A square image is stretched to
                        ' ww by hh without rotation.
                        If imageWidth > imageHeight Then
                            imgStamp.Width = hh
                            imgStamp.Height = ww

                            imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            imgStamp.Width = ww
                            imgStamp.Height = hh
                        End If
                        Mydoc.Pages(codex).AddStamp(imgStamp)
                        ' codex moves past the image page, so the DbFolder(12) PDF goes right
                        ' after it.
                        codex += 1
                    End If

                    Path0 = DbFolder(12) & IO.Path.DirectorySeparatorChar
                    Tmpr = Dir(Path0 & QjName & ".pdf")
                    If Tmpr <> "" Then
                        ' The DbFolder(12) PDF is matched by the exact name QjName.pdf.
                        Mydoc2 = New Aspose.Pdf.Document(Path0 & Tmpr)
                        Page = Mydoc2.Pages
                        ' The whole PDF named QjName.pdf from DbFolder(12) goes in at codex. codex
                        ' then moves past all its pages so later inserts follow it.
                        Mydoc.Pages.Insert(codex, Page)
                        ' For example, codex 4 and a two-page DbFolder(12) PDF put its pages at 4
                        ' and 5 and leave codex at 6.
                        codex = codex + Mydoc2.Pages.Count
                        If dtDoc And Not hasBoundaryNote Then  '共有文档木有界址说明表，当有共有信息时，顶替界址说明表所在页
                            ' The 说明 document is inserted only when the DbFolder(12) PDF was
                            ' found. Otherwise the form has no substitute page.
                            If Not (DocSay Is Nothing) Then
                                Page = DocSay.Pages
                                Mydoc.Pages.Insert(codex, Page)
                                ' The 说明 pages go right after the DbFolder(12) pages, and codex
                                ' moves past them as well.
                                codex = codex + DocSay.Pages.Count
                            End If
                        End If
                    End If

                    ' When the form has its own 界址说明表, codex steps over that page so the next
                    ' image lands after it.
                    QjIndex = InStr(strBody, "界址说明表")
                    If QjIndex <> 0 Then
                        codex = codex + 1
                    End If

                    Path0 = DbFolder(13) & IO.Path.DirectorySeparatorChar
                    ' DbFolder(13) uses the same exact-name rule as DbFolder(11): QjName.jpg
                    ' first, then QjName.jpeg.
                    Tmpr = Dir(Path0 & QjName & ".jpg")
                    If Tmpr = "" Then Tmpr = Dir(Path0 & QjName & ".jpeg")

                    If Tmpr <> "" Then
                        imgStamp = New Aspose.Pdf.ImageStamp(Path0 & Tmpr)
                        Page = Mydoc.Pages.Insert(codex)
                        Page.SetPageSize(ww, hh)

                        imageWidth = imgStamp.Width
                        imageHeight = imgStamp.Height
                        Mydoc.Pages(codex).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                        imgStamp.Background = False
                        imgStamp.setStampId(Mydoc.Pages.Count)

                        If imageWidth > imageHeight Then
                            imgStamp.Width = hh
                            imgStamp.Height = ww

                            imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            imgStamp.Width = ww
                            imgStamp.Height = hh
                        End If
                        Mydoc.Pages(codex).AddStamp(imgStamp)
                        ' The image replaces the form page that was at this position. For example,
                        ' inserting at 6 moves the old page 6 to 7, codex becomes 7, and page 7 is
                        ' removed.
                        codex = codex + 1
                        Mydoc.Pages.Delete(codex)
                    End If

                    ' Shared-document pages always go at the very end of the survey PDF.
                    If dtDoc Then
                        If Not (DocCom Is Nothing) Then
                            Page = DocCom.Pages
                            ' Pages.Count + 1 appends the shared-document pages after the current
                            ' last page.
                            BFCom = Mydoc.Pages.Insert(Mydoc.Pages.Count + 1, Page)
                        End If
                    End If

' The edited survey PDF replaces the first save under the same name. Retry at the disk-full prompt
' repeats only this save.
SavedocBottom:
                    On Error Resume Next
                    Mydoc.Save(QjPath & "\" & QjName & "_BDCQJDCB.pdf")
                    If Err.Number = 61 Then
                        MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                        If MsgRet = MsgBoxResult.Retry Then
                            GoTo SavedocBottom
                        Else
                            Return Nothing
                        End If
                    End If
                    SaveErr = Err.GetException()
                    On Error GoTo 0
                    If SaveErr IsNot Nothing Then Throw SaveErr

                    Mydoc = Nothing
                    ' Image-only outputs start from Blank.pdf and insert pages from position 1
                    ' upward, so the original blank page stays last. It is removed only when
                    ' something was inserted. Otherwise the blank page itself is saved as the
                    ' placeholder.
                    Mydoc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                    Dim fBdj As Integer = 0
                    ' fBdj is the last index of legalRepFiles. An empty DbFolder(9) makes it -1,
                    ' and no page is added from it.
                    fBdj = legalRepFiles.GetUpperBound(0)
                    ' codex starts at 1 and grows with each insert, so pages appear in list order
                    ' ahead of the blank page.
                    codex = 1

                    pagesAdded = False

                    Me.Text = Me.Tag & "：3/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' Every file of DbFolder(9) is tested, and each match adds its own page, so
                    ' one parcel can get several images.
                    For QjIndex2 = 0 To fBdj
                        Tmpr = legalRepFiles(QjIndex2)
                        ' The match is a substring of the file name, so a longer number that
                        ' contains QjName also matches; for example, QjName "1001" matches
                        ' "11001.jpg".
                        If InStr(IO.Path.GetFileName(Tmpr), QjName) Then
                            imgStamp = New Aspose.Pdf.ImageStamp(Tmpr)
                            Page = Mydoc.Pages.Insert(codex)
                            Page.SetPageSize(ww, hh)

                            imageWidth = imgStamp.Width
                            imageHeight = imgStamp.Height
                            Mydoc.Pages(codex).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                            imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                            imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                            imgStamp.Background = False
                            imgStamp.setStampId(Mydoc.Pages.Count)

                            If imageWidth > imageHeight Then
                                imgStamp.Width = hh
                                imgStamp.Height = ww

                                imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                            Else
                                imgStamp.Width = ww
                                imgStamp.Height = hh
                            End If
                            Mydoc.Pages(codex).AddStamp(imgStamp)
                            codex += 1
                            ' pagesAdded tells the save step below that the trailing Blank.pdf
                            ' page must go.
                            pagesAdded = True
                        End If
                        Application.DoEvents()
                    Next

                    fBdj = Bh11.GetUpperBound(0)
                    For QjIndex2 = 0 To fBdj
                        Tmpr = Bh11(QjIndex2)
                        ' The Word files in Bh11 are matched by the same substring rule, and their
                        ' pages go after the DbFolder(9) images.
                        If InStr(IO.Path.GetFileName(Tmpr), QjName) Then
                            ' Each matching Word document is converted through Tmp.pdf in LOut,
                            ' which is overwritten for every match.
                            ADoc = New Aspose.Words.Document(Tmpr)
                            ADoc.Save(LOut.Text & "\Tmp.pdf", Aspose.Words.SaveFormat.Pdf)
                            ADoc = Nothing
                            Mydoc2 = New Aspose.Pdf.Document(LOut.Text & "\Tmp.pdf")
                            Page = Mydoc2.Pages
                            Mydoc.Pages.Insert(codex, Page)
                            ' codex moves past all pages of the converted document, so several
                            ' matching documents follow one another in list order.
                            codex += Mydoc2.Pages.Count
                            pagesAdded = True
                        End If
                        Application.DoEvents()
                    Next
                    Err.Clear()
                    If pagesAdded Then
                        Mydoc.Pages.Delete(Mydoc.Pages.Count)
                    End If
SaveZjrzmzl:
                    On Error Resume Next
                    ' The saved file holds the DbFolder(9) images followed by the DbFolder(14)
                    ' documents. The disk-full retry works as for the survey PDF.
                    Mydoc.Save(QjPath & "\" & QjName & "_ZJRZMZL.pdf")
                    If Err.Number = 61 Then
                        MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                        If MsgRet = MsgBoxResult.Retry Then
                            GoTo SaveZjrzmzl
                        Else
                            Return Nothing
                        End If
                    End If
                    SaveErr = Err.GetException()
                    On Error GoTo 0
                    If SaveErr IsNot Nothing Then Throw SaveErr
                    Mydoc = Nothing

                    codex = 1

                    Me.Text = Me.Tag & "：4/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    fBdj = bh5.GetUpperBound(0)
                    ' The folder part is cut from the first listing entry. For example, bh5(0)
                    ' "D:\c\03\a.pdf" gives Path0 "D:\c\03\", and an entry made of the folder plus
                    ' "\" gives the same.
                    QjIndex = InStrRev(bh5(0), "\")
                    Path0 = Strings.Left(bh5(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".pdf")
                    If Tmpr <> "" Then
LoopDdjs:
                        On Error Resume Next
                        ' The DbFolder(2) file named QjName.pdf is copied unchanged. A copy
                        ' failure other than disk full is raised again below.
                        FileCopy(Path0 & Tmpr, QjPath & "\" & QjName & "_TDDJSQS.pdf")
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo LoopDdjs
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    Else
                        ' This placeholder copy runs without On Error, so a failure here leaves
                        ' the method as an exception.
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_TDDJSQS(空白).pdf")
                    End If

                    ' TmpDoc.pdf is generated from DbFolder(0) once per case folder and then
                    ' shared by every parcel in that folder. applicationConverted is reset at the top of each
                    ' case folder so the next folder converts its own document.
                    If Not applicationConverted Then
                        ' Dir with "*.doc" is tried first, and "*.docx" only if that finds
                        ' nothing. The first name returned is the one converted.
                        Dim tmpstr As String = ""
                        tmpstr = Dir(DbFolder(0) & "\*.doc")
                        If tmpstr = "" Then tmpstr = Dir(DbFolder(0) & "\*.docx")
                        ADoc = New Aspose.Words.Document(DbFolder(0) & "\" & tmpstr)
                        ' Every parcel of the case folder reads TmpDoc.pdf, which is deleted after
                        ' the last parcel.
                        ADoc.Save(LOut.Text & "\TmpDoc.pdf", Aspose.Words.SaveFormat.Pdf)
                        applicationConverted = True
                    End If

                    Me.Text = Me.Tag & "：5/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    Mydoc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                    ' Mydoc2 is reloaded from TmpDoc.pdf for every parcel, so it reflects any save
                    ' made after an earlier match.
                    Mydoc2 = New Aspose.Pdf.Document(LOut.Text & "\TmpDoc.pdf")

                    Dim DocComPageCount,
                        DocComPageIndex As Long, DocComRead As String
                    ' DocComPageCount is the page count of the converted application. The Step 2
                    ' loop visits pages 1, 3, 5 and so on up to it.
                    DocComPageCount = Mydoc2.Pages.Count
                    DocComRead = ""
                    ' The combined application PDF holds two pages per parcel, each pair starting
                    ' on an odd page. Both pages of the first pair whose first page contains
                    ' QjName are copied. The first page of every pair must have a following page.
                    For DocComPageIndex = 1 To DocComPageCount Step 2
                        ' CurBh records the used pair starts as ",n,". Each pair is taken only
                        ' once per case folder. The surrounding commas keep ",1," from matching
                        ' inside ",11,".
                        If InStr(CurBh, "," & DocComPageIndex & ",") = 0 Then
                            Dim abs As New Aspose.Pdf.Text.TextAbsorber()
                            ' TextAbsorber reads the text of the first page of the pair only, so
                            ' QjName must appear on that page.
                            Mydoc2.Pages(DocComPageIndex).Accept(abs)
                            DocComRead = abs.Text
                            If InStr(DocComRead, QjName) Then
                                ' For example, once the pairs starting at 1 and 3 are used, CurBh
                                ' is ",1,,3,", and the next parcel skips those two pairs and tests
                                ' from page 5 on.
                                CurBh = CurBh & "," & DocComPageIndex & ","
                                Mydoc.Pages.Insert(1, Mydoc2.Pages(DocComPageIndex))
                                Mydoc.Pages.Insert(2, Mydoc2.Pages(DocComPageIndex + 1))
                                ' After two inserts the Blank.pdf page has moved to position 3. If
                                ' no page matches QjName, Mydoc stays a copy of Blank.pdf and that
                                ' is what gets saved.
                                Mydoc.Pages.Delete(3)
                                ' After a match, Mydoc2 is written back to TmpDoc.pdf, which the
                                ' next parcel reloads.
                                Mydoc2.Save(LOut.Text & "\TmpDoc.pdf")
                                Mydoc2 = Nothing
                                Exit For
                            End If
                        End If
                        Application.DoEvents()
                    Next

SavebdcdjtopA:
                    On Error Resume Next
                    ' _BDCDJSQS.pdf is written for every parcel, whether or not an application
                    ' page matched.
                    Mydoc.Save(QjPath & "\" & QjName & "_BDCDJSQS.pdf")
                    If Err.Number = 61 Then
                        MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                        If MsgRet = MsgBoxResult.Retry Then
                            GoTo SavebdcdjtopA
                        Else
                            Return Nothing
                        End If
                    End If
                    SaveErr = Err.GetException()
                    On Error GoTo 0
                    If SaveErr IsNot Nothing Then Throw SaveErr

                    DocComRead = ""

                    QjIndex = InStrRev(Bh10(0), "\")
                    ' Path0 is the folder of Bh10(0), which lists DbFolder(10). When that listing
                    ' found no spreadsheet, Bh10(0) is empty and Path0 is empty too.
                    Path0 = Strings.Left(Bh10(0), QjIndex)
                    Me.Text = Me.Tag & "：6/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' The spreadsheet is matched by a name starting with QjName, .xls first and
                    ' then .xlsx. The whole workbook is saved as PDF.
                    Tmpr = Dir(Path0 & QjName & "*.xls")
                    If Tmpr = "" Then Tmpr = Dir(Path0 & QjName & "*.xlsx")
                    If Not Tmpr = "" Then
                        Dim wbtop As Aspose.Cells.Workbook = New Aspose.Cells.Workbook(Path0 & Tmpr)
SavejzdbA:
                        On Error Resume Next
                        wbtop.Save(QjPath & "\" & QjName & "_JZDB.pdf", Aspose.Cells.SaveFormat.Pdf)
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo SavejzdbA
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    End If

                    Me.Text = Me.Tag & "：7/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    QjIndex = InStrRev(Bh7(0), "\")
                    Path0 = Strings.Left(Bh7(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".jpg")
                    If Tmpr = "" Then Tmpr = Dir(Path0 & QjName & ".jpeg")
                    ' Without a matching image, no _SJD.pdf is written at all. This slot gets no
                    ' placeholder file.
                    If Tmpr <> "" Then

                        ' Each image-only output starts from a fresh copy of Blank.pdf loaded from
                        ' the executable folder.
                        Mydoc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                        imgStamp = New Aspose.Pdf.ImageStamp(Path0 & Tmpr)
                        Page = Mydoc.Pages.Insert(1)
                        Page.SetPageSize(ww, hh)

                        imageWidth = imgStamp.Width
                        imageHeight = imgStamp.Height
                        Mydoc.Pages(1).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                        imgStamp.Background = False
                        imgStamp.setStampId(1)

                        If imageWidth > imageHeight Then
                            imgStamp.Width = hh
                            imgStamp.Height = ww

                            imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            imgStamp.Width = ww
                            imgStamp.Height = hh
                        End If
                        Mydoc.Pages(1).AddStamp(imgStamp)
                        ' Removes the Blank.pdf base page, which the insert at 1 pushed to the
                        ' end.
                        Mydoc.Pages.Delete(Mydoc.Pages.Count)
SaveSjd:
                        On Error Resume Next
                        Mydoc.Save(QjPath & "\" & QjName & "_SJD.pdf")
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo SaveSjd
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    End If

                    Me.Text = Me.Tag & "：8/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' The DbFolder(1) PDF named exactly QjName.pdf is copied unchanged as
                    ' _FCFHT.pdf.
                    QjIndex = InStrRev(Bh1Pdf(0), "\")
                    Path0 = Strings.Left(Bh1Pdf(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".pdf")
                    If Tmpr <> "" Then
LoopFcfht:
                        On Error Resume Next
                        FileCopy(Path0 & Tmpr, QjPath & "\" & QjName & "_FCFHT.pdf") '房产房屋
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo LoopFcfht
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    Else
                        On Error Resume Next
                        ' Errors of this placeholder copy are passed over.
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_FCFHT(空白).pdf")
                        On Error GoTo 0
                    End If

                    Me.Text = Me.Tag & "：9/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' DbFolder(8) images become _QY.pdf with the same one-page build as _SJD.pdf.
                    ' A missing image gives a (空白) placeholder instead.
                    QjIndex = InStrRev(Tmpbh3(0), "\")
                    Path0 = Strings.Left(Tmpbh3(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".jpg")
                    If Tmpr = "" Then Tmpr = Dir(Path0 & QjName & ".jpeg")
                    If Tmpr <> "" Then

                        Mydoc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                        imgStamp = New Aspose.Pdf.ImageStamp(Path0 & Tmpr)
                        Page = Mydoc.Pages.Insert(1)
                        Page.SetPageSize(ww, hh)

                        imageWidth = imgStamp.Width
                        imageHeight = imgStamp.Height
                        Mydoc.Pages(1).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                        imgStamp.Background = False
                        imgStamp.setStampId(1)

                        If imageWidth > imageHeight Then
                            imgStamp.Width = hh
                            imgStamp.Height = ww

                            imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            imgStamp.Width = ww
                            imgStamp.Height = hh
                        End If
                        Mydoc.Pages(1).AddStamp(imgStamp)
                        Mydoc.Pages.Delete(Mydoc.Pages.Count)
SaveQy:
                        On Error Resume Next
                        Mydoc.Save(QjPath & "\" & QjName & "_QY.pdf")
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo SaveQy
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    Else
                        On Error Resume Next
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_QY(空白).pdf")
                        On Error GoTo 0
                    End If

                    Me.Text = Me.Tag & "：10/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' DbFolder(6) images become _ZJWJ.pdf in the same one-page way, with a (空白)
                    ' placeholder when none matches.
                    QjIndex = InStrRev(tmpcq(0), "\")
                    Path0 = Strings.Left(tmpcq(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".jpg")
                    If Tmpr = "" Then Tmpr = Dir(Path0 & QjName & ".jpeg")
                    If Tmpr <> "" Then

                        Mydoc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                        imgStamp = New Aspose.Pdf.ImageStamp(Path0 & Tmpr)
                        Page = Mydoc.Pages.Insert(1)
                        Page.SetPageSize(ww, hh)

                        imageWidth = imgStamp.Width
                        imageHeight = imgStamp.Height
                        Mydoc.Pages(1).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                        imgStamp.Background = False
                        imgStamp.setStampId(1)

                        If imageWidth > imageHeight Then
                            imgStamp.Width = hh
                            imgStamp.Height = ww

                            imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            imgStamp.Width = ww
                            imgStamp.Height = hh
                        End If
                        Mydoc.Pages(1).AddStamp(imgStamp)
                        Mydoc.Pages.Delete(Mydoc.Pages.Count)
SaveZjwj:
                        On Error Resume Next
                        Mydoc.Save(QjPath & "\" & QjName & "_ZJWJ.pdf") '证件文件复印件
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo SaveZjwj
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    Else
                        On Error Resume Next
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_ZJWJ(空白).pdf")
                        On Error GoTo 0
                    End If

                    ' The DbFolder(4) PDF named QjName.pdf is copied unchanged as _ZDT.pdf.
                    QjIndex = InStrRev(BdcZT(0), "\")
                    Path0 = Strings.Left(BdcZT(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".pdf")
                    If Tmpr <> "" Then
LoopBdct:
                        On Error Resume Next
                        FileCopy(Path0 & Tmpr, QjPath & "\" & QjName & "_ZDT.pdf") '不动产证地籍图与宗地图
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo LoopBdct
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    Else
                        On Error Resume Next
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_ZDT(空白).pdf")
                        On Error GoTo 0
                    End If

                    Me.Text = Me.Tag & "：12/12;" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    ' The DbFolder(5) PDF named QjName.pdf is copied unchanged as _FWQSJXSYT.pdf.
                    QjIndex = InStrRev(BdcZT_zd(0), "\")
                    Path0 = Strings.Left(BdcZT_zd(0), QjIndex)
                    Tmpr = Dir(Path0 & QjName & ".pdf")
                    If Tmpr <> "" Then
LoopFwsjxsy:
                        On Error Resume Next
                        FileCopy(Path0 & Tmpr, QjPath & "\" & QjName & "_FWQSJXSYT.pdf")
                        If Err.Number = 61 Then
                            MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If MsgRet = MsgBoxResult.Retry Then
                                GoTo LoopFwsjxsy
                            Else
                                Return Nothing
                            End If
                        End If
                        SaveErr = Err.GetException()
                        On Error GoTo 0
                        If SaveErr IsNot Nothing Then Throw SaveErr
                    Else
                        On Error Resume Next
                        FileCopy(exeFolder & "\Blank.pdf", QjPath & "\" & QjName & "_FWQSJXSYT(空白).pdf")
                        On Error GoTo 0
                    End If

                    Application.DoEvents()
                Next

                ' Temporary files are removed after all parcels of the case folder. Errors are
                ' passed over because a file may never have been created; for example, Tmp.pdf
                ' exists only when a Word document matched.
                On Error Resume Next
                Kill(LOut.Text & "\Tmp.pdf")
                On Error Resume Next
                Kill(LOut.Text & "\TmpDoc.pdf")
                If dtDoc Then
                    On Error Resume Next
                    Kill(LOut.Text & "\Com.pdf")
                    On Error Resume Next
                    Kill(LOut.Text & "\Say.pdf")
                    DocCom = Nothing
                    DocSay = Nothing
                End If
                On Error GoTo 0

            Else

                ' In standard mode the twelve subfolders map by position. 0 holds the survey
                ' forms, 1 the _ZDT PDFs and 2 the _FCFHT PDFs. 3, 7, 8 and 9 hold images for
                ' survey pages. 4 and 11 hold images for _ZJWJ, 5 for _QY, 6 files for _JZDB, and
                ' 10 per-parcel image folders for _ZJRZMZL.
                Dim bh1() As String
                bh1 = System.IO.Directory.GetFiles(DbFolder(0))
                Dim bh2a() As String
                bh2a = System.IO.Directory.GetFiles(DbFolder(1))
                Dim bh3() As String
                bh3 = System.IO.Directory.GetFiles(DbFolder(2))
                Dim bh3img() As String
                bh3img = System.IO.Directory.GetFiles(DbFolder(3))
                Dim bh2img() As String
                bh2img = System.IO.Directory.GetFiles(DbFolder(4))
                Dim bh4() As String
                bh4 = System.IO.Directory.GetFiles(DbFolder(5))
                Dim bh4_zd() As String
                bh4_zd = System.IO.Directory.GetFiles(DbFolder(6))
                Dim bh6() As String
                bh6 = System.IO.Directory.GetFiles(DbFolder(7))
                Dim bh7() As String
                bh7 = System.IO.Directory.GetFiles(DbFolder(8))
                Dim bh10() As String
                bh10 = System.IO.Directory.GetFiles(DbFolder(9))
                Dim bh8() As String
                bh8 = System.IO.Directory.GetDirectories(DbFolder(10))
                Dim bh11() As String
                bh11 = System.IO.Directory.GetFiles(DbFolder(11))

                Dim FileMax As Integer
                ' Forms come from DbFolder(0) here. The same cap of two forms applies unless MyVLD
                ' is True.
                FileMax = bh1.GetUpperBound(0)
                If FileMax > 1 And Not MyVLD Then
                    FileMax = 1
                End If

                Dim codex, codex2 As Integer
                Dim codex3, codex4 As Integer
                Dim imgStamp As Aspose.Pdf.ImageStamp
                Dim imgObj As Object
                Dim ExtName As String
                Dim bh2img1() As String
                For FileIndex = 0 To FileMax
                    If ShutMe Then
                        Exit For
                    End If
                    ' This caption has no step count, only the form and case-folder positions; for
                    ' example "Main：2/2之3/5".
                    Me.Text = Me.Tag & "：" & FileIndex + 1 & "/" & FileMax + 1 & "之" & bhIndex + 1 & "/" & TmpIndex + 1

                    Application.DoEvents()
                    QjPath = bh1(FileIndex)
                    Dim ADoc As Aspose.Words.Document = New Aspose.Words.Document(QjPath)
                    QjName = IO.Path.GetFileNameWithoutExtension(QjPath)
                    Dim strBody As String = ADoc.Document.Range.Text
                    QjIndex = InStr(strBody, "使用权")
                    ' Standard mode keeps the whole file name as QjName. bdczmc is cut two
                    ' characters before 权利人类型 within the 10 characters after 使用权. If 权利人类型 is not
                    ' inside that window, Left receives -2.
                    Dim bdczmc As String = Mid(strBody, QjIndex + 4, 10)
                    QjIndex = InStr(bdczmc, "权利人类型")
                    bdczmc = Strings.Left(bdczmc, QjIndex - 2)
                    ' As in ChMode2 mode, the output folder is the form name, an underscore and
                    ' the cut text, and it is reused if it already exists.
                    IO.Directory.CreateDirectory(qjtmp & "\" & QjName & "_" & bdczmc)

                    QjIndex = InStr(strBody, "界址标示表")
                    Dim QjIndex2 As Integer
                    QjIndex2 = InStrRev(strBody, "界址标示表")
                    ' bh2kb shifts every fixed insert and delete position in the survey PDF by one
                    ' when 界址标示表 appears twice.
                    twoBoundaryTables = (QjIndex <> QjIndex2)
                    If twoBoundaryTables Then
                        bh2kb = 1
                    Else
                        bh2kb = 0
                    End If

                    QjPath = qjtmp & "\" & QjName & "_" & bdczmc
LoopdcbA:
                    On Error Resume Next
                    ' The disk-full retry works as in ChMode2 mode, repeating only this save.
                    ADoc.Save(QjPath & "\" & QjName & "_BDCQJDCB.pdf", Aspose.Words.SaveFormat.Pdf)
                    If Err.Number = 61 Then
                        MsgRet = MsgBox("输出目录所在磁盘空间不足，请释放空间后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                        If MsgRet = MsgBoxResult.Retry Then
                            GoTo LoopdcbA
                        Else
                            Return Nothing
                        End If
                    End If
                    SaveErr = Err.GetException()
                    On Error GoTo 0
                    If SaveErr IsNot Nothing Then Throw SaveErr
                    ADoc = Nothing

                    Mydoc = New Aspose.Pdf.Document(QjPath & "\" & QjName & "_BDCQJDCB.pdf")
                    ' Page size is read straight after the first save, before any page is
                    ' inserted.
                    ww = Mydoc.PageInfo.Width
                    hh = Mydoc.PageInfo.Height
                    ' A blank page at 4+bh2kb is the slot for the first image. Deeper image sets
                    ' are tried only after the level above matched, and the first match at each
                    ' level jumps to LoopSjsf.
                    Page = Mydoc.Pages.Insert(4 + bh2kb)
                    Page.SetPageSize(ww, hh)

                    ' The first DbFolder(7) file whose name matches QjName is stamped on the new
                    ' blank page.
                    For codex = 0 To bh6.GetUpperBound(0)
                        Application.DoEvents()
                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh6(codex))
                        ' Or combines an InStr position with a Boolean bitwise, and any nonzero
                        ' result counts as a match. With QjName "1001", "1001", "1001_a" and
                        ' "21001_b" match, while "10010" does not.
                        If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then
                            imgStamp = New Aspose.Pdf.ImageStamp(bh6(codex))
                            imageWidth = imgStamp.Width
                            imageHeight = imgStamp.Height
                            Mydoc.Pages(4 + bh2kb).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                            imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                            imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                            imgStamp.Background = False
                            imgStamp.setStampId(Mydoc.Pages.Count)

                            If imageWidth > imageHeight Then
                                imgStamp.Width = hh
                                imgStamp.Height = ww

                                imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                            Else
                                imgStamp.Width = ww
                                imgStamp.Height = hh
                            End If
                            Mydoc.Pages(4 + bh2kb).AddStamp(imgStamp)

                            ' A matching DbFolder(8) image gets a new page at 5+bh2kb, right after
                            ' the DbFolder(7) page.
                            For codex2 = 0 To bh7.GetUpperBound(0)
                                Application.DoEvents()
                                QjPath2 = IO.Path.GetFileNameWithoutExtension(bh7(codex2))
                                If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then

                                    imgStamp = New Aspose.Pdf.ImageStamp(bh7(codex2))
                                    Page = Mydoc.Pages.Insert(5 + bh2kb)
                                    Page.SetPageSize(ww, hh)
                                    imageWidth = imgStamp.Width
                                    imageHeight = imgStamp.Height
                                    Mydoc.Pages(5 + bh2kb).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                                    imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                                    imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                                    imgStamp.Background = False
                                    imgStamp.setStampId(Mydoc.Pages.Count)

                                    If imageWidth > imageHeight Then
                                        imgStamp.Width = hh
                                        imgStamp.Height = ww

                                        imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                                    Else
                                        imgStamp.Width = ww
                                        imgStamp.Height = hh
                                    End If
                                    Mydoc.Pages(5 + bh2kb).AddStamp(imgStamp)
                                    ' A matching DbFolder(9) image goes on a new page at 7+bh2kb.
                                    For codex3 = 0 To bh10.GetUpperBound(0)
                                        Application.DoEvents()
                                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh10(codex3))
                                        If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then
                                            imgStamp = New Aspose.Pdf.ImageStamp(bh10(codex3))
                                            Page = Mydoc.Pages.Insert(7 + bh2kb)
                                            Page.SetPageSize(ww, hh)

                                            imageWidth = imgStamp.Width
                                            imageHeight = imgStamp.Height
                                            Mydoc.Pages(7 + bh2kb).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                                            imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                                            imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                                            imgStamp.Background = False
                                            imgStamp.setStampId(Mydoc.Pages.Count)

                                            If imageWidth > imageHeight Then
                                                imgStamp.Width = hh
                                                imgStamp.Height = ww

                                                imgStamp.Rotate = Aspose.Pdf.Rotation.on270
                                            Else
                                                imgStamp.Width = ww
                                                imgStamp.Height = hh
                                            End If
                                            Mydoc.Pages(7 + bh2kb).AddStamp(imgStamp)
                                            ' A matching DbFolder(3) image goes on a new page at
                                            ' 10+bh2kb. Reaching this level needs matches in
                                            ' DbFolder(7), (8) and (9).
                                            For codex4 = 0 To bh3img.GetUpperBound(0)
                                                Application.DoEvents()
                                                QjPath2 = IO.Path.GetFileNameWithoutExtension(bh3img(codex4))
                                                If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then
                                                    imgStamp = New Aspose.Pdf.ImageStamp(bh3img(codex4))
                                                    Page = Mydoc.Pages.Insert(10 + bh2kb)
                                                    Page.SetPageSize(ww, hh)

                                                    imageWidth = imgStamp.Width
                                                    imageHeight = imgStamp.Height
                                                    Mydoc.Pages(10 + bh2kb).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                                                    imgStamp.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                                                    imgStamp.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                                                    imgStamp.Background = False
                                                    imgStamp.setStampId(Mydoc.Pages.Count)

                                                    If imageWidth > imageHeight Then
                                                        imgStamp.Width = hh
                                                        imgStamp.Height = ww

                                                        ' Landscape images from DbFolder(3) turn 90 degrees
                                                        ' rather than 270 like the other slots.
                                                        imgStamp.Rotate = Aspose.Pdf.Rotation.on90
                                                    Else
                                                        imgStamp.Width = ww
                                                        imgStamp.Height = hh
                                                    End If
                                                    Mydoc.Pages(10 + bh2kb).AddStamp(imgStamp)
                                                    ' Jumping to LoopSjsf leaves all four nested loops
                                                    ' at once. Every level jumps there after its first
                                                    ' match, whether or not the deeper level matched.
                                                    GoTo LoopSjsf
                                                End If
                                            Next
                                            GoTo LoopSjsf
                                        End If
                                    Next
                                    GoTo LoopSjsf
                                End If
                            Next
                            ' Reached only when no DbFolder(8) file matched. The first DbFolder(7)
                            ' match still ends the search.
                            Exit For
                        End If
                    Next
LoopSjsf:
                    ' Page 8+bh2kb is removed when there is one. Page 9+bh2kb is removed only when at
                    ' least 10+bh2kb pages remain, so with bh2kb 0 a 9-page result loses only page 8.
                    On Error Resume Next
                    Mydoc.Pages.Delete(8 + bh2kb)
                    If Mydoc.Pages.Count >= 10 + bh2kb Then
                        Mydoc.Pages.Delete(9 + bh2kb)
                    End If
                    On Error GoTo 0
                    ' The edited survey PDF is saved over the first save under the same name.
                    Mydoc.Save(QjPath & "\" & QjName & "_BDCQJDCB.pdf")
                    Mydoc = Nothing

                    For codex = 0 To bh3.GetUpperBound(0)
                        Application.DoEvents()
                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh3(codex))
                        If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then
                            On Error Resume Next
                            ' The first matching DbFolder(2) file is copied as _FCFHT.pdf, and
                            ' copy errors are passed over.
                            FileCopy(bh3(codex), QjPath & "\" & QjName & "_FCFHT.pdf")
                            On Error GoTo 0
                            Exit For
                        End If
                    Next

                    For codex = 0 To bh4_zd.GetUpperBound(0)
                        Application.DoEvents()
                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh4_zd(codex))
                        ExtName = IO.Path.GetExtension(bh4_zd(codex))
                        If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then
                            ' The copy keeps the source extension, so _JZDB is not necessarily a
                            ' PDF here.
                            FileCopy(bh4_zd(codex), QjPath & "\" & QjName & "_JZDB" & ExtName)
                            Exit For
                        End If
                    Next

                    For codex = 0 To bh4.GetUpperBound(0)
                        Application.DoEvents()
                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh4(codex))
                        If InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName) Then
                            ' Here the image goes directly onto the single Blank.pdf page, so
                            ' there is no base page to delete afterwards.
                            Mydoc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                            imgObj = New Aspose.Pdf.ImageStamp(bh4(codex))
                            If imgObj Is Nothing Then
                                Exit For
                            End If
                            Page = Mydoc.Pages(1)
                            ' The single Blank.pdf page is resized to the survey page size before
                            ' it is stamped.
                            Page.SetPageSize(ww, hh)

                            imageWidth = imgObj.Width
                            imageHeight = imgObj.Height
                            Mydoc.Pages(1).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                            imgObj.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                            imgObj.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                            imgObj.Background = False
                            imgObj.setStampId(Mydoc.Pages.Count)

                            If imageWidth > imageHeight Then
                                imgObj.Width = hh
                                imgObj.Height = ww

                                imgObj.Rotate = Aspose.Pdf.Rotation.on270
                            Else
                                imgObj.Width = ww
                                imgObj.Height = hh
                            End If
                            Mydoc.Pages(1).AddStamp(imgObj)
                            ' _QY.pdf is written only when a DbFolder(5) file matches. This mode
                            ' writes no placeholder for it.
                            Mydoc.Save(QjPath & "\" & QjName & "_QY.pdf")
                            Mydoc = Nothing

                            Exit For
                        End If
                    Next

                    For codex = 0 To bh2a.GetUpperBound(0)
                        Application.DoEvents()
                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh2a(codex))
                        ExtName = IO.Path.GetExtension(bh2a(codex))
                        ' Only a matching .pdf is copied; the first match wins.
                        If (InStr(QjPath2, QjName & "_") Or (QjPath2 = QjName)) And (ExtName.ToLower = ".pdf") Then
                            On Error Resume Next
                            FileCopy(bh2a(codex), QjPath & "\" & QjName & "_ZDT.pdf") '不动产证地籍图
                            On Error GoTo 0
                            Exit For
                        End If
                    Next

                    ' codex2 is the insert position for the next image page of _ZJRZMZL.pdf. It
                    ' starts at 1 and is never reset inside the loop, because only the first
                    ' matching folder is used.
                    codex2 = 1
                    For codex = 0 To bh8.GetUpperBound(0)
                        Application.DoEvents()
                        QjPath2 = IO.Path.GetFileName(bh8(codex))
                        ' Keeps the leading run of ASCII letters and digits when at least one
                        ' character follows it; "510101001_张三" becomes "510101001". A name made
                        ' only of letters and digits stays whole.
                        QjPath2 = RegularExpressions.Regex.Replace(QjPath2, "([0-9a-zA-Z]+).+", "$1")
                        ' The reduced folder name must contain QjName or equal it. For example,
                        ' folder "510101001_张三" reduces to "510101001", which matches QjName
                        ' "510101001" and also QjName "0101".
                        If InStr(QjPath2, QjName) Or (QjName = QjPath2) Then
                            ' Every file in the matched folder is used, in the order GetFiles
                            ' returns them, and each must load as an image.
                            bh2img1 = System.IO.Directory.GetFiles(bh8(codex))
                            Doc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                            For codex3 = 0 To bh2img1.GetUpperBound(0)
                                Application.DoEvents()
                                imgObj = New Aspose.Pdf.ImageStamp(bh2img1(codex3))
                                If Not imgObj Is Nothing Then
                                    ' Each new page goes in at codex2, so the images keep list
                                    ' order and the Blank.pdf page ends up last.
                                    Page = Doc.pages.insert(codex2)
                                    Page.SetPageSize(ww, hh)

                                    imageWidth = imgObj.Width
                                    imageHeight = imgObj.Height

                                    Doc.Pages(codex2).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                                    imgObj.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                                    imgObj.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                                    imgObj.Background = False
                                    imgObj.setStampId(codex2)

                                    If imageWidth > imageHeight Then
                                        imgObj.Width = hh
                                        imgObj.Height = ww
                                        imgObj.Rotate = Aspose.Pdf.Rotation.on270
                                    Else
                                        imgObj.Width = ww
                                        imgObj.Height = hh
                                    End If
                                    Doc.Pages(codex2).AddStamp(imgObj)

                                    codex2 = codex2 + 1
                                End If
                                imgObj = Nothing
                                Application.DoEvents()
                            Next
                            ' Removes the Blank.pdf base page, which the inserts pushed to the
                            ' end.
                            Doc.Pages.Delete(Doc.Pages.Count)
                            Doc.Save(QjPath & "\" & QjName & "_ZJRZMZL.pdf")

                            Doc = Nothing
                            Application.DoEvents()
                            Exit For
                        End If
                    Next

                    For codex = 0 To bh11.GetUpperBound(0)
                        Application.DoEvents()
                        ' DbFolder(11) files are matched with the same rule. The first match
                        ' becomes the main page of _ZJWJ.pdf.
                        QjPath2 = IO.Path.GetFileNameWithoutExtension(bh11(codex))
                        If InStr(QjPath2, QjName & "_") Or (QjName = QjPath2) Then
                            Doc = New Aspose.Pdf.Document(exeFolder & "\Blank.pdf")
                            imgObj = New Aspose.Pdf.ImageStamp(bh11(codex))
                            ' The DbFolder(11) image is stamped on the single Blank.pdf page
                            ' rather than on a new page.
                            Page = Doc.Pages(Doc.Pages.Count)
                            Page.SetPageSize(ww, hh)

                            imageWidth = imgObj.Width
                            imageHeight = imgObj.Height
                            Doc.Pages(Doc.Pages.Count).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                            imgObj.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                            imgObj.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                            imgObj.Background = False
                            imgObj.setStampId(Doc.Pages.Count)

                            If imageWidth > imageHeight Then
                                imgObj.Width = hh
                                imgObj.Height = ww

                                imgObj.Rotate = Aspose.Pdf.Rotation.on270
                            Else
                                imgObj.Width = ww
                                imgObj.Height = hh
                            End If
                            Doc.Pages(Doc.Pages.Count).AddStamp(imgObj)

                            ' The first matching DbFolder(4) image goes before the DbFolder(11)
                            ' page. _ZJWJ.pdf is saved after the search, so without a matching
                            ' DbFolder(4) image it holds the DbFolder(11) page alone.
                            For codex3 = 0 To bh2img.GetUpperBound(0)
                                Application.DoEvents()
                                QjPath2 = IO.Path.GetFileNameWithoutExtension(bh2img(codex3))
                                If InStr(QjPath2, QjName & "_") Or (QjName = QjPath2) Then
                                    imgObj = New Aspose.Pdf.ImageStamp(bh2img(codex3))
                                    ' Insert(1) puts the DbFolder(4) image before the DbFolder(11)
                                    ' page.
                                    Page = Doc.Pages.insert(1)
                                    Page.SetPageSize(ww, hh)

                                    imageWidth = imgObj.Width
                                    imageHeight = imgObj.Height
                                    Doc.Pages(1).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                                    imgObj.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                                    imgObj.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center

                                    imgObj.Background = False
                                    imgObj.setStampId(Doc.Pages.Count)

                                    If imageWidth > imageHeight Then
                                        imgObj.Width = hh
                                        imgObj.Height = ww

                                        imgObj.Rotate = Aspose.Pdf.Rotation.on270
                                    Else
                                        imgObj.Width = ww
                                        imgObj.Height = hh
                                    End If
                                    Doc.Pages(1).AddStamp(imgObj)
                                    Exit For
                                End If
                            Next
                            Doc.Save(QjPath & "\" & QjName & "_ZJWJ.pdf")
                            Doc = Nothing
                            Application.DoEvents()
                            Exit For
                        End If
                    Next
                Next
            End If
            ' ShutMe is checked at the start of each case folder and each parcel. DoEvents lets
            ' queued UI messages run in between, so stopping takes effect only at those points.
            Application.DoEvents()

        Next
        ' The return value carries no result. The output of the run is the folder tree written
        ' under qjtmp.
        Return Nothing
    End Function

#End Region

End Class
