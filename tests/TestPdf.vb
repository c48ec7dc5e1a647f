' Writes small PDFs of raw objects for the tests: pages holding images, and media embedded as
' Screen (rendition) clips, RichMedia assets, file attachments or document-level embedded files.
Imports System.Text

Class TestPdf
    Private ReadOnly Objects As New List(Of Byte())
    Private ReadOnly Pages As New List(Of Integer)
    Private ReadOnly EmbeddedFiles As New List(Of String)

    ''' <summary>
    ''' Object numbers 1 and 2 are kept for the catalog and the page tree that Save writes first, so
    ''' the n-th added object is number n + 2: the first Add returns 3.
    ''' </summary>
    Private Function Add(body As Byte()) As Integer
        Objects.Add(body)
        Return Objects.Count + 2
    End Function

    Private Function Add(body As String) As Integer
        Return Add(Encoding.UTF8.GetBytes(body))
    End Function

    ''' <summary>
    ''' /Length is the byte count of data alone, and the stream keyword is followed by a single LF,
    ''' which is where a reader starts counting those bytes.
    ''' </summary>
    Private Function AddStream(dict As String, data As Byte()) As Integer
        Return Add(Encoding.ASCII.GetBytes("<< " & dict & " /Length " & data.Length & " >>" & vbLf & "stream" & vbLf).
                   Concat(data).Concat(Encoding.ASCII.GetBytes(vbLf & "endstream")).ToArray())
    End Function

    ''' <summary>A file specification embedding the file, its type told by mime (e.g. audio/mpeg).</summary>
    Private Function Spec(file As String, mime As String) As String
        ' A slash cannot sit inside a PDF name, so the mime type is escaped with #2F: audio/mpeg
        ' becomes /audio#2Fmpeg. The file's stream object is added now, so it gets a lower number
        ' than the annotation or page that refers to it.
        Dim stream = AddStream("/Type /EmbeddedFile /Subtype /" & mime.Replace("/", "#2F"), IO.File.ReadAllBytes(file))
        Return "<< /Type /Filespec /F (" & IO.Path.GetFileName(file) & ") /UF (" & IO.Path.GetFileName(file) & ") /Desc (test clip) /EF << /F " & stream & " 0 R >> >>"
    End Function

    ''' <summary>Adds a page with the given media annotations and images (drawn one above another).</summary>
    Sub AddPage(annotations As IEnumerable(Of String), Optional images As IEnumerable(Of Bitmap) = Nothing)
        ' content becomes the page's drawing commands, resources names each image XObject, and y
        ' is the bottom edge of the next image in PDF units from the page's lower left.
        Dim content = "", resources = "", y = 10
        For Each image In If(images, {})
            Dim pixels As New List(Of Byte)
            ' Samples are written top row first, three 8-bit RGB bytes each, with no alpha, to
            ' match /DeviceRGB with /BitsPerComponent 8.
            For row = 0 To image.Height - 1
                For column = 0 To image.Width - 1
                    Dim c = image.GetPixel(column, row)
                    pixels.AddRange({c.R, c.G, c.B})
                Next
            Next
            Dim n = AddStream("/Type /XObject /Subtype /Image /Width " & image.Width & " /Height " & image.Height & " /ColorSpace /DeviceRGB /BitsPerComponent 8", pixels.ToArray())
            ' The cm matrix stretches the unit square to the image's pixel size at x 10. Each
            ' following image is raised by its height plus 10, so two 30-pixel-high images sit at
            ' y 10 and y 50.
            content &= "q " & image.Width & " 0 0 " & image.Height & " 10 " & y & " cm /Im" & n & " Do Q" & vbLf
            ' Using the object number in the resource name (/Im3, /Im4…) keeps every name on the
            ' page unique.
            resources &= "/Im" & n & " " & n & " 0 R "
            y += image.Height + 10
        Next
        Dim contents = AddStream("", Encoding.ASCII.GetBytes(content))
        ' The annotation dictionaries are written inline in /Annots, and /Parent 2 0 R points at
        ' the page tree that Save writes as object 2.
        Pages.Add(Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 600 800] /Contents " & contents & " 0 R /Resources << /XObject << " & resources & ">> >> /Annots [" & String.Join(" ", annotations) & "] >>"))
    End Sub

    Function Screen(clip As String, mime As String, x As Integer, y As Integer) As String
        ' The 20 × 20 Rect starts at x, y, and the Rendition action carries a media clip whose /CT
        ' is the mime type and whose /D is the embedded file.
        Return "<< /Type /Annot /Subtype /Screen /Rect [" & x & " " & y & " " & (x + 20) & " " & (y + 20) & "] /A << /S /Rendition /OP 0 /R << /S /MR /C << /S /MCD /CT (" & mime & ") /D " & Spec(clip, mime) & " >> >> >> >>"
    End Function

    Function RichMedia(clip As String, mime As String, x As Integer, y As Integer) As String
        ' The clip's file name becomes the key of its asset in the /Names array, followed by its
        ' file specification.
        Return "<< /Type /Annot /Subtype /RichMedia /Rect [" & x & " " & y & " " & (x + 20) & " " & (y + 20) & "] /RichMediaContent << /Assets << /Names [(" & IO.Path.GetFileName(clip) & ") " & Spec(clip, mime) & "] >> >> >>"
    End Function

    Function Attachment(clip As String, mime As String) As String
        Return "<< /Type /Annot /Subtype /FileAttachment /Rect [10 10 30 30] /FS " & Spec(clip, mime) & " >>"
    End Function

    Sub Embed(clip As String, mime As String)
        ' Each entry is a file-name key followed by its file specification; Save joins them into
        ' the catalog's EmbeddedFiles name tree.
        EmbeddedFiles.Add("(" & IO.Path.GetFileName(clip) & ") " & Spec(clip, mime))
    End Sub

    ''' <summary>Writes the PDF under the given name in the work folder, and returns its path.</summary>
    Function Save(name As String) As String
        Dim file = IO.Path.Combine(Work, name)
        ' The /Names entry is only written when Embed was called at least once.
        Dim names = If(EmbeddedFiles.Count = 0, "", " /Names << /EmbeddedFiles << /Names [" & String.Join(" ", EmbeddedFiles) & "] >> >>")
        ' The catalog and page tree are built here, once every page is known, and go in front of
        ' Objects. This makes them objects 1 and 2, which is the numbering that Add assumed.
        Dim all As New List(Of Byte())({Encoding.ASCII.GetBytes("<< /Type /Catalog /Pages 2 0 R" & names & " >>"),
            Encoding.ASCII.GetBytes("<< /Type /Pages /Count " & Pages.Count & " /Kids [" & String.Join(" ", Pages.Select(Function(p) p & " 0 R")) & "] >>")})
        all.AddRange(Objects)
        Using output = IO.File.Create(file)
            ' The byte count is taken from text.Length, which is right only because these texts
            ' are ASCII. Object bodies, which may hold UTF-8 file names, are written by their own
            ' length.
            Dim write = Sub(text As String) output.Write(Encoding.ASCII.GetBytes(text), 0, text.Length)
            write("%PDF-1.7" & vbLf)
            Dim offsets As New List(Of Long)
            For i = 0 To all.Count - 1
                ' The offset is recorded before the "n 0 obj" header, because the xref entry has
                ' to point at that header.
                offsets.Add(output.Position)
                write((i + 1) & " 0 obj" & vbLf)
                output.Write(all(i), 0, all(i).Length)
                write(vbLf & "endobj" & vbLf)
            Next
            Dim xref = output.Position
            ' Entry 0 is the head of the free list, with generation 65535. /Size and this count
            ' include it, so there is one more entry than there are objects.
            write("xref" & vbLf & "0 " & (all.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each offset In offsets
                ' Each entry is 10 offset digits, a space, a 5-digit generation, " n " and LF,
                ' which makes the 20 bytes a reader expects.
                write(offset.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            write("trailer" & vbLf & "<< /Size " & (all.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF")
        End Using
        Return file
    End Function
End Class
