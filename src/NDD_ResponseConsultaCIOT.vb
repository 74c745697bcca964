''' <summary>
''' Response holding a list of NDD_LoteOT entries and a concluido flag.
''' </summary>
Public Class NDD_ResponseConsultaCIOT
    Public Property retornoLoteOT As List(Of NDD_LoteOT)
    Public Property concluido As Boolean
End Class
