<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegLogin
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RegLogin))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TPWD = New System.Windows.Forms.TextBox()
        Me.TUser = New System.Windows.Forms.TextBox()
        Me.ChBind = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CmbHards = New System.Windows.Forms.ComboBox()
        Me.NRegNum = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TAPPName = New System.Windows.Forms.TextBox()
        Me.ChKeepMe = New System.Windows.Forms.CheckBox()
        Me.LChargeNum = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CmbType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TEMail = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChAutoCharge = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TCode = New System.Windows.Forms.TextBox()
        Me.LPrice = New System.Windows.Forms.Label()
        Me.CmdRecover = New System.Windows.Forms.Button()
        Me.CmdCharge = New System.Windows.Forms.Button()
        Me.CmdReg = New System.Windows.Forms.Button()
        Me.CmdLogin = New System.Windows.Forms.Button()
        Me.WB = New System.Windows.Forms.WebBrowser()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        CType(Me.NRegNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TPWD
        '
        Me.TPWD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.TPWD.Location = New System.Drawing.Point(367, 51)
        Me.TPWD.MaxLength = 20
        Me.TPWD.Name = "TPWD"
        Me.TPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TPWD.Size = New System.Drawing.Size(101, 24)
        Me.TPWD.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.TPWD, "最多20个字符")
        Me.TPWD.WordWrap = False
        '
        'TUser
        '
        Me.TUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.TUser.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TUser.Location = New System.Drawing.Point(85, 51)
        Me.TUser.MaxLength = 30
        Me.TUser.Name = "TUser"
        Me.TUser.Size = New System.Drawing.Size(217, 24)
        Me.TUser.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.TUser, "最多30字符")
        Me.TUser.WordWrap = False
        '
        'ChBind
        '
        Me.ChBind.AutoSize = True
        Me.ChBind.Enabled = False
        Me.ChBind.Location = New System.Drawing.Point(253, 160)
        Me.ChBind.Name = "ChBind"
        Me.ChBind.Size = New System.Drawing.Size(86, 21)
        Me.ChBind.TabIndex = 33
        Me.ChBind.Text = "绑定硬件"
        Me.ToolTip1.SetToolTip(Me.ChBind, "注册账号时有效")
        Me.ChBind.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CmbHards)
        Me.Panel1.Controls.Add(Me.NRegNum)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.ChBind)
        Me.Panel1.Controls.Add(Me.TAPPName)
        Me.Panel1.Controls.Add(Me.ChKeepMe)
        Me.Panel1.Controls.Add(Me.LChargeNum)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.CmbType)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.TEMail)
        Me.Panel1.Controls.Add(Me.TPWD)
        Me.Panel1.Controls.Add(Me.TUser)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(483, 191)
        Me.Panel1.TabIndex = 16
        '
        'CmbHards
        '
        Me.CmbHards.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbHards.Enabled = False
        Me.CmbHards.FormattingEnabled = True
        Me.CmbHards.Location = New System.Drawing.Point(345, 158)
        Me.CmbHards.Name = "CmbHards"
        Me.CmbHards.Size = New System.Drawing.Size(76, 24)
        Me.CmbHards.TabIndex = 36
        '
        'NRegNum
        '
        Me.NRegNum.Location = New System.Drawing.Point(404, 125)
        Me.NRegNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NRegNum.Name = "NRegNum"
        Me.NRegNum.Size = New System.Drawing.Size(64, 22)
        Me.NRegNum.TabIndex = 35
        Me.NRegNum.Tag = "0.01"
        Me.ToolTip1.SetToolTip(Me.NRegNum, "一个账号允许在多部电脑上同时登录的数量；数量越多则需要补增量费。")
        Me.NRegNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(250, 126)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(162, 17)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "允许同时登录电脑部数："
        '
        'TAPPName
        '
        Me.TAPPName.Location = New System.Drawing.Point(321, 125)
        Me.TAPPName.Name = "TAPPName"
        Me.TAPPName.ReadOnly = True
        Me.TAPPName.Size = New System.Drawing.Size(147, 22)
        Me.TAPPName.TabIndex = 32
        Me.TAPPName.Text = "示例Pdf音频提取器"
        Me.TAPPName.Visible = False
        '
        'ChKeepMe
        '
        Me.ChKeepMe.AutoSize = True
        Me.ChKeepMe.Checked = True
        Me.ChKeepMe.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChKeepMe.Location = New System.Drawing.Point(12, 160)
        Me.ChKeepMe.Name = "ChKeepMe"
        Me.ChKeepMe.Size = New System.Drawing.Size(72, 21)
        Me.ChKeepMe.TabIndex = 31
        Me.ChKeepMe.Text = "记住我"
        Me.ChKeepMe.UseVisualStyleBackColor = True
        '
        'LChargeNum
        '
        Me.LChargeNum.AutoSize = True
        Me.LChargeNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.LChargeNum.ForeColor = System.Drawing.Color.Red
        Me.LChargeNum.Location = New System.Drawing.Point(131, 121)
        Me.LChargeNum.Name = "LChargeNum"
        Me.LChargeNum.Size = New System.Drawing.Size(23, 25)
        Me.LChargeNum.TabIndex = 30
        Me.LChargeNum.Tag = "/kma/downs/AutoReg/Charge.php?user=MyUser&Code=MyCode&App=MyApp&year=MyYear&MulN=" &
    "nn&Charges=Dots"""
        Me.LChargeNum.Text = "3"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(321, 91)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(158, 17)
        Me.Label7.TabIndex = 29
        Me.Label7.Tag = "http://api.sms.cn/sms/?ac=send&uid=YOUR_SMS_UID&pwd=YOUR_SMS_PASSWORD&mob" &
    "ile=MyMobile&content=您本次注册用户的验证码是{**}，验证码有效期30分钟。如非本人操作，请忽略。【示例软件】"
        Me.Label7.Text = "技术协助QQ:12345678."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(3, 118)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(146, 25)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "充值额度(￥)："
        '
        'CmbType
        '
        Me.CmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbType.FormattingEnabled = True
        Me.CmbType.Items.AddRange(New Object() {"本卡(￥3/本,1-9本,每本<=500页,提取完即刻失效)", "天卡(￥30，0点自动失效)", "月卡(￥268，30天）", "季卡(￥618，共90天)", "半年卡(￥868，共180天)", "年卡(￥998，共366天)", "永久版(￥3688)"})
        Me.CmbType.Location = New System.Drawing.Point(81, 3)
        Me.CmbType.Name = "CmbType"
        Me.CmbType.Size = New System.Drawing.Size(387, 24)
        Me.CmbType.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 17)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "注册类型："
        '
        'TEMail
        '
        Me.TEMail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.TEMail.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TEMail.Location = New System.Drawing.Point(116, 86)
        Me.TEMail.MaxLength = 20
        Me.TEMail.Name = "TEMail"
        Me.TEMail.Size = New System.Drawing.Size(186, 24)
        Me.TEMail.TabIndex = 24
        Me.TEMail.Tag = "技术支持：support@vendor.example"
        Me.TEMail.WordWrap = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label3.Location = New System.Drawing.Point(15, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 18)
        Me.Label3.TabIndex = 21
        Me.Label3.Tag = "系统监测到您正在非法使用【CNM】，请勿以身试法！CRLF敬告您停止违法使用，否则将注销您的" &
    "账号，保留向公安机关举报追究您的权利！"
        Me.Label3.Text = "召回密码邮箱："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(308, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 18)
        Me.Label2.TabIndex = 22
        Me.Label2.Tag = ""
        Me.Label2.Text = "密码："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(20, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 18)
        Me.Label1.TabIndex = 23
        Me.Label1.Tag = ""
        Me.Label1.Text = "用户名："
        '
        'ChAutoCharge
        '
        Me.ChAutoCharge.AutoSize = True
        Me.ChAutoCharge.Location = New System.Drawing.Point(24, 209)
        Me.ChAutoCharge.Name = "ChAutoCharge"
        Me.ChAutoCharge.Size = New System.Drawing.Size(86, 21)
        Me.ChAutoCharge.TabIndex = 31
        Me.ChAutoCharge.Text = "在线充值"
        Me.ChAutoCharge.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(145, 214)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 17)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "充值码："
        '
        'TCode
        '
        Me.TCode.Enabled = False
        Me.TCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.TCode.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TCode.Location = New System.Drawing.Point(215, 209)
        Me.TCode.MaxLength = 30
        Me.TCode.Name = "TCode"
        Me.TCode.Size = New System.Drawing.Size(280, 24)
        Me.TCode.TabIndex = 25
        Me.TCode.WordWrap = False
        '
        'LPrice
        '
        Me.LPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.LPrice.ForeColor = System.Drawing.Color.Blue
        Me.LPrice.Location = New System.Drawing.Point(27, 245)
        Me.LPrice.Name = "LPrice"
        Me.LPrice.Size = New System.Drawing.Size(442, 78)
        Me.LPrice.TabIndex = 20
        Me.LPrice.Tag = "Cheat Engine|memory hacking soft|疾风|亦幻内存|Cheat Maker|楠木林内存修改器|内存修改小" &
    "工具|内存扫描|金手指工具|EdiZon"
        Me.LPrice.Text = "未登录/未注册。"
        Me.LPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdRecover
        '
        Me.CmdRecover.BackColor = System.Drawing.Color.Lime
        Me.CmdRecover.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.CmdRecover.Location = New System.Drawing.Point(248, 101)
        Me.CmdRecover.Name = "CmdRecover"
        Me.CmdRecover.Size = New System.Drawing.Size(186, 83)
        Me.CmdRecover.TabIndex = 16
        Me.CmdRecover.Tag = "Host/backend.php/index/forgetpassword"
        Me.CmdRecover.Text = "召回密码(&P)"
        Me.CmdRecover.UseVisualStyleBackColor = False
        '
        'CmdCharge
        '
        Me.CmdCharge.BackColor = System.Drawing.Color.Yellow
        Me.CmdCharge.Enabled = False
        Me.CmdCharge.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.CmdCharge.Location = New System.Drawing.Point(248, 15)
        Me.CmdCharge.Name = "CmdCharge"
        Me.CmdCharge.Size = New System.Drawing.Size(186, 80)
        Me.CmdCharge.TabIndex = 17
        Me.CmdCharge.Tag = "/kma/downs/AutoReg/pay.html"
        Me.CmdCharge.Text = "充值(&C)"
        Me.CmdCharge.UseVisualStyleBackColor = False
        '
        'CmdReg
        '
        Me.CmdReg.BackColor = System.Drawing.Color.Lime
        Me.CmdReg.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.CmdReg.Location = New System.Drawing.Point(25, 101)
        Me.CmdReg.Name = "CmdReg"
        Me.CmdReg.Size = New System.Drawing.Size(194, 83)
        Me.CmdReg.TabIndex = 18
        Me.CmdReg.Tag = "/kma/downs/AutoReg/NewReg.php?user=MyUser&pwd=MyPwd&App=MyApp&pwdback=MyBack&info" &
    "="
        Me.CmdReg.Text = "注册用户名(&R)"
        Me.CmdReg.UseVisualStyleBackColor = False
        '
        'CmdLogin
        '
        Me.CmdLogin.BackColor = System.Drawing.Color.Lime
        Me.CmdLogin.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.CmdLogin.Location = New System.Drawing.Point(25, 15)
        Me.CmdLogin.Name = "CmdLogin"
        Me.CmdLogin.Size = New System.Drawing.Size(194, 80)
        Me.CmdLogin.TabIndex = 19
        Me.CmdLogin.Tag = "/kma/downs/AutoReg/Loginout.php?user=MyUser&pwd=MyPwd&CodeBuy=MyCode&Login=MyIn&Lo" &
    "ginOut=MyOut&App=MyApp&Mul=MyMul&MulN=MyMulN&YearCode=MyYCode&CJQBB=MyCB"
        Me.CmdLogin.Text = "登录(&L)"
        Me.CmdLogin.UseVisualStyleBackColor = False
        '
        'WB
        '
        Me.WB.Location = New System.Drawing.Point(513, 12)
        Me.WB.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WB.Name = "WB"
        Me.WB.Size = New System.Drawing.Size(493, 531)
        Me.WB.TabIndex = 18
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CmdLogin)
        Me.Panel2.Controls.Add(Me.CmdCharge)
        Me.Panel2.Controls.Add(Me.CmdReg)
        Me.Panel2.Controls.Add(Me.CmdRecover)
        Me.Panel2.Location = New System.Drawing.Point(9, 337)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(471, 206)
        Me.Panel2.TabIndex = 20
        '
        'RegLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(503, 555)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.WB)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LPrice)
        Me.Controls.Add(Me.TCode)
        Me.Controls.Add(Me.ChAutoCharge)
        Me.Controls.Add(Me.Label6)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1036, 602)
        Me.MinimumSize = New System.Drawing.Size(520, 602)
        Me.Name = "RegLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "示例Pdf音频提取器-登录/注册"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.NRegNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CmbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TEMail As System.Windows.Forms.TextBox
    Friend WithEvents TPWD As System.Windows.Forms.TextBox
    Friend WithEvents TUser As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LPrice As System.Windows.Forms.Label
    Friend WithEvents CmdRecover As System.Windows.Forms.Button
    Friend WithEvents CmdCharge As System.Windows.Forms.Button
    Friend WithEvents CmdReg As System.Windows.Forms.Button
    Friend WithEvents CmdLogin As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LChargeNum As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TCode As System.Windows.Forms.TextBox
    Friend WithEvents ChAutoCharge As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents WB As System.Windows.Forms.WebBrowser
    Friend WithEvents ChKeepMe As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TAPPName As System.Windows.Forms.TextBox
    Friend WithEvents ChBind As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NRegNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents CmbHards As System.Windows.Forms.ComboBox
End Class
