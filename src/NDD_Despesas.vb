''' <summary>
''' Pairs vlrDespesas, kept as a string rather than a number, with descricao.
''' </summary>
Public Class NDD_Despesas
    Public Property vlrDespesas As String
    Public Property descricao As String
End Class
