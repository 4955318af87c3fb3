' Stand-in for MessagingToolkit.QRCode, which no registry serves: the encoder the suite calls,
' handing on to QRCoder (NuGet), which makes the code. Byte mode, error correction M, 4 pixels a
' module, black on white.
Imports QRCoder

Namespace MessagingToolkit.QRCode.Codec

    Public Class QRCodeEncoder
        ''' <summary>The QR code of content as a picture.</summary>
        Public Function Encode(content As String) As Bitmap
            Using generator As New QRCodeGenerator()
                Dim data = generator.CreateQrCode(content, QRCodeGenerator.ECCLevel.M)
                Using picture As New BitmapByteQRCode(data)
                    Return New Bitmap(New IO.MemoryStream(picture.GetGraphic(4)))
                End Using
            End Using
        End Function
    End Class
End Namespace
