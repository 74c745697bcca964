''' <summary>
''' Three lists, municipios, latLong and ceps, each Nothing until assigned.
''' </summary>
Public Class NDD_Rota
    Public Property municipios As List(Of NDD_Municipios)
    Public Property latLong As List(Of NDD_LatLong)
    Public Property ceps As List(Of NDD_Ceps)
End Class
