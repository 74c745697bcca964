' Stands in for the unavailable MessagingToolkit.Barcode library: the encoder the PDF files call,
' handing the work to ZXing.Net, so the QR code and the Code-128 key barcode are real.
Imports ZXing
Imports ZXing.Common
Imports ZXing.QrCode

Namespace MessagingToolkit.Barcode

    ''' <summary>The formats the callers pass by number: 1 QR code, 31 Code-128, 33 Code-128 set C (ZXing picks set C by itself for the all-digit key).</summary>
    Public Enum BarcodeFormat
        QRCode = 1
        Code128 = 31
        Code128C = 33
    End Enum

    Public Class BarcodeEncoder
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property MarginSize As Integer
        Public Property QuietZone As Integer = 4
        Public Property CharacterSet As String
        Public Property ErrorCorrectionLevel As QRCode.Decoder.ErrorCorrectionLevel = QRCode.Decoder.ErrorCorrectionLevel.M
        Public Property ForeColor As System.Drawing.Color = System.Drawing.Color.Black
        Public Property BackColor As System.Drawing.Color = System.Drawing.Color.White

        Public Function Encode(ByVal format As BarcodeFormat, ByVal content As String) As System.Drawing.Image
            Dim w As New BarcodeWriter With {.Renderer = New Rendering.BitmapRenderer With {.Foreground = ForeColor, .Background = BackColor}}
            If format = BarcodeFormat.QRCode Then
                w.Format = ZXing.BarcodeFormat.QR_CODE
                Dim o As New QrCodeEncodingOptions With {.Width = Width, .Height = Height, .Margin = QuietZone,
                    .ErrorCorrection = {ZXing.QrCode.Internal.ErrorCorrectionLevel.L, ZXing.QrCode.Internal.ErrorCorrectionLevel.M, ZXing.QrCode.Internal.ErrorCorrectionLevel.Q, ZXing.QrCode.Internal.ErrorCorrectionLevel.H}(ErrorCorrectionLevel)}
                If CharacterSet <> "" Then o.CharacterSet = CharacterSet
                w.Options = o
            Else
                w.Format = ZXing.BarcodeFormat.CODE_128
                w.Options = New EncodingOptions With {.Width = Width, .Height = Height, .Margin = MarginSize, .PureBarcode = True}
            End If
            Return w.Write(content)
        End Function
    End Class

End Namespace

Namespace MessagingToolkit.Barcode.QRCode.Decoder
    Public Enum ErrorCorrectionLevel
        L
        M
        Q
        H
    End Enum
End Namespace
