' Stand-in for the Aspose.Pdf library, which no registry serves: only the members the program
' calls, reading and copying PDFs with PdfPig. License.SetLicense always refuses.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Tokenization.Scanner
Imports UglyToad.PdfPig.Tokens
Imports UglyToad.PdfPig.Util
Imports UglyToad.PdfPig.Writer

Public Class License
    ''' <summary>
    ''' This stub throws for every license name. Aspose.Pdf's License.SetLicense applies a valid
    ''' license file and throws only when it cannot find or accept one.
    ''' </summary>
    Public Sub SetLicense(licenseName As String)
        Throw New InvalidOperationException("The license is not valid.")
    End Sub
End Class

Public Class Rectangle
    Public ReadOnly Property LLX As Double
    Public ReadOnly Property LLY As Double
    Public ReadOnly Property Width As Double
    Public ReadOnly Property Height As Double

    Public Sub New(llx As Double, lly As Double, urx As Double, ury As Double)
        Me.LLX = llx : Me.LLY = lly : Width = urx - llx : Height = ury - lly
    End Sub
End Class

Public Class Document
    Implements IDisposable
    Friend ReadOnly Pdf As PdfDocument
    Public ReadOnly Property Pages As PageCollection

    Public Sub New(filename As String)
        Pdf = PdfDocument.Open(File.ReadAllBytes(filename))
        Pages = New PageCollection(Pdf)
    End Sub

    ''' <summary>PdfPig reads an encrypted document decrypted already, and Save writes what it reads.</summary>
    Public Sub Decrypt()
    End Sub

    Public Sub Save(outputFileName As String)
        ' The stub copies only the pages and their annotations into a new file through PdfPig's
        ' builder. Aspose.Pdf's Document.Save writes the whole document, including document-level
        ' parts such as the outline.
        SavePages(Pdf, 1, Pdf.NumberOfPages, outputFileName)
    End Sub

    ''' <summary>Writes pages first to last of pdf, annotations included, to a new PDF file.</summary>
    Friend Shared Sub SavePages(pdf As PdfDocument, first As Integer, last As Integer, outputFileName As String)
        Using builder As New PdfDocumentBuilder()
            For i = first To last
                builder.AddPage(pdf, i, New PdfDocumentBuilder.AddPageOptions With {.KeepAnnotations = True})
            Next
            File.WriteAllBytes(outputFileName, builder.Build())
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Pdf.Dispose()
    End Sub
End Class

Public Class PageCollection
    Private ReadOnly Pdf As PdfDocument

    Friend Sub New(pdf As PdfDocument)
        Me.Pdf = pdf
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Pdf.NumberOfPages
        End Get
    End Property

    ''' <summary>Pages are numbered from 1.</summary>
    Default Public ReadOnly Property Item(index As Integer) As Page
        Get
            Return New Page(Pdf.GetPage(index), Pdf.Structure.TokenScanner)
        End Get
    End Property
End Class

Public Class Page
    Public ReadOnly Property Rect As Rectangle
    Public ReadOnly Property Annotations As New List(Of Global.Aspose.Pdf.Annotations.Annotation)

    Friend Sub New(page As UglyToad.PdfPig.Content.Page, scanner As IPdfTokenScanner)
        Rect = New Rectangle(0, 0, page.Width, page.Height)
        For Each annot In page.GetAnnotations()
            Annotations.Add(Global.Aspose.Pdf.Annotations.Annotation.Create(annot, scanner))
        Next
    End Sub
End Class

Namespace Annotations
    Public Enum AnnotationType
        Unknown
        Sound
        Movie
        Screen
        RichMedia
    End Enum

    Public Class Annotation
        Public Property AnnotationType As AnnotationType
        Public Property Rect As Rectangle

        Friend Shared Function Create(annot As UglyToad.PdfPig.Annotations.Annotation, scanner As IPdfTokenScanner) As Annotation
            Dim created As Annotation, kind As AnnotationType
            Dim dict = annot.AnnotationDictionary
            ' In this stub, any subtype other than Sound, Movie, Screen or RichMedia parses to
            ' Unknown. Aspose.Pdf's AnnotationType has its own members for text, link and the
            ' other standard annotation kinds.
            If [Enum].TryParse(dict.GetNameOrDefault(NameToken.Subtype)?.Data, kind) = False Then kind = AnnotationType.Unknown
            Select Case kind
                Case AnnotationType.Screen
                    created = New ScreenAnnotation With {.Action = New RenditionAction With {.Rendition = New MediaRendition With {.MediaClip = New MediaClipData With {.Data = New FileSpecification(ClipOf(dict, scanner))}}}}
                Case AnnotationType.RichMedia
                    Dim assets = AssetsOf(dict, scanner)
                    created = New RichMediaAnnotation(If(assets.Count = 0, Nothing, assets(0)))
                Case Else
                    created = New Annotation
            End Select
            created.AnnotationType = kind
            created.Rect = New Rectangle(annot.Rectangle.Left, annot.Rectangle.Bottom, annot.Rectangle.Right, annot.Rectangle.Top)
            Return created
        End Function
    End Class

    Public Class RichMediaAnnotation
        Inherits Annotation
        Private ReadOnly Asset As MediaFile

        Friend Sub New(asset As MediaFile)
            Me.Asset = asset
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Asset?.Name
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Rect.Width
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return Rect.Height
            End Get
        End Property

        ''' <summary>The bytes of the media asset.</summary>
        Public ReadOnly Property Content As Stream
            Get
                Return New MemoryStream(Asset.Data)
            End Get
        End Property
    End Class

    Public Class ScreenAnnotation
        Inherits Annotation
        Public Property Action As RenditionAction
    End Class

    Public Class RenditionAction
        Public Property Rendition As MediaRendition
    End Class

    Public Class MediaRendition
        Public Property MediaClip As MediaClipData
    End Class

    Public Class MediaClipData
        Public Property Data As FileSpecification
    End Class
End Namespace

Public Class FileSpecification
    Private ReadOnly Media As MediaFile

    Friend Sub New(media As MediaFile)
        Me.Media = media
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Media.Name
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return Media.Description
        End Get
    End Property

    Public ReadOnly Property Contents As Stream
        Get
            Return New MemoryStream(Media.Data)
        End Get
    End Property
End Class

Namespace Facades
    Public Class PdfExtractor
        Implements IDisposable
        Private ReadOnly Images As New Queue(Of IPdfImage)
        Public Property Resolution As Integer
        Public ReadOnly Property Document As Document

        Public Sub BindPdf(inputFile As String)
            _Document = New Document(inputFile)
        End Sub

        Public Sub ExtractImage()
            For Each page In Document.Pdf.GetPages()
                For Each image In page.GetImages()
                    Images.Enqueue(image)
                Next
            Next
        End Sub

        Public Function HasNextImage() As Boolean
            Return Images.Count > 0
        End Function

        ''' <summary>Saves the next image of the document to outputFile in the format asked.</summary>
        Public Sub GetNextImage(outputFile As String, format As ImageFormat)
            Dim image = Images.Dequeue(), png As Byte() = Nothing
            Using bitmap As New Bitmap(New MemoryStream(If(image.TryGetPng(png), png, image.RawMemory.ToArray()))), output = File.Create(outputFile)
                bitmap.Save(output, format)
            End Using
        End Sub

        Public Sub Close()
            Document?.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class PdfFileEditor
        Public Function Extract(inputFile As String, startPage As Integer, endPage As Integer, outputFile As String) As Boolean
            Using pdf = PdfDocument.Open(File.ReadAllBytes(inputFile))
                Document.SavePages(pdf, startPage, endPage, outputFile)
            End Using
            Return True
        End Function
    End Class
End Namespace
