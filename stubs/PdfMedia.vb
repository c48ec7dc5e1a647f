' Part of the Aspose.Pdf and Bytescout.PDFExtractor stand-ins: finds the media files embedded in a
' PDF (file specifications, rendition clips of Screen annotations, RichMedia assets) with PdfPig.
Imports System.IO
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.Filters
Imports UglyToad.PdfPig.Parser.Parts
Imports UglyToad.PdfPig.Tokenization.Scanner
Imports UglyToad.PdfPig.Tokens
Imports UglyToad.PdfPig.Util

Friend Class MediaFile
    Public Name As String, Description As String, MimeType As String
    Private ReadOnly Stream As StreamToken

    Public Sub New(name As String, description As String, stream As StreamToken)
        Me.Name = name : Me.Description = description : Me.Stream = stream
        MimeType = stream.StreamDictionary.GetNameOrDefault(NameToken.Subtype)?.Data
    End Sub

    Public ReadOnly Property Data As Byte()
        Get
            Return Stream.Decode(DefaultFilterProvider.Instance).ToArray()
        End Get
    End Property

    ''' <summary>"audio" or "video", told by the MIME type, else by the file name's extension.</summary>
    Public ReadOnly Property Kind As String
        Get
            If MimeType <> "" Then Return MimeType.Split("/"c)(0)
            Select Case Path.GetExtension(Name).ToLower()
                Case ".mp3", ".mpa", ".wav", ".wma", ".m4a", ".aac", ".ogg" : Return "audio"
                Case ".mp4", ".m4v", ".mov", ".avi", ".flv", ".wmv", ".mpg", ".swf" : Return "video"
            End Select
            Return ""
        End Get
    End Property

    ''' <summary>The extension of the file's type: ".mpa" for MPEG audio, else the MIME subtype or the
    ''' name's own extension; Nothing when neither tells.</summary>
    Public ReadOnly Property Extension As String
        Get
            If MimeType = "audio/mpeg" Then Return ".mpa"
            If MimeType <> "" Then Return "." & MimeType.Split("/"c)(1).Replace("x-", "")
            Return If(Path.GetExtension(Name) = "", Nothing, Path.GetExtension(Name))
        End Get
    End Property
End Class

Friend Module PdfMedia
    Function Item(Of T As {Class, IToken})(dict As DictionaryToken, key As String, scanner As IPdfTokenScanner) As T
        Dim value As IToken = Nothing, result As T = Nothing
        If dict IsNot Nothing AndAlso dict.TryGet(NameToken.Create(key), value) Then DirectObjectFinder.TryGet(value, scanner, result)
        Return result
    End Function

    Function Text(dict As DictionaryToken, key As String, scanner As IPdfTokenScanner) As String
        Dim value = Item(Of IToken)(dict, key, scanner)
        Return If(TryCast(value, StringToken)?.Data, TryCast(value, HexToken)?.Data)
    End Function

    ''' <summary>The file embedded by a file specification (/EF /F), or Nothing.</summary>
    Function FileOf(spec As DictionaryToken, scanner As IPdfTokenScanner, Optional name As String = Nothing) As MediaFile
        Dim stream = Item(Of StreamToken)(Item(Of DictionaryToken)(spec, "EF", scanner), "F", scanner)
        If stream Is Nothing Then Return Nothing
        Return New MediaFile(If(Text(spec, "UF", scanner), If(Text(spec, "F", scanner), name)), Text(spec, "Desc", scanner), stream)
    End Function

    ''' <summary>The media clip that a Screen annotation's rendition action plays (/A /R /C /D).</summary>
    Function ClipOf(annot As DictionaryToken, scanner As IPdfTokenScanner) As MediaFile
        Dim clip = Item(Of DictionaryToken)(Item(Of DictionaryToken)(Item(Of DictionaryToken)(annot, "A", scanner), "R", scanner), "C", scanner)
        Dim media = FileOf(Item(Of DictionaryToken)(clip, "D", scanner), scanner)
        Dim mimeType = Text(clip, "CT", scanner)
        If media IsNot Nothing AndAlso mimeType <> "" Then media.MimeType = mimeType
        Return media
    End Function

    ''' <summary>The assets of a RichMedia annotation (/RichMediaContent /Assets /Names).</summary>
    Function AssetsOf(annot As DictionaryToken, scanner As IPdfTokenScanner) As List(Of MediaFile)
        Dim assets As New List(Of MediaFile)
        Dim names = Item(Of ArrayToken)(Item(Of DictionaryToken)(Item(Of DictionaryToken)(annot, "RichMediaContent", scanner), "Assets", scanner), "Names", scanner)
        For i = 0 To If(names Is Nothing, 0, names.Length) - 2 Step 2
            Dim spec As DictionaryToken = Nothing
            DirectObjectFinder.TryGet(names(i + 1), scanner, spec)
            Dim media = FileOf(spec, scanner, TryCast(names(i), StringToken)?.Data)
            If media IsNot Nothing Then assets.Add(media)
        Next
        Return assets
    End Function
End Module
