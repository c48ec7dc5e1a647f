' Stand-in for Windows Explorer: prints what it was asked to open or select, and ends. Where the
' STANDIN_LOG setting (an environment variable) names a file, the line is added to it too.
Module Explorer
    Sub Main()
        Dim line = "explorer " & String.Join(" ", Environment.GetCommandLineArgs().Skip(1))
        Console.WriteLine(line)
        Dim log = Environment.GetEnvironmentVariable("STANDIN_LOG")
        If log <> "" Then IO.File.AppendAllText(log, line & vbLf)
    End Sub
End Module
