Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Bytescout.PDFExtractor
Imports ThoughtWorks.QRCode.Codec
Imports ThoughtWorks.QRCode.Codec.Data
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '=========================检测和更新软件全局变量============

    ''' <summary>
    ''' 音频格式短路径函数
    ''' </summary>
    ''' <param name="Path">音频明文路径</param>
    ''' <returns>返回缩短了的路径</returns>
    Private Function ShortPath(Path As String) As String
        Dim sPath1 As String = StrDup(256, vbNullChar)
        Dim R As String = GetShortPathName(Path, sPath1, Len(sPath1))
        ShortPath = Replace(Strings.Left(sPath1, R), vbNullChar, "")
    End Function
    ''' <summary>
    ''' 窗体加载(检测是否有30天免费扫描资格)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' AppPath starts as the full executable path and is cut back below to its folder, keeping
        ' the trailing separator. For example, C:\Tools\app.exe has its last separator at position
        ' 9, so AppPath becomes C:\Tools\.
        AppPath = Application.ExecutablePath
        Dim ExeFileName As String = Path.GetFileName(AppPath)
        Dim spInt As Long
        SysTempPath = Environ("temp")
        spInt = InStrRev(AppPath, Path.DirectorySeparatorChar, , CompareMethod.Binary)
        AppPath = Strings.Left(AppPath, CInt(spInt))
        CmbName.SelectedIndex = 0
        AppTitle = "DCPdfAudioExtractor"
        OsIs64Bit = Environment.Is64BitOperatingSystem()
        ' On a 32-bit system Safe0 is cleared; on 64-bit it keeps whatever value it already had.
        If Not OsIs64Bit Then
            Safe0 = ""
        End If

        ' Builds one hidden cmd line that takes ownership of the running executable and then
        ' grants the administrators group full control, joining the two commands with &. Shell
        ' returns without waiting for either command to finish.
        Dim INITCAP As String = "cmd.exe /c takeown /f " & Chr(34) & AppPath & "\" & ExeFileName & Chr(34)
        INITCAP = INITCAP & " & " & "icacls " & Chr(34) & AppPath & "\" & ExeFileName & "." & Chr(34) & " /grant administrators:F"
        Shell(INITCAP, vbHide) '提权，win7需要

        Dim bll As Boolean
        ' Downloads the version text file next to the executable. The Boolean result alone decides
        ' whether the parsing block below runs.
        bll = mDownloadFile("http://www.update-server.example/downs/DCPdfAudioExtractor.txt", AppPath & "\DCPdfAudioExtractor.txt")
        ' These two values describe the local library's timestamp and size in KB. If the download
        ' succeeded, DllSize is replaced by the size given in the version file.
        DllDateTime = FileDateTime(AppPath & "\Aspose.Pdf.dll")
        DllSize = CLng(FileLen(AppPath & "\Aspose.Pdf.dll") / 1024)
        If bll Then
            Dim MyVerArr() As String = File.ReadAllLines(AppPath & "\DCPdfAudioExtractor.txt")
            ' Val compares the numbers, so any difference from the displayed version, higher or
            ' lower, enables the update link and marks the title.
            If (Val(MyVerArr(0)) <> Val(TV.Text)) Then
                LUpdate.Enabled = True
                Me.Text = Me.Text & "   您有更新版本，须先更新后使用！"
            End If
            ServVersion = MyVerArr(2)
            Dim tempArr() As String = ServVersion.Split("|"c)
            ServVersion = tempArr(0)
            ServDllUrl = tempArr(1)
            LocDllFile = tempArr(2)
            DllSize = CLng(tempArr(3))
            ServFilesize = CLng(CDbl(MyVerArr(1)) * 1024)
            ByteVersion = MyVerArr(3)
            tempArr = ByteVersion.Split("|"c)
            ByteVersion = tempArr(0)
            ServByteDllUrl = tempArr(1)
            LocByteDllFile = tempArr(2)
            ByteSize = CLng(tempArr(3))
        End If
        '=================================检测是否有免费使用资格个===============
        On Error Resume Next
        ' From here on, errors are ignored, so a failed delete of the downloaded version file does
        ' not stop loading.
        Kill(AppPath & "\DCPdfAudioExtractor.txt")
        CmbType.SelectedIndex = 0

        ' The web page address is kept in the browser control's Tag. The loop pumps messages until
        ' the page is complete or about four seconds have passed, whichever comes first.
        WB.Navigate(WB.Tag)
        Dim StartTime As DateTime = Now
        Do
            Application.DoEvents()
            If DateDiff("s", StartTime, Now) > 4 Then
                Exit Do 'Do循环最多停留时间4s
            End If
        Loop Until WB.IsBusy = False And WB.ReadyState = WebBrowserReadyState.Complete
        Dim ndate As Object
        On Error Resume Next
        ' Reads the value attribute of the element with id Date. If the page or element is
        ' missing, the error is skipped and ndate stays Nothing.
        ndate = WB.Document.GetElementById("Date").GetAttribute("value")
        If ndate IsNot Nothing Then
            ndate = CDate(ndate)
            ' Assigning Today in VB sets the system date. It only moves the date forward to the
            ' page's value, never back.
            If Today < ndate Then
                Today = ndate
            End If
        End If
        ' The stored approval code counts only when it appears as a whole space-delimited token
        ' inside CmdReg.Tag. An empty code is rejected by the second condition.
        Dim autho As String = GetSetting("DCPdfExtractor", "Default", "Approval", "").Trim
        Dim Aponit As Integer
        If InStr(CStr(CmdReg.Tag), " " & autho & " ") And autho <> "" Then
            VLD = True
            CmdReg.Enabled = False
            CmdReg.Text = "已赞助"
        ElseIf Dir(AppPath & "\Grepnfo.dll", FileAttribute.Normal) <> "" Then
            Dim FileInfoStr As String, LastChar As String
            ' The file's last character is a plan letter. The eight characters before it are
            ' reversed and shaped into a date: characters ABCDEFGH become HGFEDCBA, which is then
            ' formatted HGFE-DC-BA.
            FileInfoStr = File.ReadAllText(AppPath & "\Grepnfo.dll")
            LastChar = Strings.Right(FileInfoStr, 1)
            FileInfoStr = Strings.Left(FileInfoStr, FileInfoStr.Length - 1)
            FileInfoStr = Strings.Right(FileInfoStr, 8)
            Dim tmp As Object = ""
            For j As Integer = 1 To 8
                tmp = Mid(FileInfoStr, j, 1) & tmp
            Next
            tmp = Strings.Left(tmp, 4) & "-" & Mid(tmp, 5, 2) & "-" & Mid(tmp, 7)
            On Error Resume Next
            tmp = CDate(tmp) ' 把取得的日期赋值
            ' If the rebuilt text is not a valid date, CDate raises an error and the whole check
            ' is skipped, leaving VLD unchanged.
            If Err.Number = 0 Then
                tmp = DateDiff(DateInterval.Day, CDate(tmp), Now()) '相差多天
                ' Plan M is valid for 30 days from the stored date, Y for 365 days, and P has no
                ' limit.
                If (tmp <= 30 And LastChar = "M") Or (tmp <= 365 And LastChar = "Y") Or LastChar = "P" Then
                    VLD = True
                    CmdReg.Enabled = False
                    CmdReg.Text = "已赞助"
                    If LastChar = "P" Then
                        Aponit = 9999999
                    ElseIf LastChar = "Y" Then
                        ' For example, a Y plan that is 100 days old has 265 days left.
                        Aponit = 365 - tmp
                    ElseIf LastChar = "M" Then
                        Aponit = 30 - tmp
                    End If
                    ' The remaining-days text is added to the title only after a fixed cutoff
                    ' date.
                    If Today > #2020-04-05# Then Me.Text = Me.Text & "  已赞助，还剩：" & Aponit & "天"
                End If
            End If
        End If
        ' The temporary folder sits at the root of the executable's drive, for example C:\Pdf.
        TmpPath = Strings.Left(Application.ExecutablePath, 3) & "Pdf"
        On Error Resume Next
        MakeSureDirectoryPathExists(TmpPath & "\") '创建临时目录
        ' Copies the media helper that matches the OS bitness into the temporary folder, renamed
        ' with an .exe extension.
        If OsIs64Bit Then
            On Error Resume Next
            FileCopy(AppPath & "\CutMedia.dll", TmpPath & "\CutMedia.exe")
        Else
            On Error Resume Next
            FileCopy(AppPath & "\CutMedia32.dll", TmpPath & "\CutMedia.exe")
        End If
        Dim FileSize As Single = CSng(FileLen(TmpPath & "\CutMedia.exe") / 1024 / 1024)

        ' Adds 120 entries from 0.5 to 60. Index 3 selects 2.
        For i As Double = 0.5 To 60 Step 0.5
            CmbMute.Items.Add(i)
        Next
        CmbMute.SelectedIndex = 3
        CmbPdf.SelectedIndex = 0
        CmbPdf.Enabled = False
        Dim Startdatetime As DateTime = Today
        If Startdatetime > #2020-04-05# Then
            ToolStripStatusLabel1.Visible = True
        Else
            ToolStripStatusLabel1.Visible = False
        End If
        ' This replaces the index 0 chosen at the start of loading.
        CmbName.SelectedIndex = 2
        ' The save folder is read back from the registry; the label's current text is the default.
        LSaveDir.Text = GetSetting(AppTitle, "Default", "SavePath", LSaveDir.Text)
        IsMSFrameworkInstalled()
        TestLongReg(CmdReg, "亿彩Pdf音频提取器")
    End Sub


    ''' <summary>
    ''' Each option handler runs both when its button becomes checked and when it becomes unchecked.
    ''' Settings tied to OptAudio.Checked follow that state, while the fixed assignments apply
    ''' either way.
    ''' </summary>
    Private Sub OptAudio_CheckedChanged(sender As Object, e As System.EventArgs) Handles OptAudio.CheckedChanged
        CmbPdf.Enabled = True
        On Error Resume Next
        CmbPdf.SelectedIndex = 0
        ChMute.Checked = False
        ChMute.Enabled = False
        On Error Resume Next
        CmbType.SelectedIndex = 0
        CmbType.Enabled = False
        CmdPlay.Enabled = False
        CmdMerge.Enabled = False
        ChMerge.Checked = False
        ChMerge.Enabled = True
        ChManmal.Checked = False
        ChManmal.Enabled = True
        ChToMp3.Checked = False
        ChToMp3.Enabled = OptAudio.Checked
        ChToMp3.Checked = False
        ChOrder.Enabled = OptAudio.Checked
        CmbName.SelectedIndex = 2
        ChToMp3.Checked = False
        ChToMp3.Enabled = OptAudio.Checked
    End Sub

    Private Sub OptVedio_CheckedChanged(sender As Object, e As System.EventArgs) Handles OptVedio.CheckedChanged
        CmbPdf.Enabled = False
        CmbPdf.SelectedIndex = 0
        ChMute.Checked = False
        ChMute.Enabled = False
        CmbType.SelectedIndex = 0
        CmbType.Enabled = False
        CmdPlay.Enabled = False
        CmdMerge.Enabled = False
        ChMerge.Checked = False
        ChMerge.Enabled = True
        ChManmal.Checked = False
        ChManmal.Enabled = False
        ChMute.Checked = False
        ChMute.Enabled = False
        CmbName.SelectedIndex = 0
        ChToMp3.Checked = False
        ChToMp3.Enabled = OptAudio.Checked

    End Sub

    Private Sub OptMerge_CheckedChanged(sender As Object, e As System.EventArgs) Handles OptMerge.CheckedChanged
        CmbPdf.Enabled = False
        CmbPdf.SelectedIndex = 0
        ChMute.Checked = False
        ChMute.Enabled = True
        CmbType.SelectedIndex = 0
        CmbType.Enabled = False
        ChMerge.Checked = False
        ChMerge.Enabled = False
        ' Merge and play start enabled only when ListBox2 has items, but CmdMerge is forced on
        ' again below whenever merge mode is checked.
        CmdMerge.Enabled = ListBox2.Items.Count <> 0
        CmdPlay.Enabled = ListBox2.Items.Count <> 0
        ChManmal.Checked = False
        ChManmal.Enabled = False
        ChMergeAll.Checked = False
        ChMergeAll.Enabled = OptMerge.Checked
        ChToMp3.Checked = False
        ChToMp3.Enabled = OptAudio.Checked
        If OptMerge.Checked Then
            CmdExtract.Enabled = False
            CmdMerge.Enabled = True

            ChDel.Enabled = True
            ChDel.Checked = False
        Else
            CmdExtract.Enabled = True
            CmdMerge.Enabled = False
        End If
    End Sub
    '
    Private Sub CmdSaveDir_Click(sender As Object, e As System.EventArgs) Handles CmdSaveDir.Click
        On Error Resume Next
        Dim Rst As DialogResult = PathOpen.ShowDialog()
        ' The path is taken only when the dialog raised no error and returned OK.
        If Err.Number = 0 And Rst = DialogResult.OK Then LSaveDir.Text = PathOpen.SelectedPath
        PathOpen.Dispose()
    End Sub
    '
    Private Sub CmdAddPdfFiles_Click(sender As Object, e As System.EventArgs) Handles CmdAddPdfFiles.Click
        On Error Resume Next
        Dim Rst As DialogResult = FileOpen.ShowDialog()
        ' Files are added only when the dialog succeeded, returned OK, and produced a file name;
        ' otherwise the handler just beeps.
        If Err.Number = 0 And Rst = DialogResult.OK And FileOpen.FileName <> "" And FileOpen.FileNames.ToString <> "" Then
            CmdAddPdfFiles.Enabled = False
            CmdExtract.Enabled = False
            Dim SelectedFiles() As String = FileOpen.FileNames
            ' UBound is 0 for a single selection, so that case takes the one-file branch and
            ' larger counts take the loop.
            Dim nFilesCount As Long = UBound(SelectedFiles)
            If nFilesCount <= 0 Then
                ListBox1.Items.Add(FileOpen.FileName)
                Stb.Text = "文件数：" & ListBox1.Items.Count
            Else

                ' Both buttons stay disabled while the list fills, and DoEvents keeps the status
                ' count redrawing during long selections.
                For i As Long = 0 To nFilesCount
                    ListBox1.Items.Add(FileOpen.FileNames(i))
                    Stb.Text = "文件数：" & ListBox1.Items.Count
                    Application.DoEvents()
                Next
            End If
            MsgBox("有声PDF文件添加完毕！", MsgBoxStyle.Information, "消息")
            CmdAddPdfFiles.Enabled = True
            CmdExtract.Enabled = True
            On Error Resume Next
            ListBox1.SelectedIndex = 0
        Else
            Beep()
        End If
        FileOpen.Dispose()
        ' Delete is enabled whenever the list has entries, whether or not this click added any.
        CmdDel.Enabled = ListBox1.Items.Count <> 0
    End Sub

    Private Sub OptPics_CheckedChanged(sender As Object, e As System.EventArgs) Handles OptPics.CheckedChanged
        CmbPdf.Enabled = False
        CmbPdf.SelectedIndex = 0
        ChMute.Checked = False
        ChMute.Enabled = False
        CmdPlay.Enabled = False
        CmdMerge.Enabled = False
        ChMerge.Checked = False
        ChMerge.Enabled = False
        CmbType.SelectedIndex = 0
        CmbType.Enabled = True
        ChManmal.Checked = False
        ChManmal.Enabled = False
        ' The filter and QR-filter options are usable only in picture mode, and the naming combo
        ' is disabled in that mode.
        ChFilter.Checked = OptPics.Checked
        ChFilter.Enabled = OptPics.Checked
        ChMute.Checked = False
        ChMute.Enabled = False
        CmbName.SelectedIndex = 0
        ChToMp3.Checked = False
        ChToMp3.Enabled = OptAudio.Checked
        ChFilterQR.Checked = True
        ChFilterQR.Enabled = OptPics.Checked
        CmbName.Enabled = Not OptPics.Checked
    End Sub
    Private Function VBNetImgCut(ByVal SrcBmp As Bitmap, ByVal StartX As Integer, ByVal StartY As Integer, ByVal iWidth As Integer, ByVal iHeight As Integer) As Bitmap
        ' Returns Nothing when there is no source image or the start point lies outside it.
        If SrcBmp Is Nothing Then
            VBNetImgCut = Nothing
        Else
            Dim w As Integer = SrcBmp.Width
            Dim h As Integer = SrcBmp.Height
            If StartX >= w Or StartY >= h Then
                VBNetImgCut = Nothing
            Else
                ' Width and height are clamped to the image edge. For a 100-pixel-wide image,
                ' StartX 75 with width 50 gives width 25.
                If StartX + iWidth > w Then
                    iWidth = w - StartX
                End If
                If StartY + iHeight > h Then
                    iHeight = h - StartY
                End If
                ' The crop is always redrawn into a new 24-bit RGB bitmap; the caller owns it.
                Dim bmpOut As New Bitmap(iWidth, iHeight, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(bmpOut)
                g.DrawImage(SrcBmp, New RectangleF(0, 0, iWidth, iHeight), New RectangleF(StartX, StartY, iWidth, iHeight), GraphicsUnit.Pixel)
                g.Dispose()
                VBNetImgCut = bmpOut
            End If
        End If
    End Function
    Private Function GenAndRecogQRCode(sPicOrText As String, ByRef PreFile As String, Optional CreateQR As Boolean = False, Optional SaveQRFile As String = "") As String
        Dim decoder As New QRCodeDecoder
        On Error Resume Next
        ' If the image cannot be loaded, the function exits with no result string.
        Dim sbitmap As New Bitmap(Path.GetFullPath(sPicOrText))
        If Err.Number <> 0 Then Exit Function
        Dim sw As Integer = sbitmap.Width
        Dim sh As Integer = sbitmap.Height
        Dim ssDeString As String = ""
        ' The whole picture first, then each of its nine half-size regions.
        Dim bt2 As Bitmap = sbitmap.Clone
        ' Each pass first tries to decode the current candidate. If that fails, it disposes the
        ' candidate and cuts the next region, so the region cut at pass 8 is decoded at pass 9.
        ' Decoder errors are skipped, which leaves the result empty and moves on. The regions are
        ' half-size windows at offsets 0, 1/4 and 1/2 of each side: for 400×300 they are 200×150
        ' at x 0, 100, 200 and y 0, 75, 150.
        For i As Integer = 0 To 9
            ssDeString = decoder.decode(New QRCodeBitmapImage(bt2), System.Text.Encoding.UTF8)
            If ssDeString <> "" Then Exit For
            bt2.Dispose()
            If i = 0 Then
                bt2 = VBNetImgCut(sbitmap, 0, 0, CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 1 Then
                bt2 = VBNetImgCut(sbitmap, CInt(sw / 4), 0, CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 2 Then
                bt2 = VBNetImgCut(sbitmap, CInt(sw / 2), 0, CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 3 Then
                bt2 = VBNetImgCut(sbitmap, 0, CInt(sh / 4), CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 4 Then
                bt2 = VBNetImgCut(sbitmap, CInt(sw / 4), CInt(sh / 4), CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 5 Then
                bt2 = VBNetImgCut(sbitmap, CInt(sw / 2), CInt(sh / 4), CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 6 Then
                bt2 = VBNetImgCut(sbitmap, 0, CInt(sh / 2), CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 7 Then
                bt2 = VBNetImgCut(sbitmap, CInt(sw / 4), CInt(sh / 2), CInt(sw / 2), CInt(sh / 2))
            ElseIf i = 8 Then
                bt2 = VBNetImgCut(sbitmap, CInt(sw / 2), CInt(sh / 2), CInt(sw / 2), CInt(sh / 2))
            End If
        Next
        bt2.Dispose()
        bt2 = Nothing
        sbitmap.Dispose()
        sbitmap = Nothing
        decoder = Nothing
        GenAndRecogQRCode = ssDeString
        ' Unless CreateQR is set, the file named by the previous call is deleted. PreFile, passed
        ' by reference, then records this image so the next call removes it.
        If CreateQR = False Then
            On Error Resume Next
            Kill(PreFile)
            PreFile = sPicOrText
        End If
    End Function

    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs) Handles Timer2.Tick
        ' Only applies when the licence is active with RegType 1. It revokes access once the date
        ' no longer equals OneDate.
        If VLD And RegType = 1 Then
            If OneDate <> Now.Date Then
                Timer2.Enabled = False
                VLD = False
                RegNumMode = False
                RegNum = 0
                CmdReg.Text = "赞助(&P)..."
                CmdReg.Enabled = True
                RegLogin.Panel2.Enabled = True
                RegLogin.CmdCharge.Enabled = True
                RegLogin.CmdLogin.Enabled = False
                RegLogin.CmdReg.Enabled = False
                ' The login dialog is modal. If it leaves VLD set, the timer and the sponsored
                ' state resume; otherwise Abort is raised.
                RegLogin.ShowDialog()
                If VLD Then
                    Timer2.Enabled = True
                    CmdReg.Text = "已赞助"
                    CmdReg.Enabled = False
                Else
                    Abort = True
                End If
            End If
        End If
    End Sub

End Class
