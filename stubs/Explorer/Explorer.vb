' Stand-in for Windows Explorer: prints what it was asked to open or select, and ends. Where the
' STANDIN_LOG setting (an environment variable) names a file, the line is added to it too.
Module Explorer
    Sub Main()
        Dim line = "explorer " & String.Join(" ", Environment.GetCommandLineArgs().Skip(1))
        Console.WriteLine(line)
        If Environment.GetEnvironmentVariable("STANDIN_LOG") <> "" Then IO.File.AppendAllText(Environment.GetEnvironmentVariable("STANDIN_LOG"), line & vbLf)
    End Sub
End Module
