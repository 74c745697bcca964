' Carries a correction request: operation identifier, freight value and trip end date as strings,
' plus route items and cargo data.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class RetificarOperacaoTransporteRequest

    Public Property CodigoIdentificacaoOperacao As String
    Public Property ValorFrete As String
    Public Property DataFimViagem As String
    Public Property OrigemDestino As List(Of OrigemDestinoItem)
    Public Property DadosCarga As DadosCarga

End Class
