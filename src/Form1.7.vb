' Handles the registration dialog, the mute toggle and clearing the file list for this form;
' Timer2 is paused while registering.
Imports Bytescout.PDFExtractor


Imports System.Runtime.InteropServices.Marshal


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    
    ' -----------------------三-------此段是赞助代码--  
    Private Sub CmdReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdReg.Click
        Timer2.Enabled = False
        ' Login results are reset before the dialog, so a stale result cannot mark the button.
        Login.RegNum = 0 : Login.VLD = False : Login.RegNumMode = False
        RegLogin.ShowDialog()
        If Login.VLD Or (Login.RegNumMode And Login.RegNum > 0) Then CmdReg.Text = "已赞助" : CmdReg.Enabled = False
        If Login.VLD And Login.RegType = 1 Then
            ' Timer2 resumes only for a valid type-1 registration; otherwise it stays off.
            Timer2.Enabled = True
            Exit Sub
        End If
    End Sub

    
#Region "很短的语句，，直接写在这了省事"


    Private Sub ChMute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChMute.CheckedChanged
        CmbMute.Enabled = ChMute.Checked
        ' Any change, checking or unchecking, reselects the fourth entry and clears ChToMp3.
        CmbMute.SelectedIndex = 3
        ChToMp3.Checked = False
    End Sub

    Private Sub ListBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListBox1.MouseUp
        ' Count And (comparison) is nonzero only when the list has items and the right button was
        ' released; Cancel is the default.
        If ListBox1.Items.Count And e.Button = MouseButtons.Right Then If MsgBox("清空文件列表？", MsgBoxStyle.OkCancel + vbQuestion + vbDefaultButton2, "消息") = vbOK Then ListBox1.Items.Clear()
    End Sub
#End Region
End Class
