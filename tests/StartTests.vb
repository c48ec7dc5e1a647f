Module StartTests
    Public Sub FormLoadRestoresSettings()
        Dim form = Ui.Open()
        For Each n In {"a", "b", "c"}
            File.WriteAllText(Path.Combine(Work, n & ".pdf"), "x")
        Next
        Console.WriteLine(form.CmdAddPdfFiles.CanSelect & " " & form.Visible & " " & form.CmdAddPdfFiles.Enabled)
        Ui.Choice = """" & Path.Combine(Work, "a.pdf") & """ """ & Path.Combine(Work, "b.pdf") & """"
        form.CmdAddPdfFiles.PerformClick()
        Console.WriteLine("fn=" & form.FileOpen.FileName & " n=" & form.FileOpen.FileNames.Length)
        Console.WriteLine(String.Join("|", form.ListBox1.Items.Cast(Of String)) & " " & form.Stb.Text)
        Console.WriteLine(String.Join(vbLf, Ui.Boxes))
    End Sub
End Module
