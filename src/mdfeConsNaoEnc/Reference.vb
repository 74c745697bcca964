' Client proxy for one SOAP 1.2 operation of a web service that takes an XmlNode query body and
' returns an XmlNode reply. Each call attaches the mdfeCabecMsg header held in mdfeCabecMsgValue,
' and the header the service sends back is written into that property. Calls run blocking through
' mdfeConsNaoEnc, or queued through mdfeConsNaoEncAsync with the outcome raised on
' mdfeConsNaoEncCompleted. The Result of that event rethrows failures. The endpoint comes from
' application settings. Default credentials are switched on automatically for a localhost endpoint
' on a high port, and switched off again by the Url setter when the endpoint leaves localhost,
' unless a caller has set them.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mdfeConsNaoEnc
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MDFeConsNaoEncSoap12", [Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsNaoEnc")>  _
    Public Class MDFeConsNaoEnc
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Shared header for all calls made through this instance. Because the header is in-out,
        ''' its contents after a call can differ from what was sent.
        ''' </summary>
        Private mdfeCabecMsgValueField As mdfeCabecMsg
        
        ''' <summary>
        ''' Callback delegate, allocated once on the first asynchronous call and reused afterwards.
        ''' </summary>
        Private mdfeConsNaoEncOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays false only while default credentials reflect the constructor's automatic
        ''' local-endpoint choice. Any explicit write to UseDefaultCredentials makes it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Assigning through the shadowed setter is harmless here, because MyBase.Url has no
            ' value yet and so is not judged local.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_mdfeConsNaoEnc_MDFeConsNaoEnc
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This write sets the flag as a side effect, and the next line clears it. The
                ' order matters, because with the flag left true the Url setter would never drop
                ' these credentials.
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
                ' All three conditions must hold for default credentials to be dropped: the
                ' current endpoint is local, no explicit choice was made, and the new endpoint is
                ' not local. For example, localhost port 8443 to a remote host drops them;
                ' localhost port 8443 to localhost port 3000 does not.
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
                ' Any caller write, even of the current value, protects the setting from the Url
                ' setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event mdfeConsNaoEncCompleted As mdfeConsNaoEncCompletedEventHandler
        
        ''' <summary>
        ''' Binds the mdfeCabecMsgValue header in both directions for this operation. With bare,
        ''' literal style, mdfeDadosMsg is serialized as the body element with no wrapper.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("mdfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsNaoEnc/mdfeConsNaoEnc", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function mdfeConsNaoEnc(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsNaoEnc")> ByVal mdfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsNaoEnc")> System.Xml.XmlNode
            ' Waits for the reply on the calling thread, and faults and connection errors are
            ' thrown. The reply node is element 0.
            Dim results() As Object = Me.Invoke("mdfeConsNaoEnc", New Object() {mdfeDadosMsg})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub mdfeConsNaoEncAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode)
            Me.mdfeConsNaoEncAsync(mdfeDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub mdfeConsNaoEncAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.mdfeConsNaoEncOperationCompleted Is Nothing) Then
                Me.mdfeConsNaoEncOperationCompleted = AddressOf Me.OnmdfeConsNaoEncOperationCompleted
            End If
            ' Does not wait for the reply. The userState passed here comes back in the event args
            ' and identifies the call for CancelAsync.
            Me.InvokeAsync("mdfeConsNaoEnc", New Object() {mdfeDadosMsg}, Me.mdfeConsNaoEncOperationCompleted, userState)
        End Sub
        
        Private Sub OnmdfeConsNaoEncOperationCompleted(ByVal arg As Object)
            ' Uses the event's backing field. With no handler attached, both the result and any
            ' error of the completed call are lost.
            If (Not (Me.mdfeConsNaoEncCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent mdfeConsNaoEncCompleted(Me, New mdfeConsNaoEncCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' A URL counts as local only when the host is localhost, ignoring case, and the port is at
        ''' least 1024. Nothing or empty text returns false without parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' Throws for text that is not an absolute URI. That exception reaches whoever set Url
            ' or created the proxy.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            ' The host is matched by text, so a loopback IP address is not local. Localhost on a
            ' port below 1024 is not local either.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Header object for this operation. cUF and versaoDados become child elements under this
    ''' operation's XML namespace. Since the namespace is part of the type, this class cannot stand
    ''' in for the same-named header class of another operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsNaoEnc"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsNaoEnc", IsNullable:=false)>  _
    Public Class mdfeCabecMsg
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Serialized as given, with no checks. A Nothing value is omitted from the XML by
        ''' XmlSerializer.
        ''' </summary>
        Private cUFField As String
        
        Private versaoDadosField As String
        
        ''' <summary>
        ''' Receives any attributes on the header element that no other member claims, and writes
        ''' them out again on serialization.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property cUF() As String
            Get
                Return Me.cUFField
            End Get
            Set
                Me.cUFField = value
            End Set
        End Property
        
        Public Property versaoDados() As String
            Get
                Return Me.versaoDadosField
            End Get
            Set
                Me.versaoDadosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class mdfeConsNaoEncCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results array from the completed invocation, where element 0 is the reply node.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Raises the stored error, or signals cancellation, instead of returning a result.
                ' Inspect Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
End Namespace
