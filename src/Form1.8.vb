Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub ChManmal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChManmal.CheckedChanged
        Dim TmpAudio As String = ""
        Dim ParentDir As String = ""
        Dim Rs As String = ""
        Dim RegPath As String
        Dim Tmpmp3 As String
        If ChManmal.Checked Then  '开启手动提取
            If Me.ListBox1.Items.Count = 0 Then
                MsgBox("先加载有声pdf文件列表！", MsgBoxStyle.Critical, "消息")
                Call CmdAddPdfFiles_Click(sender, e)
                On Error Resume Next
                Rs = ListBox1.Items(0)
                If Rs = "" Then
                    Me.ChManmal.Checked = False
                    Exit Sub
                End If
            End If

            Dim wsh = CreateObject("wscript.shell")
            On Error Resume Next
            RegPath = wsh.RegRead("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe")
            If Err.Number <> 0 Then
                RegPath = My.Computer.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe", False).GetValue("Path", "")
            End If

            If RegPath = "" Then
                Dim rr As Integer = MsgBox("本机未安装Adobe Acrobat Professional专业版应用程序，手动提取功能失效！" & vbCrLf & _
                                       "请先安装之，再行启用！" & vbCrLf & _
                                       "要立即下载Adobe Acrobat Professional V8.0吗？", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "消息")
                If rr = vbYes Then
                    Call Shell("explorer.exe http://www.soft-vendor.example/downs/AdobeAcrobat8.rar", vbNormalFocus)
                End If
                Me.ChManmal.Checked = False
                Me.CmbPdf.Enabled = False
                Exit Sub
            Else
                AdobePath = RegPath
                If Strings.Right(AdobePath, 1) = "" Then
                    AdobePath = Strings.Left(AdobePath, AdobePath.Length - 1)
                End If
                Me.CmbPdf.Enabled = True
            End If
        End If
        On Error Resume Next
        Rs = ListBox1.Items(0)
        If Me.ChManmal.Checked And Rs <> "" Then
            Dim mr As MsgBoxResult = MsgBox("确定要手动提取吗？" & vbCrLf _
&  vbCrLf _
& "须启用手动提取的情形： " & vbCrLf _
& "1.仅在该Pdf严重加密无法解密而提取失败时" & vbCrLf _
& "2.或无法识别该pdf中的内嵌音频而提取失败时" & vbCrLf _
& "3.或启用乱序改善功能后，提取出来的音频跟pdf中的音频序号仍然不一致时" & vbCrLf _
& "4.或提取出来的音频无后缀名或者无法播放时", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "消息")
            If mr = MsgBoxResult.No Then
                Me.ChManmal.Checked = False
                Me.ChErr.Checked = False
                Me.ChErr.Enabled = False
                Exit Sub
            Else
                Me.ChErr.Checked = True
                Me.ChErr.Enabled = True
            End If
            On Error Resume Next
            If ListBox1.SelectedIndex < 0 Then '未选择,则取第一个
                ListBox1.SelectedIndex = 0
            End If
            On Error Resume Next
            PdfFile = ListBox1.Items(ListBox1.SelectedIndex)
            Dim ZCD As Integer = InStrRev(PdfFile, IO.Path.DirectorySeparatorChar)
            PdfName = Mid(PdfFile, ZCD + 1)
            ZCD = InStrRev(PdfName, ".")
            PdfName = Strings.Left(PdfName, ZCD - 1)
            On Error Resume Next
            System.IO.Directory.CreateDirectory(LSaveDir.Text & "\" & PdfName & "\")

            OptVedio.Enabled = False
            OptMerge.Enabled = False
            OptPics.Enabled = False

            MamI = 0

            CmdAddPdfFiles.Enabled = False
            CmdSaveDir.Enabled = False
            CmdExtract.Enabled = False

            TmpAudio = Dir(SysTempPath & "\A*.mp3", vbNormal)  '先删除所有临时目录下残留的音频文件
            Do Until TmpAudio = ""
                On Error Resume Next
                Kill(SysTempPath & "\" & TmpAudio)
                Application.DoEvents()
                TmpAudio = Dir()
            Loop

            TmpAudio = Dir(SysTempPath & "\A*.mpa", vbNormal)  '先删除所有临时目录下残留的音频文件
            Do Until TmpAudio = ""
                On Error Resume Next
                Kill(SysTempPath & "\" & TmpAudio)
                Application.DoEvents()
                TmpAudio = Dir()
            Loop

            TmpAudio = Dir(SysTempPath & "\A*.wav", vbNormal)  '先删除所有临时目录下残留的音频文件
            Do Until TmpAudio = ""
                On Error Resume Next
                Kill(SysTempPath & "\" & TmpAudio)
                Application.DoEvents()
                TmpAudio = Dir()
            Loop

            TmpAudio = Dir(SysTempPath & "\AcrA*tmp.mp3", vbNormal)  '先删除所有临时目录下残留的音频文件
            If TmpAudio <> "" Then
                Do
                    On Error Resume Next

                    TmpAudio = SysTempPath & "\" & TmpAudio
                    Kill(TmpAudio)

                    TmpAudio = Dir()
                    Application.DoEvents()
                Loop Until TmpAudio = ""
            End If


            TmpAudio = Dir(SysTempPath & "\AcrA*tmp.wav", vbNormal)  '先删除所有临时目录下残留的音频文件
            If TmpAudio <> "" Then
                Do
                    On Error Resume Next

                    TmpAudio = SysTempPath & "\" & TmpAudio
                    Kill(TmpAudio)

                    TmpAudio = Dir()
                    Application.DoEvents()
                Loop Until TmpAudio = ""
            End If

            On Error Resume Next '删除目标目录
            System.IO.Directory.Delete(LSaveDir.Text & "\Pdf音频提取")
            On Error Resume Next '删除目标目录
            System.IO.Directory.Delete(LSaveDir.Text & "\" & PdfName)

            On Error Resume Next '删除目标目录
            If ChMerge.Checked = False Then
                System.IO.Directory.Delete(LSaveDir.Text & "\" & PdfName)
            End If

            If ChMerge.Checked Then
                Dim DirorFile As String = LSaveDir.Text & "\Pdf音频提取"
                If PathFileExists(DirorFile) = 0 Then
                    DirorFile = LSaveDir.Text & "\Pdf音频提取\"
                    MakeSureDirectoryPathExists(DirorFile)
                End If
            End If

            SSTab.SelectedTab = TabPage2
            SSTab.Enabled = False

            ManRun = True
            Application.DoEvents()
            MsgBox("手动提取Pdf中内嵌的音频准备就绪！" & vbCrLf & _
            "程序将自动打开有声Pdf文档，然后请按顺序逐一单击喇叭发声，发声完毕，列表中显示成功抓取当前发声音频之后，" & vbCrLf & _
            "方能再单击下一个喇叭发声，切记切记！如此依次操作直到所有喇叭单击发声完毕！" & vbCrLf & _
            "手动提取完毕之后，取消勾选【手动提取】即可进行下一本手动提取的等候中！" & vbCrLf & _
            "友情提示：目前仅支持用Adobe Acrobat Professional 打开pdf方能手动提取成功！" & vbCrLf & _
            "如果首次播放音频时，弹出是否信任播放本pdf中的媒体，务必选择播放并且添加本文档至信任列表中。", MsgBoxStyle.Information, "消息")

            
            hWnd = 0

            On Error Resume Next
            AdobeApp.Kill()
            On Error Resume Next
            AdobeApp.Close()
            On Error Resume Next
            AdobeApp.Dispose()

            AdobeApp = New Process

            CmbPdf.Enabled = False
            AdobeApp.StartInfo.FileName = "Acrobat.exe"
            AdobeApp.StartInfo.WorkingDirectory = AdobePath
            AdobeApp.StartInfo.Arguments = """" & PdfFile & """"
            AdobeApp.Start()

            Dim FileList As String = ""

            ExitMe = False

            Timer1.Enabled = False
            MamI = 0
            ListBox2.Items.Clear()
            Stb.Text = "文件数：" & MamI
            On Error Resume Next
            System.IO.Directory.CreateDirectory(LSaveDir.Text & "\" & PdfName & "\")

            WAV = False
            Do
                If WAV Then
                    TmpAudio = Dir(SysTempPath & "\Acr*tmp.wav", vbNormal)  '先检查文件名称类似XXX_temp_Acrobat_XXX_XXX.wav的
                    If TmpAudio = "" Then
                        TmpAudio = Dir(SysTempPath & "\A*tmp.wav", vbNormal)  '先检查文件名称类似XXX_temp_Acrobat_XXX_XXX.wav的
                    End If
                Else
                    TmpAudio = Dir(SysTempPath & "\Acr*tmp.mp3", vbNormal)  '先检查文件名称类似XXX_temp_Acrobat_XXX_XXX.mp3的
                    If TmpAudio = "" Then
                        TmpAudio = Dir(SysTempPath & "\A*tmp.mp3", vbNormal)  '先检查文件名称类似XXX_temp_Acrobat_XXX_XXX.mp3的
                    End If
                    If TmpAudio = "" Then
                        TmpAudio = Dir(SysTempPath & "\Acr*tmp.wav", vbNormal)  '先检查文件名称类似XXX_temp_Acrobat_XXX_XXX.wav的
                        If TmpAudio = "" Then
                            TmpAudio = Dir(SysTempPath & "\A*tmp.wav", vbNormal)  '先检查文件名称类似XXX_temp_Acrobat_XXX_XXX.wav的
                        End If
                        If TmpAudio <> "" Then
                            WAV = True
                        End If
                    End If
                End If

                If TmpAudio <> "" Then
                    Do
                        Dim TmpFile As String = SysTempPath & "\" & TmpAudio
                        If InStr(FileList, TmpAudio) = 0 Then
                            If WAV Then
                                If ChMerge.Checked Then
                                    Tmpmp3 = LSaveDir.Text & "\Pdf音频提取\" & Format(MamI, "000000") & ".wav"
                                Else
                                    Tmpmp3 = LSaveDir.Text & "\" & PdfName & "\" & Format(MamI, "000000") & ".wav"
                                End If

                            Else
                                If ChMerge.Checked Then
                                    Tmpmp3 = LSaveDir.Text & "\Pdf音频提取\" & Format(MamI, "000000") & ".mp3"
                                Else
                                    Tmpmp3 = LSaveDir.Text & "\" & PdfName & "\" & Format(MamI, "000000") & ".mp3"
                                End If
                            End If

                            Dim FL As Double
                            Do
                                FL = 0

                                On Error Resume Next
                                FileCopy(TmpFile, Tmpmp3)
                                On Error Resume Next
                                FL = FileLen(Tmpmp3)

                                Application.DoEvents()
                            Loop Until FL <> 0 Or Not IO.File.Exists(TmpFile) Or Not Me.ChManmal.Checked

                            ListBox2.Items.Add(Tmpmp3)
                            MamI = ListBox2.Items.Count
                            Stb.Text = "文件数：" & MamI
                            FileList = FileList & TmpAudio & vbCrLf
                        End If
                        Application.DoEvents()
                        TmpAudio = Dir()
                    Loop Until TmpAudio = ""
                End If
                Application.DoEvents()
            Loop Until Me.ChManmal.Checked = False Or AdobeApp.HasExited

        Else  '关闭手动提取
            Dim CodeRs As String = ""
            Dim LogoRs As String
            Dim Bookname As String = ""
            Dim Cmd As String = ""

            If ManRun Then
                '====关闭===
                On Error Resume Next
                AdobeApp.Kill()
                On Error Resume Next
                AdobeApp.Close()
                On Error Resume Next
                AdobeApp.Dispose()
                '====关闭===

                If ChMerge.Checked Then
                    ParentDir = LSaveDir.Text & "\Pdf音频提取"
                    Bookname = PdfName
                    If WAV Then
                        CodeRs = ".wav"
                    Else
                        CodeRs = ".mp3"
                    End If
                    If ChMute.Checked Then
                        LogoRs = "-ss 0 -t """ & CmbMute.Text.Replace("""", "") & """ -i """ & Login.AppPath & "\Mute.mp3"" -y -q:a 0 """ & TmpPath & "\Mute" & CodeRs & """"

                        ShellExecute(0, "Open", "CutMedia.exe", LogoRs, TmpPath, 0)
                        MuteAudio = TmpPath & "\Mute" & CodeRs
                        Do While CheckApplicationIsRunMe("CutMedia.exe", False) = True
                            Application.DoEvents()
                        Loop
                        For i = 0 To ListBox2.Items.Count - 1
                            Cmd = Cmd & "file '" & ListBox2.Items(i) & "'" & vbCrLf & _
                            "file '" & MuteAudio & "'" & vbCrLf
                        Next

                    Else

                        For i = 0 To ListBox2.Items.Count - 1
                            Cmd = Cmd & "file '" & ListBox2.Items(i) & "'" & vbCrLf
                        Next

                    End If

                    System.IO.File.WriteAllText(LSaveDir.Text & "\List.txt", Cmd)
                    On Error Resume Next
                    Kill(LSaveDir.Text & "\" & Bookname & CodeRs)
                    LogoRs = Safe0 & "  -f concat -i """ & LSaveDir.Text & "\List.txt"" -y -q:a 0 -acodec copy """ & LSaveDir.Text & "\" & Bookname & CodeRs & """"

                    ShellExecute(0, "open", "CutMedia.exe", LogoRs, TmpPath, 0)
                    Prg.Text = "状态：音频合并中..."
                    Do While CheckApplicationIsRunMe("CutMedia.exe", False) = True
                        On Error Resume Next
                        TmpAudio = Math.Round(FileLen(LSaveDir.Text & "\" & Bookname & CodeRs) / 1024 / 1024, 3)
                        If CDbl(TmpAudio) > 0 And CDbl(TmpAudio) < 1 Then
                            TmpAudio = "0" & TmpAudio & "mb"
                        Else
                            TmpAudio = TmpAudio & "mb"
                        End If
                        Prg.Text = "状态：音频合并中..." & TmpAudio
                        Application.DoEvents()
                    Loop

                    Prg.Text = "状态：合并完毕！文件大小：" & TmpAudio
                    If ChDel.Checked Then
                        On Error Resume Next
                        System.IO.Directory.Delete(ParentDir, True)
                        On Error Resume Next
                        System.IO.Directory.Delete(ParentDir, True)
                        On Error Resume Next
                        System.IO.Directory.Delete(ParentDir & "\", True)
                    End If
                End If
            End If

            If Rs <> "" And (ChManmal.Checked Or ManRun) Then
                MsgBox("Pdf内嵌音频手动提取完毕！", MsgBoxStyle.Information, "消息")
                If ChMerge.Checked Then
                    Call Shell("explorer.exe /select, """ & LSaveDir.Text & "\" & Bookname & CodeRs & """", vbNormalFocus)
                Else
                    Call Shell("explorer.exe """ & LSaveDir.Text & "\" & PdfName & """", vbNormalFocus)
                End If
                '下一个
                On Error Resume Next
                ListBox1.SelectedIndex = ListBox1.SelectedIndex + 1

            End If
            CmbPdf.Enabled = True
            OptVedio.Enabled = True
            OptMerge.Enabled = True
            OptPics.Enabled = True

            ManRun = False
            Timer1.Enabled = False

            SSTab.Enabled = True
            CmdAddPdfFiles.Enabled = True
            CmdSaveDir.Enabled = True
            CmdExtract.Enabled = True
        End If

        Me.ChErr.Enabled = Me.ChManmal.Checked
    End Sub


    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim TmpAudio As String
        Dim TmpFile As String
        Dim FileList As String = ""
        Dim s As String
        Dim Tmpmp3 As String

        ExitMe = False
        Timer1.Enabled = False
        MamI = 0

        ListBox2.Items.Clear()
        Stb.Text = "文件数：" & MamI
        On Error Resume Next
        System.IO.Directory.CreateDirectory(LSaveDir.Text & "\" & PdfName & "\")


        Do
            TmpAudio = Dir(SysTempPath & "\Acr*tmp.mp3", vbNormal)  '检查文件名称类似XXX_temp_Acrobat_XXX_XXX.mp3的
            If TmpAudio <> "" And InStr(FileList, TmpAudio) = 0 Then
                FileList = FileList & TmpAudio & vbCrLf
                If ChErr.Checked Then
                    On Error Resume Next
                    ShowWindow(hWnd, CmdShow.PARENT_控件_不可见)
                End If
                Timer1.Enabled = False
                TmpFile = SysTempPath & "\" & TmpAudio 'XXX(索引_时间戳).mp3"
                Dim TT1 As Double = 0
                Do
                    Application.DoEvents()
                    TT1 = FileLen(TmpFile)
                    System.Threading.Thread.Sleep(100) '延时0.1秒
                Loop Until TT1 = FileLen(TmpFile)
                s = TmpFile
                If ChMerge.Checked Then
                    Tmpmp3 = LSaveDir.Text & "\Pdf音频提取\" & Format(MamI, "000000") & ".mp3"
                Else
                    Tmpmp3 = LSaveDir.Text & "\" & PdfName & "\" & Format(MamI, "000000") & ".mp3"
                End If
                On Error Resume Next
                FileCopy(s, Tmpmp3)
                ListBox2.Items.Add(Tmpmp3)
                MamI = ListBox2.Items.Count
                Stb.Text = "文件数：" & MamI

                On Error Resume Next
                Kill(s)
                If ChErr.Checked Then
                    ShowWindow(hWnd, CmdShow.PARENT_控件_可见)
                End If
            ElseIf TmpAudio <> "" And InStr(FileList, TmpAudio) > 0 Then
                If ChErr.Checked Then
                    ShowWindow(hWnd, CmdShow.PARENT_控件_不可见)
                End If
                On Error Resume Next
                Kill(SysTempPath & "\" & TmpAudio)
            End If
            Application.DoEvents()
        Loop Until Me.ChManmal.Checked = False Or ExitMe
        ExitMe = False
        ExitMe = False
    End Sub

    Private Sub ChOrder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChOrder.CheckedChanged
        If Dir(Login.AppPath & "\Aspose.pdf.dll", vbNormal) = "" And ChOrder.Checked Then
            MsgBox("缺失资源文件，功能禁用！ 请重新下载安装包解压覆盖即可！", MsgBoxStyle.Critical, "消息)")
            Call Shell("explorer.exe http://www.soft-vendor.example/downs/DCPdfMediasExtractor.rar", vbNormalFocus)
            Call Shell("explorer.exe http://www.soft-vendor.example", vbNormalNoFocus)
            Me.ChOrder.Checked = False
        ElseIf Me.ChOrder.Tag <> 1 AndAlso (ChOrder.Checked And Me.ChOrder.Tag = "") Then
            MsgBox("如果提取出来的音频顺序跟原书上的前后顺序不一致，启用本功能可以改善错乱的程度！" & vbCrLf & _
                "本消息不再提示！", MsgBoxStyle.Information, "消息)")
            Me.ChOrder.Tag = 1
        End If
        If ChOrder.Checked = True Then
            Me.CmbName.SelectedIndex = 2
        End If
    End Sub


    Private Sub LUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LUpdate.Click
        On Error Resume Next
        Kill(Login.AppPath & "\DCPdfAudioExtractorUpdate.rar")
        DownOk = False
        Me.Enabled = False
        Url = "http://www.soft-vendor.example/downs/DCPdfAudioExtractorUpdate.rar"
        LocFile = Login.AppPath & "\DCPdfAudioExtractorUpdate.rar"
        Dim DtAllThread As New System.Threading.Thread(AddressOf Me.DownLoadFiles)
        DtAllThread.Start()
        Dim a
        Dim b As Double = 0
        Do
            On Error Resume Next
            b = FileLen(Login.AppPath & "\DCPdfAudioExtractorUpdate.rar")
            a = Strings.Left(100 * b / ServFilesize, 6)
            Me.Text = Me.Tag & "   升级文件包下载中..." & a & "%"
            System.Threading.Thread.Sleep(1000)
            Application.DoEvents()
        Loop Until Not DtAllThread.IsAlive

        If DownOk Then
            Call Shell("explorer.exe /select,""" & Login.AppPath & "\DCPdfAudioExtractorUpdate.rar""", vbNormalFocus)
            Dim es As MsgBoxResult = MsgBox("升级文件包下载完毕！ 请右键选中的文件，选择解压到当前文件夹下覆盖所有即可！" & vbCrLf & "立即更新？", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "消息")
            If es = vbYes Then
                End
            End If
        Else
            MsgBox("升级文件包下载失败，请稍候重试！", MsgBoxStyle.Critical, "消息")
        End If
        Me.Enabled = True
    End Sub

    Private Sub ToolStripStatusLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripStatusLabel1.Click

    End Sub

    Private Sub LHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LHome.Click

    End Sub
    Private Sub LHome_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LHome.DoubleClick
        Call Shell("explorer.exe http://www.soft-vendor.example", vbNormalFocus)
    End Sub

    Private Sub ChErr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChErr.CheckedChanged
        If ChErr.Checked = False And ManRun Then
            ShowWindow(hWnd, CmdShow.PARENT_控件_可见)
        ElseIf ChErr.Checked And ManRun Then
            ShowWindow(hWnd, CmdShow.PARENT_控件_不可见)
            Me.ChErr.Enabled = False
        End If
    End Sub

    
    Private Sub CmbName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbName.SelectedIndexChanged
        If OptAudio.Checked = False And CmbName.SelectedIndex = 2 Then
            CmbName.SelectedIndex = 0
            Beep()
            Exit Sub
        End If
    End Sub

End Class
