' SOAP 1.2 client for a single operation, cteConsultaCT, which sends and receives raw XML nodes.
' The synchronous call goes through Invoke; the asynchronous one goes through InvokeAsync with a
' cached callback that raises cteConsultaCTCompleted, carrying typed completion arguments. The
' endpoint comes from application settings, and the constructor, the Url setter and the
' UseDefaultCredentials setter cooperate through a shared flag. Together they switch default
' credentials on for local-host endpoints and off again when moving away from them, unless the
' caller chose credentials explicitly.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CTeConsultaV4
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="CTeConsultaV4Soap12", [Namespace]:="http://www.portalfiscal.inf.br/cte/wsdl/CTeConsultaV4")>  _
    Public Class CTeConsultaV4
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first async call and then reused, so every call shares one delegate
        ''' targeting OncteConsultaCTOperationCompleted.
        ''' </summary>
        Private cteConsultaCTOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor enabled default credentials implicitly for a local
        ''' endpoint; the Url setter checks it before undoing that choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' The address is read from application settings, so the endpoint can change without a
            ' code change.
            Me.Url = My.MySettings.Default.VeldaTia_Net_CTeConsultaV4_CTeConsultaV4
            ' For a local-host endpoint on port 1024 or above, default credentials are switched on
            ' but marked implicit, so a later move to a remote URL can undo them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Any other endpoint leaves credentials at the base default but marks the choice
                ' explicit, so the Url setter never touches them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Clears default credentials only when moving from a local endpoint whose
                ' credentials were set implicitly to a non-local one; localhost:8080 to a remote
                ' host clears them, while remote to remote changes nothing.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Assigns through MyBase so the explicit flag stays unset.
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
                ' Any assignment, even of the current value, marks the choice explicit, and the
                ' Url setter then leaves it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event cteConsultaCTCompleted As cteConsultaCTCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/cte/wsdl/CTeConsultaV4/cteConsultaCT", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function cteConsultaCT(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/cte/wsdl/CTeConsultaV4")> ByVal cteDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/cte/wsdl/CTeConsultaV4")> System.Xml.XmlNode
            ' Sends the node as the bare body element and returns element 0 of the reply; a SOAP
            ' fault surfaces as a SoapException from Invoke.
            Dim results() As Object = Me.Invoke("cteConsultaCT", New Object() {cteDadosMsg})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        '''<remarks/>
        Public Overloads Sub cteConsultaCTAsync(ByVal cteDadosMsg As System.Xml.XmlNode)
            ' Passes Nothing as user state, so handlers cannot tell concurrent calls apart by
            ' UserState.
            Me.cteConsultaCTAsync(cteDadosMsg, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub cteConsultaCTAsync(ByVal cteDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            If (Me.cteConsultaCTOperationCompleted Is Nothing) Then
                Me.cteConsultaCTOperationCompleted = AddressOf Me.OncteConsultaCTOperationCompleted
            End If
            ' The callback is later posted to the synchronization context that was current when
            ' the call started.
            Me.InvokeAsync("cteConsultaCT", New Object() {cteDadosMsg}, Me.cteConsultaCTOperationCompleted, userState)
        End Sub
        
        Private Sub OncteConsultaCTOperationCompleted(ByVal arg As Object)
            ' Tests the event's backing field, so no arguments are built when nobody is
            ' subscribed.
            If (Not (Me.cteConsultaCTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cteConsultaCTCompleted(Me, New cteConsultaCTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call started with the same userState; its completion then
            ' reports Cancelled.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for an absolute URL whose host is localhost, compared case-insensitively, with
        ''' a port of 1024 or above.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class cteConsultaCTCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the raw reply and passes the status to the base, matching the completion classes
        ''' of the other client.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws when the call failed or was cancelled, before the reply node is read.
                Me.RaiseExceptionIfNecessary
                ' Returns the reply node itself; interpreting its XML is left to the handler.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
