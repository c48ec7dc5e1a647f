' Stand-in for the Windows DLL functions that the program calls (kernel32, imagehlp, shlwapi,
' shell32, urlmon, wininet), which Mono cannot load: VB functions of the same names and signatures
' doing that work with .NET calls. Downloads go to the server that the DOWNLOAD_SERVER setting (an
' environment variable, such as http://127.0.0.1:8765) names, never to the hosts in the URLs.
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices

Module WinApi
    Private Const INET_E_RESOURCE_NOT_FOUND As Integer = &H800C0005

    ''' <summary>There are no 8.3 names here: the short path is the path itself, written into the
    ''' caller's buffer as the Windows call does. Returns its length, or the size needed.</summary>
    Function GetShortPathName(lpszLongPath As String, lpszShortPath As String, cchBuffer As Integer) As Integer
        If lpszLongPath.Length >= cchBuffer Then Return lpszLongPath.Length + 1
        Dim buffer = GCHandle.Alloc(lpszShortPath, GCHandleType.Pinned)
        Marshal.Copy(lpszLongPath.ToCharArray(), 0, buffer.AddrOfPinnedObject(), lpszLongPath.Length)
        buffer.Free()
        Return lpszLongPath.Length
    End Function

    ''' <summary>Creates every folder of DirPath up to its last backslash; nonzero on success.</summary>
    Function MakeSureDirectoryPathExists(DirPath As String) As Long
        Try
            Directory.CreateDirectory(Left(DirPath, InStrRev(DirPath, "\")))
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Function PathFileExists(pszPath As String) As Long
        Return If(File.Exists(pszPath) OrElse Directory.Exists(pszPath), 1, 0)
    End Function

    ''' <summary>Starts lpFile found in lpDirectory with the command line lpParameters, and returns at
    ''' once the program runs; more than 32 means it started.</summary>
    Function ShellExecute(hwnd As Long, lpOperation As String, lpFile As String, lpParameters As String, lpDirectory As String, nShowCmd As Long) As Long
        Dim started As System.Diagnostics.Process
        Try
            started = Process.Start(New ProcessStartInfo(Path.Combine(lpDirectory, lpFile), lpParameters) With {.WorkingDirectory = lpDirectory, .UseShellExecute = False})
        Catch ex As Exception
            Return 2
        End Try
        ' Windows returns once the process runs the program; Mono's child may not have loaded it yet.
        Try
            Do Until started.WaitForExit(10) OrElse started.ProcessName = Path.GetFileNameWithoutExtension(lpFile)
                started.Refresh()
            Loop
        Catch ex As InvalidOperationException
            ' It has ended already.
        End Try
        Return 42
    End Function

    ''' <summary>Downloads szURL into szFileName; 0 on success.</summary>
    Function URLDownloadToFile(pCaller As Integer, szURL As String, szFileName As String, dwReserved As Integer, lpfnCB As Integer) As Integer
        Dim server = Environment.GetEnvironmentVariable("DOWNLOAD_SERVER")
        If String.IsNullOrEmpty(server) Then Return INET_E_RESOURCE_NOT_FOUND
        Try
            Using client As New WebClient()
                client.DownloadFile(server & New Uri(szURL).PathAndQuery, szFileName)
            End Using
            Return 0
        Catch ex As Exception
            Return INET_E_RESOURCE_NOT_FOUND
        End Try
    End Function

    ''' <summary>WebClient keeps no cache of its own, so there is never an entry to delete.</summary>
    Function DeleteUrlCacheEntry(lpszUrlName As String) As Integer
        Return 0
    End Function
End Module
