' A SOAP client proxy for a freight service, built on SoapHttpClientProtocol. The constructor
' takes the endpoint URL from application settings and turns on default credentials only when that
' URL points to the local file system. The shadowed Url and UseDefaultCredentials properties share
' the useDefaultCredentialsSetExplicitly flag. That flag lets a later move from a local URL to a
' remote one drop the default credentials that were turned on automatically, while keeping any
' value a caller set on purpose. Each operation has a callback field and a public Completed event
' for the event-based asynchronous call pattern.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_FreteTMSService", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class BasicHttpBinding_FreteTMSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each operation has its own SendOrPostCallback field like this one, one per Completed
        ''' event, so two operations never share a completion callback.
        ''' </summary>
        Private ObterInformacaoServicoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GerarTokenParaAcessoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarParticipanteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarParticipanteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarCentroDeCustoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarCentroDeCustoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarMotoristaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarMotoristaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarTransportadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarTransportadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RealizarPagamentoAvulsoCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarPagamentoAvulsoCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarCombustivelAvulsoCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarCompraValePedagioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RetificarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FinalizarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterDetalhesQuitacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeclararOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private PagarParcelaIndividualOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegistrarParcelaAdicionalOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterInformacaoCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AssociarSubstituirCartaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EncerrarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarCartoesPortadorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ComprarPedagioAvulsoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AtualizarPedagioAvulsoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConfirmarPedagioTAGOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarCompraValePedagioOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ListarRotasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterCustoRotaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarRoteiroOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarRoteiroOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EmitirDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarInformacoesContratacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarTransacoesFinanceirasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarTaxasCalculadasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TrocarPlacaCompraValePedagioTAGOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarSituacaoTransportadorAnttOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarRoteiroCustomizadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalcularValorTabelaFreteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarAtualizarItemReguaImpostoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalcularImpostosFreteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarItemReguaImpostoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalcularValoresPisCofinsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarTerminaisCarregamentoAutorizadosOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once credentials count as chosen, either by a caller or because the constructor saw
        ''' a non-local URL. False only when the constructor enabled them itself for a local
        ''' file-system URL. The Url setter reads it to decide whether it may undo that automatic
        ''' choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first, so the base Url and UseDefaultCredentials exist
            ' before this constructor reads and writes them.
            MyBase.New
            ' This assignment goes through the shadowed Url setter. At this point the base URL is
            ' still unset and the flag is still False, so the setter's check fails on its first
            ' term and only stores the value.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_CIOT_Target_Service_FreteService
            ' IsLocalFileSystemWebService comes from the base class and reports whether the URL
            ' points at the local file system instead of a network endpoint.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Writing through the shadowed property would set the flag to True, so the next
                ' line puts it back to False to mark this value as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote URL the flag is set to True even though no caller chose anything.
                ' The Url setter will then never clear credentials for this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base property only when this type is used directly. Code that holds
        ''' the object as SoapHttpClientProtocol calls the base Url and skips this logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the constructor used a local URL, so the flag is False, and the new
                ' value is a network URL. All three terms are true and credentials are cleared. If
                ' a caller had already set UseDefaultCredentials, the flag is True and the setting
                ' is kept. A move from one local URL to another leaves it alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The base property is written directly so the flag stays False. A later
                    ' local-to-remote change is then still treated as automatic.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the check, because the check must read the previous
                ' address through MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed only so that each write is recorded as an explicit choice; reads pass straight
        ''' through to the base value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once this is set, the Url setter never overrides the caller's credential choice
                ' on this instance, whichever URLs come later.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event ObterInformacaoServicoCompleted As ObterInformacaoServicoCompletedEventHandler
        
        '''<remarks/>
        Public Event GerarTokenParaAcessoCompleted As GerarTokenParaAcessoCompletedEventHandler
        
        '''<remarks/>
        Public Event CadastrarAtualizarParticipanteCompleted As CadastrarAtualizarParticipanteCompletedEventHandler
        
        '''<remarks/>
        Public Event BuscarParticipanteCompleted As BuscarParticipanteCompletedEventHandler
        
        '''<remarks/>
        Public Event CadastrarAtualizarCentroDeCustoCompleted As CadastrarAtualizarCentroDeCustoCompletedEventHandler
        
        '''<remarks/>
        Public Event BuscarCentroDeCustoCompleted As BuscarCentroDeCustoCompletedEventHandler
        
        '''<remarks/>
        Public Event CadastrarAtualizarMotoristaCompleted As CadastrarAtualizarMotoristaCompletedEventHandler
        
        '''<remarks/>
        Public Event BuscarMotoristaCompleted As BuscarMotoristaCompletedEventHandler
        
        '''<remarks/>
        Public Event CadastrarAtualizarTransportadorCompleted As CadastrarAtualizarTransportadorCompletedEventHandler
        
        '''<remarks/>
        Public Event BuscarTransportadorCompleted As BuscarTransportadorCompletedEventHandler
        
    End Class
    
End Namespace
