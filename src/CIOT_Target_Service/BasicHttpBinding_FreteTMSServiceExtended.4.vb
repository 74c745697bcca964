' A SOAP client for a freight service, built on SoapHttpClientProtocol, with one synchronous and
' one asynchronous form of each operation. Every operation sends an AutenticacaoRequest first, and
' most also send one operation-specific request object. The synchronous functions block on Invoke
' and cast the first returned element to the response type. The asynchronous overloads start
' InvokeAsync with a completion delegate that is created once per operation and kept in a field.
' That delegate later raises a typed Completed event carrying the results, any error, the
' cancellation flag and the caller's userState.
Option Strict On
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The SOAP action and the request and response namespaces must match the service contract
        ''' exactly, or the server will not recognise the call. Wrapped style puts the parameters
        ''' inside an element named after the operation, and Literal use serialises them according
        ''' to the schema rather than SOAP encoding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterInformacaoServico", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterInformacaoServico(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> InformacaoServicoResponse
            ' Invoke finds this method's attributes by the name passed here, serialises the array
            ' elements as the parameters in the order given, and blocks until the response
            ' arrives. A SOAP fault from the server comes back as a thrown SoapException, not as a
            ' return value.
            Dim results() As Object = Me.Invoke("ObterInformacaoServico", New Object() {auth})
            ' Element 0 of the returned array is the operation's return value. Because the result
            ' is marked nullable, an xsi:nil response yields Nothing, and CType passes that
            ' through without error.
            Return CType(results(0),InformacaoServicoResponse)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means the caller cannot later single out this call by
        ''' state, for example with CancelAsync.
        ''' </summary>
        Public Overloads Sub ObterInformacaoServicoAsync(ByVal auth As AutenticacaoRequest)
            Me.ObterInformacaoServicoAsync(auth, Nothing)
        End Sub
        
        Public Overloads Sub ObterInformacaoServicoAsync(ByVal auth As AutenticacaoRequest, ByVal userState As Object)
            ' The callback delegate is built only on the first asynchronous call and then reused
            ' for every later call of this operation, so repeated calls allocate no new delegate.
            If (Me.ObterInformacaoServicoOperationCompleted Is Nothing) Then
                Me.ObterInformacaoServicoOperationCompleted = AddressOf Me.OnObterInformacaoServicoOperationCompleted
            End If
            ' InvokeAsync returns at once. When the response, a fault or a cancellation arrives,
            ' the stored delegate receives an InvokeCompletedEventArgs, and the event is raised
            ' through the synchronisation context captured when the call started.
            Me.InvokeAsync("ObterInformacaoServico", New Object() {auth}, Me.ObterInformacaoServicoOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterInformacaoServicoOperationCompleted(ByVal arg As Object)
            ' ObterInformacaoServicoCompletedEvent is the hidden delegate field Visual Basic
            ' creates for the event. If nobody has subscribed, the result is dropped without
            ' building any event arguments.
            If (Not (Me.ObterInformacaoServicoCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands its callback an InvokeCompletedEventArgs, so this cast
                ' to that exact type matches what arrives in the Object parameter.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four values are copied into the operation-specific arguments. A subscriber
                ' must check Error and Cancelled before using the results, because when either is
                ' set the results carry no usable response.
                RaiseEvent ObterInformacaoServicoCompleted(Me, New ObterInformacaoServicoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same authentication object as the other operations and returns a
        ''' GeraTokenParaAcessoResponse. Note that the type name differs from the operation name:
        ''' Gera, not Gerar.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/GerarTokenParaAcesso", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GerarTokenParaAcesso(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> GeraTokenParaAcessoResponse
            ' The single-element array carries only auth, matching the one parameter this
            ' operation declares.
            Dim results() As Object = Me.Invoke("GerarTokenParaAcesso", New Object() {auth})
            ' If the cast target does not match what the serializer built for this operation,
            ' CType throws InvalidCastException at run time, even though the code compiles under
            ' Option Strict.
            Return CType(results(0),GeraTokenParaAcessoResponse)
        End Function
        
        Public Overloads Sub GerarTokenParaAcessoAsync(ByVal auth As AutenticacaoRequest)
            ' Forwards to the three-argument overload, so the delegate setup there happens on
            ' every path.
            Me.GerarTokenParaAcessoAsync(auth, Nothing)
        End Sub
        
        Public Overloads Sub GerarTokenParaAcessoAsync(ByVal auth As AutenticacaoRequest, ByVal userState As Object)
            ' Each operation keeps its own delegate field, so the completion of one operation
            ' never raises another operation's event.
            If (Me.GerarTokenParaAcessoOperationCompleted Is Nothing) Then
                Me.GerarTokenParaAcessoOperationCompleted = AddressOf Me.OnGerarTokenParaAcessoOperationCompleted
            End If
            ' The operation name string must match the method name that carries the SOAP
            ' attribute. A typo here only shows up at run time, when the protocol cannot find the
            ' method.
            Me.InvokeAsync("GerarTokenParaAcesso", New Object() {auth}, Me.GerarTokenParaAcessoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGerarTokenParaAcessoOperationCompleted(ByVal arg As Object)
            ' The asynchronous path raises this event as the only way to deliver the token. Code
            ' that calls GerarTokenParaAcessoAsync without subscribing first never sees the
            ' result.
            If (Not (Me.GerarTokenParaAcessoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args are rebuilt from the raw InvokeCompletedEventArgs, so the typed
                ' event exposes this operation's own argument class instead of the generic one.
                RaiseEvent GerarTokenParaAcessoCompleted(Me, New GerarTokenParaAcessoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes two parameters: auth and then participante. Both may be sent as nil
        ''' elements, because IsNullable is true on each.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarParticipante", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarParticipante(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal participante As ParticipanteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ParticipanteResponse
            ' The array order, auth then participante, must follow the parameter order of this
            ' method, because Invoke pairs array elements with parameters by position.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarParticipante", New Object() {auth, participante})
            ' The response type is ParticipanteResponse, a single record, unlike
            ' BuscarParticipante, which returns a paged result type.
            Return CType(results(0),ParticipanteResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal participante As ParticipanteRequest)
            ' Supplies Nothing for userState and keeps the same two request parameters in the same
            ' order.
            Me.CadastrarAtualizarParticipanteAsync(auth, participante, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarAtualizarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal participante As ParticipanteRequest, ByVal userState As Object)
            ' The check-then-assign is not locked, so two threads making their first call at once
            ' may each build a delegate. Both delegates point to the same handler, so either one
            ' raises the event correctly.
            If (Me.CadastrarAtualizarParticipanteOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarParticipanteOperationCompleted = AddressOf Me.OnCadastrarAtualizarParticipanteOperationCompleted
            End If
            ' The request objects are serialised when the call is sent. Changing participante
            ' after this line but before the send starts could change what is transmitted.
            Me.InvokeAsync("CadastrarAtualizarParticipante", New Object() {auth, participante}, Me.CadastrarAtualizarParticipanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarParticipanteOperationCompleted(ByVal arg As Object)
            ' Raising happens only when at least one handler is attached. Subscriptions added
            ' after the call completes do not receive this result.
            If (Not (Me.CadastrarAtualizarParticipanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results is the same object array the synchronous path reads from, and
                ' element 0 holds the ParticipanteResponse when the call succeeded.
                RaiseEvent CadastrarAtualizarParticipanteCompleted(Me, New CadastrarAtualizarParticipanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A search operation: the second parameter describes the filter, and the response type is
        ''' a paged result of participants.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarParticipante", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarParticipante(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaParticipante As BuscaParticipanteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoParticipanteResponse
            ' buscaParticipante is serialised under the element name buscaParticipante, taken from
            ' the parameter name. Renaming the parameter changes the XML sent to the server.
            Dim results() As Object = Me.Invoke("BuscarParticipante", New Object() {auth, buscaParticipante})
            ' A search that finds nothing still returns a ResultadoPaginadoParticipanteResponse
            ' object unless the server sends nil. In that case the result is Nothing.
            Return CType(results(0),ResultadoPaginadoParticipanteResponse)
        End Function
        
        Public Overloads Sub BuscarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaParticipante As BuscaParticipanteRequest)
            ' A convenience overload that adds no logic beyond supplying Nothing as userState.
            Me.BuscarParticipanteAsync(auth, buscaParticipante, Nothing)
        End Sub
        
        Public Overloads Sub BuscarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaParticipante As BuscaParticipanteRequest, ByVal userState As Object)
            ' Lazy setup follows the same pattern as the other operations, using this operation's
            ' own field and handler.
            If (Me.BuscarParticipanteOperationCompleted Is Nothing) Then
                Me.BuscarParticipanteOperationCompleted = AddressOf Me.OnBuscarParticipanteOperationCompleted
            End If
            ' The operation name, the argument array and the delegate all refer to
            ' BuscarParticipante. Mixing them across operations would deliver the results to the
            ' wrong event.
            Me.InvokeAsync("BuscarParticipante", New Object() {auth, buscaParticipante}, Me.BuscarParticipanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarParticipanteOperationCompleted(ByVal arg As Object)
            ' The subscriber check runs in the callback, at completion time, not when the call was
            ' started.
            If (Not (Me.BuscarParticipanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is passed back unchanged, letting a subscriber match this completion
                ' to the call that started it when several searches are pending.
                RaiseEvent BuscarParticipanteCompleted(Me, New BuscarParticipanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Registers or updates a cost centre. The parameter is named centro, and that name becomes
        ''' the XML element name in the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarCentroDeCusto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarCentroDeCusto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal centro As CentroDeCustoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CentroDeCustoResponse
            ' Invoke pairs auth and centro with the two parameters of this method by position.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarCentroDeCusto", New Object() {auth, centro})
            ' Returns the CentroDeCustoResponse, or Nothing if the server answers with a nil
            ' element.
            Return CType(results(0),CentroDeCustoResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal centro As CentroDeCustoRequest)
            ' Forwards with Nothing for userState, like every two-argument asynchronous overload
            ' here.
            Me.CadastrarAtualizarCentroDeCustoAsync(auth, centro, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarAtualizarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal centro As CentroDeCustoRequest, ByVal userState As Object)
            ' The delegate field stays set for the life of the client once it is assigned here.
            If (Me.CadastrarAtualizarCentroDeCustoOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarCentroDeCustoOperationCompleted = AddressOf Me.OnCadastrarAtualizarCentroDeCustoOperationCompleted
            End If
            ' Starts the request without blocking. Errors, including SOAP faults, arrive later
            ' through the Error value, not as exceptions thrown here.
            Me.InvokeAsync("CadastrarAtualizarCentroDeCusto", New Object() {auth, centro}, Me.CadastrarAtualizarCentroDeCustoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarCentroDeCustoOperationCompleted(ByVal arg As Object)
            ' Nothing happens on completion if no handler is attached to
            ' CadastrarAtualizarCentroDeCustoCompleted.
            If (Not (Me.CadastrarAtualizarCentroDeCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Error and Cancelled values from the protocol are forwarded as they are,
                ' without being inspected here.
                RaiseEvent CadastrarAtualizarCentroDeCustoCompleted(Me, New CadastrarAtualizarCentroDeCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A paged cost-centre search. The filter object buscaCentro is the second and last element
        ''' of the argument array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCentroDeCusto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCentroDeCusto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaCentro As BuscaCentroDeCustoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoCentroDeCustoResponse
            ' The name string must equal BuscarCentroDeCusto so that Invoke picks up the SOAP
            ' attribute above.
            Dim results() As Object = Me.Invoke("BuscarCentroDeCusto", New Object() {auth, buscaCentro})
            ' A paged cost-centre result, cast from the first element of the returned array.
            Return CType(results(0),ResultadoPaginadoCentroDeCustoResponse)
        End Function
        
        Public Overloads Sub BuscarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCentro As BuscaCentroDeCustoRequest)
            ' Delegates to the three-argument overload with Nothing as userState.
            Me.BuscarCentroDeCustoAsync(auth, buscaCentro, Nothing)
        End Sub
        
        Public Overloads Sub BuscarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCentro As BuscaCentroDeCustoRequest, ByVal userState As Object)
            ' The first asynchronous call of this operation creates the delegate, and every later
            ' call reuses it.
            If (Me.BuscarCentroDeCustoOperationCompleted Is Nothing) Then
                Me.BuscarCentroDeCustoOperationCompleted = AddressOf Me.OnBuscarCentroDeCustoOperationCompleted
            End If
            ' The filter and the authentication are sent together, and each call sends auth again
            ' rather than relying on any stored session.
            Me.InvokeAsync("BuscarCentroDeCusto", New Object() {auth, buscaCentro}, Me.BuscarCentroDeCustoOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarCentroDeCustoOperationCompleted(ByVal arg As Object)
            ' Checks the hidden event field before casting, so no arguments are built when no one
            ' is listening.
            If (Not (Me.BuscarCentroDeCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the protocol's completion values in BuscarCentroDeCustoCompletedEventArgs
                ' for subscribers.
                RaiseEvent BuscarCentroDeCustoCompleted(Me, New BuscarCentroDeCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Registers or updates a driver. Because both parameters are nullable, a Nothing motorista
        ''' is serialised as a nil element rather than rejected here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarMotorista", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarMotorista(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal motorista As MotoristaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> MotoristaResponse
            ' auth comes first, then motorista, matching the declared parameter order.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarMotorista", New Object() {auth, motorista})
            ' Casts the first result element to MotoristaResponse.
            Return CType(results(0),MotoristaResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal motorista As MotoristaRequest)
            ' Adds Nothing as userState and forwards to the full overload.
            Me.CadastrarAtualizarMotoristaAsync(auth, motorista, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarAtualizarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal motorista As MotoristaRequest, ByVal userState As Object)
            ' Guards the one-time creation of this operation's completion delegate.
            If (Me.CadastrarAtualizarMotoristaOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarMotoristaOperationCompleted = AddressOf Me.OnCadastrarAtualizarMotoristaOperationCompleted
            End If
            ' The completion delegate stored above receives the outcome of this call.
            Me.InvokeAsync("CadastrarAtualizarMotorista", New Object() {auth, motorista}, Me.CadastrarAtualizarMotoristaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarMotoristaOperationCompleted(ByVal arg As Object)
            ' Completion is silent unless CadastrarAtualizarMotoristaCompleted has a handler.
            If (Not (Me.CadastrarAtualizarMotoristaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the raw Results array inside the typed args, along with the
                ' error, cancellation and state values.
                RaiseEvent CadastrarAtualizarMotoristaCompleted(Me, New CadastrarAtualizarMotoristaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A paged driver search, with buscaMotorista as the filter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarMotorista", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarMotorista(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaMotorista As BuscaMotoristaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoMotoristaResponse
            ' Both objects travel in one request, wrapped in a BuscarMotorista element.
            Dim results() As Object = Me.Invoke("BuscarMotorista", New Object() {auth, buscaMotorista})
            ' The return value sits at index 0 of the array, as in every other operation here.
            Return CType(results(0),ResultadoPaginadoMotoristaResponse)
        End Function
        
        Public Overloads Sub BuscarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal buscaMotorista As BuscaMotoristaRequest)
            ' The two-argument form cannot be cancelled selectively, because it passes no state.
            Me.BuscarMotoristaAsync(auth, buscaMotorista, Nothing)
        End Sub
        
        Public Overloads Sub BuscarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal buscaMotorista As BuscaMotoristaRequest, ByVal userState As Object)
            ' The same lazy pattern as before, tied to OnBuscarMotoristaOperationCompleted.
            If (Me.BuscarMotoristaOperationCompleted Is Nothing) Then
                Me.BuscarMotoristaOperationCompleted = AddressOf Me.OnBuscarMotoristaOperationCompleted
            End If
            ' Returns immediately, and the paged result arrives through BuscarMotoristaCompleted.
            Me.InvokeAsync("BuscarMotorista", New Object() {auth, buscaMotorista}, Me.BuscarMotoristaOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarMotoristaOperationCompleted(ByVal arg As Object)
            ' Raises nothing when there are no subscribers.
            If (Not (Me.BuscarMotoristaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The userState given to BuscarMotoristaAsync comes back here.
                RaiseEvent BuscarMotoristaCompleted(Me, New BuscarMotoristaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Registers or updates a carrier. Its response type, TransportadorResponse, is also what
        ''' BuscarTransportador returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarTransportador", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarTransportador(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal transportador As TransportadorRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> TransportadorResponse
            ' auth then transportador, in the same order as the method's parameters.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarTransportador", New Object() {auth, transportador})
            Return CType(results(0),TransportadorResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal transportador As TransportadorRequest)
            ' Passes Nothing as userState to the three-argument overload.
            Me.CadastrarAtualizarTransportadorAsync(auth, transportador, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarAtualizarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal transportador As TransportadorRequest, ByVal userState As Object)
            ' Builds the completion delegate for carrier registration only once.
            If (Me.CadastrarAtualizarTransportadorOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarTransportadorOperationCompleted = AddressOf Me.OnCadastrarAtualizarTransportadorOperationCompleted
            End If
            ' Sends the request asynchronously, with the result delivered to the stored delegate.
            Me.InvokeAsync("CadastrarAtualizarTransportador", New Object() {auth, transportador}, Me.CadastrarAtualizarTransportadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarTransportadorOperationCompleted(ByVal arg As Object)
            ' Completion is ignored unless CadastrarAtualizarTransportadorCompleted has
            ' subscribers.
            If (Not (Me.CadastrarAtualizarTransportadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Repackages the protocol's completion data for this operation's event.
                RaiseEvent CadastrarAtualizarTransportadorCompleted(Me, New CadastrarAtualizarTransportadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A carrier search whose result is cast to TransportadorResponse, not to a paged result
        ''' type like the other searches use.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarTransportador", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarTransportador(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaTransportador As BuscaTransportadorRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> TransportadorResponse
            ' buscaTransportador is sent as the second wrapped parameter.
            Dim results() As Object = Me.Invoke("BuscarTransportador", New Object() {auth, buscaTransportador})
            ' Returns the TransportadorResponse, or Nothing for a nil response.
            Return CType(results(0),TransportadorResponse)
        End Function
        
        Public Overloads Sub BuscarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransportador As BuscaTransportadorRequest)
            ' Forwards with Nothing for userState.
            Me.BuscarTransportadorAsync(auth, buscaTransportador, Nothing)
        End Sub
        
        Public Overloads Sub BuscarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransportador As BuscaTransportadorRequest, ByVal userState As Object)
            ' Lazily assigns the carrier-search completion delegate on the first call.
            If (Me.BuscarTransportadorOperationCompleted Is Nothing) Then
                Me.BuscarTransportadorOperationCompleted = AddressOf Me.OnBuscarTransportadorOperationCompleted
            End If
            ' Starts the carrier search, and its outcome is passed to
            ' OnBuscarTransportadorOperationCompleted through the stored delegate.
            Me.InvokeAsync("BuscarTransportador", New Object() {auth, buscaTransportador}, Me.BuscarTransportadorOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
