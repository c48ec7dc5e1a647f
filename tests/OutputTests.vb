' J3: the chosen output folder shown and saved on extract; 原位保存 writes beside each PDF.
Module OutputTests
    Public Sub SavedFolderAndInSitu()
        Dim book = ScreenBook("book.pdf", {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 1, 700)})
        Dim form = OpenWith(book)
        ' OpenWith is expected to have chosen Work\out, and the label must show it.
        Check(form.LSaveDir.Text = Path.Combine(Work, "out"), "the chosen folder shown")
        form.CmdExtract.PerformClick()
        ' GetSetting reads the folder stored under the program's Default section after the
        ' extraction.
        Check(GetSetting("DCPdfAudioExtractor", "Default", "SavePath") = Path.Combine(Work, "out"), "the folder saved as SavePath")
        Check(Files(Path.Combine(Work, "out", "book")).Length = 3, "the clips in the chosen folder")
        ' With ChInsitu on, the clips go to a book folder beside book.pdf in Work. They must carry
        ' the same names as the first run's output.
        form.ChInsitu.Checked = True
        Check(Not form.CmdSaveDir.Enabled, "no folder to choose beside the PDF")
        form.CmdExtract.PerformClick()
        Check(Files(Path.Combine(Work, "book")).SequenceEqual(Files(Path.Combine(Work, "out", "book"))), "the same clips beside the PDF")
    End Sub
End Module
