' J7: custom merge of the clips extracted before: one PDF's clips loaded into list 2 in name order and
' merged, with silence between them when asked; every PDF with 合并所有, the clip folders removed when asked.
' Each merge first downloads CutMedia.dll again, here over a few seconds, the first time in place of a
' missing one.
Module MergeTests
    Public Sub OnePdfWithSilenceThenAllRemovingClips()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 2, 700)}
        ' two.pdf: eight clips on a page, placed so that neither the order they are saved in nor its
        ' reverse is name order.
        Dim two As New TestPdf()
        two.AddPage(Enumerable.Range(0, 8).Select(Function(k) two.Screen(clips(k Mod 3), "audio/mpeg", 60 * k + 50, {5, 2, 7, 1, 6, 3, 8, 4}(k) * 80)))
        Dim books = {ScreenBook("one.pdf", clips), two.Save("two.pdf")}
        Using server As New SlowServer()
            server.Lengthen()
            Dim form = OpenWith(books)
            form.CmdExtract.PerformClick()
            File.WriteAllText(Path.Combine(Work, "three.pdf"), "%PDF-1.4")
            AddPdfs(form, Path.Combine(Work, "three.pdf"))
            form.OptMerge.Checked = True
            form.ListBox1.ClearSelected()
            form.ListBox1.SelectedIndex = 1
            Raise(form.ListBox1, "OnDoubleClick")
            Dim loaded = form.ListBox2.Items.Cast(Of String)()
            Check(loaded.Count = 8 AndAlso form.SSTab.SelectedTab Is form.TabPage2, "two.pdf's clips loaded into list 2")
            Check(loaded.SequenceEqual(loaded.OrderBy(Function(clip) clip, StringComparer.OrdinalIgnoreCase)), "list 2 in name order, not " & String.Join(" ", loaded.Select(Function(clip) Path.GetFileName(clip))))
            form.ChMute.Checked = True
            form.CmbMute.SelectedIndex = 1
            File.Delete(Path.Combine(Login.AppPath, "CutMedia.dll"))
            form.CmdMerge.PerformClick()
            Check(SameBytes(Path.Combine(Login.AppPath, "CutMedia.dll"), Path.Combine(server.Downs, "CutMedia.dll")), "CutMedia.dll downloaded whole, not " & String.Join(" | ", Boxes))
            ' Each joined mp3 piece adds up to about 0.05 s of its encoder's padding.
            Dim merged = Duration(Path.Combine(Work, "out", "two.mp3"))
            Check(Math.Abs(merged - (10 + 8 * 1)) < 0.8, "two.mp3 as long as its clips and a second of silence after each, not " & merged)
            Check(Not File.Exists(Path.Combine(Work, "out", "one.mp3")), "only the selected PDF merged")
            form.ListBox1.ClearSelected()
            form.ListBox1.SelectedIndex = 2
            Raise(form.ListBox1, "OnDoubleClick")
            Check(form.ListBox2.Items.Count = 0, "no clips listed for three.pdf, which has none")
            form.ChMute.Checked = False
            form.ChMergeAll.Checked = True
            form.ChDel.Checked = True
            form.CmdMerge.PerformClick()
            For Each book In {"one", "two"}
                merged = Duration(Path.Combine(Work, "out", book & ".mp3"))
                Check(Math.Abs(merged - If(book = "one", 4, 10)) < 0.5, book & ".mp3 as long as its clips, not " & merged)
                Check(Not Directory.Exists(Path.Combine(Work, "out", book)), book & "'s clip folder removed")
            Next
        End Using
    End Sub
End Module
