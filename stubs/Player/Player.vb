' Stand-in for the media player associated with audio and video files: plays the clip given as its
' one argument by decoding all of it with Debian's ffmpeg to nowhere, the program's Windows path made
' a Unix one. Prints "player <file>", and where the STANDIN_LOG setting (an environment variable)
' names a file, adds the line to it too. Exits with ffmpeg's exit code.
Module Player
    Function Main(args As String()) As Integer
        Dim clip = args(0).Replace("\", "/")
        Dim line = "player " & clip
        Console.WriteLine(line)
        Dim log = Environment.GetEnvironmentVariable("STANDIN_LOG")
        If log <> "" Then IO.File.AppendAllText(log, line & vbLf)
        Dim ffmpeg = Process.Start(New ProcessStartInfo("ffmpeg", "-v error -i """ & clip & """ -f null -") With {.UseShellExecute = False})
        ffmpeg.WaitForExit()
        Return ffmpeg.ExitCode
    End Function
End Module
