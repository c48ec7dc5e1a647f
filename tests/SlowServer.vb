' Serves a copy of the download server stand-in's files on 127.0.0.1:8767 as a slow line would, 8 KiB
' every 0.1 s, for downloads that take a few seconds; DOWNLOAD_SERVER names it until it is disposed.
Imports System.Net

Class SlowServer
    Implements IDisposable
    ''' <summary>The served downs folder, for the test to change.</summary>
    Public ReadOnly Downs As String = Path.Combine(Work, "www", "downs")
    Private ReadOnly Listener As New HttpListener()
    Private ReadOnly Setting As String = Environment.GetEnvironmentVariable("DOWNLOAD_SERVER")

    Sub New()
        Directory.CreateDirectory(Downs)
        For Each file In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "Server", "www", "downs"))
            IO.File.Copy(file, Path.Combine(Downs, Path.GetFileName(file)))
        Next
        Listener.Prefixes.Add("http://127.0.0.1:8767/")
        Listener.Start()
        Call New Threading.Thread(AddressOf Serve) With {.IsBackground = True}.Start()
        Environment.SetEnvironmentVariable("DOWNLOAD_SERVER", "http://127.0.0.1:8767")
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim context = Listener.GetContext()
                Dim file = Path.Combine(Work, "www", context.Request.Url.AbsolutePath.TrimStart("/"c))
                If IO.File.Exists(file) Then
                    Dim data = IO.File.ReadAllBytes(file)
                    context.Response.ContentLength64 = data.Length
                    For offset = 0 To data.Length - 1 Step 8192
                        context.Response.OutputStream.Write(data, offset, Math.Min(8192, data.Length - offset))
                        Threading.Thread.Sleep(100)
                    Next
                Else
                    context.Response.StatusCode = 404
                End If
                context.Response.Close()
            Loop
        Catch ex As Exception When Not Listener.IsListening
            ' Disposed.
        End Try
    End Sub

    ''' <summary>Makes the served CutMedia.dll 200 KB longer, so that its download takes over 2 s.</summary>
    Sub Lengthen()
        Dim file = Path.Combine(Downs, "CutMedia.dll")
        IO.File.WriteAllBytes(file, IO.File.ReadAllBytes(file).Concat(New Byte(200000) {}).ToArray())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Stop()
        Environment.SetEnvironmentVariable("DOWNLOAD_SERVER", Setting)
    End Sub
End Class
