' J1: the main window opens as the program starts it, with what Form1_Load sets.
Module StartTests
    Public Sub FormLoadSetsUpTheWindow()
        ' Saves Work as the output folder before the form opens, so the folder that Form1_Load
        ' restores can be checked against LSaveDir below.
        SaveSetting("DCPdfAudioExtractor", "Default", "SavePath", Work)
        Dim form = Ui.Open()
        Check(form.Visible AndAlso form.Text = "蓝鲸Pdf音频批量提取器" AndAlso Not form.LUpdate.Enabled, "the window, with no update notice")
        Check(CStr(Field(form, "ServVersion")) = "1.0.0.0", "the update file read from the server")
        Check(Not File.Exists(Path.Combine(Login.AppPath, "DCPdfAudioExtractor.txt")), "the update file removed")
        Check(File.Exists(Path.Combine(CStr(Field(form, "TmpPath")), "CutMedia.exe")), "CutMedia copied into the temp folder")
        ' With 120 items running from 0.5 to 60, index 3 is 2 s if the steps are 0.5 s: 0.5, 1,
        ' 1.5, 2.
        Check(form.CmbMute.Items.Count = 120 AndAlso CDbl(form.CmbMute.Items(0)) = 0.5 AndAlso CDbl(form.CmbMute.Items(119)) = 60 AndAlso form.CmbMute.SelectedIndex = 3, "silences of 0.5 to 60 s, 2 s chosen")
        Check(form.LSaveDir.Text = Work, "the saved output folder")
        Check(form.Stb.Text = "文件数：0", "no files counted")
    End Sub
End Module
