''' <summary>
''' Carries an operation identifier and a declaration year, both as plain strings.
''' </summary>
Public Class ConsultarCIOTGeradoRequest

    Public Property CodigoIdentificacaoOperacao As String
    Public Property AnoDeclaracao As String

End Class
