Imports System.IO
Imports System.Threading
Imports Aspose.Pdf

Partial Public Class Form1
    Inherits Form

    Private Sub CmdExtract_Click(sender As Object, e As EventArgs) Handles CmdExtract.Click
        Dim HasAud As Boolean, TyPos%, ErrNum%, pgCnt%, IP%
        Dim tmp$ = "", LstFiles$ = "", filename$, fplay$, mName$, mNme$, mxt$, mTyp$
        Dim pdoc As Document = Nothing, FiliCup As Boolean, HasOneVer As Boolean = OneVer <> 0, Plen%
        Dim PicCount As Integer = 0, i As Integer = 0, NetVer As Double
        Dim mOK As Boolean, myNum%, mpic$, tExt$
        Dim license = New Aspose.Pdf.License()
        On Error Resume Next
        license.SetLicense(AppPath & "\Aspose.License.lic")
        If Net40 = False Then
            MsgBox("本机未安装Microsoft Framework Net 4.0及以上版本资源，请先下载安装之后再行使用。", MsgBoxStyle.Critical, "消息")
            Shell("explorer.exe https://www.microsoft.com/en-us/download/details.aspx?id=17851", vbNormalFocus)
            DLNet = True
            Dim DNthread As Thread = New Thread(AddressOf DownLoadFilesDll)
            DNthread.Start()
            Dim DLPercent
            Do
                On Error Resume Next
                NetVer = FileLen(AppPath & "\MsNet4.0.exe") / 1024 / 1024
                DLPercent = Strings.Left(100 * NetVer / 868, 6)
                Me.Text = Tag & "   Net4.0资源文件下载中..." & DLPercent & "%"
                Thread.Sleep(1000) : Application.DoEvents()
            Loop While DNthread.IsAlive
            Me.Enabled = True : DLNet = False
            If DownOk Then
                MsgBox("Net4.0资源文件下载成功！请立即安装！", MsgBoxStyle.Information, "消息")
                Dim proc As Process = Process.Start(AppPath & "\MsNet4.0.exe")
                proc.WaitForExit()
            Else
                MsgBox("Net4.0资源文件下载失败，请稍候重试！", MsgBoxStyle.Critical, "消息")
            End If
            Exit Sub
        End If
        SaveSetting(AppTitle, "Default", "SavePath", LSaveDir.Text)
        If OptAudio.Checked Then
            DrawMode = 0
        ElseIf OptVedio.Checked Then
            DrawMode = 1
        Else
            DrawMode = -1
        End If
        InSitu = ChInsitu.Checked
        Dim Msg$ = "", AspVer$ = GetFileVersion(AppPath & "\Aspose.pdf.dll", Msg)
        Dim BytVer$ = GetFileVersion(AppPath & "\Bytescout.PDFExtractor.dll", Msg)
        If AspVer <> ServVersion Or BytVer <> ByteVersion Then
            If AspVer <> ServVersion Then
                On Error Resume Next
                Kill(AppPath & "\Aspose.pdf.dll.bak")
                On Error Resume Next
                Rename(AppPath & "\Aspose.pdf.dll", AppPath & "\Aspose.pdf.dll.bak")
                MsgBox("资源文件缺失，请重新获取安装包！安装包获取失败请联系作者QQ12345678。" & vbCrLf & "确定之后将立即下载缺失的资源文件。", MsgBoxStyle.Critical, "消息")
                Me.Enabled = False
                On Error Resume Next
                Kill(AppPath & "\Aspose.pdf.dll")
                InstallPack = True
                Dim DoFiles As Thread = New Thread(AddressOf DownLoadFilesDll)
                DoFiles.Start()
                Dim DLPercent
                Do
                    On Error Resume Next
                    NetVer = FileLen(AppPath & "\Aspose.pdf.dll") / 1024
                    DLPercent = Strings.Left(100 * NetVer / DllSize, 6)
                    Me.Text = Tag & "   资源文件下载中..." & DLPercent & "%"
                    Thread.Sleep(1000) : Application.DoEvents()
                Loop While DoFiles.IsAlive
                Me.Enabled = True : InstallPack = False
                If DownOk Then
                    MsgBox("资源文件下载成功！", MsgBoxStyle.Information, "消息")
                Else
                    MsgBox("资源文件下载失败，请稍候重试！", MsgBoxStyle.Critical, "消息")
                End If
            End If
            If BytVer <> ByteVersion Then
                On Error Resume Next
                Kill(AppPath & "\Bytescout.PDFExtractor.dll.bak")
                On Error Resume Next
                Rename(AppPath & "\Bytescout.PDFExtractor.dll", AppPath & "\Bytescout.PDFExtractor.dll.bak")
                MsgBox("资源文件缺失，请重新获取安装包！安装包获取失败请联系作者QQ12345678。" & vbCrLf & "确定之后将立即下载缺失的资源文件。", MsgBoxStyle.Critical, "消息")
                Me.Enabled = False
                On Error Resume Next
                Kill(AppPath & "\Bytescout.PDFExtractor.dll")
                ServDllUrl = ServByteDllUrl : LocDllFile = LocByteDllFile
                InstallPack = True
                Dim DoFiles As Thread = New Thread(AddressOf DownLoadFilesDll)
                DoFiles.Start()
                Dim DLPercent
                Do
                    On Error Resume Next
                    NetVer = FileLen(AppPath & "\Bytescout.PDFExtractor.dll") / 1024
                    DLPercent = Strings.Left(100 * NetVer / ByteSize, 6)
                    Me.Text = Tag & "   资源文件下载中..." & DLPercent & "%"
                    Thread.Sleep(1000) : Application.DoEvents()
                Loop While DoFiles.IsAlive
                Me.Enabled = True : InstallPack = False
                If DownOk Then
                    MsgBox("资源文件下载成功！", MsgBoxStyle.Information, "消息")
                Else
                    MsgBox("资源文件下载失败，请稍候重试！", MsgBoxStyle.Critical, "消息")
                End If
            End If
        Else
            If LUpdate.Enabled Then
                If (Login.VLD) Or HasOneVer Then
                    ErrNum = MsgBox("您有更新版本，建议更新。", MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "消息")
                    If ErrNum = MsgBoxResult.Ok Then
                        LUpdate_Click(sender, e) : Exit Sub
                    Else
                        GoTo RegChk
                    End If
                Else
                    MsgBox("您有更新版本，需立即更新方能继续使用。", MsgBoxStyle.Information, "消息")
                    LUpdate_Click(sender, e) : Exit Sub
                End If
            End If
            If ListBox1.Items.Count = 0 Then
                MsgBox("请先加载Pdf文件列表！", MsgBoxStyle.Critical, "消息") : CmdAddPdfFiles.Focus() : Exit Sub
            End If
            If ChMerge.Checked Then
                Dim fL As Long = FileLen(AppPath & "\CutMedia.dll") / 1024 / 1024
                If Not OsIs64Bit Then
                    fL = FileLen(AppPath & "\CutMedia32.dll") / 1024 / 1024
                End If
                If (fL < 38 And OsIs64Bit) Or (Not OsIs64Bit And fL < 23) Then
                    MsgBox("资源文件缺失，请重新获取安装包！安装包获取失败请联系作者QQ12345678。" & vbCrLf &
                           "确定后将立即下载缺失的资源文件！", MsgBoxStyle.Critical, "消息")
                    Me.Enabled = False : Dim DoFilet As Thread = New Thread(AddressOf DownLoadFilesDll)
                    DownOk = False
                    On Error Resume Next
                    Kill(AppPath & "\CutMedia.dll")
                    DoFilet.Start()
                    Dim DLPercent
                    Do
                        On Error Resume Next
                        fL = FileLen(AppPath & "\CutMedia.dll")
                        DLPercent = Strings.Left(100 * fL / 1024 / 39874, 6)
                        Me.Text = Tag & "   资源文件下载中..." & DLPercent & "%"
                        Thread.Sleep(1000) : Application.DoEvents()
                    Loop While DoFilet.IsAlive
                    Me.Enabled = True
                    If DownOk Then
                        MsgBox("资源文件下载成功!", MsgBoxStyle.Information, "消息")
                    Else
                        MsgBox("资源文件下载失败，请稍候重试！", MsgBoxStyle.Critical, "消息") : Exit Sub
                    End If
                End If
            End If
        End If
RegChk: If CmdReg.Enabled Then
            ErrNum = MsgBox("未赞助版每个Pdf文件仅提取前面10个音频/视频/图片。" & vbCrLf & "立即赞助登录？",
                           MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question, "消息")
            If ErrNum = vbYes Then RegLogin.ShowDialog()
        End If
        ChInsitu.Enabled = False
        On Error Resume Next
        If ChInsitu.Checked = False Then
            Directory.CreateDirectory(LSaveDir.Text)
        End If
        Dim mUpd = LUpdate.Enabled : ChToMp3.Enabled = False
        SSTab.Enabled = False : OptAudio.Enabled = False : OptVedio.Enabled = False : OptPics.Enabled = False
        OptMerge.Enabled = False : ChMerge.Enabled = False : CmdAddPdfFiles.Enabled = False : CmdSaveDir.Enabled = False
        CmdExtract.Enabled = False : CmdMerge.Enabled = False : CmdPlay.Enabled = False : CmdReg.Enabled = False
        ChDel.Enabled = False : ChMute.Enabled = False : CmbMute.Enabled = False : ChManmal.Enabled = False
        CmdDel.Enabled = False : CmbPdf.Enabled = False : LUpdate.Enabled = False : CmbName.Enabled = False
        If OptPics.Checked Then
            For ii = 0 To ListBox1.Items.Count - 1
                If Dir(ListBox1.Items(ii), vbNormal) = "" Or ListBox1.Items(ii) = "" Then GoTo NxtPic
                filename = ListBox1.Items(ii)
                fplay = System.IO.Path.GetDirectoryName(filename) : mName = Path.GetFileNameWithoutExtension(filename)
                If ChInsitu.Checked Then
                    fplay = fplay & "\" & mName & "\" : On Error Resume Next : MakeSureDirectoryPathExists(fplay)
                    fplay = Path.GetDirectoryName(filename) & "\" & mName
                Else
                    fplay = LSaveDir.Text & "\" & mName & "\" : On Error Resume Next : MakeSureDirectoryPathExists(fplay)
                    fplay = LSaveDir.Text & "\" & mName
                End If
                Dim cnt As Integer = 1, fname$ = "", mExt$ = ""
                Dim Timer As Long = 0
                Dim MyExtract As New Aspose.Pdf.Facades.PdfExtractor()
                On Error Resume Next
                MyExtract.BindPdf(filename) : If Err.Number Then GoTo ImgEnd
                MyExtract.Resolution = 300 : MyExtract.ExtractImage()
                If MyExtract.HasNextImage() Then
                    Dim pW% = MyExtract.Document.Pages(1).Rect.Width, pH% = MyExtract.Document.Pages(1).Rect.Height
                    Dim xr As Double = pW / pH
NxtImg:             If CmbType.SelectedIndex = 0 Then
                        fname = fplay & "\" & Format(cnt, "000000") & ".png" : mExt = ".png"
                        On Error Resume Next : MyExtract.GetNextImage(fname, System.Drawing.Imaging.ImageFormat.Png)
                    ElseIf CmbType.SelectedIndex = 1 Then
                        fname = fplay & "\" & Format(cnt, "000000") & ".jpg" : mExt = ".jpg"
                        On Error Resume Next : MyExtract.GetNextImage(fname, System.Drawing.Imaging.ImageFormat.Jpeg)
                    ElseIf CmbType.SelectedIndex = 2 Then
                        mExt = ".bmp" : fname = fplay & "\" & Format(cnt, "000000") & ".bmp"
                        On Error Resume Next : MyExtract.GetNextImage(fname, System.Drawing.Imaging.ImageFormat.Bmp)
                    ElseIf CmbType.SelectedIndex = 3 Then
                        mExt = ".gif" : fname = fplay & "\" & Format(cnt, "000000") & ".gif"
                        On Error Resume Next : MyExtract.GetNextImage(fname, System.Drawing.Imaging.ImageFormat.Gif)
                    ElseIf CmbType.SelectedIndex = 4 Then
                        mExt = ".tif" : fname = fplay & "\" & Format(cnt, "000000") & ".tif"
                        On Error Resume Next : MyExtract.GetNextImage(fname, System.Drawing.Imaging.ImageFormat.Tiff)
                    End If
                    If Err.Number = 61 Then
                        Dim HD = MsgBox("输出磁盘" & Strings.Left(fplay, 1) & "空间不足，请释放空间后重试保存！", MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "消息")
                        If HD = MsgBoxResult.Cancel Then MyExtract.Close() : MyExtract.Dispose() : Exit For
                    End If : If Err.Number = 61 Then GoTo NxtImg
                    On Error Resume Next : Kill(mpic)
                    If ChFilter.Checked Or ChFilterQR.Checked Then
                        Dim myP As Bitmap = New Bitmap(Path.GetFullPath(fname)) : Dim mWidth As Long = myP.Width, mHeight As Long = myP.Height
                        If mWidth <= 40 And mHeight <= 40 Then
                            myP.Dispose() : myP = Nothing
                            On Error Resume Next : Kill(fname) : Timer += 1
                        Else
                            xr = mWidth / mHeight
                            If xr < 0.22 Or xr > 50 Then
                                myP.Dispose() : myP = Nothing
                                On Error Resume Next : Kill(fname) : Timer += 1
                            ElseIf ChFilterQR.Checked Then
                                Dim RecgStr$
                                myP.Dispose() : myP = Nothing
                                FileCopy(fname, fplay & "\Tmp" & cnt & mExt)
                                RecgStr = GenAndRecogQRCode(fplay & "\Tmp" & cnt & mExt, mpic, False, "") : mpic = fplay & "\Tmp" & cnt & mExt
                                If RecgStr <> "" Then
                                    On Error Resume Next : Kill(fname) : Timer += 1
                                Else : cnt = cnt + 1
                                End If
                            Else
                                myP.Dispose() : cnt = cnt + 1
                            End If
                        End If
                    Else
                        cnt = cnt + 1
                    End If
                    If Login.VLD = False And cnt >= 10 Then GoTo ImgEnd
                    If ChFilter.Checked Then Prg.Text = "状态：已提取：" & cnt & "；" & ii + 1 & "/" & ListBox1.Items.Count & "；已过滤小图片/长条形图片：" & Timer & "个！" Else Prg.Text = "状态：已提取：" & cnt & "；" & ii + 1 & "/" & ListBox1.Items.Count
                    Application.DoEvents() : My.Application.DoEvents()
                    If MyExtract.HasNextImage() Then GoTo NxtImg
                End If
ImgEnd:         MyExtract.Close() : MyExtract.Dispose()
NxtPic:         Application.DoEvents()
            Next
        Else
            Dim Cnt%, PGS%
            Dim fnc% = CmbName.SelectedIndex, audmuti As Boolean = False
            For ii = 0 To ListBox1.Items.Count - 1
                audmuti = False : CmbName.SelectedIndex = fnc : FiliCup = False : LstFiles = "" : PicCount = 1 : HasAud = False
                If Dir(ListBox1.Items(ii), vbNormal) = "" Or ListBox1.Items(ii) = "" Then ii = ii + 1
                PGS = 0 : On Error Resume Next : ListBox1.ClearSelected() : ListBox1.SelectedIndex = ii
                If pdoc IsNot Nothing Then pdoc.Dispose()
                filename = ListBox1.Items(ii) : On Error Resume Next : pdoc = New Document(filename)
                If Err.Number Then Continue For
                pgCnt = pdoc.Pages.Count : PGS = 0
                mName = Path.GetFileNameWithoutExtension(ListBox1.Items(ii))
                If ChInsitu.Checked Then
                    On Error Resume Next
                    tmp = Path.GetDirectoryName(ListBox1.Items(ii)) & "\" & mName & "\" : MakeSureDirectoryPathExists(tmp)
                    fplay = Path.GetDirectoryName(ListBox1.Items(ii)) & "\" & mName & "\"
                Else
                    On Error Resume Next
                    tmp = LSaveDir.Text & "\" & mName & "\" : MakeSureDirectoryPathExists(tmp)
                    fplay = LSaveDir.Text & "\" & mName & "\"
                End If
                PGS = 0 : Dim Avd As Integer = 0
                If OptAudio.Checked Then
                    For i = 1 To pgCnt
                        For Each ann As Aspose.Pdf.Annotations.Annotation In pdoc.Pages(i).Annotations
                            If ann.AnnotationType = Annotations.AnnotationType.RichMedia Or ann.AnnotationType = Annotations.AnnotationType.Sound Then
                                Avd += 1
                            End If
                        Next
                    Next : If Avd = 0 Then
                        Plen = Len(pgCnt.ToString) : tExt = "00000".Substring(0, Plen) : mNme = ""
                        For i = 1 To pgCnt
                            For Each ann As Aspose.Pdf.Annotations.Annotation In pdoc.Pages(i).Annotations
                                If ann.AnnotationType = Annotations.AnnotationType.Screen Then Avd += 1
                            Next
                        Next : audmuti = Avd <> 0
                    End If
                Else
                    For i = 1 To pgCnt
                        For Each ann As Aspose.Pdf.Annotations.Annotation In pdoc.Pages(i).Annotations
                            If ann.AnnotationType = Annotations.AnnotationType.Movie Or ann.AnnotationType = Annotations.AnnotationType.RichMedia Then
                                Avd += 1
                            End If
                        Next
                    Next
                End If
                If audmuti Then
                    Dim oMp3 As Boolean = ChToMp3.Checked, tMp3 As String = ""
                    Dim iTm = 0
                    For i = 1 To pgCnt
                        If pgCnt > 500 Then Exit For
                        Dim Wid As Integer = pdoc.Pages(i).Rect.Width, Hig As Integer = pdoc.Pages(i).Rect.Height
                        For Each annot As Aspose.Pdf.Annotations.Annotation In pdoc.Pages(i).Annotations
                            If annot.AnnotationType = Annotations.AnnotationType.Screen Then
                                Dim sAud As Aspose.Pdf.Annotations.ScreenAnnotation = annot
                                Dim renditionAction As Aspose.Pdf.Annotations.RenditionAction = sAud.Action
                                Dim mediaRendition As Aspose.Pdf.Annotations.MediaRendition = renditionAction.Rendition
                                Dim mediaClip As Aspose.Pdf.Annotations.MediaClipData = mediaRendition.MediaClip
                                Dim mX As Integer = sAud.Rect.LLX : Dim mY As Integer = sAud.Rect.LLY
                                mX = mX / Wid * 100 : mY = (Hig - mY) / Hig * 100
                                If mNme = "" Then
                                    mNme = Path.GetExtension(mediaClip.Data.Name)
                                    If mNme.ToLower() = ".mp3" Then oMp3 = False
                                End If
                                iTm += 1
                                If CmbName.SelectedIndex = 2 Then
                                    Dim tmp1 = Format(mY, "00") & "," & Format(mX, "00")
                                    tMp3 = fplay & "\第" & i & "页_(" & tmp1 & ")_" & iTm & ".mp3"
                                ElseIf CmbName.SelectedIndex = 0 Then
                                    tMp3 = fplay & "\Page" & Format(i, tExt) & "_" & Format(iTm, "000") & mNme
                                Else
                                    tMp3 = fplay & "\" & Format(iTm, "000") & "_Page" & i & mNme
                                End If
                                Dim fs As New System.IO.FileStream(tMp3, System.IO.FileMode.CreateNew)
                                Dim fname = mediaClip.Data.Description
                                Dim yes As Boolean = False : Do
                                    mediaClip.Data.Contents.CopyTo(fs) : fs.Flush() : On Error Resume Next : fs.Close()
                                    yes = (Err.Number = 61)
                                    If yes Then
                                        Dim HD = MsgBox(tMp3.Substring(0, 1) & "盘空间不足，请释放空间后重试保存！", MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "消息")
                                        If HD = MsgBoxResult.Cancel Then GoTo VidAdd
                                    End If
                                Loop While yes : fs = Nothing
                                If OptVedio.Checked Then
                                    Dim k1 = InStrRev(tMp3, ".") : Dim MoveTo$ = Strings.Left(tMp3, k1) & "mp4"
                                    On Error Resume Next : Rename(tMp3, MoveTo)
                                ElseIf oMp3 And OptAudio.Checked Then
                                    Dim afNm$ = Path.GetFileNameWithoutExtension(tMp3), aPath$ = Path.GetDirectoryName(tMp3)
                                    tmp = "-i """ & ShortPath(aPath) & "\" & afNm & mNme & """ -y -q:a 0 """ & ShortPath(aPath) & "\" & afNm & ".mp3"""
                                    Dim RunF& = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                                    If RunF <> 42 Then
                                        Dim s As Integer = 0 : s = Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                        If s = 0 Then s = Shell(TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                    End If
                                    Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count & ";音频转mp3中..."
                                    Do While CheckApplicationIsRunMe("CutMedia.exe", False)
                                        Application.DoEvents()
                                    Loop
                                    If ChMerge.Checked Then LstFiles = LstFiles & "file '" & aPath & "\" & afNm & ".mp3'" & vbCrLf
                                    On Error Resume Next : Kill(tMp3)
                                Else
                                    If ChMerge.Checked Then LstFiles = LstFiles & "file '" & tMp3 & "'" & vbCrLf
                                End If
                                PGS += 1
                                If Login.RegNumMode = False Then
                                    If Login.VLD = False And PGS >= 10 Then GoTo VidAdd
                                End If
                                Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count
                            End If : Application.DoEvents()
                        Next : If CmbName.SelectedIndex = 0 Then iTm = 0
                    Next
VidAdd:             If Login.RegNumMode Then
                        myNum = myNum + 1
                        If myNum > Login.RegNum Then
                            Login.RegNumMode = False : Login.RegNum = Nothing
                        End If
                    End If
                Else
                    If Avd = 0 Then
                        If ChOrder.Checked Then
                            CmbName.SelectedIndex = 1
                        Else
                            CmbName.SelectedIndex = 0
                        End If
                        Dim totals As New Bytescout.PDFExtractor.MultimediaExtractor()
                        With totals : .CheckPermissions = False : .RegistrationName = "demo" : .RegistrationKey = "demo"
                            .LoadDocumentFromFile(filename)
                            If OptAudio.Checked Then
                                If .GetFirstAudio() Then
                                    Do : Avd += 1 : Loop While .GetNextAudio()
                                End If : If ChOrder.Checked Then
                                    Dim eEditor As New Aspose.Pdf.Facades.PdfFileEditor()
                                    For i = 1 To pgCnt
                                        Cnt = 0 : FiliCup = eEditor.Extract(ListBox1.Items(ii), i, i, AppPath & "\Temp.pdf")
                                        .LoadDocumentFromFile(AppPath & "\Temp.pdf")
                                        If .GetFirstAudio() Then
                                            Do
                                                Cnt = Cnt + 1
                                                mxt = .GetCurrentAudioExtension() : If mxt Is Nothing Then mxt = ".mpa"
                                                mNme = fplay & "\第" & i & "页_第" & Cnt & "个" & mxt
AudSav1:                                        On Error Resume Next : .SaveCurrentAudioToFile(mNme)
                                                If Err.Number = 61 Then
                                                    Dim HD = MsgBox("输出磁盘" & Strings.Left(fplay, 1) & "空间不足，请释放空间后重试保存！", MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "消息")
                                                    If HD <> 4 Then GoTo AudMute Else GoTo AudSav1
                                                End If : Dim afNm$, aPath$
                                                If ChToMp3.Checked Then
                                                    afNm = Path.GetFileNameWithoutExtension(mNme) : aPath = Path.GetDirectoryName(mNme)
                                                    tmp = "-i """ & ShortPath(aPath) & "\" & afNm & ".mpa"" -y -q:a 0 """ & ShortPath(aPath) & "\" & afNm & ".mp3"""
                                                    Dim RunF& = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                                                    If RunF <> 42 Then
                                                        Dim s As Integer = 0 : s = Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                                        If s = 0 Then s = Shell(TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                                    End If
                                                    Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count & ";音频转mp3中..."
                                                    Do While CheckApplicationIsRunMe("CutMedia.exe", False) : Application.DoEvents() : Loop
                                                    If ChMerge.Checked Then LstFiles = LstFiles & "file '" & aPath & "\" & afNm & ".mp3'" & vbCrLf
                                                    On Error Resume Next : Kill(mNme)
                                                Else
                                                    If ChMerge.Checked Then LstFiles = LstFiles & "file '" & mNme & "'" & vbCrLf
                                                End If
                                                PGS += 1 : If Login.VLD = False And PGS >= 10 Then GoTo AudMute
                                                Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count
                                                Application.DoEvents()
                                            Loop While .GetNextAudio
                                        End If
                                    Next
AudMute:                            .Dispose() : If Login.VLD = False And PGS >= 10 Then Exit For Else GoTo NxtPDfFil
                                End If
                                .LoadDocumentFromFile(filename)
                                If .GetFirstAudio() Then
                                    Cnt = 0
                                    Do
                                        Cnt = Cnt + 1
                                        mxt = .GetCurrentAudioExtension() : If mxt Is Nothing Then mxt = ".mpa"
                                        mNme = fplay & Format(Cnt, "000000") & mxt
AudSav:                                 On Error Resume Next : .SaveCurrentAudioToFile(mNme)
                                        If Err.Number = 61 Then
                                            Dim HD = MsgBox("输出磁盘" & Strings.Left(fplay, 1) & "空间不足，请释放空间后重试保存！", MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "消息")
                                            If HD <> 4 Then GoTo AlExit1 Else GoTo AudSav
                                        End If : Dim afNm$, aPath$
                                        If ChToMp3.Checked Then
                                            afNm = Path.GetFileNameWithoutExtension(mNme) : aPath = Path.GetDirectoryName(mNme)
                                            tmp = "-i """ & ShortPath(aPath) & "\" & afNm & ".mpa"" -y -q:a 0 """ & ShortPath(aPath) & "\" & afNm & ".mp3"""
                                            Dim RunF& = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                                            If RunF <> 42 Then
                                                Dim s As Integer = 0 : s = Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                                If s = 0 Then s = Shell(TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                            End If
                                            Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count & ";音频转mp3中..."
                                            Do While CheckApplicationIsRunMe("CutMedia.exe", False) : Application.DoEvents() : Loop
                                            If ChMerge.Checked Then LstFiles = LstFiles & "file '" & aPath & "\" & afNm & ".mp3'" & vbCrLf
                                            On Error Resume Next : Kill(mNme)
                                        Else
                                            If ChMerge.Checked Then LstFiles = LstFiles & "file '" & mNme & "'" & vbCrLf
                                        End If
                                        PGS += 1 : If Login.VLD = False And PGS >= 10 Then GoTo AlExit1
                                        Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count
                                        Application.DoEvents()
                                    Loop While .GetNextAudio()
                                End If
                                GoTo NxtPDfFil
                            End If
                            If .GetFirstVideo() Then
                                Do : Avd += 1 : Loop While .GetNextVideo()
                            End If
                            If Avd Then
                                If ChOrder.Checked Then
                                    Dim eEditor As New Aspose.Pdf.Facades.PdfFileEditor()
                                    For i = 1 To pgCnt
                                        Cnt = 0 : FiliCup = eEditor.Extract(ListBox1.Items(ii), i, i, AppPath & "\Temp.pdf")
                                        .LoadDocumentFromFile(AppPath & "\Temp.pdf")
                                        If .GetFirstVideo() Then
                                            Do
                                                Cnt = Cnt + 1
                                                mxt = .GetCurrentVideoExtension() : If mxt Is Nothing Then mxt = ".mp4"
                                                mNme = fplay & "\第" & i & "页_第" & Cnt & "个" & mxt
VidSav1:                                        On Error Resume Next : .SaveCurrentVideoToFile(mNme)
                                                If Err.Number = 61 Then
                                                    Dim HD = MsgBox("输出磁盘" & Strings.Left(fplay, 1) & "空间不足，请释放空间后重试保存！", MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "消息")
                                                    If HD <> 4 Then GoTo VidMute Else GoTo VidSav1
                                                End If
                                                If ChMerge.Checked Then LstFiles = LstFiles & "file '" & mNme & "'" & vbCrLf
                                                PGS += 1 : If Login.VLD = False And PGS >= 10 Then GoTo VidMute
                                                Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count
                                                Application.DoEvents()
                                            Loop While .GetNextVideo
                                        End If
                                    Next
                                Else
                                    .Dispose() : totals = Nothing
                                    totals = New Bytescout.PDFExtractor.MultimediaExtractor
                                    totals.LoadDocumentFromFile(filename)
                                    If totals.GetFirstVideo() Then
                                        Cnt = 0
                                        Do
                                            Cnt = Cnt + 1
                                            mxt = totals.GetCurrentVideoExtension() : If mxt Is Nothing Then mxt = ".mp4"
                                            mNme = fplay & Format(Cnt, "000000") & mxt
VidSav:                                     On Error Resume Next : totals.SaveCurrentVideoToFile(mNme)
                                            If Err.Number = 61 Then
                                                Dim HD = MsgBox("输出磁盘" & Strings.Left(fplay, 1) & "空间不足，请释放空间后重试保存！", MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "消息")
                                                If HD <> 4 Then GoTo VidMute Else GoTo VidSav
                                            End If
                                            If ChMerge.Checked Then LstFiles = LstFiles & "file '" & mNme & "'" & vbCrLf
                                            PGS += 1 : If Login.VLD = False And PGS >= 10 Then GoTo VidMute
                                            Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count
                                            Application.DoEvents()
                                        Loop While totals.GetNextVideo
                                    Else
                                        GoTo MyNume
                                    End If
                                End If
                            Else : GoTo MyNume
                            End If
VidMute:                .Dispose()
                        End With
MyNume:                 If Login.VLD = False And PGS >= 10 Then Exit For Else GoTo NxtPDfFil
                    End If
                    For i = 1 To pgCnt : Cnt = 0
                        Dim Wid As Integer = pdoc.Pages(i).Rect.Width, Hig As Integer = pdoc.Pages(i).Rect.Height
                        If OptAudio.Checked Or OptVedio.Checked Then
                            For Each annot As Aspose.Pdf.Annotations.Annotation In pdoc.Pages(i).Annotations
                                If annot.AnnotationType = Annotations.AnnotationType.RichMedia Or annot.AnnotationType = Annotations.AnnotationType.Sound Then
                                    Cnt = Cnt + 1 : Dim audia As Aspose.Pdf.Annotations.RichMediaAnnotation = Nothing
                                    audia = annot : mNme = Path.GetExtension(audia.Name)
                                    If OptAudio.Checked Then
                                        mNme = ".mpa"
                                    Else : mNme = ".mp4"
                                    End If
                                    Dim xR As Aspose.Pdf.Rectangle = audia.Rect : Dim af As Double = audia.Height : Dim aw As Double = audia.Width
                                    Dim mX As Integer = audia.Rect.LLX : Dim mY As Integer = audia.Rect.LLY
                                    mX = mX / Wid * 100 : mY = (Hig - mY) / Hig * 100
                                    If CmbName.SelectedIndex = 0 Then
                                        mTyp = fplay & "\第" & i & "页_第" & Cnt & "个" & mNme
                                    ElseIf CmbName.SelectedIndex = 1 Then
                                        mTyp = fplay & Format(PicCount, "000000") & mNme : PicCount = PicCount + 1
                                    Else
                                        Dim tmp1 = Format(mY, "00") & Format(mX, "00")
                                        mTyp = fplay & "\第" & i & "页_" & tmp1 & "_" & Cnt & ".mpa"
                                    End If
                                    Dim fs As System.IO.FileStream = Nothing
                                    fs = New System.IO.FileStream(mTyp, System.IO.FileMode.CreateNew)
                                    Do
                                        audia.Content.CopyTo(fs)
                                        On Error Resume Next : fs.Flush()
                                        If Err.Number = 61 Then
                                            Dim HD = MsgBox(fplay.Substring(0, 1) & "盘空间不足，请释放磁盘空间后重试保存！",
                                               MsgBoxStyle.OkCancel + MsgBoxStyle.YesNo + MsgBoxStyle.Critical +
                                               MsgBoxStyle.Question, "消息")
                                            If HD = vbCancel Then Err.Clear() : i = pgCnt + 1 : fs.Flush() : fs.Close() : fs.Dispose() : fs = Nothing : GoTo AlExit
                                        End If
                                    Loop While Err.Number = 61
                                    fs.Close() : fs.Dispose() : fs = Nothing : PGS += 1
                                    If OptAudio.Checked Then
                                        If ChToMp3.Checked Then
                                            Dim afNm$ = Path.GetFileNameWithoutExtension(mTyp), aPath$ = Path.GetDirectoryName(mTyp)
                                            tmp = "-i """ & ShortPath(aPath) & "\" & afNm & ".mpa"" -y -q:a 0 """ & ShortPath(aPath) & "\" & afNm & ".mp3"""
                                            Dim RunF& = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                                            If RunF <> 42 Then
                                                Dim s As Integer = 0 : s = Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                                If s = 0 Then s = Shell(TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                            End If
                                            Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count & ";音频转mp3中..."
                                            Do While CheckApplicationIsRunMe("CutMedia.exe", False) : Application.DoEvents() : Loop
                                            If ChMerge.Checked Then LstFiles = LstFiles & "file '" & aPath & "\" & afNm & ".mp3'" & vbCrLf
                                            On Error Resume Next : Kill(mTyp)
                                        Else
                                            If ChMerge.Checked Then LstFiles = LstFiles & "file '" & mTyp & "'" & vbCrLf
                                        End If
                                    ElseIf ChMerge.Checked Then
                                        LstFiles = LstFiles & "file '" & mTyp & "'" & vbCrLf
                                    End If
                                End If
                                If Login.VLD = False And PGS >= 10 Then GoTo AlExit
                            Next
AlExit:                     FiliCup = PGS
                            If Login.VLD = False And PGS >= 10 Then Exit For
                        End If
                        If FiliCup = False And i = 1 And HasAud = False Then
                            HasAud = True
                            filename = ListBox1.Items(ii)
                            pdoc.Dispose() : pdoc = Nothing
                            Dim ndoc As New Aspose.Pdf.Document(filename)
                            ndoc.Decrypt() : ndoc.Save(filename) : ndoc.Dispose() : pdoc = New Aspose.Pdf.Document(filename) : i = i - 1
                        End If
                        Prg.Text = "状态：已提取：" & PGS & "/" & Avd & "；第" & i & "/" & pgCnt & "页；" & ii + 1 & "/" & ListBox1.Items.Count
                        Application.DoEvents()
                    Next
                End If
NxtPDfFil:      If ChMerge.Checked Then
                    Dim tPF$ = "", sSize$ = "", RunF% = 0, sInf$ = "", tNme$
                    If InSitu Then
                        tPF = ShortPath(Path.GetDirectoryName(filename)) & "\" & mName
                    Else
                        tPF = ShortPath(LSaveDir.Text) & "\" & mName
                    End If
                    If OptAudio.Checked Then
                        If ChToMp3.Checked Then tNme = ".mp3" Else tNme = ".mpa"
                        If ChMute.Checked Then
                            If mOK = False Then
                                If ChToMp3.Checked Then
                                    tmp = "-ss 0 -t " & CmbMute.Text & " -i """ & ShortPath(AppPath) & "\Mute.mp3"" -y -q:a 0 """ & TmpPath & "\Mute.mp3"""
                                    MuteAudio = TmpPath & "\Mute.mp3" : Dim mm$ = Mid(tmp, TyPos)
                                    If mm <> ".mp3""" Then tmp = Strings.Left(tmp, TyPos - 1) & ".mp3"""
                                Else
                                    tmp = "-ss 0 -t " & CmbMute.Text & " -i """ & ShortPath(AppPath) & "\Mute.mp3"" -y -q:a 0 """ & TmpPath & "\Mute" & tNme & """"
                                    MuteAudio = TmpPath & "\Mute" & tNme
                                    TyPos = InStrRev(tmp, ".") : Dim mm$ = Mid(tmp, TyPos)
                                    If mm <> tNme & """" Then tmp = Strings.Left(tmp, TyPos - 1) & tNme & """"
                                End If
                                RunF = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                                If RunF <> 42 Then Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                                Do While CheckApplicationIsRunMe("CutMedia.exe", False) : Application.DoEvents() : Loop
                                mOK = True
                            End If : Dim ListS() As String = LstFiles.Split(vbCr) : LstFiles = ""
                            For Each mstr In ListS
                                LstFiles = LstFiles & mstr & vbCrLf : LstFiles = LstFiles & "file '" & MuteAudio & "'" & vbCrLf
                            Next
                        End If : File.WriteAllText(AppPath & "\List.txt", LstFiles)
                        If ChToMp3.Checked Then
                            tmp = Safe0 & " -f concat -i """ & ShortPath(AppPath) & "\List.txt"" -y -q:a 0 -acodec copy """ & tPF & ".mp3"""
                            sSize = tPF & ".mp3"
                        Else
                            tmp = Safe0 & " -f concat -i """ & ShortPath(AppPath) & "\List.txt"" -y -q:a 0 -acodec copy """ & tPF & ".mpa"""
                            sSize = tPF & ".mpa"
                        End If
                        RunF = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                        If RunF <> 42 Then Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                        Do While CheckApplicationIsRunMe("CutMedia.exe", False)
                            sInf = Math.Round(FileLen(sSize) / 1024 / 1024, 3) & "Mb"
                            Prg.Text = "状态：已处理" & ii + 1 & "/" & ListBox1.Items.Count & "；音频合并中，请稍候..." & sInf
                            Application.DoEvents()
                        Loop
                        sInf = Math.Round(FileLen(sSize) / 1024 / 1024, 3) & "Mb"
                        Prg.Text = "状态：状态：已处理" & ii + 1 & "/" & ListBox1.Items.Count & "；音频合并OK," & sInf
                    ElseIf OptVedio.Checked Then
                        File.WriteAllText(AppPath & "\List.txt", LstFiles)
                        sSize = tPF & ".mp4"
                        tmp = Safe0 & "  -f concat -i """ & ShortPath(AppPath) & "\List.txt"" -y -q:a 0 -q:v 0 -c copy """ & tPF & ".mp4"""
                        RunF = ShellExecute(0, "Open", "CutMedia.exe", tmp, TmpPath, 0)
                        If RunF <> 42 Then Shell("cmd /c " & TmpPath & "\CutMedia.exe " & tmp, vbHide)
                        Do While CheckApplicationIsRunMe("CutMedia.exe", False)
                            sInf = Math.Round(FileLen(sSize) / 1024 / 1024, 3) & "Mb"
                            Prg.Text = "状态：已处理" & ii + 1 & "/" & ListBox1.Items.Count & "；视频合并中，请稍候..." & sInf
                            Application.DoEvents()
                        Loop
                        sInf = Math.Round(FileLen(sSize) / 1024 / 1024, 3) & "Mb"
                        Prg.Text = "状态：已处理" & ii + 1 & "/" & ListBox1.Items.Count & "；视频合并OK，请稍候..." & sInf
                    End If
                    If ChDel.Checked Then On Error Resume Next : Directory.Delete(fplay, True)
                End If
            Next
        End If
AlExit1:
        If InSitu Then
            If ListBox1.Items.Count = 1 Then
                IP = MsgBox("处理完毕！" & vbCrLf & "要打开处理输出吗？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "消息")
                If IP = vbYes Then
                    mName = Path.GetFileNameWithoutExtension(ListBox1.Items(0))
                    fplay = System.IO.Path.GetDirectoryName(ListBox1.Items(0)) & "\" & mName
                    If ChMerge.Checked And OptAudio.Checked Then
                        If Dir(fplay & "\" & mName & ".mpa") <> "" Then
                            Shell("explorer.exe /select, " & fplay & "\" & mName & ".mpa", vbNormalFocus)
                        ElseIf Dir(fplay & "\" & mName & ".mp3") <> "" Then
                            Shell("explorer.exe /select, " & fplay & "\" & mName & ".mp3", vbNormalFocus)
                        Else : Shell("explorer.exe " & fplay, vbNormalFocus)
                        End If
                    Else : Shell("explorer.exe " & fplay, vbNormalFocus)
                    End If
                End If
            Else
                MsgBox("处理完毕！", MsgBoxStyle.Information, "消息")
            End If
        Else
            IP = MsgBox("处理完毕！" & vbCrLf & "要打开输出文件夹吗？", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "消息")
            If IP = vbYes Then
                If ListBox1.Items.Count = 1 And ChMerge.Checked = False Then
                    mName = Path.GetFileNameWithoutExtension(ListBox1.Items(0))
                    fplay = LSaveDir.Text & "\" & mName
                    If ChMerge.Checked And OptAudio.Checked Then
                        fplay = fplay & "\" & mName
                        If Dir(fplay & "\" & mName & ".mpa") <> "" Then
                            Shell("explorer.exe /select, " & fplay & "\" & mName & ".mpa", vbNormalFocus)
                        ElseIf Dir(fplay & "\" & mName & ".mp3") <> "" Then
                            Shell("explorer.exe /select, " & fplay & "\" & mName & ".mp3", vbNormalFocus)
                        Else : Shell("explorer.exe " & fplay, vbNormalFocus)
                        End If
                    Else : Shell("explorer.exe " & fplay, vbNormalFocus)
                    End If
                Else
                    Shell("explorer.exe " & LSaveDir.Text, vbNormalFocus)
                End If
            End If
        End If
        If OptAudio.Checked Or OptVedio.Checked Then
            If ChMerge.Checked = False Then OptMerge.Enabled = True
        End If
        On Error Resume Next : Kill(AppPath & "\List.txt")
        CmbName.Enabled = True : SSTab.Enabled = True : CmdDel.Enabled = True
        OptAudio.Enabled = True : ChToMp3.Enabled = OptAudio.Checked : OptVedio.Enabled = True : ChManmal.Enabled = True : OptPics.Enabled = True : CmbPdf.Enabled = True
        ChMerge.Enabled = True : CmdAddPdfFiles.Enabled = True : CmdSaveDir.Enabled = True : CmdExtract.Enabled = True : CmdReg.Enabled = Not Login.VLD
        If ChDel.Checked Then OptMerge.Enabled = False
        ChDel.Checked = False : ChDel.Enabled = ChMerge.Checked : SaveDir = LSaveDir.Text
        ChMute.Checked = False : ChMute.Enabled = OptAudio.Checked Or OptMerge.Checked : CmbMute.SelectedIndex = 3
        If ChMerge.Checked Then OptMerge.Enabled = False
        LUpdate.Enabled = mUpd : OneVer = 0 : ChInsitu.Enabled = True
        Login.RegNumMode = False : Login.RegNum = Nothing
    End Sub

End Class
