' Client-side proxy for a remote SOAP service. Each operation comes in three forms: a blocking
' method that sends an authentication object and one request object and returns the typed
' response; a two-argument Async overload; and a three-argument Async overload that starts the
' same call without blocking. On the asynchronous path, the Async method lazily stores a
' completion callback in a per-operation field, InvokeAsync sends the message, and a private
' handler turns the framework's InvokeCompletedEventArgs into an operation-specific Completed
' event. All operations on one instance share the inherited SoapHttpClientProtocol settings, such
' as endpoint URL, credentials and timeout.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
	
	Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		''' <summary>
		''' Starts a non-blocking call to the remote ListarRotas operation and returns at once; the
		''' outcome arrives later only through the ListarRotasCompleted event. The userState object
		''' travels unchanged to that event, so a caller that runs several calls at once can tell
		''' their results apart.
		''' </summary>
		Public Overloads Sub ListarRotasAsync(ByVal auth As AutenticacaoRequest, ByVal listarRotasRequest As ListarRotaClienteRequest, ByVal userState As Object)
			' The callback is created only on the first call and then reused, so repeated
			' asynchronous calls do not allocate a new delegate each time.
			If (Me.ListarRotasOperationCompleted Is Nothing) Then
				Me.ListarRotasOperationCompleted = AddressOf Me.OnListarRotasOperationCompleted
			End If
			' The string passed to InvokeAsync must match the name of a proxy method that carries
			' a SoapDocumentMethodAttribute, because the base class uses it to look up the SOAP
			' action and the serialization mapping. The base class rejects a non-null userState
			' that is already in use by a pending call, while Nothing may be passed any number of
			' times.
			Me.InvokeAsync("ListarRotas", New Object() {auth, listarRotasRequest}, Me.ListarRotasOperationCompleted, userState)
		End Sub
		
		''' <summary>
		''' Runs when the asynchronous call ends, whether it succeeded, failed or was cancelled, and
		''' is posted through the synchronization context that was current when the Async method was
		''' called.
		''' </summary>
		Private Sub OnListarRotasOperationCompleted(ByVal arg As Object)
			' ListarRotasCompletedEvent is the backing field Visual Basic generates for the
			' ListarRotasCompleted event. When nobody has subscribed, the response and any
			' exception are dropped silently.
			If (Not (Me.ListarRotasCompletedEvent) Is Nothing) Then
				' The base class always passes an InvokeCompletedEventArgs to this callback, so
				' the cast only fails if the handler is wired to some other source.
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Results, Error, Cancelled and UserState are copied as they are. Subscribers must
				' check Error and Cancelled before reading any result, because Results may hold
				' nothing when the call failed.
				RaiseEvent ListarRotasCompleted(Me, New ListarRotasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' The SOAP action string is sent as the SOAPAction header. Because the style is Wrapped
		''' and Literal, both parameters are serialized as child elements of one wrapper element in
		''' the request namespace. IsNullable:=true makes a Nothing argument go out as an element
		''' marked xsi:nil instead of being left out.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterCustoRota", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function ObterCustoRota(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal custoRotaRequest As ObtencaoCustoRotaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ObtencaoCustoRotaResponse
			' Invoke blocks the calling thread until the response arrives or the inherited Timeout
			' expires. A SOAP fault from the server comes back as a SoapException, and transport
			' failures come back as WebException.
			Dim results() As Object = Me.Invoke("ObterCustoRota", New Object() {auth, custoRotaRequest})
			' Element 0 of the results array is the operation's return value. CType yields Nothing
			' when the response element was nil, and it throws InvalidCastException if the
			' deserialized object has a different type.
			Return CType(results(0),ObtencaoCustoRotaResponse)
		End Function
		
		''' <summary>
		''' A convenience overload that passes Nothing as userState, so the completion event cannot
		''' tell this call apart from others started the same way.
		''' </summary>
		Public Overloads Sub ObterCustoRotaAsync(ByVal auth As AutenticacaoRequest, ByVal custoRotaRequest As ObtencaoCustoRotaRequest)
			Me.ObterCustoRotaAsync(auth, custoRotaRequest, Nothing)
		End Sub
		
		Public Overloads Sub ObterCustoRotaAsync(ByVal auth As AutenticacaoRequest, ByVal custoRotaRequest As ObtencaoCustoRotaRequest, ByVal userState As Object)
			' ObterCustoRotaOperationCompleted is checked against Nothing because it starts
			' unassigned and is bound to the handler only when needed.
			If (Me.ObterCustoRotaOperationCompleted Is Nothing) Then
				Me.ObterCustoRotaOperationCompleted = AddressOf Me.OnObterCustoRotaOperationCompleted
			End If
			' The argument array order (auth first, then the request) must match the parameter
			' order of ObterCustoRota, since the serializer pairs array entries with parameters by
			' position.
			Me.InvokeAsync("ObterCustoRota", New Object() {auth, custoRotaRequest}, Me.ObterCustoRotaOperationCompleted, userState)
		End Sub
		
		''' <summary>
		''' Uses the same pattern as every other completion handler in the class: check for
		''' subscribers, cast, then raise the event with a typed argument object.
		''' </summary>
		Private Sub OnObterCustoRotaOperationCompleted(ByVal arg As Object)
			If (Not (Me.ObterCustoRotaCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' ObterCustoRotaCompletedEventArgs receives the raw Results array; how it exposes
				' the response is defined by that class, not here.
				RaiseEvent ObterCustoRotaCompleted(Me, New ObterCustoRotaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' The action and namespaces here must agree with the service description for the
		''' CadastrarRoteiro operation; a mismatch makes the server reject or misroute the message.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarRoteiro", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function CadastrarRoteiro(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal roteiroRequest As RoteiroRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> RoteiroResponse
			' Sends a write-style operation synchronously. If the request times out, the server
			' may still have processed it, so retrying without checking state could send it twice.
			Dim results() As Object = Me.Invoke("CadastrarRoteiro", New Object() {auth, roteiroRequest})
			' The cast target must match the declared return type, because results(0) is
			' deserialized using the return type in the method signature.
			Return CType(results(0),RoteiroResponse)
		End Function
		
		''' <summary>
		''' Forwards to the three-argument overload with a Nothing userState.
		''' </summary>
		Public Overloads Sub CadastrarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroRequest As RoteiroRequest)
			Me.CadastrarRoteiroAsync(auth, roteiroRequest, Nothing)
		End Sub
		
		Public Overloads Sub CadastrarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroRequest As RoteiroRequest, ByVal userState As Object)
			' Only the first asynchronous CadastrarRoteiro call on an instance creates the
			' delegate; later calls and concurrent calls share it safely, since it is stateless
			' apart from the bound instance.
			If (Me.CadastrarRoteiroOperationCompleted Is Nothing) Then
				Me.CadastrarRoteiroOperationCompleted = AddressOf Me.OnCadastrarRoteiroOperationCompleted
			End If
			' userState is handed to the base class, which keys the pending operation by it, so
			' CancelAsync(userState) can later abort this particular call.
			Me.InvokeAsync("CadastrarRoteiro", New Object() {auth, roteiroRequest}, Me.CadastrarRoteiroOperationCompleted, userState)
		End Sub
		
		Private Sub OnCadastrarRoteiroOperationCompleted(ByVal arg As Object)
			' Without a subscriber, even a failed CadastrarRoteiro call goes unreported on the
			' asynchronous path.
			If (Not (Me.CadastrarRoteiroCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Raising the event through the captured synchronization context means handlers in
				' UI applications run on the UI thread and may update controls directly.
				RaiseEvent CadastrarRoteiroCompleted(Me, New CadastrarRoteiroCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' BuscarRoteiro returns a paged result type; the paging fields travel inside the request
		''' and response objects, not as extra SOAP parameters.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarRoteiro", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function BuscarRoteiro(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaRoteiro As BuscaRoteiroRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoRoteiroResponse
			' Passing Nothing for either argument is allowed by the signature and sends a nil
			' element; whether the server accepts that is up to the service.
			Dim results() As Object = Me.Invoke("BuscarRoteiro", New Object() {auth, buscaRoteiro})
			' The returned object holds a single page, so getting every record means calling again
			' with request values the response type supports.
			Return CType(results(0),ResultadoPaginadoRoteiroResponse)
		End Function
		
		''' <summary>
		''' Shortcut overload with no caller state.
		''' </summary>
		Public Overloads Sub BuscarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRoteiro As BuscaRoteiroRequest)
			Me.BuscarRoteiroAsync(auth, buscaRoteiro, Nothing)
		End Sub
		
		''' <summary>
		''' Same three-step asynchronous pattern: cache the callback, start the call, and let the
		''' handler raise BuscarRoteiroCompleted.
		''' </summary>
		Public Overloads Sub BuscarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRoteiro As BuscaRoteiroRequest, ByVal userState As Object)
			If (Me.BuscarRoteiroOperationCompleted Is Nothing) Then
				Me.BuscarRoteiroOperationCompleted = AddressOf Me.OnBuscarRoteiroOperationCompleted
			End If
			' Returns as soon as the request is queued; exceptions raised while sending or
			' receiving are not thrown here but arrive in the Error property of the event
			' arguments.
			Me.InvokeAsync("BuscarRoteiro", New Object() {auth, buscaRoteiro}, Me.BuscarRoteiroOperationCompleted, userState)
		End Sub
		
		Private Sub OnBuscarRoteiroOperationCompleted(ByVal arg As Object)
			' The subscriber check reads the event's backing field directly, which is how Visual
			' Basic code tests whether an event has handlers.
			If (Not (Me.BuscarRoteiroCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Cancelled is true when CancelAsync was called with this call's userState before
				' the call finished.
				RaiseEvent BuscarRoteiroCompleted(Me, New BuscarRoteiroCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' Maps EmitirDocumento to its SOAP action using the same request and response namespace as
		''' every other operation in this file.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/EmitirDocumento", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function EmitirDocumento(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal emissaoDocumento As EmissaoDocumentoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> EmissaoDocumentoResponse
			' A blocking issuing call; if it is called on a UI thread, the interface freezes until
			' the response or the timeout, so EmitirDocumentoAsync is the non-blocking choice.
			Dim results() As Object = Me.Invoke("EmitirDocumento", New Object() {auth, emissaoDocumento})
			' When the server answers with a nil response element, this returns Nothing instead of
			' throwing, so callers must check for Nothing.
			Return CType(results(0),EmissaoDocumentoResponse)
		End Function
		
		''' <summary>
		''' Passes Nothing as userState, which means this call cannot be singled out for
		''' cancellation.
		''' </summary>
		Public Overloads Sub EmitirDocumentoAsync(ByVal auth As AutenticacaoRequest, ByVal emissaoDocumento As EmissaoDocumentoRequest)
			Me.EmitirDocumentoAsync(auth, emissaoDocumento, Nothing)
		End Sub
		
		Public Overloads Sub EmitirDocumentoAsync(ByVal auth As AutenticacaoRequest, ByVal emissaoDocumento As EmissaoDocumentoRequest, ByVal userState As Object)
			' The cached delegate is bound to this proxy instance, so completions always raise
			' events on the same object that started the call.
			If (Me.EmitirDocumentoOperationCompleted Is Nothing) Then
				Me.EmitirDocumentoOperationCompleted = AddressOf Me.OnEmitirDocumentoOperationCompleted
			End If
			' The method name string and the field name differ only in suffix, and a typo in the
			' string would fail at run time, not at compile time.
			Me.InvokeAsync("EmitirDocumento", New Object() {auth, emissaoDocumento}, Me.EmitirDocumentoOperationCompleted, userState)
		End Sub
		
		Private Sub OnEmitirDocumentoOperationCompleted(ByVal arg As Object)
			' Subscribers attached after the call completed never see its result; a handler must
			' be attached before EmitirDocumentoAsync is called.
			If (Not (Me.EmitirDocumentoCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' The event arguments wrap the same Results array the synchronous method would
				' cast at index 0.
				RaiseEvent EmitirDocumentoCompleted(Me, New EmitirDocumentoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' BuscarInformacoesContratacao follows the same wrapped, literal, nullable layout, so its
		''' wire format differs from the others only in action, element names and types.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarInformacoesContratacao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function BuscarInformacoesContratacao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal informacoesRequest As BuscaInformacoesContratacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> BuscaInformacoesContratacaoResponse
			' The parameter name informacoesRequest becomes the XML element name of the second
			' argument, so renaming the parameter changes the message sent to the server.
			Dim results() As Object = Me.Invoke("BuscarInformacoesContratacao", New Object() {auth, informacoesRequest})
			' If the deserialized value is not the declared response type, CType throws here under
			' Option Strict.
			Return CType(results(0),BuscaInformacoesContratacaoResponse)
		End Function
		
		''' <summary>
		''' Two-argument form that supplies Nothing for userState.
		''' </summary>
		Public Overloads Sub BuscarInformacoesContratacaoAsync(ByVal auth As AutenticacaoRequest, ByVal informacoesRequest As BuscaInformacoesContratacaoRequest)
			Me.BuscarInformacoesContratacaoAsync(auth, informacoesRequest, Nothing)
		End Sub
		
		Public Overloads Sub BuscarInformacoesContratacaoAsync(ByVal auth As AutenticacaoRequest, ByVal informacoesRequest As BuscaInformacoesContratacaoRequest, ByVal userState As Object)
			' The check-then-assign is not synchronized, so two threads racing here may each
			' create a delegate; both are equivalent, so the last write simply wins.
			If (Me.BuscarInformacoesContratacaoOperationCompleted Is Nothing) Then
				Me.BuscarInformacoesContratacaoOperationCompleted = AddressOf Me.OnBuscarInformacoesContratacaoOperationCompleted
			End If
			' The request is serialized when the call starts, so changes made to
			' informacoesRequest afterwards may or may not affect what is sent.
			Me.InvokeAsync("BuscarInformacoesContratacao", New Object() {auth, informacoesRequest}, Me.BuscarInformacoesContratacaoOperationCompleted, userState)
		End Sub
		
		Private Sub OnBuscarInformacoesContratacaoOperationCompleted(ByVal arg As Object)
			' An unhandled exception inside a subscriber escapes from this handler on the posting
			' context, not at the place where the Async method was called.
			If (Not (Me.BuscarInformacoesContratacaoCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Forwards all four completion values without inspecting them; no retry or error
				' mapping happens at this layer.
				RaiseEvent BuscarInformacoesContratacaoCompleted(Me, New BuscarInformacoesContratacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' Another paged query; its parameter is named buscaTransacoes, and that name is its
		''' element name on the wire.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarTransacoesFinanceiras", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function BuscarTransacoesFinanceiras(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaTransacoes As BuscaTransacoesFinanceirasRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaTransacoesFinanceirasResponse
			' Blocks until the page of transactions is returned; a larger page means a larger
			' response for XmlSerializer to read before this returns.
			Dim results() As Object = Me.Invoke("BuscarTransacoesFinanceiras", New Object() {auth, buscaTransacoes})
			' The result is cast to the paged response type that wraps the individual transaction
			' records.
			Return CType(results(0),ResultadoPaginadoBuscaTransacoesFinanceirasResponse)
		End Function
		
		''' <summary>
		''' Overload without caller state.
		''' </summary>
		Public Overloads Sub BuscarTransacoesFinanceirasAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransacoes As BuscaTransacoesFinanceirasRequest)
			Me.BuscarTransacoesFinanceirasAsync(auth, buscaTransacoes, Nothing)
		End Sub
		
		Public Overloads Sub BuscarTransacoesFinanceirasAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransacoes As BuscaTransacoesFinanceirasRequest, ByVal userState As Object)
			' The per-operation callback field keeps completions for this operation apart from
			' those of every other operation on the same proxy.
			If (Me.BuscarTransacoesFinanceirasOperationCompleted Is Nothing) Then
				Me.BuscarTransacoesFinanceirasOperationCompleted = AddressOf Me.OnBuscarTransacoesFinanceirasOperationCompleted
			End If
			' Several BuscarTransacoesFinanceiras calls may be pending at once on one instance as
			' long as each non-null userState is distinct.
			Me.InvokeAsync("BuscarTransacoesFinanceiras", New Object() {auth, buscaTransacoes}, Me.BuscarTransacoesFinanceirasOperationCompleted, userState)
		End Sub
		
		Private Sub OnBuscarTransacoesFinanceirasOperationCompleted(ByVal arg As Object)
			' No subscriber means the fetched page is discarded.
			If (Not (Me.BuscarTransacoesFinanceirasCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' The typed event arguments let subscribers read the paged response without
				' casting the Results array themselves.
				RaiseEvent BuscarTransacoesFinanceirasCompleted(Me, New BuscarTransacoesFinanceirasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' ConsultarTaxasCalculadas also returns a paged result, following the same wrapped literal
		''' convention.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConsultarTaxasCalculadas", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function ConsultarTaxasCalculadas(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal consultaTaxasCalculadas As ConsultaTaxasCalculadasRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoConsultaTaxasCalculadasResponse
			' Both arguments are boxed into one object array; the base class serializes them in
			' array order into the wrapper element.
			Dim results() As Object = Me.Invoke("ConsultarTaxasCalculadas", New Object() {auth, consultaTaxasCalculadas})
			' A nil response yields Nothing; other type mismatches throw InvalidCastException.
			Return CType(results(0),ResultadoPaginadoConsultaTaxasCalculadasResponse)
		End Function
		
		''' <summary>
		''' Forwards with a Nothing userState.
		''' </summary>
		Public Overloads Sub ConsultarTaxasCalculadasAsync(ByVal auth As AutenticacaoRequest, ByVal consultaTaxasCalculadas As ConsultaTaxasCalculadasRequest)
			Me.ConsultarTaxasCalculadasAsync(auth, consultaTaxasCalculadas, Nothing)
		End Sub
		
		Public Overloads Sub ConsultarTaxasCalculadasAsync(ByVal auth As AutenticacaoRequest, ByVal consultaTaxasCalculadas As ConsultaTaxasCalculadasRequest, ByVal userState As Object)
			' The delegate is created lazily, as in every other Async method here.
			If (Me.ConsultarTaxasCalculadasOperationCompleted Is Nothing) Then
				Me.ConsultarTaxasCalculadasOperationCompleted = AddressOf Me.OnConsultarTaxasCalculadasOperationCompleted
			End If
			' The callback receives an InvokeCompletedEventArgs carrying this call's userState,
			' which the handler copies into the event.
			Me.InvokeAsync("ConsultarTaxasCalculadas", New Object() {auth, consultaTaxasCalculadas}, Me.ConsultarTaxasCalculadasOperationCompleted, userState)
		End Sub
		
		Private Sub OnConsultarTaxasCalculadasOperationCompleted(ByVal arg As Object)
			' Handlers must be attached before the call is started in order to receive its result.
			If (Not (Me.ConsultarTaxasCalculadasCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Error may hold a SoapException from a server fault or a WebException from the
				' transport.
				RaiseEvent ConsultarTaxasCalculadasCompleted(Me, New ConsultarTaxasCalculadasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' The action literal is split across two lines with the &amp; operator; the pieces are
		''' joined at compile time into a single string, so the break inside the word has no effect
		''' on the header sent.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/TrocarPlacaCompraValePedagioT" & _ 
			"AG", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function TrocarPlacaCompraValePedagioTAG(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal trocaPlacaCompraValePedagioTAGRequest As TrocaPlacaCompraValePedagioTAGRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> TrocaPlacaCompraValePedagioTAGResponse
			' The method name string must stay identical to TrocarPlacaCompraValePedagioTAG,
			' including capitalization, for the base class lookup to succeed.
			Dim results() As Object = Me.Invoke("TrocarPlacaCompraValePedagioTAG", New Object() {auth, trocaPlacaCompraValePedagioTAGRequest})
			' Returns the deserialized response, or Nothing when the server sent a nil element.
			Return CType(results(0),TrocaPlacaCompraValePedagioTAGResponse)
		End Function
		
		''' <summary>
		''' Convenience overload with no userState.
		''' </summary>
		Public Overloads Sub TrocarPlacaCompraValePedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal trocaPlacaCompraValePedagioTAGRequest As TrocaPlacaCompraValePedagioTAGRequest)
			Me.TrocarPlacaCompraValePedagioTAGAsync(auth, trocaPlacaCompraValePedagioTAGRequest, Nothing)
		End Sub
		
		Public Overloads Sub TrocarPlacaCompraValePedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal trocaPlacaCompraValePedagioTAGRequest As TrocaPlacaCompraValePedagioTAGRequest, ByVal userState As Object)
			' The cached callback is shared by every asynchronous call of this operation on this
			' instance.
			If (Me.TrocarPlacaCompraValePedagioTAGOperationCompleted Is Nothing) Then
				Me.TrocarPlacaCompraValePedagioTAGOperationCompleted = AddressOf Me.OnTrocarPlacaCompraValePedagioTAGOperationCompleted
			End If
			' Starts the call and returns; results come only through
			' TrocarPlacaCompraValePedagioTAGCompleted.
			Me.InvokeAsync("TrocarPlacaCompraValePedagioTAG", New Object() {auth, trocaPlacaCompraValePedagioTAGRequest}, Me.TrocarPlacaCompraValePedagioTAGOperationCompleted, userState)
		End Sub
		
		Private Sub OnTrocarPlacaCompraValePedagioTAGOperationCompleted(ByVal arg As Object)
			' The backing field is Nothing until at least one handler is added with AddHandler or
			' Handles.
			If (Not (Me.TrocarPlacaCompraValePedagioTAGCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Copies the framework's completion data into the operation-specific argument
				' type.
				RaiseEvent TrocarPlacaCompraValePedagioTAGCompleted(Me, New TrocarPlacaCompraValePedagioTAGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' Like the operation above, this action literal is joined from two pieces at compile time.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConsultarSituacaoTransportadorA" & _ 
			"ntt", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function ConsultarSituacaoTransportadorAntt(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dadosConsulta As ConsultaSituacaoTransportadorAnttRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ConsultaSituacaoTransportadorAnttResponse
			' The second argument is sent under the element name dadosConsulta, which this
			' operation shares with ConsultarSituacaoEmpresaTransportadorAntt even though the
			' request types differ.
			Dim results() As Object = Me.Invoke("ConsultarSituacaoTransportadorAntt", New Object() {auth, dadosConsulta})
			' Casts the single return value to the response type declared in the signature.
			Return CType(results(0),ConsultaSituacaoTransportadorAnttResponse)
		End Function
		
		''' <summary>
		''' Passes Nothing as userState.
		''' </summary>
		Public Overloads Sub ConsultarSituacaoTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoTransportadorAnttRequest)
			Me.ConsultarSituacaoTransportadorAnttAsync(auth, dadosConsulta, Nothing)
		End Sub
		
		Public Overloads Sub ConsultarSituacaoTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoTransportadorAnttRequest, ByVal userState As Object)
			' Lazily binds the completion callback for this operation.
			If (Me.ConsultarSituacaoTransportadorAnttOperationCompleted Is Nothing) Then
				Me.ConsultarSituacaoTransportadorAnttOperationCompleted = AddressOf Me.OnConsultarSituacaoTransportadorAnttOperationCompleted
			End If
			' A duplicate non-null userState from a still-pending call is rejected by the base
			' class before any request is sent.
			Me.InvokeAsync("ConsultarSituacaoTransportadorAntt", New Object() {auth, dadosConsulta}, Me.ConsultarSituacaoTransportadorAnttOperationCompleted, userState)
		End Sub
		
		Private Sub OnConsultarSituacaoTransportadorAnttOperationCompleted(ByVal arg As Object)
			' The result is dropped when no handler is attached.
			If (Not (Me.ConsultarSituacaoTransportadorAnttCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Subscribers get the Error, Cancelled and UserState of this particular call.
				RaiseEvent ConsultarSituacaoTransportadorAnttCompleted(Me, New ConsultarSituacaoTransportadorAnttCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' Registration of a customized route plan uses the same wrapped, literal and nullable
		''' conventions as the other operations.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarRoteiroCustomizado", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function CadastrarRoteiroCustomizado(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal roteiroCustomizadoRequest As CadastroRoteiroCustomizadoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CadastroRoteiroCustomizadoResponse
			' Blocking send; as with any write-style call, a timeout leaves it unknown whether the
			' server applied the request.
			Dim results() As Object = Me.Invoke("CadastrarRoteiroCustomizado", New Object() {auth, roteiroCustomizadoRequest})
			' The value is taken from index 0 because the operation has a single return value and
			' no out parameters.
			Return CType(results(0),CadastroRoteiroCustomizadoResponse)
		End Function
		
		''' <summary>
		''' Two-argument form that supplies Nothing for userState.
		''' </summary>
		Public Overloads Sub CadastrarRoteiroCustomizadoAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroCustomizadoRequest As CadastroRoteiroCustomizadoRequest)
			Me.CadastrarRoteiroCustomizadoAsync(auth, roteiroCustomizadoRequest, Nothing)
		End Sub
		
		Public Overloads Sub CadastrarRoteiroCustomizadoAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroCustomizadoRequest As CadastroRoteiroCustomizadoRequest, ByVal userState As Object)
			' Field checked and set on first use only.
			If (Me.CadastrarRoteiroCustomizadoOperationCompleted Is Nothing) Then
				Me.CadastrarRoteiroCustomizadoOperationCompleted = AddressOf Me.OnCadastrarRoteiroCustomizadoOperationCompleted
			End If
			' The argument order must mirror the synchronous CadastrarRoteiroCustomizado
			' signature.
			Me.InvokeAsync("CadastrarRoteiroCustomizado", New Object() {auth, roteiroCustomizadoRequest}, Me.CadastrarRoteiroCustomizadoOperationCompleted, userState)
		End Sub
		
		Private Sub OnCadastrarRoteiroCustomizadoOperationCompleted(ByVal arg As Object)
			' No subscriber means both success and failure go unseen.
			If (Not (Me.CadastrarRoteiroCustomizadoCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Wraps the completion data in the typed argument object before raising the event.
				RaiseEvent CadastrarRoteiroCustomizadoCompleted(Me, New CadastrarRoteiroCustomizadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' The action literal is split with &amp; and joined at compile time; the split point does
		''' not change the value.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConsultarSituacaoEmpresaTranspor" & _ 
			"tadorAntt", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function ConsultarSituacaoEmpresaTransportadorAntt(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dadosConsulta As ConsultaSituacaoEmpresaTransportadorAnttRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ConsultaSituacaoEmpresaTransportadorAnttResponse
			' The element name dadosConsulta matches that of the other situation query, but the
			' request type and SOAP action set the two operations apart.
			Dim results() As Object = Me.Invoke("ConsultarSituacaoEmpresaTransportadorAntt", New Object() {auth, dadosConsulta})
			' Nothing is returned when the response element is nil.
			Return CType(results(0),ConsultaSituacaoEmpresaTransportadorAnttResponse)
		End Function
		
		''' <summary>
		''' Passes Nothing as userState.
		''' </summary>
		Public Overloads Sub ConsultarSituacaoEmpresaTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoEmpresaTransportadorAnttRequest)
			Me.ConsultarSituacaoEmpresaTransportadorAnttAsync(auth, dadosConsulta, Nothing)
		End Sub
		
		Public Overloads Sub ConsultarSituacaoEmpresaTransportadorAnttAsync(ByVal auth As AutenticacaoRequest, ByVal dadosConsulta As ConsultaSituacaoEmpresaTransportadorAnttRequest, ByVal userState As Object)
			' Lazy one-time callback creation, as in the other operations.
			If (Me.ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted Is Nothing) Then
				Me.ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted = AddressOf Me.OnConsultarSituacaoEmpresaTransportadorAnttOperationCompleted
			End If
			' Starts the request without blocking; failures surface in the completion event's
			' Error property.
			Me.InvokeAsync("ConsultarSituacaoEmpresaTransportadorAntt", New Object() {auth, dadosConsulta}, Me.ConsultarSituacaoEmpresaTransportadorAnttOperationCompleted, userState)
		End Sub
		
		Private Sub OnConsultarSituacaoEmpresaTransportadorAnttOperationCompleted(ByVal arg As Object)
			' Tests the event's backing field to see whether anyone is listening.
			If (Not (Me.ConsultarSituacaoEmpresaTransportadorAnttCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				' Forwards the four completion values unchanged.
				RaiseEvent ConsultarSituacaoEmpresaTransportadorAnttCompleted(Me, New ConsultarSituacaoEmpresaTransportadorAnttCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' CalcularValorTabelaFrete maps to its own SOAP action in the shared request and response
		''' namespace.
		''' </summary>
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CalcularValorTabelaFrete", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function CalcularValorTabelaFrete(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal calculoValorTabelaFreteRequest As CalculoValorTabelaFreteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CalculoValorTabelaFreteResponse
			' Blocking call; its duration is bounded by the inherited Timeout property.
			Dim results() As Object = Me.Invoke("CalcularValorTabelaFrete", New Object() {auth, calculoValorTabelaFreteRequest})
			' The cast requires the deserialized return value to be a
			' CalculoValorTabelaFreteResponse or Nothing.
			Return CType(results(0),CalculoValorTabelaFreteResponse)
		End Function
		
		''' <summary>
		''' Starts the calculation without blocking; the completion carries no caller state, so
		''' concurrent calls started this way are told apart only by the order of their events.
		''' </summary>
		Public Overloads Sub CalcularValorTabelaFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calculoValorTabelaFreteRequest As CalculoValorTabelaFreteRequest)
			Me.CalcularValorTabelaFreteAsync(auth, calculoValorTabelaFreteRequest, Nothing)
		End Sub
		
	End Class
	
End Namespace
