' Declares a SOAP-over-HTTP client class built on SoapHttpClientProtocol, which supplies the URL,
' timeout, credentials and message handling, and exposes public completion events named after
' transport, card, fuel, toll and payment operations. Each event is typed by its own handler
' delegate, so subscribers must match that delegate's signature. Option Strict Off lets this code
' use implicit narrowing conversions and late binding.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Every event here follows one pattern. Its delegate type is the event name plus
        ''' EventHandler. Handlers added with AddHandler run in the order they were added whenever
        ''' the event is raised. A null handler list means raising it does nothing.
        ''' </summary>
        Public Event RealizarPagamentoAvulsoCartaoCompleted As RealizarPagamentoAvulsoCartaoCompletedEventHandler
        
        Public Event BuscarPagamentoAvulsoCartaoCompleted As BuscarPagamentoAvulsoCartaoCompletedEventHandler
        
        Public Event RealizarPagamentoCombustivelAvulsoCartaoCompleted As RealizarPagamentoCombustivelAvulsoCartaoCompletedEventHandler
        
        Public Event BuscarCombustivelAvulsoCartaoCompleted As BuscarCombustivelAvulsoCartaoCompletedEventHandler
        
        Public Event BuscarCompraValePedagioCompleted As BuscarCompraValePedagioCompletedEventHandler
        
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
        ''' Outside code can only attach or detach handlers on these events. Only code inside this
        ''' class can raise them with RaiseEvent.
        ''' </summary>
        Public Event BuscarCartoesPortadorCompleted As BuscarCartoesPortadorCompletedEventHandler
    End Class
    
End Namespace
