Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every field is first reset to locked defaults, and each Case then enables only what its mode
    ''' uses. Switching away from index 2 therefore never leaves TName, TFile, ChInSite or ChReplace
    ''' editable. ChMode2 ends up checked only for index 1.
    ''' </summary>
    Private Sub CmbClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbClass.SelectedIndexChanged
        ChMode2.Checked = CmbClass.SelectedIndex = 1
        LFold.Text = "专用文件/文件夹名："
        TName.Text = "宗地图、权调表"
        TName.Enabled = False
        ChInSite.Enabled = False
        ChInSite.Checked = False

        LFile.Text = "专用文件名："
        TFile.Text = "权籍调查表.xls"
        TFile.Enabled = False
        ChMul.Enabled = False
        ChReplace.Enabled = False
        ' Unchecking here fires ChReplace_CheckedChanged when the box was checked, which disables
        ' TReplace, ChFCXX and TFCXX.
        ChReplace.Checked = False
        Select Case CmbClass.SelectedIndex
            Case 0
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "指定输入主目录，内含若干个子文件夹，每个子文件夹含仅含有【x-不动产权籍调查表、x-草图、x-调查审核表、x-房产分户、x-房屋调查表、x-界址成果、x-签章、x-权属来源、x-身份证、x-身份证证明、x-指界通知书、x-宗地】等12个子文件夹，除了x是变量，表示单位/村庄名等可变外，其他子文件夹名不能变；每个子文件含有指定类型的文件；按内置的规则自动生成一系列含有特定内容和特定文件名的整理归档后的地籍资料。"
            Case 1
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "指定输入主目录，内含若干个子文件夹，每个子文件夹含仅含有【x-不动产申请书、x-草图、x-地籍调查表、x-调查审核表、x-法人代表证明书、x-房屋权属界线图、x-分户、x-界址成果表、x-签章、x-权属来源、x-身份证、x-收件单、x-土地申请书、x-指界通知书、x-宗地】等15个子文件夹，除了x是变量，表示单位/村庄名等可变外，其他子文件夹名不能变；每个子文件含有指定类型的文件；按内置的规则自动生成一系列含有特定内容和特定文件名的整理归档后的地籍资料。"
            ' Only this mode enables ChMul, which makes ExcelToPdfs loop over top-level folders
            ' instead of a single input folder.
            Case 2
                ChMul.Enabled = True
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "指定输入主目录，内含若干个子文件夹Serial_XXX，每个子文件夹含有固定名称【宗地图、权掉表】的子文件夹，该子文件夹含有【权籍调查表.xls】特定文件，该文件依次含有【1.首页】、【2.宗地基本信息表】、【3.界址标示表】或【3.界址标识表】、【5.界址点成果表】、【7.界址说明表】、【9.宗地面积分摊表】、【10.房屋基本信息调查表】、【11.宅基地信息表】等表，将每个表转换成独立pdf，将【4.界址签章表.jpg】、【8.调查审核表.jpg】、【12.指界通知书.jpg】分别转换成pdf，将【6.宗地图.dwg】转换成pdf，最后将所得的所有pdf按标号顺序拼合成一个大pdf文件，以【Serial_XXX_权属调查表】为名，保存到指定输出目录中或跟【权籍调查表.xls】同文件夹中，得到整理归档后的地籍资料。" & vbCrLf & _
                             "其中专用文件名、专用文件夹名、Serial_XXX是变量；其他是非变量。"
                LFold.Text = "专用文件夹名："
                TName.Text = "宗地图、权调表"
                TName.Enabled = True
                TName.Focus()
                LFile.Text = "专用文件名："
                TFile.Text = "权籍调查表.xls"
                TFile.Enabled = True
                ' Checking ChInSite fires ChInSite_CheckedChanged, which disables BCmdOut.
                ' ExcelToPdfs then writes each PDF beside its workbook instead of under LOut.
                ChInSite.Checked = True
                ChInSite.Enabled = True
                ChReplace.Enabled = True
                ChReplace.Checked = False
            Case Else
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "无"
        End Select

    End Sub

    Private Sub BReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BReg.Click
        ' The default text shows MyHard so it can be copied. Cancel or a blank entry returns an
        ' empty string, and the next line exits.
        Dim AList As String = InputBox("请输入您获取的合法的本机授权码(单机绑定￥1498/份)：", "注册", "您本机的机器码（发给QQ10000000）：" & MyHard)
        If Trim(AList) = "" Then Exit Sub
        ' Label1.Tag holds a count n. Mid from n+1 drops the first n characters, and the Left call
        ' drops the last n. With n = 2, "xxABCDEFGHIJKLyy" becomes "ABCDEFGHIJKL".
        AList = Mid(AList, CInt(Val(Label1.Tag) + 1))
        AList = Microsoft.VisualBasic.Left(AList, CInt(Len(AList) - Val(Label1.Tag)))
        ' The entry is accepted when either string contains the other and the trimmed entry is at
        ' least 12 characters. It is then stored with SaveSetting, and both flags are set.
        ' ExcelToPdfs reads them to lift its one-folder and five-parcel limits.
        If ((InStr(MyRegStr, AList) > 0) Or (InStr(AList, MyRegStr) > 0)) And AList.Length >= 12 Then
            SaveSetting(AppTitle, "Default", "MyRegStr", AList)
            MyVLD = True
            VLD = True
            BReg.Text = "已注册"
            BReg.Enabled = False
        End If
    End Sub

    Private Sub BUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUpdate.Click

        ' The download is synchronous, so the form is disabled meanwhile. It is re-enabled on
        ' every path except answering Yes.
        Me.Enabled = False
        ' mDownloadFile swallows every exception and returns False, so network and disk errors
        ' both land in the failure branch below.
        Dim AResult As Boolean = mDownloadFile("http://www.softvendor.example/downs/" & AppTitle & ".rar", AppPath & "\" & AppTitle & ".rar")
        If AResult Then
            Dim AR2 As MsgBoxResult
            ' explorer /select opens the folder with the downloaded archive highlighted.
            Shell("explorer.exe /select, """ & AppPath & "\" & AppTitle & ".rar""", AppWinStyle.NormalFocus)
            AR2 = MsgBox("更新文件下载完毕！请关闭程序，右键该升级包，选择解压到当前文件夹下覆盖所有完成更新。" & vbCrLf & "立即更新？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "消息")
            ' Yes ends the process at once with End, so the archive can be extracted over the
            ' program's files.
            If AR2 = MsgBoxResult.Yes Then
                End
            Else
                Me.Enabled = True
                BUpdate.Enabled = True
            End If
        Else
            MsgBox("更新文件下载失败！请稍候重试！", MsgBoxStyle.Exclamation, "消息")
            Me.Enabled = True
            BUpdate.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The box is hidden again by TCode_TextChanged once its text becomes blank.
    ''' </summary>
    Private Sub LT_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LT.DoubleClick
        TCode.Visible = True
    End Sub

    Private Sub TCode_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TCode.DoubleClick
        Dim transBS As String

        ' Swaps each pair of characters, so "ABCDE" gives "BADCE". With odd length, the last
        ' character stays in place because Mid past the end returns "".
        Dim ASS = TCode.Text
        For I = 1 To ASS.Length Step 2
            transBS &= Mid(ASS, I + 1, 1) & Mid(ASS, I, 1)
        Next
        ' Rnd returns a Single in [0,1). Right takes up to four trailing characters of its text
        ' form as padding on each side.
        TCode.Text = Microsoft.VisualBasic.Right(Rnd(), 4) & transBS & Microsoft.VisualBasic.Right(Rnd(), 4)

    End Sub

    Private Sub TCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TCode.TextChanged
        If TCode.Text.Trim = "" Then TCode.Visible = False
    End Sub

    Private Sub LHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LHome.Click
        Shell("explorer.exe http://www.softvendor.example", AppWinStyle.NormalFocus)
    End Sub

    ''' <summary>
    ''' Only index 1 enables TData, TSheet and TTotal. Its help text embeds their current values.
    ''' </summary>
    Private Sub CmbExcel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbExcel.SelectedIndexChanged
        TData.Enabled = False
        TSheet.Enabled = False
        TTotal.Enabled = False
        Select Case CmbExcel.SelectedIndex
            Case 0
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "【房产信息】子文件夹中含有1-20个子文件夹，比如【F0001】,【F0002】,...,将【F0001】子文件夹中的【不动产测量报告书.xls】中的【界址点成果】工作表，移动到跟【房产信息】子文件夹同目录的【宗地图、权调表】子文件夹内的【权籍调查表.xls】的【界址标示表】的后面，并删除【F0001】-【00nx】子文件夹中每个【不动产测量报告书.xls】中的【界址点成果】"
            Case 1
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "将主目录下每一个子目录中【" & TTotal.Text & "】子文件夹下的每一个文件名中含有【" & TData.Text & "】关键词的数据表中的【" & TSheet.Text & "】表中特定的数据，即界址起止点数据、界址点间距、界址线类型、界址线位置等数据依次汇总到【" & TTotal.Text & "。xls】的一张表中，汇总表同目录原位保存。"
                TData.Enabled = True
                TSheet.Enabled = True
                TTotal.Enabled = True
                TTotal.Focus()
            Case Else
                LHelp.Text = "使用说明：" & vbCrLf & _
                             "无"
        End Select

    End Sub

    Private Sub BAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAddFiles.Click

    End Sub

    Private Sub TName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TName.TextChanged, TFile.TextChanged
    End Sub

    ''' <summary>
    ''' One handler serves both boxes and normalises both on each pass. A blank value reverts to its
    ''' default only in mode index 2. ExcelToPdfs needs TFile to contain a dot when ChInSite is
    ''' checked.
    ''' </summary>
    Private Sub TName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TName.Validating, TFile.Validating
        Dim ARes As String = TName.Text.Trim
        If ARes = "" AndAlso CmbClass.SelectedIndex = 2 Then ARes = "宗地图、权调表"
        TName.Text = ARes
        ARes = TFile.Text.Trim
        If ARes = "" AndAlso CmbClass.SelectedIndex = 2 Then ARes = "权籍调查表.xls"
        TFile.Text = ARes

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
    End Sub

    Private Sub ChInSite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChInSite.CheckedChanged
        ' BCmdOut is enabled only when output goes to a separate folder rather than beside each
        ' workbook.
        BCmdOut.Enabled = Not ChInSite.Checked
    End Sub

    ''' <summary>
    ''' The same help text as CmbExcel case 1, rebuilt from all three boxes whenever any of them
    ''' changes.
    ''' </summary>
    Private Sub TTotal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TTotal.TextChanged
        LHelp.Text = "使用说明：" & vbCrLf & _
             "将主目录下每一个子目录中【" & TTotal.Text & "】子文件夹下的每一个文件名中含有【" & TData.Text & "】关键词的数据表中的【" & TSheet.Text & "】表中特定的数据，即界址起止点数据、界址点间距、界址线类型、界址线位置等数据依次汇总到【" & TTotal.Text & "。xls】的一张表中，汇总表同目录原位保存。"
    End Sub

    Private Sub TTotal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TTotal.Validating
        Dim ARes As String = TTotal.Text.Trim
        ' Strips characters Windows forbids in file names, so "a/b?" becomes "ab". If nothing is
        ' left, the Tag value is used instead.
        ARes = System.Text.RegularExpressions.Regex.Replace(ARes, "[\:\*\>\<\|\\\/\?\""]+", "")
        If ARes = "" Then ARes = TTotal.Tag
        TTotal.Text = ARes
    End Sub

    Private Sub TData_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TData.TextChanged
        LHelp.Text = "使用说明：" & vbCrLf & _
             "将主目录下每一个子目录中【" & TTotal.Text & "】子文件夹下的每一个文件名中含有【" & TData.Text & "】关键词的数据表中的【" & TSheet.Text & "】表中特定的数据，即界址起止点数据、界址点间距、界址线类型、界址线位置等数据依次汇总到【" & TTotal.Text & "。xls】的一张表中，汇总表同目录原位保存。"

    End Sub

    Private Sub TData_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TData.Validating
        Dim ARes As String = TData.Text.Trim
        ARes = System.Text.RegularExpressions.Regex.Replace(ARes, "[\:\*\>\<\|\\\/\?\""]+", "")
        If ARes = "" Then ARes = TData.Tag
        TData.Text = ARes
    End Sub

    Private Sub TSheet_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSheet.TextChanged
        LHelp.Text = "使用说明：" & vbCrLf & _
            "将主目录下每一个子目录中【" & TTotal.Text & "】子文件夹下的每一个文件名中含有【" & TData.Text & "】关键词的数据表中的【" & TSheet.Text & "】表中特定的数据，即界址起止点数据、界址点间距、界址线类型、界址线位置等数据依次汇总到【" & TTotal.Text & "。xls】的一张表中，汇总表同目录原位保存。"

    End Sub

    Private Sub TSheet_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TSheet.Validating
        Dim ARes As String = TSheet.Text.Trim
        ARes = System.Text.RegularExpressions.Regex.Replace(ARes, "[\:\*\>\<\|\\\/\?\""]+", "")
        If ARes = "" Then ARes = TSheet.Tag
        TSheet.Text = ARes
    End Sub

    ''' <summary>
    ''' ChFCXX is forced checked every time, so TFCXX ends up enabled exactly when ChReplace is
    ''' checked. The assignment on the last line overrides what ChFCXX_CheckedChanged set.
    ''' </summary>
    Private Sub ChReplace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChReplace.CheckedChanged
        TReplace.Enabled = ChReplace.Checked
        ChFCXX.Checked = True
        ChFCXX.Enabled = ChReplace.Checked
        TFCXX.Enabled = (ChFCXX.Checked And ChReplace.Checked)
    End Sub

    Private Sub TReplace_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TReplace.TextChanged
    End Sub


    ''' <summary>
    ''' A blank entry falls back to Tag. The text always ends up holding at least one "|", so "old"
    ''' becomes "old|".
    ''' </summary>
    Private Sub TReplace_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TReplace.Validating
        Dim ARes As String = TReplace.Text.Trim
        If ARes = "" Then ARes = TReplace.Tag
        If InStr(ARes, "|") = 0 Then ARes = ARes & "|"
        TReplace.Text = ARes
    End Sub


    Private Sub TFCXX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TFCXX.TextChanged
        ' The tooltip names the folder that ExcelToPdfs opens under each parcel to update property
        ' workbooks when ChFCXX is checked.
        ToolTip1.SetToolTip(ChFCXX, "同时替换【" & TFCXX.Text & "】文件夹下Excel表中的对应信息")
    End Sub

    ''' <summary>
    ''' The Tag fallback is applied twice: before stripping, for blank input, and after it, for
    ''' input made only of forbidden characters such as "??".
    ''' </summary>
    Private Sub TFCXX_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TFCXX.Validating
        Dim ARes As String = TFCXX.Text.Trim
        If ARes = "" Then ARes = TFCXX.Tag
        ARes = System.Text.RegularExpressions.Regex.Replace(ARes, "[\:\*\>\<\|\\\/\?\""]+", "")
        If ARes = "" Then ARes = TFCXX.Tag
        TFCXX.Text = ARes
    End Sub

    Private Sub ChFCXX_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChFCXX.CheckedChanged
        ' The enable set here is overridden by ChReplace_CheckedChanged whenever that handler runs
        ' after it.
        TFCXX.Enabled = ChFCXX.Checked
    End Sub

End Class
