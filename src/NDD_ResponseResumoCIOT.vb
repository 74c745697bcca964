''' <summary>
''' Summary of a CIOT: cnpj, serie, numero, issue date, the two possuiMovimentacaoFinanceira flags
''' for parcelas and pedagios, emAlteracao, status, the ciot and two verifier-code properties, all
''' kept as strings.
''' </summary>
Public Class NDD_ResponseResumoCIOT
    Public Property cnpj As String
    Public Property serie As String
    Public Property numero As String
    Public Property dataEmissao As String
    Public Property possuiMovimentacaoFinanceiraParcelas As String
    Public Property possuiMovimentacaoFinanceiraPedagios As String
    Public Property emAlteracao As String
    Public Property status As String
    Public Property ciot As String
    Public Property codigoVerificadorCiotiot As String
    Public Property codigoVerificadorCiot As String
End Class
