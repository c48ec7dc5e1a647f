' J11: closing asks; Cancel keeps the window (and a sponsor's login), OK closes it and removes the temp
' folder once empty.
Module CloseTests
    Public Sub CloseAsksFirst()
        Dim form = Ui.Open()
        Answers("关闭程序") = DialogResult.Cancel
        Login.HasLogin = True
        Login.LoginOutUrl = "http://www.vendor.example/kma/downs/AutoReg/Loginout.php?LoginOut=on"
        Try
            form.Close()
        Finally
            Login.HasLogin = False
        End Try
        Check(form.Visible AndAlso Boxes.Contains("关闭程序？"), "the window kept on Cancel")
        Check(Not form.WB.DocumentText.Contains("Username"), "no logout sent on Cancel")
        Dim temp = CStr(Field(form, "TmpPath"))
        For Each file In Directory.GetFiles(temp)
            IO.File.Delete(file)
        Next
        Answers("关闭程序") = DialogResult.OK
        form.Close()
        Check(form.IsDisposed AndAlso Not Directory.Exists(temp), "the window closed on OK, the empty temp folder removed")
    End Sub
End Module
