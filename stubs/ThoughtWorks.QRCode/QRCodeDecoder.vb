' Stand-in for the ThoughtWorks.QRCode library, which no registry serves: QRCodeDecoder reads the
' QR code in a bitmap with ZXing.Net, and fails when there is none.
Imports System.Drawing
Imports ZXing

Namespace Codec
    Public Class QRCodeDecoder
        Public Function decode(qrCodeImage As Data.QRCodeBitmapImage, encoding As System.Text.Encoding) As String
            Dim reader As New BarcodeReader()
            reader.Options.PossibleFormats = {BarcodeFormat.QR_CODE}
            reader.Options.CharacterSet = encoding.WebName
            Dim result = reader.Decode(qrCodeImage.Bitmap)
            If result Is Nothing Then Throw New InvalidOperationException("No QR code was found in the image.")
            Return result.Text
        End Function
    End Class
End Namespace

Namespace Codec.Data
    Public Class QRCodeBitmapImage
        Friend ReadOnly Bitmap As Bitmap

        Public Sub New(image As Bitmap)
            Bitmap = image
        End Sub
    End Class
End Namespace
