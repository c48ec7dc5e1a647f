' J8: 播放 and a double-click on list 2 hand the selected clip to the player associated with it (the
' player stand-in reports to the STANDIN_LOG file), with no message, and do not wait for it to end.
Module PlayTests
    Public Sub SelectedClipPlayed()
        Dim book = ScreenBook("book.pdf", {Clip("a.mp3", 1, 300), Clip("b.mp3", 2, 500), Clip("c.mp3", 1, 700)})
        Dim form = OpenWith(book)
        form.CmdExtract.PerformClick()
        form.OptMerge.Checked = True
        form.ListBox1.SelectedIndex = 0
        Raise(form.ListBox1, "OnDoubleClick")
        Check(form.CmdPlay.Enabled, "播放 enabled for the loaded clips")
        form.ListBox2.SelectedIndex = 1
        Dim log = Path.Combine(Work, "player.txt")
        Dim boxes = Ui.Boxes.Count
        Environment.SetEnvironmentVariable("STANDIN_LOG", log)
        Try
            form.CmdPlay.PerformClick()
            Check(Not Field(form, "PPlay").HasExited, "the window free while the clip plays")
            Raise(form.ListBox2, "OnDoubleClick")
            Check(Eventually(Function() File.Exists(log) AndAlso File.ReadAllLines(log).Length = 2), "two plays")
        Finally
            Environment.SetEnvironmentVariable("STANDIN_LOG", Nothing)
        End Try
        Dim played = "player " & form.ListBox2.Items(1).Replace("\", "/")
        Check(File.ReadAllLines(log).SequenceEqual({played, played}), "the player got the selected clip each time, not " & String.Join(" | ", File.ReadAllLines(log)))
        Check(Ui.Boxes.Count = boxes, "no message")
    End Sub
End Module
