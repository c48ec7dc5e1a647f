' Stand-in for CutMedia.dll, the program's copy of ffmpeg: hands its arguments to Debian's ffmpeg,
' with the program's Windows paths made Unix ones, also inside the list file of "-f concat -i".
Imports System.IO

Module CutMedia
    Function Main(args As String()) As Integer
        Dim unixArgs = args.Select(Function(arg) arg.Replace("\", "/")).ToArray()
        Dim concat = Array.IndexOf(unixArgs, "concat")
        If concat >= 0 Then
            Dim list = unixArgs(Array.IndexOf(unixArgs, "-i", concat) + 1)
            File.WriteAllText(list, File.ReadAllText(list).Replace("\", "/"))
        End If
        Dim quoted = unixArgs.Select(Function(arg) """" & arg.Replace("""", "\""") & """")
        Dim ffmpeg = Process.Start(New ProcessStartInfo("ffmpeg", String.Join(" ", quoted)) With {.UseShellExecute = False})
        ffmpeg.WaitForExit()
        Return ffmpeg.ExitCode
    End Function
End Module
