''' <summary>
''' Response holding sucesso, guid, codigo and erros, all kept as strings.
''' </summary>
Public Class NDD_ResponseAlterarCIOT
    Public Property sucesso As String
    Public Property guid As String
    Public Property codigo As String
    Public Property erros As String
End Class
