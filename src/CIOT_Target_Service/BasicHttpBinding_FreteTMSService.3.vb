' Exposes operations of a remote SOAP service as typed Visual Basic calls, most of them offered
' both as a blocking method and as an event-based asynchronous pair. A blocking method packs its
' arguments into an object array in parameter order and passes that array, along with the
' operation name, to the inherited Invoke. It then casts element 0 of the reply array to the typed
' response. An asynchronous overload without userState forwards Nothing to the full overload. The
' full overload creates a completion callback once per operation, caches it in a field and starts
' InvokeAsync. When the call ends, the matching private handler turns the base class's completion
' data into an operation-specific event. The state shared across calls is the cached callback
' delegates and whatever handlers are attached to the events.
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
        ''' Subscribers attach with AddHandler, and the handler delegate type fixes which event-args
        ''' class they receive.
        ''' </summary>
        Public Event CalcularValoresPisCofinsCompleted As CalcularValoresPisCofinsCompletedEventHandler
        
        Public Event BuscarTerminaisCarregamentoAutorizadosCompleted As BuscarTerminaisCarregamentoAutorizadosCompletedEventHandler
        
        ''' <summary>
        ''' The first attribute argument becomes the SOAPAction header. With Literal use and Wrapped
        ''' style, the body is one element named after the operation in the request namespace, with
        ''' one child per parameter, and the reply is unwrapped the same way. IsNullable:=true sends
        ''' a Nothing argument as an explicit nil element instead of omitting it, and lets a nil
        ''' reply come back as Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterInformacaoServico", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterInformacaoServico(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> InformacaoServicoResponse
            ' Invoke finds the operation by this exact string among the client type's attributed
            ' methods. It serializes the array by position, posts it to Url and blocks until the
            ' reply arrives. A SOAP fault surfaces as a SoapException and a transport failure as a
            ' WebException; neither is caught here. If the method is renamed, this string must be
            ' changed to match.
            Dim results() As Object = Me.Invoke("ObterInformacaoServico", New Object() {auth})
            ' With no ByRef parameters, the reply array holds only the return value, so element 0
            ' is the whole result. A nil reply passes through CType as Nothing, so callers must
            ' test for it before reading members.
            Return CType(results(0),InformacaoServicoResponse)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means the completion event reports UserState as Nothing, so
        ''' this call cannot be told apart from others by that value.
        ''' </summary>
        Public Overloads Sub ObterInformacaoServicoAsync(ByVal auth As AutenticacaoRequest)
            Me.ObterInformacaoServicoAsync(auth, Nothing)
        End Sub
        
        Public Overloads Sub ObterInformacaoServicoAsync(ByVal auth As AutenticacaoRequest, ByVal userState As Object)
            ' The delegate is built on first asynchronous use and cached. Later calls reuse it
            ' instead of allocating a new delegate each time.
            If (Me.ObterInformacaoServicoOperationCompleted Is Nothing) Then
                Me.ObterInformacaoServicoOperationCompleted = AddressOf Me.OnObterInformacaoServicoOperationCompleted
            End If
            ' InvokeAsync returns at once. The base class captures the caller's synchronization
            ' context, so the callback runs there, for example on the UI thread in a forms
            ' application. A non-Nothing userState must not belong to a call that is still
            ' outstanding, because the base class keys pending calls by it for CancelAsync.
            Me.InvokeAsync("ObterInformacaoServico", New Object() {auth}, Me.ObterInformacaoServicoOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterInformacaoServicoOperationCompleted(ByVal arg As Object)
            ' ObterInformacaoServicoCompletedEvent is the delegate field Visual Basic creates
            ' behind the event. Testing it skips building event args when no handler is attached.
            If (Not (Me.ObterInformacaoServicoCompletedEvent) Is Nothing) Then
                ' The base class hands its callback an InvokeCompletedEventArgs as the state
                ' object, which is why this cast from Object is needed.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the typed args
                ' unchanged. A failed call puts its exception in Error instead of throwing it, so
                ' a subscriber must check Error and Cancelled before using the result.
                RaiseEvent ObterInformacaoServicoCompleted(Me, New ObterInformacaoServicoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding as the other operations. Only the authentication block is sent, so the
        ''' wrapper element has a single child.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/GerarTokenParaAcesso", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GerarTokenParaAcesso(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> GeraTokenParaAcessoResponse
            ' A one-element array, because the operation takes only auth. The array must match the
            ' method's parameter list position by position.
            Dim results() As Object = Me.Invoke("GerarTokenParaAcesso", New Object() {auth})
            ' A nil reply element yields Nothing here rather than an exception, so callers must
            ' not assume a response object is present.
            Return CType(results(0),GeraTokenParaAcessoResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing, so completions started through this overload cannot be
        ''' told apart by UserState.
        ''' </summary>
        Public Overloads Sub GerarTokenParaAcessoAsync(ByVal auth As AutenticacaoRequest)
            Me.GerarTokenParaAcessoAsync(auth, Nothing)
        End Sub
        
        Public Overloads Sub GerarTokenParaAcessoAsync(ByVal auth As AutenticacaoRequest, ByVal userState As Object)
            ' Each operation keeps its own cached callback, so completions go to the handler for
            ' their own event and never cross between operations.
            If (Me.GerarTokenParaAcessoOperationCompleted Is Nothing) Then
                Me.GerarTokenParaAcessoOperationCompleted = AddressOf Me.OnGerarTokenParaAcessoOperationCompleted
            End If
            ' Uses the same argument array shape as the blocking call, so both paths serialize
            ' identical requests.
            Me.InvokeAsync("GerarTokenParaAcesso", New Object() {auth}, Me.GerarTokenParaAcessoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGerarTokenParaAcessoOperationCompleted(ByVal arg As Object)
            ' With no subscriber the completion is dropped, Error included. An asynchronous
            ' failure goes unseen unless a handler is attached before the call finishes.
            If (Not (Me.GerarTokenParaAcessoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results is the same array shape the blocking Invoke returns, so its
                ' first element holds the GeraTokenParaAcessoResponse.
                RaiseEvent GerarTokenParaAcessoCompleted(Me, New GerarTokenParaAcessoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A two-parameter operation: the wrapper element carries auth and then participante, in
        ''' that order, and each may be nil.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarParticipante", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarParticipante(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal participante As ParticipanteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ParticipanteResponse
            ' The order {auth, participante} must follow the method's parameter order, because
            ' values are paired with element names and types by position. Swapping the two would
            ' pair each value with the wrong element.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarParticipante", New Object() {auth, participante})
            Return CType(results(0),ParticipanteResponse)
        End Function
        
        ''' <summary>
        ''' Forwards to the three-argument overload with Nothing as userState.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal participante As ParticipanteRequest)
            Me.CadastrarAtualizarParticipanteAsync(auth, participante, Nothing)
        End Sub
        
        Public Overloads Sub CadastrarAtualizarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal participante As ParticipanteRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarParticipanteOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarParticipanteOperationCompleted = AddressOf Me.OnCadastrarAtualizarParticipanteOperationCompleted
            End If
            ' Both arguments are placed in the array in the same order as in the blocking
            ' CadastrarAtualizarParticipante, since the same metadata drives serialization for
            ' both paths.
            Me.InvokeAsync("CadastrarAtualizarParticipante", New Object() {auth, participante}, Me.CadastrarAtualizarParticipanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarParticipanteOperationCompleted(ByVal arg As Object)
            ' The subscriber check happens only at completion time. A handler attached after the
            ' call starts, but before it ends, still receives this event.
            If (Not (Me.CadastrarAtualizarParticipanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState comes back untouched. This is how a caller running several of these
                ' calls at once can tell which one finished.
                RaiseEvent CadastrarAtualizarParticipanteCompleted(Me, New CadastrarAtualizarParticipanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A search operation whose reply type is a paginated result object. Any paging or filter
        ''' values travel inside buscaParticipante and are not examined here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarParticipante", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarParticipante(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaParticipante As BuscaParticipanteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoParticipanteResponse
            ' buscaParticipante is serialized as given. A Nothing filter goes out as a nil
            ' element, and how that is answered is up to the service.
            Dim results() As Object = Me.Invoke("BuscarParticipante", New Object() {auth, buscaParticipante})
            Return CType(results(0),ResultadoPaginadoParticipanteResponse)
        End Function
        
        Public Overloads Sub BuscarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaParticipante As BuscaParticipanteRequest)
            Me.BuscarParticipanteAsync(auth, buscaParticipante, Nothing)
        End Sub
        
        ''' <summary>
        ''' Argument order and the optional userState behave exactly as in the blocking
        ''' BuscarParticipante, plus the asynchronous bookkeeping below.
        ''' </summary>
        Public Overloads Sub BuscarParticipanteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaParticipante As BuscaParticipanteRequest, ByVal userState As Object)
            If (Me.BuscarParticipanteOperationCompleted Is Nothing) Then
                Me.BuscarParticipanteOperationCompleted = AddressOf Me.OnBuscarParticipanteOperationCompleted
            End If
            ' CancelAsync with the same userState ends this call early, and the handler then sees
            ' Cancelled set to True.
            Me.InvokeAsync("BuscarParticipante", New Object() {auth, buscaParticipante}, Me.BuscarParticipanteOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarParticipanteOperationCompleted(ByVal arg As Object)
            ' Completion runs on the captured context, so a handler can touch UI objects directly
            ' when the call was started from a UI thread.
            If (Not (Me.BuscarParticipanteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarParticipanteCompleted(Me, New BuscarParticipanteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped, literal binding; the request element carries auth followed by centro.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarCentroDeCusto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarCentroDeCusto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal centro As CentroDeCustoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CentroDeCustoResponse
            ' Blocks the calling thread for the whole round trip. The inherited Timeout property
            ' limits the wait, after which a WebException is thrown.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarCentroDeCusto", New Object() {auth, centro})
            Return CType(results(0),CentroDeCustoResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal centro As CentroDeCustoRequest)
            Me.CadastrarAtualizarCentroDeCustoAsync(auth, centro, Nothing)
        End Sub
        
        ''' <summary>
        ''' Calls overlapping on one client instance share the cached callback below, and each is
        ''' told apart only by its userState.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal centro As CentroDeCustoRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarCentroDeCustoOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarCentroDeCustoOperationCompleted = AddressOf Me.OnCadastrarAtualizarCentroDeCustoOperationCompleted
            End If
            ' Starts the request on a background path; this method never returns the
            ' CentroDeCustoResponse itself.
            Me.InvokeAsync("CadastrarAtualizarCentroDeCusto", New Object() {auth, centro}, Me.CadastrarAtualizarCentroDeCustoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarCentroDeCustoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CadastrarAtualizarCentroDeCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args are built fresh for each completion, so handlers may keep a
                ' reference to them without later calls overwriting it.
                RaiseEvent CadastrarAtualizarCentroDeCustoCompleted(Me, New CadastrarAtualizarCentroDeCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A search counterpart of the call above. Its reply is a paginated result object that can
        ''' be Nothing when the service answers nil.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCentroDeCusto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCentroDeCusto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaCentro As BuscaCentroDeCustoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoCentroDeCustoResponse
            ' The two-element array {auth, buscaCentro} mirrors the declared parameters, position
            ' by position.
            Dim results() As Object = Me.Invoke("BuscarCentroDeCusto", New Object() {auth, buscaCentro})
            Return CType(results(0),ResultadoPaginadoCentroDeCustoResponse)
        End Function
        
        Public Overloads Sub BuscarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCentro As BuscaCentroDeCustoRequest)
            Me.BuscarCentroDeCustoAsync(auth, buscaCentro, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same asynchronous pattern as the other operations, with buscaCentro as the second
        ''' array element.
        ''' </summary>
        Public Overloads Sub BuscarCentroDeCustoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCentro As BuscaCentroDeCustoRequest, ByVal userState As Object)
            If (Me.BuscarCentroDeCustoOperationCompleted Is Nothing) Then
                Me.BuscarCentroDeCustoOperationCompleted = AddressOf Me.OnBuscarCentroDeCustoOperationCompleted
            End If
            Me.InvokeAsync("BuscarCentroDeCusto", New Object() {auth, buscaCentro}, Me.BuscarCentroDeCustoOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarCentroDeCustoOperationCompleted(ByVal arg As Object)
            ' Skipping the raise when nothing is subscribed also avoids allocating
            ' BuscarCentroDeCustoCompletedEventArgs for no reader.
            If (Not (Me.BuscarCentroDeCustoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarCentroDeCustoCompleted(Me, New BuscarCentroDeCustoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding; motorista is sent as the second child of the wrapper element after auth.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarMotorista", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarMotorista(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal motorista As MotoristaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> MotoristaResponse
            ' Exceptions from the service or the network propagate straight out of this call, with
            ' nothing retried or wrapped.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarMotorista", New Object() {auth, motorista})
            Return CType(results(0),MotoristaResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal motorista As MotoristaRequest)
            Me.CadastrarAtualizarMotoristaAsync(auth, motorista, Nothing)
        End Sub
        
        ''' <summary>
        ''' Supplying a distinct userState per call lets several CadastrarAtualizarMotorista
        ''' requests be in flight and later matched to their completions.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal motorista As MotoristaRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarMotoristaOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarMotoristaOperationCompleted = AddressOf Me.OnCadastrarAtualizarMotoristaOperationCompleted
            End If
            Me.InvokeAsync("CadastrarAtualizarMotorista", New Object() {auth, motorista}, Me.CadastrarAtualizarMotoristaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarMotoristaOperationCompleted(ByVal arg As Object)
            ' As with the other handlers, an unobserved failure is lost, so subscribe before
            ' starting the call.
            If (Not (Me.CadastrarAtualizarMotoristaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CadastrarAtualizarMotoristaCompleted(Me, New CadastrarAtualizarMotoristaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A paginated search for the records described by buscaMotorista. The reply may be Nothing
        ''' if the service returns nil.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarMotorista", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarMotorista(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaMotorista As BuscaMotoristaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoMotoristaResponse
            ' The operation string must match this method's name for Invoke to locate its
            ' serialization metadata.
            Dim results() As Object = Me.Invoke("BuscarMotorista", New Object() {auth, buscaMotorista})
            Return CType(results(0),ResultadoPaginadoMotoristaResponse)
        End Function
        
        Public Overloads Sub BuscarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal buscaMotorista As BuscaMotoristaRequest)
            Me.BuscarMotoristaAsync(auth, buscaMotorista, Nothing)
        End Sub
        
        ''' <summary>
        ''' The asynchronous form of BuscarMotorista; the callback is cached on first use.
        ''' </summary>
        Public Overloads Sub BuscarMotoristaAsync(ByVal auth As AutenticacaoRequest, ByVal buscaMotorista As BuscaMotoristaRequest, ByVal userState As Object)
            If (Me.BuscarMotoristaOperationCompleted Is Nothing) Then
                Me.BuscarMotoristaOperationCompleted = AddressOf Me.OnBuscarMotoristaOperationCompleted
            End If
            Me.InvokeAsync("BuscarMotorista", New Object() {auth, buscaMotorista}, Me.BuscarMotoristaOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarMotoristaOperationCompleted(ByVal arg As Object)
            ' The cast relies on the base class's completion data type; everything it carries is
            ' passed through unchanged.
            If (Not (Me.BuscarMotoristaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarMotoristaCompleted(Me, New BuscarMotoristaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding; the request element carries auth then transportador.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarTransportador", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarTransportador(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal transportador As TransportadorRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> TransportadorResponse
            ' Serializes {auth, transportador} and blocks until TransportadorResponse or an
            ' exception comes back.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarTransportador", New Object() {auth, transportador})
            Return CType(results(0),TransportadorResponse)
        End Function
        
        Public Overloads Sub CadastrarAtualizarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal transportador As TransportadorRequest)
            Me.CadastrarAtualizarTransportadorAsync(auth, transportador, Nothing)
        End Sub
        
        ''' <summary>
        ''' Only one delegate per operation is ever cached; each call's own data travels in the
        ''' argument array and userState.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal transportador As TransportadorRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarTransportadorOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarTransportadorOperationCompleted = AddressOf Me.OnCadastrarAtualizarTransportadorOperationCompleted
            End If
            ' The completion reaches OnCadastrarAtualizarTransportadorOperationCompleted through
            ' the cached delegate.
            Me.InvokeAsync("CadastrarAtualizarTransportador", New Object() {auth, transportador}, Me.CadastrarAtualizarTransportadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarAtualizarTransportadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.CadastrarAtualizarTransportadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CadastrarAtualizarTransportadorCompleted(Me, New CadastrarAtualizarTransportadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other Buscar calls here, this search returns a single TransportadorResponse,
        ''' the same type as the create-or-update call, not a paginated result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarTransportador", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarTransportador(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaTransportador As BuscaTransportadorRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> TransportadorResponse
            ' Because the reply is one TransportadorResponse, results(0) is cast to that type
            ' rather than to a paginated wrapper.
            Dim results() As Object = Me.Invoke("BuscarTransportador", New Object() {auth, buscaTransportador})
            Return CType(results(0),TransportadorResponse)
        End Function
        
        Public Overloads Sub BuscarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransportador As BuscaTransportadorRequest)
            Me.BuscarTransportadorAsync(auth, buscaTransportador, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-Nothing userState that is already in use by an outstanding call makes the base
        ''' class reject this call.
        ''' </summary>
        Public Overloads Sub BuscarTransportadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaTransportador As BuscaTransportadorRequest, ByVal userState As Object)
            If (Me.BuscarTransportadorOperationCompleted Is Nothing) Then
                Me.BuscarTransportadorOperationCompleted = AddressOf Me.OnBuscarTransportadorOperationCompleted
            End If
            Me.InvokeAsync("BuscarTransportador", New Object() {auth, buscaTransportador}, Me.BuscarTransportadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarTransportadorOperationCompleted(ByVal arg As Object)
            ' The handler runs once per finished call, whether it succeeded, failed or was
            ' cancelled; the flags in invokeArgs say which.
            If (Not (Me.BuscarTransportadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarTransportadorCompleted(Me, New BuscarTransportadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A timeout from Invoke does not tell whether the server already handled the request, so
        ''' retrying this call after a timeout may repeat its effect.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RealizarPagamentoAvulsoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RealizarPagamentoAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal pagamentoAvulso As PagamentoAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> PagamentoAvulsoCartaoResponse
            ' Serializes {auth, pagamentoAvulso} in declared order and blocks for the reply.
            Dim results() As Object = Me.Invoke("RealizarPagamentoAvulsoCartao", New Object() {auth, pagamentoAvulso})
            ' A nil response comes back as Nothing rather than as an exception.
            Return CType(results(0),PagamentoAvulsoCartaoResponse)
        End Function
        
        Public Overloads Sub RealizarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal pagamentoAvulso As PagamentoAvulsoCartaoRequest)
            Me.RealizarPagamentoAvulsoCartaoAsync(auth, pagamentoAvulso, Nothing)
        End Sub
        
        ''' <summary>
        ''' The asynchronous counterpart; the outcome is known only in the completion event, through
        ''' Error, Cancelled and the result.
        ''' </summary>
        Public Overloads Sub RealizarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal pagamentoAvulso As PagamentoAvulsoCartaoRequest, ByVal userState As Object)
            If (Me.RealizarPagamentoAvulsoCartaoOperationCompleted Is Nothing) Then
                Me.RealizarPagamentoAvulsoCartaoOperationCompleted = AddressOf Me.OnRealizarPagamentoAvulsoCartaoOperationCompleted
            End If
            Me.InvokeAsync("RealizarPagamentoAvulsoCartao", New Object() {auth, pagamentoAvulso}, Me.RealizarPagamentoAvulsoCartaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnRealizarPagamentoAvulsoCartaoOperationCompleted(ByVal arg As Object)
            ' A payment request whose failure lands in Error is silently dropped if no handler is
            ' attached when it completes.
            If (Not (Me.RealizarPagamentoAvulsoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RealizarPagamentoAvulsoCartaoCompleted(Me, New RealizarPagamentoAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A paginated search over the records selected by buscaPagamentoAvulso, with the same nil
        ''' handling as the other searches.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarPagamentoAvulsoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarPagamentoAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaPagamentoAvulso As BuscaPagamentoAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse
            ' Element 0 of the reply array is the paginated result object.
            Dim results() As Object = Me.Invoke("BuscarPagamentoAvulsoCartao", New Object() {auth, buscaPagamentoAvulso})
            Return CType(results(0),ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState, so the completion cannot be matched by UserState or
        ''' cancelled individually with CancelAsync.
        ''' </summary>
        Public Overloads Sub BuscarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaPagamentoAvulso As BuscaPagamentoAvulsoCartaoRequest)
            Me.BuscarPagamentoAvulsoCartaoAsync(auth, buscaPagamentoAvulso, Nothing)
        End Sub
        
    End Class
    
End Namespace
