' Drives Form1 as a user would: opens it as the program does, and answers the message boxes and
' file dialogs that a job raises, from a timer that ticks while they are shown.
Imports System.Reflection

Module Ui
    ''' <summary>Message boxes whose text holds the key are answered with that button; others get
    ''' OK, or No where there is no OK.</summary>
    Public ReadOnly Answers As New Dictionary(Of String, DialogResult)
    ''' <summary>The texts of the message boxes shown since the form opened.</summary>
    Public ReadOnly Boxes As New List(Of String)
    ''' <summary>What is typed into the next file dialog's name box, or chosen in a folder dialog;
    ''' Nothing cancels the dialog.</summary>
    Public Choice As String
    Private WithEvents Clicker As New Timer With {.Interval = 100}

    Function Open() As Form1
        Answers.Clear()
        Boxes.Clear()
        Clicker.Start()
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    ''' <summary>Opens the window with the PDFs listed and out\ in the work folder chosen for output.</summary>
    Function OpenWith(ParamArray pdfs As String()) As Form1
        Dim form = Open()
        AddPdfs(form, pdfs)
        SaveTo(form, Path.Combine(Work, "out"))
        Return form
    End Function

    ''' <summary>Adds the PDFs through the file dialog of 添加Pdf文件.</summary>
    Sub AddPdfs(form As Form1, ParamArray files As String())
        Choice = String.Join(" ", files.Select(Function(file) """" & file & """"))
        form.CmdAddPdfFiles.PerformClick()
    End Sub

    ''' <summary>Chooses the output folder through the folder dialog of 保存目录.</summary>
    Sub SaveTo(form As Form1, folder As String)
        Directory.CreateDirectory(folder)
        Choice = folder
        form.CmdSaveDir.PerformClick()
    End Sub

    ''' <summary>Raises a control's event as the user's mouse would (OnClick, OnDoubleClick, OnMouseUp).</summary>
    Sub Raise(control As Control, handler As String, Optional args As EventArgs = Nothing)
        GetType(Control).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {If(args, EventArgs.Empty)})
    End Sub

    Sub CloseAll()
        Answers("关闭程序") = DialogResult.OK
        For Each shown In Application.OpenForms.Cast(Of Form).ToList()
            shown.Close()
        Next
        Clicker.Stop()
    End Sub

    Function Field(owner As Object, name As String) As Object
        Dim type = owner.GetType()
        While type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance) Is Nothing
            type = type.BaseType
        End While
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function

    Private Sub Clicker_Tick(sender As Object, e As EventArgs) Handles Clicker.Tick
        For Each shown In Application.OpenForms.Cast(Of Form).ToList()
            Select Case shown.GetType().Name
                Case "MessageBoxForm"
                    Dim buttons = CType(Field(shown, "buttons"), Button())?.Where(Function(b) b IsNot Nothing)
                    Dim text = CStr(Field(shown, "msgbox_text"))
                    Dim wanted = Answers.Where(Function(a) text.Contains(a.Key)).Select(Function(a) a.Value.ToString()).FirstOrDefault()
                    Dim button = buttons?.FirstOrDefault(Function(b) b.Text.Replace("&", "") = If(buttons.Any(Function(b2) b2.Text = wanted), wanted, If(buttons.Any(Function(b2) b2.Text = "OK"), "OK", "No")))
                    ' A box is answered once, when its buttons are there.
                    If button Is Nothing OrElse shown.DialogResult <> DialogResult.None Then Continue For
                    Boxes.Add(text)
                    button.PerformClick()
                Case "DialogForm"
                    Dim dialog = Field(shown, "owner")
                    If Choice Is Nothing Then
                        CType(Field(dialog, "cancelButton"), Button).PerformClick()
                    ElseIf TypeOf dialog Is FileDialog Then
                        CType(Field(dialog, "fileNameComboBox"), ComboBox).Text = Choice
                        CType(Field(dialog, "openSaveButton"), Button).PerformClick()
                    Else
                        CType(dialog, FolderBrowserDialog).SelectedPath = Choice
                        CType(Field(dialog, "okButton"), Button).PerformClick()
                    End If
            End Select
        Next
    End Sub
End Module
