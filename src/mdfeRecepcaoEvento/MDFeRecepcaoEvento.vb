' Client proxy for one SOAP 1.2 event submission operation of a web service. The caller supplies
' an XmlNode body plus the mdfeCabecMsg header in mdfeCabecMsgValue. Because the header is in-out,
' the header returned by the service replaces that property's value after a call. The reply node
' comes back from mdfeRecepcaoEvento directly, or through mdfeRecepcaoEventoAsync and the
' mdfeRecepcaoEventoCompleted event. The endpoint is read from application settings. The
' useDefaultCredentialsSetExplicitly flag lets the Url setter remove default credentials that were
' enabled automatically for a localhost endpoint, without overriding a caller's own setting.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mdfeRecepcaoEvento
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MDFeRecepcaoEventoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento")>  _
    Public Class MDFeRecepcaoEvento
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Header used by every call on this instance. Set it before each call, since a completed
        ''' call may leave the service's returned header here instead.
        ''' </summary>
        Private mdfeCabecMsgValueField As mdfeCabecMsg
        
        ''' <summary>
        ''' Completion delegate, created by the first asynchronous call and kept for reuse.
        ''' </summary>
        Private mdfeRecepcaoEventoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials are the constructor's automatic choice for a local
        ''' endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Goes through the shadowed setter, but MyBase.Url is still unset and therefore not
            ' local, so credentials stay as they are.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_mdfeRecepcaoEvento_MDFeRecepcaoEvento
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Setting this marks the flag true, so the reset on the next line must follow it.
                ' Otherwise a later move to a remote endpoint would keep sending default
                ' credentials.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Property mdfeCabecMsgValue() As mdfeCabecMsg
            Get
                Return Me.mdfeCabecMsgValueField
            End Get
            Set
                Me.mdfeCabecMsgValueField = value
            End Set
        End Property
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Drops default credentials only when leaving a local endpoint for a non-local one
                ' while they are still the automatic choice. Setting MyBase directly avoids
                ' marking the change as explicit.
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
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event mdfeRecepcaoEventoCompleted As mdfeRecepcaoEventoCompletedEventHandler
        
        ''' <summary>
        ''' Sends mdfeCabecMsgValue as a SOAP header and accepts one back. mdfeDadosMsg is written
        ''' as the bare, literal body element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("mdfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento/mdfeRecepcaoEvento", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function mdfeRecepcaoEvento(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento")> ByVal mdfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento")> System.Xml.XmlNode
            ' Blocks until the service answers, and errors surface as exceptions. The reply node
            ' is element 0 of the array.
            Dim results() As Object = Me.Invoke("mdfeRecepcaoEvento", New Object() {mdfeDadosMsg})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub mdfeRecepcaoEventoAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode)
            Me.mdfeRecepcaoEventoAsync(mdfeDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub mdfeRecepcaoEventoAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.mdfeRecepcaoEventoOperationCompleted Is Nothing) Then
                Me.mdfeRecepcaoEventoOperationCompleted = AddressOf Me.OnmdfeRecepcaoEventoOperationCompleted
            End If
            ' Queues the call and returns. userState travels to the completed event and is the
            ' handle for CancelAsync.
            Me.InvokeAsync("mdfeRecepcaoEvento", New Object() {mdfeDadosMsg}, Me.mdfeRecepcaoEventoOperationCompleted, userState)
        End Sub
        
        Private Sub OnmdfeRecepcaoEventoOperationCompleted(ByVal arg As Object)
            ' If no handler is subscribed to the event, the finished call's result and error are
            ' dropped without notice.
            If (Not (Me.mdfeRecepcaoEventoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent mdfeRecepcaoEventoCompleted(Me, New mdfeRecepcaoEventoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Local means the host is localhost, ignoring case, and the port is 1024 or higher.
        ''' Nothing or empty text is not local.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws on text that is not an absolute URI, so a bad endpoint
            ' setting fails here.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
