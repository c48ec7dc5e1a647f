' Stand-in for Windows' cmd.exe: "cmd /c program arguments" runs the program when it is found
' (on PATH, or by its path) and waits for it; else it says so, as cmd does, and fails.
Module Cmd
    Function Main(args As String()) As Integer
        If args.Length < 2 OrElse args(0).ToLower() <> "/c" Then Return 1
        Dim arguments = args.Skip(2).Select(Function(arg) """" & arg.Replace("""", "\""") & """")
        Try
            Dim program = Process.Start(New ProcessStartInfo(args(1).Replace("\", "/"), String.Join(" ", arguments)) With {.UseShellExecute = False})
            program.WaitForExit()
            Return program.ExitCode
        Catch ex As ComponentModel.Win32Exception
            Console.Error.WriteLine("'" & args(1) & "' is not recognized as an internal or external command.")
            Return 1
        End Try
    End Function
End Module
