' Gives a SOAP-over-HTTP client one public completion event per remote operation, which callers
' subscribe to on a client instance. Sending requests, serialization, URL and timeout handling
' come from SoapHttpClientProtocol, and these declarations only hold the subscriber lists.
Namespace CIOT_Target_Service

    Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Events belong to each instance, so handlers attached to one client are never called for
        ''' another, and a RaiseEvent with no handlers attached does nothing.
        ''' </summary>
        Public Event ComprarPedagioAvulsoCompleted As ComprarPedagioAvulsoCompletedEventHandler

        Public Event AtualizarPedagioAvulsoCompleted As AtualizarPedagioAvulsoCompletedEventHandler

        Public Event ConfirmarPedagioTAGCompleted As ConfirmarPedagioTAGCompletedEventHandler

        Public Event CancelarCompraValePedagioCompleted As CancelarCompraValePedagioCompletedEventHandler

        Public Event ListarRotasCompleted As ListarRotasCompletedEventHandler

        Public Event ObterCustoRotaCompleted As ObterCustoRotaCompletedEventHandler

        Public Event CadastrarRoteiroCompleted As CadastrarRoteiroCompletedEventHandler

        Public Event BuscarRoteiroCompleted As BuscarRoteiroCompletedEventHandler

        Public Event EmitirDocumentoCompleted As EmitirDocumentoCompletedEventHandler

        Public Event BuscarInformacoesContratacaoCompleted As BuscarInformacoesContratacaoCompletedEventHandler

        Public Event BuscarTransacoesFinanceirasCompleted As BuscarTransacoesFinanceirasCompletedEventHandler

        Public Event ConsultarTaxasCalculadasCompleted As ConsultarTaxasCalculadasCompletedEventHandler

        Public Event TrocarPlacaCompraValePedagioTAGCompleted As TrocarPlacaCompraValePedagioTAGCompletedEventHandler

        Public Event ConsultarSituacaoTransportadorAnttCompleted As ConsultarSituacaoTransportadorAnttCompletedEventHandler

        Public Event CadastrarRoteiroCustomizadoCompleted As CadastrarRoteiroCustomizadoCompletedEventHandler

        ''' <summary>
        ''' Each event names its delegate type explicitly, so renaming an event's handler type means
        ''' updating the declaration here.
        ''' </summary>
        Public Event ConsultarSituacaoEmpresaTransportadorAnttCompleted As ConsultarSituacaoEmpresaTransportadorAnttCompletedEventHandler

    End Class

End Namespace
