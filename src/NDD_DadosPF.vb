''' <summary>
''' Holds identidade, parents' names and dataNascimento, all as plain strings.
''' </summary>
Public Class NDD_DadosPF
    Public Property identidade As String
    Public Property nomeMae As String
    Public Property nomePai As String
    Public Property dataNascimento As String
End Class
