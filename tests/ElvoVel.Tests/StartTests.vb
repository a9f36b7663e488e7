Imports ElvoVel

<TestFixture>
Public Class StartTests

    <Test>
    Public Sub StartShowsTheWindowUnregistered()
        Dim form As Form1 = Open()
        ' These checks cover the state right after load, with no settings changed.
        Assert.That(form.Icon, Iz.Not.Null)
        Assert.That(form.CmbMode.SelectedIndex, Iz.EqualTo(0))
        Assert.That(form.LHelp.Text, Does.StartWith("使用说明：").And.Contain("12个"))
        ' Loading the form is expected to create 整理输出 beside the running binaries.
        Assert.That(Directory.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "整理输出")))
        Assert.That(CommonDeclares.MyHard, Iz.Not.Empty)
        ' MyVLD False together with an enabled BReg is what this suite treats as unregistered.
        Assert.That(CommonDeclares.MyVLD, Iz.False)
        Assert.That(form.BReg.Enabled, Iz.True)
        Shut(form)
    End Sub

    <Test>
    Public Sub SelectorsSwitchPanelsAndModesThreeToSevenGoBack()
        Dim form As Form1 = Open()
        ' Class 2 turns on the naming and replace controls and checks ChInSite. Class 1 then
        ' reverses this, checking ChMode2 and clearing ChInSite.
        form.CmbClass.SelectedIndex = 2
        Assert.That(form.ChMul.Enabled And form.TName.Enabled And form.ChInSite.Checked And form.ChReplace.Enabled)
        Assert.That(form.BCmdOut.Enabled, Iz.False)
        form.CmbClass.SelectedIndex = 1
        Assert.That(form.ChMode2.Checked And Not form.TName.Enabled And Not form.ChInSite.Checked)
        ' Mode 1 swaps GrpSub0 for GrpSub1 and disables BCmdOut. TTotal stays off until Excel job
        ' 1 is picked.
        form.CmbMode.SelectedIndex = 1
        Assert.That(form.GrpSub1.Visible And Not form.GrpSub0.Visible And Not form.BCmdOut.Enabled)
        Assert.That(form.TTotal.Enabled, Iz.False)
        form.CmbExcel.SelectedIndex = 1
        Assert.That(form.TTotal.Enabled And form.TData.Enabled And form.TSheet.Enabled)
        ' The help text quotes TTotal's current text, so it changes as the field changes.
        Assert.That(form.LHelp.Text, Does.Contain(form.TTotal.Text))
        ' Mode 3 does not stick: the selection returns to 0, and mode 0's panel and output button
        ' come back.
        form.CmbMode.SelectedIndex = 3
        Assert.That(form.CmbMode.SelectedIndex, Iz.EqualTo(0))
        Assert.That(form.GrpSub0.Visible And form.BCmdOut.Enabled)
        Shut(form)
    End Sub

    <Test>
    Public Sub FieldRulesCleanTheirText()
        Dim form As Form1 = Open()
        form.CmbMode.SelectedIndex = 1
        form.CmbExcel.SelectedIndex = 1
        ' Until validation, TTotal holds the raw text, and the help label shows it unchanged.
        form.TTotal.Text = "a:b*"
        Assert.That(form.LHelp.Text, Does.Contain("a:b*"))
        form.TData.Text = "  "
        form.CmbClass.SelectedIndex = 2
        form.ChReplace.Checked = True
        Assert.That(form.TReplace.Enabled And form.ChFCXX.Enabled And form.TFCXX.Enabled)
        form.TReplace.Text = "old"
        form.TName.Text = ""
        ' ValidateChildren raises Validating on the child controls, so the field rules run without
        ' moving focus.
        form.ValidateChildren(ValidationConstraints.None)
        ' Validation removes ':' and '*' from the total name, so "a:b*" becomes "ab". A blank
        ' TData falls back to its Tag.
        Assert.That(form.TTotal.Text, Iz.EqualTo("ab"))
        Assert.That(form.TData.Text, Iz.EqualTo(form.TData.Tag))
        ' Validation adds a trailing '|' to the replace text, so "old" becomes "old|". An emptied
        ' TName becomes 宗地图、权调表, the folder name ExcelTests builds.
        Assert.That(form.TReplace.Text, Iz.EqualTo("old|"))
        Assert.That(form.TName.Text, Iz.EqualTo("宗地图、权调表"))
        form.ChFCXX.Checked = False
        Assert.That(form.TFCXX.Enabled, Iz.False)
        Shut(form)
    End Sub

    <Test>
    Public Sub WrongRegistrationCodeLeavesItUnregistered()
        Dim form As Form1 = Open()
        ' The typed code goes into the InputBox, which is then closed with OK. Single proves that
        ' the prompt, which shows MyHard, was the only window, so no message follows a wrong code.
        Using answers As New Dialogs("=0000111122223333444455556666")
            form.BReg.PerformClick()
            Assert.That(answers.Seen.Single(), Does.Contain(CommonDeclares.MyHard))
        End Using
        Using answers As New Dialogs("Cancel")
            form.BReg.PerformClick()
        End Using
        Assert.That(form.BReg.Enabled, Iz.True)
        Assert.That(CommonDeclares.MyVLD, Iz.False)
        ' A wrong code leaves the saved registration string empty.
        Assert.That(GetSetting("ElvoVel", "Default", "MyRegStr", ""), Iz.Empty)
        Shut(form)
    End Sub

    <Test>
    Public Sub AboutBoxHomeLinkAndCloseQuestion()
        Dim form As Form1 = Open()
        Using answers As New Dialogs("OK")
            form.BCmdAbout.PerformClick()
            Assert.That(answers.Seen.Single(), Does.Contain("地籍勘测资料专用整理器"))
        End Using
        ' Cancel on the close question keeps the form open and undisposed.
        Using answers As New Dialogs("Cancel")
            form.Close()
            Application.DoEvents()
            Assert.That(answers.Seen.Single(), Does.Contain("关闭程序"))
        End Using
        Assert.That(form.Visible And Not form.IsDisposed)
        ' LHome is raised through OnClick, and the request reaches the explorer log. Opened polls
        ' that log for up to five seconds.
        Raise(form.LHome, "OnClick")
        Assert.That(Explorer.Opened("http://www.softvendor.example"))
        Shut(form)
        Assert.That(form.Visible, Iz.False)
    End Sub

    <Test>
    Public Sub CodeToolSwapsPairsAndHidesWhenEmptied()
        Dim form As Form1 = Open()
        Raise(form.LT, "OnDoubleClick")
        Assert.That(form.TCode.Visible, Iz.True)
        form.TCode.Text = "abcdef"
        ' A double-click turns "abcdef" into 14 characters. Characters 4 to 9 are "badcfe", which
        ' is each adjacent pair swapped, with four characters on either side.
        Raise(form.TCode, "OnDoubleClick")
        Assert.That(form.TCode.Text.Length, Iz.EqualTo(14))
        Assert.That(form.TCode.Text.Substring(4, 6), Iz.EqualTo("badcfe"))
        ' Text that is only whitespace hides the code box again.
        form.TCode.Text = " "
        Assert.That(form.TCode.Visible, Iz.False)
        Shut(form)
    End Sub

    <Test>
    Public Sub FolderPickersEnableDoOnlyWhenBothFoldersExist()
        Dim form As Form1 = Open()
        Dim output As String = NewFolder("输出")
        ' The folder dialog is answered OK, so the preset SelectedPath is what the button takes.
        form.FD.SelectedPath = output
        Using answers As New Dialogs("OK")
            form.BCmdOut.PerformClick()
        End Using
        Assert.That(form.LOut.Text, Iz.EqualTo(output))
        ' With only an output folder set, 执行 stays disabled. It needs both folders.
        Assert.That(form.BCmdDo.Enabled, Iz.False)
        Dim input As String = NewFolder("输入")
        form.FD.SelectedPath = input
        Using answers As New Dialogs("OK")
            form.BCmdIn.PerformClick()
        End Using
        Assert.That(form.LIn.Text, Iz.EqualTo(input))
        Assert.That(form.BCmdDo.Enabled, Iz.True)
        ' An output folder inside the input folder is refused; a parent of the output is taken.
        Dim pickOutput = Sub(folder As String)
                             form.FD.SelectedPath = folder
                             Using answers As New Dialogs("OK")
                                 form.BCmdOut.PerformClick()
                             End Using
                         End Sub
        ' A folder inside the input folder is refused, and LOut keeps its earlier value.
        pickOutput(Directory.CreateDirectory(Path.Combine(input, "子")).FullName)
        Assert.That(form.LOut.Text, Iz.EqualTo(output))
        ' The parent of the output holds the GUID folder, which is not the input folder, so it is
        ' accepted.
        pickOutput(Path.GetDirectoryName(output))
        Assert.That(form.LOut.Text, Iz.EqualTo(Path.GetDirectoryName(output)))
        Shut(form)
    End Sub

    <Test>
    Public Sub RunFrameCountsTimeAndRestoresControls()
        Dim form As Form1 = Open()
        form.CmbMode.SelectedIndex = 1
        form.LIn.Text = NewFolder("空")
        form.BCmdDo.Enabled = True
        ' Each window stays open 1.5 seconds before it is answered. With two windows, at least 3
        ' seconds pass, so the elapsed time in LT must be non-zero. The pattern allows 1 to 9
        ' seconds.
        Using answers As New Dialogs("=", "OK") With {.Delay = TimeSpan.FromSeconds(1.5)}
            form.BCmdDo.PerformClick()
            Assert.That(answers.Seen.Last(), Does.Contain("Excel文档整理完毕"))
        End Using
        Assert.That(form.LT.Text, Does.Match("0?0:00:0[1-9]"))
        ' After the run, the title returns to the Tag text, and every control disabled during the
        ' run is enabled again.
        Assert.That(form.Text, Iz.EqualTo(form.Tag))
        Assert.That(form.BCmdDo.Enabled And form.BCmdIn.Enabled And form.GrpMain.Enabled And form.CmbMode.Enabled)
        ' A finished run asks the explorer to open the input folder.
        Assert.That(Explorer.Opened(form.LIn.Text))
        Shut(form)
    End Sub

    <Test>
    Public Sub RunWithoutInputFolderSaysSo()
        Dim form As Form1 = Open()
        ' With a missing input folder, the run only shows one message and then leaves the controls
        ' enabled.
        form.LIn.Text = "/nonexistent/input"
        form.BCmdDo.Enabled = True
        Using answers As New Dialogs("OK")
            form.BCmdDo.PerformClick()
            Assert.That(answers.Seen.Single(), Does.Contain("请指定待合并的文件所在的主目录"))
        End Using
        Assert.That(form.BCmdDo.Enabled And form.GrpMain.Enabled)
        Shut(form)
    End Sub
End Class
