Module AudioTests
    Public Sub ScreenClipsDefaultNaming()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 1, 700)}
        Dim pdf As New TestPdf()
        pdf.AddPage({pdf.Screen(clips(0), "audio/mpeg", 100, 700), pdf.Screen(clips(1), "audio/mpeg", 300, 400)})
        pdf.AddPage({pdf.Screen(clips(2), "audio/mpeg", 100, 100)})
        pdf.Save(Path.Combine(Work, "book.pdf"))
        Dim form = Ui.Open()
        Ui.Choice = Path.Combine(Work, "book.pdf")
        form.CmdAddPdfFiles.PerformClick()
        Ui.Choice = Path.Combine(Work, "out")
        Directory.CreateDirectory(Ui.Choice)
        form.CmdSaveDir.PerformClick()
        form.CmbName.SelectedIndex = 0
        form.CmdExtract.PerformClick()
        Console.WriteLine(String.Join(vbLf, Ui.Boxes))
        Console.WriteLine(String.Join(" ", Files(Path.Combine(Work, "out", "book"))))
        Console.WriteLine(Run("find", Work))
    End Sub
End Module
