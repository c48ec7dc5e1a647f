' J4: audio extracted from Screen (rendition) and RichMedia annotations, else through the fallback
' extractor, then converted to mp3 and merged, behind the unsponsored prompt (answered No).
Module AudioTests
    Public Sub ScreenClipsInEachNamingMode()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 1, 700)}
        Dim form = Ui.Open()
        AddPdfs(form, ScreenBook("book.pdf", clips))
        ' Each mode writes to its own folder (out0, out1, out2) through SaveTo, so runs never mix.
        ' The i-th name of expected(mode) is in ordinal order, as Files sorts, and is paired with
        ' clips(i), so the checks below also fix which clip each name receives.
        Dim expected = {({"Page1_001.mp3", "Page1_002.mp3", "Page2_001.mp3"}), ({"001_Page1.mp3", "002_Page1.mp3", "003_Page2.mp3"}), ({"第1页_(12,17)_1.mp3", "第1页_(50,50)_2.mp3", "第2页_(75,25)_3.mp3"})}
        For mode = 0 To 2
            SaveTo(form, Path.Combine(Work, "out" & mode))
            form.CmbName.SelectedIndex = mode
            form.CmdExtract.PerformClick()
            Dim folder = Path.Combine(Work, "out" & mode, "book")
            ' Files sorts names ordinally and returns an empty array for a missing folder, so
            ' SequenceEqual checks the full set of names and that nothing extra was written.
            Check(Files(folder).SequenceEqual(expected(mode)), "mode " & mode & " names " & String.Join(" ", expected(mode)) & ", not " & String.Join(" ", Files(folder)))
            For i = 0 To 2
                Check(SameBytes(Path.Combine(folder, expected(mode)(i)), clips(i)), expected(mode)(i) & " holds " & clips(i))
            Next
        Next
        ' Boxes keeps every message shown in this test across all three clicks, so exactly three
        ' matches means one unsponsored prompt per extraction.
        Check(Boxes.Where(Function(box) box.Contains("未赞助版")).Count() = 3, "the unsponsored prompt before each extraction")
    End Sub

    ''' <summary>
    ''' RichMedia clips are expected under a name built from page, position and a counter that
    ''' restarts at 1 on each page, with a .mpa extension even though the source clips are mp3.
    ''' </summary>
    Public Sub RichMediaClips()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500)}
        Dim pdf As New TestPdf()
        pdf.AddPage({pdf.RichMedia(clips(0), "audio/mpeg", 300, 400)})
        pdf.AddPage({pdf.RichMedia(clips(1), "audio/mpeg", 60, 600)})
        Dim form = OpenWith(pdf.Save("book.pdf"))
        form.CmdExtract.PerformClick()
        Dim folder = Path.Combine(Work, "out", "book")
        Check(Files(folder).SequenceEqual({"第1页_5050_1.mpa", "第2页_2510_1.mpa"}), "clips named by page and position, not " & String.Join(" ", Files(folder)))
        Check(SameBytes(Path.Combine(folder, "第1页_5050_1.mpa"), clips(0)) AndAlso SameBytes(Path.Combine(folder, "第2页_2510_1.mpa"), clips(1)), "the clips' bytes")
    End Sub

    ''' <summary>
    ''' The clips are plain attachments, so extraction goes through the fallback extractor. Without
    ''' ChOrder the clips are numbered across the whole book. With ChOrder they are named by page
    ''' and by index within the page. The second run uses a new folder, so both name sets can be
    ''' checked on their own.
    ''' </summary>
    Public Sub FallbackExtractorWithAndWithoutOrderPerPage()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 1, 700)}
        Dim pdf As New TestPdf()
        pdf.AddPage({pdf.Attachment(clips(0), "audio/mpeg")})
        pdf.AddPage({pdf.Attachment(clips(1), "audio/mpeg"), pdf.Attachment(clips(2), "audio/mpeg")})
        Dim form = OpenWith(pdf.Save("book.pdf"))
        form.CmdExtract.PerformClick()
        Dim folder = Path.Combine(Work, "out", "book")
        Check(Files(folder).SequenceEqual({"000001.mpa", "000002.mpa", "000003.mpa"}), "numbered clips, not " & String.Join(" ", Files(folder)))
        ' clips(2) is the second attachment on page 2, so it must come last in either naming
        ' scheme.
        Check(SameBytes(Path.Combine(folder, "000003.mpa"), clips(2)), "the third clip's bytes")
        form.ChOrder.Checked = True
        SaveTo(form, Path.Combine(Work, "ordered"))
        form.CmdExtract.PerformClick()
        folder = Path.Combine(Work, "ordered", "book")
        Check(Files(folder).SequenceEqual({"第1页_第1个.mpa", "第2页_第1个.mpa", "第2页_第2个.mpa"}), "clips named by page, not " & String.Join(" ", Files(folder)))
        Check(SameBytes(Path.Combine(folder, "第2页_第2个.mpa"), clips(2)), "the third clip's bytes")
    End Sub

    ''' <summary>
    ''' Twelve Screen annotations share one clip and one row, with x running from 20 to 460 in steps
    ''' of 40. The unsponsored build is expected to stop at ten.
    ''' </summary>
    Public Sub UnsponsoredTakesTenClipsAPdf()
        Dim clip1 = Clip("a.mp3", 0.5)
        Dim pdf As New TestPdf()
        pdf.AddPage(Enumerable.Range(0, 12).Select(Function(i) pdf.Screen(clip1, "audio/mpeg", 20 + 40 * i, 500)))
        Dim form = OpenWith(pdf.Save("book.pdf"))
        form.CmdExtract.PerformClick()
        Check(Files(Path.Combine(Work, "out", "book")).Length = 10, "10 of the 12 clips, not " & Files(Path.Combine(Work, "out", "book")).Length)
    End Sub

    ''' <summary>
    ''' Mode 1 with ChToMp3 must leave only .mp3 files, with no .mpa beside them. The second clip
    ''' lasts 2 s, so its length is checked within 0.2 s after conversion.
    ''' </summary>
    Public Sub ConvertedToMp3()
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 2, 500)}
        Dim pdf As New TestPdf()
        pdf.AddPage({pdf.RichMedia(clips(0), "audio/mpeg", 300, 400), pdf.RichMedia(clips(1), "audio/mpeg", 60, 600)})
        Dim form = OpenWith(pdf.Save("book.pdf"))
        form.CmbName.SelectedIndex = 1
        form.ChToMp3.Checked = True
        form.CmdExtract.PerformClick()
        Dim folder = Path.Combine(Work, "out", "book")
        Check(Files(folder).SequenceEqual({"000001.mp3", "000002.mp3"}), "mp3 files only, not " & String.Join(" ", Files(folder)))
        Check(Math.Abs(Duration(Path.Combine(folder, "000002.mp3")) - 2) < 0.2, "the second clip's length")
    End Sub

    ''' <summary>Each merge first downloads CutMedia.dll again, here over a few seconds.</summary>
    Public Sub MergedWithAndWithoutSilence()
        ' Lengthen makes the served CutMedia.dll slow enough to take seconds. SameBytes then
        ' proves the merge waited for the whole file. Boxes is joined into the failure text to
        ' show what went wrong.
        Dim clips = {Clip("a.mp3", 1, 300), Clip("b.mp3", 2, 500)}
        Dim pdf As New TestPdf()
        pdf.AddPage({pdf.Screen(clips(0), "audio/mpeg", 300, 400), pdf.Screen(clips(1), "audio/mpeg", 60, 600)})
        Using server As New SlowServer()
            server.Lengthen()
            Dim form = OpenWith(pdf.Save("book.pdf"))
            form.ChMerge.Checked = True
            form.ChMute.Checked = False
            form.CmdExtract.PerformClick()
            Check(SameBytes(Path.Combine(Login.AppPath, "CutMedia.dll"), Path.Combine(server.Downs, "CutMedia.dll")), "CutMedia.dll downloaded whole, not " & String.Join(" | ", Boxes))
            Dim merged = Duration(Path.Combine(Work, "out", "book.mpa"))
            ' The clips last 1 s and 2 s, so the merge should last about 3 s.
            Check(Math.Abs(merged - 3) < 0.2, "one file as long as both clips, not " & merged)
            SaveTo(form, Path.Combine(Work, "muted"))
            form.ChMute.Checked = True
            form.CmbMute.SelectedIndex = 1
            form.CmdExtract.PerformClick()
            Dim muted = Duration(Path.Combine(Work, "muted", "book.mpa"))
            ' CmbMute index 1 adds one second after each of the two clips, so the merge must grow
            ' by at least 2 × 1 s, less a 0.2 s tolerance.
            Check(muted - merged > 2 * 1 - 0.2, "a second of silence after each clip, not " & muted)
        End Using
    End Sub

    ''' <summary>An extractor older than the update server's is downloaded before extracting, its
    ''' progress measured on its own file.</summary>
    Public Sub OutdatedExtractorDownloadedFirst()
        Dim extractor = Path.Combine(Login.AppPath, "Bytescout.PDFExtractor.dll")
        Using server As New SlowServer()
            Dim versions = Path.Combine(server.Downs, "DCPdfAudioExtractor.txt")
            Dim lines = File.ReadAllLines(versions)
            lines(3) = "2.0.0.0|Bytescout.PDFExtractor.dll|Bytescout.PDFExtractor.dll|" & New FileInfo(extractor).Length \ 1024
            File.WriteAllLines(versions, lines)
            File.Copy(extractor, Path.Combine(server.Downs, "Bytescout.PDFExtractor.dll"))
            Dim form = OpenWith(ScreenBook("book.pdf", {Clip("a.mp3", 1, 300), Clip("b.mp3", 1, 500), Clip("c.mp3", 1, 700)}))
            Try
                form.CmdExtract.PerformClick()
                Check(Boxes.Contains("资源文件下载成功！") AndAlso SameBytes(extractor, Path.Combine(server.Downs, "Bytescout.PDFExtractor.dll")), "the extractor downloaded")
                ' Val reads the number after the last "..." in the window title (0 if there is
                ' none). The number must not exceed 100.
                Check(Val(form.Text.Substring(form.Text.LastIndexOf("...") + 3)) <= 100, "the download's progress on its file, not " & form.Text)
                Check(Files(Path.Combine(Work, "out", "book")).Length = 3, "the clips extracted after it")
            Finally
                ' If the run left no extractor in place, its .bak copy is restored. The .bak is
                ' then deleted either way, so later tests start from the installed file.
                If Not File.Exists(extractor) Then File.Copy(extractor & ".bak", extractor)
                File.Delete(extractor & ".bak")
            End Try
        End Using
    End Sub
End Module
