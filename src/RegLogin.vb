Imports System.IO
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Text.RegularExpressions

Public Class RegLogin
    ''' <summary>
    ''' True while the selected plan still needs payment. ChAutoCharge cannot stay checked while it
    ''' is False, TCode is enabled only when it is True and auto-charge is off, and RegLogin_Resize
    ''' holds the form at full width only while it is True.
    ''' </summary>
    Dim Needcharge As Boolean = False
    Dim Infos As String = ""
    Dim HasReg As Boolean  '是否已注册
    ''' <summary>
    ''' In memory this holds only the device identifier. In the "BindHard" setting it is stored with
    ''' a two-character prefix: "0|id" for the main disk (combo index 0) and "1|id" for a USB drive.
    ''' Mid(..., 3) strips that prefix on load.
    ''' </summary>
    Dim BindHard As String  '绑定的硬件
    ''' <summary>
    ''' Local count of recharges, saved under "Charg". CmdCharge_Click applies a 0.6 price factor
    ''' once it passes 100 for the per-file plan, 10 for the day plan, or 3 for the other plans
    ''' except the permanent one.
    ''' </summary>
    Dim Charges As Integer  '已充值次数
    ''' <summary>
    ''' Loaded from the settings with a default of 1. Every answered login stores 0. A confirmed
    ''' logout or a successful paid unblock sets it back to 1. When the server answers "Repeated
    ''' Login Banned", True sends the user to the paid unblock path.
    ''' </summary>
    Dim LogOutSuc As Boolean  '已成功注销
    ''' <summary>
    ''' Set only when a login is refused as shared. It makes CmdCharge_Click skip the code check and
    ''' discounts, use a fixed price of 5, and on success re-enable login instead of activating the
    ''' account.
    ''' </summary>
    Dim ReBanMode As Boolean  '自助解封模式
    ''' <summary>
    ''' Built in CmdReg_Click from the registration URL with "pwdback=on". CmdRecover_Click falls
    ''' back to requesting it when no password is cached, so it is empty unless a registration ran
    ''' in this session.
    ''' </summary>
    Dim CallPWDStr As String  '召回密码的URL
    ''' <summary>
    ''' Unit price of the selected plan. It feeds the tiered seat price in
    ''' CmbType_SelectedIndexChanged and NRegNum_ValueChanged.
    ''' </summary>
    Dim BasePrice As Integer  '基础价格

    ''' <summary>
    ''' Server date fetched in RegLogin_Load, or today's local date if that fails. CmdLogin_Click
    ''' measures a subscription's elapsed days against it.
    ''' </summary>
    Dim CurDate As Date   '联网的日期时间
    Dim USBVLD As Boolean   '有效的U盘找到了

    ''' <summary>
    ''' True while RegLogin_Load fills CmbHards, so CmbHards_SelectedIndexChanged does not overwrite
    ''' the stored binding with the default selection.
    ''' </summary>
    Dim InLoad As Boolean   '正在加载中
    ''' <summary>
    ''' Set after a successful login just before the form hides. RegLogin_FormClosing then cancels
    ''' the next close once and skips the logout request.
    ''' </summary>
    Dim NoCloseMe As Boolean   '不要自动关闭我
    ''' <summary>
    ''' Prices in yuan per the comments. DayP is also used as the 30-day length of the monthly plan
    ''' and as a 30-second timeout in CmdReg_Click.
    ''' </summary>
    Const NumP As Integer = 3    '按份数计费，一本售价
    Const DayP As Integer = 30    '天卡30元
    Const MonthP As Integer = 268  '月卡268元
    Const QuarteP As Integer = 618  '季卡618
    Const HalfP As Integer = 868  '半年卡
    Const YearP As Integer = 998  '年卡
    Const LongP As Integer = 3688 '永久卡

    Private Function GetSendResult(ByVal Result As String) As Boolean

    End Function
    ''' <summary>
    ''' Resets the buttons to the "register, then log in" state and applies the plan at CmbType's
    ''' index. Index 0 is pay-per-file and 6 is the phone-registered permanent licence; both go
    ''' straight to CmdCharge. Indices 1–5 are day, month, quarter, half-year and year
    ''' subscriptions. Finally it recomputes the price shown in LChargeNum.
    ''' </summary>
    Private Sub CmbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbType.SelectedIndexChanged
        If HasReg Then
            LPrice.Text = "状态：未登录。"
        Else
            LPrice.Text = "状态：先注册用户后再充值激活、登录。"
        End If

        TCode.Text = ""
        ChAutoCharge.Enabled = False
        ChKeepMe.Checked = True
        ChAutoCharge.Checked = True
        TCode.Text = ""
        Needcharge = True
        CmdCharge.Enabled = False
        CmdLogin.Enabled = True
        CmdReg.Enabled = True
        CmdRecover.Enabled = False
        ' Each plan change restores the stored user name. Index 6 then replaces it with a
        ' phone-number prompt.
        TUser.Text = RegUser
        Select Case CmbType.SelectedIndex
            Case 0
                Needcharge = True
                ChAutoCharge.Checked = True
                LChargeNum.Text = NumP
                BasePrice = NumP
                CmdCharge.Enabled = True
                CmdLogin.Enabled = False
                CmdReg.Enabled = False
                LPrice.Text = "状态：直接充值成功后即可直接使用，执行完即又自动失效。"
            Case 1
                LChargeNum.Text = DayP
                BasePrice = DayP
                LPrice.Text = "状态：先注册用户后再充值激活、登录。充值激活之后0点后自动失效。"
            Case 2
                LChargeNum.Text = MonthP
                BasePrice = MonthP
                ChAutoCharge.Enabled = True
                ' ChAutoCharge was set True a few lines above, so for the month plan this branch
                ' leaves TCode empty.
                If ChAutoCharge.Checked Then
                    TCode.Text = ""
                Else
                    TCode.Text = "在此粘贴获取的合法充值码"
                End If
            Case 3
                LChargeNum.Text = QuarteP
                BasePrice = QuarteP
                TCode.Text = "在此粘贴获取的合法充值码"
            Case 4
                LChargeNum.Text = HalfP
                BasePrice = HalfP
                TCode.Text = "在此粘贴获取的合法充值码"
            Case 5
                LChargeNum.Text = YearP
                BasePrice = YearP
                TCode.Text = "在此粘贴获取的合法充值码"
            Case 6
                LChargeNum.Text = LongP
                BasePrice = LongP
                TCode.Text = "在此粘贴获取的合法充值码"
                CmdCharge.Enabled = True
                CmdLogin.Enabled = False
                CmdReg.Enabled = False
                CmdRecover.Enabled = False
                LPrice.Text = "状态：先登记手机号，发送手机验证码验证成功之后，充值成功之后生成永久版授权文件。"
                TUser.Text = "在此填写您的合法有效的手机号"
        End Select

        ' Quarter, half-year, year and permanent plans cannot use automatic QR payment, so these
        ' plans require a pasted charge code.
        If CmbType.SelectedIndex >= 3 Then
            ChAutoCharge.Enabled = False
            ChAutoCharge.Checked = False
        End If
        RegType = CmbType.SelectedIndex
        ' After selection, only the per-file and permanent plans count as needing payment. This
        ' replaces the True set earlier in this handler.
        Needcharge = (RegType = 0) Or (RegType = 6)

        ' The per-file, day and permanent plans are fixed at one seat. The other plans allow
        ' choosing the seat count only until the user has registered.
        If RegType = 0 Or RegType = 6 Or RegType = 1 Then
            NRegNum.Enabled = False
            NRegNum.Value = 1
        Else
            NRegNum.Enabled = Not HasReg
        End If
        ' Tiered price: the first three seats cost full price and each further seat costs 60%.
        ' Example for the month plan with 5 seats: 268×3 = 804, plus Round(268×2×0.6, 2) = 321.6,
        ' giving 1125.6.
        If NRegNum.Value <= 3 Then
            LChargeNum.Text = BasePrice * NRegNum.Value
        Else
            LChargeNum.Text = (BasePrice * 3) + Math.Round(BasePrice * (NRegNum.Value - 3) * 0.6, 2)
        End If
    End Sub
    ''' <summary>
    ''' Restores saved registration state and credentials, sets up the hardware-binding combo, then
    ''' fetches the server date. The order matters: HasReg and NRegNum are loaded before
    ''' CmbType.SelectedIndex is set, because that assignment runs CmbType_SelectedIndexChanged,
    ''' which reads HasReg and may reset NRegNum to 1.
    ''' </summary>
    Private Sub RegLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' AppTitle is the application-name key for every GetSetting/SaveSetting call on this form.
        ' It falls back to the executable's file name.
        If (AppTitle Is Nothing) Or (AppTitle = "") Then AppTitle = Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        NRegNum.Value = GetSetting(AppTitle, "Default", "NRegNum", 1)
        LogOutSuc = GetSetting(AppTitle, "Default", "LogOutSuc", 1)
        HasReg = GetSetting(AppTitle, "Default", "HasReg", 0)
        RegType = GetSetting(AppTitle, "Default", "RegType", 0)
        CmbType.SelectedIndex = GetSetting(AppTitle, "Default", "RegType", 0)
        ' Once registered on any plan other than per-file, the plan cannot be changed.
        ' Double-clicking Label4 re-enables it.
        If HasReg And (RegType > 0) Then CmbType.Enabled = False

        RegUser = GetSetting(AppTitle, "Default", "RegUser", "")
        RegPWD = GetSetting(AppTitle, "Default", "RegPWD", "")
        RegEmail = GetSetting(AppTitle, "Default", "RegEmail", "")
        If GetSetting(AppTitle, "Default", "ChKeepMe", 0) = "1" Then ChKeepMe.Checked = True
        ' With "remember me" on, the saved credentials are copied into the text boxes.
        If ChKeepMe.Checked Then
            TUser.Text = RegUser
            TPWD.Text = RegPWD
            TEMail.Text = RegEmail
        End If
        Charges = GetSetting(AppTitle, "Default", "Charg", 0)

        InLoad = True
        USBVLD = False

        BindHard = "" : Dim v As Integer = 0
        ' The stored binding looks like "1|id". Val reads the leading digit (0 for the main disk,
        ' otherwise a USB drive), and Mid(..., 3) keeps the identifier.
        If ChBind.Checked Then
            BindHard = GetSetting(AppTitle, "Default", "BindHard", "")
            ' When already registered, drives are not enumerated. The combo shows a single locked
            ' label for the bound device type.
            If HasReg Then
                CmbHards.Enabled = False
                v = Val(BindHard) : BindHard = Mid(BindHard, 3)
                If v = 0 Then
                    CmbHards.Items.Add("主硬盘")
                Else
                    CmbHards.Items.Add("指定的U盘")
                End If
                CmbHards.SelectedIndex = 0
            Else
                ' A binding is stored but the user has not registered. The real drives are listed
                ' and the stored index is selected and locked. On Error Resume Next covers an
                ' index that no longer exists, for example when the USB drive is absent.
                If BindHard <> "" Then CmbHards.Enabled = False '必须就是
                FindDisks(CmbHards)
                If BindHard <> "" Then
                    v = Val(BindHard)
                    BindHard = Mid(BindHard, 3)
                    On Error Resume Next
                    CmbHards.SelectedIndex = v
                    CmbHards.Enabled = False '必须就是
                Else
                    ' With no binding stored, the main disk is selected by default and the
                    ' identifier after the first "|" of its entry is used.
                    CmbHards.SelectedIndex = 0
                    CmbHards.Enabled = True
                    v = InStr(CmbHards.Text, "|")
                    BindHard = Mid(CmbHards.Text, v + 1)
                End If
            End If
        Else
            ' When binding is off, only a fixed main-disk entry is shown and the combo stays
            ' disabled.
            CmbHards.Items.Add("主硬盘")
            CmbHards.Enabled = False : CmbHards.SelectedIndex = 0
        End If
        InLoad = False


        ' Loads the time page and pumps messages until the browser is idle and complete. The date
        ' is read from the value of the "Date" element. If the element is missing or CDate fails,
        ' the error is caught and the local date is used.
        WB.Navigate("http://www.vendor.example/downs/Time.php")
        Do
            Application.DoEvents()
        Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete)
        On Error Resume Next
        CurDate = CDate(WB.Document.GetElementById("Date").GetAttribute("value"))
        If Err.Number <> 0 Then
            CurDate = Now.Date
        End If
    End Sub
    ''' <summary>
    ''' Walks drive letters D through Z with the Scripting FileSystemObject and adds each drive of
    ''' type 1 (removable) to the combo. With ListU set, the entry becomes "U盘 E:\ ...|id", where
    ''' the text after the "|" is the identifier from GetUSBVID.
    ''' </summary>
    Private Sub GetUSBPath(Optional ByRef Combox As ComboBox = Nothing, Optional ByVal ListU As Boolean = True)
        Dim DrivePath As String, v As String
        Dim fs = CreateObject("Scripting.FileSystemObject")
        USBVLD = False
        For i As Integer = Asc("D") To Asc("Z")
            Dim DP As String = Chr(i)
            If fs.DriveExists(DP) Then
                If fs.GetDrive(DP).DriveType = 1 Then
                    DrivePath = DP & ":"
                    If ListU Then
                        v = GetUSBVID(DrivePath)
                        DrivePath = DrivePath & "\                |" & v
                    End If
                    Combox.Items.Add("U盘 " & DrivePath)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the USB disk behind a drive letter by following WMI associations: disk drive to
    ''' partition, then partition to logical disk. It compares the logical disk's DeviceID (for
    ''' example "E:") with USBPath in upper case. It returns a piece of the PNP device ID, or an
    ''' empty string when no USB disk matches.
    ''' </summary>
    Private Function GetUSBVID(ByVal USBPath As String) As String
        Dim vid As String = ""
        USBVLD = False
        Dim objWMIService, objItems, objItem, Items, Item, Ítems3
        objWMIService = GetObject("winmgmts:\\.\root\cimv2")
        objItems = objWMIService.execquery("Select * From Win32_DiskDrive where InterfaceType='USB'")

        For Each objItem In objItems
            Items = objWMIService.execquery("Associators of {Win32_DiskDrive.DeviceID='" & objItem.DeviceId & "'} where AssocClass = Win32_DiskDriveToDiskPartition")
            For Each Item In Items
                Ítems3 = objWMIService.execquery("Associators of {Win32_DiskPartition.DeviceID='" & Item.DeviceId & "'} where AssocClass = Win32_LogicalDiskToPartition")
                For Each Item3 In Ítems3
                    If Item3.DeviceId = UCase(USBPath) Then
                        ' Keeps the text after the last backslash of PNPDeviceID. If that segment
                        ' contains "&", one of the "&"-separated pieces chosen by the loop below
                        ' is used; otherwise the whole segment is used.
                        Dim vv As String = objItem.PNPDeviceID
                        Dim v As Integer = InStrRev(objItem.PNPDeviceID, "\")
                        If v <> 0 Then vv = Mid(vv, v + 1)

                        Dim s() As String = Split(vv, "&")

                        v = InStr(vv, "&")
                        Dim bigs As String = ""
                        For ch As Integer = 0 To UBound(s)
                            On Error Resume Next
                            If bigs.Length < s(ch) Then bigs = s(ch)
                        Next

                        vid = bigs
                        If v = 0 Then vid = vv
                        GetUSBVID = vid '如果以后想处理多个U盘，请修改！
                        ' The COM references are released before the early return as well as on
                        ' the normal path below.
                        objWMIService = Nothing : objItems = Nothing : Item = Nothing
                        objItem = Nothing : Items = Nothing : Ítems3 = Nothing
                        Exit Function
                    End If
                Next
            Next
            Application.DoEvents()
        Next
        objWMIService = Nothing : objItems = Nothing : Item = Nothing
        objItem = Nothing : Items = Nothing : Ítems3 = Nothing
        GetUSBVID = vid
    End Function
    ''' <summary>
    ''' Clears and rebuilds the drive list. Index 0 is always the main disk, and
    ''' CmbHards_SelectedIndexChanged and CmdReg_Click rely on that position to choose the "0|"
    ''' prefix. The USB drives follow.
    ''' </summary>
    Public Function FindDisks(ByRef CmbHard As ComboBox) As String
        Dim KeyName As String
        Dim Identifier As String
        Dim pos As Integer '定位
        CmbHard.Items.Clear()

        KeyName = "HARDWARE\DEVICEMAP\Scsi\Scsi Port 0\Scsi Bus 0\Target Id 0\Logical Unit Id 0"
        ' Reads the identifier of the device at SCSI port 0, bus 0, target 0 from the hardware
        ' device map. It trims the value and removes NUL characters, then keeps the part before
        ' the first "-".
        Identifier = Trim(My.Computer.Registry.LocalMachine.OpenSubKey(KeyName).GetValue("Identifier")).Replace(Chr(0), "")
        pos = InStr(Identifier, "-")
        If pos Then
            Identifier = Microsoft.VisualBasic.Left(Identifier, pos - 1)
        End If
        CmbHards.Items.Add("主硬盘                  |" + Identifier)

        GetUSBPath(CmbHards)

        FindDisks = Nothing
    End Function


    ''' <summary>
    ''' Applies the same tiered seat price as CmbType_SelectedIndexChanged, so the shown total
    ''' follows the seat count.
    ''' </summary>
    Private Sub NRegNum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NRegNum.ValueChanged
        If NRegNum.Value <= 3 Then
            LChargeNum.Text = BasePrice * NRegNum.Value
        Else
            LChargeNum.Text = (BasePrice * 3) + Math.Round(BasePrice * (NRegNum.Value - 3) * 0.6, 2)
        End If
    End Sub

    Private Sub LChargeNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LChargeNum.Click

    End Sub
    Private Sub CmbHards_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbHards.SelectedIndexChanged

        ' Saves the chosen binding only for a user selection: not during load, only when binding
        ' is on, and only before registration. Index 0 is stored as "0|id" and any USB entry as
        ' "1|id".
        If Not InLoad And ChBind.Checked And Not HasReg Then
            BindHard = CmbHards.Items(CmbHards.SelectedIndex)
            Dim over As Integer = InStr(BindHard, "|")
            BindHard = Mid(BindHard, over + 1)
            If CmbHards.SelectedIndex = 0 Then
                SaveSetting(AppTitle, "Default", "BindHard", "0|" & BindHard)
            Else

                SaveSetting(AppTitle, "Default", "BindHard", "1|" & BindHard)
            End If

        End If
        If HasReg Then CmbHards.Enabled = False
    End Sub

    Private Sub ChKeepMe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChKeepMe.CheckedChanged
        If ChKeepMe.Checked Then
            TUser.Text = RegUser
            TPWD.Text = RegPWD
            TEMail.Text = RegEmail
        End If
    End Sub
    Private Sub ChAutoCharge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChAutoCharge.CheckedChanged
        ' Automatic payment is refused (with a beep) when the plan needs no payment. TCode accepts
        ' a manual code only when payment is needed and auto-charge is off.
        If Not Needcharge And ChAutoCharge.Checked Then
            Beep()
            ChAutoCharge.Checked = False
        End If
        TCode.Enabled = Needcharge And (Not ChAutoCharge.Checked)
    End Sub
    Private Sub RegLogin_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' While an automatic payment is in progress, the form cannot be narrowed below its maximum
        ' width. CmdCharge_Click widens it for the payment page and clears Needcharge before
        ' shrinking it back.
        If Needcharge And ChAutoCharge.Checked Then
            If Me.Size.Width < Me.MaximumSize.Width Then
                Me.Size = New Size(Me.MaximumSize.Width, Me.Height)
                Beep()
            End If
        End If
    End Sub
    Private Sub ChBind_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChBind.CheckedChanged
        ' Binding to one device forces a single seat. CmdReg_Click sends MulN=1 whenever binding
        ' is on.
        If ChBind.Checked Then
            NRegNum.Value = 1
            NRegNum.Enabled = False
        Else
            NRegNum.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' A locally saved password is shown without a network call. Otherwise CallPWDStr is requested
    ''' and the password is taken from the reply. The panels stay disabled until the request
    ''' finishes.
    ''' </summary>
    Private Sub CmdRecover_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRecover.Click
        Dim r As String
        CmdRecover.Enabled = False

        Panel1.Enabled = False
        Panel2.Enabled = False
        If RegPWD <> "" Then
            TPWD.Text = RegPWD
            LPrice.Text = "状态：密码成功召回=" & RegPWD
        Else

            WB.Navigate(CallPWDStr)
            Do
                Application.DoEvents()
            Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete)
            r = WB.DocumentText
            ' The reply carries the password between "PWD=" and the last "@@@". For example,
            ' "...PWD=abc123@@@" yields "abc123", which is saved as RegPWD.
            Dim v As Integer = InStr(r, "PWD=")
            If InStr(r, "Username has not existed") <> 0 Then
                LPrice.Text = "状态：该用户不存在！" & vbCrLf & "请检查用户名和召回密码邮箱是否正确！"
                CmdRecover.Enabled = True
            ElseIf v = 0 Then
                LPrice.Text = "状态：服务器故障，密码召回失败，请稍后重试！"
                CmdRecover.Enabled = True
            ElseIf InStr(r, "PWD=") Then
                r = Mid(r, v + 4)
                v = InStrRev(r, "@@@")
                r = Microsoft.VisualBasic.Left(r, v - 1)
                LPrice.Text = "状态：密码找回成功，为" & r & "，请记录！"
                TPWD.Text = r
                RegPWD = r
                SaveSetting(AppTitle, "Default", "RegPWD", RegPWD)
            End If
        End If
        Panel1.Enabled = True
        Panel2.Enabled = True
    End Sub
    ''' <summary>
    ''' Logs in to the account, or for the per-file plan hands straight to CmdCharge_Click. On
    ''' success it sets VLD and HasLogin and hides the form. Other outcomes re-enable the controls
    ''' for retrying, charging or recovery, depending on the server's reply text.
    ''' </summary>
    Private Sub CmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLogin.Click
        Dim LoginStr As String, r As String, v As Integer, vv As Integer
        Dim Uid As String, nd As String

        ReBanMode = False
        OneDate = CurDate.Date
        VLD = False : RegNumMode = False : RegNum = 0 : HasLogin = False
        CmdRecover.Enabled = False
        ' The per-file plan has no account login. Payment alone authorises it, and on success
        ' RegNumMode is set and the form is disposed.
        If CmbType.SelectedIndex = 0 Then
            Panel1.Enabled = False
            Panel2.Enabled = False
            CmdLogin.Enabled = False
            CmdCharge_Click(sender, e)
            If VLD Then
                RegNumMode = True : VLD = False
                Me.Dispose()
            Else
                Panel1.Enabled = True
                Panel2.Enabled = True
                CmdLogin.Enabled = True
            End If
        Else
            If TUser.Text.Trim = "" Then
                MsgBox("请填写用户名！", MsgBoxStyle.Critical, "消息")
                TUser.Text = RegUser
                TUser.Focus()
            ElseIf TPWD.Text.Trim = "" Then
                MsgBox("请填写密码！", MsgBoxStyle.Critical, "消息")
                TPWD.Text = RegPWD

                TPWD.Focus()
            Else
                Panel1.Enabled = False
                Panel2.Enabled = False
                CmdLogin.Enabled = False
                ' The login URL comes from a template in CmdLogin.Tag with MyUser, MyPwd and MyApp
                ' placeholders. LoginOutUrl is the same URL with the Login and LoginOut switches
                ' swapped; RegLogin_FormClosing calls it.
                LoginStr = "http://www.vendor.example" & CmdLogin.Tag
                LoginStr = Replace(LoginStr, "MyUser", TUser.Text)
                LoginStr = Replace(LoginStr, "MyPwd", TPWD.Text)
                LoginStr = Replace(LoginStr, "MyApp", AppTitle)
                LoginStr = Replace(LoginStr, "Login=MyIn", "Login=on")
                LoginStr = Replace(LoginStr, "LoginOut=MyOut", "LoginOut=")
                LoginOutUrl = Replace(LoginStr, "Login=on", "Login=")
                LoginOutUrl = Replace(LoginOutUrl, "LoginOut=", "LoginOut=on")
                If ChBind.Checked Then LoginStr = LoginStr & "&bind=" & BindHard
                LPrice.Text = "状态：登录中...请稍候..."
                Application.DoEvents()
                Dim c As Integer = 0
                nd = ""
                WB.Navigate(LoginStr)
                ' Waits one second per pass for up to 60 passes. And binds tighter than Or, so the
                ' loop ends either when the page is complete or when 60 seconds have passed.
                Do
                    Application.DoEvents() : Thread.Sleep(1000) : c = c + 1
                Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete) Or (c >= 60)

                If c >= 60 Then
                    LPrice.Text = "状态：登录超时，请稍候重试！"
                    Application.DoEvents()
                    Panel2.Enabled = True
                    CmdLogin.Enabled = True
                Else
                    r = WB.DocumentText
                    SaveSetting(AppTitle, "Default", "LogOutSuc", 0)
                    ' The account exists but has not been paid for. The credentials are saved, and
                    ' the seat count and plan are read from the number after the last "MulN=" and
                    ' "Type=". Val reads the leading digits, so "...Type=3" selects the quarter
                    ' plan.
                    If r.Contains("Need Activate") Then
                        CmdReg.Enabled = False
                        SaveSetting(AppTitle, "Default", "RegUser", TUser.Text)
                        SaveSetting(AppTitle, "Default", "RegPWD", TPWD.Text)
                        SaveSetting(AppTitle, "Default", "RegEMail", TEMail.Text)

                        LPrice.Text = "状态：登录失败！账户未激活！" & vbCrLf & "请先充值激活账户！"
                        Application.DoEvents()
                        Panel2.Enabled = True : Panel1.Enabled = True
                        Needcharge = True : CmdCharge.Enabled = True : CmdLogin.Enabled = True
                        v = InStrRev(r, "MulN=")
                        If v Then
                            nd = Mid(r, v + 5)
                            NRegNum.Value = Val(nd)
                            SaveSetting(AppTitle, "Default", "NRegNum", NRegNum.Value)
                        End If
                        v = InStrRev(r, "Type=")
                        If v Then
                            nd = Mid(r, v + 5)
                            RegType = Val(nd)
                            ' Setting SelectedIndex reruns CmbType_SelectedIndexChanged, so the
                            ' button states assigned below override what that handler sets.
                            CmbType.SelectedIndex = RegType : SaveSetting(AppTitle, "Default", "RegType", RegType)
                        End If
                        CmbType.Enabled = False : HasReg = True : Needcharge = True
                        If RegType = 1 Then
                            ChAutoCharge.Checked = True : ChAutoCharge.Enabled = False

                        ElseIf RegType = 2 Then
                            ChAutoCharge.Checked = True : ChAutoCharge.Enabled = True
                        ElseIf RegType > 2 Then
                            ChAutoCharge.Checked = False : ChAutoCharge.Enabled = False
                        End If
                        SaveSetting(AppTitle, "Default", "HasReg", 1)
                    ElseIf Not r.Contains("Repeated Login Banned") And InStr(r, "Username not existed") <> 0 Then
                        LPrice.Text = "状态：登录失败！用户名或密码错误！如未注册用户，请先注册。"
                        Application.DoEvents()
                        Panel1.Enabled = True
                        Panel2.Enabled = True : CmdRecover.Enabled = True
                        If Not VLD Then Panel2.Enabled = True : CmdLogin.Enabled = True
                    Else
                        ' A shared-login refusal. If the last logout succeeded, a 5-yuan unblock
                        ' is offered through ReBanMode and CmdCharge. Otherwise the plan is read
                        ' after the last "Type=" and the reply is processed as a successful login.
                        If r.Contains("Repeated Login Banned") Then
                            If LogOutSuc Then
                                LPrice.Text = "状态：登录失败！账户禁止共享！请先注销其他计算机中已登录的本账号，方能在本机成功登录！" & vbCrLf & "自助解封,￥5/次！"
                                ReBanMode = True
                                Application.DoEvents()
                                Panel2.Enabled = True : Panel1.Enabled = True
                                Needcharge = True
                                CmdLogin.Enabled = True : CmdCharge.Enabled = True
                                HasReg = True : SaveSetting(AppTitle, "Default", "HasReg", 1)
                                CmdCharge.Focus()
                                Exit Sub
                            Else
                                v = InStrRev(r, "Type=")
                                RegType = Val(Mid(r, v + 5))
                                CmbType.SelectedIndex = RegType
                            End If
                        Else
                            ' A normal success reply contains "##" along with "Tp=" (plan),
                            ' "UsersNum=" (seats) and, for multi-seat accounts, "UsedN=...**"
                            ' (seats in use). A reply without "##" is treated as a network
                            ' failure.
                            If InStr(r, "##") Then
                                v = InStrRev(r, "Tp=")
                                RegType = Val(Mid(r, v + 3))
                                CmbType.SelectedIndex = RegType
                                v = InStrRev(r, "UsersNum=")
                                v = Val(Mid(r, v + 9))
                                On Error Resume Next
                                NRegNum.Value = v
                                Uid = ""
                                If v > 1 Then
                                    v = InStrRev(r, "UsedN=")
                                    Uid = Mid(r, v + 6)
                                    v = InStr(Uid, "**")
                                    Uid = Microsoft.VisualBasic.Left(Uid, v - 1)
                                End If
                            Else
                                LPrice.Text = "状态：登录失败！网络故障，请稍后重试！"
                                Application.DoEvents()
                                Panel2.Enabled = True
                                CmdLogin.Enabled = True
                                Exit Sub
                            End If

                        End If
                        HasReg = True : SaveSetting(AppTitle, "Default", "HasReg", 1)

                        SaveSetting(AppTitle, "Default", "LogOutSuc", 0)
                        LPrice.Text = "状态：登录成功！"
                        SaveSetting(AppTitle, "Default", "RegType", RegType)

                        ' The plan's start date sits between "@@" and the next "##" in the reply.
                        ' Its age in days against CurDate becomes the remaining days. For example,
                        ' a month plan started 12 days ago leaves 30 − 12 = 18 days. Exactly 30
                        ' elapsed days gives 0, which counts as expired.
                        v = InStr(r, "@@")
                        Dim dd As Date, nowD As String = Mid(r, (v + 2))
                        v = InStr(nowD, "##")
                        nowD = Microsoft.VisualBasic.Left(nowD, (v - 1)) : dd = CDate(nowD)
                        v = DateDiff(DateInterval.Day, dd, CurDate) '注意Needcharge不可置False！
                        If RegType = 1 Then
                            If v > 1 Then v = 0 Else v = 1
                        ElseIf RegType = 2 Then
                            If v > DayP Then v = 0 Else v = DayP - v
                        ElseIf RegType = 3 Then
                            If v > 90 Then v = 0 Else v = 90 - v
                        ElseIf RegType = 4 Then
                            If v > 180 Then v = 0 Else v = 180 - v
                        ElseIf RegType = 5 Then
                            If v > 366 Then v = 0 Else v = 366 - v
                        ElseIf RegType = 6 Then
                            ' The permanent plan never expires; 50000 is simply a large positive
                            ' day count.
                            v = 50000
                        End If

                        ' On a valid login, the remaining days show for three seconds and then the
                        ' form hides. NoCloseMe makes the next close request be cancelled rather
                        ' than logging out.
                        If v > 0 Then
                            VLD = True : HasLogin = True
                            If Uid <> "" Then Uid = "本账号已使用数：" & Uid
                            LPrice.Text = "状态：登录成功！" & vbCrLf & "还剩：" & v & "天到期！" & vbCrLf & Uid
                            Application.DoEvents() : Thread.Sleep(3000)
                            NoCloseMe = True : Me.Hide()
                        Else
                            LPrice.Text = "状态：登录失败！" & vbCrLf & "账号已到期，请充值续期。"
                            Panel2.Enabled = True : CmdLogin.Enabled = False : CmdCharge.Enabled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns Count decimal digits from the cryptographic generator. Bytes of 250 and above are
    ''' discarded, so 0–249 map evenly onto 0–9 by Mod 10. For example, byte 137 gives 7 and byte
    ''' 252 is redrawn.
    ''' </summary>
    Private Function RandomDigits(ByVal Count As Integer) As String
        Dim Digits As New StringBuilder()
        Dim OneByte(0) As Byte
        Using Rng As New RNGCryptoServiceProvider()
            Do While Digits.Length < Count
                Rng.GetBytes(OneByte)
                If OneByte(0) < 250 Then Digits.Append(OneByte(0) Mod 10)
            Loop
        End Using
        Return Digits.ToString()
    End Function
    ''' <summary>
    ''' Handles every payment route, depending on RegType and ReBanMode. The permanent plan
    ''' validates a code and confirms the phone number by SMS. The other plans either pay by QR
    ''' through the embedded browser or submit a pasted code, then activate the account on the
    ''' server. On success it sets VLD.
    ''' </summary>
    Private Sub CmdCharge_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCharge.Click
        Dim ccode, r, CodeUrl As String, v, vv, c As Integer, ChOK As Boolean
        Dim NewD As Date
        Dim NowCode As String = TCode.Text
        RegNum = 0
        OneDate = Now.Date : VLD = False
        If RegType = 6 Then
            ' The permanent plan needs a numeric charge code and a phone number matching "1"
            ' followed by ten digits.
            If TCode.Text.Trim = "" Or TCode.Text = "在此粘贴获取的合法充值码" Or Not IsNumeric(TCode.Text) Then
                MsgBox("请填写你获取的合法充值码！", MsgBoxStyle.Critical, "消息")
                TCode.Enabled = True : TCode.Focus()
            ElseIf Not Regex.IsMatch(TUser.Text, "^1\d{10}$", RegexOptions.IgnoreCase) Then
                LPrice.Text = "状态：注册永久版时的手机号非法！"
                MsgBox("非法手机号！", MsgBoxStyle.Critical, "消息")
                TUser.Focus()
            Else
                TCode.Enabled = False
                Dim ChargeUrl As String
                ChargeUrl = "http://www.vendor.example" & LChargeNum.Tag
                ChargeUrl = Replace(ChargeUrl, "MyUser", TUser.Text)
                ChargeUrl = Replace(ChargeUrl, "MyApp", AppTitle)
                ' Everything from the last "." of the code is dropped before it goes into the URL,
                ' so "12345.6" is sent as "12345".
                v = InStrRev(NowCode, ".")
                If v Then NowCode = Microsoft.VisualBasic.Left(NowCode, v - 1)
                ChargeUrl = Replace(ChargeUrl, "MyCode", NowCode)
                ' "&vld=1" asks the server only to confirm that the code is valid. The licence is
                ' written locally after SMS confirmation below.
                ChargeUrl = ChargeUrl & "&vld=1"
                LPrice.Text = "状态：校验充值码合法性中..."
                Panel1.Enabled = False : Panel2.Enabled = False : CmdCharge.Enabled = False
                TCode.Enabled = False
                WB.Navigate(ChargeUrl)
                Do
                    Application.DoEvents()
                Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete)
                r = WB.DocumentText
                If Not r.Contains("Refill Ok") Then
                    Panel1.Enabled = True : Panel2.Enabled = True
                    LPrice.Text = "状态：永久版注册失败！  非法充值码！"
                    TCode.Enabled = True : TCode.Focus()
                    CmdCharge.Enabled = True
                Else  '防止误点！
' Jump target for "Retry" when no code arrived. Each pass generates and sends a new six-digit
' code.
Reinputver:
                    ChOK = True
                    Dim randv As String = RandomDigits(6)
                    Dim SendMess As String, ReSend As Integer
                    ' The SMS request URL comes from Label7.Tag, with MyMobile replaced by the
                    ' phone number and {**} by the code.
                    SendMess = Replace(Label7.Tag, "MyMobile", TUser.Text)
                    SendMess = Replace(SendMess, "{**}", randv)
                    WB.Navigate(SendMess)
                    Do
                        Application.DoEvents()
                    Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete)
                    r = WB.DocumentText
                    ' The reply is matched by substring for the gateway's status codes. Code 107
                    ' blocks for 300 one-second steps with a visible countdown. Any reply without
                    ' "成功" (success) counts as a failure.
                    If r.Contains("101") Or r.Contains("112") Then '非法手机号码
                        LPrice.Text = "状态：验证码发送失败，非法手机号！请核对！"
                        ChOK = False
                    ElseIf r.Contains("102") Then '短信账户余额不足
                        LPrice.Text = "状态：验证码发送失败，短信账户余额不足，请通知技术QQ12345678充值短信余额！"
                        ChOK = False
                    ElseIf r.Contains("107") Then '短时过于频繁发送
                        LPrice.Text = "状态：验证码发送失败，发送频率过快，请暂停5分钟再重试！"
                        ReSend = 5 * 60
                        Do
                            Thread.Sleep(1000) : LPrice.Text = "状态：验证码发送失败，发送频率过快，请暂停5分钟再重试..." & ReSend : Application.DoEvents()
                            ReSend = ReSend - 1
                        Loop Until ReSend < 1
                        ChOK = False
                    ElseIf r.Contains("109") Then '发送账号停用（故障）
                        LPrice.Text = "状态：验证码发送失败，短信发送账户被冻结，请通知技术QQ12345678处理！"
                        ChOK = False
                    ElseIf Not r.Contains("成功") Then
                        ChOK = False
                    End If
                    If Not ChOK Then
                        Panel1.Enabled = True : Panel2.Enabled = True : CmdCharge.Enabled = True
                        TCode.Enabled = True : TUser.Enabled = True : TCode.Enabled = True
                        Exit Sub
                    Else
                        If r.Contains("成功") Then
                            Dim Inputv As String
                            ' Asks again until the entered code matches, or the user enters 0 or
                            ' cancels. Cancel returns an empty string.
                            Do
                                Inputv = InputBox("请输入你收到的验证码(0表示放弃)：", "消息")
                            Loop Until (Inputv = randv) Or (Inputv = "0") Or (Inputv = "")
                            If Inputv <> "0" And Inputv <> "" Then
                                ' The permanent licence is recorded both in the settings and as
                                ' LongReg.dll in AppPath, which holds the phone number.
                                SaveSetting(AppTitle, "Default", "LongReg", TUser.Text)
                                Dim sw2 As New StreamWriter(AppPath & "\LongReg.dll")
                                sw2.WriteLine(TUser.Text) : sw2.Close() : sw2.Dispose()
                                LongReg = True : VLD = True
                                MsgBox("本人永久版注册成功！" & vbCrLf & "以后更换计算机时，将本安装文件夹整体迁移到新电脑上即可。", MsgBoxStyle.Information, "消息")
                                Me.Dispose() : Exit Sub
                            Else
                                Panel1.Enabled = True : Panel2.Enabled = True : CmdCharge.Enabled = True
                                TCode.Enabled = True : TUser.Enabled = True : TCode.Enabled = True
                                Exit Sub
                            End If
                        Else
                            ' MsgBox returns 2 for Cancel. Any other answer (Retry) sends a fresh
                            ' code.
                            If 2 <> MsgBox("未收到验证码。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息") Then
                                GoTo Reinputver
                            Else
                                Panel1.Enabled = True : Panel2.Enabled = True : CmdCharge.Enabled = True
                                TCode.Enabled = True : TUser.Enabled = True : TCode.Enabled = True
                                Exit Sub
                            End If
                        End If
                    End If

                End If
            End If
        Else
            ' Asks how many files to process, clamped to 1–9. Non-numeric input raises a
            ' conversion error, which is caught and becomes 1. The price is 3 per file, for
            ' example 4 files cost 12, or 7.2 after more than 100 local charges. Charges is
            ' incremented and saved here, before payment happens.
            If RegType = 0 Then
                On Error Resume Next
                RegNum = InputBox("请指定本次需要处理的Pdf文件数(1-9本，默认为1本)：", "消息", 1)
                If Err.Number <> 0 Then RegNum = 1
                If RegNum < 1 Then RegNum = 1
                If RegNum > 9 Then RegNum = 9
                LPrice.Text = "状态：会员类型：按Pdf文件数赞助；拟赞助数量：" & RegNum & "个。"
                Application.DoEvents()
                LChargeNum.Text = NumP * RegNum
                If RegNum > 1 Then
                    Thread.Sleep(3000)
                End If

                If Charges > 100 Then
                    MsgBox("恭喜您！你本机已累计充值超过100次，获得6折优惠的回馈！", MsgBoxStyle.Information, "消息")
                    LChargeNum.Text = Val(LChargeNum.Text) * 0.6
                End If
                Charges = Charges + 1 : SaveSetting(AppTitle, "Default", "Charg", Charges)
            End If

            ' A pasted numeric code is required unless automatic payment is on or this is an
            ' unblock payment.
            If Not ChAutoCharge.Checked And ((TCode.Text.Trim = "") Or (TCode.Text = "在此粘贴获取的合法充值码") Or Not IsNumeric(TCode.Text)) And Not ReBanMode Then
                MsgBox("请填写你获取的合法充值码！", MsgBoxStyle.Critical, "消息")
                TCode.Enabled = True : TCode.Focus()
            Else
                If Not ReBanMode Then
                    If RegType = 1 Then
                        If Charges > 10 Then
                            MsgBox("恭喜您！你本机已累计充值超过10次，获得6折优惠的回馈！", MsgBoxStyle.Information, "消息")
                            LChargeNum.Text = Val(LChargeNum.Text) * 0.6
                        End If
                    ElseIf RegType <> 6 Then
                        If Charges > 3 Then
                            MsgBox("恭喜您！你本机已累计充值超过3次，获得6折优惠的回馈！", MsgBoxStyle.Information, "消息")
                            LChargeNum.Text = Val(LChargeNum.Text) * 0.6
                        End If
                    End If
                End If

                Application.DoEvents()
                Panel1.Enabled = False : Panel2.Enabled = False : CmdCharge.Enabled = False
                Needcharge = True : vv = 0
                Const TsVal As Integer = 30
                Dim chain As Boolean = ChAutoCharge.Enabled
                ' Locked during payment. Each exit path below restores the saved state from chain.
                ChAutoCharge.Enabled = False '禁止展示6折模式
                If ChAutoCharge.Checked Or ReBanMode Then
' Jump target for retrying order creation. In ReBanMode the amount is forced to 5, and the
' single-line If applies both statements only in that case.
Rechange:           If ReBanMode Then LChargeNum.Text = 5 : LPrice.Text = "状态：账号共享自助解封订单生成中，请稍候..." Else LPrice.Text = "状态：自助充值订单生成中，请稍候..."
                    ' The payment page URL comes from CmdCharge.Tag, with a page-load wait capped
                    ' at TsVal seconds.
                    Application.DoEvents() : WB.Navigate("http://www.vendor.example" & CmdCharge.Tag)
                    Do
                        Application.DoEvents() : Thread.Sleep(1000)
                        vv = vv + 1
                    Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete) Or (vv >= TsVal)
                    On Error Resume Next
                    ' Writes the amount into the "sum" field and reads it back. A mismatch means
                    ' the page or field did not load (errors are ignored here), and the user may
                    ' retry or cancel.
                    WB.Document.GetElementById("sum").SetAttribute("value", LChargeNum.Text)
                    CodeUrl = WB.Document.GetElementById("sum").GetAttribute("value")
                    If CodeUrl <> LChargeNum.Text Then
                        If ReBanMode Then LPrice.Text = "状态：自助解封订单生成中，请稍候..." & vbCrLf & "网络不畅通，服务器响应超时，请稍后重试。" Else LPrice.Text = "状态：自助充值订单生成中，请稍候..." & vbCrLf & "网络不畅通，服务器响应超时，请稍后重试。"
                        Application.DoEvents()
                        v = MsgBox("网络不畅通，服务器响应超时，请稍后重试。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                        If v <> 2 Then
                            GoTo Rechange
                        Else
                            Panel1.Enabled = True : Panel2.Enabled = True : CmdCharge.Enabled = True
                            If ReBanMode Then LPrice.Text = "状态：请先解封共享账号" Else LPrice.Text = "状态：未登录/未注册"
                            ChAutoCharge.Enabled = chain
                            Application.DoEvents() : Exit Sub
                        End If
                    End If
                    ' Fills the order fields and clicks "pay". It then waits up to 60 seconds for
                    ' the QR-code image address to appear and checks the page title for the
                    ' cashier page. If the title is missing, Retry reloads the payment page and
                    ' repeats this loop; Cancel restores the controls and leaves.
                    While True
                        WB.Document.GetElementById("sumver").SetAttribute("value", LChargeNum.Text)
                        WB.Document.GetElementById("appname").SetAttribute("value", TAPPName.Text)
                        WB.Document.GetElementById("appname1").SetAttribute("value", TAPPName.Text)
                        WB.Document.GetElementById("sum").SetAttribute("value", LChargeNum.Text)
                        WB.Document.GetElementById("pay").InvokeMember("click")
                        vv = 0
                        Do
                            Application.DoEvents() : Thread.Sleep(1000)
                            vv = vv + 1 : If vv >= 60 Then Exit Do '扫码等待时间60秒，否则重新获取
                            ccode = WB.Document.Body.InnerHtml : ChOK = ccode.Contains("https://api.xunhupay.com/qrcode/")
                            If ChOK Then Exit Do
                        Loop Until ((Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete) Or (vv > 60)) Or ChOK '扫码前的时间
                        CodeUrl = WB.Document.Title : ChOK = InStr(CodeUrl, "微信收银台")

                        If Not ChOK Then
                            v = MsgBox("网络不畅通，服务器响应超时，请稍后重试。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            If v = 2 Then
                                Panel1.Enabled = True : Panel2.Enabled = True : CmdCharge.Enabled = True
                                If ReBanMode Then LPrice.Text = "状态：请先解封共享账号" Else LPrice.Text = "状态：未登录/未注册"
                                ChAutoCharge.Enabled = chain
                                Application.DoEvents() : Exit Sub
                            Else
                                If ReBanMode Then LPrice.Text = "状态：自助解封订单生成中，请稍候..." Else LPrice.Text = "状态：自助充值订单生成中，请稍候..."
                                Application.DoEvents()
                                vv = 0
                                WB.Navigate("http://www.vendor.example" & CmdCharge.Tag)
                                Do
                                    Application.DoEvents() : Thread.Sleep(1000)
                                    vv = vv + 1
                                Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete) Or (vv >= TsVal)
                            End If
                        Else
                            Exit While
                        End If

                    End While
                    ' Widens the form to show the browser and polls the page title once a second
                    ' for 40 seconds. The title stops the wait when it contains "成功" (success) or
                    ' "失败" (failure).
                    Needcharge = True : Me.Size = New Size(Me.MaximumSize.Width, Me.Height) : Application.DoEvents()
                    vv = 40
                    Do
                        Application.DoEvents() : Thread.Sleep(1000) : vv -= 1
                        If ReBanMode Then LPrice.Text = "状态：在线自助解封扫码支付倒计时中..." & vv Else LPrice.Text = "状态：在线自助充值扫码支付倒计时中..." & vv : Application.DoEvents()
                        CodeUrl = WB.Document.Title : If CodeUrl.Contains("成功") Or CodeUrl.Contains("失败") Then Exit Do
                    Loop Until vv <= 0
                    If vv <= 0 Then
                        LPrice.Text = "状态：扫码支付超时！请重试！"
                    Else
                        If ReBanMode Then LPrice.Text = "状态：在线自助解封扫码支付成功！" Else LPrice.Text = "状态：在线自助充值扫码支付成功！"
                    End If
                    ' Needcharge is cleared before shrinking the form so RegLogin_Resize does not
                    ' widen it again. It then stays True only if the title did not report success.
                    ' VLD is set only on success.
                    Needcharge = False : Me.Size = New Size(Me.MinimumSize.Width, Me.Height) : Needcharge = (CodeUrl.Contains("成功") = 0)
                    VLD = (InStr(CodeUrl, "成功") <> 0)
                Else
                    TCode.Enabled = False
                End If

                ' An unblock payment does not touch the account. Success records LogOutSuc, leaves
                ' ReBanMode and enables login. Failure keeps the charge button available.
                If ReBanMode Then '再次解封
                    If VLD Then
                        LPrice.Text = "状态：在线自助解封成功！"
                        LogOutSuc = True : SaveSetting(AppTitle, "Default", "LogOutSuc", 1)
                    Else
                        LPrice.Text = "状态：在线自助解封失败！"
                    End If
                    ReBanMode = (VLD = False)
                    Panel2.Enabled = True
                    If VLD Then CmdCharge.Enabled = False : CmdLogin.Enabled = True Else CmdCharge.Enabled = True : CmdLogin.Enabled = False : ChAutoCharge.Enabled = chain
                Else
                    '授权充值/续期程序
                    If (VLD And RegType > 0) Or Not ChAutoCharge.Checked Then
                        ' Activates the account on the server after a subscription has been paid,
                        ' or whenever a manual code was entered. Automatic payments send a random
                        ' 21-digit code in place of MyCode; manual codes are cut at their last "."
                        ' as above.
                        LPrice.Text = "状态：账号充值激活/续期中...请稍候"
                        Dim chain2 As Boolean = ChAutoCharge.Enabled : ChAutoCharge.Enabled = False
                        CodeUrl = "http://www.vendor.example" & LChargeNum.Tag
                        CodeUrl = Replace(CodeUrl, "MyUser", TUser.Text) : CodeUrl = Replace(CodeUrl, "MyApp", AppTitle)
                        If ChAutoCharge.Checked Then
                            CodeUrl = Replace(CodeUrl, "MyCode", RandomDigits(21))
                        Else
                            v = InStrRev(NowCode, ".")
                            If v Then NowCode = Microsoft.VisualBasic.Left(NowCode, v - 1)
                            CodeUrl = Replace(CodeUrl, "MyCode", NowCode)
                        End If

                        ' The year plan fills MyYear with "1"; every other plan removes the
                        ' placeholder.
                        If RegType = 5 Then
                            CodeUrl = Replace(CodeUrl, "MyYear", "1")
                        Else
                            CodeUrl = Replace(CodeUrl, "MyYear", "")
                        End If
                        ' Fills the remaining template fields: plan type and seat count (every
                        ' "nn" in the URL). It appends the type and auto flag, strips double
                        ' quotes, and adds "&valid=1" for manual codes.
                        CodeUrl = Replace(CodeUrl, "type=", "type=" & RegType)
                        CodeUrl = Replace(CodeUrl, "nn", NRegNum.Value)
                        CodeUrl = Replace(CodeUrl, "Dots", "0")
                        CodeUrl = CodeUrl & "&type=" & RegType & "&auto=1"
                        CodeUrl = Replace(CodeUrl, Chr(34), "")
                        If Not ChAutoCharge.Checked Then CodeUrl = CodeUrl & "&valid=1"

' Jump target for "Retry" after a server failure. It resends the same URL, waiting up to 60
' seconds.
rechong:                WB.Navigate(CodeUrl) : c = 0
                        Do
                            Application.DoEvents() : c = c + 1 : Thread.Sleep(1000)
                        Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete) Or (c >= 60)
                        r = WB.Document.Body.InnerText : ChAutoCharge.Enabled = chain2

                        If InStr(r, "Username not existed") <> 0 Then
                            LPrice.Text = "状态：充值失败，该用户不存在！" : MsgBox("充值失败，该用户不存在！", MsgBoxStyle.Critical, "消息")
                            Panel1.Enabled = True : Panel2.Enabled = True : CmdReg.Enabled = True : CmdCharge.Enabled = False
                            Needcharge = True : TCode.Enabled = ((Not ChAutoCharge.Checked) And Needcharge) : TUser.Focus()
                        ElseIf InStr(r, "Used Code!") <> 0 Then
                            LPrice.Text = "状态：充值失败，已用过的失效充值码！" : TCode.Text = "000000000000000000000000000"
                            Panel2.Enabled = True : CmdCharge.Enabled = True : Needcharge = True : TCode.Enabled = ((Not ChAutoCharge.Checked) And Needcharge)
                        ElseIf InStr(r, "Invalid Charge Code") And Not ChAutoCharge.Checked Then
                            LPrice.Text = "状态：充值失败，非法充值码！" : TCode.Text = "000000000000000000000000000"
                            Panel2.Enabled = True : CmdCharge.Enabled = True : Needcharge = True : TCode.Enabled = True
                        ElseIf (InStr(r, "Refill Ok") <> 0) Then
                            TCode.Enabled = False : If Not ChAutoCharge.Checked Then TCode.Text = "000000000000000000000000000"
                            If RegType = 1 Then
                                v = 1
                            ElseIf RegType = 2 Then
                                v = DayP
                            ElseIf RegType = 3 Then
                                v = 90
                            ElseIf RegType = 4 Then
                                v = 183
                            ElseIf RegType = 5 Then
                                v = 366
                            ElseIf RegType = 6 Then
                                v = 50000
                            End If
                            LPrice.Text = "状态：充值成功，还剩" & v & "天到期！"
                            Charges = Charges + 1 : SaveSetting(AppTitle, "Default", "Charg", Charges)
                            LPrice.Text = LPrice.Text & vbCrLf & "本账号已充值次数：" & Charges

                        Else
                            LPrice.Text = "状态：账号充值失败，服务器故障，请稍后重试，或联系技术客服人工协助！"

                            v = MsgBox("账号充值失败，服务器故障，请稍后重试！" & vbCrLf & "或联系技术客服人工协助(请截图保存好你的支付成功截图)!", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Critical, "消息")
                            ' MsgBox returns 4 for Retry.
                            If v = 4 Then GoTo rechong
                            Panel2.Enabled = True : VLD = False
                            CmdCharge.Enabled = True : Needcharge = True : TCode.Enabled = True
                            ChAutoCharge.Checked = False : ChAutoCharge.Enabled = True
                        End If
                    End If
                    Panel2.Enabled = True
                    If VLD And RegType > 0 Then
                        LPrice.Text = "状态：账号充值成功！" & vbCrLf & "本账号已充值次数：" & v & vbCrLf & "请稍后登录方能正常使用。"

                    ElseIf VLD And RegType = 0 Then
                        LPrice.Text = "状态：授权成功，可以直接使用了！" & vbCrLf & "未加载待处理的pdf，或未操作完毕前，请勿请勿关闭程序，否则授权将自动失效。"
                        Application.DoEvents() : Thread.Sleep(5000)
                    End If
                    CmdLogin.Enabled = VLD And RegType > 0
                    If Not VLD Then CmdCharge.Enabled = True
                    If Not VLD And RegType = 2 Then ChAutoCharge.Enabled = chain
                    ' A paid per-file authorisation closes the form with RegNumMode set and VLD
                    ' cleared.
                    If VLD And RegType = 0 Then
                        VLD = False : RegNumMode = True '指定生成
                        Me.Dispose()
                    Else
                        ' Payment stays required unless this run succeeded. The per-file plan
                        ' keeps the login panel disabled.
                        Needcharge = Not (VLD Or (RegNumMode And RegNum > 0))
                        Panel2.Enabled = (RegType <> 0) '试用版禁止登录！
                        CmdCharge.Enabled = Needcharge
                        If Not ChAutoCharge.Checked And Not VLD Then TCode.Enabled = True
                        ' Any status text containing "成功" (success) ends the charging step and
                        ' leaves only login available.
                        If LPrice.Text.Contains("成功") Then
                            CmdCharge.Enabled = False : TCode.Enabled = False : CmdLogin.Enabled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Validates the registration form in order: name and password not empty, name not containing
    ''' the password, password at least six characters, and a well-formed recovery email. After the
    ''' user confirms, it sends the registration URL and stores the returned state.
    ''' </summary>
    Private Sub CmdReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdReg.Click
        Dim LoginStr As String, r As String, v As Integer

        LPrice.Text = "状态：注册用户参数校验中..."
        If TUser.Text.Trim = "" Then
            MsgBox("用户名不能为空！", MsgBoxStyle.Critical, "消息")
            LPrice.Text = "状态：注册用户参数校验失败，用户名不能为空！"
            TUser.Focus() : Exit Sub
        End If

        If TPWD.Text.Trim = "" Then
            MsgBox("密码不能为空！", MsgBoxStyle.Critical, "消息")
            LPrice.Text = "状态：注册用户参数校验失败，密码不能为空！"
            TPWD.Focus() : Exit Sub
        End If

        ' Rejects a user name that contains the password. For example, name "tom123456" with
        ' password "123456" is refused.
        If TUser.Text.Contains(TPWD.Text) Then
            MsgBox("用户名不能包含密码！", MsgBoxStyle.Critical, "消息")
            LPrice.Text = "状态：注册用户参数校验失败，用户名不能包含密码，安全度低！"
            TPWD.Focus() : Exit Sub
        End If

        If TPWD.Text.Length < 6 Then
            MsgBox("密码过于简单，不能少于6个字符！", MsgBoxStyle.Critical, "消息")
            LPrice.Text = "状态：注册用户参数校验失败，密码过于简单，不能少于6个字符！"
            TPWD.Focus() : Exit Sub
        End If

        If TEMail.Text.Trim = "" Then
            MsgBox("召回密码的邮箱不能为空！", MsgBoxStyle.Critical, "消息")
            LPrice.Text = "状态：注册用户参数校验失败，召回密码的邮箱不能为空！"
            TEMail.Focus() : Exit Sub
        End If
        Dim iMatch As New Regex("^\s*([A-Za-z0-9_-]+(\.\w+)*@([\w-]+\.)+\w{2,3})\s*$")
        If Not iMatch.IsMatch(TEMail.Text) Then
            MsgBox("召回密码的邮箱格式非法！请核对！", MsgBoxStyle.Critical, "消息")
            LPrice.Text = "状态：注册用户参数校验失败，召回密码的邮箱格式非法！请核对！"
            ' An all-digit entry gets "@qq.com" appended as a suggestion, but the handler still
            ' exits, so the user must submit again.
            If IsNumeric(TEMail.Text) Then TEMail.Text = TEMail.Text & "@qq.com"
            TEMail.Focus() : Exit Sub
        End If
        ' MsgBox returns 7 for No.
        If 7 = MsgBox("请注册核对注册类型、允许同时登录电脑部数、召回密码邮箱等重要参数是否正确。" & vbCrLf & "注册信息是否都正确？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "消息") Then Exit Sub
        LoginStr = "http://www.vendor.example" & CmdReg.Tag
        LoginStr = Replace(LoginStr, "MyUser", TUser.Text)
        LoginStr = Replace(LoginStr, "MyPwd", TPWD.Text)
        LoginStr = Replace(LoginStr, "MyApp", AppTitle)
        LoginStr = Replace(LoginStr, "MyBack", "")

        ' Multiple seats are sent only when binding is off. With binding on, one seat is sent
        ' together with the bound device identifier.
        If NRegNum.Value > 1 And Not ChBind.Checked Then
            LoginStr = LoginStr & "&MulN=" & NRegNum.Value
        Else
            LoginStr = LoginStr & "&MulN=1" & "&bind=" & BindHard
        End If

        LoginStr = Replace(LoginStr, "info=", "infos=" & Infos)
        LoginStr = LoginStr & "&type=" & RegType & "&email=" & TEMail.Text
        CallPWDStr = Replace(LoginStr, "pwdback=", "pwdback=on")
        Panel1.Enabled = False
        Panel2.Enabled = False
        CmdReg.Enabled = False
        ' DayP is reused here as a 30-second timeout, counting down once per second.
        Dim c As Integer = DayP
        LPrice.Text = "状态：注册用户中..."
        WB.Navigate(LoginStr)
        Do
            Application.DoEvents() : Thread.Sleep(1000) : c -= 1
        Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete) Or (c <= 0)
        r = WB.DocumentText

        Panel2.Enabled = True
        ' On success, the binding is saved with its prefix, the plan and credentials are stored,
        ' the plan combo is locked, and the form moves to the charge step. Automatic payment is
        ' forced on for the day plan, optional for the month plan, and off for the rest.
        If r.Contains("Registered Success") Then
            If ChBind.Checked Then
                CmbHards.Enabled = False
                If CmbHards.SelectedIndex = 0 Then
                    SaveSetting(AppTitle, "Default", "BindHard", "0|" & BindHard)
                Else
                    SaveSetting(AppTitle, "Default", "BindHard", "1|" & BindHard)

                End If
            End If
            HasReg = True : SaveSetting(AppTitle, "Default", "HasReg", 1)
            LPrice.Text = "状态：用户注册成功！" & vbCrLf & "请立即充值激活账户，否则3天后不激活将自动清空。"
            MsgBox("用户注册成功！" & vbCrLf & "请立即充值激活账户，否则3天后不激活将自动清空。", MsgBoxStyle.Information, "消息")
            HasReg = True

            SaveSetting(AppTitle, "Default", "NRegNum", NRegNum.Value)
            SaveSetting(AppTitle, "Default", "LogOutSuc", 1)
            SaveSetting(AppTitle, "Default", "HasReg", 1)                '账户明文!
            SaveSetting(AppTitle, "Default", "RegType", RegType) : CmbType.Enabled = False
            RegUser = TUser.Text : SaveSetting(AppTitle, "Default", "RegUser", RegUser)
            RegPWD = TPWD.Text : SaveSetting(AppTitle, "Default", "RegPWD", RegPWD)
            RegEmail = TEMail.Text : SaveSetting(AppTitle, "Default", "RegEmail", RegEmail)
            GetSetting(AppTitle, "Default", "ChKeepMe", 1)

            CmdCharge.Enabled = True : CmdLogin.Enabled = False : Needcharge = True
            If RegType = 2 Then
                ChAutoCharge.Checked = True : ChAutoCharge.Enabled = True
            ElseIf RegType = 1 Then
                ChAutoCharge.Checked = True : ChAutoCharge.Enabled = False
            Else
                ChAutoCharge.Checked = False : ChAutoCharge.Enabled = False
            End If

        Else
            CmdReg.Enabled = True
            ' Any failure reply containing "User" is reported as a taken user name. Everything
            ' else is reported as a network failure.
            If InStr(r, "User") Then
                LPrice.Text = "状态：用户注册失败！用户名已存在，请直接登录或者换名后尝试注册。"
                MsgBox("用户注册失败！用户名已存在，请直接登录或者换名后尝试注册。", MsgBoxStyle.Critical, "消息") : Panel1.Enabled = True
            Else
                LPrice.Text = "状态：用户注册失败！网络故障，请稍后重试。"
                MsgBox("用户注册失败！网络故障，请稍后重试。", MsgBoxStyle.Critical, "消息")
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the user is logged in and this is not the close that follows a successful login, it
    ''' sends LoginOutUrl and records LogOutSuc once the server confirms. While NoCloseMe is set,
    ''' one close request is cancelled and the flag is cleared, so the following close goes through.
    ''' </summary>
    Private Sub RegLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If HasLogin And Not NoCloseMe Then
            WB.Navigate(LoginOutUrl)
            Do
                Application.DoEvents()
            Loop Until (Not WB.IsBusy) And (WB.ReadyState = WebBrowserReadyState.Complete)
            If WB.Document.Body.InnerText.Contains("Log Out OK!") Then
                SaveSetting(AppTitle, "Default", "LogOutSuc", 1)
            End If
        End If
        If NoCloseMe Then
            e.Cancel = True
            NoCloseMe = False

        Else
            Me.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Double-clicking Label4 unlocks the plan selector that registration or RegLogin_Load
    ''' disabled.
    ''' </summary>
    Private Sub Label4_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.DoubleClick
        CmbType.Enabled = True
    End Sub
    Private Sub CmbHards_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbHards.DropDown
        ' Re-enumerates the drives every time the list opens, so a newly inserted USB drive
        ' appears. This also clears and rebuilds the existing entries.
        FindDisks(CmbHards)
    End Sub

    Private Sub LChargeNum_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LChargeNum.MouseUp

    End Sub
End Class
