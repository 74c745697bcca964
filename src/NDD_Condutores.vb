''' <summary>
''' Groups one person's identity, CNH, telephone and carrier fields as plain strings, with the
''' address nested as an NDD_Endereco.
''' </summary>
Public Class NDD_Condutores
    Public Property cpf As String
    Public Property nomeCompleto As String
    Public Property nomeMae As String
    Public Property nomePai As String
    Public Property dataNascimento As String
    Public Property identidade As String
    Public Property cnh As String
    ''' <summary>
    ''' CNH and birth dates stay strings, and nothing in this class parses or validates them.
    ''' </summary>
    Public Property dataEmissaoCNH As String
    Public Property dataRenovacaoCNH As String
    Public Property telefone As String
    Public Property rntrcTransportador As String
    Public Property cpfCnpjTransportador As String
    Public Property endereco As NDD_Endereco
End Class
