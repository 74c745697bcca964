' Sends the operations of a remote SOAP service over HTTP, and each one takes an authentication
' object and one request object and returns one typed response. Each operation has a blocking
' form, which passes both objects to Invoke and casts the first returned value. Its event-based
' form starts with a two-argument overload that forwards to a three-argument one, and that one
' starts InvokeAsync. The three-argument overload stores a per-operation callback field on first
' use, and that callback turns the base class's completion data into an event of the matching
' name. A caller subscribes to that event before starting the call and then reads the response,
' fault or cancellation from the event arguments.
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
        
        '''<remarks/>
        Public Overloads Sub BuscarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaPagamentoAvulso As BuscaPagamentoAvulsoCartaoRequest, ByVal userState As Object)
            ' The callback delegate is created on the first asynchronous call and kept in the
            ' field, so later calls of this operation reuse it instead of allocating a new
            ' delegate. It must be in place before InvokeAsync, because the base class calls it
            ' when the reply, a fault or a cancellation arrives.
            If (Me.BuscarPagamentoAvulsoCartaoOperationCompleted Is Nothing) Then
                ' AddressOf binds the handler to this instance, so completions are reported
                ' through this proxy's own event and not through another proxy object of the same
                ' class.
                Me.BuscarPagamentoAvulsoCartaoOperationCompleted = AddressOf Me.OnBuscarPagamentoAvulsoCartaoOperationCompleted
            End If
            ' The operation name must match the name of a method of this class marked with
            ' SoapDocumentMethodAttribute, because the base class finds the SOAP action and the
            ' serialization layout by that name. The array must follow that method's parameter
            ' order. userState is passed unchanged to the completion event and is the key that
            ' CancelAsync uses to find this pending call.
            Me.InvokeAsync("BuscarPagamentoAvulsoCartao", New Object() {auth, buscaPagamentoAvulso}, Me.BuscarPagamentoAvulsoCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this on the synchronization context captured when InvokeAsync
        ''' started, for example the UI thread of a forms application. Handlers of the event can
        ''' therefore update such a UI without marshalling.
        ''' </summary>
        Private Sub OnBuscarPagamentoAvulsoCartaoOperationCompleted(ByVal arg As Object)
            ' In Visual Basic an event named X has a hidden backing field named XEvent, which is
            ' Nothing while no handler is attached. With no subscribers the outcome is dropped and
            ' no event args are built.
            If (Not (Me.BuscarPagamentoAvulsoCartaoCompletedEvent) Is Nothing) Then
                ' Results holds the deserialized reply values. Error carries the fault or
                ' transport failure that the blocking form would have thrown, and Cancelled
                ' reports a call stopped by CancelAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four parts are forwarded, so a handler can tell success, failure and
                ' cancellation apart and match the outcome to the userState it supplied. If
                ' several handlers are attached they run in subscription order, and an exception
                ' in one stops the rest.
                RaiseEvent BuscarPagamentoAvulsoCartaoCompleted(Me, New BuscarPagamentoAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RealizarPagamentoCombustivelAvu"& _ 
            "lsoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RealizarPagamentoCombustivelAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal combustivelAvulso As CombustivelAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CombustivelAvulsoCartaoResponse
            ' Invoke serializes both arguments into one wrapped literal SOAP body and posts it to
            ' this proxy's Url. It then blocks the calling thread until the reply arrives or the
            ' Timeout property (100 seconds by default) runs out. A SOAP fault surfaces as
            ' SoapException and a network failure as WebException, so no value is returned in
            ' those cases. Because of IsNullable, a Nothing argument is sent as an element marked
            ' xsi:nil instead of being omitted.
            Dim results() As Object = Me.Invoke("RealizarPagamentoCombustivelAvulsoCartao", New Object() {auth, combustivelAvulso})
            ' Index 0 of the wrapped reply is the return value; later indexes would hold out
            ' parameters, and this operation declares none. CType of Nothing yields Nothing, so a
            ' nil response element reaches the caller as Nothing. A value of any other type raises
            ' InvalidCastException.
            Return CType(results(0),CombustivelAvulsoCartaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RealizarPagamentoCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal combustivelAvulso As CombustivelAvulsoCartaoRequest)
            ' Passing Nothing as userState means CancelAsync cannot single out this call, and
            ' handlers see Nothing in UserState. Use the three-argument overload when several
            ' calls run at once and their outcomes must be told apart.
            Me.RealizarPagamentoCombustivelAvulsoCartaoAsync(auth, combustivelAvulso, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RealizarPagamentoCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal combustivelAvulso As CombustivelAvulsoCartaoRequest, ByVal userState As Object)
            ' This check runs on every call, so the handler is wired once per proxy. Without it,
            ' this operation's completion event would never fire, because only the handler below
            ' raises it.
            If (Me.RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted Is Nothing) Then
                ' The stored delegate is reused by every later call of this operation.
                Me.RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted = AddressOf Me.OnRealizarPagamentoCombustivelAvulsoCartaoOperationCompleted
            End If
            ' This returns at once while the request runs in the background. Failures of the
            ' remote call come back through the callback as Error, not as an exception thrown from
            ' this method.
            Me.InvokeAsync("RealizarPagamentoCombustivelAvulsoCartao", New Object() {auth, combustivelAvulso}, Me.RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Each operation has its own handler, so its event gets an event-args type of its own.
        ''' Sharing one handler across operations would lose that typing.
        ''' </summary>
        Private Sub OnRealizarPagamentoCombustivelAvulsoCartaoOperationCompleted(ByVal arg As Object)
            ' No event args are allocated when nobody is listening.
            If (Not (Me.RealizarPagamentoCombustivelAvulsoCartaoCompletedEvent) Is Nothing) Then
                ' The base class always hands an InvokeCompletedEventArgs to this callback, so the
                ' cast holds for calls started by the method above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' For a successful call, element 0 of Results is the response object that the
                ' blocking form would have returned.
                RaiseEvent RealizarPagamentoCombustivelAvulsoCartaoCompleted(Me, New RealizarPagamentoCombustivelAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCombustivelAvulsoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCombustivelAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaCombustivelAvulso As BuscaCombustivelAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse
            ' The response type is a paged wrapper. This method makes a single request and returns
            ' the one page the server sends. Any further page needs another call with a request
            ' object that asks for it.
            Dim results() As Object = Me.Invoke("BuscarCombustivelAvulsoCartao", New Object() {auth, buscaCombustivelAvulso})
            ' If the reply holds no element for the result, results(0) is Nothing and so is the
            ' returned value. Callers must check for Nothing before reading the page.
            Return CType(results(0),ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCombustivelAvulso As BuscaCombustivelAvulsoCartaoRequest)
            ' This forwards with Nothing as userState, so simultaneous calls made through this
            ' overload cannot be told apart in the completion handler.
            Me.BuscarCombustivelAvulsoCartaoAsync(auth, buscaCombustivelAvulso, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCombustivelAvulso As BuscaCombustivelAvulsoCartaoRequest, ByVal userState As Object)
            ' The field is filled on the first asynchronous call and then reused.
            If (Me.BuscarCombustivelAvulsoCartaoOperationCompleted Is Nothing) Then
                Me.BuscarCombustivelAvulsoCartaoOperationCompleted = AddressOf Me.OnBuscarCombustivelAvulsoCartaoOperationCompleted
            End If
            ' Paging parameters travel inside the request object, so each page of a paged search
            ' is a separate asynchronous call with its own completion event.
            Me.InvokeAsync("BuscarCombustivelAvulsoCartao", New Object() {auth, buscaCombustivelAvulso}, Me.BuscarCombustivelAvulsoCartaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This translates the base class's generic completion data into this operation's typed
        ''' event.
        ''' </summary>
        Private Sub OnBuscarCombustivelAvulsoCartaoOperationCompleted(ByVal arg As Object)
            ' This leaves the method when no handler is subscribed.
            If (Not (Me.BuscarCombustivelAvulsoCartaoCompletedEvent) Is Nothing) Then
                ' Error and Cancelled should be checked before Results is used, because a failed
                ' or cancelled call carries no usable response.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised on the context captured when the call was started, so a
                ' handler that starts the next page's request from here keeps the same threading.
                RaiseEvent BuscarCombustivelAvulsoCartaoCompleted(Me, New BuscarCombustivelAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCompraValePedagio", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCompraValePedagio(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaCompraValePedagio As BuscaCompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaCompraValePedagioResponse
            ' This has the same blocking flow as the other searches: the thread waits for the
            ' whole paged reply, and faults are thrown as SoapException.
            Dim results() As Object = Me.Invoke("BuscarCompraValePedagio", New Object() {auth, buscaCompraValePedagio})
            ' A paged wrapper of another type in the reply would fail here with
            ' InvalidCastException, not be converted.
            Return CType(results(0),ResultadoPaginadoBuscaCompraValePedagioResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCompraValePedagio As BuscaCompraValePedagioRequest)
            ' This forwards with a Nothing userState to the overload below.
            Me.BuscarCompraValePedagioAsync(auth, buscaCompraValePedagio, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCompraValePedagio As BuscaCompraValePedagioRequest, ByVal userState As Object)
            ' The lazy setup means the first call of this operation on a proxy pays for creating
            ' the delegate, and later calls do not.
            If (Me.BuscarCompraValePedagioOperationCompleted Is Nothing) Then
                Me.BuscarCompraValePedagioOperationCompleted = AddressOf Me.OnBuscarCompraValePedagioOperationCompleted
            End If
            ' The object array must keep the order auth then search request, matching the
            ' parameter order of the blocking method's signature.
            Me.InvokeAsync("BuscarCompraValePedagio", New Object() {auth, buscaCompraValePedagio}, Me.BuscarCompraValePedagioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This is called by the base class once per completed, failed or cancelled call.
        ''' </summary>
        Private Sub OnBuscarCompraValePedagioOperationCompleted(ByVal arg As Object)
            ' The shortcut avoids building event args when nothing will read them.
            If (Not (Me.BuscarCompraValePedagioCompletedEvent) Is Nothing) Then
                ' The cast follows the base class's contract for InvokeAsync callbacks.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' userState is passed back unchanged, which lets one handler serve several
                ' outstanding searches.
                RaiseEvent BuscarCompraValePedagioCompleted(Me, New BuscarCompraValePedagioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarOperacaoTran"& _ 
            "sporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal operacao As OperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> OperacaoTransporteResponse
            ' The call blocks until the server answers. A fault raised by the service for the
            ' given operation data is thrown as SoapException and not returned in the response
            ' object.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarOperacaoTransporte", New Object() {auth, operacao})
            ' Nothing is returned when the reply's result element is nil. Callers that read fields
            ' of the response must guard against that.
            Return CType(results(0),OperacaoTransporteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CadastrarAtualizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal operacao As OperacaoTransporteRequest)
            ' With a Nothing userState, CancelAsync cannot target this call on its own.
            Me.CadastrarAtualizarOperacaoTransporteAsync(auth, operacao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CadastrarAtualizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal operacao As OperacaoTransporteRequest, ByVal userState As Object)
            ' The field is set once per proxy, on first use.
            If (Me.CadastrarAtualizarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarOperacaoTransporteOperationCompleted = AddressOf Me.OnCadastrarAtualizarOperacaoTransporteOperationCompleted
            End If
            ' Both arguments are serialized when the background request runs. Changing the request
            ' object after this call but before completion is not guaranteed to affect or avoid
            ' the sent data.
            Me.InvokeAsync("CadastrarAtualizarOperacaoTransporte", New Object() {auth, operacao}, Me.CadastrarAtualizarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This receives completions for this operation only, because only this operation's field
        ''' points here.
        ''' </summary>
        Private Sub OnCadastrarAtualizarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' The hidden event field stays Nothing until a handler is attached with AddHandler or
            ' Handles.
            If (Not (Me.CadastrarAtualizarOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The base class's args expose Results, Error, Cancelled and UserState, and each
                ' is copied into the typed args below.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers see the same four values. A fault shows up in Error, where the blocking
                ' form would have thrown it.
                RaiseEvent CadastrarAtualizarOperacaoTransporteCompleted(Me, New CadastrarAtualizarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaOperacao As BuscaOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoOperacaoTransporteResponse
            ' This returns one page of a paged search; the page requested is determined by the
            ' request object.
            Dim results() As Object = Me.Invoke("BuscarOperacaoTransporte", New Object() {auth, buscaOperacao})
            ' The result is the paged wrapper itself; the items stay inside it.
            Return CType(results(0),ResultadoPaginadoOperacaoTransporteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaOperacao As BuscaOperacaoTransporteRequest)
            ' This forwards with Nothing for userState.
            Me.BuscarOperacaoTransporteAsync(auth, buscaOperacao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaOperacao As BuscaOperacaoTransporteRequest, ByVal userState As Object)
            ' The lazy creation keeps one delegate per operation and proxy instance.
            If (Me.BuscarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.BuscarOperacaoTransporteOperationCompleted = AddressOf Me.OnBuscarOperacaoTransporteOperationCompleted
            End If
            ' The operation name string must stay equal to the blocking method's name, or the base
            ' class cannot find the SOAP metadata for the call.
            Me.InvokeAsync("BuscarOperacaoTransporte", New Object() {auth, buscaOperacao}, Me.BuscarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs on the captured synchronization context, not necessarily on a thread-pool
        ''' thread.
        ''' </summary>
        Private Sub OnBuscarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.BuscarOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The cast is valid for every callback issued by InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args carry the paged result in Results when Error is Nothing and
                ' Cancelled is False.
                RaiseEvent BuscarOperacaoTransporteCompleted(Me, New BuscarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RetificarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetificarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal retificacao As RetificacaoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> RetificacaoOperacaoTransporteResponse
            ' This sends the request to the service and blocks until the reply or Timeout. A
            ' SoapException or WebException is thrown instead of a response on failure.
            Dim results() As Object = Me.Invoke("RetificarOperacaoTransporte", New Object() {auth, retificacao})
            ' The response object comes from index 0, and a nil element yields Nothing.
            Return CType(results(0),RetificacaoOperacaoTransporteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetificarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal retificacao As RetificacaoOperacaoTransporteRequest)
            ' Callers that need to tell concurrent requests apart should call the overload below
            ' with a distinct userState.
            Me.RetificarOperacaoTransporteAsync(auth, retificacao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetificarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal retificacao As RetificacaoOperacaoTransporteRequest, ByVal userState As Object)
            ' The field is filled on first use so that the handler is attached exactly once.
            If (Me.RetificarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.RetificarOperacaoTransporteOperationCompleted = AddressOf Me.OnRetificarOperacaoTransporteOperationCompleted
            End If
            ' This returns immediately. The outcome arrives later through the handler below.
            Me.InvokeAsync("RetificarOperacaoTransporte", New Object() {auth, retificacao}, Me.RetificarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler is reached only through the field set above.
        ''' </summary>
        Private Sub OnRetificarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' This checks for subscribers before doing any work.
            If (Not (Me.RetificarOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The base class guarantees this argument type for InvokeAsync callbacks.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries Error for a fault and Cancelled for CancelAsync, so handlers
                ' must check both before reading Results.
                RaiseEvent RetificarOperacaoTransporteCompleted(Me, New RetificarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/FinalizarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FinalizarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal finalizacaoOperacaoRequest As FinalizacaoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> FinalizacaoOperacaoTransporteResponse
            ' The response travels in a wrapped, literal SOAP body under the namespace given in
            ' the attribute. Changing that namespace would make the request and reply unreadable
            ' to either side.
            Dim results() As Object = Me.Invoke("FinalizarOperacaoTransporte", New Object() {auth, finalizacaoOperacaoRequest})
            ' A nil or absent result element gives Nothing, and a mismatched type raises
            ' InvalidCastException.
            Return CType(results(0),FinalizacaoOperacaoTransporteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FinalizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal finalizacaoOperacaoRequest As FinalizacaoOperacaoTransporteRequest)
            ' This is the short overload, with userState set to Nothing.
            Me.FinalizarOperacaoTransporteAsync(auth, finalizacaoOperacaoRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FinalizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal finalizacaoOperacaoRequest As FinalizacaoOperacaoTransporteRequest, ByVal userState As Object)
            ' The delegate is stored once and reused for later calls.
            If (Me.FinalizarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.FinalizarOperacaoTransporteOperationCompleted = AddressOf Me.OnFinalizarOperacaoTransporteOperationCompleted
            End If
            ' userState, if given, is handed back unchanged in the event and identifies the call
            ' for CancelAsync.
            Me.InvokeAsync("FinalizarOperacaoTransporte", New Object() {auth, finalizacaoOperacaoRequest}, Me.FinalizarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This turns the completion into this operation's typed event.
        ''' </summary>
        Private Sub OnFinalizarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' This shortcut applies when no handler is attached.
            If (Not (Me.FinalizarOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' This cast is needed because the callback signature takes Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Because handlers run in subscription order, an exception thrown by one prevents
                ' later handlers from seeing this result.
                RaiseEvent FinalizarOperacaoTransporteCompleted(Me, New FinalizarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarDadosQuitacao"& _ 
            "OperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarDadosQuitacaoOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dadosQuitacaoRequest As CadastroAtualizacaoDadosQuitacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CadastroAtualizacaoDadosQuitacaoResponse
            ' The wrapped request element holds auth and the request object as two child elements
            ' in parameter order. IsNullable lets either be sent as nil.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarDadosQuitacaoOperacaoTransporte", New Object() {auth, dadosQuitacaoRequest})
            ' The response is taken from the first wrapped value, and Nothing passes through
            ' unchanged.
            Return CType(results(0),CadastroAtualizacaoDadosQuitacaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CadastrarAtualizarDadosQuitacaoOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal dadosQuitacaoRequest As CadastroAtualizacaoDadosQuitacaoRequest)
            ' This delegates with a Nothing userState.
            Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteAsync(auth, dadosQuitacaoRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CadastrarAtualizarDadosQuitacaoOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal dadosQuitacaoRequest As CadastroAtualizacaoDadosQuitacaoRequest, ByVal userState As Object)
            ' The lazy setup is shared by every asynchronous call of this operation on this proxy.
            If (Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted = AddressOf Me.OnCadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted
            End If
            ' The background request uses the same SOAP action and serialization as the blocking
            ' method above.
            Me.InvokeAsync("CadastrarAtualizarDadosQuitacaoOperacaoTransporte", New Object() {auth, dadosQuitacaoRequest}, Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This is the completion callback for this operation alone.
        ''' </summary>
        Private Sub OnCadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' This returns without raising when there are no subscribers.
            If (Not (Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class's InvokeCompletedEventArgs contract.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded without inspection.
                ' Interpreting them is left to the handler.
                RaiseEvent CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompleted(Me, New CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterDetalhesQuitacao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterDetalhesQuitacao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal detalhesQuitacao As ObterDetalhesQuitacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> DetalhesQuitacaoResponse
            ' This is a blocking query that waits for the service's reply. On a UI thread it
            ' freezes the interface until the reply or Timeout.
            Dim results() As Object = Me.Invoke("ObterDetalhesQuitacao", New Object() {auth, detalhesQuitacao})
            ' Nothing is returned when the service sends a nil result.
            Return CType(results(0),DetalhesQuitacaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObterDetalhesQuitacaoAsync(ByVal auth As AutenticacaoRequest, ByVal detalhesQuitacao As ObterDetalhesQuitacaoRequest)
            ' This forwards to the three-argument overload with a Nothing userState.
            Me.ObterDetalhesQuitacaoAsync(auth, detalhesQuitacao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObterDetalhesQuitacaoAsync(ByVal auth As AutenticacaoRequest, ByVal detalhesQuitacao As ObterDetalhesQuitacaoRequest, ByVal userState As Object)
            ' The delegate is created only the first time this operation is called asynchronously.
            If (Me.ObterDetalhesQuitacaoOperationCompleted Is Nothing) Then
                Me.ObterDetalhesQuitacaoOperationCompleted = AddressOf Me.OnObterDetalhesQuitacaoOperationCompleted
            End If
            ' The outcome, whether response, fault or cancellation, is delivered through the
            ' stored callback.
            Me.InvokeAsync("ObterDetalhesQuitacao", New Object() {auth, detalhesQuitacao}, Me.ObterDetalhesQuitacaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs after the background request finishes.
        ''' </summary>
        Private Sub OnObterDetalhesQuitacaoOperationCompleted(ByVal arg As Object)
            ' The typed event is raised only when at least one handler is attached.
            If (Not (Me.ObterDetalhesQuitacaoCompletedEvent) Is Nothing) Then
                ' This converts the untyped callback argument to the base class's completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the response in Results on success and the fault in Error
                ' otherwise.
                RaiseEvent ObterDetalhesQuitacaoCompleted(Me, New ObterDetalhesQuitacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/DeclararOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeclararOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal declaracao As DeclaracaoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> DeclaracaoOperacaoTransporteResponse
            ' This blocks until the service replies and throws on a SOAP fault or network error,
            ' so the return value is only reached on success.
            Dim results() As Object = Me.Invoke("DeclararOperacaoTransporte", New Object() {auth, declaracao})
            ' Index 0 holds the response, and a nil element gives Nothing.
            Return CType(results(0),DeclaracaoOperacaoTransporteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeclararOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal declaracao As DeclaracaoOperacaoTransporteRequest)
            ' This forwards with userState Nothing.
            Me.DeclararOperacaoTransporteAsync(auth, declaracao, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeclararOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal declaracao As DeclaracaoOperacaoTransporteRequest, ByVal userState As Object)
            ' The callback is stored on first use and kept for the proxy's lifetime.
            If (Me.DeclararOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.DeclararOperacaoTransporteOperationCompleted = AddressOf Me.OnDeclararOperacaoTransporteOperationCompleted
            End If
            ' The call is queued and returns at once. Errors of the remote call are reported
            ' through the callback, not thrown here.
            Me.InvokeAsync("DeclararOperacaoTransporte", New Object() {auth, declaracao}, Me.DeclararOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This is the completion handler for this operation.
        ''' </summary>
        Private Sub OnDeclararOperacaoTransporteOperationCompleted(ByVal arg As Object)
            ' This skips the work when no handler is attached.
            If (Not (Me.DeclararOperacaoTransporteCompletedEvent) Is Nothing) Then
                ' The callback argument is always the base class's completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args let the handler read this operation's response, or the error or
                ' cancellation flag.
                RaiseEvent DeclararOperacaoTransporteCompleted(Me, New DeclararOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/PagarParcelaIndividual", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PagarParcelaIndividual(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal parcelaIndividual As PagamentoParcelaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> PagamentoParcelaIndividualResponse
            ' This blocks the caller for the whole round trip. A SoapException carries any fault
            ' the service returns, so a caught exception here means no response object was
            ' produced.
            Dim results() As Object = Me.Invoke("PagarParcelaIndividual", New Object() {auth, parcelaIndividual})
            ' The first returned value is cast to the response type. Nothing stays Nothing, and
            ' any other type raises InvalidCastException.
            Return CType(results(0),PagamentoParcelaIndividualResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PagarParcelaIndividualAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaIndividual As PagamentoParcelaRequest)
            ' With a Nothing userState, several outstanding calls of this kind cannot be told
            ' apart in the handler.
            Me.PagarParcelaIndividualAsync(auth, parcelaIndividual, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PagarParcelaIndividualAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaIndividual As PagamentoParcelaRequest, ByVal userState As Object)
            ' The handler is wired on the first asynchronous call and reused afterward.
            If (Me.PagarParcelaIndividualOperationCompleted Is Nothing) Then
                Me.PagarParcelaIndividualOperationCompleted = AddressOf Me.OnPagarParcelaIndividualOperationCompleted
            End If
            ' The arguments are sent in the order auth, request object, matching the blocking
            ' method's parameters.
            Me.InvokeAsync("PagarParcelaIndividual", New Object() {auth, parcelaIndividual}, Me.PagarParcelaIndividualOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This runs on the context captured at the start of the call.
        ''' </summary>
        Private Sub OnPagarParcelaIndividualOperationCompleted(ByVal arg As Object)
            ' No event args are built when the event has no subscribers.
            If (Not (Me.PagarParcelaIndividualCompletedEvent) Is Nothing) Then
                ' This cast is required because the callback receives Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four completion values are forwarded as they are. A handler must check Error
                ' and Cancelled before using the response held in Results.
                RaiseEvent PagarParcelaIndividualCompleted(Me, New PagarParcelaIndividualCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
