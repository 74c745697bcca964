' Calls a remote SOAP freight service over HTTP, one pair of entry points per operation, with the
' transport handled by the base protocol class. Each operation has a blocking function that calls
' Invoke and casts the first result, and async overloads that call InvokeAsync with a cached
' completion delegate. That delegate runs a private handler, which wraps the
' InvokeCompletedEventArgs in an operation-specific args object and raises the matching Completed
' event. The class is partial, so the delegate fields, events and args types used here are shared
' with the rest of it.
Option Strict Off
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
        ''' Completion handler passed to InvokeAsync for the BuscarTransportador operation; it runs
        ''' once per finished call, whether the call succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnBuscarTransportadorOperationCompleted(ByVal arg As Object)
            ' BuscarTransportadorCompletedEvent is the backing delegate VB creates for the
            ' BuscarTransportadorCompleted event. Testing it first means no args object is built
            ' when nobody has subscribed.
            If (Not (Me.BuscarTransportadorCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands its callback an InvokeCompletedEventArgs boxed as
                ' Object, so this cast recovers the results array, the error, the cancel flag and
                ' the caller's state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged.
                ' Subscribers should check Error and Cancelled before reading the typed result.
                RaiseEvent BuscarTransportadorCompleted(Me, New BuscarTransportadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The first argument is the SOAPAction header value; the &amp; _ pieces join into one
        ''' action string. Wrapped style puts both parameters inside a request element named after
        ''' the method, in the given namespace, and Literal means plain XML-schema serialization.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RealizarPagamentoAvulsoCa"& _ 
            "rtao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RealizarPagamentoAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal pagamentoAvulso As PagamentoAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> PagamentoAvulsoCartaoResponse
            ' Invoke finds the method metadata by this name string, so the string must stay equal
            ' to the method's own name. The array order must follow the parameter order, because
            ' the serializer maps values by position. Network errors and SOAP faults surface here
            ' as exceptions.
            Dim results() As Object = Me.Invoke("RealizarPagamentoAvulsoCartao", New Object() {auth, pagamentoAvulso})
            ' results(0) is the deserialized return element. Because the return is marked
            ' IsNullable, a nil response element comes back as Nothing, so callers must allow for
            ' a Nothing result.
            Return CType(results(0),PagamentoAvulsoCartaoResponse)
        End Function

        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state, so the completion event
        ''' cannot tell concurrent calls of this operation apart.
        ''' </summary>
        Public Overloads Sub RealizarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal pagamentoAvulso As PagamentoAvulsoCartaoRequest)
            Me.RealizarPagamentoAvulsoCartaoAsync(auth, pagamentoAvulso, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the call without blocking and returns at once. The outcome arrives later through
        ''' RealizarPagamentoAvulsoCartaoCompleted, which carries userState so a caller can match
        ''' each response to its request.
        ''' </summary>
        Public Overloads Sub RealizarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal pagamentoAvulso As PagamentoAvulsoCartaoRequest, ByVal userState As Object)
            ' The delegate is created on first use and kept in the field, so later async calls
            ' reuse the same instance instead of allocating a new one each time.
            If (Me.RealizarPagamentoAvulsoCartaoOperationCompleted Is Nothing) Then
                Me.RealizarPagamentoAvulsoCartaoOperationCompleted = AddressOf Me.OnRealizarPagamentoAvulsoCartaoOperationCompleted
            End If
            ' Same method name and argument order as the blocking call. userState is also the key
            ' that can be passed to CancelAsync to cancel this particular request.
            Me.InvokeAsync("RealizarPagamentoAvulsoCartao", New Object() {auth, pagamentoAvulso}, Me.RealizarPagamentoAvulsoCartaoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when an asynchronous card payment call finishes. It turns the generic completion
        ''' data into RealizarPagamentoAvulsoCartaoCompletedEventArgs for subscribers.
        ''' </summary>
        Private Sub OnRealizarPagamentoAvulsoCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RealizarPagamentoAvulsoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RealizarPagamentoAvulsoCartaoCompleted(Me, New RealizarPagamentoAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The trailing &amp; "" adds nothing, so the SOAPAction ends exactly at
        ''' BuscarPagamentoAvulsoCartao. Request and response namespaces match those of every other
        ''' operation here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarPagamentoAvulsoCartao"& _ 
            "", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarPagamentoAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaPagamentoAvulso As BuscaPagamentoAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse
            ' The search request is serialized after auth. Because both are marked IsNullable, a
            ' Nothing argument is sent as an element flagged nil rather than being left out.
            Dim results() As Object = Me.Invoke("BuscarPagamentoAvulsoCartao", New Object() {auth, buscaPagamentoAvulso})
            ' The reply is a paginated result type, cast from Object. If the service returns a
            ' different element type, the cast fails at run time.
            Return CType(results(0),ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse)
        End Function

        ''' <summary>
        ''' Delegates to the three-argument overload with a Nothing state.
        ''' </summary>
        Public Overloads Sub BuscarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaPagamentoAvulso As BuscaPagamentoAvulsoCartaoRequest)
            Me.BuscarPagamentoAvulsoCartaoAsync(auth, buscaPagamentoAvulso, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous search; the response is delivered through
        ''' BuscarPagamentoAvulsoCartaoCompleted.
        ''' </summary>
        Public Overloads Sub BuscarPagamentoAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaPagamentoAvulso As BuscaPagamentoAvulsoCartaoRequest, ByVal userState As Object)
            If (Me.BuscarPagamentoAvulsoCartaoOperationCompleted Is Nothing) Then
                Me.BuscarPagamentoAvulsoCartaoOperationCompleted = AddressOf Me.OnBuscarPagamentoAvulsoCartaoOperationCompleted
            End If
            ' Uses the cached completion delegate, which the line above guarantees is set before
            ' InvokeAsync needs it.
            Me.InvokeAsync("BuscarPagamentoAvulsoCartao", New Object() {auth, buscaPagamentoAvulso}, Me.BuscarPagamentoAvulsoCartaoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Wraps the finished search call for subscribers of BuscarPagamentoAvulsoCartaoCompleted,
        ''' and skips all work when there are none.
        ''' </summary>
        Private Sub OnBuscarPagamentoAvulsoCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarPagamentoAvulsoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarPagamentoAvulsoCartaoCompleted(Me, New BuscarPagamentoAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for the fuel payment operation, split over two string pieces that join into
        ''' one action name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RealizarPagamentoCombustiv"& _ 
            "elAvulsoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RealizarPagamentoCombustivelAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal combustivelAvulso As CombustivelAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CombustivelAvulsoCartaoResponse
            ' Sends auth and combustivelAvulso in that order as the wrapped request body. The
            ' method name string is the lookup key for this method's SOAP metadata.
            Dim results() As Object = Me.Invoke("RealizarPagamentoCombustivelAvulsoCartao", New Object() {auth, combustivelAvulso})
            ' Casts the single return value. With Option Strict Off, a Nothing result passes
            ' through the cast as Nothing.
            Return CType(results(0),CombustivelAvulsoCartaoResponse)
        End Function

        ''' <summary>
        ''' Overload without caller state; it forwards Nothing as userState.
        ''' </summary>
        Public Overloads Sub RealizarPagamentoCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal combustivelAvulso As CombustivelAvulsoCartaoRequest)
            Me.RealizarPagamentoCombustivelAvulsoCartaoAsync(auth, combustivelAvulso, Nothing)
        End Sub

        ''' <summary>
        ''' Non-blocking form of the fuel payment; its completion is reported through
        ''' RealizarPagamentoCombustivelAvulsoCartaoCompleted.
        ''' </summary>
        Public Overloads Sub RealizarPagamentoCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal combustivelAvulso As CombustivelAvulsoCartaoRequest, ByVal userState As Object)
            If (Me.RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted Is Nothing) Then
                Me.RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted = AddressOf Me.OnRealizarPagamentoCombustivelAvulsoCartaoOperationCompleted
            End If
            ' InvokeAsync queues the request and later calls the cached delegate with the outcome.
            Me.InvokeAsync("RealizarPagamentoCombustivelAvulsoCartao", New Object() {auth, combustivelAvulso}, Me.RealizarPagamentoCombustivelAvulsoCartaoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion handler for the fuel payment call. It raises the event only when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnRealizarPagamentoCombustivelAvulsoCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.RealizarPagamentoCombustivelAvulsoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RealizarPagamentoCombustivelAvulsoCartaoCompleted(Me, New RealizarPagamentoCombustivelAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for the fuel payment search, joined from two string pieces.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCombustivelAvulsoCart"& _ 
            "ao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCombustivelAvulsoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaCombustivelAvulso As BuscaCombustivelAvulsoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse
            ' Same Invoke pattern: the name string and the argument order must match this method's
            ' signature.
            Dim results() As Object = Me.Invoke("BuscarCombustivelAvulsoCartao", New Object() {auth, buscaCombustivelAvulso})
            ' Returns the paginated fuel search result taken from the first slot of the results
            ' array.
            Return CType(results(0),ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse)
        End Function

        ''' <summary>
        ''' Forwards to the state-taking overload with Nothing.
        ''' </summary>
        Public Overloads Sub BuscarCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCombustivelAvulso As BuscaCombustivelAvulsoCartaoRequest)
            Me.BuscarCombustivelAvulsoCartaoAsync(auth, buscaCombustivelAvulso, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous fuel search; subscribers of BuscarCombustivelAvulsoCartaoCompleted receive
        ''' the outcome.
        ''' </summary>
        Public Overloads Sub BuscarCombustivelAvulsoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCombustivelAvulso As BuscaCombustivelAvulsoCartaoRequest, ByVal userState As Object)
            If (Me.BuscarCombustivelAvulsoCartaoOperationCompleted Is Nothing) Then
                Me.BuscarCombustivelAvulsoCartaoOperationCompleted = AddressOf Me.OnBuscarCombustivelAvulsoCartaoOperationCompleted
            End If
            ' Passes the lazily created delegate and the caller's state on to InvokeAsync.
            Me.InvokeAsync("BuscarCombustivelAvulsoCartao", New Object() {auth, buscaCombustivelAvulso}, Me.BuscarCombustivelAvulsoCartaoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Converts the generic completion arguments into
        ''' BuscarCombustivelAvulsoCartaoCompletedEventArgs and raises the event.
        ''' </summary>
        Private Sub OnBuscarCombustivelAvulsoCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarCombustivelAvulsoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarCombustivelAvulsoCartaoCompleted(Me, New BuscarCombustivelAvulsoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This action string fits on one line, so no concatenation is needed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCompraValePedagio", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCompraValePedagio(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaCompraValePedagio As BuscaCompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaCompraValePedagioResponse
            ' Calls the toll voucher purchase search, with auth first and the search request
            ' second.
            Dim results() As Object = Me.Invoke("BuscarCompraValePedagio", New Object() {auth, buscaCompraValePedagio})
            ' The result is the paginated toll purchase response, or Nothing if the service
            ' returned a nil element.
            Return CType(results(0),ResultadoPaginadoBuscaCompraValePedagioResponse)
        End Function

        ''' <summary>
        ''' No-state overload that forwards Nothing as userState.
        ''' </summary>
        Public Overloads Sub BuscarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCompraValePedagio As BuscaCompraValePedagioRequest)
            Me.BuscarCompraValePedagioAsync(auth, buscaCompraValePedagio, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous toll purchase search, reported through BuscarCompraValePedagioCompleted.
        ''' </summary>
        Public Overloads Sub BuscarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal buscaCompraValePedagio As BuscaCompraValePedagioRequest, ByVal userState As Object)
            If (Me.BuscarCompraValePedagioOperationCompleted Is Nothing) Then
                Me.BuscarCompraValePedagioOperationCompleted = AddressOf Me.OnBuscarCompraValePedagioOperationCompleted
            End If
            ' The delegate field was filled on first use above; this line reuses it.
            Me.InvokeAsync("BuscarCompraValePedagio", New Object() {auth, buscaCompraValePedagio}, Me.BuscarCompraValePedagioOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion handler for the toll search call; it does nothing when no one listens.
        ''' </summary>
        Private Sub OnBuscarCompraValePedagioOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarCompraValePedagioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarCompraValePedagioCompleted(Me, New BuscarCompraValePedagioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for the create-or-update transport operation, split over two string pieces.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarOperacaoT"& _ 
            "ransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal operacao As OperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> OperacaoTransporteResponse
            ' A single call both creates and updates, depending on what the service decides from
            ' the request contents. Exceptions from the transport or from a SOAP fault propagate
            ' to the caller.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarOperacaoTransporte", New Object() {auth, operacao})
            ' Casts the reply to OperacaoTransporteResponse.
            Return CType(results(0),OperacaoTransporteResponse)
        End Function

        ''' <summary>
        ''' Forwards to the state-taking overload with a Nothing state.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal operacao As OperacaoTransporteRequest)
            Me.CadastrarAtualizarOperacaoTransporteAsync(auth, operacao, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous create or update. Caller code sees the outcome only through
        ''' CadastrarAtualizarOperacaoTransporteCompleted, never as a return value.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal operacao As OperacaoTransporteRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarOperacaoTransporteOperationCompleted = AddressOf Me.OnCadastrarAtualizarOperacaoTransporteOperationCompleted
            End If
            ' Same method name and argument order as the blocking form.
            Me.InvokeAsync("CadastrarAtualizarOperacaoTransporte", New Object() {auth, operacao}, Me.CadastrarAtualizarOperacaoTransporteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises CadastrarAtualizarOperacaoTransporteCompleted with the results, error, cancel
        ''' flag and state from the finished call.
        ''' </summary>
        Private Sub OnCadastrarAtualizarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CadastrarAtualizarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CadastrarAtualizarOperacaoTransporteCompleted(Me, New CadastrarAtualizarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for the transport operation search, on a single line.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaOperacao As BuscaOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoOperacaoTransporteResponse
            ' Sends the search request after auth in the wrapped body.
            Dim results() As Object = Me.Invoke("BuscarOperacaoTransporte", New Object() {auth, buscaOperacao})
            ' Returns the paginated transport operation result taken from results(0).
            Return CType(results(0),ResultadoPaginadoOperacaoTransporteResponse)
        End Function

        ''' <summary>
        ''' Convenience overload with no caller state.
        ''' </summary>
        Public Overloads Sub BuscarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaOperacao As BuscaOperacaoTransporteRequest)
            Me.BuscarOperacaoTransporteAsync(auth, buscaOperacao, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous search, completed through BuscarOperacaoTransporteCompleted.
        ''' </summary>
        Public Overloads Sub BuscarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal buscaOperacao As BuscaOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.BuscarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.BuscarOperacaoTransporteOperationCompleted = AddressOf Me.OnBuscarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("BuscarOperacaoTransporte", New Object() {auth, buscaOperacao}, Me.BuscarOperacaoTransporteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Wraps the search completion into BuscarOperacaoTransporteCompletedEventArgs for
        ''' subscribers.
        ''' </summary>
        Private Sub OnBuscarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarOperacaoTransporteCompleted(Me, New BuscarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The action ends with &amp; "", which leaves the string unchanged, so the action is
        ''' exactly RetificarOperacaoTransporte.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RetificarOperacaoTransporte"& _ 
            "", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetificarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal retificacao As RetificacaoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> RetificacaoOperacaoTransporteResponse
            ' Sends the retification request; the name string passed to Invoke must match this
            ' method's name.
            Dim results() As Object = Me.Invoke("RetificarOperacaoTransporte", New Object() {auth, retificacao})
            ' Casts the reply to RetificacaoOperacaoTransporteResponse.
            Return CType(results(0),RetificacaoOperacaoTransporteResponse)
        End Function

        ''' <summary>
        ''' Forwards Nothing as userState.
        ''' </summary>
        Public Overloads Sub RetificarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal retificacao As RetificacaoOperacaoTransporteRequest)
            Me.RetificarOperacaoTransporteAsync(auth, retificacao, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous retification; the result arrives through
        ''' RetificarOperacaoTransporteCompleted.
        ''' </summary>
        Public Overloads Sub RetificarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal retificacao As RetificacaoOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.RetificarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.RetificarOperacaoTransporteOperationCompleted = AddressOf Me.OnRetificarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("RetificarOperacaoTransporte", New Object() {auth, retificacao}, Me.RetificarOperacaoTransporteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises the retification completion event only when it has subscribers.
        ''' </summary>
        Private Sub OnRetificarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetificarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetificarOperacaoTransporteCompleted(Me, New RetificarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for closing a transport operation, joined from two string pieces.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/FinalizarOperacaoTransport"& _ 
            "e", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FinalizarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal finalizacaoOperacaoRequest As FinalizacaoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> FinalizacaoOperacaoTransporteResponse
            ' The second parameter is named finalizacaoOperacaoRequest. In wrapped literal style,
            ' parameter names become XML element names, so renaming it changes the request the
            ' service receives.
            Dim results() As Object = Me.Invoke("FinalizarOperacaoTransporte", New Object() {auth, finalizacaoOperacaoRequest})
            ' Returns the closing response, or Nothing for a nil reply.
            Return CType(results(0),FinalizacaoOperacaoTransporteResponse)
        End Function

        ''' <summary>
        ''' No-state overload for the closing call.
        ''' </summary>
        Public Overloads Sub FinalizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal finalizacaoOperacaoRequest As FinalizacaoOperacaoTransporteRequest)
            Me.FinalizarOperacaoTransporteAsync(auth, finalizacaoOperacaoRequest, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous close; completion is reported through FinalizarOperacaoTransporteCompleted.
        ''' </summary>
        Public Overloads Sub FinalizarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal finalizacaoOperacaoRequest As FinalizacaoOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.FinalizarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.FinalizarOperacaoTransporteOperationCompleted = AddressOf Me.OnFinalizarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("FinalizarOperacaoTransporte", New Object() {auth, finalizacaoOperacaoRequest}, Me.FinalizarOperacaoTransporteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion handler for the close call; it builds the typed args and raises the event.
        ''' </summary>
        Private Sub OnFinalizarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.FinalizarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FinalizarOperacaoTransporteCompleted(Me, New FinalizarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for recording payoff data of a transport operation, split over two string
        ''' pieces.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarDadosQuita"& _ 
            "caoOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarDadosQuitacaoOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal dadosQuitacaoRequest As CadastroAtualizacaoDadosQuitacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CadastroAtualizacaoDadosQuitacaoResponse
            ' Here the method name string is longer than the request type name. Only the string
            ' has to match the method, not the type.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarDadosQuitacaoOperacaoTransporte", New Object() {auth, dadosQuitacaoRequest})
            ' Casts the reply to CadastroAtualizacaoDadosQuitacaoResponse.
            Return CType(results(0),CadastroAtualizacaoDadosQuitacaoResponse)
        End Function

        ''' <summary>
        ''' Forwards Nothing as userState.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarDadosQuitacaoOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal dadosQuitacaoRequest As CadastroAtualizacaoDadosQuitacaoRequest)
            Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteAsync(auth, dadosQuitacaoRequest, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous form of the payoff data call, completed through
        ''' CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompleted.
        ''' </summary>
        Public Overloads Sub CadastrarAtualizarDadosQuitacaoOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal dadosQuitacaoRequest As CadastroAtualizacaoDadosQuitacaoRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted = AddressOf Me.OnCadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("CadastrarAtualizarDadosQuitacaoOperacaoTransporte", New Object() {auth, dadosQuitacaoRequest}, Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Builds the payoff completion args and raises the event when handlers exist.
        ''' </summary>
        Private Sub OnCadastrarAtualizarDadosQuitacaoOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompleted(Me, New CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SOAPAction for reading payoff details, on a single line.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterDetalhesQuitacao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterDetalhesQuitacao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal detalhesQuitacao As ObterDetalhesQuitacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> DetalhesQuitacaoResponse
            ' Sends auth and the details request in that order.
            Dim results() As Object = Me.Invoke("ObterDetalhesQuitacao", New Object() {auth, detalhesQuitacao})
            Return CType(results(0),DetalhesQuitacaoResponse)
        End Function

        ''' <summary>
        ''' Convenience overload with no caller state.
        ''' </summary>
        Public Overloads Sub ObterDetalhesQuitacaoAsync(ByVal auth As AutenticacaoRequest, ByVal detalhesQuitacao As ObterDetalhesQuitacaoRequest)
            Me.ObterDetalhesQuitacaoAsync(auth, detalhesQuitacao, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous payoff detail lookup; the response arrives through
        ''' ObterDetalhesQuitacaoCompleted.
        ''' </summary>
        Public Overloads Sub ObterDetalhesQuitacaoAsync(ByVal auth As AutenticacaoRequest, ByVal detalhesQuitacao As ObterDetalhesQuitacaoRequest, ByVal userState As Object)
            If (Me.ObterDetalhesQuitacaoOperationCompleted Is Nothing) Then
                Me.ObterDetalhesQuitacaoOperationCompleted = AddressOf Me.OnObterDetalhesQuitacaoOperationCompleted
            End If
            Me.InvokeAsync("ObterDetalhesQuitacao", New Object() {auth, detalhesQuitacao}, Me.ObterDetalhesQuitacaoOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Last completion handler of this part; it follows the same null check, cast and raise
        ''' pattern as the others.
        ''' </summary>
        Private Sub OnObterDetalhesQuitacaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterDetalhesQuitacaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterDetalhesQuitacaoCompleted(Me, New ObterDetalhesQuitacaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

    End Class

End Namespace
