' The served iTextSharp port has no Image.GetInstance(System.Drawing.Image, ImageFormat): the PDF
' files hand it the image's bytes in the format they name.
Module PDFImagem
    Function ImagemBytes(ByVal byImagem As System.Drawing.Image, ByVal byFormato As System.Drawing.Imaging.ImageFormat) As Byte()
        Using ms As New System.IO.MemoryStream
            byImagem.Save(ms, byFormato)
            Return ms.ToArray()
        End Using
    End Function
End Module
