' Provides a SOAP 1.2 client for one remote operation that sends a string message and returns the
' reply as an XML node. Callers either block on mdfeRecepcao or call mdfeRecepcaoAsync and handle
' mdfeRecepcaoCompleted, whose arguments give the same node through Result. The endpoint comes
' from an application setting at construction. The shadowed Url and UseDefaultCredentials
' properties share one flag. Default credentials switched on automatically for a localhost
' endpoint are switched off again when the URL moves elsewhere, but a value the caller set is left
' alone.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace MDFeRecepcaoSinc
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MDFeRecepcaoSincSoap12", [Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoSinc")>  _
    Public Class MDFeRecepcaoSinc
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for InvokeAsync, created on the first async call and reused after
        ''' that.
        ''' </summary>
        Private mdfeRecepcaoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has assigned UseDefaultCredentials (or the endpoint is not local).
        ''' The Url setter reads it to decide whether it may reset credentials it turned on itself.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The service binding is SOAP 1.2, so the protocol version is set before any request
            ' is sent.
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Goes through the shadowed Url setter. The base URL is still unset at this point, so
            ' that setter's local check is false and credentials are left unchanged.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.VeldaTia_Net_MDFeRecepcaoSinc_MDFeRecepcaoSinc
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' The shadowed setter on the previous line set the flag to True. It must be
                ' cleared after that line so the credentials count as automatic, which lets a
                ' later non-local Url turn them off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Turns off default credentials only when all three hold: the old URL is local,
                ' the credentials were switched on automatically, and the new URL is not local.
                ' MyBase is used so the explicit flag stays False.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property marks the credentials as caller-owned, which stops
        ''' the Url setter from changing them later.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised on the synchronization context captured when mdfeRecepcaoAsync was called, once
        ''' the remote call finishes, fails or is cancelled.
        ''' </summary>
        Public Event mdfeRecepcaoCompleted As mdfeRecepcaoCompletedEventHandler
        
        ''' <summary>
        ''' Literal use with Bare parameters puts the string directly in the SOAP body as one
        ''' element in the service namespace, with no wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoSinc/mdfeRecepcao", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function mdfeRecepcao(<System.Xml.Serialization.XmlElementAttribute(Namespace:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoSinc")> ByVal mdfeDadosMsg As String) As <System.Xml.Serialization.XmlElementAttribute(Namespace:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoSinc")> System.Xml.XmlNode
            ' Invoke serializes the argument array in order, sends the request, and returns the
            ' deserialized response parts. SOAP faults and transport errors surface as exceptions
            ' here.
            Dim results() As Object = Me.Invoke("mdfeRecepcao", New Object() {mdfeDadosMsg})
            ' The only response part is the returned element, handed back as an XmlNode for the
            ' caller to read.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub mdfeRecepcaoAsync(ByVal mdfeDadosMsg As String)
            Me.mdfeRecepcaoAsync(mdfeDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub mdfeRecepcaoAsync(ByVal mdfeDadosMsg As String, ByVal userState As Object)
            ' The callback is created once and reused, so repeated async calls do not allocate new
            ' delegates.
            If (Me.mdfeRecepcaoOperationCompleted Is Nothing) Then
                Me.mdfeRecepcaoOperationCompleted = AddressOf Me.OnmdfeRecepcaoOperationCompleted
            End If
            ' userState identifies this call for CancelAsync and is passed back in the completed
            ' event. Concurrent calls need distinct userState values.
            Me.InvokeAsync("mdfeRecepcao", New Object() {mdfeDadosMsg}, Me.mdfeRecepcaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnmdfeRecepcaoOperationCompleted(ByVal arg As Object)
            ' mdfeRecepcaoCompletedEvent is the hidden field behind the event. When nothing is
            ' subscribed, no argument object is built and the result is dropped.
            If (Not (Me.mdfeRecepcaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the results, the error, the cancellation flag and the user state into the
                ' typed arguments. Reading Result rethrows the error when there is one.
                RaiseEvent mdfeRecepcaoCompleted(Me, New mdfeRecepcaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending async call that was started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns False for a null URL without building a Uri.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, so the constructor and
            ' the Url setter fail with it.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class mdfeRecepcaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response parts from InvokeCompletedEventArgs. Element 0 holds the returned XML node.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws if the call failed (the error is wrapped in a TargetInvocationException)
                ' or was cancelled (InvalidOperationException), so results are never read from a
                ' failed call.
                Me.RaiseExceptionIfNecessary
                ' After a successful call, element 0 holds the returned XML node.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
