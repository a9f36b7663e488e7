Partial Class Form1
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.FD = New System.Windows.Forms.FolderBrowserDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LIn = New System.Windows.Forms.Label
        Me.BCmdIn = New System.Windows.Forms.Button
        Me.ChAllToOne = New System.Windows.Forms.CheckBox
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.BAddFiles = New System.Windows.Forms.Button
        Me.ChMul = New System.Windows.Forms.CheckBox
        Me.ChInSite = New System.Windows.Forms.CheckBox
        Me.TReplace = New System.Windows.Forms.TextBox
        Me.ChReplace = New System.Windows.Forms.CheckBox
        Me.ChFCXX = New System.Windows.Forms.CheckBox
        Me.BCmdAbout = New System.Windows.Forms.Button
        Me.ChSub = New System.Windows.Forms.CheckBox
        Me.BCmdDo = New System.Windows.Forms.Button
        Me.BCmdOut = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LOut = New System.Windows.Forms.Label
        Me.LT = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ChMode2 = New System.Windows.Forms.CheckBox
        Me.CmbMode = New System.Windows.Forms.ComboBox
        Me.LFoldFiles = New System.Windows.Forms.Label
        Me.GrpMain = New System.Windows.Forms.GroupBox
        Me.GrpSub0 = New System.Windows.Forms.GroupBox
        Me.TFCXX = New System.Windows.Forms.TextBox
        Me.TFile = New System.Windows.Forms.TextBox
        Me.TName = New System.Windows.Forms.TextBox
        Me.LFile = New System.Windows.Forms.Label
        Me.LFold = New System.Windows.Forms.Label
        Me.CmbClass = New System.Windows.Forms.ComboBox
        Me.GrpSub1 = New System.Windows.Forms.GroupBox
        Me.TSheet = New System.Windows.Forms.TextBox
        Me.LSheet = New System.Windows.Forms.Label
        Me.TData = New System.Windows.Forms.TextBox
        Me.LData = New System.Windows.Forms.Label
        Me.LTotal = New System.Windows.Forms.Label
        Me.TTotal = New System.Windows.Forms.TextBox
        Me.CmbExcel = New System.Windows.Forms.ComboBox
        Me.LHelp = New System.Windows.Forms.Label
        Me.BReg = New System.Windows.Forms.Button
        Me.BUpdate = New System.Windows.Forms.Button
        Me.TV = New System.Windows.Forms.TextBox
        Me.TCode = New System.Windows.Forms.TextBox
        Me.LHome = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LST = New System.Windows.Forms.Label
        Me.GrpMain.SuspendLayout()
        Me.GrpSub0.SuspendLayout()
        Me.GrpSub1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LIn
        '
        Me.LIn.AutoSize = True
        Me.LIn.Location = New System.Drawing.Point(87, 40)
        Me.LIn.Name = "LIn"
        Me.LIn.Size = New System.Drawing.Size(23, 12)
        Me.LIn.TabIndex = 14
        Me.LIn.Text = "C:\"
        Me.ToolTip1.SetToolTip(Me.LIn, "所有的Pdf文档必须处于本主目录下的子文件夹中")
        '
        'BCmdIn
        '
        Me.BCmdIn.Location = New System.Drawing.Point(8, 7)
        Me.BCmdIn.Name = "BCmdIn"
        Me.BCmdIn.Size = New System.Drawing.Size(110, 30)
        Me.BCmdIn.TabIndex = 11
        Me.BCmdIn.Tag = "输入主目录(&I)..."
        Me.BCmdIn.Text = "输入主目录(&I)..."
        Me.ToolTip1.SetToolTip(Me.BCmdIn, "所有的Pdf文档必须处于子文件夹中")
        Me.BCmdIn.UseVisualStyleBackColor = True
        '
        'ChAllToOne
        '
        Me.ChAllToOne.AutoSize = True
        Me.ChAllToOne.Location = New System.Drawing.Point(133, 224)
        Me.ChAllToOne.Name = "ChAllToOne"
        Me.ChAllToOne.Size = New System.Drawing.Size(252, 16)
        Me.ChAllToOne.TabIndex = 13
        Me.ChAllToOne.Text = "每个子文件中所有Pdf合并成一个Pdf大文档"
        Me.ToolTip1.SetToolTip(Me.ChAllToOne, "合并后的大文档以其子文件夹名为名，保存于其上一级目录中，且同时删除源文件")
        Me.ChAllToOne.UseVisualStyleBackColor = True
        Me.ChAllToOne.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.Enabled = False
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(4, 242)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(609, 136)
        Me.ListBox1.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.ListBox1, "右键清空列表；双击删除当前行")
        '
        'BAddFiles
        '
        Me.BAddFiles.Enabled = False
        Me.BAddFiles.Location = New System.Drawing.Point(236, 7)
        Me.BAddFiles.Name = "BAddFiles"
        Me.BAddFiles.Size = New System.Drawing.Size(96, 30)
        Me.BAddFiles.TabIndex = 28
        Me.BAddFiles.Text = "添加(&A)..."
        Me.ToolTip1.SetToolTip(Me.BAddFiles, "添加文件/文件夹")
        Me.BAddFiles.UseVisualStyleBackColor = True
        '
        'ChMul
        '
        Me.ChMul.AutoSize = True
        Me.ChMul.Enabled = False
        Me.ChMul.Location = New System.Drawing.Point(207, 16)
        Me.ChMul.Name = "ChMul"
        Me.ChMul.Size = New System.Drawing.Size(84, 16)
        Me.ChMul.TabIndex = 27
        Me.ChMul.Text = "多单位模式"
        Me.ToolTip1.SetToolTip(Me.ChMul, "勾选则为：【保定镇-->石榴村--->韦小宝家】样式，主目录为【保定镇】" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "取消勾选则为：【石榴村--->韦小宝家】样式，主目录为【石榴村】")
        Me.ChMul.UseVisualStyleBackColor = True
        '
        'ChInSite
        '
        Me.ChInSite.AutoSize = True
        Me.ChInSite.Location = New System.Drawing.Point(207, 30)
        Me.ChInSite.Name = "ChInSite"
        Me.ChInSite.Size = New System.Drawing.Size(72, 16)
        Me.ChInSite.TabIndex = 28
        Me.ChInSite.Text = "原位保存"
        Me.ToolTip1.SetToolTip(Me.ChInSite, "生成的Pdf文件保存在跟原Excel文件同目录")
        Me.ChInSite.UseVisualStyleBackColor = True
        '
        'TReplace
        '
        Me.TReplace.Enabled = False
        Me.TReplace.Location = New System.Drawing.Point(297, 36)
        Me.TReplace.Multiline = True
        Me.TReplace.Name = "TReplace"
        Me.TReplace.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TReplace.Size = New System.Drawing.Size(290, 58)
        Me.TReplace.TabIndex = 30
        Me.TReplace.Tag = "青松村民委员会|青菘村民委员会"
        Me.TReplace.Text = "青松村民委员会|青菘村民委员会"
        Me.ToolTip1.SetToolTip(Me.TReplace, "待替换的原数据与替换后的新数据之间用|分隔")
        '
        'ChReplace
        '
        Me.ChReplace.AutoSize = True
        Me.ChReplace.Enabled = False
        Me.ChReplace.Location = New System.Drawing.Point(297, 16)
        Me.ChReplace.Name = "ChReplace"
        Me.ChReplace.Size = New System.Drawing.Size(72, 16)
        Me.ChReplace.TabIndex = 29
        Me.ChReplace.Text = "数据替换"
        Me.ToolTip1.SetToolTip(Me.ChReplace, "某些特定的文档/表中的特定内容" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "实施全部替换或者单次替换。")
        Me.ChReplace.UseVisualStyleBackColor = True
        '
        'ChFCXX
        '
        Me.ChFCXX.AutoSize = True
        Me.ChFCXX.Enabled = False
        Me.ChFCXX.Location = New System.Drawing.Point(382, 17)
        Me.ChFCXX.Name = "ChFCXX"
        Me.ChFCXX.Size = New System.Drawing.Size(96, 16)
        Me.ChFCXX.TabIndex = 31
        Me.ChFCXX.Text = "替换房产信息"
        Me.ToolTip1.SetToolTip(Me.ChFCXX, "同时替换房产信息文件夹下Excel表中的对应信息")
        Me.ChFCXX.UseVisualStyleBackColor = True
        '
        'BCmdAbout
        '
        Me.BCmdAbout.Location = New System.Drawing.Point(579, 7)
        Me.BCmdAbout.Name = "BCmdAbout"
        Me.BCmdAbout.Size = New System.Drawing.Size(34, 30)
        Me.BCmdAbout.TabIndex = 15
        Me.BCmdAbout.Text = "?"
        Me.BCmdAbout.UseVisualStyleBackColor = True
        '
        'ChSub
        '
        Me.ChSub.AutoSize = True
        Me.ChSub.Checked = True
        Me.ChSub.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChSub.Enabled = False
        Me.ChSub.Location = New System.Drawing.Point(313, 73)
        Me.ChSub.Name = "ChSub"
        Me.ChSub.Size = New System.Drawing.Size(72, 16)
        Me.ChSub.TabIndex = 13
        Me.ChSub.Text = "含子文件"
        Me.ChSub.UseVisualStyleBackColor = True
        '
        'BCmdDo
        '
        Me.BCmdDo.BackColor = System.Drawing.Color.Fuchsia
        Me.BCmdDo.Enabled = False
        Me.BCmdDo.Location = New System.Drawing.Point(427, 7)
        Me.BCmdDo.Name = "BCmdDo"
        Me.BCmdDo.Size = New System.Drawing.Size(72, 30)
        Me.BCmdDo.TabIndex = 12
        Me.BCmdDo.Tag = "执行"
        Me.BCmdDo.Text = "执行(&M)"
        Me.BCmdDo.UseVisualStyleBackColor = False
        '
        'BCmdOut
        '
        Me.BCmdOut.Location = New System.Drawing.Point(124, 7)
        Me.BCmdOut.Name = "BCmdOut"
        Me.BCmdOut.Size = New System.Drawing.Size(113, 30)
        Me.BCmdOut.TabIndex = 11
        Me.BCmdOut.Tag = "输出目录(&O)..."
        Me.BCmdOut.Text = "输出目录(&O)..."
        Me.BCmdOut.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 12)
        Me.Label1.TabIndex = 16
        Me.Label1.Tag = "4"
        Me.Label1.Text = "输入主目录:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "输出目录:"
        '
        'LOut
        '
        Me.LOut.AutoSize = True
        Me.LOut.Location = New System.Drawing.Point(87, 52)
        Me.LOut.Name = "LOut"
        Me.LOut.Size = New System.Drawing.Size(41, 12)
        Me.LOut.TabIndex = 17
        Me.LOut.Text = "C:\Out"
        '
        'LT
        '
        Me.LT.AutoSize = True
        Me.LT.Location = New System.Drawing.Point(400, 72)
        Me.LT.Name = "LT"
        Me.LT.Size = New System.Drawing.Size(53, 12)
        Me.LT.TabIndex = 18
        Me.LT.Text = "00:00:00"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'ChMode2
        '
        Me.ChMode2.AutoSize = True
        Me.ChMode2.Location = New System.Drawing.Point(469, 71)
        Me.ChMode2.Name = "ChMode2"
        Me.ChMode2.Size = New System.Drawing.Size(54, 16)
        Me.ChMode2.TabIndex = 19
        Me.ChMode2.Text = "模式2"
        Me.ChMode2.UseVisualStyleBackColor = True
        Me.ChMode2.Visible = False
        '
        'CmbMode
        '
        Me.CmbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMode.FormattingEnabled = True
        Me.CmbMode.Items.AddRange(New Object() {"1.地籍档案/勘察资料整理", "2.Excel整理/处理", "3.图片处理/整理", "4.CAD转Pdf/JPG/Tiff", "5.Word整理处理", "6.Pdf整理处理", "7.字符处理"})
        Me.CmbMode.Location = New System.Drawing.Point(8, 67)
        Me.CmbMode.Name = "CmbMode"
        Me.CmbMode.Size = New System.Drawing.Size(299, 20)
        Me.CmbMode.TabIndex = 21
        '
        'LFoldFiles
        '
        Me.LFoldFiles.AutoSize = True
        Me.LFoldFiles.Location = New System.Drawing.Point(11, 224)
        Me.LFoldFiles.Name = "LFoldFiles"
        Me.LFoldFiles.Size = New System.Drawing.Size(107, 12)
        Me.LFoldFiles.TabIndex = 25
        Me.LFoldFiles.Text = "文件/文件夹列表："
        '
        'GrpMain
        '
        Me.GrpMain.Controls.Add(Me.GrpSub0)
        Me.GrpMain.Controls.Add(Me.GrpSub1)
        Me.GrpMain.Location = New System.Drawing.Point(8, 93)
        Me.GrpMain.Name = "GrpMain"
        Me.GrpMain.Size = New System.Drawing.Size(605, 121)
        Me.GrpMain.TabIndex = 26
        Me.GrpMain.TabStop = False
        Me.GrpMain.Text = "参数设置:"
        '
        'GrpSub0
        '
        Me.GrpSub0.Controls.Add(Me.TFCXX)
        Me.GrpSub0.Controls.Add(Me.ChFCXX)
        Me.GrpSub0.Controls.Add(Me.TReplace)
        Me.GrpSub0.Controls.Add(Me.ChReplace)
        Me.GrpSub0.Controls.Add(Me.ChInSite)
        Me.GrpSub0.Controls.Add(Me.ChMul)
        Me.GrpSub0.Controls.Add(Me.TFile)
        Me.GrpSub0.Controls.Add(Me.TName)
        Me.GrpSub0.Controls.Add(Me.LFile)
        Me.GrpSub0.Controls.Add(Me.LFold)
        Me.GrpSub0.Controls.Add(Me.CmbClass)
        Me.GrpSub0.Location = New System.Drawing.Point(6, 19)
        Me.GrpSub0.Name = "GrpSub0"
        Me.GrpSub0.Size = New System.Drawing.Size(593, 96)
        Me.GrpSub0.TabIndex = 0
        Me.GrpSub0.TabStop = False
        Me.GrpSub0.Text = "地籍档案资料整理处理设置："
        '
        'TFCXX
        '
        Me.TFCXX.Enabled = False
        Me.TFCXX.Location = New System.Drawing.Point(484, 11)
        Me.TFCXX.MaxLength = 20
        Me.TFCXX.Name = "TFCXX"
        Me.TFCXX.Size = New System.Drawing.Size(100, 21)
        Me.TFCXX.TabIndex = 32
        Me.TFCXX.Tag = "房产信息"
        Me.TFCXX.Text = "房产信息"
        '
        'TFile
        '
        Me.TFile.Enabled = False
        Me.TFile.Location = New System.Drawing.Point(137, 70)
        Me.TFile.MaxLength = 50
        Me.TFile.Name = "TFile"
        Me.TFile.Size = New System.Drawing.Size(130, 21)
        Me.TFile.TabIndex = 26
        Me.TFile.Text = "权籍调查表.xls"
        '
        'TName
        '
        Me.TName.Enabled = False
        Me.TName.Location = New System.Drawing.Point(137, 50)
        Me.TName.MaxLength = 50
        Me.TName.Name = "TName"
        Me.TName.Size = New System.Drawing.Size(130, 21)
        Me.TName.TabIndex = 26
        Me.TName.Text = "宗地图、权调表"
        '
        'LFile
        '
        Me.LFile.AutoSize = True
        Me.LFile.Location = New System.Drawing.Point(12, 70)
        Me.LFile.Name = "LFile"
        Me.LFile.Size = New System.Drawing.Size(119, 12)
        Me.LFile.TabIndex = 25
        Me.LFile.Text = "专用文件/文件夹名："
        '
        'LFold
        '
        Me.LFold.AutoSize = True
        Me.LFold.Location = New System.Drawing.Point(12, 50)
        Me.LFold.Name = "LFold"
        Me.LFold.Size = New System.Drawing.Size(119, 12)
        Me.LFold.TabIndex = 25
        Me.LFold.Text = "专用文件/文件夹名："
        '
        'CmbClass
        '
        Me.CmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbClass.FormattingEnabled = True
        Me.CmbClass.Items.AddRange(New Object() {"地籍档案勘察资料整理模式1", "地籍档案勘察资料整理模式2", "地籍档案勘察资料整理模式3"})
        Me.CmbClass.Location = New System.Drawing.Point(18, 20)
        Me.CmbClass.Name = "CmbClass"
        Me.CmbClass.Size = New System.Drawing.Size(183, 20)
        Me.CmbClass.TabIndex = 24
        '
        'GrpSub1
        '
        Me.GrpSub1.Controls.Add(Me.TSheet)
        Me.GrpSub1.Controls.Add(Me.LSheet)
        Me.GrpSub1.Controls.Add(Me.TData)
        Me.GrpSub1.Controls.Add(Me.LData)
        Me.GrpSub1.Controls.Add(Me.LTotal)
        Me.GrpSub1.Controls.Add(Me.TTotal)
        Me.GrpSub1.Controls.Add(Me.CmbExcel)
        Me.GrpSub1.Location = New System.Drawing.Point(510, 64)
        Me.GrpSub1.Name = "GrpSub1"
        Me.GrpSub1.Size = New System.Drawing.Size(559, 79)
        Me.GrpSub1.TabIndex = 1
        Me.GrpSub1.TabStop = False
        Me.GrpSub1.Text = "Excel资料整理/处理设置："
        Me.GrpSub1.Visible = False
        '
        'TSheet
        '
        Me.TSheet.Enabled = False
        Me.TSheet.Location = New System.Drawing.Point(416, 49)
        Me.TSheet.MaxLength = 20
        Me.TSheet.Name = "TSheet"
        Me.TSheet.Size = New System.Drawing.Size(125, 21)
        Me.TSheet.TabIndex = 6
        Me.TSheet.Tag = "界址标示表"
        Me.TSheet.Text = "界址标示表"
        '
        'LSheet
        '
        Me.LSheet.AutoSize = True
        Me.LSheet.Location = New System.Drawing.Point(342, 53)
        Me.LSheet.Name = "LSheet"
        Me.LSheet.Size = New System.Drawing.Size(77, 12)
        Me.LSheet.TabIndex = 5
        Me.LSheet.Text = "被汇总表名："
        '
        'TData
        '
        Me.TData.Enabled = False
        Me.TData.Location = New System.Drawing.Point(247, 50)
        Me.TData.MaxLength = 20
        Me.TData.Name = "TData"
        Me.TData.Size = New System.Drawing.Size(89, 21)
        Me.TData.TabIndex = 4
        Me.TData.Tag = "地籍调查表"
        Me.TData.Text = "地籍调查表"
        '
        'LData
        '
        Me.LData.AutoSize = True
        Me.LData.Location = New System.Drawing.Point(17, 52)
        Me.LData.Name = "LData"
        Me.LData.Size = New System.Drawing.Size(221, 12)
        Me.LData.TabIndex = 3
        Me.LData.Tag = "被汇总的数据源文件名含有指定关键词："
        Me.LData.Text = "被汇总的数据源文件名含有指定关键词："
        '
        'LTotal
        '
        Me.LTotal.AutoSize = True
        Me.LTotal.Location = New System.Drawing.Point(236, 22)
        Me.LTotal.Name = "LTotal"
        Me.LTotal.Size = New System.Drawing.Size(89, 12)
        Me.LTotal.TabIndex = 2
        Me.LTotal.Text = "汇总表文件名："
        '
        'TTotal
        '
        Me.TTotal.Enabled = False
        Me.TTotal.Location = New System.Drawing.Point(327, 19)
        Me.TTotal.MaxLength = 100
        Me.TTotal.Name = "TTotal"
        Me.TTotal.Size = New System.Drawing.Size(214, 21)
        Me.TTotal.TabIndex = 1
        Me.TTotal.Tag = "标示表生成入库表"
        Me.TTotal.Text = "标示表生成入库表"
        '
        'CmbExcel
        '
        Me.CmbExcel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbExcel.FormattingEnabled = True
        Me.CmbExcel.Items.AddRange(New Object() {"1.Excel表格移动", "2.Excel数据汇总"})
        Me.CmbExcel.Location = New System.Drawing.Point(14, 23)
        Me.CmbExcel.Name = "CmbExcel"
        Me.CmbExcel.Size = New System.Drawing.Size(203, 20)
        Me.CmbExcel.TabIndex = 0
        '
        'LHelp
        '
        Me.LHelp.Location = New System.Drawing.Point(619, 9)
        Me.LHelp.Name = "LHelp"
        Me.LHelp.Size = New System.Drawing.Size(185, 329)
        Me.LHelp.TabIndex = 27
        Me.LHelp.Text = "使用说明:"
        '
        'BReg
        '
        Me.BReg.Location = New System.Drawing.Point(338, 7)
        Me.BReg.Name = "BReg"
        Me.BReg.Size = New System.Drawing.Size(83, 30)
        Me.BReg.TabIndex = 29
        Me.BReg.Tag = "934565565343545"
        Me.BReg.Text = "注册(&R)"
        Me.BReg.UseVisualStyleBackColor = True
        '
        'BUpdate
        '
        Me.BUpdate.BackColor = System.Drawing.Color.Lime
        Me.BUpdate.Enabled = False
        Me.BUpdate.Location = New System.Drawing.Point(504, 7)
        Me.BUpdate.Name = "BUpdate"
        Me.BUpdate.Size = New System.Drawing.Size(75, 30)
        Me.BUpdate.TabIndex = 30
        Me.BUpdate.Text = "更新(&U)"
        Me.BUpdate.UseVisualStyleBackColor = False
        '
        'TV
        '
        Me.TV.Location = New System.Drawing.Point(569, 72)
        Me.TV.Name = "TV"
        Me.TV.Size = New System.Drawing.Size(46, 21)
        Me.TV.TabIndex = 31
        Me.TV.Tag = "100"
        Me.TV.Text = "018"
        Me.TV.Visible = False
        '
        'TCode
        '
        Me.TCode.Location = New System.Drawing.Point(212, 260)
        Me.TCode.Name = "TCode"
        Me.TCode.Size = New System.Drawing.Size(377, 21)
        Me.TCode.TabIndex = 32
        Me.TCode.Visible = False
        '
        'LHome
        '
        Me.LHome.AutoSize = True
        Me.LHome.ForeColor = System.Drawing.Color.Blue
        Me.LHome.Location = New System.Drawing.Point(9, 388)
        Me.LHome.Name = "LHome"
        Me.LHome.Size = New System.Drawing.Size(29, 12)
        Me.LHome.TabIndex = 33
        Me.LHome.Text = "主页"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(57, 387)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "QQ10000001."
        '
        'LST
        '
        Me.LST.AutoSize = True
        Me.LST.Location = New System.Drawing.Point(145, 388)
        Me.LST.Name = "LST"
        Me.LST.Size = New System.Drawing.Size(41, 12)
        Me.LST.TabIndex = 35
        Me.LST.Text = "未就绪"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(805, 408)
        Me.Controls.Add(Me.LST)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LHome)
        Me.Controls.Add(Me.TCode)
        Me.Controls.Add(Me.TV)
        Me.Controls.Add(Me.BUpdate)
        Me.Controls.Add(Me.BReg)
        Me.Controls.Add(Me.BAddFiles)
        Me.Controls.Add(Me.LHelp)
        Me.Controls.Add(Me.GrpMain)
        Me.Controls.Add(Me.LFoldFiles)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.CmbMode)
        Me.Controls.Add(Me.ChMode2)
        Me.Controls.Add(Me.LT)
        Me.Controls.Add(Me.LOut)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BCmdAbout)
        Me.Controls.Add(Me.LIn)
        Me.Controls.Add(Me.ChAllToOne)
        Me.Controls.Add(Me.ChSub)
        Me.Controls.Add(Me.BCmdDo)
        Me.Controls.Add(Me.BCmdOut)
        Me.Controls.Add(Me.BCmdIn)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(813, 442)
        Me.MinimumSize = New System.Drawing.Size(813, 442)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "亿彩地籍资料专用整理器"
        Me.Text = "亿彩地籍资料专用整理器"
        Me.GrpMain.ResumeLayout(False)
        Me.GrpSub0.ResumeLayout(False)
        Me.GrpSub0.PerformLayout()
        Me.GrpSub1.ResumeLayout(False)
        Me.GrpSub1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
End Class
