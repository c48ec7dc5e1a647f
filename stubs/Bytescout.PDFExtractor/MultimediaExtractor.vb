' Stand-in for the Bytescout.PDFExtractor library, which no registry serves: MultimediaExtractor
' walks the media embedded in a PDF with PdfPig, in page order (rendition clips of Screen
' annotations, RichMedia assets, file attachments), then the document's embedded files.
Imports System.IO
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Tokens
Imports UglyToad.PdfPig.Util

Public Class MultimediaExtractor
    Implements IDisposable
    Private ReadOnly Audio As New MediaList, Video As New MediaList
    Private Disposed As Boolean
    ''' <summary>
    ''' These three properties are stored and never read in this stub. Bytescout's extractors use
    ''' the registration name and key to unlock the licensed product, and CheckPermissions to honour
    ''' the document's restrictions.
    ''' </summary>
    Public Property CheckPermissions As Boolean
    Public Property RegistrationName As String
    Public Property RegistrationKey As String

    ''' <summary>Throws once the extractor is disposed, as a released object does.</summary>
    Public Sub LoadDocumentFromFile(fileName As String)
        If Disposed Then Throw New ObjectDisposedException(NameOf(MultimediaExtractor))
        Audio.Clear()
        Video.Clear()
        Dim found As New List(Of MediaFile)
        Using pdf = PdfDocument.Open(File.ReadAllBytes(fileName))
            Dim scanner = pdf.Structure.TokenScanner
            For Each page In pdf.GetPages()
                For Each annot In page.GetAnnotations()
                    Dim dict = annot.AnnotationDictionary
                    Select Case dict.GetNameOrDefault(NameToken.Subtype)?.Data
                        Case "Screen" : found.Add(ClipOf(dict, scanner))
                        Case "RichMedia" : found.AddRange(AssetsOf(dict, scanner))
                        Case "FileAttachment" : found.Add(FileOf(Item(Of DictionaryToken)(dict, "FS", scanner), scanner))
                    End Select
                Next
            Next
            Dim embedded As IReadOnlyList(Of EmbeddedFile) = Nothing
            If pdf.Advanced.TryGetEmbeddedFiles(embedded) Then
                found.AddRange(embedded.Select(Function(f) New MediaFile(f.Name, Nothing, f.Stream)))
            End If
        End Using
        For Each embeddedMedia In found
            If embeddedMedia?.Kind = "audio" Then Audio.Add(embeddedMedia)
            If embeddedMedia?.Kind = "video" Then Video.Add(embeddedMedia)
        Next
    End Sub

    Public Function GetFirstAudio() As Boolean
        Return Audio.First()
    End Function

    Public Function GetNextAudio() As Boolean
        Return Audio.Next()
    End Function

    Public Function GetCurrentAudioExtension() As String
        Return Audio.Current.Extension
    End Function

    Public Sub SaveCurrentAudioToFile(fileName As String)
        File.WriteAllBytes(fileName, Audio.Current.Data)
    End Sub

    Public Function GetFirstVideo() As Boolean
        Return Video.First()
    End Function

    Public Function GetNextVideo() As Boolean
        Return Video.Next()
    End Function

    Public Function GetCurrentVideoExtension() As String
        Return Video.Current.Extension
    End Function

    Public Sub SaveCurrentVideoToFile(fileName As String)
        File.WriteAllBytes(fileName, Video.Current.Data)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Audio.Clear()
        Video.Clear()
        Disposed = True
    End Sub

    Private Class MediaList
        Inherits List(Of MediaFile)
        Private Index As Integer

        Public Function First() As Boolean
            Index = 0
            Return Count > 0
        End Function

        Public Function [Next]() As Boolean
            Index += 1
            Return Index < Count
        End Function

        Public ReadOnly Property Current As MediaFile
            Get
                Return Item(Index)
            End Get
        End Property
    End Class
End Class
