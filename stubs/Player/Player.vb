' Stand-in for the default media player. Mono hands a file given to Process.Start to the program
' "xdg-open" found on PATH, under which name this one is put there: it reads the clip's duration
' with ffprobe, prints it and ends. Where the STANDIN_LOG setting (an environment variable) names a
' file, the line is added to it too.
Module Player
    Function Main(args As String()) As Integer
        Dim clip = args(0).Replace("\", "/")
        Dim ffprobe = Process.Start(New ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of csv=p=0 """ & clip & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim line = "play " & clip & " " & ffprobe.StandardOutput.ReadToEnd().Trim()
        ffprobe.WaitForExit()
        Console.WriteLine(line)
        If Environment.GetEnvironmentVariable("STANDIN_LOG") <> "" Then IO.File.AppendAllText(Environment.GetEnvironmentVariable("STANDIN_LOG"), line & vbLf)
        Return ffprobe.ExitCode
    End Function
End Module
