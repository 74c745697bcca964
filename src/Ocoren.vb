''' <summary>
''' Ocoren is a flat record of one occurrence linked to a fiscal note, transport document and
''' carrier, all stored as unchecked strings.
''' </summary>
Public Class Ocoren
    Public Property cgcEmpresaEmissoraNotaFiscal As String
    Public Property numeroNotaFiscal As String
    Public Property serieNotaFiscal As String
    Public Property codigoOcorrencia As String
    Public Property dataHoraOcorrencia As String
    Public Property textoFormatoLivre As String
    Public Property serieDoConhecimento As String
    Public Property numeroDoConhecimento As String
    Public Property cgcTransportadora As String
End Class
