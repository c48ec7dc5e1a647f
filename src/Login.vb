Imports System.Net.Mail
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions


Module Login
    ''' <summary>
    ''' MailClient, NS, SR and SW hold one shared POP3 session: Connectmail opens it, and CheckMail
    ''' and ShowSubject then read and write through it, so they only work after a successful
    ''' Connectmail.
    ''' </summary>
    Private MailClient As TcpClient
    Private NS As NetworkStream
    Private SR As StreamReader
    Private SW As StreamWriter
    ''' <summary>
    ''' Holds the last line read from the POP3 server; each command overwrites it.
    ''' </summary>
    Private M_Response As String
    Public RegNum As Integer = 0
    Public AppTitle As String
    Public HasLogin As Boolean
    Public VLD As Boolean
    Public AppPath As String
    Public RegUser As String
    Public RegPWD As String
    Public RegEmail As String
    Public RegType As Integer
    Public Const HomeUrl As String = "http://www.vendor.example"


    Public OneDate As Date
    Public RegNumMode As Boolean
    Public Abort As Boolean
    Public LongReg As Boolean
    Public LoginOutUrl As String

    ''' <summary>
    ''' Sends one mail over SMTP and can then check the POP3 mailbox for it; the outcome travels
    ''' through the registry value "SendMail", and the function returns True only when that value
    ''' ends as "1".
    ''' </summary>
    Public Function SendGetEmail() As Boolean
        Dim CMD As String = Command()
        Dim AppID As String = "FentaBex", _
            EmailSender As String = ("sender@mail.example"), _
           SMTP_Port As Single = 25, _
          TimeOutSeconds As Single = 2, _
           EmailSubject As String = ("您的找回密码请求系统自动回复！"), _
           SMTPServerName As String = ("smtp.126.com"), _
           EmailSenderUserName As String = "sender", _
           EmailSenderPwd As String = "YOUR_EMAIL_PASSWORD", _
           Memo As String = "", _
           EmailBody As String = ("您的找回密码请求系统自动回复！"), _
           EmailReceiveer As String = "recipient@mail.example", _
           AttachmentFileName As String = "", _
           CheckRecept As Boolean = True, _
           PopSrv As String = ("pop3.126.com")
        ' Joins ten values with vbCrLf and splits them back, so S normally has indices 0 to 9;
        ' reading S(10) then raises, and the Catch resets Memo to "", CheckRecept to True and
        ' PopSrv to its default.
        Dim S() As String = Split(AppID & vbCrLf & EmailSender & vbCrLf & SMTP_Port & vbCrLf & TimeOutSeconds & vbCrLf & EmailSubject & _
            vbCrLf & SMTPServerName & vbCrLf & EmailSenderPwd & vbCrLf & EmailReceiveer & vbCrLf & _
            EmailBody & vbCrLf & Memo, vbCrLf)
        ' Clears SendMail before any attempt, so a "1" left by an earlier run cannot be read as
        ' this run's success.
        SaveSetting(AppID, "Default", "SendMail", "")
        AppID = S(0)
        EmailSender = S(1)
        SMTP_Port = S(2)
        TimeOutSeconds = S(3)
        EmailSubject = S(4)
        SMTPServerName = S(5)
        EmailSenderPwd = S(6)
        EmailReceiveer = S(7)
        EmailBody = S(8)
        Try
            Memo = S(9)
            CheckRecept = CBool(S(10))
            PopSrv = S(11)
        Catch
            Memo = "" : CheckRecept = True : PopSrv = ("pop3.126.com")
        End Try
        Dim APos As Single = InStr(EmailSender, "@")
        If APos Then EmailSenderUserName = Left(EmailSender, APos - 1) Else End
        ' The attachment display name is the text after the last backslash, so "C:\a\b.txt"
        ' becomes "b.txt".
        APos = InStrRev(Memo, "\")
        Dim AttachmentDisplayFName As String = ""
        If APos Then AttachmentDisplayFName = Mid(Memo, APos + 1)
        Dim SmtpMail As New SmtpClient(SMTPServerName, CInt(SMTP_Port))
        SmtpMail.Credentials = New System.Net.NetworkCredential(EmailSenderUserName, EmailSenderPwd)
        Dim Email As New MailMessage()
        With Email
            .Subject = EmailSubject
            .SubjectEncoding = Encoding.GetEncoding("GB2312")
            .BodyEncoding = Encoding.GetEncoding("GB2312")
            .From = New MailAddress(EmailSender)
            .Priority = MailPriority.Normal
            .IsBodyHtml = True

            .Body = EmailBody
            .To.Add(EmailReceiveer)
            If Memo <> "" Then
                Dim mailAttachment As New Attachment(Memo)
                mailAttachment.Name = AttachmentDisplayFName	'''讯息的附加档设定
                .Attachments.Add(mailAttachment)
            End If          '''附加档增加实体
        End With
        Try
            SmtpMail.Send(Email)
            ' Marks success first; when CheckRecept is set, a message found on POP3 turns it into
            ' "0", and a miss keeps "1".
            SaveSetting(AppID, "Default", "SendMail", "1")
            If CheckRecept Then
                System.Threading.Thread.Sleep(2500)
                If GetEMail(PopSrv, EmailSenderUserName, EmailSenderPwd, EmailReceiveer, EmailSubject, EmailSender) Then
                    SaveSetting(AppID, "Default", "SendMail", "0")
                Else
                    SaveSetting(AppID, "Default", "SendMail", "1")
                End If
            End If
        Catch ex As Exception
            ' Any exception from sending or from the POP3 check records "0", so the function
            ' returns False.
            SaveSetting(AppID, "Default", "SendMail", "0")
        Finally
            Email.Dispose()
        End Try
        Return GetSetting(AppID, "Default", "SendMail", "") = "1"
    End Function
    ''' <summary>
    ''' Logs in over POP3 on port 110 with USER then PASS, returning False if the connection fails
    ''' or a reply begins with the error marker.
    ''' </summary>
    Private Function Connectmail(ByVal StrPOP As String, ByVal UserName As String, _
                          ByVal PassWord As String) As Boolean
        Try
            MailClient = New TcpClient(StrPOP, 110)
        Catch ex As Exception
            Return False
        End Try
        NS = MailClient.GetStream()
        SR = New StreamReader(NS)
        SW = New StreamWriter(NS)
        ' Consumes the server greeting so the next ReadLine gets the reply to USER.
        M_Response = SR.ReadLine
        SW.WriteLine("User " + UserName)
        SW.Flush()
        M_Response = SR.ReadLine
        If M_Response.Substring(0, 3) = "-ER" Or M_Response = "" Then
            Return False
        End If
        SW.WriteLine("Pass " + PassWord)
        SW.Flush()
        M_Response = SR.ReadLine
        If M_Response.Substring(0, 4) = "-ERR" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The three lists start empty, so CheckMail finds no known IDs and counts every message as
    ''' new; with a failed login or an empty mailbox no Return runs and the result is False.
    ''' </summary>
    Private Function GetEMail(ByVal StrPOP As String, ByVal UserName As String, _
                                ByVal PassWord As String, ByVal EmailAdd As String, ByVal Subject As String, ByVal SenderMail As String) As Boolean
        Dim listbox4 As New ListBox, Listbox5 As New ListBox, listbox6 As New ListBox
        If Connectmail(StrPOP, UserName, PassWord) Then
            Dim NewEns As Long = CheckMail(listbox4, Listbox5, listbox6)
            If NewEns Then
                Return ShowSubject(NewEns, EmailAdd, Subject, SenderMail)
            End If
        End If

    End Function
    ''' <summary>
    ''' Uses STAT to get the message count, then UIDL for each message, adding each ID to Listbox2
    ''' and each number whose ID is not in Listbox1 to Listbox3.
    ''' </summary>
    Private Function CheckMail(ByRef Listbox1 As ListBox, ByRef Listbox2 As ListBox, ByVal Listbox3 As ListBox) As Long
        Listbox3.Items.Clear()
        SW.WriteLine("Stat")
        SW.Flush()
        M_Response = SR.ReadLine
        ' Splitting on an empty char array splits on whitespace, so a reply like "+OK 3 1200"
        ' gives 3 at index 1.
        Dim Ens As Integer = CInt(M_Response.Split(New [Char]() {}) _
            (1))
        '预测新邮件数
        Dim NewEns As Long
        For I As Integer = 1 To Ens
            Dim FP As Boolean
            SW.WriteLine("UIDL " + I.ToString)
            SW.Flush()
            M_Response = SR.ReadLine
            ' A UIDL reply has the form "+OK n id", so the ID is at index 2.
            Dim KayArray() As String = M_Response.Split(New [Char]() {})
            Listbox2.Items.Add(KayArray(2))
            FP = True
            For J As Integer = 0 To Listbox1.Items.Count - 1 Step 1
                Dim U As String = Listbox1.Items(J)
                ' Every entry after the first is compared without its first character.
                If J > 0 Then U = Mid(U, 2)
                If KayArray(2) = U Then
                    FP = False : Exit For
                End If
            Next
            If FP Then NewEns += 1 : Listbox3.Items.Add(I.ToString)
            ' Lets the form process pending events between commands.
            Application.DoEvents()
        Next
        Return NewEns
    End Function
    ''' <summary>
    ''' Fetches messages with RETR from NewEns down to 1 (NewEns 3 gives 3, 2, 1) and returns True
    ''' as soon as one message has a line with EmailAdd, a Subject that decodes to contain Subject,
    ''' and a line with Receiver.
    ''' </summary>
    Private Function ShowSubject(ByVal NewEns As Long, ByVal EmailAdd As String, ByVal Subject As String, ByVal Receiver As String) As Boolean
        ' Declared outside the loop, so a Receiver match in one message still counts for later
        ' messages, while the other two flags reset for each message.
        Dim FServerFlag As Boolean
        For I As Long = NewEns - 1 To 0 Step -1
            Dim MsgNum As String = (I + 1).ToString, _
            FSubjectFlag, FSenderFlag As Boolean
            SW.WriteLine("RETR " + MsgNum)
            SW.Flush()
            FSubjectFlag = False : FSenderFlag = False : M_Response = ""
            ' The message ends at a line of one dot; a body line that starts with a dot comes doubled.
            While M_Response <> "."

                M_Response = SR.ReadLine
                If M_Response = "" Then Continue While
                If InStr(M_Response, EmailAdd) Then FSenderFlag = True
                If InStr(M_Response, Receiver) Then FServerFlag = True
                ' "Subject: =?gbk?B?...?=" splits into "Subject" and a part with a leading space,
                ' which is why Decode reads its prefix from index 1.
                Dim KayArray() As String = M_Response.Split(":".ToCharArray)
                ' Lines without a colon, or too short for Decode, raise here; the error is ignored
                ' and reading goes on.
                Try
                    If KayArray(0).ToString = "Subject" Then
                        If InStr(Decode(KayArray(1).ToString), Subject) Then FSubjectFlag = True
                    End If
                Catch ex As Exception
                End Try
                If (FSubjectFlag And FSenderFlag And FServerFlag) Then Return True
            End While
        Next
        Return False
    End Function
    ''' <summary>
    ''' Strips the Base64 encoded-word wrapper and decodes with code page 936. For " =?gbk?B?QUJD?="
    ''' (length 15), Mid from 10 for 15-11=4 characters yields "QUJD".
    ''' </summary>
    Private Function Decode(ByVal Subject As String) As String
        Dim str As String = ""
        If Subject.Substring(1, 8) = "=?gbk?B?" Then
            str = Mid(Subject, 10, Subject.Length - 11)
        ElseIf Subject.Substring(1, 11) = "=?gb2312?B?" Then
            str = Mid(Subject, 13, Subject.Length - 14)
        End If
        Try
            Dim baseArray() As Byte = Convert.FromBase64String(str)
            Subject = Encoding.GetEncoding(936).GetString(baseArray)
            Return Subject
        Catch ex As Exception
            ' A payload that is not valid Base64 gives "", so it never matches a subject.
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Confirms the permanent licence: LongReg.dll must start with an 11-digit number beginning
    ''' with 1, and this must match the number saved in the registry or one the user types. On
    ''' success VLD is set and CmdReg is disabled.
    ''' </summary>
    Public Function TestLongReg(CmdReg As Control, Optional ByVal Caption As String = "亿彩Pdf音频提取器") As Boolean
        If IsNothing(AppTitle) Or AppTitle = "" Then AppTitle = System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        Dim LongRegMobile As String = GetSetting(AppTitle, "Default", "LongReg", "")
        ' Dir returns "" when the file is absent, which leaves LongReg False.
        LongReg = Dir(AppPath & "\LongReg.dll") <> ""
        If LongReg Then
            Dim sr As New StreamReader(AppPath & "\LongReg.dll")
            Dim Mb As String = sr.ReadLine.Trim
            sr.Close() : sr.Dispose()
            LongReg = Regex.IsMatch(Mb, "^1\d{10}$", RegexOptions.IgnoreCase)
            If LongReg Then
                If LongRegMobile = "" Then
                    ' Asks again until the input matches the file's number, is "0", or is blank (a
                    ' cancelled InputBox gives "").
                    Do
                        LongRegMobile = InputBox("请输入你本人永久版授权时的注册手机号(0表示放弃)：", Caption & "：消息")
                    Loop While LongRegMobile <> "0" And LongRegMobile <> Mb And LongRegMobile <> ""
                    ' Everything after Then belongs to the condition, so on a mismatch the number
                    ' is cleared and the file is deleted only when the user entered "0".
                    If LongRegMobile <> Mb Then LongReg = False : Mb = "" : If LongRegMobile = "0" Then Kill(AppPath & "\LongReg.dll")
                    SaveSetting(AppTitle, "Default", "LongReg", Mb)
                ElseIf LongRegMobile <> Mb Then
                    ' A saved number that differs from the file's number deletes the file.
                    LongReg = False : Kill(AppPath & "\LongReg.dll")
                End If
                ' Saves Mb again; after a failed prompt it is "", which clears the stored number.
                SaveSetting(AppTitle, "Default", "LongReg", Mb)
            Else
                Kill(AppPath & "\LongReg.dll")
            End If
        End If
        If LongReg Then VLD = True : CmdReg.Enabled = False : CmdReg.Text = "已赞助"
    End Function
End Module
