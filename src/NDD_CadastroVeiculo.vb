''' <summary>
''' Vehicle record with model, integer type, kmLitroModelo and kmLitroVeiculo strings.
''' </summary>
Public Class NDD_CadastroVeiculo
    Public Property modelo As String
    Public Property kmLitroModelo As String
    Public Property tipo As Integer
    Public Property kmLitroVeiculo As String

End Class
