''' <summary>
''' Holds contact and identity strings plus a nested NDD_Endereco; no constructor assigns defaults,
''' so unset properties stay Nothing.
''' </summary>
Public Class NDD_DadosPJ
    Public Property cpf As String
    Public Property identidade As String
    Public Property nomeCompleto As String
    Public Property nomeMae As String
    Public Property nomePai As String
    Public Property dataNascimento As String
    Public Property telefone As String
    Public Property email As String
    Public Property endereco As NDD_Endereco
End Class
