''' <summary>
''' Holds rntrc and cpfCnpj strings plus a nested NDD_Cadastro record.
''' </summary>
Public Class NDD_Transp
    Public Property rntrc As String
    Public Property cpfCnpj As String
    Public Property cadastro As NDD_Cadastro
End Class
