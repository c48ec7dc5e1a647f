' Stand-in for Adobe Acrobat. "Acrobat.exe file.pdf" opens the PDF and, as a user clicking each
' speaker in turn would, plays each audio clip of it in page order: the clip being played is
' written into %TEMP% as Acr<n>tmp.mp3, one at a time with a pause, then it ends.
' "Acrobat.exe /install" registers its folder under App Paths, as an installation would.
Imports System.IO
Imports System.Threading
Imports Bytescout.PDFExtractor
Imports Microsoft.Win32

Module Acrobat
    Sub Main(args As String())
        If args(0) = "/install" Then
            Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\Acrobat.exe", "Path", AppDomain.CurrentDomain.BaseDirectory)
            Return
        End If
        Dim temp = Environment.GetEnvironmentVariable("TEMP")
        Using pdf As New MultimediaExtractor()
            pdf.LoadDocumentFromFile(args(0).Replace("\", "/"))
            Dim playing = pdf.GetFirstAudio(), n = 0
            While playing
                pdf.SaveCurrentAudioToFile(Path.Combine(temp, "Acr.part"))
                File.Move(Path.Combine(temp, "Acr.part"), Path.Combine(temp, "Acr" & n & "tmp.mp3"))
                Thread.Sleep(1000)
                playing = pdf.GetNextAudio()
                n += 1
            End While
        End Using
    End Sub
End Module
