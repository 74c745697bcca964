' Client proxy for one SOAP 1.2 consultation operation of a web service. Each call carries an
' mdfeCabecMsg header taken from the mdfeCabecMsgValue property next to an XmlNode body. The
' response node is returned directly by mdfeConsultaMDF, or delivered later through
' mdfeConsultaMDFAsync and the mdfeConsultaMDFCompleted event, whose args rethrow any failure when
' Result is read. Because the header is declared in-out, the proxy writes the header the service
' returns back into that same property. The constructor loads the endpoint from application
' settings. The Url and UseDefaultCredentials properties share the
' useDefaultCredentialsSetExplicitly flag, so default credentials applied automatically for a
' localhost endpoint are removed once the endpoint moves off localhost.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MDFeConsulta
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MDFeConsultaSoap12", [Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta")>  _
    Public Class MDFeConsulta
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Header object sent with every call on this instance. Set it before calling, because
        ''' after a call it may hold the header the service returned rather than the one that was
        ''' sent.
        ''' </summary>
        Private mdfeCabecMsgValueField As mdfeCabecMsg
        
        ''' <summary>
        ''' Completion callback, built lazily on the first asynchronous call and then reused.
        ''' </summary>
        Private mdfeConsultaMDFOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credentials setting was chosen rather than applied automatically. It
        ''' is false only after the constructor enabled default credentials for a local endpoint.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Passes through the shadowed Url setter while MyBase.Url is still unset, so the
            ' old-endpoint local check fails and credentials are not touched here.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_MDFeConsulta_MDFeConsulta
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter flips the flag to true as a side effect, and the following
                ' line resets it. That reset must come second for the Url setter to be able to
                ' undo this automatic choice.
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
                ' Clears default credentials only when leaving a local endpoint for a non-local
                ' one and nobody set the credentials explicitly. For example, going from localhost
                ' port 5000 to a remote server clears them. Writing MyBase directly keeps the flag
                ' false.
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
                ' Marks the choice as explicit, so later Url changes leave it unchanged whatever
                ' value was set.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event mdfeConsultaMDFCompleted As mdfeConsultaMDFCompletedEventHandler
        
        ''' <summary>
        ''' The header attribute binds mdfeCabecMsgValue to this operation in both directions: it is
        ''' serialized into the request and may be replaced from the response. The body is sent bare
        ''' and literal, so mdfeDadosMsg becomes the body element itself.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("mdfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta/mdfeConsultaMDF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function mdfeConsultaMDF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta")> ByVal mdfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta")> System.Xml.XmlNode
            ' Blocks until the reply arrives, and SOAP faults or network errors propagate as
            ' exceptions. Element 0 of the array is the response node.
            Dim results() As Object = Me.Invoke("mdfeConsultaMDF", New Object() {mdfeDadosMsg})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub mdfeConsultaMDFAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode)
            Me.mdfeConsultaMDFAsync(mdfeDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub mdfeConsultaMDFAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.mdfeConsultaMDFOperationCompleted Is Nothing) Then
                Me.mdfeConsultaMDFOperationCompleted = AddressOf Me.OnmdfeConsultaMDFOperationCompleted
            End If
            ' Returns immediately. The callback later runs with InvokeCompletedEventArgs, and
            ' userState is what CancelAsync matches against.
            Me.InvokeAsync("mdfeConsultaMDF", New Object() {mdfeDadosMsg}, Me.mdfeConsultaMDFOperationCompleted, userState)
        End Sub
        
        Private Sub OnmdfeConsultaMDFOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field. If nothing is subscribed, the outcome of the call,
            ' including an error, is dropped.
            If (Not (Me.mdfeConsultaMDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent mdfeConsultaMDFCompleted(Me, New mdfeConsultaMDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns true only for a localhost host, matched ignoring case, on port 1024 or higher.
        ''' Nothing or empty text short-circuits to false before parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
            If ((serviceUrl Is Nothing)  _
                        OrElse (serviceUrl Is String.Empty)) Then
                Return false
            End If
            ' Text that is not an absolute URI makes this constructor throw, and the exception
            ' escapes from the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(serviceUrl)
            ' A numeric loopback address fails the text comparison on the host. Localhost on port
            ' 80 fails the port test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' SOAP header sent and received by the consultation call. cUF and versaoDados serialize as
    ''' child elements in this operation's namespace. Because of that namespace, this type is
    ''' distinct from same-named header classes in other namespaces, and an instance cannot be
    ''' assigned to another client's header property.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeConsulta", IsNullable:=false)>  _
    Public Class mdfeCabecMsg
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Sent as text exactly as set, with no validation. When Nothing, XmlSerializer leaves the
        ''' element out.
        ''' </summary>
        Private cUFField As String
        
        Private versaoDadosField As String
        
        ''' <summary>
        ''' Holds attributes on the header element that match no other member. They are filled on
        ''' deserialization and written back on serialization, so unknown attributes survive a round
        ''' trip.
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
    Public Class mdfeConsultaMDFCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results array from the completed invocation. Element 0 is the response node.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws the stored error, or reports cancellation, before any result is read.
                ' Callers should test Error and Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
End Namespace
