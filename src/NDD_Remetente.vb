''' <summary>
''' Same shape as NDD_Destinatario: cpfCnpj, nome and a nested NDD_Endereco.
''' </summary>
Public Class NDD_Remetente
    Public Property cpfCnpj As String
    Public Property nome As String
    Public Property endereco As NDD_Endereco
End Class
