' Makes the tests' media with Debian's ffmpeg and System.Drawing, and measures what comes out.
Imports ZXing

Module Media
    Function Run(program As String, arguments As String) As String
        Dim started = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output = started.StandardOutput.ReadToEnd()
        started.WaitForExit()
        Return output
    End Function

    ''' <summary>A mono mp3 tone of the given length, made in the work folder.</summary>
    Function Clip(name As String, seconds As Double, Optional frequency As Integer = 440) As String
        Dim file = Path.Combine(Work, name)
        Run("ffmpeg", "-v error -f lavfi -i sine=frequency=" & frequency & ":duration=" & seconds & " -ar 44100 -ac 1 -c:a libmp3lame -b:a 32k -y """ & file & """")
        Return file
    End Function

    ''' <summary>A small mp4 video of the given length, made in the work folder.</summary>
    Function Video(name As String, seconds As Double) As String
        Dim file = Path.Combine(Work, name)
        Run("ffmpeg", "-v error -f lavfi -i testsrc=size=64x48:rate=10:duration=" & seconds & " -c:v mpeg4 -y """ & file & """")
        Return file
    End Function

    ''' <summary>A PDF of two pages holding three clips in Screen annotations.</summary>
    Function ScreenBook(name As String, clips As String()) As String
        Dim pdf As New TestPdf()
        pdf.AddPage({pdf.Screen(clips(0), "audio/mpeg", 100, 700), pdf.Screen(clips(1), "audio/mpeg", 300, 400)})
        pdf.AddPage({pdf.Screen(clips(2), "audio/mpeg", 150, 200)})
        Return pdf.Save(name)
    End Function

    ''' <summary>The length of the first stream, decoded to its end (a merge of mixed MPEG audio layers
    ''' misleads the estimate from the bit rate).</summary>
    Function Duration(file As String) As Double
        Dim progress = Run("ffmpeg", "-v error -i """ & file & """ -map 0:0 -f null - -progress pipe:1")
        Return Val(progress.Split({vbLf}, StringSplitOptions.None).Last(Function(line) line.StartsWith("out_time_us=")).Substring(12)) / 1000000.0
    End Function

    ''' <summary>A picture of four colored quarters.</summary>
    Function Picture(width As Integer, height As Integer) As Bitmap
        Dim image As New Bitmap(width, height)
        For x = 0 To width - 1
            For y = 0 To height - 1
                image.SetPixel(x, y, If(x < width \ 2, If(y < height \ 2, Color.Red, Color.Lime), If(y < height \ 2, Color.Blue, Color.Yellow)))
            Next
        Next
        Return image
    End Function

    ''' <summary>A QR code of size x size pixels, with a quiet zone of margin modules.</summary>
    Function QrCode(text As String, Optional size As Integer = 120, Optional margin As Integer = 4) As Bitmap
        Return New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE, .Options = New Common.EncodingOptions With {.Width = size, .Height = size, .Margin = margin}}.Write(text)
    End Function

    Function SameBytes(a As String, b As String) As Boolean
        Return IO.File.Exists(a) AndAlso IO.File.Exists(b) AndAlso IO.File.ReadAllBytes(a).SequenceEqual(IO.File.ReadAllBytes(b))
    End Function

    Function Files(folder As String) As String()
        If Not Directory.Exists(folder) Then Return {}
        Return Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function
End Module
