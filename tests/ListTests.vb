' J2: the PDF list: added through the dialog (nothing on Cancel) and counted, selected entries removed,
' cleared.
Module ListTests
    ''' <summary>
    ''' The three files hold only a PDF header line. This test only lists the files and never
    ''' extracts them.
    ''' </summary>
    Public Sub AddDeleteAndClear()
        For Each name In {"a", "b", "c"}
            File.WriteAllText(Path.Combine(Work, name & ".pdf"), "%PDF-1.4")
        Next
        Dim form = Ui.Open()
        AddPdfs(form, Path.Combine(Work, "a.pdf"), Path.Combine(Work, "b.pdf"))
        AddPdfs(form, Path.Combine(Work, "c.pdf"))
        Check(form.ListBox1.Items.Count = 3 AndAlso form.Stb.Text = "文件数：3" AndAlso Boxes.Contains("有声PDF文件添加完毕！"), "three PDFs listed and counted")
        ' With Choice set to Nothing, the add dialog returns no files, which the next check treats
        ' as Cancel.
        Choice = Nothing
        form.CmdAddPdfFiles.PerformClick()
        Check(form.ListBox1.Items.Count = 3, "nothing added on Cancel")
        ' The selection is cleared first, so only index 1 (b.pdf) is selected when CmdDel runs.
        form.ListBox1.ClearSelected()
        form.ListBox1.SelectedIndex = 1
        form.CmdDel.PerformClick()
        Check(form.ListBox1.Items.Cast(Of String).SequenceEqual({Path.Combine(Work, "a.pdf"), Path.Combine(Work, "c.pdf")}) AndAlso form.Stb.Text = "文件数：2", "b.pdf removed")
        ' A right-button mouse-up over the list raises the clear prompt. The Answers entry for
        ' that prompt's text decides whether the list is kept or cleared.
        Dim rightClick As New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)
        Answers("清空文件列表") = DialogResult.Cancel
        Raise(form.ListBox1, "OnMouseUp", rightClick)
        Check(form.ListBox1.Items.Count = 2, "the list kept on Cancel")
        Answers("清空文件列表") = DialogResult.OK
        Raise(form.ListBox1, "OnMouseUp", rightClick)
        Check(form.ListBox1.Items.Count = 0, "the list cleared on OK")
    End Sub
End Module
