' J7: custom merge of the clips extracted before: one PDF's clips loaded into list 2 and merged,
' with silence between them when asked; every PDF with 合并所有, the clip folders removed when asked.
Module MergeTests
    Public Sub OnePdfWithSilenceThenAllRemovingClips()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 2, 700)}
        Dim books = {ScreenBook("one.pdf", clips), ScreenBook("two.pdf", clips)}
        Dim form = OpenWith(books)
        form.CmdExtract.PerformClick()
        form.OptMerge.Checked = True
        form.ListBox1.SelectedIndex = 1
        Raise(form.ListBox1, "OnDoubleClick")
        Check(form.ListBox2.Items.Count = 3 AndAlso form.SSTab.SelectedTab Is form.TabPage2, "two.pdf's clips loaded into list 2")
        form.ChMute.Checked = True
        form.CmbMute.SelectedIndex = 1
        form.CmdMerge.PerformClick()
        Dim merged = Duration(Path.Combine(Work, "out", "two.mp3"))
        Check(Math.Abs(merged - (4 + 3 * 1)) < 0.3, "two.mp3 as long as its clips and a second of silence after each, not " & merged)
        Check(Not File.Exists(Path.Combine(Work, "out", "one.mp3")), "only the selected PDF merged")
        form.ChMute.Checked = False
        form.ChMergeAll.Checked = True
        form.ChDel.Checked = True
        form.CmdMerge.PerformClick()
        For Each book In {"one", "two"}
            merged = Duration(Path.Combine(Work, "out", book & ".mp3"))
            Check(Math.Abs(merged - 4) < 0.3, book & ".mp3 as long as its clips, not " & merged)
            Check(Not Directory.Exists(Path.Combine(Work, "out", book)), book & "'s clip folder removed")
        Next
    End Sub
End Module
