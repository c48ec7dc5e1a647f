' J9: manual extraction through Adobe Acrobat (its stand-in plays each clip into %TEMP%): the
' clips copied as they play, then merged on uncheck with 提取后自动合并; a clip that can't be copied
' is waited for only until 手动提取 is unchecked.
Module ManualTests
    Public Sub ClipsCopiedAsAcrobatPlaysThem()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 2, 700)}
        Dim book = ScreenBook("book.pdf", clips)
        Dim form = Ui.Open()
        Ui.Choice = Nothing
        form.ChManmal.Checked = True
        Check(Boxes.Contains("先加载有声pdf文件列表！") AndAlso Not form.ChManmal.Checked, "a PDF asked for first")
        AddPdfs(form, book)
        SaveTo(form, Path.Combine(Work, "out"))
        Answers("确定要手动提取吗") = DialogResult.Yes
        form.ChManmal.Checked = True
        Dim folder = Path.Combine(Work, "out", "book")
        Check(Files(folder).SequenceEqual({"000000.mp3", "000001.mp3", "000002.mp3"}) AndAlso form.ListBox2.Items.Count = 3 AndAlso form.Stb.Text = "文件数：3", "three clips copied and listed, not " & String.Join(" ", Files(folder)))
        Check(Enumerable.Range(0, 3).All(Function(i) SameBytes(Path.Combine(folder, "00000" & i & ".mp3"), clips(i))), "the clips in the order played")
        form.ChManmal.Checked = False
        form.ChMerge.Checked = True
        form.ChManmal.Checked = True
        form.ChManmal.Checked = False
        Dim merged = Duration(Path.Combine(Work, "out", "book.mp3"))
        Check(Math.Abs(merged - (4 + 3 * 2)) < 0.3, "book.mp3 as long as the clips with 2 s of silence after each, not " & merged)
        form.ChMerge.Checked = False
        Directory.Delete(folder, True)
        File.WriteAllText(folder, "")
        ' Unchecks after 3 s; where the wait goes on, makes the copy possible 3 s later so that it ends.
        Dim copyable = False, clock As New Timer With {.Interval = 3000}
        AddHandler clock.Tick, Sub()
                                   If form.ChManmal.Checked Then form.ChManmal.Checked = False : Return
                                   clock.Stop()
                                   copyable = True
                                   File.Delete(folder)
                                   Directory.CreateDirectory(folder)
                               End Sub
        clock.Start()
        form.ChManmal.Checked = True
        clock.Stop()
        Check(Not copyable, "the wait ended on uncheck")
    End Sub
End Module
