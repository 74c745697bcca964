''' <summary>
''' Pairs a document tipo with its numero, both kept as free strings.
''' </summary>
Public Class NDD_DocumentosOriginarios
    Public Property tipo As String
    Public Property numero As String
End Class
