' Stand-in for WMI, which VB's GetObject cannot reach under Mono: GetObject("WinMgmts:") answers
' InstancesOf("Win32_Process") with the running processes, each described by its executable's file
' name; any other path goes on to VB's own GetObject and fails there as before.
Imports System.Runtime.InteropServices

Module WinMgmts
    Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
        If String.Equals(PathName, "WinMgmts:", StringComparison.OrdinalIgnoreCase) Then Return New WmiService()
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module

Public Class WmiService
    Public Function InstancesOf(strClass As String) As List(Of Win32_Process)
        If Not String.Equals(strClass, "Win32_Process", StringComparison.OrdinalIgnoreCase) Then Throw New COMException("Invalid class")
        Dim processes As New List(Of Win32_Process)
        For Each running In Process.GetProcesses()
            Try
                processes.Add(New Win32_Process With {.Description = running.ProcessName & ".exe"})
            Catch ex As InvalidOperationException
                ' It ended meanwhile.
            End Try
        Next
        Return processes
    End Function
End Class

Public Class Win32_Process
    Public Property Description As String
End Class
