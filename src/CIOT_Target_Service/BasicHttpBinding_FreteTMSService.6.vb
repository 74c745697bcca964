' Generated SOAP client proxy for a freight TMS web service, built on SoapHttpClientProtocol. Each
' operation has a blocking method that passes the operation name and an argument array to Invoke
' and casts the first result. Each also has Async overloads that hand InvokeAsync a callback
' delegate, which is created on first use and kept in a per-operation field. When the call ends,
' that callback rewraps the base class's InvokeCompletedEventArgs into an operation-specific
' event. A caller-supplied userState links each async call to its completion event and to
' CancelAsync.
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
        Public Overloads Sub CalcularImpostosFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calcularImpostosFreteRequest As CalculoImpostosFreteRequest)
            ' Forwards with a Nothing user state, so the completion event reports Nothing as
            ' UserState.
            Me.CalcularImpostosFreteAsync(auth, calcularImpostosFreteRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalcularImpostosFreteAsync(ByVal auth As AutenticacaoRequest, ByVal calcularImpostosFreteRequest As CalculoImpostosFreteRequest, ByVal userState As Object)
            ' The callback delegate is built only on the first async call and reused afterwards,
            ' so repeated calls don't allocate a new delegate each time.
            If (Me.CalcularImpostosFreteOperationCompleted Is Nothing) Then
                Me.CalcularImpostosFreteOperationCompleted = AddressOf Me.OnCalcularImpostosFreteOperationCompleted
            End If
            ' The name string must match the SOAP-attributed method of this class, because the
            ' base class reads the serialization details from that method. The array order follows
            ' that method's parameters.
            Me.InvokeAsync("CalcularImpostosFrete", New Object() {auth, calcularImpostosFreteRequest}, Me.CalcularImpostosFreteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcularImpostosFreteOperationCompleted(ByVal arg As Object)
            ' With no subscribed handler the outcome is discarded, including any error, so async
            ' callers must attach the event before calling.
            If (Not (Me.CalcularImpostosFreteCompletedEvent) Is Nothing) Then
                ' The base class delivers an InvokeCompletedEventArgs typed as Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, error, cancelled flag and user state are copied unchanged, so a handler
                ' can tell which call finished and whether it failed.
                RaiseEvent CalcularImpostosFreteCompleted(Me, New CalcularImpostosFreteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarItemReguaImposto", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarItemReguaImposto(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaItemReguaImposto As BuscaItemReguaImpostoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoBuscaItemReguaImpostoResponse
            ' Blocks until the response arrives. A SOAP fault from the server surfaces as a
            ' SoapException thrown here rather than as a return value.
            Dim results() As Object = Me.Invoke("BuscarItemReguaImposto", New Object() {auth, buscaItemReguaImposto})
            ' Element 0 holds the deserialized return value. A nil response element, which the
            ' attribute allows, yields Nothing after the cast.
            Return CType(results(0),ResultadoPaginadoBuscaItemReguaImpostoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaItemReguaImposto As BuscaItemReguaImpostoRequest)
            ' Same pattern as the tax-calculation overload: forwards with a Nothing user state.
            Me.BuscarItemReguaImpostoAsync(auth, buscaItemReguaImposto, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarItemReguaImpostoAsync(ByVal auth As AutenticacaoRequest, ByVal buscaItemReguaImposto As BuscaItemReguaImpostoRequest, ByVal userState As Object)
            ' Lazily creates this operation's own completion delegate, which is independent of the
            ' other operations' delegates.
            If (Me.BuscarItemReguaImpostoOperationCompleted Is Nothing) Then
                Me.BuscarItemReguaImpostoOperationCompleted = AddressOf Me.OnBuscarItemReguaImpostoOperationCompleted
            End If
            ' Sends both the auth header object and the search request, in the order the
            ' synchronous method declares them.
            Me.InvokeAsync("BuscarItemReguaImposto", New Object() {auth, buscaItemReguaImposto}, Me.BuscarItemReguaImpostoOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarItemReguaImpostoOperationCompleted(ByVal arg As Object)
            ' The completion is dropped silently unless a handler is attached.
            If (Not (Me.BuscarItemReguaImpostoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive this proxy as the sender plus the wrapped outcome of the
                ' search.
                RaiseEvent BuscarItemReguaImpostoCompleted(Me, New BuscarItemReguaImpostoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CalcularValoresPisCofins", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalcularValoresPisCofins(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal calcularValoresPisCofinsRequest As CalculoValoresPisCofinsRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CalculoValoresPisCofinsResponse
            ' Blocks for the PIS/COFINS calculation. The arguments are serialized in declaration
            ' order inside the wrapped request element.
            Dim results() As Object = Me.Invoke("CalcularValoresPisCofins", New Object() {auth, calcularValoresPisCofinsRequest})
            ' Returns Nothing when the service answers with a nil element.
            Return CType(results(0),CalculoValoresPisCofinsResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalcularValoresPisCofinsAsync(ByVal auth As AutenticacaoRequest, ByVal calcularValoresPisCofinsRequest As CalculoValoresPisCofinsRequest)
            ' No user state is supplied, so this call cannot be matched to a specific state object
            ' in the completion event.
            Me.CalcularValoresPisCofinsAsync(auth, calcularValoresPisCofinsRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalcularValoresPisCofinsAsync(ByVal auth As AutenticacaoRequest, ByVal calcularValoresPisCofinsRequest As CalculoValoresPisCofinsRequest, ByVal userState As Object)
            ' The delegate is shared by every async call to this operation on this proxy instance.
            If (Me.CalcularValoresPisCofinsOperationCompleted Is Nothing) Then
                Me.CalcularValoresPisCofinsOperationCompleted = AddressOf Me.OnCalcularValoresPisCofinsOperationCompleted
            End If
            ' The user state travels with the call and comes back in the event args.
            Me.InvokeAsync("CalcularValoresPisCofins", New Object() {auth, calcularValoresPisCofinsRequest}, Me.CalcularValoresPisCofinsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalcularValoresPisCofinsOperationCompleted(ByVal arg As Object)
            ' Without subscribers the result and any exception are discarded.
            If (Not (Me.CalcularValoresPisCofinsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalcularValoresPisCofinsCompleted(Me, New CalcularValoresPisCofinsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarTerminaisCarregamentoAuto"& _ 
            "rizados", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarTerminaisCarregamentoAutorizados(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> BuscaTerminaisCarregamentoAutorizadosResponse
            ' This operation takes only the authentication object, so the argument array has one
            ' element.
            Dim results() As Object = Me.Invoke("BuscarTerminaisCarregamentoAutorizados", New Object() {auth})
            ' The cast fails at runtime if the service's response does not deserialize to the
            ' declared type.
            Return CType(results(0),BuscaTerminaisCarregamentoAutorizadosResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarTerminaisCarregamentoAutorizadosAsync(ByVal auth As AutenticacaoRequest)
            ' Forwards with a Nothing user state.
            Me.BuscarTerminaisCarregamentoAutorizadosAsync(auth, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarTerminaisCarregamentoAutorizadosAsync(ByVal auth As AutenticacaoRequest, ByVal userState As Object)
            ' The completion delegate is created on first use only.
            If (Me.BuscarTerminaisCarregamentoAutorizadosOperationCompleted Is Nothing) Then
                Me.BuscarTerminaisCarregamentoAutorizadosOperationCompleted = AddressOf Me.OnBuscarTerminaisCarregamentoAutorizadosOperationCompleted
            End If
            ' The single-element array must stay aligned with the one parameter of the synchronous
            ' method.
            Me.InvokeAsync("BuscarTerminaisCarregamentoAutorizados", New Object() {auth}, Me.BuscarTerminaisCarregamentoAutorizadosOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarTerminaisCarregamentoAutorizadosOperationCompleted(ByVal arg As Object)
            ' The event fires only when a handler exists.
            If (Not (Me.BuscarTerminaisCarregamentoAutorizadosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarTerminaisCarregamentoAutorizadosCompleted(Me, New BuscarTerminaisCarregamentoAutorizadosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Declared Shadows, so the call resolves to this version only through a reference
            ' typed as this class. It forwards the state object to the base implementation, which
            ' cancels the pending async call started with that same userState; that call's
            ' completion event then reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL returns False before any parsing happens.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Constructing the Uri throws UriFormatException for relative or malformed text, so
            ' such input never reaches the port check.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions must hold. A loopback address written as digits fails the host
            ' comparison because only the literal name is matched.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
