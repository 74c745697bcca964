' Client proxy that calls a SOAP web service over HTTP, with one group of members per remote
' operation; each operation takes an authentication object plus one request object and returns one
' response object. For each operation, a blocking function sends both arguments through the base
' class Invoke and casts the first returned value to the response type, and an Async pair starts
' the same call through InvokeAsync and returns at once. When an async call finishes, the base
' class calls a private OnXxxOperationCompleted handler, which wraps the outcome in a typed
' event-args object and raises the matching Completed event. The handler delegate is kept in a
' per-operation field that is filled on first async use and reused afterwards.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The attribute binds this function to one SOAP operation: the first string is sent as the
        ''' SOAPAction header, and Literal use with Wrapped style puts the request body in an
        ''' element named after the operation, in the request namespace, with one child element per
        ''' parameter named after the VB parameter. Renaming auth or declaracao therefore changes
        ''' the XML the server receives. IsNullable:=true sends a Nothing argument as an empty
        ''' element marked xsi:nil instead of leaving it out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/DeclararOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeclararOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal declaracao As DeclaracaoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> DeclaracaoOperacaoTransporteResponse
            ' Invoke finds this method through reflection by the name string and reads the
            ' attribute above, so the string must stay equal to the function name, and the array
            ' order must match the parameter order. A SOAP fault or transport failure surfaces
            ' here as an exception, and the next line does not run.
            Dim results() As Object = Me.Invoke("DeclararOperacaoTransporte", New Object() {auth, declaracao})
            ' Element 0 holds the deserialized return value; a nil response element yields
            ' Nothing, which CType passes through unchanged, so callers must check for Nothing.
            Return CType(results(0),DeclaracaoOperacaoTransporteResponse)
        End Function
        
        ''' <summary>
        ''' Convenience overload that forwards Nothing as userState, so calls started this way
        ''' cannot be told apart by UserState in the Completed event.
        ''' </summary>
        Public Overloads Sub DeclararOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal declaracao As DeclaracaoOperacaoTransporteRequest)
            Me.DeclararOperacaoTransporteAsync(auth, declaracao, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns immediately; the result arrives only through
        ''' DeclararOperacaoTransporteCompleted. The base class tracks a non-Nothing userState while
        ''' the call is outstanding and rejects a second call that uses the same state object before
        ''' the first finishes, so each concurrent call needs its own state object.
        ''' </summary>
        Public Overloads Sub DeclararOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal declaracao As DeclaracaoOperacaoTransporteRequest, ByVal userState As Object)
            ' The callback delegate is created on first use and cached in the field, so repeated
            ' calls share one delegate instance instead of allocating a new one per call.
            If (Me.DeclararOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.DeclararOperacaoTransporteOperationCompleted = AddressOf Me.OnDeclararOperacaoTransporteOperationCompleted
            End If
            ' InvokeAsync uses the same name-based lookup as Invoke and calls the cached delegate
            ' when the request ends, posting it to the synchronization context that was current
            ' when the call started, such as the UI thread of a forms application.
            Me.InvokeAsync("DeclararOperacaoTransporte", New Object() {auth, declaracao}, Me.DeclararOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Translates the base class completion argument into the operation-specific event; it runs
        ''' once for each finished async call, whether the call succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnDeclararOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' DeclararOperacaoTransporteCompletedEvent is the backing field VB creates for the
            ' event, and it is Nothing while there are no subscribers; in that case the finished
            ' call's result, including any error, is dropped without notice.
            If (Not (Me.DeclararOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class passing an InvokeCompletedEventArgs to this
                ' callback; any other argument type would throw InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the typed
                ' args, so subscribers must check Error and Cancelled before using the result; the
                ' sender is this proxy instance.
                RaiseEvent DeclararOperacaoTransporteCompleted(Me, New DeclararOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Under the wrapped style the second request child element is named parcelaIndividual, and
        ''' the reply is read as PagamentoParcelaIndividualResponse, even though the request type is
        ''' PagamentoParcelaRequest.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/PagarParcelaIndividual", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PagarParcelaIndividual(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal parcelaIndividual As PagamentoParcelaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> PagamentoParcelaIndividualResponse
            ' The name string and the two-element array must follow any rename or reordering of
            ' this function's parameters, because Invoke matches the array to the signature by
            ' position.
            Dim results() As Object = Me.Invoke("PagarParcelaIndividual", New Object() {auth, parcelaIndividual})
            ' Returns Nothing when the server sends a nil result element; a failed call never
            ' reaches this line because Invoke throws first.
            Return CType(results(0),PagamentoParcelaIndividualResponse)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so overlapping PagarParcelaIndividual calls started this
        ''' way cannot be distinguished in the Completed event.
        ''' </summary>
        Public Overloads Sub PagarParcelaIndividualAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaIndividual As PagamentoParcelaRequest)
            Me.PagarParcelaIndividualAsync(auth, parcelaIndividual, Nothing)
        End Sub
        
        ''' <summary>
        ''' Any server or transport error for this call is delivered later through the event's Error
        ''' property instead of being thrown here.
        ''' </summary>
        Public Overloads Sub PagarParcelaIndividualAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaIndividual As PagamentoParcelaRequest, ByVal userState As Object)
            If (Me.PagarParcelaIndividualOperationCompleted Is Nothing) Then
                Me.PagarParcelaIndividualOperationCompleted = AddressOf Me.OnPagarParcelaIndividualOperationCompleted
            End If
            Me.InvokeAsync("PagarParcelaIndividual", New Object() {auth, parcelaIndividual}, Me.PagarParcelaIndividualOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards completion to PagarParcelaIndividualCompleted only when a handler is attached,
        ''' so handlers must be subscribed before the call starts or the outcome is lost.
        ''' </summary>
        Private Sub OnPagarParcelaIndividualOperationCompleted(ByVal arg As Object)
            If (Not (Me.PagarParcelaIndividualCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PagarParcelaIndividualCompleted(Me, New PagarParcelaIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter name parcelaAdicionalRequest becomes the request child element name under
        ''' the wrapped style, so it is part of the wire contract even though it repeats the type
        ''' name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RegistrarParcelaAdicional", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegistrarParcelaAdicional(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal parcelaAdicionalRequest As ParcelaAdicionalRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ParcelaAdicionalResponse
            ' auth and the request go into the positional array that Invoke serializes; the
            ' returned array carries the single response at index 0.
            Dim results() As Object = Me.Invoke("RegistrarParcelaAdicional", New Object() {auth, parcelaAdicionalRequest})
            Return CType(results(0),ParcelaAdicionalResponse)
        End Function
        
        ''' <summary>
        ''' Delegates to the three-argument overload with a Nothing state object.
        ''' </summary>
        Public Overloads Sub RegistrarParcelaAdicionalAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaAdicionalRequest As ParcelaAdicionalRequest)
            Me.RegistrarParcelaAdicionalAsync(auth, parcelaAdicionalRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The Nothing check means the delegate is built once per proxy instance, after which every
        ''' RegistrarParcelaAdicional async call reuses it.
        ''' </summary>
        Public Overloads Sub RegistrarParcelaAdicionalAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaAdicionalRequest As ParcelaAdicionalRequest, ByVal userState As Object)
            If (Me.RegistrarParcelaAdicionalOperationCompleted Is Nothing) Then
                Me.RegistrarParcelaAdicionalOperationCompleted = AddressOf Me.OnRegistrarParcelaAdicionalOperationCompleted
            End If
            Me.InvokeAsync("RegistrarParcelaAdicional", New Object() {auth, parcelaAdicionalRequest}, Me.RegistrarParcelaAdicionalOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises RegistrarParcelaAdicionalCompleted with the unwrapped results; without a
        ''' subscriber, the call's result or error disappears.
        ''' </summary>
        Private Sub OnRegistrarParcelaAdicionalOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegistrarParcelaAdicionalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegistrarParcelaAdicionalCompleted(Me, New RegistrarParcelaAdicionalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wire contract for ObterInformacaoCartao: the request wrapper carries the child elements
        ''' auth and info, and the response result element is deserialized as
        ''' InformacaoCartaoResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterInformacaoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterInformacaoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal info As InformacaoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> InformacaoCartaoResponse
            ' The call blocks the current thread until the response arrives or the Timeout
            ' inherited from the base class elapses, in which case an exception is thrown instead
            ' of returning.
            Dim results() As Object = Me.Invoke("ObterInformacaoCartao", New Object() {auth, info})
            Return CType(results(0),InformacaoCartaoResponse)
        End Function
        
        ''' <summary>
        ''' Overload without caller state; forwards Nothing.
        ''' </summary>
        Public Overloads Sub ObterInformacaoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal info As InformacaoCartaoRequest)
            Me.ObterInformacaoCartaoAsync(auth, info, Nothing)
        End Sub
        
        ''' <summary>
        ''' The result of this request is available only inside a handler of
        ''' ObterInformacaoCartaoCompleted; this Sub returns nothing to the caller.
        ''' </summary>
        Public Overloads Sub ObterInformacaoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal info As InformacaoCartaoRequest, ByVal userState As Object)
            If (Me.ObterInformacaoCartaoOperationCompleted Is Nothing) Then
                Me.ObterInformacaoCartaoOperationCompleted = AddressOf Me.OnObterInformacaoCartaoOperationCompleted
            End If
            Me.InvokeAsync("ObterInformacaoCartao", New Object() {auth, info}, Me.ObterInformacaoCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on the captured synchronization context and turns the generic completion data into
        ''' ObterInformacaoCartaoCompletedEventArgs.
        ''' </summary>
        Private Sub OnObterInformacaoCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterInformacaoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterInformacaoCartaoCompleted(Me, New ObterInformacaoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Request children are auth and associar, and the response is read as
        ''' AssociacaoSubstituicaoCartaoResponse; a Nothing associar is sent as a nil element rather
        ''' than omitted.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/AssociarSubstituirCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AssociarSubstituirCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal associar As AssociacaoSubstituicaoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> AssociacaoSubstituicaoCartaoResponse
            ' Any SOAP fault returned by the server is raised here as an exception, so code after
            ' the call runs only when a response body was deserialized.
            Dim results() As Object = Me.Invoke("AssociarSubstituirCartao", New Object() {auth, associar})
            Return CType(results(0),AssociacaoSubstituicaoCartaoResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub AssociarSubstituirCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal associar As AssociacaoSubstituicaoCartaoRequest)
            Me.AssociarSubstituirCartaoAsync(auth, associar, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same proxy instance can run several AssociarSubstituirCartao calls at once only if
        ''' each uses a distinct non-Nothing userState, or they all use Nothing.
        ''' </summary>
        Public Overloads Sub AssociarSubstituirCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal associar As AssociacaoSubstituicaoCartaoRequest, ByVal userState As Object)
            If (Me.AssociarSubstituirCartaoOperationCompleted Is Nothing) Then
                Me.AssociarSubstituirCartaoOperationCompleted = AddressOf Me.OnAssociarSubstituirCartaoOperationCompleted
            End If
            Me.InvokeAsync("AssociarSubstituirCartao", New Object() {auth, associar}, Me.AssociarSubstituirCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Skips all work when AssociarSubstituirCartaoCompleted has no handlers; otherwise every
        ''' handler receives the same event-args object.
        ''' </summary>
        Private Sub OnAssociarSubstituirCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociarSubstituirCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AssociarSubstituirCartaoCompleted(Me, New AssociarSubstituirCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wire contract for CancelarOperacaoTransporte, with the request child element
        ''' cancelamentoOperacaoRequest and a nullable result element that maps to
        ''' CancelamentoOperacaoResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CancelarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal cancelamentoOperacaoRequest As CancelamentoOperacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CancelamentoOperacaoResponse
            ' The operation name string must match the function name exactly, since Invoke uses it
            ' to find this method's SOAP attribute.
            Dim results() As Object = Me.Invoke("CancelarOperacaoTransporte", New Object() {auth, cancelamentoOperacaoRequest})
            Return CType(results(0),CancelamentoOperacaoResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub CancelarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal cancelamentoOperacaoRequest As CancelamentoOperacaoRequest)
            Me.CancelarOperacaoTransporteAsync(auth, cancelamentoOperacaoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached delegate field lets every async CancelarOperacaoTransporte call route back
        ''' through OnCancelarOperacaoTransporteOperationCompleted.
        ''' </summary>
        Public Overloads Sub CancelarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal cancelamentoOperacaoRequest As CancelamentoOperacaoRequest, ByVal userState As Object)
            If (Me.CancelarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CancelarOperacaoTransporteOperationCompleted = AddressOf Me.OnCancelarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("CancelarOperacaoTransporte", New Object() {auth, cancelamentoOperacaoRequest}, Me.CancelarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Errors and cancellation reach subscribers only through the event args built here, never
        ''' as exceptions from the Async call.
        ''' </summary>
        Private Sub OnCancelarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarOperacaoTransporteCompleted(Me, New CancelarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Request children auth and encerramentoRequest; the reply result element is read as
        ''' EncerramentoOperacaoTransporteResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/EncerrarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EncerrarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal encerramentoRequest As EncerramentoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> EncerramentoOperacaoTransporteResponse
            ' Synchronous send and receive; the response type in the cast on the next line must
            ' match the declared return type, or an InvalidCastException follows.
            Dim results() As Object = Me.Invoke("EncerrarOperacaoTransporte", New Object() {auth, encerramentoRequest})
            Return CType(results(0),EncerramentoOperacaoTransporteResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub EncerrarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal encerramentoRequest As EncerramentoOperacaoTransporteRequest)
            Me.EncerrarOperacaoTransporteAsync(auth, encerramentoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starting a call here does not block; the outcome comes back through
        ''' EncerrarOperacaoTransporteCompleted once the base class finishes the request.
        ''' </summary>
        Public Overloads Sub EncerrarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal encerramentoRequest As EncerramentoOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.EncerrarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.EncerrarOperacaoTransporteOperationCompleted = AddressOf Me.OnEncerrarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("EncerrarOperacaoTransporte", New Object() {auth, encerramentoRequest}, Me.EncerrarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Produces EncerrarOperacaoTransporteCompletedEventArgs from the raw completion data;
        ''' nothing is raised when the event has no handlers.
        ''' </summary>
        Private Sub OnEncerrarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.EncerrarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EncerrarOperacaoTransporteCompleted(Me, New EncerrarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request type is BuscaCartoesRequest while the response type is
        ''' BuscarCartoesResponse; both are mapped to the XML by the serializer, so their shapes,
        ''' not their names, must agree with the service's messages.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCartoesPortador", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCartoesPortador(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaRequest As BuscaCartoesRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> BuscarCartoesResponse
            ' Index 0 of the results array is the deserialized result element; the array holds no
            ' other values for this operation.
            Dim results() As Object = Me.Invoke("BuscarCartoesPortador", New Object() {auth, buscaRequest})
            Return CType(results(0),BuscarCartoesResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub BuscarCartoesPortadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRequest As BuscaCartoesRequest)
            Me.BuscarCartoesPortadorAsync(auth, buscaRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily caches the completion delegate, then queues the request with the caller's state
        ''' object for later correlation.
        ''' </summary>
        Public Overloads Sub BuscarCartoesPortadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRequest As BuscaCartoesRequest, ByVal userState As Object)
            If (Me.BuscarCartoesPortadorOperationCompleted Is Nothing) Then
                Me.BuscarCartoesPortadorOperationCompleted = AddressOf Me.OnBuscarCartoesPortadorOperationCompleted
            End If
            Me.InvokeAsync("BuscarCartoesPortador", New Object() {auth, buscaRequest}, Me.BuscarCartoesPortadorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Subscribers to BuscarCartoesPortadorCompleted see the same UserState passed to the Async
        ''' call, which is how concurrent searches are told apart.
        ''' </summary>
        Private Sub OnBuscarCartoesPortadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarCartoesPortadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarCartoesPortadorCompleted(Me, New BuscarCartoesPortadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Request children auth and compraRequest; the result element is deserialized as
        ''' CompraValePedagioResponse, or Nothing when it is marked nil.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ComprarPedagioAvulso", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComprarPedagioAvulso(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal compraRequest As CompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CompraValePedagioResponse
            ' Blocks until the reply is read; failures surface as exceptions from Invoke rather
            ' than as a Nothing return.
            Dim results() As Object = Me.Invoke("ComprarPedagioAvulso", New Object() {auth, compraRequest})
            Return CType(results(0),CompraValePedagioResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ComprarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As CompraValePedagioRequest)
            Me.ComprarPedagioAvulsoAsync(auth, compraRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The ComprarPedagioAvulsoOperationCompleted field is shared by all async calls of this
        ''' operation on the instance, and is assigned only while it is still Nothing.
        ''' </summary>
        Public Overloads Sub ComprarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As CompraValePedagioRequest, ByVal userState As Object)
            If (Me.ComprarPedagioAvulsoOperationCompleted Is Nothing) Then
                Me.ComprarPedagioAvulsoOperationCompleted = AddressOf Me.OnComprarPedagioAvulsoOperationCompleted
            End If
            Me.InvokeAsync("ComprarPedagioAvulso", New Object() {auth, compraRequest}, Me.ComprarPedagioAvulsoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the finished call's data into ComprarPedagioAvulsoCompletedEventArgs only when
        ''' someone is listening.
        ''' </summary>
        Private Sub OnComprarPedagioAvulsoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ComprarPedagioAvulsoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ComprarPedagioAvulsoCompleted(Me, New ComprarPedagioAvulsoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is named compraRequest, like the one in ComprarPedagioAvulso, but carries
        ''' AtualizaCompraValePedagioRequest; because the element name comes from the parameter
        ''' name, the request body uses the child element compraRequest.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/AtualizarPedagioAvulso", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AtualizarPedagioAvulso(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal compraRequest As AtualizaCompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> AtualizaCompraValePedagioResponse
            ' Sends the update through the same name-based Invoke path; the array order is auth
            ' first, then the request.
            Dim results() As Object = Me.Invoke("AtualizarPedagioAvulso", New Object() {auth, compraRequest})
            Return CType(results(0),AtualizaCompraValePedagioResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub AtualizarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As AtualizaCompraValePedagioRequest)
            Me.AtualizarPedagioAvulsoAsync(auth, compraRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking variant; the response reaches the caller only through
        ''' AtualizarPedagioAvulsoCompleted.
        ''' </summary>
        Public Overloads Sub AtualizarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As AtualizaCompraValePedagioRequest, ByVal userState As Object)
            If (Me.AtualizarPedagioAvulsoOperationCompleted Is Nothing) Then
                Me.AtualizarPedagioAvulsoOperationCompleted = AddressOf Me.OnAtualizarPedagioAvulsoOperationCompleted
            End If
            Me.InvokeAsync("AtualizarPedagioAvulso", New Object() {auth, compraRequest}, Me.AtualizarPedagioAvulsoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AtualizarPedagioAvulsoCompleted with the unchanged Results, Error, Cancelled and
        ''' UserState of the finished call.
        ''' </summary>
        Private Sub OnAtualizarPedagioAvulsoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarPedagioAvulsoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AtualizarPedagioAvulsoCompleted(Me, New AtualizarPedagioAvulsoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Request children auth and confirmacaoRequest of type ConfirmacaoPedagioRequest; the
        ''' reply is read as ConfirmarPedagioResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConfirmarPedagioTAG", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConfirmarPedagioTAG(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal confirmacaoRequest As ConfirmacaoPedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ConfirmarPedagioResponse
            ' The operation string ConfirmarPedagioTAG keeps its exact casing because reflection
            ' lookup by method name depends on it.
            Dim results() As Object = Me.Invoke("ConfirmarPedagioTAG", New Object() {auth, confirmacaoRequest})
            Return CType(results(0),ConfirmarPedagioResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ConfirmarPedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal confirmacaoRequest As ConfirmacaoPedagioRequest)
            Me.ConfirmarPedagioTAGAsync(auth, confirmacaoRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' As with the other operations, the Nothing check means the callback delegate is created
        ''' once and then reused.
        ''' </summary>
        Public Overloads Sub ConfirmarPedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal confirmacaoRequest As ConfirmacaoPedagioRequest, ByVal userState As Object)
            If (Me.ConfirmarPedagioTAGOperationCompleted Is Nothing) Then
                Me.ConfirmarPedagioTAGOperationCompleted = AddressOf Me.OnConfirmarPedagioTAGOperationCompleted
            End If
            Me.InvokeAsync("ConfirmarPedagioTAG", New Object() {auth, confirmacaoRequest}, Me.ConfirmarPedagioTAGOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Only subscribed handlers of ConfirmarPedagioTAGCompleted are notified; with no
        ''' subscriber, the completion is ignored.
        ''' </summary>
        Private Sub OnConfirmarPedagioTAGOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConfirmarPedagioTAGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConfirmarPedagioTAGCompleted(Me, New ConfirmarPedagioTAGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Request children auth and cancelaVPRequest; the reply result element is read as
        ''' CancelaCompraValePedagioResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CancelarCompraValePedagio", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarCompraValePedagio(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal cancelaVPRequest As CancelaCompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CancelaCompraValePedagioResponse
            ' Invoke returns an array whose first element is the result; a server fault throws
            ' before this assignment completes.
            Dim results() As Object = Me.Invoke("CancelarCompraValePedagio", New Object() {auth, cancelaVPRequest})
            Return CType(results(0),CancelaCompraValePedagioResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub CancelarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal cancelaVPRequest As CancelaCompraValePedagioRequest)
            Me.CancelarCompraValePedagioAsync(auth, cancelaVPRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Any error for this cancellation request is reported later in the Completed event args,
        ''' not thrown from this Sub.
        ''' </summary>
        Public Overloads Sub CancelarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal cancelaVPRequest As CancelaCompraValePedagioRequest, ByVal userState As Object)
            If (Me.CancelarCompraValePedagioOperationCompleted Is Nothing) Then
                Me.CancelarCompraValePedagioOperationCompleted = AddressOf Me.OnCancelarCompraValePedagioOperationCompleted
            End If
            Me.InvokeAsync("CancelarCompraValePedagio", New Object() {auth, cancelaVPRequest}, Me.CancelarCompraValePedagioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds CancelarCompraValePedagioCompletedEventArgs for subscribers; the check on the
        ''' event's backing field avoids the work when there are none.
        ''' </summary>
        Private Sub OnCancelarCompraValePedagioOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarCompraValePedagioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarCompraValePedagioCompleted(Me, New CancelarCompraValePedagioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Request children auth and listarRotasRequest; the reply result element is deserialized
        ''' as ResultadoPaginadoListarRotasClienteResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ListarRotas", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListarRotas(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal listarRotasRequest As ListarRotaClienteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoListarRotasClienteResponse
            ' Blocks until the reply arrives; the first element of the returned array is the
            ' deserialized result.
            Dim results() As Object = Me.Invoke("ListarRotas", New Object() {auth, listarRotasRequest})
            Return CType(results(0),ResultadoPaginadoListarRotasClienteResponse)
        End Function
        
        ''' <summary>
        ''' Convenience overload that omits caller state and forwards Nothing to the overload that
        ''' accepts a userState.
        ''' </summary>
        Public Overloads Sub ListarRotasAsync(ByVal auth As AutenticacaoRequest, ByVal listarRotasRequest As ListarRotaClienteRequest)
            Me.ListarRotasAsync(auth, listarRotasRequest, Nothing)
        End Sub
        
    End Class
    
End Namespace
