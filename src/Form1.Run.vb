' Runs the form's batch job over an input folder and holds the Excel post-processing step. The Do
' button checks the input folder, offers a pending update, locks the controls and starts the
' timer. It then dispatches on the mode and class combos to SearchFile, ExcelToPdfs or
' ExcelHandle, and finally unlocks the controls and may open Explorer. ExcelHandle walks each
' subfolder and, depending on the Excel combo, either builds a boundary-line summary workbook from
' matching data files or moves the 界址点成果 sheet from a report workbook into the survey workbook.
' Vld2Test, called from ExcelHandle, uses stored settings and an entered code to decide whether
' more than five subfolders may be processed.
Imports System.IO
Imports System.Threading
Imports Aspose.Cells
Imports Console = System.Console
Imports File = System.IO.File

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "  成员变量  "
#End Region

    ''' <summary>
    ''' Passes when the setting saved under "&lt;mode index&gt;-&lt;class index&gt;" is non-empty
    ''' and appears, followed by CRLF, inside CustomStr. Otherwise, unless VLD is already set, it
    ''' asks for a code and accepts it only if CustomStr contains "mode|class|" plus a fixed prefix
    ''' and the code. An accepted code is saved under the same key in exactly the form the next call
    ''' looks up, so the prompt appears once per mode and class pair.
    ''' </summary>
    Public Function Vld2Test() As Boolean
        Dim myb As String = GetSetting(AppTitle, "Default", CStr(CmbMode.SelectedIndex) + "-" + CStr(CmbClass.SelectedIndex))
        ' InStr yields the match position, and And with the negated empty test keeps it or zeroes
        ' it. For example, a match at position 12 with a non-empty setting gives 12 And -1 = 12,
        ' which converts to True, while an empty setting gives 0 and so False.
        Vld2Test = InStr(CustomStr, myb & vbCrLf) And Not myb = ""
        If Not VLD And Vld2Test = False Then
            Dim QQStr As String = InputBox("请输入您的授权码(￥500/项)：", "消息", "您的QQ号/手机号/身份证号")
            ' A blank or cancelled entry leaves the result False without saving anything.
            If Trim(QQStr) <> "" Then
                If CBool(InStr(CustomStr, CmbMode.SelectedIndex & "|" & CmbClass.SelectedIndex & "|QQ" & QQStr & vbCrLf)) Then
                    SaveSetting(AppTitle, "Default", CmbMode.SelectedIndex & "-" & CmbClass.SelectedIndex, CmbMode.SelectedIndex & "|" & CmbClass.SelectedIndex & "|QQ" & QQStr)
                    Vld2Test = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs the selected job synchronously on the UI thread; the DoEvents calls here and inside the
    ''' workers keep the window repainting, while the disabled buttons block a second start.
    ''' </summary>
    Private Sub BCmdDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdDo.Click
        ' Both modes need LIn.Text to name an existing directory, since Dir with the Directory
        ' attribute returns an empty string when it does not.
        If CmbMode.SelectedIndex = 0 Then
            If Dir(LIn.Text, FileAttribute.Directory) = "" Then
                MsgBox("请指定待合并的文件所在的主目录，其下含有仅含有二级子文件夹12个。", vbCritical, "消息")
                BCmdIn.Focus()
                Exit Sub
            End If
        ElseIf CmbMode.SelectedIndex = 1 Then
            If Dir(LIn.Text, FileAttribute.Directory) = "" Then
                MsgBox("请先指定输入主目录！", vbCritical, "消息")
                BCmdIn.Focus()
                Exit Sub
            End If
        End If

        ' An enabled update button means a newer version was found; accepting runs the update and
        ' abandons this run before any control is disabled.
        If BUpdate.Enabled Then
            Dim dRet As Integer = MsgBox("有更新版本，建议及时更新！" & vbCrLf & _
                               "要立即更新？", vbYesNo Or vbQuestion, "消息")
            If dRet = vbYes Then
                BUpdate_Click(sender, e)
                Exit Sub
            End If
        End If

        BCmdDo.Enabled = False
        BCmdIn.Enabled = False
        BCmdOut.Enabled = False
        ' Resets the shared progress counter and abort flag for this run.
        HasDoneC = 0
        Abort = False

        Application.DoEvents()


        ChAllToOne.Enabled = False
        Timer1.Enabled = True
        StDate = Now

        Application.DoEvents()


        ChMode2.Enabled = False
        CmbMode.Enabled = False


        GrpMain.Enabled = False
        ' The list and add-files states are remembered rather than forced on afterwards, so a
        ' control that was disabled before the run stays disabled.
        Dim listEnabled As Boolean = ListBox1.Enabled
        Dim addFilesEnabled As Boolean = BAddFiles.Enabled
        BAddFiles.Enabled = False
        ListBox1.Enabled = False

        ' Mode 0 merges with SearchFile for classes 0 and 1 and converts to PDF for class 2; other
        ' classes do no work but still show the completion message. Mode 1 edits the Excel files
        ' in place.
        If CmbMode.SelectedIndex = 0 Then
            If CmbClass.SelectedIndex <= 1 Then
                SearchFile(LIn.Text, True)
            ElseIf CmbClass.SelectedIndex = 2 Then
                ExcelToPdfs(LIn.Text, False)
            End If

        ElseIf CmbMode.SelectedIndex = 1 Then
            ExcelHandle(LIn.Text)
        End If

        If CmbMode.SelectedIndex = 0 Then
            MsgBox("地籍资料整理合并完毕！", vbInformation, "消息")
        ElseIf CmbMode.SelectedIndex = 1 Then
            MsgBox("Excel文档整理完毕！", vbInformation, "消息")
        End If

        CmbMode.Enabled = True

        GrpMain.Enabled = True
        ListBox1.Enabled = listEnabled
        BAddFiles.Enabled = addFilesEnabled

        ChMode2.Enabled = True


        Timer1.Enabled = False
        ' Puts back the title stored in Tag.
        Text = Me.Tag


        ' The all-to-one option is cleared after every run, so it must be ticked again for the
        ' next one.
        ChAllToOne.Checked = False
        ChAllToOne.Enabled = True

        ' Unless in-place mode is ticked, Explorer opens on the folder holding the results: the
        ' input folder for mode 1, whose files are written inside the input tree, and the output
        ' folder otherwise. The quotes keep paths with spaces as one argument.
        If Me.ChInSite.Checked Then
        Else
            If CmbMode.SelectedIndex = 1 Then
                Shell("explorer.exe """ & LIn.Text & """", AppWinStyle.NormalFocus)
            Else
                Shell("explorer.exe """ & LOut.Text & """", AppWinStyle.NormalFocus)
            End If
        End If

        Text = Me.Tag


        BCmdDo.Enabled = True
        BCmdOut.Enabled = True
        BCmdIn.Enabled = True
    End Sub

    ''' <summary>
    ''' Processes each immediate subfolder of folder according to CmbExcel, returning String.Empty
    ''' when folder is missing and Nothing otherwise. Index 1 writes one summary workbook per
    ''' subfolder, index 0 moves the 界址点成果 sheet between workbooks inside it, and index 2 does
    ''' nothing.
    ''' </summary>
    Public Function ExcelHandle(ByVal folder As String) As Object
        If Not Directory.Exists(folder) Then
            Return String.Empty
        End If
        Dim subFolders() As String = Directory.GetDirectories(folder)
        Dim surveyBook As Workbook, reportBook As Workbook
        Dim surveyFile As String, reportFile As String, totalFile As String, basePath As String, dataFile As String
        Dim saveError As Exception
        ' An empty folder gives an upper bound of -1, so the loop below never runs.
        Dim lastFolder As Integer = subFolders.GetUpperBound(0)
        basePath = Application.ExecutablePath
        basePath = Path.GetDirectoryName(basePath)
        ' Without a stored or newly accepted code and without VLD, the index is capped at 4, so
        ' only the first five subfolders are processed.
        Dim tested As Boolean = Vld2Test()
        VLD = VLD Or CommonDeclares.MyVLD
        If Not VLD And Not tested And lastFolder > 4 Then
            lastFolder = 4
        End If

        For n As Integer = 0 To lastFolder
            Dim items() As String = Nothing
            Dim lastItem As Integer = 0
            ' A missing 房产信息 or total folder makes the listing raise; Resume Next records this in
            ' Err, and the check below skips that subfolder. Running On Error again for the next
            ' subfolder also clears that error. The ordinal sort fixes which property folder
            ' becomes items(0).
            If CmbExcel.SelectedIndex = 0 Then
                On Error Resume Next
                items = Directory.GetDirectories(subFolders(n) & "\房产信息")
                Array.Sort(items, StringComparer.Ordinal)
                lastItem = items.GetUpperBound(0)
            ElseIf CmbExcel.SelectedIndex = 1 Then
                On Error Resume Next
                items = Directory.GetFiles(subFolders(n) & "\" & TTotal.Text)
                Array.Sort(items, StringComparer.Ordinal)
                lastItem = items.GetUpperBound(0)
            ElseIf CmbExcel.SelectedIndex = 2 Then
            End If

            If Err.Number <> 0 Then
            Else
                On Error GoTo 0
                ' In mode 0 only items(1) to items(20) are cleaned below, so at most 21 property
                ' folders count per subfolder.
                If lastItem > 20 And CmbExcel.SelectedIndex = 0 Then
                    lastItem = 20
                End If

                If CmbExcel.SelectedIndex = 1 Then
                    ' The summary is saved inside the folder it reads: a subfolder X\A with total
                    ' name T gives X\A\T\T.xls.
                    basePath = subFolders(n) & "\" & TTotal.Text
                    Dim totalBook As Workbook = New Workbook()
                    ' Row 0 holds six headers: parcel number, start point, end point, line length,
                    ' line position and line type.
                    totalBook.Worksheets(0).Cells(0, 0).Value = "宗地号"
                    totalBook.Worksheets(0).Cells.SetColumnWidth(0, 20)
                    totalBook.Worksheets(0).Cells(0, 1).Value = "起点"
                    totalBook.Worksheets(0).Cells.SetColumnWidth(1, 6.5)
                    totalBook.Worksheets(0).Cells(0, 2).Value = "终点"
                    totalBook.Worksheets(0).Cells.SetColumnWidth(2, 6.5)
                    totalBook.Worksheets(0).Cells(0, 3).Value = "界址线长"
                    totalBook.Worksheets(0).Cells.SetColumnWidth(3, 8.5)
                    totalBook.Worksheets(0).Cells(0, 4).Value = "界址线位置"
                    totalBook.Worksheets(0).Cells.SetColumnWidth(4, 11)
                    totalBook.Worksheets(0).Cells(0, 5).Value = "界址线类别"
                    totalBook.Worksheets(0).Cells.SetColumnWidth(5, 11)
                    totalBook.Worksheets(0).Name = "界址点汇总表"
                    totalFile = basePath & "\" & TTotal.Text & ".xls"
                    ' The first parcel's opening line goes to row 1 and its remaining lines start
                    ' at row 2. Later parcels start at nextRow, which points at the previous
                    ' parcel's last written row.
                    Dim nextRow As Integer = 2
                    Dim sheetCount As Integer = 1
                    Dim sheetName As String = ""
                    Dim firstRow As Integer = 1
                    For y As Integer = 0 To lastItem
                        dataFile = items(y)
                        Dim fileName As String = Path.GetFileName(dataFile)
                        ' Only files whose names contain TData.Text are read; an empty TData.Text
                        ' matches every file, since InStr then returns 1.
                        If InStr(fileName, TData.Text) <> 0 Then
                            ' The parcel number is taken as the first 19 characters of the file
                            ' name.
                            Dim parcelNo As String = Strings.Left(fileName, 19)
                            Dim dataBook As Workbook = New Workbook(dataFile)
                            sheetCount = dataBook.Worksheets.Count
                            For z As Integer = 0 To sheetCount - 1
                                sheetName = dataBook.Worksheets(z).Name
                                ' Only the first sheet named TSheet.Text is summarised; the Exit
                                ' For below skips any later sheet with the same name.
                                If sheetName = TSheet.Text Then
                                    ' Row 1 stays empty until the first parcel is written.
                                    If CStr(totalBook.Worksheets(0).Cells(1, 0).Value) = "" Then
                                        firstRow = 1
                                    Else
                                        firstRow = nextRow
                                    End If
                                    totalBook.Worksheets(0).Cells(firstRow, 0).Value = parcelNo
                                    ' The opening line takes its start from row 3, its end from
                                    ' row 4 and its length from column 8 of row 3.
                                    totalBook.Worksheets(0).Cells(firstRow, 1).Value = dataBook.Worksheets(z).Cells(3, 0).Value
                                    totalBook.Worksheets(0).Cells(firstRow, 2).Value = dataBook.Worksheets(z).Cells(4, 0).Value
                                    totalBook.Worksheets(0).Cells(firstRow, 3).Value = dataBook.Worksheets(z).Cells(3, 8).Value
                                    Dim cellText As String = ""
                                    ' Position is read as a column label: the first non-blank cell
                                    ' among columns 17 to 19 of the line's row selects the header
                                    ' text in row 2 above it. If all three are blank, the result
                                    ' stays empty.
                                    For col As Integer = 17 To 19
                                        cellText = CStr(dataBook.Worksheets(z).Cells(3, col).Value)
                                        If cellText <> "" Then
                                            cellText = CStr(dataBook.Worksheets(z).Cells(2, col).Value)
                                            Exit For
                                        End If
                                    Next
                                    totalBook.Worksheets(0).Cells(firstRow, 4).Value = cellText
                                    cellText = ""
                                    ' Type works the same way over columns 9 to 16.
                                    For col As Integer = 9 To 16
                                        cellText = CStr(dataBook.Worksheets(z).Cells(3, col).Value)
                                        If cellText <> "" Then
                                            cellText = CStr(dataBook.Worksheets(z).Cells(2, col).Value)
                                            Exit For
                                        End If
                                    Next
                                    totalBook.Worksheets(0).Cells(firstRow, 5).Value = cellText
                                    If firstRow > 1 Then
                                        nextRow = nextRow + 1
                                    End If
                                    ' Point numbers sit on even rows from row 4, with each line's
                                    ' values on the odd row below, and a line runs from the point
                                    ' at row to the point at row + 2. For points at rows 4, 6 and
                                    ' 8 with row 10 blank, three rows are written and the last has
                                    ' an empty end point.
                                    For row As Integer = 4 To 33 Step 2
                                        cellText = CStr(dataBook.Worksheets(z).Cells(row, 0).Value)
                                        If cellText = "" Then
                                            Exit For
                                        End If
                                        totalBook.Worksheets(0).Cells(nextRow, 0).Value = parcelNo
                                        totalBook.Worksheets(0).Cells(nextRow, 1).Value = dataBook.Worksheets(z).Cells(row, 0).Value
                                        totalBook.Worksheets(0).Cells(nextRow, 2).Value = dataBook.Worksheets(z).Cells(row + 2, 0).Value
                                        totalBook.Worksheets(0).Cells(nextRow, 3).Value = dataBook.Worksheets(z).Cells(row + 1, 8).Value
                                        cellText = ""
                                        For col As Integer = 17 To 19
                                            cellText = CStr(dataBook.Worksheets(z).Cells(row + 1, col).Value)
                                            If cellText <> "" Then
                                                cellText = CStr(dataBook.Worksheets(z).Cells(2, col).Value)
                                                Exit For
                                            End If
                                        Next
                                        totalBook.Worksheets(0).Cells(nextRow, 4).Value = cellText
                                        cellText = ""
                                        For col As Integer = 9 To 16
                                            cellText = CStr(dataBook.Worksheets(z).Cells(row + 1, col).Value)
                                            If cellText <> "" Then
                                                cellText = CStr(dataBook.Worksheets(z).Cells(2, col).Value)
                                                Exit For
                                            End If
                                        Next
                                        totalBook.Worksheets(0).Cells(nextRow, 5).Value = cellText
                                        nextRow = nextRow + 1
                                        Application.DoEvents()
                                    Next
                                    ' Stepping back one row makes the next parcel's opening line
                                    ' overwrite that last row with its blank end point.
                                    nextRow = nextRow - 1
                                    Exit For
                                End If
                            Next
                        End If
                        Application.DoEvents()
                        ' Shows file and subfolder progress; for example, 3/10；2/5 means the third
                        ' of ten files in the second of five subfolders.
                        LST.Text = "状态：" & TSheet.Text & "表数据汇总中..." & (y + 1) & "/" & (lastItem + 1) & "；" & (n + 1) & "/" & (lastFolder + 1)
                    Next
                    ' After the last file, the leftover row at nextRow has its parcel number and
                    ' start cleared.
                    totalBook.Worksheets(0).Cells(nextRow, 0).Value = ""
                    totalBook.Worksheets(0).Cells(nextRow, 1).Value = ""
                    Do
                        ' Re-running On Error each pass clears Err, so a retry sees only the new
                        ' save's error. Number 61 is disk full. Any other error leaves the loop
                        ' and is raised once the guard is off.
                        On Error Resume Next
                        totalBook.Save(totalFile, Aspose.Cells.SaveFormat.Excel97To2003)
                        If Err.Number = 61 Then
                            ' The drive is named by the first character of the path. Cancel
                            ' returns Nothing and stops all remaining subfolders.
                            Dim answer As MsgBoxResult = MsgBox(Strings.Left(totalFile, 1) & "盘空间不足，请释放空间之后重试保存！", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If answer = MsgBoxResult.Retry Then
                            Else
                                Return Nothing
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                    ' Captures any error other than disk full from the last save attempt.
                    saveError = Err.GetException()
                    On Error GoTo 0
                    If saveError IsNot Nothing Then Throw saveError
                ElseIf CmbExcel.SelectedIndex = 0 Then
                    ' The survey workbook is looked up as .xls first, and as .xlsx only if that is
                    ' absent; the report workbooks below follow the same rule.
                    surveyFile = subFolders(n) & "\宗地图、权调表\权籍调查表.xls"
                    If Dir(surveyFile, FileAttribute.Normal) = "" Then
                        surveyFile = subFolders(n) & "\宗地图、权调表\权籍调查表.xlsx"
                    End If
                    ' An empty 房产信息 leaves the parcel as it is, like a missing one.
                    If Dir(surveyFile, FileAttribute.Normal) <> "" And items.Length > 0 Then
                        reportFile = items(0) & "\不动产测量报告书.xls"
                        If Dir(reportFile, FileAttribute.Normal) = "" Then
                            reportFile = items(0) & "\不动产测量报告书.xlsx"
                        End If
                        If Dir(reportFile, FileAttribute.Normal) <> "" Then
                            reportBook = New Workbook(reportFile)
                            surveyBook = New Workbook(surveyFile)
                            ' The 界址点成果 sheet of the first property folder's report is copied in
                            ' right after the 界址标示表 sheet. insertAt stays -1 when that sheet is
                            ' absent, so nothing is moved.
                            Dim insertAt As Integer = -1
                            For i As Integer = 0 To surveyBook.Worksheets.Count - 1
                                If surveyBook.Worksheets(i).Name = "界址标示表" Then
                                    insertAt = i + 1
                                    Exit For
                                End If
                            Next
                            If insertAt > 0 Then
                                Dim pointIndex As Integer = -1
                                For i As Integer = 0 To reportBook.Worksheets.Count - 1
                                    If reportBook.Worksheets(i).Name = "界址点成果" Then
                                        pointIndex = i
                                        Exit For
                                    End If
                                Next
                                If pointIndex >= 0 Then
                                    Dim pointSheet As Worksheet = reportBook.Worksheets(pointIndex)
                                    ' A blank sheet with the same name is inserted and then filled
                                    ' by copying the source sheet. The survey workbook is saved
                                    ' before the sheet is removed from the report, so a failed
                                    ' save leaves the report untouched. Once the sheet has moved,
                                    ' a rerun finds no 界址点成果 sheet in the report and skips this
                                    ' step.
                                    surveyBook.Worksheets.Insert(insertAt, Aspose.Cells.SheetType.Worksheet, pointSheet.Name)
                                    surveyBook.Worksheets(pointSheet.Name).Copy(pointSheet)
                                    surveyBook.Save(surveyFile)
                                    reportBook.Worksheets.RemoveAt(pointIndex)
                                    reportBook.Save(reportFile)
                                End If
                            End If
                            ' Reports in the other property folders only lose their 界址点成果 sheet;
                            ' nothing from them is copied.
                            Dim af As Long
                            For af = 1 To lastItem
                                reportFile = items(af) & "\不动产测量报告书.xls"
                                If Dir(reportFile, FileAttribute.Normal) = "" Then
                                    reportFile = items(af) & "\不动产测量报告书.xlsx"
                                End If
                                If Dir(reportFile, FileAttribute.Normal) <> "" Then
                                    reportBook = New Workbook(reportFile)
                                    Dim removeAt As Integer = -1
                                    For i As Integer = 0 To reportBook.Worksheets.Count - 1
                                        If reportBook.Worksheets(i).Name = "界址点成果" Then
                                            removeAt = i
                                            Exit For
                                        End If
                                    Next
                                    If removeAt >= 0 Then
                                        reportBook.Worksheets.RemoveAt(removeAt)
                                        reportBook.Save(reportFile)
                                    End If
                                End If
                                Application.DoEvents()
                            Next
                            ' After the loop af is lastItem + 1, so the status reads 4/4 for four
                            ' property folders; with only one folder, af stays at 1 and the status
                            ' reads 1/1.
                            LST.Text = "状态：移动目标Excel表中..." & af & "/" & (lastItem + 1) & "；" & (n + 1) & "/" & (lastFolder + 1)
                        End If
                    End If
                End If
            End If
            ' Lets the window repaint between subfolders, including the ones that were skipped.
            Application.DoEvents()
        Next
    End Function

End Class
