Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.PathOpen = New System.Windows.Forms.FolderBrowserDialog()
        Me.CmdAddPdfFiles = New System.Windows.Forms.Button()
        Me.CmdSaveDir = New System.Windows.Forms.Button()
        Me.CmdExtract = New System.Windows.Forms.Button()
        Me.CmdMerge = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LSaveDir = New System.Windows.Forms.Label()
        Me.OptAudio = New System.Windows.Forms.RadioButton()
        Me.OptVedio = New System.Windows.Forms.RadioButton()
        Me.OptPics = New System.Windows.Forms.RadioButton()
        Me.ChMerge = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OptMerge = New System.Windows.Forms.RadioButton()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.ChDel = New System.Windows.Forms.CheckBox()
        Me.CmdDel = New System.Windows.Forms.Button()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ChManmal = New System.Windows.Forms.CheckBox()
        Me.CmbPdf = New System.Windows.Forms.ComboBox()
        Me.ChOrder = New System.Windows.Forms.CheckBox()
        Me.ChFilter = New System.Windows.Forms.CheckBox()
        Me.LUpdate = New System.Windows.Forms.Label()
        Me.LHome = New System.Windows.Forms.Label()
        Me.ChErr = New System.Windows.Forms.CheckBox()
        Me.ChInsitu = New System.Windows.Forms.CheckBox()
        Me.CmbMute = New System.Windows.Forms.ComboBox()
        Me.ChFilterQR = New System.Windows.Forms.CheckBox()
        Me.SSTab = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Stb = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Prg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CmdReg = New System.Windows.Forms.Button()
        Me.CmdPlay = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmbType = New System.Windows.Forms.ComboBox()
        Me.ChMute = New System.Windows.Forms.CheckBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ChToMp3 = New System.Windows.Forms.CheckBox()
        Me.WB = New System.Windows.Forms.WebBrowser()
        Me.TV = New System.Windows.Forms.TextBox()
        Me.CmbName = New System.Windows.Forms.ComboBox()
        Me.ChMergeAll = New System.Windows.Forms.CheckBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SSTab.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileOpen
        '
        Me.FileOpen.Filter = "Pdf|*.pdf"
        Me.FileOpen.Multiselect = True
        Me.FileOpen.Title = "添加Pdf文件"
        '
        'PathOpen
        '
        Me.PathOpen.Description = "指定提取的内容保存的路径"
        '
        'CmdAddPdfFiles
        '
        Me.CmdAddPdfFiles.Location = New System.Drawing.Point(-2, 0)
        Me.CmdAddPdfFiles.Name = "CmdAddPdfFiles"
        Me.CmdAddPdfFiles.Size = New System.Drawing.Size(133, 41)
        Me.CmdAddPdfFiles.TabIndex = 2
        Me.CmdAddPdfFiles.Text = "添加Pdf文件(&A)..."
        Me.CmdAddPdfFiles.UseVisualStyleBackColor = True
        '
        'CmdSaveDir
        '
        Me.CmdSaveDir.Location = New System.Drawing.Point(137, 0)
        Me.CmdSaveDir.Name = "CmdSaveDir"
        Me.CmdSaveDir.Size = New System.Drawing.Size(103, 41)
        Me.CmdSaveDir.TabIndex = 3
        Me.CmdSaveDir.Text = "保存目录(&S)..."
        Me.CmdSaveDir.UseVisualStyleBackColor = True
        '
        'CmdExtract
        '
        Me.CmdExtract.Location = New System.Drawing.Point(323, 0)
        Me.CmdExtract.Name = "CmdExtract"
        Me.CmdExtract.Size = New System.Drawing.Size(86, 41)
        Me.CmdExtract.TabIndex = 4
        Me.CmdExtract.Text = "提取(&R)"
        Me.CmdExtract.UseVisualStyleBackColor = True
        '
        'CmdMerge
        '
        Me.CmdMerge.Enabled = False
        Me.CmdMerge.Location = New System.Drawing.Point(415, 0)
        Me.CmdMerge.Name = "CmdMerge"
        Me.CmdMerge.Size = New System.Drawing.Size(124, 41)
        Me.CmdMerge.TabIndex = 5
        Me.CmdMerge.Text = "音频/视频合并(&M)"
        Me.CmdMerge.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(82, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "保存到："
        '
        'LSaveDir
        '
        Me.LSaveDir.AutoSize = True
        Me.LSaveDir.Location = New System.Drawing.Point(136, 44)
        Me.LSaveDir.Name = "LSaveDir"
        Me.LSaveDir.Size = New System.Drawing.Size(49, 13)
        Me.LSaveDir.TabIndex = 7
        Me.LSaveDir.Text = "C:\Temp"
        '
        'OptAudio
        '
        Me.OptAudio.AutoSize = True
        Me.OptAudio.Checked = True
        Me.OptAudio.Location = New System.Drawing.Point(7, 59)
        Me.OptAudio.Name = "OptAudio"
        Me.OptAudio.Size = New System.Drawing.Size(73, 17)
        Me.OptAudio.TabIndex = 8
        Me.OptAudio.TabStop = True
        Me.OptAudio.Text = "提取音频"
        Me.OptAudio.UseVisualStyleBackColor = True
        '
        'OptVedio
        '
        Me.OptVedio.AutoSize = True
        Me.OptVedio.Location = New System.Drawing.Point(215, 59)
        Me.OptVedio.Name = "OptVedio"
        Me.OptVedio.Size = New System.Drawing.Size(73, 17)
        Me.OptVedio.TabIndex = 8
        Me.OptVedio.Text = "提取视频"
        Me.OptVedio.UseVisualStyleBackColor = True
        '
        'OptPics
        '
        Me.OptPics.AutoSize = True
        Me.OptPics.Location = New System.Drawing.Point(438, 59)
        Me.OptPics.Name = "OptPics"
        Me.OptPics.Size = New System.Drawing.Size(73, 17)
        Me.OptPics.TabIndex = 8
        Me.OptPics.Text = "提取图片"
        Me.OptPics.UseVisualStyleBackColor = True
        '
        'ChMerge
        '
        Me.ChMerge.AutoSize = True
        Me.ChMerge.Location = New System.Drawing.Point(7, 82)
        Me.ChMerge.Name = "ChMerge"
        Me.ChMerge.Size = New System.Drawing.Size(163, 17)
        Me.ChMerge.TabIndex = 9
        Me.ChMerge.Text = "提取后自动合并音频/视频"
        Me.ToolTip1.SetToolTip(Me.ChMerge, "先按顺序提取Pdf文档中的音频/视频保存在以Pdf文档名" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "新建的文件夹中，然后再按顺序合并成一个完全的音频/视频")
        Me.ChMerge.UseVisualStyleBackColor = True
        '
        'OptMerge
        '
        Me.OptMerge.AutoSize = True
        Me.OptMerge.Enabled = False
        Me.OptMerge.Location = New System.Drawing.Point(294, 59)
        Me.OptMerge.Name = "OptMerge"
        Me.OptMerge.Size = New System.Drawing.Size(138, 17)
        Me.OptMerge.TabIndex = 8
        Me.OptMerge.Text = "自定义合并音频/视频"
        Me.ToolTip1.SetToolTip(Me.OptMerge, "先把Pdf中的音频/视频提取出来，再人工筛选待合并的音频/视频，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "最后将选中的按顺序合并成一个大的音频/视频")
        Me.OptMerge.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(0, 0)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(690, 173)
        Me.ListBox1.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.ListBox1, "提取完音频/视频后，双击对应的记录，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "则自动加载提取的音频/视频入待合并列表中，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "供人工筛选用" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "右键清空列表。")
        '
        'ChDel
        '
        Me.ChDel.AutoSize = True
        Me.ChDel.Enabled = False
        Me.ChDel.Location = New System.Drawing.Point(309, 85)
        Me.ChDel.Name = "ChDel"
        Me.ChDel.Size = New System.Drawing.Size(115, 17)
        Me.ChDel.TabIndex = 14
        Me.ChDel.Text = "合并/转换后删除"
        Me.ToolTip1.SetToolTip(Me.ChDel, "删除合并后的独立的提取出来的音频/视频")
        Me.ChDel.UseVisualStyleBackColor = True
        '
        'CmdDel
        '
        Me.CmdDel.Enabled = False
        Me.CmdDel.Location = New System.Drawing.Point(240, 0)
        Me.CmdDel.Name = "CmdDel"
        Me.CmdDel.Size = New System.Drawing.Size(77, 41)
        Me.CmdDel.TabIndex = 17
        Me.CmdDel.Text = "删除(&D)"
        Me.ToolTip1.SetToolTip(Me.CmdDel, "删除选中的记录")
        Me.CmdDel.UseVisualStyleBackColor = True
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(2, 7)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox2.Size = New System.Drawing.Size(688, 160)
        Me.ListBox2.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ListBox2, "双击播放当前选中")
        '
        'ChManmal
        '
        Me.ChManmal.AutoSize = True
        Me.ChManmal.Location = New System.Drawing.Point(308, 108)
        Me.ChManmal.Name = "ChManmal"
        Me.ChManmal.Size = New System.Drawing.Size(74, 17)
        Me.ChManmal.TabIndex = 20
        Me.ChManmal.Text = "手动提取"
        Me.ToolTip1.SetToolTip(Me.ChManmal, "人工单击Pdf文档上的小喇叭，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "等待发声完毕，再单击下一个小喇叭，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "如此按顺序循环依次单击完毕。")
        Me.ChManmal.UseVisualStyleBackColor = True
        '
        'CmbPdf
        '
        Me.CmbPdf.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPdf.FormattingEnabled = True
        Me.CmbPdf.Items.AddRange(New Object() {"Adobe Acrobat Professional"})
        Me.CmbPdf.Location = New System.Drawing.Point(433, 104)
        Me.CmbPdf.Name = "CmbPdf"
        Me.CmbPdf.Size = New System.Drawing.Size(170, 21)
        Me.CmbPdf.TabIndex = 22
        Me.ToolTip1.SetToolTip(Me.CmbPdf, "不同的Pdf阅读器，生成的音频临时文件夹路径不同。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "暂时仅支持Adobe Acrobat 专业版，其他版本和品牌的，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "如有需要，需定制！")
        '
        'ChOrder
        '
        Me.ChOrder.AutoSize = True
        Me.ChOrder.ForeColor = System.Drawing.Color.Blue
        Me.ChOrder.Location = New System.Drawing.Point(619, 104)
        Me.ChOrder.Name = "ChOrder"
        Me.ChOrder.Size = New System.Drawing.Size(74, 17)
        Me.ChOrder.TabIndex = 24
        Me.ChOrder.Text = "乱序改善"
        Me.ToolTip1.SetToolTip(Me.ChOrder, "如果提取出来的音频顺序发生错乱，启用本功能可以降低错乱的程度")
        Me.ChOrder.UseVisualStyleBackColor = True
        '
        'ChFilter
        '
        Me.ChFilter.AutoSize = True
        Me.ChFilter.Enabled = False
        Me.ChFilter.Location = New System.Drawing.Point(500, 83)
        Me.ChFilter.Name = "ChFilter"
        Me.ChFilter.Size = New System.Drawing.Size(86, 17)
        Me.ChFilter.TabIndex = 25
        Me.ChFilter.Text = "过滤小图片"
        Me.ToolTip1.SetToolTip(Me.ChFilter, "小于40x40，或者长宽比太异常的条形图片将被自动过滤掉。")
        Me.ChFilter.UseVisualStyleBackColor = True
        '
        'LUpdate
        '
        Me.LUpdate.AutoSize = True
        Me.LUpdate.Enabled = False
        Me.LUpdate.ForeColor = System.Drawing.Color.Blue
        Me.LUpdate.Location = New System.Drawing.Point(651, 59)
        Me.LUpdate.Name = "LUpdate"
        Me.LUpdate.Size = New System.Drawing.Size(55, 13)
        Me.LUpdate.TabIndex = 27
        Me.LUpdate.Text = "检查更新"
        Me.ToolTip1.SetToolTip(Me.LUpdate, "双击检查更新")
        '
        'LHome
        '
        Me.LHome.AutoSize = True
        Me.LHome.ForeColor = System.Drawing.Color.Blue
        Me.LHome.Location = New System.Drawing.Point(665, 85)
        Me.LHome.Name = "LHome"
        Me.LHome.Size = New System.Drawing.Size(31, 13)
        Me.LHome.TabIndex = 29
        Me.LHome.Tag = "Y，R，S，G，W，L，"
        Me.LHome.Text = "主页"
        Me.ToolTip1.SetToolTip(Me.LHome, "双击访问主页")
        '
        'ChErr
        '
        Me.ChErr.AutoSize = True
        Me.ChErr.Enabled = False
        Me.ChErr.Location = New System.Drawing.Point(629, 106)
        Me.ChErr.Name = "ChErr"
        Me.ChErr.Size = New System.Drawing.Size(62, 17)
        Me.ChErr.TabIndex = 30
        Me.ChErr.Text = "防干扰"
        Me.ToolTip1.SetToolTip(Me.ChErr, "开启则表示人工单击pdf中的喇叭发声过程中," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Pdf文档窗体会自动隐藏，防止人工随意乱单击播放")
        Me.ChErr.UseVisualStyleBackColor = True
        Me.ChErr.Visible = False
        '
        'ChInsitu
        '
        Me.ChInsitu.AutoSize = True
        Me.ChInsitu.Location = New System.Drawing.Point(9, 41)
        Me.ChInsitu.Margin = New System.Windows.Forms.Padding(2)
        Me.ChInsitu.Name = "ChInsitu"
        Me.ChInsitu.Size = New System.Drawing.Size(74, 17)
        Me.ChInsitu.TabIndex = 32
        Me.ChInsitu.Text = "原位保存"
        Me.ToolTip1.SetToolTip(Me.ChInsitu, "提取的图片或者视频或者音频，" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "保存在原PDF所在目录下")
        Me.ChInsitu.UseVisualStyleBackColor = True
        '
        'CmbMute
        '
        Me.CmbMute.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMute.Enabled = False
        Me.CmbMute.FormattingEnabled = True
        Me.CmbMute.Location = New System.Drawing.Point(260, 82)
        Me.CmbMute.Name = "CmbMute"
        Me.CmbMute.Size = New System.Drawing.Size(42, 21)
        Me.CmbMute.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.CmbMute, "两个音频之间插入的静音秒数")
        '
        'ChFilterQR
        '
        Me.ChFilterQR.AutoSize = True
        Me.ChFilterQR.Enabled = False
        Me.ChFilterQR.Location = New System.Drawing.Point(581, 84)
        Me.ChFilterQR.Name = "ChFilterQR"
        Me.ChFilterQR.Size = New System.Drawing.Size(86, 17)
        Me.ChFilterQR.TabIndex = 25
        Me.ChFilterQR.Text = "过滤二维码"
        Me.ToolTip1.SetToolTip(Me.ChFilterQR, "图片含二维码的被删除掉")
        Me.ChFilterQR.UseVisualStyleBackColor = True
        '
        'SSTab
        '
        Me.SSTab.Controls.Add(Me.TabPage1)
        Me.SSTab.Controls.Add(Me.TabPage2)
        Me.SSTab.Location = New System.Drawing.Point(6, 125)
        Me.SSTab.Name = "SSTab"
        Me.SSTab.SelectedIndex = 0
        Me.SSTab.Size = New System.Drawing.Size(698, 204)
        Me.SSTab.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ListBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(690, 178)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Pdf文件列表"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(690, 178)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "待合并音频/视频列表"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.Stb, Me.Prg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 319)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(704, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(272, 17)
        Me.ToolStripStatusLabel1.Text = "QQ：10000001/10000002，微信：10000000000."
        '
        'Stb
        '
        Me.Stb.Name = "Stb"
        Me.Stb.Size = New System.Drawing.Size(65, 17)
        Me.Stb.Text = "文件数：0"
        '
        'Prg
        '
        Me.Prg.Name = "Prg"
        Me.Prg.Size = New System.Drawing.Size(46, 17)
        Me.Prg.Text = "状态："
        '
        'CmdReg
        '
        Me.CmdReg.Location = New System.Drawing.Point(629, 0)
        Me.CmdReg.Name = "CmdReg"
        Me.CmdReg.Size = New System.Drawing.Size(83, 41)
        Me.CmdReg.TabIndex = 12
        Me.CmdReg.Tag = " 380942607 346703802 "
        Me.CmdReg.Text = "赞助(&P)..."
        Me.CmdReg.UseVisualStyleBackColor = True
        '
        'CmdPlay
        '
        Me.CmdPlay.Enabled = False
        Me.CmdPlay.Location = New System.Drawing.Point(547, 0)
        Me.CmdPlay.Name = "CmdPlay"
        Me.CmdPlay.Size = New System.Drawing.Size(76, 41)
        Me.CmdPlay.TabIndex = 13
        Me.CmdPlay.Text = "播放(&P)"
        Me.CmdPlay.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(516, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "保存为："
        '
        'CmbType
        '
        Me.CmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbType.Enabled = False
        Me.CmbType.FormattingEnabled = True
        Me.CmbType.Items.AddRange(New Object() {"png", "jpg", "bmp", "gif", "tif"})
        Me.CmbType.Location = New System.Drawing.Point(577, 59)
        Me.CmbType.Name = "CmbType"
        Me.CmbType.Size = New System.Drawing.Size(57, 21)
        Me.CmbType.TabIndex = 16
        '
        'ChMute
        '
        Me.ChMute.AutoSize = True
        Me.ChMute.Enabled = False
        Me.ChMute.Location = New System.Drawing.Point(181, 82)
        Me.ChMute.Name = "ChMute"
        Me.ChMute.Size = New System.Drawing.Size(74, 17)
        Me.ChMute.TabIndex = 18
        Me.ChMute.Tag = "27"
        Me.ChMute.Text = "插入静音"
        Me.ChMute.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(386, 108)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "平台："
        '
        'ChToMp3
        '
        Me.ChToMp3.AutoSize = True
        Me.ChToMp3.Location = New System.Drawing.Point(88, 59)
        Me.ChToMp3.Name = "ChToMp3"
        Me.ChToMp3.Size = New System.Drawing.Size(118, 17)
        Me.ChToMp3.TabIndex = 23
        Me.ChToMp3.Text = "提取的音频转mp3"
        Me.ChToMp3.UseVisualStyleBackColor = True
        '
        'WB
        '
        Me.WB.Location = New System.Drawing.Point(897, 311)
        Me.WB.MinimumSize = New System.Drawing.Size(20, 22)
        Me.WB.Name = "WB"
        Me.WB.Size = New System.Drawing.Size(191, 100)
        Me.WB.TabIndex = 26
        Me.WB.Tag = "http://www.softhome.example/downs/Time.php"
        '
        'TV
        '
        Me.TV.Location = New System.Drawing.Point(550, 41)
        Me.TV.Name = "TV"
        Me.TV.Size = New System.Drawing.Size(55, 20)
        Me.TV.TabIndex = 28
        Me.TV.Text = "052"
        Me.TV.Visible = False
        '
        'CmbName
        '
        Me.CmbName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbName.FormattingEnabled = True
        Me.CmbName.Items.AddRange(New Object() {"默认命名模式", "0001,0002,0003.....递增模式", "第n页_(坐标y%,坐标x%)_本页系列递增系列号"})
        Me.CmbName.Location = New System.Drawing.Point(8, 103)
        Me.CmbName.Name = "CmbName"
        Me.CmbName.Size = New System.Drawing.Size(294, 21)
        Me.CmbName.TabIndex = 31
        '
        'ChMergeAll
        '
        Me.ChMergeAll.AutoSize = True
        Me.ChMergeAll.Enabled = False
        Me.ChMergeAll.Location = New System.Drawing.Point(419, 84)
        Me.ChMergeAll.Margin = New System.Windows.Forms.Padding(2)
        Me.ChMergeAll.Name = "ChMergeAll"
        Me.ChMergeAll.Size = New System.Drawing.Size(74, 17)
        Me.ChMergeAll.TabIndex = 33
        Me.ChMergeAll.Text = "合并所有"
        Me.ChMergeAll.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        Me.Timer2.Interval = 60000
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 341)
        Me.Controls.Add(Me.ChOrder)
        Me.Controls.Add(Me.ChMergeAll)
        Me.Controls.Add(Me.ChInsitu)
        Me.Controls.Add(Me.CmbName)
        Me.Controls.Add(Me.ChErr)
        Me.Controls.Add(Me.LHome)
        Me.Controls.Add(Me.TV)
        Me.Controls.Add(Me.LUpdate)
        Me.Controls.Add(Me.WB)
        Me.Controls.Add(Me.ChFilterQR)
        Me.Controls.Add(Me.ChFilter)
        Me.Controls.Add(Me.ChToMp3)
        Me.Controls.Add(Me.CmbPdf)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ChManmal)
        Me.Controls.Add(Me.CmbMute)
        Me.Controls.Add(Me.ChMute)
        Me.Controls.Add(Me.CmdDel)
        Me.Controls.Add(Me.CmbType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChDel)
        Me.Controls.Add(Me.CmdPlay)
        Me.Controls.Add(Me.CmdReg)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.SSTab)
        Me.Controls.Add(Me.ChMerge)
        Me.Controls.Add(Me.OptMerge)
        Me.Controls.Add(Me.OptPics)
        Me.Controls.Add(Me.OptVedio)
        Me.Controls.Add(Me.OptAudio)
        Me.Controls.Add(Me.LSaveDir)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmdMerge)
        Me.Controls.Add(Me.CmdExtract)
        Me.Controls.Add(Me.CmdSaveDir)
        Me.Controls.Add(Me.CmdAddPdfFiles)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(720, 380)
        Me.MinimumSize = New System.Drawing.Size(720, 380)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "蓝鲸Pdf音频批量提取器"
        Me.Text = "蓝鲸Pdf音频批量提取器"
        Me.SSTab.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PathOpen As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents CmdAddPdfFiles As System.Windows.Forms.Button
    Friend WithEvents CmdSaveDir As System.Windows.Forms.Button
    Friend WithEvents CmdExtract As System.Windows.Forms.Button
    Friend WithEvents CmdMerge As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LSaveDir As System.Windows.Forms.Label
    Friend WithEvents OptAudio As System.Windows.Forms.RadioButton
    Friend WithEvents OptVedio As System.Windows.Forms.RadioButton

End Class
