''' <summary>
''' Holds a CIOT, a CpfCnpj and a generation date that is not nullable.
''' </summary>
Public Class DadosCIOT

    Public Property CIOT As String
    Public Property CpfCnpj As String
    Public Property DataGeracao As Date

End Class
