Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
    
    ''' <summary>
    ''' SOAP client for the freight-payment service. Each operation has a blocking method, two Async
    ''' overloads and a Completed event. All of them share one endpoint Url and one credential
    ''' setting per instance. The XmlInclude attributes add Response, Pessoa and Request to the
    ''' types the serializer knows beyond those named in the method signatures.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PefServiceSoap", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Response)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Pessoa)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Request))>  _
    Public Class PefService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion delegate per operation. Each stays Nothing until that operation's
        ''' first Async call and is then reused for every later call on this instance.
        ''' </summary>
        Private AdicionarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Created by the first two-argument CancelarOperacaoTransporteAsync call and reused after
        ''' that. All pending calls of this operation share this one delegate, so only the userState
        ''' each carries tells them apart.
        ''' </summary>
        Private CancelarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Points to OnRetificarOperacaoTransporteOperationCompleted once created. Creating a
        ''' PefService allocates none of these delegates, so an instance used only for blocking
        ''' calls leaves every one of them Nothing.
        ''' </summary>
        Private RetificarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EncerrarOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Lazily bound to OnAdicionarViagemOperationCompleted. InvokeAsync calls whatever delegate
        ''' this field holds at the moment AdicionarViagemAsync runs, so this field alone decides
        ''' where completions of that operation go.
        ''' </summary>
        Private AdicionarViagemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AdicionarPagamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CancelarPagamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Serves AlterarDataLiberacaoPagamentoAsync. That operation's request travels under the
        ''' EditarPagamentoRequest element, not an element named after the operation.
        ''' </summary>
        Private AlterarDataLiberacaoPagamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterOperacaoTransporteParaImpressaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConsultarDownloadDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DownloadDocumentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterOperacaoTransportePdfOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Serves the one operation whose response element is read from the service namespace
        ''' instead of the objects namespace.
        ''' </summary>
        Private ObterOperacoesTransporteAgrupadasPdfOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterOperacaoTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The first of four operations whose request parameter is declared nullable. Its delegate
        ''' caching works exactly like the others'.
        ''' </summary>
        Private AbonarQuebraDeFreteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterTransacoesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterVinculoParaTransporteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The field name is the operation name plus OperationCompleted. The Async method and the
        ''' completion handler both refer to it by this exact name, so a rename must change all
        ''' three places together.
        ''' </summary>
        Private ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegistrarQuantidadeDaMercadoriaNoDesembarqueOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegistrarPagamentoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RegistrarPagamentoQuitacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AlterarEntregaDocumentacaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The last of the cached delegates. An instance holds at most one delegate per operation,
        ''' however many Async calls it starts.
        ''' </summary>
        Private AdicionarValeFreteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential choice is final: set by a caller, or fixed by the constructor
        ''' for a non-local endpoint. While False, a local-to-remote Url change may turn default
        ''' credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings. Default credentials are switched on only
        ''' for a local endpoint, and in that case they stay eligible for automatic removal if the
        ''' Url later changes to a remote one.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs before any member of this class is touched. The overriding
            ' Url setter then reads base values that are already initialized, including the base
            ' UseDefaultCredentials, which starts as False.
            MyBase.New
            ' Goes through the overriding Url setter. At this point the explicit flag is still at
            ' its initial False, and MyBase.Url holds the base class default rather than a local
            ' address, so the setter makes no credential change here.
            Me.Url = My.MySettings.Default.CentralDranolix_Net_CIOT_efrete_PEF_PefService
            ' For any non-local endpoint, the else branch records the credential choice as
            ' explicit. From then on, moving to a local Url does not enable default credentials.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowing property rather than MyBase. The base value
                ' becomes True, so requests to the local endpoint carry the credentials of the
                ' current security context without the caller setting any.
                Me.UseDefaultCredentials = true
                ' This line must stay after the one above. Assigning through the shadowing
                ' UseDefaultCredentials property sets this flag to True, and resetting it here
                ' marks the local default as implicit. Only an implicit default can be cleared by
                ' the Url setter when the endpoint later moves to a remote host. If the two lines
                ' are swapped, default credentials stay on for remote hosts.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Here the flag counts as explicit even though no caller set
                ' UseDefaultCredentials. To use default credentials against a remote host, a
                ' caller must still assign the property through a PefService reference.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Overloads with the same signature hides the base Url property by name and signature.
        ''' Code that holds this object as SoapHttpClientProtocol or WebClientProtocol sets the base
        ''' Url directly and skips the credential adjustment below.
        ''' </summary>
        Public Overloads Property Url() As String
            Get
                ' Reading Url has no side effects. Only the setter can change the credential
                ' setting, and only when the endpoint leaves localhost.
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when all three hold: the current Url is local,
                ' the caller never set UseDefaultCredentials, and the new Url is not local. For
                ' example, moving from a local port 8080 endpoint to a remote host turns them off,
                ' while moving from remote to local never turns them on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, not the shadowing one, so the explicit
                    ' flag stays False. Going through Me.UseDefaultCredentials would mark the
                    ' value as caller-chosen and stop later Url changes from adjusting it.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The check above reads MyBase.Url as the previous endpoint, so the assignment
                ' must come after it. Otherwise old and new values would be the same and the
                ' local-to-remote transition could never be detected.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows hides the base property, so only assignments made through a PefService-typed
        ''' reference mark the credentials as explicit. Any explicit assignment, including False,
        ''' sets the flag. After that, Url changes never touch the setting again.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Returns the base value whether the constructor, the Url setter or a caller last
                ' changed it. The explicit flag is private, so the getter does not reveal which
                ' one did.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Every set lands here, even one that repeats the current value. For example,
                ' setting True on a localhost endpoint leaves the value unchanged, but it now
                ' survives a later move to a remote Url.
                MyBase.UseDefaultCredentials = value
                ' Once True, this flag is never reset by the Url setter. Only the constructor's
                ' local-endpoint branch sets it back to False.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completed events are raised only for calls started through the matching Async method.
        ''' Blocking calls never raise them.
        ''' </summary>
        Public Event AdicionarOperacaoTransporteCompleted As AdicionarOperacaoTransporteCompletedEventHandler
        
        ''' <summary>
        ''' Raised once for each CancelarOperacaoTransporteAsync call that finishes while at least
        ''' one handler is attached. The sender handlers receive is this PefService instance.
        ''' </summary>
        Public Event CancelarOperacaoTransporteCompleted As CancelarOperacaoTransporteCompletedEventHandler
        
        Public Event RetificarOperacaoTransporteCompleted As RetificarOperacaoTransporteCompletedEventHandler
        
        Public Event EncerrarOperacaoTransporteCompleted As EncerrarOperacaoTransporteCompletedEventHandler
        
        Public Event AdicionarViagemCompleted As AdicionarViagemCompletedEventHandler
        
        ''' <summary>
        ''' Whether handlers exist is checked only when the completion runs. A handler attached
        ''' after an AdicionarPagamentoAsync call has finished never sees that call, while one
        ''' attached before completion does.
        ''' </summary>
        Public Event AdicionarPagamentoCompleted As AdicionarPagamentoCompletedEventHandler
        
        Public Event CancelarPagamentoCompleted As CancelarPagamentoCompletedEventHandler
        
        Public Event AlterarDataLiberacaoPagamentoCompleted As AlterarDataLiberacaoPagamentoCompletedEventHandler
        
        Public Event ObterOperacaoTransporteParaImpressaoCompleted As ObterOperacaoTransporteParaImpressaoCompletedEventHandler
        
        Public Event ConsultarDownloadDocumentoCompleted As ConsultarDownloadDocumentoCompletedEventHandler
        
        Public Event DownloadDocumentoCompleted As DownloadDocumentoCompletedEventHandler
        
        Public Event ObterOperacaoTransportePdfCompleted As ObterOperacaoTransportePdfCompletedEventHandler
        
        ''' <summary>
        ''' Reports ObterOperacoesTransporteAgrupadasPdfAsync results. The response is read under
        ''' the service namespace, the same rule as the blocking method.
        ''' </summary>
        Public Event ObterOperacoesTransporteAgrupadasPdfCompleted As ObterOperacoesTransporteAgrupadasPdfCompletedEventHandler
        
        Public Event ObterOperacaoTransporteCompleted As ObterOperacaoTransporteCompletedEventHandler
        
        Public Event AbonarQuebraDeFreteCompleted As AbonarQuebraDeFreteCompletedEventHandler
        
        Public Event ObterTransacoesCompleted As ObterTransacoesCompletedEventHandler
        
        Public Event ObterVinculoParaTransporteCompleted As ObterVinculoParaTransporteCompletedEventHandler
        
        Public Event ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompleted As ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompletedEventHandler
        
        Public Event RegistrarQuantidadeDaMercadoriaNoDesembarqueCompleted As RegistrarQuantidadeDaMercadoriaNoDesembarqueCompletedEventHandler
        
        Public Event RegistrarPagamentoCompleted As RegistrarPagamentoCompletedEventHandler
        
        Public Event RegistrarPagamentoQuitacaoCompleted As RegistrarPagamentoQuitacaoCompletedEventHandler
        
        Public Event AlterarEntregaDocumentacaoCompleted As AlterarEntregaDocumentacaoCompletedEventHandler
        
        ''' <summary>
        ''' With several handlers attached to one event, all of them run for the same completion in
        ''' the order they were added, as for any multicast delegate.
        ''' </summary>
        Public Event AdicionarValeFreteCompleted As AdicionarValeFreteCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal wrapped call. The request and response travel inside wrapper elements
        ''' in the service namespace, and the attribute's first argument is sent as the SOAP action.
        ''' The request parameter is serialized as an element named after the parameter, in the
        ''' objects namespace. Renaming the parameter therefore changes the element the service
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdicionarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal AdicionarOperacaoTransporteRequest As AdicionarOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AdicionarOperacaoTransporteResponse
            ' The operation name string must match the name of a method on this class that carries
            ' SoapDocumentMethodAttribute, because the base class looks up the message layout by
            ' that name. The object array follows the parameter order.
            Dim results() As Object = Me.Invoke("AdicionarOperacaoTransporte", New Object() {AdicionarOperacaoTransporteRequest})
            ' Element 0 holds the deserialized return value. The response element is declared
            ' nullable, so Nothing can come back. A SOAP fault surfaces as a SoapException from
            ' Invoke instead of a return value.
            Return CType(results(0),AdicionarOperacaoTransporteResponse)
        End Function
        
        ''' <summary>
        ''' Starts the call with Nothing as userState. Use the two-argument overload to tag the call
        ''' for correlation or for CancelAsync.
        ''' </summary>
        Public Overloads Sub AdicionarOperacaoTransporteAsync(ByVal AdicionarOperacaoTransporteRequest As AdicionarOperacaoTransporteRequest)
            ' Forwards with Nothing, so the delegate caching and the InvokeAsync call exist only
            ' in the two-argument overload. Any change made there applies to both forms.
            Me.AdicionarOperacaoTransporteAsync(AdicionarOperacaoTransporteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState may be any object, including Nothing. To cancel this call later, keep the same
        ''' object and pass it to CancelAsync. To match completions to requests, give each call its
        ''' own object.
        ''' </summary>
        Public Overloads Sub AdicionarOperacaoTransporteAsync(ByVal AdicionarOperacaoTransporteRequest As AdicionarOperacaoTransporteRequest, ByVal userState As Object)
            ' Builds the completion delegate once per instance. If two threads race on the first
            ' call, each produces an equivalent delegate bound to the same handler.
            If (Me.AdicionarOperacaoTransporteOperationCompleted Is Nothing) Then
                ' AddressOf on an instance method binds the delegate to this object. Completions
                ' therefore always raise the event on the PefService that started the call, never
                ' on another instance.
                Me.AdicionarOperacaoTransporteOperationCompleted = AddressOf Me.OnAdicionarOperacaoTransporteOperationCompleted
            End If
            ' Returns as soon as the request is queued. Completion arrives later through the
            ' delegate, which the base class posts through the synchronization context captured
            ' when the call started. userState is handed back unchanged in the event arguments.
            Me.InvokeAsync("AdicionarOperacaoTransporte", New Object() {AdicionarOperacaoTransporteRequest}, Me.AdicionarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Private, so it is reached only through the cached delegate that the base class calls
        ''' when an AdicionarOperacaoTransporteAsync call finishes, succeeds, fails or is cancelled.
        ''' </summary>
        Private Sub OnAdicionarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the result, any error and any cancellation are discarded
            ' without notice.
            If (Not (Me.AdicionarOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The argument is always the InvokeCompletedEventArgs the base class produced for
                ' this call. Results(0) holds the response, and Error holds any fault or transport
                ' exception instead of its being thrown.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards results, error, cancellation flag and userState unchanged. Handlers
                ' should check Error and Cancelled before reading the result.
                RaiseEvent AdicionarOperacaoTransporteCompleted(Me, New AdicionarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same blocking, Async and Completed pattern as AdicionarOperacaoTransporte. The request
        ''' element name comes from the parameter name, and the response may be Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/CancelarOperacaoTransporte", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal CancelarOperacaoTransporteRequest As CancelarOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> CancelarOperacaoTransporteResponse
            ' Blocks the calling thread until the reply is read or the inherited Timeout expires.
            ' The single array element matches the single parameter; a second parameter would need
            ' a second element in declaration order.
            Dim results() As Object = Me.Invoke("CancelarOperacaoTransporte", New Object() {CancelarOperacaoTransporteRequest})
            ' When the reply holds a nil or absent response element, CType of Nothing yields
            ' Nothing without error. Callers must therefore test the result before reading its
            ' members.
            Return CType(results(0),CancelarOperacaoTransporteResponse)
        End Function
        
        ''' <summary>
        ''' Starts the call with no userState. When the Completed event arrives, it cannot be told
        ''' apart from other calls started the same way.
        ''' </summary>
        Public Overloads Sub CancelarOperacaoTransporteAsync(ByVal CancelarOperacaoTransporteRequest As CancelarOperacaoTransporteRequest)
            Me.CancelarOperacaoTransporteAsync(CancelarOperacaoTransporteRequest, Nothing)
        End Sub
        
        Public Overloads Sub CancelarOperacaoTransporteAsync(ByVal CancelarOperacaoTransporteRequest As CancelarOperacaoTransporteRequest, ByVal userState As Object)
            ' Checked on every call, but only the first call of this operation on this instance
            ' finds the field empty.
            If (Me.CancelarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CancelarOperacaoTransporteOperationCompleted = AddressOf Me.OnCancelarOperacaoTransporteOperationCompleted
            End If
            ' This name string and the one in the blocking method must be identical. Otherwise the
            ' base class cannot find the message layout for one of the two paths.
            Me.InvokeAsync("CancelarOperacaoTransporte", New Object() {CancelarOperacaoTransporteRequest}, Me.CancelarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class completion for every CancelarOperacaoTransporteAsync call,
        ''' whether it succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnCancelarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' Reads the hidden backing field that Visual Basic creates for a Public Event. When it
            ' is Nothing, neither the cast nor the event arguments object is built.
            If (Not (Me.CancelarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes on the whole Results array rather than only element 0, so the event
                ' arguments type picks the response out itself.
                RaiseEvent CancelarOperacaoTransporteCompleted(Me, New CancelarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/RetificarOperacaoTransporte", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetificarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal RetificarOperacaoTransporteRequest As RetificarOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> RetificarOperacaoTransporteResponse
            ' A transport failure throws WebException and a SOAP fault throws SoapException from
            ' here. This class catches neither, so callers of the blocking form must handle both.
            Dim results() As Object = Me.Invoke("RetificarOperacaoTransporte", New Object() {RetificarOperacaoTransporteRequest})
            ' Returns the object the XmlSerializer built from the reply. This class keeps no
            ' reference to it, so the caller has sole use of it.
            Return CType(results(0),RetificarOperacaoTransporteResponse)
        End Function
        
        Public Overloads Sub RetificarOperacaoTransporteAsync(ByVal RetificarOperacaoTransporteRequest As RetificarOperacaoTransporteRequest)
            Me.RetificarOperacaoTransporteAsync(RetificarOperacaoTransporteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Each call sends its own request, and several RetificarOperacaoTransporteAsync calls may
        ''' be pending at once on this instance.
        ''' </summary>
        Public Overloads Sub RetificarOperacaoTransporteAsync(ByVal RetificarOperacaoTransporteRequest As RetificarOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.RetificarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.RetificarOperacaoTransporteOperationCompleted = AddressOf Me.OnRetificarOperacaoTransporteOperationCompleted
            End If
            ' A new one-element argument array is built on every call, and this class does not
            ' keep it after InvokeAsync returns.
            Me.InvokeAsync("RetificarOperacaoTransporte", New Object() {RetificarOperacaoTransporteRequest}, Me.RetificarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetificarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' If the last handler was removed while the call was pending, the completion is
            ' dropped at this point, including any Error it carried.
            If (Not (Me.RetificarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is passed through as well. When it is True, handlers should not read
                ' the response.
                RaiseEvent RetificarOperacaoTransporteCompleted(Me, New RetificarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EncerrarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal EncerrarOperacaoTransporteRequest As EncerrarOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> EncerrarOperacaoTransporteResponse
            ' The request element here is not nullable. A Nothing request is therefore left out of
            ' the wrapper element instead of being sent with a nil marker.
            Dim results() As Object = Me.Invoke("EncerrarOperacaoTransporte", New Object() {EncerrarOperacaoTransporteRequest})
            ' Results holds the return value followed by any ByRef parameters. None are declared
            ' here, so the array has exactly one element.
            Return CType(results(0),EncerrarOperacaoTransporteResponse)
        End Function
        
        Public Overloads Sub EncerrarOperacaoTransporteAsync(ByVal EncerrarOperacaoTransporteRequest As EncerrarOperacaoTransporteRequest)
            Me.EncerrarOperacaoTransporteAsync(EncerrarOperacaoTransporteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Call this from the thread that should run the EncerrarOperacaoTransporteCompleted
        ''' handlers, for example a form's UI thread when handlers touch controls.
        ''' </summary>
        Public Overloads Sub EncerrarOperacaoTransporteAsync(ByVal EncerrarOperacaoTransporteRequest As EncerrarOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.EncerrarOperacaoTransporteOperationCompleted Is Nothing) Then
                ' Runs once per instance. Later calls skip this line, so the delegate is allocated
                ' a single time however many calls follow.
                Me.EncerrarOperacaoTransporteOperationCompleted = AddressOf Me.OnEncerrarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("EncerrarOperacaoTransporte", New Object() {EncerrarOperacaoTransporteRequest}, Me.EncerrarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Mirrors every other completion handler in this class. Only the event and the event
        ''' arguments type differ.
        ''' </summary>
        Private Sub OnEncerrarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.EncerrarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new event arguments object is created for each completion, so handlers of
                ' different calls never share one.
                RaiseEvent EncerrarOperacaoTransporteCompleted(Me, New EncerrarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AdicionarViagem", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdicionarViagem(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal AdicionarViagemRequest As AdicionarViagemRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AdicionarViagemResponse
            ' The synchronous counterpart of AdicionarViagemAsync. Both send the same message
            ' because they pass the same operation name and the same one-element argument array.
            Dim results() As Object = Me.Invoke("AdicionarViagem", New Object() {AdicionarViagemRequest})
            ' A nil response element and an absent one both come back as Nothing. Neither is
            ' replaced by an empty object.
            Return CType(results(0),AdicionarViagemResponse)
        End Function
        
        ''' <summary>
        ''' For a completion that must be matched to its request or cancelled individually, use the
        ''' overload that takes userState.
        ''' </summary>
        Public Overloads Sub AdicionarViagemAsync(ByVal AdicionarViagemRequest As AdicionarViagemRequest)
            Me.AdicionarViagemAsync(AdicionarViagemRequest, Nothing)
        End Sub
        
        Public Overloads Sub AdicionarViagemAsync(ByVal AdicionarViagemRequest As AdicionarViagemRequest, ByVal userState As Object)
            If (Me.AdicionarViagemOperationCompleted Is Nothing) Then
                Me.AdicionarViagemOperationCompleted = AddressOf Me.OnAdicionarViagemOperationCompleted
            End If
            ' Returns before the service replies. The AdicionarViagemCompleted event is the only
            ' place the response to this call appears.
            Me.InvokeAsync("AdicionarViagem", New Object() {AdicionarViagemRequest}, Me.AdicionarViagemOperationCompleted, userState)
        End Sub
        
        Private Sub OnAdicionarViagemOperationCompleted(ByVal arg As Object)
            If (Not (Me.AdicionarViagemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and the results arrive together. When Error is set, the response in
                ' Results should not be relied on.
                RaiseEvent AdicionarViagemCompleted(Me, New AdicionarViagemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AdicionarPagamento", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdicionarPagamento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal AdicionarPagamentoRequest As AdicionarPagamentoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AdicionarPagamentoResponse
            ' A request object that the XmlSerializer cannot write makes this call fail with the
            ' serializer's InvalidOperationException instead of returning a response.
            Dim results() As Object = Me.Invoke("AdicionarPagamento", New Object() {AdicionarPagamentoRequest})
            Return CType(results(0),AdicionarPagamentoResponse)
        End Function
        
        Public Overloads Sub AdicionarPagamentoAsync(ByVal AdicionarPagamentoRequest As AdicionarPagamentoRequest)
            Me.AdicionarPagamentoAsync(AdicionarPagamentoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starting this operation twice with the same userState object makes the two completions
        ''' indistinguishable to handlers, which see only that object.
        ''' </summary>
        Public Overloads Sub AdicionarPagamentoAsync(ByVal AdicionarPagamentoRequest As AdicionarPagamentoRequest, ByVal userState As Object)
            If (Me.AdicionarPagamentoOperationCompleted Is Nothing) Then
                Me.AdicionarPagamentoOperationCompleted = AddressOf Me.OnAdicionarPagamentoOperationCompleted
            End If
            ' A Nothing request goes through the same serializer path as in the blocking call and
            ' is left out of the wrapper.
            Me.InvokeAsync("AdicionarPagamento", New Object() {AdicionarPagamentoRequest}, Me.AdicionarPagamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAdicionarPagamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AdicionarPagamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The userState given to AdicionarPagamentoAsync comes back here unchanged, so
                ' handlers can match this completion to the request that caused it.
                RaiseEvent AdicionarPagamentoCompleted(Me, New AdicionarPagamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/CancelarPagamento", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarPagamento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal CancelarPagamentoRequest As CancelarPagamentoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> CancelarPagamentoResponse
            ' Each blocking call makes its own HTTP request. It uses the Url and credential
            ' settings the instance holds when the call starts.
            Dim results() As Object = Me.Invoke("CancelarPagamento", New Object() {CancelarPagamentoRequest})
            Return CType(results(0),CancelarPagamentoResponse)
        End Function
        
        Public Overloads Sub CancelarPagamentoAsync(ByVal CancelarPagamentoRequest As CancelarPagamentoRequest)
            Me.CancelarPagamentoAsync(CancelarPagamentoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Attach CancelarPagamentoCompleted handlers before calling. Whether handlers exist is
        ''' checked only when the completion runs.
        ''' </summary>
        Public Overloads Sub CancelarPagamentoAsync(ByVal CancelarPagamentoRequest As CancelarPagamentoRequest, ByVal userState As Object)
            If (Me.CancelarPagamentoOperationCompleted Is Nothing) Then
                Me.CancelarPagamentoOperationCompleted = AddressOf Me.OnCancelarPagamentoOperationCompleted
            End If
            ' The SOAP action and both namespaces come from the attribute on CancelarPagamento,
            ' which the base class finds through this name string.
            Me.InvokeAsync("CancelarPagamento", New Object() {CancelarPagamentoRequest}, Me.CancelarPagamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarPagamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarPagamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Arguments go out in the order results, error, cancelled, userState, so the event
                ' arguments constructor must accept them in that order.
                RaiseEvent CancelarPagamentoCompleted(Me, New CancelarPagamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The wire element for this request is EditarPagamentoRequest, taken from the parameter
        ''' name, not from the type name AlterarDataLiberacaoPagamentoRequest. Keep the parameter
        ''' name as it is, or the service receives a different element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AlterarDataLiberacaoPagamento", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AlterarDataLiberacaoPagamento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal EditarPagamentoRequest As AlterarDataLiberacaoPagamentoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AlterarDataLiberacaoPagamentoResponse
            ' The array carries only the value. The element name EditarPagamentoRequest comes from
            ' the parameter of this method, the one the base class finds by the operation name.
            Dim results() As Object = Me.Invoke("AlterarDataLiberacaoPagamento", New Object() {EditarPagamentoRequest})
            ' The response type and element keep the operation's name. Only the request side uses
            ' the different name.
            Return CType(results(0),AlterarDataLiberacaoPagamentoResponse)
        End Function
        
        ''' <summary>
        ''' Keeps the same parameter name as the blocking method, so both paths send the same
        ''' element.
        ''' </summary>
        Public Overloads Sub AlterarDataLiberacaoPagamentoAsync(ByVal EditarPagamentoRequest As AlterarDataLiberacaoPagamentoRequest)
            Me.AlterarDataLiberacaoPagamentoAsync(EditarPagamentoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The element name sent is set by the blocking method's parameter, which the base class
        ''' finds through the operation name below. Renaming this parameter alone leaves the wire
        ''' format unchanged.
        ''' </summary>
        Public Overloads Sub AlterarDataLiberacaoPagamentoAsync(ByVal EditarPagamentoRequest As AlterarDataLiberacaoPagamentoRequest, ByVal userState As Object)
            If (Me.AlterarDataLiberacaoPagamentoOperationCompleted Is Nothing) Then
                Me.AlterarDataLiberacaoPagamentoOperationCompleted = AddressOf Me.OnAlterarDataLiberacaoPagamentoOperationCompleted
            End If
            Me.InvokeAsync("AlterarDataLiberacaoPagamento", New Object() {EditarPagamentoRequest}, Me.AlterarDataLiberacaoPagamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAlterarDataLiberacaoPagamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AlterarDataLiberacaoPagamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AlterarDataLiberacaoPagamentoCompleted(Me, New AlterarDataLiberacaoPagamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteParaImpressao", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterOperacaoTransporteParaImpressao(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal ObterOperacaoTransporteParaImpressaoRequest As ObterOperacaoTransporteParaImpressaoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ObterOperacaoTransporteParaImpressaoResponse
            ' Apart from its SOAP action and element names, this operation's request and response
            ' handling matches the other operations with non-nullable requests.
            Dim results() As Object = Me.Invoke("ObterOperacaoTransporteParaImpressao", New Object() {ObterOperacaoTransporteParaImpressaoRequest})
            Return CType(results(0),ObterOperacaoTransporteParaImpressaoResponse)
        End Function
        
        Public Overloads Sub ObterOperacaoTransporteParaImpressaoAsync(ByVal ObterOperacaoTransporteParaImpressaoRequest As ObterOperacaoTransporteParaImpressaoRequest)
            Me.ObterOperacaoTransporteParaImpressaoAsync(ObterOperacaoTransporteParaImpressaoRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterOperacaoTransporteParaImpressaoAsync(ByVal ObterOperacaoTransporteParaImpressaoRequest As ObterOperacaoTransporteParaImpressaoRequest, ByVal userState As Object)
            If (Me.ObterOperacaoTransporteParaImpressaoOperationCompleted Is Nothing) Then
                Me.ObterOperacaoTransporteParaImpressaoOperationCompleted = AddressOf Me.OnObterOperacaoTransporteParaImpressaoOperationCompleted
            End If
            Me.InvokeAsync("ObterOperacaoTransporteParaImpressao", New Object() {ObterOperacaoTransporteParaImpressaoRequest}, Me.ObterOperacaoTransporteParaImpressaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterOperacaoTransporteParaImpressaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterOperacaoTransporteParaImpressaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterOperacaoTransporteParaImpressaoCompleted(Me, New ObterOperacaoTransporteParaImpressaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ConsultarDownloadDocumento", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarDownloadDocumento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal ConsultarDownloadDocumentoRequest As ConsultarDownloadDocumentoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ConsultarDownloadDocumentoResponse
            ' On a slow service the caller waits for up to the inherited Timeout value. That limit
            ' applies to each call separately.
            Dim results() As Object = Me.Invoke("ConsultarDownloadDocumento", New Object() {ConsultarDownloadDocumentoRequest})
            Return CType(results(0),ConsultarDownloadDocumentoResponse)
        End Function
        
        Public Overloads Sub ConsultarDownloadDocumentoAsync(ByVal ConsultarDownloadDocumentoRequest As ConsultarDownloadDocumentoRequest)
            Me.ConsultarDownloadDocumentoAsync(ConsultarDownloadDocumentoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Several pending calls of this operation reach the handler in the order they finish,
        ''' which need not be the order they were started.
        ''' </summary>
        Public Overloads Sub ConsultarDownloadDocumentoAsync(ByVal ConsultarDownloadDocumentoRequest As ConsultarDownloadDocumentoRequest, ByVal userState As Object)
            If (Me.ConsultarDownloadDocumentoOperationCompleted Is Nothing) Then
                Me.ConsultarDownloadDocumentoOperationCompleted = AddressOf Me.OnConsultarDownloadDocumentoOperationCompleted
            End If
            Me.InvokeAsync("ConsultarDownloadDocumento", New Object() {ConsultarDownloadDocumentoRequest}, Me.ConsultarDownloadDocumentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarDownloadDocumentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConsultarDownloadDocumentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConsultarDownloadDocumentoCompleted(Me, New ConsultarDownloadDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/DownloadDocumento", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadDocumento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal DownloadDocumentoRequest As DownloadDocumentoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> DownloadDocumentoResponse
            ' Returns only after the whole reply has been deserialized. The response object never
            ' exists in a partly read state.
            Dim results() As Object = Me.Invoke("DownloadDocumento", New Object() {DownloadDocumentoRequest})
            Return CType(results(0),DownloadDocumentoResponse)
        End Function
        
        Public Overloads Sub DownloadDocumentoAsync(ByVal DownloadDocumentoRequest As DownloadDocumentoRequest)
            Me.DownloadDocumentoAsync(DownloadDocumentoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Pass a distinct userState object for each call to match each DownloadDocumentoCompleted
        ''' event to its request.
        ''' </summary>
        Public Overloads Sub DownloadDocumentoAsync(ByVal DownloadDocumentoRequest As DownloadDocumentoRequest, ByVal userState As Object)
            If (Me.DownloadDocumentoOperationCompleted Is Nothing) Then
                Me.DownloadDocumentoOperationCompleted = AddressOf Me.OnDownloadDocumentoOperationCompleted
            End If
            Me.InvokeAsync("DownloadDocumento", New Object() {DownloadDocumentoRequest}, Me.DownloadDocumentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnDownloadDocumentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.DownloadDocumentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DownloadDocumentoCompleted(Me, New DownloadDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransportePdf", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterOperacaoTransportePdf(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal ObterOperacaoTransportePdfRequest As ObterOperacaoTransportePdfRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ObterOperacaoTransportePdfResponse
            ' The response element is nullable and read in the objects namespace, unlike
            ' ObterOperacoesTransporteAgrupadasPdf.
            Dim results() As Object = Me.Invoke("ObterOperacaoTransportePdf", New Object() {ObterOperacaoTransportePdfRequest})
            Return CType(results(0),ObterOperacaoTransportePdfResponse)
        End Function
        
        Public Overloads Sub ObterOperacaoTransportePdfAsync(ByVal ObterOperacaoTransportePdfRequest As ObterOperacaoTransportePdfRequest)
            Me.ObterOperacaoTransportePdfAsync(ObterOperacaoTransportePdfRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterOperacaoTransportePdfAsync(ByVal ObterOperacaoTransportePdfRequest As ObterOperacaoTransportePdfRequest, ByVal userState As Object)
            If (Me.ObterOperacaoTransportePdfOperationCompleted Is Nothing) Then
                Me.ObterOperacaoTransportePdfOperationCompleted = AddressOf Me.OnObterOperacaoTransportePdfOperationCompleted
            End If
            Me.InvokeAsync("ObterOperacaoTransportePdf", New Object() {ObterOperacaoTransportePdfRequest}, Me.ObterOperacaoTransportePdfOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterOperacaoTransportePdfOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterOperacaoTransportePdfCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterOperacaoTransportePdfCompleted(Me, New ObterOperacaoTransportePdfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other operations, the return value carries no XmlElementAttribute. The
        ''' response element is matched in the wrapper's namespace rather than the objects
        ''' namespace, and it is not declared nullable. Adding or removing such an attribute changes
        ''' which element is read.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterOperacoesTransporteAgrupadasPdf", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterOperacoesTransporteAgrupadasPdf(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal ObterOperacoesTransporteAgrupadasPdfRequest As ObterOperacoesTransporteAgrupadasPdfRequest) As ObterOperacoesTransporteAgrupadasPdfResponse
            ' The request side follows the common layout, a non-nullable element in the objects
            ' namespace. Only the response mapping differs, and it comes from this method's
            ' signature, not from this call.
            Dim results() As Object = Me.Invoke("ObterOperacoesTransporteAgrupadasPdf", New Object() {ObterOperacoesTransporteAgrupadasPdfRequest})
            ' A response element that the serializer does not match under the service namespace is
            ' skipped. The result is then Nothing rather than an exception.
            Return CType(results(0),ObterOperacoesTransporteAgrupadasPdfResponse)
        End Function
        
        Public Overloads Sub ObterOperacoesTransporteAgrupadasPdfAsync(ByVal ObterOperacoesTransporteAgrupadasPdfRequest As ObterOperacoesTransporteAgrupadasPdfRequest)
            Me.ObterOperacoesTransporteAgrupadasPdfAsync(ObterOperacoesTransporteAgrupadasPdfRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterOperacoesTransporteAgrupadasPdfAsync(ByVal ObterOperacoesTransporteAgrupadasPdfRequest As ObterOperacoesTransporteAgrupadasPdfRequest, ByVal userState As Object)
            If (Me.ObterOperacoesTransporteAgrupadasPdfOperationCompleted Is Nothing) Then
                Me.ObterOperacoesTransporteAgrupadasPdfOperationCompleted = AddressOf Me.OnObterOperacoesTransporteAgrupadasPdfOperationCompleted
            End If
            ' Uses the same name string, so the asynchronous path reads the response under the
            ' same namespace rule as the blocking one.
            Me.InvokeAsync("ObterOperacoesTransporteAgrupadasPdf", New Object() {ObterOperacoesTransporteAgrupadasPdfRequest}, Me.ObterOperacoesTransporteAgrupadasPdfOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterOperacoesTransporteAgrupadasPdfOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterOperacoesTransporteAgrupadasPdfCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterOperacoesTransporteAgrupadasPdfCompleted(Me, New ObterOperacoesTransporteAgrupadasPdfCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporte", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal ObterOperacaoTransporteRequest As ObterOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ObterOperacaoTransporteResponse
            ' Nothing is cached between calls. Each call reaches the service and returns a newly
            ' built response object.
            Dim results() As Object = Me.Invoke("ObterOperacaoTransporte", New Object() {ObterOperacaoTransporteRequest})
            Return CType(results(0),ObterOperacaoTransporteResponse)
        End Function
        
        Public Overloads Sub ObterOperacaoTransporteAsync(ByVal ObterOperacaoTransporteRequest As ObterOperacaoTransporteRequest)
            Me.ObterOperacaoTransporteAsync(ObterOperacaoTransporteRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterOperacaoTransporteAsync(ByVal ObterOperacaoTransporteRequest As ObterOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.ObterOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.ObterOperacaoTransporteOperationCompleted = AddressOf Me.OnObterOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("ObterOperacaoTransporte", New Object() {ObterOperacaoTransporteRequest}, Me.ObterOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterOperacaoTransporteCompleted(Me, New ObterOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request is declared nullable. Passing Nothing sends an element marked xsi:nil
        ''' instead of leaving it out. The same holds for ObterTransacoes,
        ''' ObterVinculoParaTransporte and
        ''' ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoCliente.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AbonarQuebraDeFrete", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AbonarQuebraDeFrete(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ByVal AbonarQuebraDeFreteRequest As AbonarQuebraDeFreteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AbonarQuebraDeFreteResponse
            ' The nullable setting lives on the parameter attribute. Removing IsNullable there
            ' would make a Nothing request leave the element out instead of sending it marked nil.
            Dim results() As Object = Me.Invoke("AbonarQuebraDeFrete", New Object() {AbonarQuebraDeFreteRequest})
            Return CType(results(0),AbonarQuebraDeFreteResponse)
        End Function
        
        Public Overloads Sub AbonarQuebraDeFreteAsync(ByVal AbonarQuebraDeFreteRequest As AbonarQuebraDeFreteRequest)
            Me.AbonarQuebraDeFreteAsync(AbonarQuebraDeFreteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The nullable request rule of the blocking method applies here too, because the message
        ''' layout is looked up by the operation name.
        ''' </summary>
        Public Overloads Sub AbonarQuebraDeFreteAsync(ByVal AbonarQuebraDeFreteRequest As AbonarQuebraDeFreteRequest, ByVal userState As Object)
            If (Me.AbonarQuebraDeFreteOperationCompleted Is Nothing) Then
                Me.AbonarQuebraDeFreteOperationCompleted = AddressOf Me.OnAbonarQuebraDeFreteOperationCompleted
            End If
            Me.InvokeAsync("AbonarQuebraDeFrete", New Object() {AbonarQuebraDeFreteRequest}, Me.AbonarQuebraDeFreteOperationCompleted, userState)
        End Sub
        
        Private Sub OnAbonarQuebraDeFreteOperationCompleted(ByVal arg As Object)
            If (Not (Me.AbonarQuebraDeFreteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AbonarQuebraDeFreteCompleted(Me, New AbonarQuebraDeFreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nullable request, as for AbonarQuebraDeFrete: Nothing goes out as a nil element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterTransacoes", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterTransacoes(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ByVal ObterTransacoesRequest As ObterTransacoesRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ObterTransacoesResponse
            ' On the way back, a nil response element becomes Nothing, just as a Nothing request
            ' goes out as a nil element.
            Dim results() As Object = Me.Invoke("ObterTransacoes", New Object() {ObterTransacoesRequest})
            Return CType(results(0),ObterTransacoesResponse)
        End Function
        
        Public Overloads Sub ObterTransacoesAsync(ByVal ObterTransacoesRequest As ObterTransacoesRequest)
            Me.ObterTransacoesAsync(ObterTransacoesRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterTransacoesAsync(ByVal ObterTransacoesRequest As ObterTransacoesRequest, ByVal userState As Object)
            If (Me.ObterTransacoesOperationCompleted Is Nothing) Then
                Me.ObterTransacoesOperationCompleted = AddressOf Me.OnObterTransacoesOperationCompleted
            End If
            Me.InvokeAsync("ObterTransacoes", New Object() {ObterTransacoesRequest}, Me.ObterTransacoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterTransacoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterTransacoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterTransacoesCompleted(Me, New ObterTransacoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nullable request, as for AbonarQuebraDeFrete: Nothing goes out as a nil element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterVinculoParaTransporte", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterVinculoParaTransporte(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ByVal ObterVinculoParaTransporteRequest As ObterVinculoParaTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ObterVinculoParaTransporteResponse
            ' A SoapException thrown from here carries the fault code and detail the service sent,
            ' in its Code and Detail properties.
            Dim results() As Object = Me.Invoke("ObterVinculoParaTransporte", New Object() {ObterVinculoParaTransporteRequest})
            Return CType(results(0),ObterVinculoParaTransporteResponse)
        End Function
        
        Public Overloads Sub ObterVinculoParaTransporteAsync(ByVal ObterVinculoParaTransporteRequest As ObterVinculoParaTransporteRequest)
            Me.ObterVinculoParaTransporteAsync(ObterVinculoParaTransporteRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterVinculoParaTransporteAsync(ByVal ObterVinculoParaTransporteRequest As ObterVinculoParaTransporteRequest, ByVal userState As Object)
            If (Me.ObterVinculoParaTransporteOperationCompleted Is Nothing) Then
                Me.ObterVinculoParaTransporteOperationCompleted = AddressOf Me.OnObterVinculoParaTransporteOperationCompleted
            End If
            Me.InvokeAsync("ObterVinculoParaTransporte", New Object() {ObterVinculoParaTransporteRequest}, Me.ObterVinculoParaTransporteOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterVinculoParaTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterVinculoParaTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterVinculoParaTransporteCompleted(Me, New ObterVinculoParaTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nullable request, as for AbonarQuebraDeFrete. The operation name string passed to Invoke
        ''' must match this method name exactly, despite its length.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoCliente", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoCliente(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ByVal ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest As ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteResponse
            ' The method name, this string literal and the attribute's action must agree. An
            ' editor rename of the method changes its name but not this string, so the call would
            ' then fail to find its layout.
            Dim results() As Object = Me.Invoke("ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoCliente", New Object() {ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest})
            Return CType(results(0),ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteResponse)
        End Function
        
        Public Overloads Sub ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteAsync(ByVal ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest As ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest)
            Me.ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteAsync(ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The long parameter name of the blocking method is also the request element name sent for
        ''' this asynchronous call.
        ''' </summary>
        Public Overloads Sub ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteAsync(ByVal ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest As ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest, ByVal userState As Object)
            If (Me.ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteOperationCompleted Is Nothing) Then
                Me.ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteOperationCompleted = AddressOf Me.OnObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteOperationCompleted
            End If
            Me.InvokeAsync("ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoCliente", New Object() {ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest}, Me.ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompleted(Me, New ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/RegistrarQuantidadeDaMercadoriaNoDesembarque", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegistrarQuantidadeDaMercadoriaNoDesembarque(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest As RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> RegistrarQuantidadeDaMercadoriaNoDesembarqueResponse
            ' The request here is not nullable. Unlike the four operations before it, a Nothing
            ' request is left out of the wrapper rather than sent as nil.
            Dim results() As Object = Me.Invoke("RegistrarQuantidadeDaMercadoriaNoDesembarque", New Object() {RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest})
            Return CType(results(0),RegistrarQuantidadeDaMercadoriaNoDesembarqueResponse)
        End Function
        
        Public Overloads Sub RegistrarQuantidadeDaMercadoriaNoDesembarqueAsync(ByVal RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest As RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest)
            Me.RegistrarQuantidadeDaMercadoriaNoDesembarqueAsync(RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest, Nothing)
        End Sub
        
        Public Overloads Sub RegistrarQuantidadeDaMercadoriaNoDesembarqueAsync(ByVal RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest As RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest, ByVal userState As Object)
            If (Me.RegistrarQuantidadeDaMercadoriaNoDesembarqueOperationCompleted Is Nothing) Then
                Me.RegistrarQuantidadeDaMercadoriaNoDesembarqueOperationCompleted = AddressOf Me.OnRegistrarQuantidadeDaMercadoriaNoDesembarqueOperationCompleted
            End If
            Me.InvokeAsync("RegistrarQuantidadeDaMercadoriaNoDesembarque", New Object() {RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest}, Me.RegistrarQuantidadeDaMercadoriaNoDesembarqueOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegistrarQuantidadeDaMercadoriaNoDesembarqueOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegistrarQuantidadeDaMercadoriaNoDesembarqueCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error may hold a SoapException for a fault returned by the service, or a
                ' WebException when the request did not complete.
                RaiseEvent RegistrarQuantidadeDaMercadoriaNoDesembarqueCompleted(Me, New RegistrarQuantidadeDaMercadoriaNoDesembarqueCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/RegistrarPagamento", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegistrarPagamento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal RegistrarPagamentoRequest As RegistrarPagamentoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> RegistrarPagamentoResponse
            ' This class keeps no record of earlier attempts, so retrying after an exception sends
            ' the whole operation to the service again.
            Dim results() As Object = Me.Invoke("RegistrarPagamento", New Object() {RegistrarPagamentoRequest})
            Return CType(results(0),RegistrarPagamentoResponse)
        End Function
        
        Public Overloads Sub RegistrarPagamentoAsync(ByVal RegistrarPagamentoRequest As RegistrarPagamentoRequest)
            Me.RegistrarPagamentoAsync(RegistrarPagamentoRequest, Nothing)
        End Sub
        
        Public Overloads Sub RegistrarPagamentoAsync(ByVal RegistrarPagamentoRequest As RegistrarPagamentoRequest, ByVal userState As Object)
            If (Me.RegistrarPagamentoOperationCompleted Is Nothing) Then
                Me.RegistrarPagamentoOperationCompleted = AddressOf Me.OnRegistrarPagamentoOperationCompleted
            End If
            Me.InvokeAsync("RegistrarPagamento", New Object() {RegistrarPagamentoRequest}, Me.RegistrarPagamentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegistrarPagamentoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegistrarPagamentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegistrarPagamentoCompleted(Me, New RegistrarPagamentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/RegistrarPagamentoQuitacao", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegistrarPagamentoQuitacao(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal RegistrarPagamentoQuitacaoRequest As RegistrarPagamentoQuitacaoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> RegistrarPagamentoQuitacaoResponse
            ' Uses its own SOAP action and request element, separate from those of
            ' RegistrarPagamento.
            Dim results() As Object = Me.Invoke("RegistrarPagamentoQuitacao", New Object() {RegistrarPagamentoQuitacaoRequest})
            Return CType(results(0),RegistrarPagamentoQuitacaoResponse)
        End Function
        
        Public Overloads Sub RegistrarPagamentoQuitacaoAsync(ByVal RegistrarPagamentoQuitacaoRequest As RegistrarPagamentoQuitacaoRequest)
            Me.RegistrarPagamentoQuitacaoAsync(RegistrarPagamentoQuitacaoRequest, Nothing)
        End Sub
        
        Public Overloads Sub RegistrarPagamentoQuitacaoAsync(ByVal RegistrarPagamentoQuitacaoRequest As RegistrarPagamentoQuitacaoRequest, ByVal userState As Object)
            If (Me.RegistrarPagamentoQuitacaoOperationCompleted Is Nothing) Then
                Me.RegistrarPagamentoQuitacaoOperationCompleted = AddressOf Me.OnRegistrarPagamentoQuitacaoOperationCompleted
            End If
            Me.InvokeAsync("RegistrarPagamentoQuitacao", New Object() {RegistrarPagamentoQuitacaoRequest}, Me.RegistrarPagamentoQuitacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegistrarPagamentoQuitacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegistrarPagamentoQuitacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegistrarPagamentoQuitacaoCompleted(Me, New RegistrarPagamentoQuitacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AlterarEntregaDocumentacao", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AlterarEntregaDocumentacao(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal AlterarEntregaDocumentacaoRequest As AlterarEntregaDocumentacaoRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AlterarEntregaDocumentacaoResponse
            ' As with the other operations, the return attribute is nullable, so the response may
            ' be Nothing.
            Dim results() As Object = Me.Invoke("AlterarEntregaDocumentacao", New Object() {AlterarEntregaDocumentacaoRequest})
            Return CType(results(0),AlterarEntregaDocumentacaoResponse)
        End Function
        
        Public Overloads Sub AlterarEntregaDocumentacaoAsync(ByVal AlterarEntregaDocumentacaoRequest As AlterarEntregaDocumentacaoRequest)
            Me.AlterarEntregaDocumentacaoAsync(AlterarEntregaDocumentacaoRequest, Nothing)
        End Sub
        
        Public Overloads Sub AlterarEntregaDocumentacaoAsync(ByVal AlterarEntregaDocumentacaoRequest As AlterarEntregaDocumentacaoRequest, ByVal userState As Object)
            If (Me.AlterarEntregaDocumentacaoOperationCompleted Is Nothing) Then
                Me.AlterarEntregaDocumentacaoOperationCompleted = AddressOf Me.OnAlterarEntregaDocumentacaoOperationCompleted
            End If
            Me.InvokeAsync("AlterarEntregaDocumentacao", New Object() {AlterarEntregaDocumentacaoRequest}, Me.AlterarEntregaDocumentacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAlterarEntregaDocumentacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AlterarEntregaDocumentacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AlterarEntregaDocumentacaoCompleted(Me, New AlterarEntregaDocumentacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same pattern. The request parameter name is the element name sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/pef/AdicionarValeFrete", RequestNamespace:="http://schemas.ipc.adm.br/efrete/pef", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/pef", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AdicionarValeFrete(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> ByVal AdicionarValeFreteRequest As AdicionarValeFreteRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=true)> AdicionarValeFreteResponse
            ' An added operation needs its own cached delegate field, Completed event, private
            ' handler and event arguments type, all linked by the same names, before its Async
            ' form can raise an event.
            Dim results() As Object = Me.Invoke("AdicionarValeFrete", New Object() {AdicionarValeFreteRequest})
            Return CType(results(0),AdicionarValeFreteResponse)
        End Function
        
        Public Overloads Sub AdicionarValeFreteAsync(ByVal AdicionarValeFreteRequest As AdicionarValeFreteRequest)
            Me.AdicionarValeFreteAsync(AdicionarValeFreteRequest, Nothing)
        End Sub
        
        Public Overloads Sub AdicionarValeFreteAsync(ByVal AdicionarValeFreteRequest As AdicionarValeFreteRequest, ByVal userState As Object)
            If (Me.AdicionarValeFreteOperationCompleted Is Nothing) Then
                Me.AdicionarValeFreteOperationCompleted = AddressOf Me.OnAdicionarValeFreteOperationCompleted
            End If
            ' The last argument carries userState through to
            ' OnAdicionarValeFreteOperationCompleted, where it is read back from invokeArgs.
            Me.InvokeAsync("AdicionarValeFrete", New Object() {AdicionarValeFreteRequest}, Me.AdicionarValeFreteOperationCompleted, userState)
        End Sub
        
        Private Sub OnAdicionarValeFreteOperationCompleted(ByVal arg As Object)
            If (Not (Me.AdicionarValeFreteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AdicionarValeFreteCompleted(Me, New AdicionarValeFreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending Async call that was started with the same userState object. Its
        ''' Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Adds no logic of its own. Whatever the base class does for an unknown or already
            ' finished userState applies unchanged.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as a local development endpoint only when its host is the text "localhost"
        ''' in any letter case and its port is 1024 or higher.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL, or the String.Empty instance itself, returns False without being
            ' parsed.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A missing endpoint counts as remote. The constructor then takes its explicit
                ' branch, and the Url setter never clears credentials on that endpoint's account.
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string. A bad
            ' endpoint setting therefore fails here, in the constructor or in the Url setter,
            ' before any request is sent.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A localhost URL on port 8080 returns True. The same host with no port uses the http
            ' default of 80, below the limit, and returns False. A loopback IP address on port
            ' 8080 returns False, because only the host name is compared.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                ' Host excludes the scheme and port, so an https URL on localhost with port 44300
                ' also returns True.
                Return true
            End If
            ' Any other host returns False, including a machine name that points back at this
            ' computer. Only the text is compared, and no name lookup is done.
            Return false
        End Function
    End Class
    
End Namespace
