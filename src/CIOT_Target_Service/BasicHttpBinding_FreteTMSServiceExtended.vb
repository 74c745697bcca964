' Calls a SOAP web service over HTTP by inheriting the framework's SoapHttpClientProtocol, which
' handles envelope serialization and transport. The constructor sets a default endpoint and
' decides whether default Windows credentials apply, based on whether that endpoint is a local
' file-system path. The shadowed Url and UseDefaultCredentials properties share the
' useDefaultCredentialsSetExplicitly flag. Because of it, moving away from a local endpoint drops
' default credentials only when the caller never chose them. Callback fields named after remote
' operations, plus public completion events, support asynchronous delivery of results. With Option
' Strict Off, implicit narrowing conversions and late binding compile without error.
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
     System.Web.Services.WebServiceBindingAttribute(Name:="BasicHttpBinding_FreteTMSServiceExtended", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these fields is named after one remote operation and starts as Nothing.
        ''' SendOrPostCallback is the delegate a SynchronizationContext accepts for posting work, so
        ''' a completion notification can be delivered on the caller's context.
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
        
        ''' <summary>
        ''' Records whether the credential setting was chosen deliberately. After construction it is
        ''' False only when the constructor switched credentials on automatically for a local
        ''' endpoint, and any later assignment through UseDefaultCredentials sets it to True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' Runs the SoapHttpClientProtocol setup before any inherited property is touched
            ' below.
            MyBase.New
            ' This assignment goes through the shadowing Url setter, so the endpoint ends up in
            ' the base class. Callers can replace it later through the same property.
            Me.Url = "https://dev.transportesbra.com.br/frete/TMS/FreteService.svc/extended"
            ' A local file-system endpoint gets default credentials switched on.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the assignment above, because the shadowing UseDefaultCredentials
                ' setter has just set the flag to True. Resetting it to False marks the choice as
                ' automatic, so the Url setter may undo it later.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint keeps the inherited credential setting and counts as explicit,
                ' so a later Url change never clears credentials on its own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the inherited Url so that changing the endpoint can also adjust credentials; the
        ''' getter only reads the base value.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current endpoint is local, credentials were
                ' turned on automatically, and the new endpoint is not local. Example: after
                ' construction with a local path, setting Url to an http address changes default
                ' credentials from True to False. If the caller ever assigned
                ' UseDefaultCredentials, they are left alone.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The old URL is tested before this line, which is why the base value is replaced
                ' only at the end.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the inherited property so that every assignment by a caller is remembered as
        ''' explicit.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once set here, the flag returns to False only in the constructor's
                ' local-endpoint branch, so from now on the Url setter no longer resets
                ' credentials.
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
