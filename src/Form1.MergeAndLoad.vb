Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists running processes through WMI and matches each Description, lowercased, against
    ''' szExeFileName followed by anything, so "app" also matches "app.exe" or "apple.exe". With
    ''' start False the first match returns True at once. With start True every match is counted and
    ''' the result is True only for two or more, such as a second running copy. Any error jumps to
    ''' L0 and the result stays False.
    ''' </summary>
    Private Function CheckApplicationIsRunMe(ByVal szExeFileName As String, Optional ByVal start As Boolean = False) As Boolean
        On Error GoTo L0
        Dim ProcessCount As Integer = 0
        Dim strProcessName As Object
        Dim objWMIService As Object
        Dim objItems As Object
        Dim objItem As Object


        CheckApplicationIsRunMe = False
        objWMIService = GetObject("WinMgmts:")
        objItems = objWMIService.InstancesOf("Win32_Process")

        For Each objItem In objItems
            strProcessName = UCase(objItem.Description)

            If LCase(objItem.Description) Like (LCase(szExeFileName) & "*") Then
                ProcessCount = ProcessCount + 1
                If Not (objItems Is Nothing) Then objItems = Nothing
                If Not (objWMIService Is Nothing) Then objWMIService = Nothing
                If start = False Then
                    Return True
                End If
            End If
        Next

        If ProcessCount > 1 Then
            CheckApplicationIsRunMe = True
        End If

        If Not (objItems Is Nothing) Then objItems = Nothing
        If Not (objWMIService Is Nothing) Then objWMIService = Nothing
        Exit Function
L0:
        If Not (objItems Is Nothing) Then objItems = Nothing
        If Not (objWMIService Is Nothing) Then objWMIService = Nothing
    End Function

    ''' <summary>
    ''' Lists the PDFs in Subpath, splits each name into a base and a trailing number with
    ''' GetBaseNum, and gathers consecutive numbered files into groups. Each group is passed to
    ''' MyMergPdf to become Subpath\Base.pdf. SortArr holds the current group's names and numbers
    ''' for MyMergPdf, and DelFiles collects the numbered names.
    ''' </summary>
    Private Function GetFiles(ByVal Subpath As String) As Boolean
        Dim bn As String
        Dim BaseName As String = ""
        Dim re As Boolean
        Dim myfiles() As String
        Dim CurrentFileName As String
        Dim nb As Boolean, Num As String = "999999999"
        Dim SplitCount As Long
        Dim UbSt As Long
        Dim sFilename As String
        Dim FileList As String = ""
        ' Dir with a pattern returns the first match and Dir() continues the same listing, so
        ' files arrive in the order Dir reports them, and grouping depends on that order.
        sFilename = Dir(Subpath & "\*.pdf")
        If sFilename = "" Then Return False
        SplitCount = 0
        Do
            FileList = FileList & sFilename & vbCrLf
            sFilename = Dir()
            SplitCount += 1
            Application.DoEvents()
            Me.Text = Me.Tag & "   Pdf文件计数中..." & SplitCount
        Loop Until sFilename = ""
        ' FileList ends with vbCrLf, so Split yields one trailing empty element and the upper
        ' bound equals the file count. Three files give four elements and SplitCount 3.
        myfiles = Split(FileList, vbCrLf)
        Dim LstFileName As String = "", bnNow As String
        Dim FinalFileName As String, MergeFileNames As String = ""
        SplitCount = myfiles.GetUpperBound(0)
        SortArr = Nothing
        If SplitCount = 0 Then Return False
        ' Column 0 holds the name without extension and column 1 its numeric suffix, for up to
        ' SplitCount files.
        ReDim SortArr(SplitCount - 1, 1)
        Dim BaseNameCount As Long
        DelFiles = ""
        BaseNameCount = 0
        For N = 0 To SplitCount - 1
            Me.Text = Me.Tag & "   文件名提取中..." & N + 1 & "/" & SplitCount
            ' The extension is cut at the last dot, so "A-12.pdf" gives "A-12".
            CurrentFileName = Microsoft.VisualBasic.Left(myfiles(N), InStrRev(myfiles(N), ".") - 1)
            nb = GetBaseNum(CurrentFileName, BaseName, Num)
            If nb = True Then
                DelFiles = DelFiles & myfiles(N) & vbCrLf
            End If
            Application.DoEvents()
        Next
        For N = 0 To SplitCount - 1
            If re = False Then
                re = False
            End If
            bnNow = Microsoft.VisualBasic.Left(myfiles(N), InStrRev(myfiles(N), ".") - 1)
            nb = GetBaseNum(bnNow, BaseName, Num)
            If nb = True Then
                ' BaseNameCount is reset to 0 whenever a group closes, so the current group always
                ' starts at SortArr row 0.
                SortArr(BaseNameCount, 1) = Num
                SortArr(BaseNameCount, 0) = bnNow
                BaseNameCount = BaseNameCount + 1
                BaseName = Trim(BaseName)
                ' GetBaseNum keeps the last non-digit in the base. Dropping a trailing underscore
                ' makes "Plan_1" and "Plan1" share the base "Plan".
                If Microsoft.VisualBasic.Right(BaseName, 1) = "_" Then BaseName = Microsoft.VisualBasic.Left(BaseName, Len(BaseName) - 1)
                If LstFileName = BaseName Or LstFileName = "" Then
                    LstFileName = BaseName
                    bn = BaseName
                    If BaseNameCount = 1 Then
                        MergeFileNames = ""
                    End If
                    MergeFileNames = MergeFileNames & myfiles(N) & vbNullChar
                    FinalFileName = Subpath & "\" & BaseName & ".pdf"
                Else
                    LstFileName = ""
                    Dim TmpFileNames() As String
                    ' The NUL-joined list ends with an empty element, so UBound equals the number
                    ' of gathered files. UbSt > 1 means at least two files, and a lone file is
                    ' left unmerged.
                    TmpFileNames = Split(MergeFileNames, vbNullChar)
                    MergeFileNames = myfiles(N) & vbNullChar
                    UbSt = UBound(TmpFileNames)
                    BaseNameCount = 0
                    If UbSt > 1 Then
                        If MyMergPdf(TmpFileNames, Subpath, bn, FinalFileName) Then
                            ' MyMergPdf already deletes the sources it merged. Kill on an already
                            ' deleted file errors, and On Error Resume Next passes over it.
                            For i As Long = 0 To UbSt - 1
                                On Error Resume Next
                                Kill(Subpath & "\" & TmpFileNames(i))
                            Next
                        End If
                        re = False
                    End If
                    SortArr(BaseNameCount, 1) = Num
                    SortArr(BaseNameCount, 0) = bnNow
                    BaseNameCount = BaseNameCount + 1
                End If
            Else
                ' A file without a trailing number closes an open group the same way a new base
                ' name does.
                If nb = False And MergeFileNames <> "" Then
                    re = True
                    bn = LstFileName
                    LstFileName = ""
                    Dim TmpFileNames() As String
                    TmpFileNames = Split(MergeFileNames, vbNullChar)
                    MergeFileNames = myfiles(N) & vbNullChar
                    UbSt = UBound(TmpFileNames)
                    BaseNameCount = 0
                    If UbSt > 1 Then
                        If MyMergPdf(TmpFileNames, Subpath, bn, FinalFileName) Then
                            For i As Long = 0 To UbSt - 1
                                On Error Resume Next
                                Kill(Subpath & "\" & TmpFileNames(i))
                            Next
                        End If
                        re = False
                    End If
                Else
                    re = False
                    LstFileName = ""
                    MergeFileNames = ""
                End If
            End If
            If Abort = True Then Exit For
            Application.DoEvents()
        Next
        ' This merges the last group, which no later file closed. It also runs after an Abort, for
        ' what was gathered by then.
        Dim TmpFileNames2() As String
        TmpFileNames2 = Split(MergeFileNames, vbNullChar)
        UbSt = UBound(TmpFileNames2)
        If UbSt > 1 Then
            If MyMergPdf(TmpFileNames2, Subpath, bn, FinalFileName) Then
                For i As Long = 0 To UbSt - 1
                    On Error Resume Next
                    Kill(Subpath & "\" & TmpFileNames2(i))
                    Application.DoEvents()
                Next
            End If
            re = False
        End If
    End Function

    ''' <summary>
    ''' Bubble-sorts the first m rows of Bobo by Val of column 1, swapping both columns together. It
    ''' then copies only the names back into SortArr column 0. Val gives numeric order, so suffixes
    ''' "10", "2", "1" sort as 1, 2, 10 rather than the text order "1", "10", "2". The result is
    ''' True only when at least one swap happened.
    ''' </summary>
    Private Function BubbleSortAsc(ByVal m As Integer) As Boolean
        Dim n As Integer, i As Integer, tmp As String
        Dim b As Integer

        For n = 1 To m - 1
            For i = 0 To m - n - 1
                On Error Resume Next
                If Val(Bobo(i, 1)) > Val(Bobo(i + 1, 1)) Then
                    For b = 0 To 1
                        On Error Resume Next
                        tmp = Bobo(i, b)
                        BubbleSortAsc = True
                        On Error Resume Next
                        Bobo(i, b) = Bobo(i + 1, b)
                        On Error Resume Next
                        Bobo(i + 1, b) = tmp
                    Next
                End If
                Application.DoEvents()
            Next
        Next
        For i = 0 To m - 1
            SortArr(i, 0) = Bobo(i, 0)
            Application.DoEvents()
        Next
    End Function

    ''' <summary>
    ''' Splits off the trailing digits. "Page_012" gives BaseName "Page_" and Number "012", keeping
    ''' the non-digit in the base. A name of only digits, such as "123", gives an empty BaseName. A
    ''' name not ending in a digit, including an empty name, returns False with the whole name as
    ''' base and a large Number.
    ''' </summary>
    Private Function GetBaseNum(ByVal FileName As String, ByRef BaseName As String, ByRef Number As String) As Boolean
        Dim jj As Boolean = False
        Dim kk As String
        kk = Microsoft.VisualBasic.Right(FileName, 1)
        Dim ReturnVal As Boolean
        If kk < "0" Or kk > "9" Then
            ReturnVal = False
            BaseName = FileName
            Number = "9999999999"
            Return ReturnVal
        End If
        For i As Integer = Len(FileName) To 1 Step -1
            kk = Mid(FileName, i, 1)
            If kk < "0" Or kk > "9" Then
                BaseName = Microsoft.VisualBasic.Left(FileName, i)
                Number = Mid(FileName, i + 1)
                jj = True
                Exit For
            End If
        Next
        If jj = False Then
            BaseName = ""
            Number = FileName
        End If
        Return True
    End Function

    ''' <summary>
    ''' Joins the pages of the listed files into one document saved as PdfName. When BaseName is
    ''' set, the files are first ordered by numeric suffix through Bobo. Each appended source, and
    ''' then the first file, is deleted once the save succeeds. HasDoneC counts merges, and the
    ''' limits below set Abort.
    ''' </summary>
    Function MyMergPdf(ByVal PdfFiles() As String, ByVal Path As String, ByVal BaseName As String, ByVal PdfName As String) As Boolean
        Me.Text = Me.Tag & "  Pdf文件名排序中，请稍候...，已合并" & HasDoneC
        Dim BeginNm As String, nb As Boolean
        Dim Doc As Object
        Dim SplitCount As Long, kk As String
        Dim Doc1 As Object, Num As String

        ' PdfFiles ends with an empty element, so this count is the number of real files.
        SplitCount = UBound(PdfFiles)

        If BaseName <> "" Then
            ReDim Bobo(SplitCount - 1, 1)

            For i As Long = 0 To SplitCount - 1
                Bobo(i, 0) = SortArr(i, 0)
                Bobo(i, 1) = SortArr(i, 1)
                Application.DoEvents()
            Next
            BubbleSortAsc(SplitCount)
        End If
        On Error Resume Next
        ' Any existing output is deleted first so the save writes a new file. A missing file
        ' raises an error that is ignored here.
        Kill(PdfName)
        BeginNm = ""
        ' BeginNm is the first sorted file's base including its last non-digit. Later files must
        ' start with it to be appended.
        nb = GetBaseNum(Bobo(0, 0), BeginNm, Num)
        Me.Text = Me.Tag & "  正在合并Pdf中...，已合并" & HasDoneC
        Doc = New Aspose.Pdf.Document(Path & "\" & Bobo(0, 0) & ".pdf")
        SplitCount = PdfFiles.GetUpperBound(0)
        ' N reaches the trailing empty element as its last value, and PdfFiles(N) <> "" skips it.
        For N As Long = 1 To SplitCount
            If PdfFiles(N) <> "" Then
                If Not (Bobo(N, 0) Like BeginNm & "*") And BaseName <> "" Then
                    Exit For
                Else
                    Doc1 = Nothing
                    Doc1 = New Aspose.Pdf.Document(Path & "\" & Bobo(N, 0) & ".pdf")
                    On Error Resume Next
                    Doc.Pages.Add(Doc1.Pages)
                    Me.Text = Me.Tag & "  正在合并Pdf中..." & N + 1 & "/" & SplitCount & "；已合并" & HasDoneC
                    ' A source is deleted only when it was opened and its pages were added.
                    If Err.Number = 0 Then Kill(Path & "\" & Bobo(N, 0) & ".pdf")
                End If
            End If
            Application.DoEvents()
        Next
        On Error Resume Next
        Doc.Save(PdfName)
        ' True when the merged file was saved; only then is the first source deleted.
        MyMergPdf = (Err.Number = 0)
        If MyMergPdf Then Kill(Path & "\" & Bobo(0, 0) & ".pdf")
        If ChAllToOne.Checked = True Then
            ' With ChAllToOne checked the count is not increased here. Otherwise, without VLD, the
            ' ninth merge makes HasDoneC 9, which exceeds 8 and sets Abort.
            If HasDoneC > 5 And VLD = False Then Abort = True
        Else
            HasDoneC += 1
            If HasDoneC > 8 And VLD = False Then Abort = True
        End If
    End Function

    Private Sub BCmdAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdAbout.Click
        Dim aboutstr As String
        aboutstr = "本程序为地籍勘测资料专用整理器，为您省时省心省力！" + vbCrLf _
            + "本品由示例开发团队出品！" + vbCrLf _
            + "版权所有，未经许可，不得分发、复制、仿制、盗损、破解、挪用，违者必究！" + vbCrLf _
            + "技术支持与反馈、联系：QQ10000000；support@example.com" + vbCrLf _
            + "支付宝：support@example.com，微信：13800000000。"
        MsgBox(aboutstr, MsgBoxStyle.Information, "消息")
    End Sub

    Private Sub BCmdOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCmdOut.Click
        FD.ShowNewFolderButton = True
        FD.Description = "输出目录不能是输入主目录中的子文件夹！"
        On Error Resume Next
        FD.ShowDialog()
        If Err.Number <> 0 Then
            Beep()
            Exit Sub
        End If
        ' An empty pick, or one inside the input folder, is refused.
        If FD.SelectedPath <> "" And (LIn.Text = "" Or InStr(FD.SelectedPath & Path.DirectorySeparatorChar, LIn.Text & Path.DirectorySeparatorChar) <> 1) Then
            LOut.Text = FD.SelectedPath
            BCmdDo.Enabled = Not (Dir(LOut.Text, FileAttribute.Directory) = "") And Not (Dir(LIn.Text, FileAttribute.Directory) = "")
        Else
            Beep()
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim seconds As Long, elapsed As Date
        ' The whole seconds since StDate are added to midnight to display as a time of day, so
        ' 3725 seconds shows as 01:02:05.
        seconds = DateDiff(DateInterval.Second, StDate, Now)
        elapsed = DateAdd(DateInterval.Second, seconds, CDate("00:00:00"))
        LT.Text = elapsed
    End Sub

    Private Sub ChMode2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChMode2.CheckedChanged

    End Sub

    ''' <summary>
    ''' A middle-button click sets Reg2 and stores 1 under Default\Reg2 in AppTitle's saved
    ''' settings.
    ''' </summary>
    Private Sub ChMode2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChMode2.MouseUp
        If e.Button = MouseButtons.Middle Then
            Reg2 = True
            SaveSetting(AppTitle, "Default", "Reg2", 1)
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppTitle = "ElvoVel"
        Dim tmpstr As String
        ' MyRegStr is built from the text that EnumNetworkAdapters returns.
        MyHard = EnumNetworkAdapters()
        MyRegStr = GetSetting(AppTitle, "Default", "MyRegStr", "")
        If MyRegStr = "" Then
            ' Each character pair is swapped, so "ABCD" becomes "BADC". With an odd length the
            ' last Mid(i+1) is empty, so "ABC" becomes "BAC".
            For i As Integer = 1 To MyHard.Length Step 2
                MyRegStr = MyRegStr & Mid(MyHard, i + 1, 1) & Mid(MyHard, i, 1)
            Next
            ' Both ends are padded with the rightmost Val(Label1.Tag) characters of the text of a
            ' Rnd() value.
            MyRegStr = Microsoft.VisualBasic.Right(Rnd(), Val(Label1.Tag)) & MyRegStr & Microsoft.VisualBasic.Right(Rnd(), Val(Label1.Tag))
        Else
            If MyRegStr.Length >= 12 Then
                For i As Integer = 1 To MyRegStr.Length Step 2
                    tmpstr = tmpstr & Mid(MyRegStr, i + 1, 1) & Mid(MyRegStr, i, 1)
                Next
                ' The saved code is pair-swapped again and padded the same way. It counts as
                ' registered when the result is at least 20 characters long and contains MyHard.
                tmpstr = Microsoft.VisualBasic.Right(Rnd(), Val(Label1.Tag)) & tmpstr & Microsoft.VisualBasic.Right(Rnd(), Val(Label1.Tag))
                If tmpstr.Length >= 20 And InStr(tmpstr, MyHard) Then
                    MyVLD = True
                    BReg.Text = "已注册"
                    BReg.Enabled = False
                    VLD = True
                End If
            End If
        End If
        CmbMode.SelectedIndex = 0
        Dim t As Integer
        t = InStrRev(Application.ExecutablePath, Path.DirectorySeparatorChar)
        ' AppPath is the executable's folder without a trailing separator.
        AppPath = Microsoft.VisualBasic.Left(Application.ExecutablePath, t - 1)
        Dim io As Boolean
        ' On success the first line is a version number. It is compared numerically with TV.Text,
        ' and any difference, not only a higher one, enables BUpdate.
        io = mDownloadFile("http://updates.example/downs/" & AppTitle & ".txt", AppPath & "\Info.txt")
        If io = True Then
            Dim sr As StreamReader
            sr = New StreamReader(AppPath & "\Info.txt")
            tmpstr = sr.ReadLine
            If Val(tmpstr) <> Val(TV.Text) Then
                BUpdate.Enabled = True
                Me.Text = Me.Tag & " 发现有更新版本，建议及时更新！"
            End If
            ' ReadToEnd consumes the rest of the file, so this body runs at most once.
            While (sr.EndOfStream = False)
                CustomStr = CustomStr & sr.ReadToEnd & vbCrLf
            End While
            sr.Close()
            ' The downloaded list is cached in settings, so the Else branch can still supply
            ' CustomStr to Vld2Test when the download fails.
            SaveSetting(AppTitle, "Default", "CustomStr", CustomStr)
        Else
            CustomStr = GetSetting(AppTitle, "Default", "CustomStr", "")
        End If
        LHelp.Text = "使用说明：" & vbCrLf _
                     & "指定输入主目录，内含若干个子文件夹，每个子文件夹含仅含有【x-不动产权籍调查表、x-草图、x-调查审核表、" _
                     & "x-房产分户、x-房屋调查表、x-界址成果、x-签章、x-权属来源、x-身份证、x-身份证证明、x-指界通知书、x-宗地】等12个" _
                     & "子文件夹，除了x是变量，表示单位/村庄名等可变外，其他子文件夹名不能变；每个子文件含有指定类型的文件；" _
                     & "按内置的规则自动生成一系列含有特定内容和特定文件名的整理归档后的地籍资料。"
        LOut.Text = AppPath & "\整理输出"
        On Error Resume Next
        ' CreateDirectory does nothing for an existing folder, and other errors are ignored by the
        ' Resume Next above.
        Directory.CreateDirectory(LOut.Text)

    End Sub

    ''' <summary>
    ''' Resets every control to disabled or hidden and then enables those the selected mode uses.
    ''' Mode 0 enables both folder pickers, the list and GrpSub0. Mode 1 enables only the input
    ''' picker and GrpSub1.
    ''' </summary>
    Private Sub CmbMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbMode.SelectedIndexChanged
        CmbClass.SelectedIndex = 0
        GrpSub0.Visible = False
        GrpSub1.Visible = False
        BCmdIn.Enabled = False
        BCmdOut.Enabled = False
        BAddFiles.Enabled = False
        ListBox1.Enabled = False
        LHelp.Text = "使用说明：" & vbCrLf & "无。"
        Select Case CmbMode.SelectedIndex
            Case 0
                BAddFiles.Enabled = False
                BCmdIn.Enabled = True
                BCmdOut.Enabled = True
                GrpSub0.Visible = True
                GrpSub0.Location = New Point(10, 15)
                ListBox1.Enabled = True
                ListBox1.Items.Clear()
                CmbClass.SelectedIndex = 0
                ' CmbClass is already 0 from the reset above, so assigning 0 again raises no
                ' change event. The direct call makes sure class 0's setup runs.
                CmbClass_SelectedIndexChanged(sender, e)
            Case 1
                BCmdIn.Enabled = True
                GrpSub1.Visible = True
                GrpSub1.Location = New Point(10, 15)
                ListBox1.Enabled = False
                ListBox1.Items.Clear()
                CmbExcel.SelectedIndex = 0
                ' The Excel combo handler is called directly for the same reason, since its event
                ' may not fire if index 0 was already selected.
                CmbExcel_SelectedIndexChanged(sender, e)
            Case Else
                ' An index outside 0 and 1 is set back to 0, which raises this handler again and
                ' runs the mode 0 setup.
                CmbMode.SelectedIndex = 0
                Beep()
        End Select
    End Sub
End Class
