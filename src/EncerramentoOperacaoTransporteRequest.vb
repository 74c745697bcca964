' Holds the payload for closing a transport operation.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class EncerramentoOperacaoTransporteRequest

    Public Property CodigoIdentificacaoOperacao As String

    ''' <summary>
    ''' When this is Nothing, the key is left out of the JSON rather than sent as null.
    ''' </summary>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property OrigemDestino As List(Of OrigemDestinoItem)

    ''' <summary>
    ''' Created up front, so a new request serializes cargo data as an object even if it is never
    ''' set.
    ''' </summary>
    Public Property DadosCarga As New DadosCarga()

End Class
