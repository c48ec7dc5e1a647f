' J12: 赞助 opens the sponsor dialog; its price follows the type and computer count, an empty user
' name is refused before anything is sent, the sponsor server stand-in refuses the login, and the
' program stays unsponsored.
Module SponsorTests
    Public Sub LoginRefusedStaysUnsponsored()
        Dim form = Ui.Open()
        Dim price = "", unsent = "", refused = ""
        Dim driver As New Timer With {.Interval = 100}
        AddHandler driver.Tick,
            Sub()
                Dim dialog = Application.OpenForms.OfType(Of RegLogin)().FirstOrDefault()
                If dialog Is Nothing OrElse Not dialog.Visible Then Return
                driver.Stop()
                Try
                    dialog.CmbType.SelectedIndex = 2
                    dialog.NRegNum.Value = 2
                    price = dialog.LChargeNum.Text
                    Dim status = dialog.LPrice.Text
                    dialog.TUser.Text = ""
                    dialog.CmdLogin.PerformClick()
                    unsent = If(dialog.LPrice.Text = status, "unsent", dialog.LPrice.Text)
                    dialog.TUser.Text = "tester"
                    dialog.TPWD.Text = "secret1"
                    dialog.CmdLogin.PerformClick()
                    refused = dialog.LPrice.Text
                Finally
                    dialog.Close()
                End Try
            End Sub
        driver.Start()
        form.CmdReg.PerformClick()
        Check(price = "536", "月卡 for 2 computers is 536, not " & price)
        Check(Boxes.Contains("请填写用户名！") AndAlso unsent = "unsent", "an empty user name refused, nothing sent: " & unsent)
        Check(refused.StartsWith("状态：登录失败！用户名或密码错误！"), "the login refused, not " & refused)
        Check(form.CmdReg.Enabled AndAlso form.CmdReg.Text <> "已赞助", "赞助 still enabled, unsponsored")
    End Sub
End Module
