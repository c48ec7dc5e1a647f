' J10: a newer version on the update server enables 检查更新, whose click downloads the update
' package and hands it to explorer.exe; 提取 unsponsored starts the same download; a double-click
' on 主页 hands the home page to explorer.exe (the stand-ins report to the STANDIN_LOG file).
Module UpdateTests
    Public Sub NewerVersionDownloadedAndHomePage()
        Dim log = Path.Combine(Work, "explorer.txt")
        Environment.SetEnvironmentVariable("STANDIN_LOG", log)
        Using server As New SlowServer()
            Dim versions = Path.Combine(server.Downs, "DCPdfAudioExtractor.txt")
            File.WriteAllLines(versions, {"053"}.Concat(File.ReadAllLines(versions).Skip(1)))
            Dim served = Path.Combine(server.Downs, "DCPdfAudioExtractorUpdate.rar")
            Try
                Dim form = Ui.Open()
                Check(form.LUpdate.Enabled AndAlso form.Text.EndsWith("您有更新版本，须先更新后使用！"), "检查更新 enabled, with the notice in the title")
                Dim package = Path.Combine(Login.AppPath, "DCPdfAudioExtractorUpdate.rar")
                Raise(form.LUpdate, "OnClick")
                Check(SameBytes(package, served), "the update package downloaded")
                Check(Eventually(Function() File.ReadAllText(log).Contains("explorer /select," & Login.AppPath & "\DCPdfAudioExtractorUpdate.rar")), "the package handed to explorer.exe")
                Check(Boxes.Any(Function(box) box.StartsWith("升级文件包下载完毕！")), "asked to update now")
                File.Delete(package)
                form.CmdExtract.PerformClick()
                Check(Boxes.Contains("您有更新版本，需立即更新方能继续使用。") AndAlso File.Exists(package), "提取 says so and downloads the package")
                Raise(form.LHome, "OnDoubleClick")
                Check(Eventually(Function() File.ReadAllLines(log).Last() = "explorer http://www.soft-vendor.example"), "the home page handed to explorer.exe")
                File.Delete(served)
                Raise(form.LUpdate, "OnClick")
                Check(Boxes.Last() = "升级文件包下载失败，请稍候重试！", "a package the server lacks reported as not downloaded, not " & Boxes.Last())
            Finally
                Environment.SetEnvironmentVariable("STANDIN_LOG", Nothing)
            End Try
        End Using
    End Sub
End Module
