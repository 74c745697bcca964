''' <summary>
''' Holds a cpfCnpj string, a nome and a nested NDD_Endereco address.
''' </summary>
Public Class NDD_Destinatario
    Public Property cpfCnpj As String
    Public Property nome As String
    Public Property endereco As NDD_Endereco
End Class
