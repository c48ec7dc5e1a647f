' Lets the user gather the media clips extracted from each PDF into a per-PDF folder and join them
' into one audio or video file by running CutMedia.exe with a generated concat list.
' Double-clicking a PDF in the first list fills the second list from that PDF's clip folder. The
' merge button then writes List.txt from the second list, launches the tool, and polls the output
' file size until CheckApplicationIsRunMe no longer finds the tool running. Shared form state ties
' the steps together: MergName, InSitu and LSaveDir fix where clip folders and outputs live, Who
' records which list was focused last, and PPlay holds the player started from the second list.
Imports System.IO
Imports Bytescout.PDFExtractor
Imports Microsoft.Win32
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports Aspose.Pdf
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enumerates running processes through WMI and compares each process Description with the name
    ''' after upper-casing both, so the match ignores case. With start False it returns True at the
    ''' first match. With start True it counts every match and returns True only for two or more, so
    ''' one match gives False and two give True. An error during enumeration jumps to L0, which
    ''' returns False.
    ''' </summary>
    Public Function CheckApplicationIsRunMe(ByVal szExeFileName As String, Optional ByVal start As Boolean = False) As Boolean
        On Error GoTo L0
        Dim objWMIService As Object
        Dim objItems As Object
        Dim objItem As Object
        Dim strProcessName As String
        Dim hProcess As Int32
        Dim ret As Boolean
        hProcess = 0
        ret = False
        objWMIService = GetObject("WinMgmts:")
        objItems = objWMIService.InstancesOf("Win32_Process")
        For Each objItem In objItems
            strProcessName = UCase(objItem.Description)
            If UCase(szExeFileName) = strProcessName Then
                hProcess = hProcess + 1
                If Not objItems Is Nothing Then objItems = Nothing
                If Not objWMIService Is Nothing Then objWMIService = Nothing
                If start = False Then
                    CheckApplicationIsRunMe = True
                    Exit Function
                End If
            End If
        Next objItem
        If hProcess > 1 Then
            ret = True
        End If
        If Not objItems Is Nothing Then
            objItems = Nothing
        End If
        If Not objWMIService Is Nothing Then
            objWMIService = Nothing
        End If
        CheckApplicationIsRunMe = ret
        Exit Function
L0:
        If Not objItems Is Nothing Then
            objItems = Nothing
        End If
        If Not objWMIService Is Nothing Then
            objWMIService = Nothing
        End If
        CheckApplicationIsRunMe = ret
    End Function
    ''' <summary>
    ''' ChDel mirrors ChToMp3 and can be edited only for a merge without conversion, and the mute
    ''' option is offered only for audio merges. When OsIs64Bit is False, merging forces ChToMp3 on
    ''' and locks it. Setting ChToMp3 here also raises ChToMp3_CheckedChanged, which syncs ChDel
    ''' again.
    ''' </summary>
    Private Sub ChMerge_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChMerge.CheckedChanged
        ChDel.Checked = ChToMp3.Checked
        ChDel.Enabled = ChMerge.Checked And Not ChToMp3.Checked
        ChMute.Enabled = ChMerge.Checked And OptAudio.Checked
        ChMute.Checked = ChMerge.Checked And OptAudio.Checked
        If OptVedio.Checked Then ChToMp3.Checked = False
        If Not ChToMp3.Checked And Not ChMerge.Checked Then ChDel.Checked = False
        If ChMerge.Checked And Not OsIs64Bit Then
            ChToMp3.Checked = True
            ChToMp3.Enabled = False
        Else
            ChToMp3.Enabled = OptAudio.Checked
        End If


    End Sub
    ''' <summary>
    ''' Loads the selected PDF's clip folder into the second list. The folder is named after the PDF
    ''' without its extension: C:\docs\a.pdf maps to C:\docs\a, or to D:\out\a when InSitu is False
    ''' and LSaveDir.Text is D:\out. MergName is set here and later names the merged file.
    ''' CmdMerge_Click also calls this handler to load each PDF in merge-all mode.
    ''' </summary>
    Private Sub ListBox1_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ListBox1.DoubleClick
        If (OptMerge.Enabled = True Or OptMerge.Checked = True) And ListBox1.SelectedIndex >= 0 Then
            Dim xFileNames As String
            Dim xFName As String
            Dim xPathName As String
            xFName = Path.GetFileNameWithoutExtension(ListBox1.Items.Item(ListBox1.SelectedIndex))
            xPathName = Path.GetDirectoryName(ListBox1.Items.Item(ListBox1.SelectedIndex)) + "\" + xFName
            MergName = xFName
            If InSitu = False Then
                xPathName = LSaveDir.Text + "\" + xFName
            End If
            ' Dir with a pattern returns the first file name, and each bare Dir() call returns the
            ' next, until an empty string ends the listing.
            xFileNames = Dir(xPathName & "\*.*")

            ' An empty or missing folder leaves list 2 empty, so such a PDF has no clips to merge.
            ListBox2.Items.Clear()
            If xFileNames <> "" Then

                While xFileNames <> ""
                    ListBox2.Items.Add(xPathName + "\" & xFileNames)
                    xFileNames = Dir()
                    System.Windows.Forms.Application.DoEvents()
                End While
                SSTab.SelectedTab = TabPage2
            End If

            CmdPlay.Enabled = ListBox2.Items.Count <> 0
            CmdDel.Enabled = ListBox2.Items.Count <> 0
        Else
            Beep()
        End If
    End Sub

    Private Sub ListBox1_GotFocus(sender As System.Object, e As System.EventArgs) Handles ListBox1.GotFocus
        ' Who is 0 here and 1 for the second list, so CmdDel_Click acts on whichever list was
        ' focused last.
        Who = 0
    End Sub

    Private Sub ListBox2_DoubleClick(sender As System.Object, e As System.EventArgs) Handles ListBox2.DoubleClick
        CmdPlay_Click(sender, e)
    End Sub

    Private Sub ChDel_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChDel.CheckedChanged
        ' While conversion is on, ChDel cannot be cleared: unchecking it sets it back and beeps.
        ' The reassignment raises this event again, which then does nothing because ChDel is
        ' checked.
        If ChToMp3.Checked And Not ChDel.Checked Then ChDel.Checked = True : Beep()
    End Sub

    Private Sub ChToMp3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChToMp3.CheckedChanged
        ChDel.Checked = ChToMp3.Checked
        ChDel.Enabled = ChMerge.Checked And Not ChToMp3.Checked
        If Not ChToMp3.Checked And Not ChMerge.Checked Then ChDel.Checked = False
    End Sub

    Private Sub ChInsitu_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChInsitu.CheckedChanged
        CmdSaveDir.Enabled = Not ChInsitu.Checked
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox1.SelectedIndexChanged


    End Sub

    Private Sub ListBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

    End Sub

    Private Sub ListBox2_GotFocus(sender As System.Object, e As System.EventArgs) Handles ListBox2.GotFocus
        Who = 1
    End Sub

    ''' <summary>
    ''' Entries of the first list are only removed from the list. Entries of the second list are
    ''' deleted from disk, and each is removed from the list only if its deletion raised no error.
    ''' </summary>
    Private Sub CmdDel_Click(sender As System.Object, e As System.EventArgs) Handles CmdDel.Click

        Dim mb As MsgBoxResult
        ' With Option Strict off, each Boolean converts to -1 or 0 and is And-ed bitwise with the
        ' count, so each side is nonzero only when Who matches and that list has items.
        If (Who = 0 And ListBox1.Items.Count) Or (Who = 1 And ListBox2.Items.Count) Then
            mb = MsgBox("删除选中的？", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "消息")
        Else
            Beep()
            Exit Sub
        End If

        ' 1 is the OK button; Cancel leaves both lists unchanged.
        If mb = 1 Then
            CmdDel.Enabled = False
            If Who = 0 Then
                Dim i As Long, j As Long
                ' Walking the indexes from the end means RemoveAt never shifts an index the loop
                ' has still to visit. Each item is compared with every selected item.
                For i = ListBox1.Items.Count - 1 To 0 Step -1
                    For j = ListBox1.SelectedItems.Count - 1 To 0 Step -1
                        If ListBox1.Items.Item(i) = ListBox1.SelectedItems.Item(j) Then
                            On Error Resume Next
                            ListBox1.Items.RemoveAt(i)
                            Stb.Text = "文件数：" & CStr(ListBox1.Items.Count)
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Next
                Next
            Else
                Dim i As Long, j As Long
                On Error Resume Next
                ' The process started by CmdPlay_Click is ended before any files are deleted; an
                ' error here is ignored.
                PPlay.Kill()
                For i = ListBox2.Items.Count - 1 To 0 Step -1
                    For j = ListBox2.SelectedItems.Count - 1 To 0 Step -1
                        If ListBox2.Items.Item(i) = ListBox2.SelectedItems.Item(j) Then
                            On Error Resume Next
                            Kill(ListBox2.Items.Item(i))
                            ' A file that could not be deleted keeps its entry, so the list still
                            ' shows what remains on disk.
                            If Err.Number = 0 Then
                                On Error Resume Next
                                ListBox2.Items.RemoveAt(i)
                            End If
                            Stb.Text = "文件数：" & CStr(ListBox2.Items.Count)
                            System.Windows.Forms.Application.DoEvents()
                        End If
                    Next
                Next
            End If
            MsgBox("删除完毕！", vbOKOnly + vbInformation, "消息")
            CmdDel.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Merges the clips of the selected PDF, or of every PDF when ChMergeAll is checked, into one
    ''' file per PDF. It first checks that there is something to merge and that CutMedia.dll is
    ''' present. It then disables the controls so the settings stay fixed during the run, and
    ''' restores them at the end.
    ''' </summary>
    Private Sub CmdMerge_Click(sender As System.Object, e As System.EventArgs) Handles CmdMerge.Click

        Dim PdfName As String = ""
        Dim xline As Integer
        Dim str1 As String = ""
        Dim CmdText As String = ""
        Dim vt As String
        Dim checkExists As Long, item As Int32, Mb As Int32

        ' With no clips and no merge-all, this loads the selected PDF's clips, or the first PDF's
        ' if none is selected, and stops. The user then presses merge again with a filled list.
        If ListBox2.Items.Count = 0 And Not ChMergeAll.Checked Then
            Mb = MsgBox("待合并的音频/视频列表无可合并的项目。" & vbCrLf &
                    "请双击待人工处理的Pdf文件列表的某条目以读入提取的媒体文件列表。", vbCritical, "消息")
            checkExists = ListBox1.SelectedIndex
            If checkExists < 0 Then checkExists = 0
            ListBox1.SelectedIndex = checkExists
            ListBox1_DoubleClick(sender, e)
            Exit Sub
        End If
        ' Length is converted to whole megabytes with rounding, so 37.6 MB counts as 38 and passes
        ' the check. A missing file counts as 0.
        On Error Resume Next
        checkExists = FileLen(Login.AppPath & "\CutMedia.dll") / 1024 / 1024
        ' Below 38 the file counts as missing or incomplete and is fetched again on a thread
        ' started at DownLoadFilesDll.
        If checkExists < 38 Then
            MsgBox("资源文件缺失，请重新获取安装包！安装包获取失败请联系作者QQ10000001。" & vbCrLf &
                   "确定后将立即下载缺失的资源文件，请保存到本程序的安装目录下！", vbCritical, "消息")
            Dim t As New Thread(AddressOf DownLoadFilesDll)
            DownOk = False
            On Error Resume Next
            ' The old file is deleted before the download starts, so the size read below reflects
            ' only the new download.
            Kill(Login.AppPath & "\CutMedia.dll")
            t.Start()
            Dim AA As Object
            ' The UI thread polls once a second and keeps the form responsive with DoEvents until
            ' the thread ends. DownOk, cleared before the thread starts, then tells success from
            ' failure.
            Do
                On Error Resume Next
                checkExists = FileLen(Login.AppPath & "\CutMedia.dll")
                ' Percentage is 100 * kilobytes / 39874, cut to six characters. For example, 19937
                ' kilobytes shows "50". Polling stops when the download ends.
                AA = Strings.Left((CLng(100) * checkExists / 1024) / 39874, 6)
                Me.Text = Me.Tag & "   资源文件下载中..." & AA & "%"
                Thread.Sleep(1000)
                System.Windows.Forms.Application.DoEvents()
            Loop While t.IsAlive
            If DownOk = True Then
                MsgBox("资源文件下载成功,可正常使用了。", vbOKOnly + vbInformation, "消息")
            Else
                MsgBox("资源文件下载失败，请稍候重试！", vbOKOnly + vbCritical, "消息")
                Exit Sub
            End If
        End If

        Dim ChangeMerging As String, ChangeTo As String, PdfFile As String
        SSTab.Enabled = False
        OptAudio.Enabled = False
        OptVedio.Enabled = False
        OptPics.Enabled = False
        OptMerge.Enabled = False
        ChMerge.Enabled = False
        CmdAddPdfFiles.Enabled = False
        CmdSaveDir.Enabled = False
        CmdExtract.Enabled = False
        CmdMerge.Enabled = False
        CmdPlay.Enabled = False
        CmdReg.Enabled = False
        ChDel.Enabled = False
        ChMute.Enabled = False
        CmbMute.Enabled = False
        ' The silence clip is made and awaited first, because every clip list built below refers
        ' to it through MuteAudio.
        If ChMute.Checked Then
            ' CmbMute.Text is passed as the duration argument. The silence file takes the extension
            ' of the first clip, so that it joins the clips.
            If ListBox2.Items.Count Then PdfName = Mid(ListBox2.Items.Item(0), InStrRev(ListBox2.Items.Item(0), "."))
            CmdText = "-ss 0 -t " & CmbMute.Text & " " & "-i " & Chr(34) & Login.AppPath & "\Mute.mp3" & Chr(34) & " -y -q:a 0 " &
                Chr(34) & TmpPath & "\Mute" & PdfName & Chr(34)
            ' Completion is detected only by waiting until CheckApplicationIsRunMe finds no
            ' process with this name.
            ShellExecute(0, "Open", "CutMedia.exe", CmdText, TmpPath, 0)
            MuteAudio = TmpPath & "\Mute" & PdfName
            While CheckApplicationIsRunMe("CutMedia.exe") = True
                System.Windows.Forms.Application.DoEvents()
            End While
        End If
        ChangeMerging = LSaveDir.Text
        ChangeTo = ""
        ' In single mode the body runs once, for the selected PDF, because of the Exit For at the
        ' end of the loop.
        For item = 0 To ListBox1.Items.Count - 1
            If ChMergeAll.Checked = True Then
                ListBox2.Items.Clear()
                ListBox1.ClearSelected() : ListBox1.SelectedIndex = item
                ' Merge-all reloads the second list for each PDF by selecting it and calling the
                ' double-click handler.
                ListBox1_DoubleClick(sender, e)
            End If
            If ListBox2.Items.Count = 0 Then
            Else
                xline = InStrRev(ListBox2.Items.Item(0), ".")
                ' The output takes the first clip's extension, including the dot. For a.pdf, with
                ' InSitu False and LSaveDir D:\out, clips D:\out\a\1.mp3 and D:\out\a\2.mp3 merge
                ' into D:\out\a.mp3.
                PdfName = Mid(ListBox2.Items.Item(0), xline)
                If ChMergeAll.Checked = True Then
                    PdfFile = ListBox1.Items.Item(item)
                Else
                    PdfFile = ListBox1.Items.Item(ListBox1.SelectedIndex)
                End If
                MergName = Path.GetFileNameWithoutExtension(PdfFile)
                If InSitu = True Then
                    ChangeMerging = Path.GetDirectoryName(PdfFile)
                Else
                    ChangeMerging = LSaveDir.Text
                End If
                str1 = ""
                ' Each clip becomes a file '...' line of the list. With mute on, the silence clip
                ' follows every clip, so clips A and B give A, silence, B, silence.
                For checkExists = 0 To ListBox2.Items.Count - 1
                    If ChMute.Checked Then
                        str1 = str1 & "file '" & ListBox2.Items.Item(checkExists) & "'" & vbCrLf &
                         "file '" & MuteAudio & "'" & vbCrLf
                    Else
                        str1 = str1 & "file '" & ListBox2.Items.Item(checkExists) & "'" & vbCrLf
                    End If
                Next
                ' ChangeTo is the clip folder, kept for the optional deletion after the merge.
                ChangeTo = Path.GetDirectoryName(ListBox2.Items.Item(0))
                System.IO.File.WriteAllText(TmpPath & "\List.txt", str1)
                On Error Resume Next
                ' Any earlier output is removed first, so the size shown starts from zero and the
                ' existence check after the run reflects only this run.
                Kill(ChangeMerging + "\" & MergName & PdfName)
                CmdText = Safe0 & "  " + "-f concat -i " + Chr(34) & TmpPath & "\List.txt" + Chr(34) & " -y -q:a 0 -c copy " +
                Chr(34) + ChangeMerging + "\" & MergName & PdfName + Chr(34)
                ShellExecute(0, "open", "CutMedia.exe", CmdText, TmpPath, 0)
                ' While the tool runs, the output size is shown in megabytes rounded to three
                ' decimals. In merge-all mode the PDF's position, such as 2/5, is added. The audio
                ' or video label depends on DrawMode.
                While CheckApplicationIsRunMe("CutMedia.exe") = True
                    On Error Resume Next
                    vt = Math.Round(FileLen(ChangeMerging + "\" & MergName & PdfName) / 1024 / 1024, 3)
                    If vt > 0 And vt < 1 Then
                        vt = Chr(48) & vt & "mb"
                    Else
                        vt = vt & "mb"
                    End If
                    If DrawMode = 0 Then
                        If ChMergeAll.Checked = False Then
                            Prg.Text = "状态：音频合并中..." & vt
                        Else
                            Prg.Text = "状态：音频合并中..." & vt & "；" & (item + 1) & "/" & CStr(ListBox1.Items.Count)
                        End If
                    ElseIf DrawMode = 1 Then
                        If ChMergeAll.Checked = False Then
                            Prg.Text = "状态：视频合并中..." & vt
                        Else
                            Prg.Text = "状态：视频合并中..." & vt & "；" & (item + 1) & "/" & CStr(ListBox1.Items.Count)
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                End While
                ' If no output file exists after the run, the same command runs once more with the
                ' same progress display; no further attempt follows.
                If Dir(ChangeMerging + "\" & MergName & PdfName, vbNormal) = "" Then
                    ShellExecute(0, "open", "CutMedia.exe", CmdText, TmpPath, 0)
                    While CheckApplicationIsRunMe("CutMedia.exe") = True
                        If DrawMode = 0 Then
                            On Error Resume Next
                            vt = Math.Round(FileLen(ChangeMerging + "\" & MergName & PdfName) / 1024 / 1024, 3)
                        Else
                            On Error Resume Next
                            vt = Math.Round(FileLen(ChangeMerging + "\" & MergName & PdfName) / 1024 / 1024, 3)
                        End If
                        If vt > 0 And vt < 1 Then
                            vt = Chr(48) & vt & "mb"
                        Else
                            vt = vt & "mb"
                        End If
                        If DrawMode = 0 Then
                            If ChMergeAll.Checked = False Then
                                Prg.Text = "状态：音频合并中..." & vt
                            Else
                                Prg.Text = "状态：音频合并中..." & vt & "；" & (item + 1) & "/" & CStr(ListBox1.Items.Count)
                            End If
                        Else
                            If ChMergeAll.Checked = False Then
                                Prg.Text = "状态：视频合并中..." & vt
                            Else
                                Prg.Text = "状态：视频合并中..." & vt & "；" & (item + 1) & "/" & CStr(ListBox1.Items.Count)
                            End If
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End While
                End If
                ' vt still holds the last size shown while polling.
                If ChMergeAll.Checked = False Then
                    Prg.Text = "状态：合并完毕！文件大小：" & vt
                Else
                    Prg.Text = "状态：合并完毕！文件大小：" & vt & "；" & (item + 1) & "/" & CStr(ListBox1.Items.Count)
                End If
            End If
            On Error Resume Next
            If ChDel.Checked = True Then
                ' The clip folder goes with the clips in it.
                Directory.Delete(ChangeTo, True)
            End If
            If ChMergeAll.Checked = False Then Exit For
        Next

        ' When saving next to the PDFs, the user only gets a confirmation. Otherwise the user may
        ' open the output folder, where 6 is the Yes button. The merged file is selected in
        ' Explorer when the first list holds exactly one PDF.
        If InSitu = True Then
            Mb = MsgBox("合并完毕！", vbOKOnly + vbInformation, "消息")
        Else
            Mb = MsgBox("合并完毕！" & vbCrLf & "要打开输出文件夹吗？", vbYesNo + vbInformation, "消息")
            If Mb = 6 Then
                If ListBox1.Items.Count = 1 Then
                    Shell("explorer.exe /select, " + ChangeMerging + "\" & MergName & PdfName, 1)
                Else
                    Shell("explorer.exe " + ChangeMerging, 1)
                End If
            End If
        End If
        SSTab.Enabled = True
        OptAudio.Enabled = True
        OptVedio.Enabled = True
        OptPics.Enabled = True
        ChMerge.Enabled = True
        CmdAddPdfFiles.Enabled = True
        CmdSaveDir.Enabled = True
        CmdExtract.Enabled = True
        CmdReg.Enabled = Not Login.VLD
        ChDel.Checked = False
        ChDel.Enabled = ChMerge.Checked
        CmdMerge.Enabled = True
        ' After merge-all, the mode is reset to audio, and both merge-all and the merge button are
        ' turned off.
        If ChMergeAll.Checked Then
            CmdMerge.Enabled = False
            OptMerge.Enabled = False
            OptAudio.Checked = True
            ChMergeAll.Checked = False
            ChMergeAll.Enabled = False
        End If
        If OptAudio.Checked Then
            ChMute.Enabled = True
            CmbMute.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Opens the selected clip with the program associated with its file type through
    ''' Process.Start. Any error, including a missing association, shows the message asking the user
    ''' to install or set a default player.
    ''' </summary>
    Private Sub CmdPlay_Click(sender As System.Object, e As System.EventArgs) Handles CmdPlay.Click
        If ListBox2.Items.Count = 0 Then
            Beep()
            Exit Sub
        End If
        On Error Resume Next
        PPlay = Process.Start(ListBox2.Items.Item(ListBox2.SelectedIndex))
        If Err.Number <> 0 Then
            MsgBox("播放媒体的默认应用程序损坏或者未安装或者未指定，请先安装或设置默认播放程序之后重试。", vbOKOnly + vbCritical, "消息")
        Else
            ' The player runs on its own; PPlay is kept so CmdDel can stop it.
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

End Class
