' Exposes a set of remote SOAP operations as methods of a client proxy, each taking an
' authentication object plus one request object and returning a typed response. Each synchronous
' method hands its arguments to the base class Invoke, which serializes them into a wrapped
' literal SOAP body, sends it and returns the deserialized reply as element 0 of an object array.
' Most operations also have an asynchronous trio: a two-argument overload forwards with a Nothing
' state, a three-argument overload lazily stores a callback delegate in a per-operation field and
' calls InvokeAsync, and a private completion method turns the base-class result into an
' operation-specific event. The operation name passed as a string must match the method name,
' because the base class looks up the SOAP metadata by that name. Option Strict Off allows
' implicit narrowing and late binding throughout, so a bad conversion here fails at run time
' rather than at compile time.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion target for the CadastrarRoteiro asynchronous call; the base class passes it
        ''' an InvokeCompletedEventArgs boxed as Object, posted to the synchronization context that
        ''' was current when InvokeAsync was called.
        ''' </summary>
        Private Sub OnCadastrarRoteiroOperationCompleted(ByVal arg As Object)
            ' The hidden event backing field is Nothing when no handler is subscribed; in that
            ' case the outcome is dropped without building event args, and an error from the call
            ' is not surfaced anywhere.
            If (Not (Me.CadastrarRoteiroCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs; any other argument
                ' type would throw InvalidCastException on this cast.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the deserialized reply array with the return value at index 0,
                ' Error holds any exception the call raised instead of throwing it, Cancelled is
                ' set after CancelAsync, and UserState is the caller's object so handlers can tell
                ' concurrent calls apart.
                RaiseEvent CadastrarRoteiroCompleted(Me, New CadastrarRoteiroCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string and namespaces must match the service contract exactly; Literal use
        ''' with Wrapped style puts both parameters inside one element named after the operation,
        ''' serialized by XmlSerializer without SOAP encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarRoteiro", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarRoteiro(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaRoteiro As BuscaRoteiroRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoRoteiroResponse
            ' Invoke blocks until the reply arrives and throws SoapException on a SOAP fault or
            ' WebException on a transport failure, so no partial result comes back.
            ' IsNullable:=true makes a Nothing argument travel as an explicit nil element rather
            ' than being omitted.
            Dim results() As Object = Me.Invoke("BuscarRoteiro", New Object() {auth, buscaRoteiro})
            ' With no ByRef parameters the reply array holds just the return value at index 0; a
            ' nil response element yields Nothing here rather than an exception.
            Return CType(results(0),ResultadoPaginadoRoteiroResponse)
        End Function
        
        ''' <summary>
        ''' Convenience overload that forwards with a Nothing user state, so the completed event
        ''' carries no caller token for this call.
        ''' </summary>
        Public Overloads Sub BuscarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRoteiro As BuscaRoteiroRequest)
            Me.BuscarRoteiroAsync(auth, buscaRoteiro, Nothing)
        End Sub
        
        Public Overloads Sub BuscarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRoteiro As BuscaRoteiroRequest, ByVal userState As Object)
            ' The callback delegate is created on the first asynchronous call and kept in the
            ' field, so later calls reuse one delegate instead of allocating a new one each time.
            If (Me.BuscarRoteiroOperationCompleted Is Nothing) Then
                Me.BuscarRoteiroOperationCompleted = AddressOf Me.OnBuscarRoteiroOperationCompleted
            End If
            ' Returns without waiting; a failure of the remote call arrives later in the Error
            ' property of the BuscarRoteiroCompleted args rather than being thrown here.
            Me.InvokeAsync("BuscarRoteiro", New Object() {auth, buscaRoteiro}, Me.BuscarRoteiroOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarRoteiroOperationCompleted(ByVal arg As Object)
            ' Nothing is built or raised when no code has subscribed to BuscarRoteiroCompleted.
            If (Not (Me.BuscarRoteiroCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised on the context captured when the call started, so a handler
                ' registered from a UI thread runs on that thread.
                RaiseEvent BuscarRoteiroCompleted(Me, New BuscarRoteiroCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Only the action string and the element names taken from this method and its parameter
        ''' names differ from the other operations, so renaming a parameter changes the XML element
        ''' that is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/EmitirDocumento", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EmitirDocumento(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal emissaoDocumento As EmissaoDocumentoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> EmissaoDocumentoResponse
            ' Arguments are packed in declaration order; the array order must match the signature
            ' of EmitirDocumento, because the base class serializes them against that parameter
            ' list.
            Dim results() As Object = Me.Invoke("EmitirDocumento", New Object() {auth, emissaoDocumento})
            ' CType from Object to a class type acts as a reference cast here, so an unexpected
            ' reply type throws InvalidCastException.
            Return CType(results(0),EmissaoDocumentoResponse)
        End Function
        
        ''' <summary>
        ''' Two-argument form that delegates to the state-taking overload below with no user state.
        ''' </summary>
        Public Overloads Sub EmitirDocumentoAsync(ByVal auth As AutenticacaoRequest, ByVal emissaoDocumento As EmissaoDocumentoRequest)
            Me.EmitirDocumentoAsync(auth, emissaoDocumento, Nothing)
        End Sub
        
        Public Overloads Sub EmitirDocumentoAsync(ByVal auth As AutenticacaoRequest, ByVal emissaoDocumento As EmissaoDocumentoRequest, ByVal userState As Object)
            ' The completion delegate is assigned on first use and left in place afterwards by
            ' this method.
            If (Me.EmitirDocumentoOperationCompleted Is Nothing) Then
                Me.EmitirDocumentoOperationCompleted = AddressOf Me.OnEmitirDocumentoOperationCompleted
            End If
            ' userState is passed through untouched and comes back in the event args; CancelAsync
            ' takes the same object to cancel this pending call.
            Me.InvokeAsync("EmitirDocumento", New Object() {auth, emissaoDocumento}, Me.EmitirDocumentoOperationCompleted, userState)
        End Sub
        
        Private Sub OnEmitirDocumentoOperationCompleted(ByVal arg As Object)
            ' Skips all work when nothing listens to EmitirDocumentoCompleted.
            If (Not (Me.EmitirDocumentoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four base-class values are wrapped in the operation's own args type, from
                ' which subscribers read the typed response or the error.
                RaiseEvent EmitirDocumentoCompleted(Me, New EmitirDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The second wrapped element takes its name from the informacoesRequest parameter, so that
        ''' name is part of the wire format.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarInformacoesContratacao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarInformacoesContratacao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal informacoesRequest As BuscaInformacoesContratacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> BuscaInformacoesContratacaoResponse
            ' The calling thread waits for the full round trip, bounded by the Timeout property
            ' inherited from the base class.
            Dim results() As Object = Me.Invoke("BuscarInformacoesContratacao", New Object() {auth, informacoesRequest})
            ' Element 0 of the reply becomes the typed response, or Nothing when the service sends
            ' a nil element.
            Return CType(results(0),BuscaInformacoesContratacaoResponse)
        End Function
        
        ''' <summary>
        ''' Entry point for callers that do not need a state token; results come only through the
        ''' completed event.
        ''' </summary>
        Public Overloads Sub BuscarInformacoesContratacaoAsync(ByVal auth As AutenticacaoRequest, ByVal informacoesRequest As BuscaInformacoesContratacaoRequest)
            Me.BuscarInformacoesContratacaoAsync(auth, informacoesRequest, Nothing)
        End Sub
        
        Public Overloads Sub BuscarInformacoesContratacaoAsync(ByVal auth As AutenticacaoRequest, ByVal informacoesRequest As BuscaInformacoesContratacaoRequest, ByVal userState As Object)
            ' The Nothing check lets repeated calls reuse the stored callback rather than replace
            ' it.
            If (Me.BuscarInformacoesContratacaoOperationCompleted Is Nothing) Then
                Me.BuscarInformacoesContratacaoOperationCompleted = AddressOf Me.OnBuscarInformacoesContratacaoOperationCompleted
            End If
            ' The name string is also used for the asynchronous lookup; a misspelling here fails
            ' at run time, not at compile time.
            Me.InvokeAsync("BuscarInformacoesContratacao", New Object() {auth, informacoesRequest}, Me.BuscarInformacoesContratacaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarInformacoesContratacaoOperationCompleted(ByVal arg As Object)
            ' Guarding on the backing field avoids raising an event that has no handlers.
            If (Not (Me.BuscarInformacoesContratacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are copied as given, so a handler must check them before
                ' reading the result.
                RaiseEvent BuscarInformacoesContratacaoCompleted(Me, New BuscarInformacoesContratacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal binding; the response element may be nil because of IsNullable on
        ''' the return type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarTransacoesFinanceiras", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarTransacoesFinanceiras(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaTransacoes As BuscaTransacoesFinanceirasRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaTransacoesFinanceirasResponse
            ' XmlSerializer decides the request shape from the public members of auth and
            ' buscaTransacoes, so changing those classes changes the XML sent.
            Dim results() As Object = Me.Invoke("BuscarTransacoesFinanceiras", New Object() {auth, buscaTransacoes})
            ' The paged response object is returned exactly as deserialized, with no
            ' post-processing in this method.
            Return CType(results(0),ResultadoPaginadoBuscaTransacoesFinanceirasResponse)
        End Function
        
        ''' <summary>
        ''' Forwards to the three-argument overload with Nothing as the state.
        ''' </summary>
        Public Overloads Sub BuscarTransacoesFinanceirasAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransacoes As BuscaTransacoesFinanceirasRequest)
            Me.BuscarTransacoesFinanceirasAsync(auth, buscaTransacoes, Nothing)
        End Sub
        
        Public Overloads Sub BuscarTransacoesFinanceirasAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransacoes As BuscaTransacoesFinanceirasRequest, ByVal userState As Object)
            ' Lazily binds OnBuscarTransacoesFinanceirasOperationCompleted to the stored delegate
            ' field the first time an asynchronous call is made.
            If (Me.BuscarTransacoesFinanceirasOperationCompleted Is Nothing) Then
                Me.BuscarTransacoesFinanceirasOperationCompleted = AddressOf Me.OnBuscarTransacoesFinanceirasOperationCompleted
            End If
            ' The base class queues the request and later posts the stored callback with an
            ' InvokeCompletedEventArgs.
            Me.InvokeAsync("BuscarTransacoesFinanceiras", New Object() {auth, buscaTransacoes}, Me.BuscarTransacoesFinanceirasOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarTransacoesFinanceirasOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completed result is discarded.
            If (Not (Me.BuscarTransacoesFinanceirasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive this proxy as sender, which lets one handler serve several
                ' proxy instances.
                RaiseEvent BuscarTransacoesFinanceirasCompleted(Me, New BuscarTransacoesFinanceirasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string ties this method to the ConsultarTaxasCalculadas operation; a mismatch
        ''' makes the service reject or misroute the call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConsultarTaxasCalculadas", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarTaxasCalculadas(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal consultaTaxasCalculadas As ConsultaTaxasCalculadasRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoConsultaTaxasCalculadasResponse
            ' Synchronous round trip; any SOAP fault surfaces as a SoapException thrown from this
            ' line.
            Dim results() As Object = Me.Invoke("ConsultarTaxasCalculadas", New Object() {auth, consultaTaxasCalculadas})
            ' The first reply element is cast to the paged response type, or is Nothing if the
            ' service sent nil.
            Return CType(results(0),ResultadoPaginadoConsultaTaxasCalculadasResponse)
        End Function
        
        ''' <summary>
        ''' No-state overload; the completed event will report Nothing as its UserState.
        ''' </summary>
        Public Overloads Sub ConsultarTaxasCalculadasAsync(ByVal auth As AutenticacaoRequest, ByVal consultaTaxasCalculadas As ConsultaTaxasCalculadasRequest)
            Me.ConsultarTaxasCalculadasAsync(auth, consultaTaxasCalculadas, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarTaxasCalculadasAsync(ByVal auth As AutenticacaoRequest, ByVal consultaTaxasCalculadas As ConsultaTaxasCalculadasRequest, ByVal userState As Object)
            ' Creates the SendOrPostCallback once and reuses it on later calls from this proxy.
            If (Me.ConsultarTaxasCalculadasOperationCompleted Is Nothing) Then
                Me.ConsultarTaxasCalculadasOperationCompleted = AddressOf Me.OnConsultarTaxasCalculadasOperationCompleted
            End If
            ' Starts the call and returns; the outcome is delivered through
            ' ConsultarTaxasCalculadasCompleted.
            Me.InvokeAsync("ConsultarTaxasCalculadas", New Object() {auth, consultaTaxasCalculadas}, Me.ConsultarTaxasCalculadasOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarTaxasCalculadasOperationCompleted(ByVal arg As Object)
            ' No subscribers means no event args are created.
            If (Not (Me.ConsultarTaxasCalculadasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged into the typed
                ' args.
                RaiseEvent ConsultarTaxasCalculadasCompleted(Me, New ConsultarTaxasCalculadasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wrapped literal binding for the operation that takes a
        ''' TrocaPlacaCompraValePedagioTAGRequest; its parameter shares that type's name, and the
        ''' parameter name becomes the XML element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/TrocarPlacaCompraValePedagioTAG", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrocarPlacaCompraValePedagioTAG(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal trocaPlacaCompraValePedagioTAGRequest As TrocaPlacaCompraValePedagioTAGRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> TrocaPlacaCompraValePedagioTAGResponse
            ' A Nothing request argument is still sent, as a nil element, so the service rather
            ' than this proxy decides how to handle it.
            Dim results() As Object = Me.Invoke("TrocarPlacaCompraValePedagioTAG", New Object() {auth, trocaPlacaCompraValePedagioTAGRequest})
            ' The cast succeeds only when the deserialized reply is of the declared response type
            ' or Nothing.
            Return CType(results(0),TrocaPlacaCompraValePedagioTAGResponse)
        End Function
        
        ''' <summary>
        ''' Delegates with Nothing as the user state.
        ''' </summary>
        Public Overloads Sub TrocarPlacaCompraValePedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal trocaPlacaCompraValePedagioTAGRequest As TrocaPlacaCompraValePedagioTAGRequest)
            Me.TrocarPlacaCompraValePedagioTAGAsync(auth, trocaPlacaCompraValePedagioTAGRequest, Nothing)
        End Sub
        
        Public Overloads Sub TrocarPlacaCompraValePedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal trocaPlacaCompraValePedagioTAGRequest As TrocaPlacaCompraValePedagioTAGRequest, ByVal userState As Object)
            ' The callback field is filled on demand so that constructing the proxy needs no
            ' per-operation setup.
            If (Me.TrocarPlacaCompraValePedagioTAGOperationCompleted Is Nothing) Then
                Me.TrocarPlacaCompraValePedagioTAGOperationCompleted = AddressOf Me.OnTrocarPlacaCompraValePedagioTAGOperationCompleted
            End If
            ' The request object array is built fresh for each call, so callers may reuse their
            ' own request objects once this returns.
            Me.InvokeAsync("TrocarPlacaCompraValePedagioTAG", New Object() {auth, trocaPlacaCompraValePedagioTAGRequest}, Me.TrocarPlacaCompraValePedagioTAGOperationCompleted, userState)
        End Sub
        
        Private Sub OnTrocarPlacaCompraValePedagioTAGOperationCompleted(ByVal arg As Object)
            ' An unsubscribed event leaves the completed result unused.
            If (Not (Me.TrocarPlacaCompraValePedagioTAGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args expose the reply that Results carries at index 0.
                RaiseEvent TrocarPlacaCompraValePedagioTAGCompleted(Me, New TrocarPlacaCompraValePedagioTAGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The dadosConsulta parameter name becomes the wrapped element name on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConsultarSituacaoTransportadorAntt", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarSituacaoTransportadorAntt(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dadosConsulta As ConsultaSituacaoTransportadorAnttRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ConsultaSituacaoTransportadorAnttResponse
            ' Blocks until the service answers or the inherited Timeout elapses, which raises a
            ' WebException.
            Dim results() As Object = Me.Invoke("ConsultarSituacaoTransportadorAntt", New Object() {auth, dadosConsulta})
            ' Returns the deserialized response, which is Nothing when the reply element is nil.
            Return CType(results(0),ConsultaSituacaoTransportadorAnttResponse)
        End Function
        
        ''' <summary>
        ''' Forwards without a state object.
        ''' </summary>
        Public Overloads Sub ConsultarSituacaoTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoTransportadorAnttRequest)
            Me.ConsultarSituacaoTransportadorAnttAsync(auth, dadosConsulta, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarSituacaoTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoTransportadorAnttRequest, ByVal userState As Object)
            ' First asynchronous use binds the completion handler; later uses find the field
            ' already set.
            If (Me.ConsultarSituacaoTransportadorAnttOperationCompleted Is Nothing) Then
                Me.ConsultarSituacaoTransportadorAnttOperationCompleted = AddressOf Me.OnConsultarSituacaoTransportadorAnttOperationCompleted
            End If
            ' Failures of this call appear in the Error property of the event args instead of as
            ' an exception here.
            Me.InvokeAsync("ConsultarSituacaoTransportadorAntt", New Object() {auth, dadosConsulta}, Me.ConsultarSituacaoTransportadorAnttOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarSituacaoTransportadorAnttOperationCompleted(ByVal arg As Object)
            ' Without listeners the method ends without touching the result.
            If (Not (Me.ConsultarSituacaoTransportadorAnttCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised on the context captured when the asynchronous call began.
                RaiseEvent ConsultarSituacaoTransportadorAnttCompleted(Me, New ConsultarSituacaoTransportadorAnttCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Action and namespaces must match the service contract for the customized route
        ''' registration operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarRoteiroCustomizado", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarRoteiroCustomizado(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal roteiroCustomizadoRequest As CadastroRoteiroCustomizadoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CadastroRoteiroCustomizadoResponse
            ' Both arguments go into one wrapped element whose child names come from the parameter
            ' names auth and roteiroCustomizadoRequest.
            Dim results() As Object = Me.Invoke("CadastrarRoteiroCustomizado", New Object() {auth, roteiroCustomizadoRequest})
            ' The reply's first element becomes the typed response.
            Return CType(results(0),CadastroRoteiroCustomizadoResponse)
        End Function
        
        ''' <summary>
        ''' Calls the state-taking overload with Nothing.
        ''' </summary>
        Public Overloads Sub CadastrarRoteiroCustomizadoAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroCustomizadoRequest As CadastroRoteiroCustomizadoRequest)
            Me.CadastrarRoteiroCustomizadoAsync(auth, roteiroCustomizadoRequest, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarRoteiroCustomizadoAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroCustomizadoRequest As CadastroRoteiroCustomizadoRequest, ByVal userState As Object)
            ' Reuses the delegate stored by an earlier asynchronous call when there is one.
            If (Me.CadastrarRoteiroCustomizadoOperationCompleted Is Nothing) Then
                Me.CadastrarRoteiroCustomizadoOperationCompleted = AddressOf Me.OnCadastrarRoteiroCustomizadoOperationCompleted
            End If
            ' userState travels with the call and is handed back unchanged in the completed event.
            Me.InvokeAsync("CadastrarRoteiroCustomizado", New Object() {auth, roteiroCustomizadoRequest}, Me.CadastrarRoteiroCustomizadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarRoteiroCustomizadoOperationCompleted(ByVal arg As Object)
            ' Skips event creation when nothing subscribes to
            ' CadastrarRoteiroCustomizadoCompleted.
            If (Not (Me.CadastrarRoteiroCustomizadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the base-class completion values into the operation's own args type.
                RaiseEvent CadastrarRoteiroCustomizadoCompleted(Me, New CadastrarRoteiroCustomizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string is split with a line continuation; only the joined value is sent, and
        ''' it must equal the service's action exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConsultarSituacaoEmpresaTransporta" &  _
            "dorAntt", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConsultarSituacaoEmpresaTransportadorAntt(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dadosConsulta As ConsultaSituacaoEmpresaTransportadorAnttRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ConsultaSituacaoEmpresaTransportadorAnttResponse
            ' The name string here must match ConsultarSituacaoEmpresaTransportadorAntt exactly
            ' for the metadata lookup to succeed.
            Dim results() As Object = Me.Invoke("ConsultarSituacaoEmpresaTransportadorAntt", New Object() {auth, dadosConsulta})
            ' Casts the first reply element to the declared response type.
            Return CType(results(0),ConsultaSituacaoEmpresaTransportadorAnttResponse)
        End Function
        
        ''' <summary>
        ''' Overload without a state argument.
        ''' </summary>
        Public Overloads Sub ConsultarSituacaoEmpresaTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoEmpresaTransportadorAnttRequest)
            Me.ConsultarSituacaoEmpresaTransportadorAnttAsync(auth, dadosConsulta, Nothing)
        End Sub
        
        Public Overloads Sub ConsultarSituacaoEmpresaTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoEmpresaTransportadorAnttRequest, ByVal userState As Object)
            ' The completion delegate is created only when the field is still Nothing.
            If (Me.ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted Is Nothing) Then
                Me.ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted = AddressOf Me.OnConsultarSituacaoEmpresaTransportadorAnttOperationCompleted
            End If
            ' Queues the call; the result is reported through
            ' ConsultarSituacaoEmpresaTransportadorAnttCompleted.
            Me.InvokeAsync("ConsultarSituacaoEmpresaTransportadorAntt", New Object() {auth, dadosConsulta}, Me.ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted, userState)
        End Sub
        
        Private Sub OnConsultarSituacaoEmpresaTransportadorAnttOperationCompleted(ByVal arg As Object)
            ' No handlers means the outcome, including any error, is not passed on.
            If (Not (Me.ConsultarSituacaoEmpresaTransportadorAnttCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers must check Error and Cancelled before reading the typed result.
                RaiseEvent ConsultarSituacaoEmpresaTransportadorAnttCompleted(Me, New ConsultarSituacaoEmpresaTransportadorAnttCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same document-literal wrapped binding as the other operations, distinguished only by its
        ''' action string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CalcularValorTabelaFrete", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcularValorTabelaFrete(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal calculoValorTabelaFreteRequest As CalculoValorTabelaFreteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CalculoValorTabelaFreteResponse
            ' Synchronous call; the caller's thread waits for the serialized reply.
            Dim results() As Object = Me.Invoke("CalcularValorTabelaFrete", New Object() {auth, calculoValorTabelaFreteRequest})
            ' The reply at index 0 is returned as the typed response or Nothing.
            Return CType(results(0),CalculoValorTabelaFreteResponse)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state to the full overload.
        ''' </summary>
        Public Overloads Sub CalcularValorTabelaFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calculoValorTabelaFreteRequest As CalculoValorTabelaFreteRequest)
            Me.CalcularValorTabelaFreteAsync(auth, calculoValorTabelaFreteRequest, Nothing)
        End Sub
        
        Public Overloads Sub CalcularValorTabelaFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calculoValorTabelaFreteRequest As CalculoValorTabelaFreteRequest, ByVal userState As Object)
            ' Binds the completion method on first asynchronous use.
            If (Me.CalcularValorTabelaFreteOperationCompleted Is Nothing) Then
                Me.CalcularValorTabelaFreteOperationCompleted = AddressOf Me.OnCalcularValorTabelaFreteOperationCompleted
            End If
            ' Returns at once; the result arrives through CalcularValorTabelaFreteCompleted.
            Me.InvokeAsync("CalcularValorTabelaFrete", New Object() {auth, calculoValorTabelaFreteRequest}, Me.CalcularValorTabelaFreteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcularValorTabelaFreteOperationCompleted(ByVal arg As Object)
            ' Leaves the result unused when no handler is attached.
            If (Not (Me.CalcularValorTabelaFreteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards all four completion values to the typed event args.
                RaiseEvent CalcularValorTabelaFreteCompleted(Me, New CalcularValorTabelaFreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Action string for the operation that registers or updates a
        ''' CadastroAtualizacaoDadosItemReguaImpostoRequest.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarItemReguaImposto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarItemReguaImposto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal itemRegua As CadastroAtualizacaoDadosItemReguaImpostoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CadastroAtualizacaoDadosItemReguaImpostoResponse
            ' itemRegua is serialized as the second child of the wrapper element, after auth.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarItemReguaImposto", New Object() {auth, itemRegua})
            ' The first reply element is returned as the typed response.
            Return CType(results(0),CadastroAtualizacaoDadosItemReguaImpostoResponse)
        End Function
        
        ''' <summary>
        ''' Convenience overload with no state object.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal itemRegua As CadastroAtualizacaoDadosItemReguaImpostoRequest)
            Me.CadastrarAtualizarItemReguaImpostoAsync(auth, itemRegua, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarAtualizarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal itemRegua As CadastroAtualizacaoDadosItemReguaImpostoRequest, ByVal userState As Object)
            ' The callback field is set once here and reused on later calls.
            If (Me.CadastrarAtualizarItemReguaImpostoOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarItemReguaImpostoOperationCompleted = AddressOf Me.OnCadastrarAtualizarItemReguaImpostoOperationCompleted
            End If
            ' Any failure of the remote call is reported later in the event's Error property.
            Me.InvokeAsync("CadastrarAtualizarItemReguaImposto", New Object() {auth, itemRegua}, Me.CadastrarAtualizarItemReguaImpostoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarItemReguaImpostoOperationCompleted(ByVal arg As Object)
            ' Without subscribers, no args object is built.
            If (Not (Me.CadastrarAtualizarItemReguaImpostoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event sender is this proxy and the typed args carry the four completion
                ' values.
                RaiseEvent CadastrarAtualizarItemReguaImpostoCompleted(Me, New CadastrarAtualizarItemReguaImpostoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal binding; a nil response element is allowed by IsNullable on the
        ''' return type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CalcularImpostosFrete", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcularImpostosFrete(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal calcularImpostosFreteRequest As CalculoImpostosFreteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CalculoImpostosFreteResponse
            ' Blocks for the round trip; a SOAP fault is thrown as SoapException from here.
            Dim results() As Object = Me.Invoke("CalcularImpostosFrete", New Object() {auth, calcularImpostosFreteRequest})
            ' Returns the first reply element cast to the typed response, or Nothing when the
            ' service sent nil.
            Return CType(results(0),CalculoImpostosFreteResponse)
        End Function
        
    End Class
    
End Namespace
