' Builds one merged PDF per parcel folder from an Excel workbook and the files stored beside it.
' For each parcel subfolder of the input folder (or of each of its subfolders when ChMul is
' checked), it opens workbook TFile inside the TName subfolder, exports every sheet to its own PDF
' in a Pdfs folder next to the executable, and then joins sheets 0 to 7 in a fixed order. Between
' those sheets it adds full-page image stamps of matching scans and a parcel map. The result goes
' into an output tree under LOut.Text or, with ChInSite, next to the workbook. With ChReplace,
' sheets outside a fixed list go through ReplaceSheet and the workbook is saved back; ChFCXX
' extends this to workbooks under TFCXX.
Imports System.Drawing.Printing
Imports System.Management
Imports System.Web
Imports System.IO
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Returns String.Empty at once when folder does not exist, and otherwise returns nothing.
    ''' Parcels are listed from folder, but output folder names are built from LIn.Text and
    ''' LOut.Text.
    ''' </summary>
    Function ExcelToPdfs(ByVal folder As String, Optional ByVal PdfMerge As Boolean = False)
        If Directory.Exists(folder) = False Then
            Return String.Empty
        End If
        Dim ss() As String
        Dim wb As Aspose.Cells.Workbook
        Dim extraLevelTaken As Boolean
        Dim i As Long
        Dim j As Integer
        Dim ccc As Integer
        Dim HcPdf As Integer
        Dim px As String
        Dim px2 As String
        Dim pdfsPath As String
        Dim imageHeight As Integer
        Dim imageWidth As Integer
        Dim one As Aspose.Pdf.Document
        Dim pageHeight As Integer
        Dim pageWidth As Integer
        Dim disitem As Integer
        Dim otherPdf As Aspose.Pdf.Document
        Dim replaceIndex As Integer = 0
        Dim exoption As Aspose.Cells.PdfSaveOptions
        Dim wb1 As Aspose.Cells.Workbook
        Dim worksheet As Aspose.Cells.Worksheet
        Dim SaveErr As Exception
        Me.Tag = Me.Text
        i = 0
        pdfsPath = Path.GetDirectoryName(Application.ExecutablePath)
        ' Each sheet PDF is written here under its sheet name, so same-named sheets of later
        ' parcels overwrite earlier ones. This works because each parcel's merge reads its files
        ' right after exporting them.
        Directory.CreateDirectory(pdfsPath & "\Pdfs")
        Dim vld2 As Boolean
        vld2 = Vld2Test()
        ' Or keeps vld True once it has been set, whatever MyVLD holds later.
        vld = vld Or MyVLD
        px = ""
        Dim upper As Integer = 0
        Dim j2 As Long = 0
        Dim folders() As String
        folders = Nothing
        ss = Nothing
        ' With ChMul, each subfolder of folder is a group whose own subfolders are parcels. If
        ' folder has no subfolders, upper becomes -1 and no group runs. Without ChMul, upper stays
        ' 0 and the outer loop runs once.
        If ChMul.Checked = True Then
            folders = Directory.GetDirectories(folder)
            upper = folders.GetUpperBound(0)
            ' When neither flag is set, only the first group is processed.
            If vld = False And vld2 = False Then
                upper = 0
            End If
        End If
        For disitem = 0 To upper
            If ChMul.Checked = False Then
                ' InStrRev gives the position of the last separator and Mid keeps what follows.
                ' For example, LIn.Text "D:\data\VillageA" with LOut.Text "E:\out" gives
                ' "E:\out\VillageA_Pdfs". With no separator, j is 0 and the whole text is used.
                j = InStrRev(LIn.Text, Path.DirectorySeparatorChar)
                px = LOut.Text & "\" & Mid(LIn.Text, j + 1) & "_Pdfs"
                If ChInSite.Checked = False Then Directory.CreateDirectory(px)
                ss = Directory.GetDirectories(folder)
                j2 = ss.GetUpperBound(0)
            Else
                j = InStrRev(LIn.Text, Path.DirectorySeparatorChar)
                ' For a group "D:\data\VillageA\Group1" this gives "E:\out\VillageA\Group1_Pdfs".
                ' CreateDirectory also makes any missing parent folders.
                px = LOut.Text & "\" & Mid(LIn.Text, j + 1)
                ss = Directory.GetDirectories(folders(disitem))
                j2 = ss.GetUpperBound(0)
                j = InStrRev(folders(disitem), Path.DirectorySeparatorChar)
                px = px & "\" & Mid(folders(disitem), j + 1) & "_Pdfs"
                If ChInSite.Checked = False Then Directory.CreateDirectory(px)
            End If
            If vld = False And vld2 = False Then
                ' When neither flag is set, only parcel indexes 0 to 4 (five parcels) are
                ' processed.
                If j2 > 4 Then j2 = 4
            End If
            extraLevelTaken = False
' If the first parcel folder lacks a TName subfolder but holds subfolders, it is treated as one
' extra level. Its subfolders replace ss and the loop restarts at 0. extraLevelTaken allows this
' only once per top-level folder; a later parcel without TName is skipped.
getNext:
            For i = 0 To j2
                If ChMul.Checked = True Then
                    ' For example, the third of 10 parcels in the second of 3 groups shows
                    ' "3/10；2/3".
                    LST.Text = "状态：地籍资料整理中..." & i + 1 & "/" & j2 + 1 & "；" & disitem + 1 & "/" & upper + 1
                Else
                    LST.Text = "状态：地籍资料整理中..." & i + 1 & "/" & j2 + 1
                End If
                ' Exit For leaves only the parcel loop, so the next group still starts.
                If ShutMe = True Then
                    Exit For
                End If
                Dim sPath As String
                sPath = ss(i) & "\" & TName.Text
                px2 = px
                j = InStrRev(ss(i), Path.DirectorySeparatorChar)
                ' Mid from j keeps the leading separator. A parcel "D:\data\VillageA\P7" therefore
                ' gives "E:\out\VillageA_Pdfs\P7.pdf".
                px2 = px & Mid(ss(i), j) & ".pdf"
                If ChInSite.Checked = True Then
                    Dim dotAt As Integer
                    dotAt = InStrRev(TFile.Text, ".")
                    Dim baseName As String
                    ' With TFile "data.xls", dotAt is 5 and baseName is "data", so the PDF is
                    ' saved as "<parcel>\<TName>\data.pdf". A TFile without a dot makes dotAt 0,
                    ' and Left then throws for a length of -1.
                    baseName = Strings.Left(TFile.Text, dotAt - 1)
                    px2 = ss(i) & "\" & TName.Text & "\" & baseName & ".pdf"
                End If
                If extraLevelTaken = False And i = 0 Then
                    ' Dir returns "" when the TName folder is missing. The check runs only for the
                    ' first parcel of a list.
                    If Dir(sPath, FileAttribute.Directory) = "" And Directory.GetDirectories(ss(i)).Length > 0 Then
                        j = InStrRev(ss(i), Path.DirectorySeparatorChar)
                        Dim lastName As String
                        lastName = Mid(ss(i), j + 1)
                        ss = Directory.GetDirectories(ss(i))
                        j2 = ss.GetUpperBound(0)
                        i = 0
                        sPath = ss(i) & "\" & TName.Text
                        j = InStrRev(LIn.Text, Path.DirectorySeparatorChar)
                        px = LOut.Text & "\" & Mid(LIn.Text, j + 1)
                        ' px is rebuilt from LIn.Text and the intermediate folder's name, so a
                        ' ChMul group segment is not part of it.
                        px = px & "\" & lastName & "_Pdfs"
                        If ChInSite.Checked = False Then Directory.CreateDirectory(px)
                        j = InStrRev(ss(i), Path.DirectorySeparatorChar)
                        px2 = px & Mid(ss(i), j) & ".pdf"
                        If ChInSite.Checked = True Then
                            Dim dotAt As Integer
                            dotAt = InStrRev(TFile.Text, ".")
                            Dim baseName As String
                            baseName = Strings.Left(TFile.Text, dotAt - 1)
                            px2 = ss(i) & "\" & TName.Text & "\" & baseName & ".pdf"
                        End If
                        extraLevelTaken = True
                        GoTo getNext
                    End If
                End If
                Dim sFile As String
                ' Tries TFile first and then the same name with "x" appended, for example
                ' "data.xls" then "data.xlsx". A parcel with neither file is skipped.
                sFile = sPath & "\" & TFile.Text
                If Dir(sFile, FileAttribute.Normal) = "" Then
                    sFile = sPath & "\" & TFile.Text & "x"
                End If
                If Dir(sFile, FileAttribute.Normal) = "" Then
                    Continue For
                End If
                wb = New Aspose.Cells.Workbook(sFile)
                Dim ShCount As Integer
                ShCount = wb.Worksheets.Count
                Dim PdfsCollection As String
                Dim onepdf As String
                PdfsCollection = ""
                onepdf = ""
                Dim saveBack As Boolean = False
                ' Each sheet is copied into a new one-sheet workbook, so it exports alone;
                ' OnePagePerSheet makes it a single PDF page. Every exported path is recorded in
                ' PdfsCollection, one per line.
                For t1 = 0 To ShCount - 1
                    Dim sheetName As String
                    sheetName = wb.Worksheets(t1).Name
                    onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(t1).Name & ".pdf"
                    exoption = New Aspose.Cells.PdfSaveOptions(Aspose.Cells.SaveFormat.Pdf)
                    wb1 = New Aspose.Cells.Workbook
                    exoption.OnePagePerSheet = True
                    worksheet = wb.Worksheets(t1)
                    replaceIndex = -1
                    wb1.Worksheets(0).Copy(worksheet)
                    If ChReplace.Checked = True Then
                        Dim replaceOne As Boolean = False
                        ' InStr tests whether the sheet name occurs inside the space-separated
                        ' list. A name that is part of a listed one, such as "界址", is therefore
                        ' excluded too.
                        If InStr("首页 界址标示表 界址点成果 界址说明表 ", sheetName) = 0 Then
                            replaceIndex = t1
                            ' True when the sheet name occurs within "宅基地信息", for example "宅基地".
                            If InStr("宅基地信息", sheetName) <> 0 Then
                                replaceOne = True
                            End If
                            ReplaceSheet(wb1, replaceOne, wb, replaceIndex, sFile)
                            ' saveBack is overwritten for every replaced sheet, so its final value
                            ' depends on the last sheet replaced.
                            saveBack = replaceIndex >= 0
                        End If
                    End If
                    ' Export happens after replacement, so the PDF shows the replaced content.
                    wb1.Save(onepdf, exoption)
                    PdfsCollection = PdfsCollection & onepdf & vbCrLf
                Next
                If saveBack = True Then
                    wb.Save(sFile)
                End If
                ' Sheet 0 starts the merged document, and the remaining sheets follow in index
                ' order with extra pages between them. If an expected sheet PDF is not listed, the
                ' parcel is left without a merged PDF.
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(0).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                one = New Aspose.Pdf.Document(onepdf)
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(1).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(2).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                Dim gets() As String
                ' Only files directly inside the TName folder are listed; this one list feeds all
                ' three stamp searches and the map search.
                gets = Directory.GetFiles(sPath)
                Dim gets1 As String
                gets1 = ""
                ccc = gets.Length
                ' Walks the list backwards and has no Exit For, so every matching file adds a
                ' page, in reverse list order. The match is on the full path, so the word in a
                ' parent folder name matches every file.
                For HcPdf = ccc - 1 To 0 Step -1
                    gets1 = gets(HcPdf)
                    If InStr(gets1, "界址签章") <> 0 Then
                        ' A copy of sheet 0's PDF is appended as the page that carries the image
                        ' stamp.
                        otherPdf = New Aspose.Pdf.Document(pdfsPath & "\Pdfs\" & wb.Worksheets(0).Name & ".pdf")
                        one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                        Dim funIm1 As Object
                        funIm1 = Nothing
                        funIm1 = New Aspose.Pdf.ImageStamp(gets1)
                        ' funIm1 is typed Object, so these calls are late bound.
                        imageWidth = funIm1.Width
                        imageHeight = funIm1.Height
                        one.Pages(one.Pages.Count).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        funIm1.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        funIm1.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center
                        funIm1.Background = False
                        funIm1.setStampId(one.Pages.Count)
                        ' Page size is taken from the document's PageInfo, not from the appended
                        ' page.
                        pageHeight = one.PageInfo.Height
                        pageWidth = one.PageInfo.Width
                        ' A landscape image is given the page's height as its width and rotated
                        ' 270 degrees to fill the portrait page. For example, a 3000x2000 scan on
                        ' a 595x842 page gets Width 842 and Height 595 before rotation.
                        If imageWidth > imageHeight Then
                            funIm1.Width = pageHeight
                            funIm1.Height = pageWidth
                            funIm1.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            funIm1.Width = pageWidth
                            funIm1.Height = pageHeight
                        End If
                        one.Pages(one.Pages.Count).AddStamp(funIm1)
                    End If
                Next
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(3).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                Dim cadBase As String
                cadBase = ""
                Dim converterRunning As Boolean = False
                ' Only the first file whose name contains 宗地图 is considered. A PDF is appended, a DWG/DXF
                ' is converted first, and any other type adds no map.
                For HcPdf = 0 To ccc - 1 Step 1
                    gets1 = gets(HcPdf)
                    If InStr(Path.GetFileName(gets1), "宗地图") <> 0 Then
                        ' The ".pdf" test looks anywhere in the lowercased path. A matching PDF is
                        ' appended unchanged.
                        If InStr(gets1.ToLower, ".pdf") <> 0 Then
                            otherPdf = New Aspose.Pdf.Document(gets1)
                            one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                            Exit For
                        End If
                        ' The two InStr results are combined with a bitwise Or, and any nonzero
                        ' result counts as True.
                        If InStr(gets1.ToLower, ".dwg") Or InStr(gets1.ToLower, ".dxf") Then
                            j = InStrRev(gets1, ".")
                            ' Left keeps the dot, so "C:\p\宗地图.dwg" gives cadBase "C:\p\宗地图." and
                            ' the converter writes "C:\p\宗地图..pdf". The same path is loaded
                            ' afterwards.
                            cadBase = Strings.Left(gets1, j)
                            ' A failed copy of the converter is passed over; the guard ends after it.
                            If Dir(AppPath & "\CAD2Pdf\DCCAD2Pdf.exe", FileAttribute.Normal) = "" Then
                                ' 判断文件是否存在
                                On Error Resume Next
                                FileCopy(AppPath & "\CAD2Pdf\DCCAD2Pdf.dll", AppPath & "\CAD2Pdf\DCCAD2Pdf.exe")
                                On Error GoTo 0
                            End If
                            ' Show command 0 runs the converter hidden, with CAD2Pdf as its
                            ' working folder.
                            ShellExecute(IntPtr.Zero, "open", "DCCAD2Pdf.exe", " /r /e /f 105" & " /d " & """" & cadBase & ".pdf" & """" & " """ & gets1 & """", AppPath & "\CAD2Pdf", 0)
                            ' Polls until the converter's process is gone, while DoEvents keeps
                            ' the form responsive. If the process is not yet listed at the first
                            ' check, the loop ends at once.
                            Do
                                converterRunning = CheckApplicationIsRunMe("DCCAD2Pdf.exe", False)
                                Application.DoEvents()
                            Loop Until converterRunning = False
                            otherPdf = New Aspose.Pdf.Document(cadBase & ".pdf")
                            one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                Next
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(4).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                ' Stops after the first match from the end, so only the last 调查审核 file in the list
                ' is stamped.
                For HcPdf = ccc - 1 To 0 Step -1
                    gets1 = gets(HcPdf)
                    If InStr(gets1, "调查审核") <> 0 Then
                        otherPdf = New Aspose.Pdf.Document(pdfsPath & "\Pdfs\" & wb.Worksheets(0).Name & ".pdf")
                        one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                        Dim funIm2 As Object
                        funIm2 = Nothing
                        funIm2 = New Aspose.Pdf.ImageStamp(gets1)
                        imageWidth = funIm2.Width
                        imageHeight = funIm2.Height
                        one.Pages(one.Pages.Count).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        funIm2.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        funIm2.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center
                        funIm2.Background = False
                        funIm2.setStampId(one.Pages.Count)
                        pageHeight = one.PageInfo.Height
                        pageWidth = one.PageInfo.Width
                        If imageWidth > imageHeight Then
                            funIm2.Width = pageHeight
                            funIm2.Height = pageWidth
                            funIm2.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            funIm2.Width = pageWidth
                            funIm2.Height = pageHeight
                        End If
                        one.Pages(one.Pages.Count).AddStamp(funIm2)
                        Exit For
                    End If
                Next
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(5).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(6).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                onepdf = pdfsPath & "\Pdfs\" & wb.Worksheets(7).Name & ".pdf"
                If InStr(PdfsCollection, onepdf) = 0 Then Continue For
                otherPdf = New Aspose.Pdf.Document(onepdf)
                one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                ' As above, only the last 指界通知书 file in the list is stamped.
                For HcPdf = ccc - 1 To 0 Step -1
                    gets1 = gets(HcPdf)
                    If InStr(gets1, "指界通知书") <> 0 Then
                        otherPdf = New Aspose.Pdf.Document(pdfsPath & "\Pdfs\" & wb.Worksheets(0).Name & ".pdf")
                        one.Pages.Insert(one.Pages.Count + 1, otherPdf.Pages)
                        Dim funIm3 As Object
                        funIm3 = Nothing
                        funIm3 = New Aspose.Pdf.ImageStamp(gets1)
                        imageWidth = funIm3.Width
                        imageHeight = funIm3.Height
                        one.Pages(one.Pages.Count).PageInfo.Margin = New Aspose.Pdf.MarginInfo(0, 0, 0, 0)
                        funIm3.HorizontalAlignment = Aspose.Pdf.HorizontalAlignment.Center
                        funIm3.VerticalAlignment = Aspose.Pdf.VerticalAlignment.Center
                        funIm3.Background = False
                        funIm3.setStampId(one.Pages.Count)
                        pageHeight = one.PageInfo.Height
                        pageWidth = one.PageInfo.Width
                        If imageWidth > imageHeight Then
                            funIm3.Width = pageHeight
                            funIm3.Height = pageWidth
                            funIm3.Rotate = Aspose.Pdf.Rotation.on270
                        Else
                            funIm3.Width = pageWidth
                            funIm3.Height = pageHeight
                        End If
                        one.Pages(one.Pages.Count).AddStamp(funIm3)
                        Exit For
                    End If
                Next
SavePdf:
                On Error Resume Next
                ' One of two paths is used, depending on ChInSite: the output tree or the TName
                ' folder.
                one.Save(px2, Aspose.Pdf.SaveFormat.Pdf)
                ' Runtime error 61 is "Disk full". Any other error is raised once the guard is off.
                If Err.Number = 61 Then
                    ' Retry saves again; Cancel jumps to Finish and ends the whole run.
                    If MsgBox(Strings.Left(px2, 1) & "盘空间不足，请释放磁盘空间之后重试保存。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息") = MsgBoxResult.Retry Then
                        GoTo SavePdf
                    Else
                        GoTo Finish
                    End If
                Else
                    Application.DoEvents()
                End If
                ' Any error other than disk full is captured here and rethrown once the guard is
                ' off, so the run stops with that error.
                SaveErr = Err.GetException()
                On Error GoTo 0
                If SaveErr IsNot Nothing Then Throw SaveErr
                ' The documents are released before the next parcel builds new ones.
                one = Nothing
                otherPdf = Nothing
                ' Property workbooks live in <parcel>\<TFCXX>\<each subfolder>. Every file whose
                ' extension contains "xls" is updated and saved in place.
                If ChReplace.Checked = True And ChFCXX.Checked = True Then
                    Dim fcxx As String()
                    ' GetDirectories throws DirectoryNotFoundException when the parcel has no
                    ' TFCXX folder.
                    fcxx = System.IO.Directory.GetDirectories(ss(i) & "\" & TFCXX.Text)
                    ' An empty folder list gives -1, and the loop does not run.
                    Dim NumSS = fcxx.GetUpperBound(0)
                    For h = 0 To NumSS
                        Dim vals As String()
                        vals = System.IO.Directory.GetFiles(fcxx(h))
                        Dim lengths As Integer = vals.GetUpperBound(0)
                        For g = 0 To lengths
                            sFile = vals(g)
                            Dim fs As String
                            fs = IO.Path.GetExtension(sFile)
                            ' Accepts any extension containing "xls", such as ".xls", ".xlsx" or
                            ' ".xlsm".
                            If InStr(fs.ToLower, "xls") = 0 Then
                                Continue For
                            End If
                            wb = New Aspose.Cells.Workbook(sFile)
                            ShCount = wb.Worksheets.Count
                            saveBack = False
                            For t1 = 0 To ShCount - 1
                                Dim sheetName As String
                                sheetName = wb.Worksheets(t1).Name
                                Dim replaceOne As Boolean = False
                                If InStr("首页 界址标示表 界址点成果 界址说明表 ", sheetName) = 0 Then
                                    If InStr("宅基地信息", sheetName) <> 0 Then
                                        replaceOne = True
                                    End If
                                    ' No one-sheet copy is passed here; t1 gives the sheet's index
                                    ' in wb. saveBack is set for every sheet that is not excluded,
                                    ' whatever ReplaceSheet does.
                                    ReplaceSheet(Nothing, replaceOne, wb, t1, sFile)
                                    saveBack = True
                                    Application.DoEvents()
                                End If
                            Next
                            If saveBack = True Then
                                wb.Save(sFile)
                            End If
                        Next
                    Next
                End If
            Next
        Next
' Reached when all groups finish, and also when Cancel is chosen after a disk-full error.
Finish:
        LST.Text = "状态：处理完毕！"
    End Function

End Class
