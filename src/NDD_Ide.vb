''' <summary>
''' Holds identifying and option fields: mostly strings, one Integer tipoOperacao, and three Boolean
''' flags that default to False.
''' </summary>
Public Class NDD_Ide
    Public Property tms As String
    Public Property cnpj As String
    Public Property numero As String
    Public Property serie As String
    Public Property tipoOperacao As Integer
    Public Property ptEmissor As String
    ''' <summary>
    ''' dtInicio and dtFim are strings, and no ordering between them is checked here.
    ''' </summary>
    Public Property dtInicio As String
    Public Property dtFim As String
    Public Property contrato As String
    Public Property gerPgtoFin As String
    Public Property altoDesempenho As Boolean
    Public Property retornoVazio As Boolean
    Public Property composicaoVeicular As Boolean
End Class
