''' <summary>
''' Plain address record of string properties; nothing here validates, formats or fills any of them.
''' </summary>
Public Class NDD_Endereco
    Public Property UF As String
    Public Property codigoMunicipio As String
    Public Property cidade As String
    Public Property bairro As String
    Public Property logradouro As String
    Public Property numero As String
    Public Property CEP As String
    Public Property complemento As String
End Class
