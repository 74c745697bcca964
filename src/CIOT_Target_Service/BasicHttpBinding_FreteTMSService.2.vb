' Declares completion events on a SOAP client proxy that inherits SoapHttpClientProtocol, with one
' event for each named remote operation covering toll purchases, routes, documents, ANTT carrier
' checks, freight tables and taxes. Option Strict Off allows late binding and implicit narrowing
' conversions in this file, while Option Explicit On still requires every variable to be declared.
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
        ''' Each event's parameter list comes from its delegate type, so a handler must match that
        ''' delegate's signature. Subscribers attach with AddHandler or through a WithEvents field.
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
        
        ''' <summary>
        ''' The Completed suffix follows the .NET event-based asynchronous naming pattern, and each
        ''' operation has its own event, so a handler subscribes only to the operations it cares
        ''' about.
        ''' </summary>
        Public Event ConsultarSituacaoTransportadorAnttCompleted As ConsultarSituacaoTransportadorAnttCompletedEventHandler
        
        Public Event CadastrarRoteiroCustomizadoCompleted As CadastrarRoteiroCustomizadoCompletedEventHandler
        
        Public Event ConsultarSituacaoEmpresaTransportadorAnttCompleted As ConsultarSituacaoEmpresaTransportadorAnttCompletedEventHandler
        
        Public Event CalcularValorTabelaFreteCompleted As CalcularValorTabelaFreteCompletedEventHandler
        
        Public Event CadastrarAtualizarItemReguaImpostoCompleted As CadastrarAtualizarItemReguaImpostoCompletedEventHandler
        
        Public Event CalcularImpostosFreteCompleted As CalcularImpostosFreteCompletedEventHandler
        
        ''' <summary>
        ''' In Visual Basic, RaiseEvent on an event with no handlers attached does nothing, so
        ''' subscribing to any of these events is optional.
        ''' </summary>
        Public Event BuscarItemReguaImpostoCompleted As BuscarItemReguaImpostoCompletedEventHandler
        
    End Class
    
End Namespace
