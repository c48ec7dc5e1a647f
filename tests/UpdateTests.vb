' J10: a newer version on the update server enables 检查更新, whose click downloads the update
' package and hands it to explorer.exe; 提取 unsponsored starts the same download; a double-click
' on 主页 hands the home page to explorer.exe (the stand-ins report to the STANDIN_LOG file).
Imports System.Net.Sockets

Module UpdateTests
    Public Sub NewerVersionDownloadedAndHomePage()
        Dim top = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Dim served = Path.Combine(top, "stubs", "Server", "www", "downs")
        Dim newer = Path.Combine(Work, "www", "downs")
        Directory.CreateDirectory(newer)
        File.WriteAllLines(Path.Combine(newer, "DCPdfAudioExtractor.txt"), {"053"}.Concat(File.ReadAllLines(Path.Combine(served, "DCPdfAudioExtractor.txt")).Skip(1)))
        File.Copy(Path.Combine(served, "DCPdfAudioExtractorUpdate.rar"), Path.Combine(newer, "DCPdfAudioExtractorUpdate.rar"))
        Dim server = Process.Start("mono", """" & Path.Combine(top, "stubs", "bin", "Server.exe") & """ 8766 """ & Path.Combine(Work, "www") & """")
        Dim log = Path.Combine(Work, "explorer.txt")
        Dim settings = {Environment.GetEnvironmentVariable("DOWNLOAD_SERVER"), Environment.GetEnvironmentVariable("STANDIN_LOG")}
        Environment.SetEnvironmentVariable("DOWNLOAD_SERVER", "http://127.0.0.1:8766")
        Environment.SetEnvironmentVariable("STANDIN_LOG", log)
        Try
            For wait = 1 To 50
                Try
                    Using New TcpClient("127.0.0.1", 8766)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
            Dim form = Ui.Open()
            Check(form.LUpdate.Enabled AndAlso form.Text.EndsWith("您有更新版本，须先更新后使用！"), "检查更新 enabled, with the notice in the title")
            Dim package = Path.Combine(Login.AppPath, "DCPdfAudioExtractorUpdate.rar")
            Raise(form.LUpdate, "OnClick")
            Check(SameBytes(package, Path.Combine(served, "DCPdfAudioExtractorUpdate.rar")), "the update package downloaded")
            Check(Eventually(Function() File.ReadAllText(log).Contains("explorer /select," & Login.AppPath & "\DCPdfAudioExtractorUpdate.rar")), "the package handed to explorer.exe")
            Check(Boxes.Any(Function(box) box.StartsWith("升级文件包下载完毕！")), "asked to update now")
            File.Delete(package)
            form.CmdExtract.PerformClick()
            Check(Boxes.Contains("您有更新版本，需立即更新方能继续使用。") AndAlso File.Exists(package), "提取 says so and downloads the package")
            Raise(form.LHome, "OnDoubleClick")
            Check(Eventually(Function() File.ReadAllLines(log).Last() = "explorer http://www.soft-vendor.example"), "the home page handed to explorer.exe")
            File.Delete(Path.Combine(newer, "DCPdfAudioExtractorUpdate.rar"))
            Raise(form.LUpdate, "OnClick")
            Check(Boxes.Last() = "升级文件包下载失败，请稍候重试！", "a package the server lacks reported as not downloaded, not " & Boxes.Last())
        Finally
            server.Kill()
            Environment.SetEnvironmentVariable("DOWNLOAD_SERVER", settings(0))
            Environment.SetEnvironmentVariable("STANDIN_LOG", settings(1))
        End Try
    End Sub
End Module
