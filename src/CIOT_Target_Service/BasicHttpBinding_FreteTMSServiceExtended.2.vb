' Declares, on a SOAP-over-HTTP client class, one public completion event per named remote
' operation, so callers can attach a handler for each operation's result. The class is partial, so
' these events join the other members of the same class at compile time.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' A Visual Basic event can be raised only from inside its declaring class; outside code
        ''' can only subscribe, with AddHandler or a WithEvents variable.
        ''' </summary>
        Public Event RealizarPagamentoAvulsoCartaoCompleted As RealizarPagamentoAvulsoCartaoCompletedEventHandler
        
        Public Event BuscarPagamentoAvulsoCartaoCompleted As BuscarPagamentoAvulsoCartaoCompletedEventHandler
        
        Public Event RealizarPagamentoCombustivelAvulsoCartaoCompleted As RealizarPagamentoCombustivelAvulsoCartaoCompletedEventHandler
        
        Public Event BuscarCombustivelAvulsoCartaoCompleted As BuscarCombustivelAvulsoCartaoCompletedEventHandler
        
        Public Event BuscarCompraValePedagioCompleted As BuscarCompraValePedagioCompletedEventHandler
        
        ''' <summary>
        ''' Each event has its own delegate list, so a handler attached here receives nothing raised
        ''' through any other event.
        ''' </summary>
        Public Event CadastrarAtualizarOperacaoTransporteCompleted As CadastrarAtualizarOperacaoTransporteCompletedEventHandler
        
        Public Event BuscarOperacaoTransporteCompleted As BuscarOperacaoTransporteCompletedEventHandler
        
        Public Event RetificarOperacaoTransporteCompleted As RetificarOperacaoTransporteCompletedEventHandler
        
        Public Event FinalizarOperacaoTransporteCompleted As FinalizarOperacaoTransporteCompletedEventHandler
        
        Public Event CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompleted As CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEventHandler
        
        Public Event ObterDetalhesQuitacaoCompleted As ObterDetalhesQuitacaoCompletedEventHandler
        
        Public Event DeclararOperacaoTransporteCompleted As DeclararOperacaoTransporteCompletedEventHandler
        
        Public Event PagarParcelaIndividualCompleted As PagarParcelaIndividualCompletedEventHandler
        
        Public Event RegistrarParcelaAdicionalCompleted As RegistrarParcelaAdicionalCompletedEventHandler
        
        Public Event ObterInformacaoCartaoCompleted As ObterInformacaoCartaoCompletedEventHandler
        
        Public Event AssociarSubstituirCartaoCompleted As AssociarSubstituirCartaoCompletedEventHandler
        
        Public Event CancelarOperacaoTransporteCompleted As CancelarOperacaoTransporteCompletedEventHandler
        
        Public Event EncerrarOperacaoTransporteCompleted As EncerrarOperacaoTransporteCompletedEventHandler
        
        ''' <summary>
        ''' Each handler's parameters come from its delegate type, since no event here declares its
        ''' own signature.
        ''' </summary>
        Public Event BuscarCartoesPortadorCompleted As BuscarCartoesPortadorCompletedEventHandler
        
    End Class
    
End Namespace
