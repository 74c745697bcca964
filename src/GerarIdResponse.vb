' Models a reply with a success flag, message, CIOT data and error list. Mensagem here has no
' array-joining converter.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class GerarIdResponse

    Public Property Sucesso As Boolean
    Public Property Mensagem As String
    Public Property Dados As DadosCIOT
    Public Property Erros As List(Of String)
    Public Property message As String

End Class
