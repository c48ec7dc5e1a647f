' Stand-in for Windows' shell-execute of Process.Start(fileName), which starts a program itself and
' opens any other file in the program associated with its type. Mono 6.8 tries to run the file
' itself, then gives up without reaching a desktop opener. This class takes src/'s Process name: a
' program (.exe) is started itself, any other file is handed to the player stand-in player.exe found
' on PATH, the file as its one argument.
Imports System.IO

Public Class Process
    Inherits System.Diagnostics.Process

    Public Overloads Shared Function Start(fileName As String) As Process
        Dim started As New Process()
        If String.Equals(Path.GetExtension(fileName), ".exe", StringComparison.OrdinalIgnoreCase) Then
            started.StartInfo = New ProcessStartInfo(fileName) With {.UseShellExecute = False}
        Else
            Dim player = Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator).Select(Function(folder) Path.Combine(folder, "player.exe")).FirstOrDefault(AddressOf File.Exists)
            ' ERROR_NO_ASSOCIATION: no program opens this type of file.
            If player Is Nothing Then Throw New System.ComponentModel.Win32Exception(1155)
            started.StartInfo = New ProcessStartInfo(player, """" & fileName & """") With {.UseShellExecute = False}
        End If
        started.Start()
        Return started
    End Function
End Class
