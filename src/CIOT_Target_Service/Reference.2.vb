' Defines a SOAP client, built on SoapHttpClientProtocol, together with the XML-serializable data
' classes it sends and receives. A blocking call puts its arguments into an object array in
' parameter order, passes that array and the operation name to Invoke, and casts the first
' returned element to the response type. An asynchronous call works differently. It caches a
' SendOrPostCallback in a per-operation field the first time it runs, then hands that callback to
' InvokeAsync. When the base class reports completion, the matching On...Completed handler wraps
' the InvokeCompletedEventArgs in a typed args object and raises the public ...Completed event,
' but only if a handler is attached. Callers should therefore subscribe before starting an async
' call, and can pass a userState to tell concurrent calls apart or to cancel one. In the data
' classes, value-type members are paired with ...Specified flags, which tell XmlSerializer whether
' to write or expect each element.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSServiceExtended
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for CalcularValorTabelaFrete async calls. It stays Nothing until the
        ''' first async call sets it, and every later call on this proxy reuses the same delegate
        ''' instead of allocating a new one.
        ''' </summary>
        Private CalcularValorTabelaFreteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Cached callback for CadastrarAtualizarItemReguaImposto async calls, set lazily on first
        ''' use in the same way as the field above.
        ''' </summary>
        Private CadastrarAtualizarItemReguaImpostoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalcularImpostosFreteOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarItemReguaImpostoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CalcularValoresPisCofinsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BuscarTerminaisCarregamentoAutorizadosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CadastrarRoteiroDetalhadoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ComprarPedagioPorPracasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This is the last of nine cached callbacks. Each one is read and written only by its own
        ''' three-argument ...Async overload, so the fields share no state with one another.
        ''' </summary>
        Private ObterCustoRotaPorPracasOperationCompleted As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Overloads Sub CalcularValorTabelaFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calculoValorTabelaFreteRequest As CalculoValorTabelaFreteRequest, ByVal userState As Object)
            ' The delegate points at an instance method of this proxy, so building it once per
            ' instance is enough for every later call.
            If (Me.CalcularValorTabelaFreteOperationCompleted Is Nothing) Then
                Me.CalcularValorTabelaFreteOperationCompleted = AddressOf Me.OnCalcularValorTabelaFreteOperationCompleted
            End If
            ' InvokeAsync returns immediately. The base class looks up the SOAP message layout by
            ' this operation name, so the string must match a method of this class that carries
            ' the SOAP method attribute. The userState is passed unchanged to the completion
            ' event, and reusing a non-Nothing userState while an earlier call with it is still
            ' pending makes the base class throw.
            Me.InvokeAsync("CalcularValorTabelaFrete", New Object() {auth, calculoValorTabelaFreteRequest}, Me.CalcularValorTabelaFreteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class posts this callback through the SynchronizationContext captured when the
        ''' call started, so in a UI application it runs on the thread that started the call.
        ''' </summary>
        Private Sub OnCalcularValorTabelaFreteOperationCompleted(ByVal arg As Object)
            ' CalcularValorTabelaFreteCompletedEvent is the hidden delegate field that Visual
            ' Basic creates behind the event. It is Nothing when no handler is attached, and in
            ' that case the result, including any error, is dropped without notice.
            If (Not (Me.CalcularValorTabelaFreteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the deserialized return values, with the response object first.
                ' Error carries a SOAP or transport failure instead of throwing it. Cancelled
                ' reports whether the call was cancelled through CancelAsync.
                RaiseEvent CalcularValorTabelaFreteCompleted(Me, New CalcularValorTabelaFreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarAtualizarItemReguaImp"& _ 
            "osto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarAtualizarItemReguaImposto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal itemRegua As CadastroAtualizacaoDadosItemReguaImpostoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CadastroAtualizacaoDadosItemReguaImpostoResponse
            ' Invoke blocks until the response arrives. It serializes auth and itemRegua as child
            ' elements of a wrapper element named after the operation. A SOAP fault is thrown to
            ' the caller as a SoapException, and a transport failure as a WebException.
            Dim results() As Object = Me.Invoke("CadastrarAtualizarItemReguaImposto", New Object() {auth, itemRegua})
            ' results(0) is the return value. Because the return element is nullable, a nil
            ' response element comes back as Nothing, so callers need to check for it before use.
            Return CType(results(0),CadastroAtualizacaoDadosItemReguaImpostoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CadastrarAtualizarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal itemRegua As CadastroAtualizacaoDadosItemReguaImpostoRequest)
            ' With Nothing as userState, the completion event cannot tell this call apart from
            ' other calls started the same way.
            Me.CadastrarAtualizarItemReguaImpostoAsync(auth, itemRegua, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CadastrarAtualizarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal itemRegua As CadastroAtualizacaoDadosItemReguaImpostoRequest, ByVal userState As Object)
            If (Me.CadastrarAtualizarItemReguaImpostoOperationCompleted Is Nothing) Then
                Me.CadastrarAtualizarItemReguaImpostoOperationCompleted = AddressOf Me.OnCadastrarAtualizarItemReguaImpostoOperationCompleted
            End If
            ' Arguments must appear in the same order as the parameters of the blocking method of
            ' the same name, because the base class maps them by position.
            Me.InvokeAsync("CadastrarAtualizarItemReguaImposto", New Object() {auth, itemRegua}, Me.CadastrarAtualizarItemReguaImpostoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Bridges the untyped base-class callback to the typed
        ''' CadastrarAtualizarItemReguaImpostoCompleted event.
        ''' </summary>
        Private Sub OnCadastrarAtualizarItemReguaImpostoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CadastrarAtualizarItemReguaImpostoCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class passing an InvokeCompletedEventArgs to
                ' callbacks that were registered through InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CadastrarAtualizarItemReguaImpostoCompleted(Me, New CadastrarAtualizarItemReguaImpostoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CalcularImpostosFrete", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcularImpostosFrete(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal calcularImpostosFreteRequest As CalculoImpostosFreteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CalculoImpostosFreteResponse
            ' Each argument is marked nullable, so a Nothing argument is sent as an element
            ' flagged xsi:nil rather than being left out of the message.
            Dim results() As Object = Me.Invoke("CalcularImpostosFrete", New Object() {auth, calcularImpostosFreteRequest})
            Return CType(results(0),CalculoImpostosFreteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalcularImpostosFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calcularImpostosFreteRequest As CalculoImpostosFreteRequest)
            ' Convenience overload that forwards with no userState.
            Me.CalcularImpostosFreteAsync(auth, calcularImpostosFreteRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalcularImpostosFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calcularImpostosFreteRequest As CalculoImpostosFreteRequest, ByVal userState As Object)
            If (Me.CalcularImpostosFreteOperationCompleted Is Nothing) Then
                Me.CalcularImpostosFreteOperationCompleted = AddressOf Me.OnCalcularImpostosFreteOperationCompleted
            End If
            ' The async path reads the SOAPAction header and both namespaces from the attribute on
            ' the blocking CalcularImpostosFrete method, so changing that attribute affects both
            ' paths.
            Me.InvokeAsync("CalcularImpostosFrete", New Object() {auth, calcularImpostosFreteRequest}, Me.CalcularImpostosFreteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcularImpostosFreteOperationCompleted(ByVal arg As Object)
            ' A handler attached after the response has arrived never sees that result, which is
            ' why handlers should be attached before calling CalcularImpostosFreteAsync.
            If (Not (Me.CalcularImpostosFreteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalcularImpostosFreteCompleted(Me, New CalcularImpostosFreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarItemReguaImposto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarItemReguaImposto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaItemReguaImposto As BuscaItemReguaImpostoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaItemReguaImpostoResponse
            ' Blocks the calling thread for the full round trip, limited by the Timeout property
            ' inherited from the base class.
            Dim results() As Object = Me.Invoke("BuscarItemReguaImposto", New Object() {auth, buscaItemReguaImposto})
            Return CType(results(0),ResultadoPaginadoBuscaItemReguaImpostoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaItemReguaImposto As BuscaItemReguaImpostoRequest)
            ' Forwards with no userState. Overlapping calls made through this overload are
            ' therefore indistinguishable in the completion event.
            Me.BuscarItemReguaImpostoAsync(auth, buscaItemReguaImposto, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaItemReguaImposto As BuscaItemReguaImpostoRequest, ByVal userState As Object)
            If (Me.BuscarItemReguaImpostoOperationCompleted Is Nothing) Then
                Me.BuscarItemReguaImpostoOperationCompleted = AddressOf Me.OnBuscarItemReguaImpostoOperationCompleted
            End If
            ' Each operation raises its own event, so a handler on BuscarItemReguaImpostoCompleted
            ' fires only for calls started here. The userState check, however, spans every pending
            ' call on this proxy.
            Me.InvokeAsync("BuscarItemReguaImposto", New Object() {auth, buscaItemReguaImposto}, Me.BuscarItemReguaImpostoOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarItemReguaImpostoOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarItemReguaImpostoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args class lets handlers read the response with its proper type
                ' instead of casting Results themselves.
                RaiseEvent BuscarItemReguaImpostoCompleted(Me, New BuscarItemReguaImpostoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CalcularValoresPisCofins", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcularValoresPisCofins(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal calcularValoresPisCofinsRequest As CalculoValoresPisCofinsRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CalculoValoresPisCofinsResponse
            ' The response is deserialized into CalculoValoresPisCofinsResponse according to the
            ' response namespace declared in the attribute. A body that does not match that
            ' namespace is rejected during deserialization.
            Dim results() As Object = Me.Invoke("CalcularValoresPisCofins", New Object() {auth, calcularValoresPisCofinsRequest})
            Return CType(results(0),CalculoValoresPisCofinsResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalcularValoresPisCofinsAsync(ByVal auth As AutenticacaoRequest, ByVal calcularValoresPisCofinsRequest As CalculoValoresPisCofinsRequest)
            ' Forwards with Nothing as userState.
            Me.CalcularValoresPisCofinsAsync(auth, calcularValoresPisCofinsRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalcularValoresPisCofinsAsync(ByVal auth As AutenticacaoRequest, ByVal calcularValoresPisCofinsRequest As CalculoValoresPisCofinsRequest, ByVal userState As Object)
            If (Me.CalcularValoresPisCofinsOperationCompleted Is Nothing) Then
                Me.CalcularValoresPisCofinsOperationCompleted = AddressOf Me.OnCalcularValoresPisCofinsOperationCompleted
            End If
            ' Same pattern as the other async calls: the cached callback is passed in so that
            ' completion is routed to OnCalcularValoresPisCofinsOperationCompleted.
            Me.InvokeAsync("CalcularValoresPisCofins", New Object() {auth, calcularValoresPisCofinsRequest}, Me.CalcularValoresPisCofinsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcularValoresPisCofinsOperationCompleted(ByVal arg As Object)
            ' If nothing is subscribed, the completed call's error is never seen anywhere.
            If (Not (Me.CalcularValoresPisCofinsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalcularValoresPisCofinsCompleted(Me, New CalcularValoresPisCofinsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarTerminaisCarregamentoAuto"& _ 
            "rizados", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarTerminaisCarregamentoAutorizados(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> BuscaTerminaisCarregamentoAutorizadosResponse
            ' This operation takes only the credentials, so the argument array has a single
            ' element and the wrapper element contains just auth.
            Dim results() As Object = Me.Invoke("BuscarTerminaisCarregamentoAutorizados", New Object() {auth})
            Return CType(results(0),BuscaTerminaisCarregamentoAutorizadosResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarTerminaisCarregamentoAutorizadosAsync(ByVal auth As AutenticacaoRequest)
            ' Forwards with no userState.
            Me.BuscarTerminaisCarregamentoAutorizadosAsync(auth, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarTerminaisCarregamentoAutorizadosAsync(ByVal auth As AutenticacaoRequest, ByVal userState As Object)
            If (Me.BuscarTerminaisCarregamentoAutorizadosOperationCompleted Is Nothing) Then
                Me.BuscarTerminaisCarregamentoAutorizadosOperationCompleted = AddressOf Me.OnBuscarTerminaisCarregamentoAutorizadosOperationCompleted
            End If
            ' The single-element array must stay in step with the one-parameter signature of the
            ' blocking method of the same name.
            Me.InvokeAsync("BuscarTerminaisCarregamentoAutorizados", New Object() {auth}, Me.BuscarTerminaisCarregamentoAutorizadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarTerminaisCarregamentoAutorizadosOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarTerminaisCarregamentoAutorizadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the sender as this proxy, so one handler can serve several
                ' proxy instances.
                RaiseEvent BuscarTerminaisCarregamentoAutorizadosCompleted(Me, New BuscarTerminaisCarregamentoAutorizadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSServiceExtended/CadastrarRoteiroDetalha"& _ 
            "do", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarRoteiroDetalhado(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal rotaDetalhada As RotaDetalhadaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> RotaDetalhadaResponse
            ' The action URI on this method and the next two uses a different service path segment
            ' from the earlier operations. The value must equal what the server expects in the
            ' SOAPAction header, or the call is not matched to the right operation.
            Dim results() As Object = Me.Invoke("CadastrarRoteiroDetalhado", New Object() {auth, rotaDetalhada})
            Return CType(results(0),RotaDetalhadaResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CadastrarRoteiroDetalhadoAsync(ByVal auth As AutenticacaoRequest, ByVal rotaDetalhada As RotaDetalhadaRequest)
            ' Forwards with no userState.
            Me.CadastrarRoteiroDetalhadoAsync(auth, rotaDetalhada, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CadastrarRoteiroDetalhadoAsync(ByVal auth As AutenticacaoRequest, ByVal rotaDetalhada As RotaDetalhadaRequest, ByVal userState As Object)
            If (Me.CadastrarRoteiroDetalhadoOperationCompleted Is Nothing) Then
                Me.CadastrarRoteiroDetalhadoOperationCompleted = AddressOf Me.OnCadastrarRoteiroDetalhadoOperationCompleted
            End If
            ' Runs asynchronously. A failure here shows up only in the Error property of the
            ' completed event args, never as an exception from this call.
            Me.InvokeAsync("CadastrarRoteiroDetalhado", New Object() {auth, rotaDetalhada}, Me.CadastrarRoteiroDetalhadoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCadastrarRoteiroDetalhadoOperationCompleted(ByVal arg As Object)
            If (Not (Me.CadastrarRoteiroDetalhadoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled and Error are copied unchanged from the base class, so handlers should
                ' check both before reading the result.
                RaiseEvent CadastrarRoteiroDetalhadoCompleted(Me, New CadastrarRoteiroDetalhadoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSServiceExtended/ComprarPedagioPorPraca"& _ 
            "s", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComprarPedagioPorPracas(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal compraPorPracaRequest As CompraValePedagioPorPracaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CompraValePedagioResponse
            ' Invoke makes a single attempt and does not retry. If the request times out after the
            ' server has already acted, calling again sends a second, independent request.
            Dim results() As Object = Me.Invoke("ComprarPedagioPorPracas", New Object() {auth, compraPorPracaRequest})
            Return CType(results(0),CompraValePedagioResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ComprarPedagioPorPracasAsync(ByVal auth As AutenticacaoRequest, ByVal compraPorPracaRequest As CompraValePedagioPorPracaRequest)
            ' Forwards with Nothing as userState.
            Me.ComprarPedagioPorPracasAsync(auth, compraPorPracaRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ComprarPedagioPorPracasAsync(ByVal auth As AutenticacaoRequest, ByVal compraPorPracaRequest As CompraValePedagioPorPracaRequest, ByVal userState As Object)
            If (Me.ComprarPedagioPorPracasOperationCompleted Is Nothing) Then
                Me.ComprarPedagioPorPracasOperationCompleted = AddressOf Me.OnComprarPedagioPorPracasOperationCompleted
            End If
            ' Completion is reported through ComprarPedagioPorPracasCompleted and never returned
            ' to the caller.
            Me.InvokeAsync("ComprarPedagioPorPracas", New Object() {auth, compraPorPracaRequest}, Me.ComprarPedagioPorPracasOperationCompleted, userState)
        End Sub
        
        Private Sub OnComprarPedagioPorPracasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ComprarPedagioPorPracasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ComprarPedagioPorPracasCompleted(Me, New ComprarPedagioPorPracasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSServiceExtended/ObterCustoRotaPorPracas"& _ 
            "", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterCustoRotaPorPracas(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal custoPorPracaRequest As ObtencaoCustoRotaPorPracasRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ObtencaoCustoRotaPorPracaResponse
            ' The response carries an Erro object alongside the PracasPedagio list and the total.
            ' An error reported in Erro arrives as ordinary data and is not thrown, so callers
            ' should inspect it together with the list.
            Dim results() As Object = Me.Invoke("ObterCustoRotaPorPracas", New Object() {auth, custoPorPracaRequest})
            Return CType(results(0),ObtencaoCustoRotaPorPracaResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObterCustoRotaPorPracasAsync(ByVal auth As AutenticacaoRequest, ByVal custoPorPracaRequest As ObtencaoCustoRotaPorPracasRequest)
            ' Forwards with no userState.
            Me.ObterCustoRotaPorPracasAsync(auth, custoPorPracaRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObterCustoRotaPorPracasAsync(ByVal auth As AutenticacaoRequest, ByVal custoPorPracaRequest As ObtencaoCustoRotaPorPracasRequest, ByVal userState As Object)
            If (Me.ObterCustoRotaPorPracasOperationCompleted Is Nothing) Then
                Me.ObterCustoRotaPorPracasOperationCompleted = AddressOf Me.OnObterCustoRotaPorPracasOperationCompleted
            End If
            ' The argument array matches the two parameters of the blocking
            ' ObterCustoRotaPorPracas method, in the same order.
            Me.InvokeAsync("ObterCustoRotaPorPracas", New Object() {auth, custoPorPracaRequest}, Me.ObterCustoRotaPorPracasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterCustoRotaPorPracasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterCustoRotaPorPracasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The last of the typed completion events. Its args are built from the same four
                ' InvokeCompletedEventArgs values as the other handlers.
                RaiseEvent ObterCustoRotaPorPracasCompleted(Me, New ObterCustoRotaPorPracasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Event CalcularValorTabelaFreteCompleted As CalcularValorTabelaFreteCompletedEventHandler
        
        '''<remarks/>
        Public Event CadastrarAtualizarItemReguaImpostoCompleted As CadastrarAtualizarItemReguaImpostoCompletedEventHandler
        
        '''<remarks/>
        Public Event CalcularImpostosFreteCompleted As CalcularImpostosFreteCompletedEventHandler
        
        '''<remarks/>
        Public Event BuscarItemReguaImpostoCompleted As BuscarItemReguaImpostoCompletedEventHandler
        
        '''<remarks/>
        Public Event CalcularValoresPisCofinsCompleted As CalcularValoresPisCofinsCompletedEventHandler
        
        '''<remarks/>
        Public Event BuscarTerminaisCarregamentoAutorizadosCompleted As BuscarTerminaisCarregamentoAutorizadosCompletedEventHandler
        
        '''<remarks/>
        Public Event CadastrarRoteiroDetalhadoCompleted As CadastrarRoteiroDetalhadoCompletedEventHandler
        
        '''<remarks/>
        Public Event ComprarPedagioPorPracasCompleted As ComprarPedagioPorPracasCompletedEventHandler
        
        '''<remarks/>
        Public Event ObterCustoRotaPorPracasCompleted As ObterCustoRotaPorPracasCompletedEventHandler
        
        '''<remarks/>
        Public Overloads Sub CancelAsync(ByVal userState As Object)
            ' Cancellation is keyed by the userState given to one of the three-argument ...Async
            ' overloads. This override only forwards to the base class.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing url returns False here, before any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed url, and
            ' that exception reaches the caller.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port holds the explicit port or, if none is given, the scheme default. The host
            ' comparison is ordinal and ignores case, so LOCALHOST and localhost both match.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class AutenticacaoRequest
        
        ''' <summary>
        ''' Backing fields for the credentials object, which every operation call in this client
        ''' passes as its first argument.
        ''' </summary>
        Private usuarioField As String
        
        Private senhaField As String
        
        ''' <summary>
        ''' Like Usuario and Senha, the Token string is marked nullable, so leaving it Nothing sends
        ''' a nil element instead of omitting it.
        ''' </summary>
        Private tokenField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Usuario() As String
            Get
                Return Me.usuarioField
            End Get
            Set
                Me.usuarioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Senha() As String
            Get
                Return Me.senhaField
            End Get
            Set
                Me.senhaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ResumoPracaPedagio
        
        ''' <summary>
        ''' An Integer cannot hold "absent", so a value of 0 is ambiguous. The companion Specified
        ''' flag is what tells XmlSerializer whether the element exists.
        ''' </summary>
        Private idPracaPedagioField As Integer
        
        ''' <summary>
        ''' Set this to True to have IdPracaPedagio written out. For example, IdPracaPedagio = 42
        ''' with this flag left False sends no element at all. On read, the serializer sets the flag
        ''' True when the element is present.
        ''' </summary>
        Private idPracaPedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' This member is both nullable and optional. With Specified False the element is omitted;
        ''' with Specified True and Nothing a nil element is written; with Specified True and 120
        ''' the value 120 is written.
        ''' </summary>
        Private kmPracaField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Excluded from the XML itself by XmlIgnore. It only steers whether KmPraca is written.
        ''' </summary>
        Private kmPracaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nome, Rodovia and UF are strings marked nullable, so Nothing is written as a nil element
        ''' rather than skipped.
        ''' </summary>
        Private nomeField As String
        
        Private rodoviaField As String
        
        Private ufField As String
        
        '''<remarks/>
        Public Property IdPracaPedagio() As Integer
            Get
                Return Me.idPracaPedagioField
            End Get
            Set
                Me.idPracaPedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdPracaPedagioSpecified() As Boolean
            Get
                Return Me.idPracaPedagioFieldSpecified
            End Get
            Set
                Me.idPracaPedagioFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property KmPraca() As System.Nullable(Of Integer)
            Get
                Return Me.kmPracaField
            End Get
            Set
                Me.kmPracaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property KmPracaSpecified() As Boolean
            Get
                Return Me.kmPracaFieldSpecified
            End Get
            Set
                Me.kmPracaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Rodovia() As String
            Get
                Return Me.rodoviaField
            End Get
            Set
                Me.rodoviaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property UF() As String
            Get
                Return Me.ufField
            End Get
            Set
                Me.ufField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ObtencaoCustoRotaPorPracaResponse
        
        ''' <summary>
        ''' Erro is deserialized like any other member, so an error the service reports here does
        ''' not raise an exception in the client.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Because the array is marked nullable, a Nothing array is written as a nil wrapper
        ''' element, while an empty array produces an empty wrapper. On read, each child element
        ''' becomes one ResumoPracaPedagio.
        ''' </summary>
        Private pracasPedagioField() As ResumoPracaPedagio
        
        ''' <summary>
        ''' If the total element is missing, this stays at 0D. Only ValorPedagioTotalSpecified
        ''' distinguishes a missing total from a real zero.
        ''' </summary>
        Private valorPedagioTotalField As Decimal
        
        ''' <summary>
        ''' False by default, so a newly built response object sends no total until this flag is
        ''' set.
        ''' </summary>
        Private valorPedagioTotalFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property PracasPedagio() As ResumoPracaPedagio()
            Get
                Return Me.pracasPedagioField
            End Get
            Set
                Me.pracasPedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorPedagioTotal() As Decimal
            Get
                Return Me.valorPedagioTotalField
            End Get
            Set
                Me.valorPedagioTotalField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorPedagioTotalSpecified() As Boolean
            Get
                Return Me.valorPedagioTotalFieldSpecified
            End Get
            Set
                Me.valorPedagioTotalFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ErroResponse
        
        ''' <summary>
        ''' CodigoErro follows the same Specified pairing. A code of 0 read back with
        ''' CodigoErroSpecified False means the element was absent.
        ''' </summary>
        Private codigoErroField As Integer
        
        Private codigoErroFieldSpecified As Boolean
        
        ''' <summary>
        ''' The two error texts are nullable strings. Each is Nothing when the element is absent and
        ''' also when it is sent as nil.
        ''' </summary>
        Private mensagemErroField As String
        
        Private codigoErroEspecificoField As String
        
        '''<remarks/>
        Public Property CodigoErro() As Integer
            Get
                Return Me.codigoErroField
            End Get
            Set
                Me.codigoErroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoErroSpecified() As Boolean
            Get
                Return Me.codigoErroFieldSpecified
            End Get
            Set
                Me.codigoErroFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MensagemErro() As String
            Get
                Return Me.mensagemErroField
            End Get
            Set
                Me.mensagemErroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoErroEspecifico() As String
            Get
                Return Me.codigoErroEspecificoField
            End Get
            Set
                Me.codigoErroEspecificoField = value
            End Set
        End Property
    End Class
    
End Namespace
