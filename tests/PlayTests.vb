' J8: 播放 and a double-click on list 2 hand the selected clip to the default player. Under Mono
' 6.8 a file given to Process.Start never reaches a desktop opener (its shell-execute handler gives
' up after the first error), so here both take the program's own message.
Module PlayTests
    Public Sub NoPlayerGivesTheMessage()
        Dim book = ScreenBook("book.pdf", {Clip("a.mp3", 1, 300), Clip("b.mp3", 2, 500), Clip("c.mp3", 1, 700)})
        Dim form = OpenWith(book)
        form.CmdExtract.PerformClick()
        form.OptMerge.Checked = True
        form.ListBox1.SelectedIndex = 0
        Raise(form.ListBox1, "OnDoubleClick")
        Check(form.CmdPlay.Enabled, "播放 enabled for the loaded clips")
        form.ListBox2.SelectedIndex = 1
        form.CmdPlay.PerformClick()
        Raise(form.ListBox2, "OnDoubleClick")
        Check(Boxes.Where(Function(box) box.StartsWith("播放媒体的默认应用程序损坏或者未安装或者未指定")).Count() = 2, "the program's message for each try")
    End Sub
End Module
