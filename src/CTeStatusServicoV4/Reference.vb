' Client proxy for one SOAP 1.2 operation of a service status web service. Callers pass an XmlNode
' request body and get the response node in one of two ways: synchronously from
' cteStatusServicoCT, or asynchronously through cteStatusServicoCTAsync and the
' cteStatusServicoCTCompleted event. The constructor reads the endpoint from application settings
' and turns on default credentials for a localhost endpoint on a high port. The shadowed Url and
' UseDefaultCredentials properties share the useDefaultCredentialsSetExplicitly flag. With it,
' credentials that were turned on automatically are dropped when the endpoint moves off localhost,
' while a caller's own choice is kept. Asynchronous results pass from InvokeAsync through
' OncteStatusServicoCTOperationCompleted into cteStatusServicoCTCompletedEventArgs, whose Result
' rethrows any failure.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CTeStatusServicoV4
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CTeStatusServicoV4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/cte/wsdl/CTeStatusServicoV4")>  _
    Public Class CTeStatusServicoV4
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback, created on the first asynchronous call and reused for every later
        ''' call on this instance.
        ''' </summary>
        Private cteStatusServicoCTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically for a local
        ''' endpoint. The constructor sets it true for a non-local endpoint, and any caller write to
        ''' UseDefaultCredentials also sets it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' This assignment goes through the shadowed Url setter. MyBase.Url is still unset at
            ' this point, so the setter's local check on the old value is false and the
            ' credentials setting is left alone.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.VeldaTia_Net_CTeStatusServicoV4_CTeStatusServicoV4
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting the property through the shadowed setter marks the flag true, so the
                ' next line must run after it to record the choice as automatic. Swapping the two
                ' lines would stop the Url setter from ever undoing it.
                Me.UseDefaultCredentials = true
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
                ' Default credentials are cleared only when all three conditions hold: the old
                ' endpoint is local, the setting was not chosen explicitly, and the new endpoint
                ' is not local. For example, moving from localhost port 8080 to a remote host
                ' clears them, while moving to localhost port 9000 keeps them. MyBase is written
                ' directly so the flag stays false.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any explicit write, true or false, shields this setting from later changes made
                ' by the Url setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event cteStatusServicoCTCompleted As cteStatusServicoCTCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/cte/wsdl/CTeStatusServicoV4/cteStatusServicoCT", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function cteStatusServicoCT(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/cte/wsdl/CTeStatusServicoV4")> ByVal cteDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/cte/wsdl/CTeStatusServicoV4")> System.Xml.XmlNode
            ' Invoke serializes cteDadosMsg as the bare, literal body element and blocks until the
            ' reply arrives. SOAP faults and transport errors surface as exceptions here. Element
            ' 0 of the returned array is the response body node.
            Dim results() As Object = Me.Invoke("cteStatusServicoCT", New Object() {cteDadosMsg})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub cteStatusServicoCTAsync(ByVal cteDadosMsg As System.Xml.XmlNode)
            Me.cteStatusServicoCTAsync(cteDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub cteStatusServicoCTAsync(ByVal cteDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.cteStatusServicoCTOperationCompleted Is Nothing) Then
                Me.cteStatusServicoCTOperationCompleted = AddressOf Me.OncteStatusServicoCTOperationCompleted
            End If
            ' Returns without waiting. userState comes back in the completed event args and is the
            ' key CancelAsync uses to find this call.
            Me.InvokeAsync("cteStatusServicoCT", New Object() {cteDadosMsg}, Me.cteStatusServicoCTOperationCompleted, userState)
        End Sub
        
        Private Sub OncteStatusServicoCTOperationCompleted(ByVal arg As Object)
            ' Reads the event's backing field. With no subscribers the completed call's result,
            ' and any error it carried, is discarded without notice.
            If (Not (Me.cteStatusServicoCTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cteStatusServicoCTCompleted(Me, New cteStatusServicoCTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Counts a URL as local only when its host is localhost and its port is 1024 or above.
        ''' Nothing and empty text are treated as not local rather than parsed.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws for text that is not an absolute URI, so a relative or
            ' malformed endpoint fails here.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            ' The host is compared as text, ignoring case. A numeric loopback address therefore
            ' does not count as local, and localhost on default port 80 or 443 also fails the port
            ' test.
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
    Public Class cteStatusServicoCTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array taken from InvokeCompletedEventArgs. Element 0 holds the response body
        ''' node.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws when the call failed or was cancelled, so check Error and Cancelled
                ' before reading Result, or read it inside a Try.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
End Namespace
