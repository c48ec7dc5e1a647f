' J5: video extracted from RichMedia annotations, and from Screen annotations of the PDF listed after
' them through the fallback extractor, numbered from 000001, then merged.
Module VideoTests
    Public Sub RichMediaAndScreenVideosMerged()
        ' The merge check below expects about 3 s, which is the sum of the 1 and 2 passed here.
        Dim videos = {Video("a.mp4", 1), Video("b.mp4", 2)}
        Dim rich As New TestPdf()
        rich.AddPage({rich.RichMedia(videos(0), "video/mp4", 100, 100)})
        rich.AddPage({rich.RichMedia(videos(1), "video/mp4", 100, 100)})
        Dim richBook = rich.Save("rich.pdf")
        Dim screen As New TestPdf()
        screen.AddPage({screen.Screen(videos(0), "video/mp4", 100, 100), screen.Screen(videos(1), "video/mp4", 300, 100)})
        ' Two PDFs are listed: the RichMedia one first, then the Screen one that the fallback
        ' extractor handles.
        Dim form = OpenWith(richBook, screen.Save("screen.pdf"))
        form.OptVedio.Checked = True
        form.CmdExtract.PerformClick()
        ' RichMedia clips are named by page and by their order on that page. With one clip per
        ' page, this gives 第1页_第1个 and 第2页_第1个.
        Check(Files(Path.Combine(Work, "out", "rich")).SequenceEqual({"第1页_第1个.mp4", "第2页_第1个.mp4"}), "RichMedia videos named by page, not " & String.Join(" ", Files(Path.Combine(Work, "out", "rich"))))
        Check(SameBytes(Path.Combine(Work, "out", "rich", "第2页_第1个.mp4"), videos(1)), "the second video's bytes")
        Check(Files(Path.Combine(Work, "out", "screen")).SequenceEqual({"000001.mp4", "000002.mp4"}), "the second PDF's Screen videos numbered from 000001, not " & String.Join(" ", Files(Path.Combine(Work, "out", "screen"))))
        Check(SameBytes(Path.Combine(Work, "out", "screen", "000001.mp4"), videos(0)), "the first video's bytes")
        ' A separate merged folder keeps the merged outputs apart from the per-clip files that
        ' were just checked.
        SaveTo(form, Path.Combine(Work, "merged"))
        form.ChMerge.Checked = True
        form.CmdExtract.PerformClick()
        For Each book In {"rich", "screen"}
            Dim merged = Duration(Path.Combine(Work, "merged", book & ".mp4"))
            ' A tolerance of 0.3 s allows for slight differences in the merged video's measured
            ' length.
            Check(Math.Abs(merged - 3) < 0.3, book & " merged into one video as long as both, not " & merged)
        Next
    End Sub

    Public Sub UnsponsoredTakesTenVideosAPdf()
        Dim video1 = Video("a.mp4", 0.5)
        Dim pdf As New TestPdf()
        ' Twelve copies of one clip are placed 40 units apart, from x 20 to x 460, so their
        ' 20-unit rectangles never overlap.
        pdf.AddPage(Enumerable.Range(0, 12).Select(Function(i) pdf.Screen(video1, "video/mp4", 20 + 40 * i, 500)))
        Dim form = OpenWith(pdf.Save("book.pdf"))
        form.OptVedio.Checked = True
        form.CmdExtract.PerformClick()
        ' An unsponsored run is held to 10 videos per PDF, so 2 of the 12 are left out.
        Check(Files(Path.Combine(Work, "out", "book")).Length = 10, "10 of the 12 videos, not " & Files(Path.Combine(Work, "out", "book")).Length)
    End Sub
End Module
