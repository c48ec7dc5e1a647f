' J6: the images of each page saved in the chosen format, small or strip images and QR codes
' dropped when their filters are on.
Module ImageTests
    ''' <summary>
    ''' Each array of bitmaps becomes one page with no annotations. OptPics switches the form to
    ''' image extraction before the test clicks.
    ''' </summary>
    Private Function ImageBook(ParamArray pages As Bitmap()()) As Form1
        Dim pdf As New TestPdf()
        For Each images In pages
            pdf.AddPage({}, images)
        Next
        Dim form = OpenWith(pdf.Save("book.pdf"))
        form.OptPics.Checked = True
        Return form
    End Function

    ''' <summary>The saved images (not the filter's temporary copies) with their sizes.</summary>
    Private Function Saved(folder As String) As String()
        ' Only names starting with "0" count, such as 000001.png. Each is opened to report its
        ' real size, for example "000001.png 100x80". Using releases the file afterwards.
        Return Files(folder).Where(Function(f) f.StartsWith("0")).Select(Function(f)
                                                                           Using image As New Bitmap(Path.Combine(folder, f))
                                                                               Return f & " " & image.Width & "x" & image.Height
                                                                           End Using
                                                                       End Function).ToArray()
    End Function

    Private Function Near(a As Color, b As Color) As Boolean
        ' The summed RGB distance must stay under 60, which tolerates lossy formats. For example,
        ' red (255,0,0) read back as (240,10,5) gives 15+10+5 = 30, which counts as near.
        Return Math.Abs(CInt(a.R) - b.R) + Math.Abs(CInt(a.G) - b.G) + Math.Abs(CInt(a.B) - b.B) < 60
    End Function

    ''' <summary>
    ''' Both filters are off, so no image is dropped. Each index 0–4 of CmbType is expected to give
    ''' the extension types(index), in its own folder.
    ''' </summary>
    Public Sub SavedInEachFormat()
        Dim form = ImageBook({Picture(100, 80)}, {Picture(60, 50)})
        form.ChFilter.Checked = False
        form.ChFilterQR.Checked = False
        Dim types = {"png", "jpg", "bmp", "gif", "tif"}
        For index = 0 To 4
            SaveTo(form, Path.Combine(Work, types(index)))
            form.CmbType.SelectedIndex = index
            form.CmdExtract.PerformClick()
            Dim folder = Path.Combine(Work, types(index), "book")
            Check(Saved(folder).SequenceEqual({"000001." & types(index) & " 100x80", "000002." & types(index) & " 60x50"}), "both images as " & types(index) & ", not " & String.Join(", ", Saved(folder)))
            Using image As New Bitmap(Path.Combine(folder, "000001." & types(index)))
                ' In a 100x80 Picture, x below 50 and y below 40 is red, and the other quarters
                ' follow the same split. The sampled points (20,20), (80,20), (20,60) and (80,60)
                ' each sit inside one quarter.
                Check(Near(image.GetPixel(20, 20), Color.Red) AndAlso Near(image.GetPixel(80, 20), Color.Blue) AndAlso Near(image.GetPixel(20, 60), Color.Lime) AndAlso Near(image.GetPixel(80, 60), Color.Yellow), "the picture's quarters in the " & types(index))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' With only the size filter on, the 30x30 and 10x100 images must go. Numbering stays gapless,
    ''' so the page-two image becomes 000002.
    ''' </summary>
    Public Sub SmallAndStripImagesDropped()
        Dim form = ImageBook({Picture(100, 80), Picture(30, 30)}, {Picture(10, 100), Picture(60, 50)})
        form.ChFilterQR.Checked = False
        form.CmdExtract.PerformClick()
        Dim folder = Path.Combine(Work, "out", "book")
        Check(Saved(folder).SequenceEqual({"000001.png 100x80", "000002.png 60x50"}), "the 30x30 and 10x100 images dropped, not " & String.Join(", ", Saved(folder)))
    End Sub

    ''' <summary>The second code is small in a tall picture: it is read only in the picture's top-left
    ''' quarter.</summary>
    Public Sub QrCodesDropped()
        ' A 42-pixel code with no quiet zone is drawn at (40,43), inside the top-left 150x600
        ' quarter of a white 300x1200 picture.
        Dim tall As New Bitmap(300, 1200)
        Using drawing = Graphics.FromImage(tall)
            drawing.Clear(Color.White)
            drawing.DrawImageUnscaled(QrCode("x", 42, 0), 40, 43)
        End Using
        Dim form = ImageBook({QrCode("http://www.vendor.example/qr"), Picture(100, 80), tall})
        form.CmdExtract.PerformClick()
        Dim folder = Path.Combine(Work, "out", "book")
        Check(Saved(folder).SequenceEqual({"000001.png 100x80"}), "the QR codes dropped, not " & String.Join(", ", Saved(folder)))
    End Sub
End Module
