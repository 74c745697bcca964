' Provides a SOAP 1.2 client for a batch-reception operation that sends an XML node and returns
' the reply as an XML node. Before a call, the caller sets mdfeCabecMsgValue. That header object
' is written into the request, and the header in the response replaces it after the call. Callers
' either block on mdfeRecepcaoLote or call mdfeRecepcaoLoteAsync and handle
' mdfeRecepcaoLoteCompleted. The endpoint comes from an application setting. The shadowed Url and
' UseDefaultCredentials properties share a flag so that automatic localhost credentials are
' switched off when the URL moves to another host.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mdfeRecepcaoLote
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MDFeRecepcaoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcao")>  _
    Public Class MDFeRecepcao
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the SOAP header. The header attribute on mdfeRecepcaoLote finds it by
        ''' the public property name mdfeCabecMsgValue, so renaming that property breaks header
        ''' binding.
        ''' </summary>
        Private mdfeCabecMsgValueField As mdfeCabecMsg
        
        ''' <summary>
        ''' Completion callback, created on the first async call and reused after that.
        ''' </summary>
        Private mdfeRecepcaoLoteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether credentials were chosen by a caller (or the endpoint is non-local)
        ''' rather than switched on automatically for localhost.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' SOAP 1.2 must be selected to match the service binding.
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Runs through the shadowed Url setter. The base URL is unset at that moment, so the
            ' credential reset in the setter cannot fire.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_mdfeRecepcaoLote_MDFeRecepcao
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Cleared after the line above, because that property's setter had just set the
                ' flag to True. Without this, a later change to a remote URL would keep default
                ' credentials on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' The header object sent with each call. With the InOut direction, it is replaced after
        ''' the call by the header the service returns, so any value read afterwards is the response
        ''' header.
        ''' </summary>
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
                ' Switches credentials off only when moving from a local URL to a non-local one
                ' while the credentials are still automatic. It writes through MyBase so the flag
                ' stays unset.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting through here makes the credentials caller-owned, and the Url setter never
        ''' touches them afterwards.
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
        ''' Raised on the synchronization context captured by mdfeRecepcaoLoteAsync when the remote
        ''' call finishes, fails or is cancelled.
        ''' </summary>
        Public Event mdfeRecepcaoLoteCompleted As mdfeRecepcaoLoteCompletedEventHandler
        
        ''' <summary>
        ''' The header is bound by the property name. InOut means it is serialized into the request
        ''' and filled from the response.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("mdfeCabecMsgValue", Direction:=System.Web.Services.Protocols.SoapHeaderDirection.InOut),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcao/mdfeRecepcaoLote", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function mdfeRecepcaoLote(<System.Xml.Serialization.XmlElementAttribute(Namespace:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcao")> ByVal mdfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute(Namespace:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcao")> System.Xml.XmlNode
            ' Sends the request with the current header and blocks until the reply comes. Faults
            ' surface as exceptions.
            Dim results() As Object = Me.Invoke("mdfeRecepcaoLote", New Object() {mdfeDadosMsg})
            ' The single response part is the returned element.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub mdfeRecepcaoLoteAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode)
            ' Passes Nothing as userState. Only one such call may be pending at a time, because a
            ' second call would reuse the same state key.
            Me.mdfeRecepcaoLoteAsync(mdfeDadosMsg, Nothing)
        End Sub
        
        Public Overloads Sub mdfeRecepcaoLoteAsync(ByVal mdfeDadosMsg As System.Xml.XmlNode, ByVal userState As Object)
            ' Created lazily and cached, so all async calls share one delegate.
            If (Me.mdfeRecepcaoLoteOperationCompleted Is Nothing) Then
                Me.mdfeRecepcaoLoteOperationCompleted = AddressOf Me.OnmdfeRecepcaoLoteOperationCompleted
            End If
            ' The header value is read when the request is serialized, so changing
            ' mdfeCabecMsgValue while a call is pending can affect that call.
            Me.InvokeAsync("mdfeRecepcaoLote", New Object() {mdfeDadosMsg}, Me.mdfeRecepcaoLoteOperationCompleted, userState)
        End Sub
        
        Private Sub OnmdfeRecepcaoLoteOperationCompleted(ByVal arg As Object)
            ' When the event has no handlers, nothing is done and the result is discarded.
            If (Not (Me.mdfeRecepcaoLoteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed arguments from the framework's completion data. Result rethrows
                ' any stored error.
                RaiseEvent mdfeRecepcaoLoteCompleted(Me, New mdfeRecepcaoLoteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending call that matches userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points to a localhost service on a high port. A null URL returns
        ''' False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL throws here, which also makes the constructor or the Url
            ' setter throw.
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
    Public Class mdfeRecepcaoLoteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Response parts. Element 0 holds the returned node.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws the wrapped error or a cancellation exception before a result is read.
                Me.RaiseExceptionIfNecessary
                ' Returns the first response part as an XmlNode.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
