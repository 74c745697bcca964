''' <summary>
''' Declaration of a transport operation (ANTT), with the members CIOT_ANTT sets.
''' </summary>
Public Class DeclaracaoOperacaoTransporteRequests

    ''' <summary>
    ''' Apart from the two Integer codes, the list and object members and one Double, every value is
    ''' a String, so its format is whatever the caller writes.
    ''' </summary>
    Public Property IdOperacaoTransporte As String
    Public Property TipoOperacao As Integer
    Public Property CpfCnpjContratado As String
    Public Property RNTRCContratado As String
    Public Property CpfCnpjContratante As String
    Public Property CpfCnpjDestinatario As String
    Public Property ValorFrete As String
    ''' <summary>
    ''' Dates are stored as text and are neither parsed nor checked here.
    ''' </summary>
    Public Property DataDeclaracao As String
    Public Property IndContingencia As String
    Public Property DataInicioViagem As String
    Public Property DataFimViagem As String
    ''' <summary>
    ''' Starts as an empty list, so callers can add vehicles at once without creating it.
    ''' </summary>
    Public Property Veiculos As New List(Of Veiculo)
    Public Property OrigemDestino As New List(Of OrigemDestinoItem)
    ''' <summary>
    ''' Created with the declaration rather than left as Nothing, so its properties can be set
    ''' directly.
    ''' </summary>
    Public Property DadosCarga As New DadosCarga()
    Public Property InfPagamento As New List(Of InfPagamento)
    Public Property InfIndicadoresOperacionais As New InfIndicadoresOperacionais()

End Class

Public Class Veiculo
    Public Property Placa As String
    Public Property RNTRC As String
    Public Property NumeroEixos As String
End Class

Public Class OrigemDestinoItem
    Public Property Origem As Origem
    Public Property Destino As Destino
    ''' <summary>
    ''' The only Double in these classes. Other amounts, such as weights and values, are strings.
    ''' </summary>
    Public Property DistanciaPercorrida As Double
End Class

Public Class Destino
    Public Property CodigoMunicipioDestino As String
    Public Property CepDestino As String
    Public Property LatitudeDestino As String
    Public Property LongitudeDestino As String
End Class

Public Class DadosCarga
    Public Property CodigoNaturezaCarga As String
    Public Property PesoCarga As String
    Public Property CodigoTipoCarga As String
    Public Property PesoTotalCarga As String
    ''' <summary>
    ''' Starts as an empty list of strings, like the other lists.
    ''' </summary>
    Public Property ContratantesCargFrac As New List(Of String)
End Class

Public Class InfPagamento
    Public Property TipoPagamento As Integer
    Public Property CodigoInstituicaoFinanceira As String
    Public Property NumeroAgencia As String
    Public Property NumeroConta As String
    Public Property ChavePix As String
    Public Property CpfCnpjCreditado As String
    Public Property IdentificadorPix As String
    Public Property IndPagamento As String
    Public Property NumeroParcela As String
    Public Property DataVencimento As String
    Public Property ValorParcela As String
End Class

Public Class InfIndicadoresOperacionais
    Public Property IndAltoDesempenho As String
    Public Property IndRetornoVazio As String
    Public Property ComposicaoVeicular As String
End Class
