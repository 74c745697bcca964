' Client-side SOAP proxy for a logon service. Login sends a LoginRequest holding Integrador,
' Versao, Usuario and Senha, and gets back a LoginResponse that adds a Token to the common
' Response fields. Logout sends a LogoutRequest, whose Token, Integrador and Versao come from the
' abstract Request. Each operation can run blocking through Invoke, or in the background through
' InvokeAsync; the background path ends in a cached SendOrPostCallback that raises a typed event
' whose args expose a Result property. The constructor reads the endpoint from application
' settings. A private flag records whether a caller chose UseDefaultCredentials, and that decides
' whether a later Url change may switch default credentials off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Logon
    
    ''' <summary>
    ''' Every call goes through the inherited SoapHttpClientProtocol. The XmlInclude attributes name
    ''' Request and Response, so the serializer built for this proxy can write and read their
    ''' derived types wherever the abstract bases are declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LogonServiceSoap", [Namespace]:="http://schemas.ipc.adm.br/efrete/logon"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Request)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Response))>  _
    Public Class LogonService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback built on the first LoginAsync and reused by every later one, so each
        ''' asynchronous call does not allocate its own delegate.
        ''' </summary>
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same role as LoginOperationCompleted, for LogoutAsync.
        ''' </summary>
        Private LogoutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were turned on by the constructor for a local
        ''' endpoint. Once it is True, the Url setter never changes UseDefaultCredentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Assigning Me.Url runs the shadowed setter, but MyBase.Url is still Nothing at that
            ' moment, so IsLocalFileSystemWebService returns False and credentials are left as the
            ' base set them.
            Me.Url = My.MySettings.Default.CentralDranolix_Net_CIOT_efrete_Logon_LogonService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' The shadowed setter flips the flag to True, so the next line has to come after
                ' it to mark the choice as automatic. In the other order, a later move to a remote
                ' URL would keep default credentials on.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote endpoint counts as an explicit choice, so later Url changes leave
                ' UseDefaultCredentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only on one transition: from a local endpoint, with the
                ' constructor's automatic choice still in place, to a non-local one. Writing
                ' through MyBase skips the shadowed setter, so the flag stays False. Example:
                ' changing from localhost on port 8080 to any other host turns default credentials
                ' off, while changing to localhost on port 9000 keeps them on.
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
                ' Recording the choice here is what stops the Url setter from overriding a value
                ' the caller set.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised from OnLoginOperationCompleted after a LoginAsync call finishes, including when
        ''' it failed.
        ''' </summary>
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        Public Event LogoutCompleted As LogoutCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/logon/Login", RequestNamespace:="http://schemas.ipc.adm.br/efrete/logon", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/logon", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects")> ByVal LoginRequest As LoginRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects", IsNullable:=true)> LoginResponse
            ' Invoke serializes LoginRequest as a document-literal, wrapped SOAP body, posts it to
            ' Url and returns the deserialized out values. Index 0 is the LoginResponse, which is
            ' Nothing when the service sends a nil element. A SOAP fault surfaces as an exception
            ' thrown from Invoke.
            Dim results() As Object = Me.Invoke("Login", New Object() {LoginRequest})
            Return CType(results(0),LoginResponse)
        End Function
        
        Public Overloads Sub LoginAsync(ByVal LoginRequest As LoginRequest)
            ' With Nothing as userState, this call cannot be told apart from other pending calls
            ' in the completion args.
            Me.LoginAsync(LoginRequest, Nothing)
        End Sub
        
        Public Overloads Sub LoginAsync(ByVal LoginRequest As LoginRequest, ByVal userState As Object)
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            ' InvokeAsync returns at once. When the request ends, the base class calls
            ' LoginOperationCompleted with an InvokeCompletedEventArgs, and userState travels with
            ' it so handlers and CancelAsync can identify this call.
            Me.InvokeAsync("Login", New Object() {LoginRequest}, Me.LoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' LoginCompletedEvent is the hidden field behind the LoginCompleted event. With no
            ' subscribers the outcome is discarded and no args object is built.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are copied through unchecked, so handlers must test them, or
                ' read Result and let it throw, before using the response.
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/logon/Logout", RequestNamespace:="http://schemas.ipc.adm.br/efrete/logon", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/logon", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Logout(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects")> ByVal LogoutRequest As LogoutRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects", IsNullable:=true)> LogoutResponse
            ' Same flow as Login: index 0 of the results is the LogoutResponse, or Nothing for a
            ' nil element.
            Dim results() As Object = Me.Invoke("Logout", New Object() {LogoutRequest})
            Return CType(results(0),LogoutResponse)
        End Function
        
        Public Overloads Sub LogoutAsync(ByVal LogoutRequest As LogoutRequest)
            Me.LogoutAsync(LogoutRequest, Nothing)
        End Sub
        
        Public Overloads Sub LogoutAsync(ByVal LogoutRequest As LogoutRequest, ByVal userState As Object)
            If (Me.LogoutOperationCompleted Is Nothing) Then
                Me.LogoutOperationCompleted = AddressOf Me.OnLogoutOperationCompleted
            End If
            ' Mirrors LoginAsync with its own cached callback, so Login and Logout completions
            ' reach their separate events.
            Me.InvokeAsync("Logout", New Object() {LogoutRequest}, Me.LogoutOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogoutOperationCompleted(ByVal arg As Object)
            ' Like OnLoginOperationCompleted, this drops the outcome when LogoutCompleted has no
            ' subscribers.
            If (Not (Me.LogoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogoutCompleted(Me, New LogoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base protocol, which finds the pending call by the userState given
            ' to LoginAsync or LogoutAsync.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL returns False before any parsing is attempted.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws on a relative or malformed string, so a bad settings value fails
            ' here, during construction or during a Url assignment.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' The test looks only at host and port: the host must equal localhost in any letter
            ' case, and the port must be 1024 or above. Example: localhost on 8080 gives True,
            ' localhost on the default HTTP port 80 gives False, and any other host gives False
            ' whatever its port.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Unlike LogoutRequest, this does not inherit Request, so it carries Usuario and Senha instead
    ''' of a Token. Versao is an Integer and is always serialized, as 0 when unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects")>  _
    Public Class LoginRequest
        
        Private integradorField As String
        
        Private versaoField As Integer
        
        Private usuarioField As String
        
        Private senhaField As String
        
        Public Property Integrador() As String
            Get
                Return Me.integradorField
            End Get
            Set
                Me.integradorField = value
            End Set
        End Property
        
        Public Property Versao() As Integer
            Get
                Return Me.versaoField
            End Get
            Set
                Me.versaoField = value
            End Set
        End Property
        
        Public Property Usuario() As String
            Get
                Return Me.usuarioField
            End Get
            Set
                Me.usuarioField = value
            End Set
        End Property
        
        Public Property Senha() As String
            Get
                Return Me.senhaField
            End Get
            Set
                Me.senhaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract base for requests that send a Token. Its XmlInclude for LogoutRequest lets the
    ''' serializer emit the derived type wherever a Request is declared. Its XmlType places the base
    ''' members in a namespace shared across services, apart from the logon objects namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LogoutRequest))>  _
    Public MustInherit Class Request
        
        Private tokenField As String
        
        Private integradorField As String
        
        Private versaoField As Integer
        
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
        
        Public Property Integrador() As String
            Get
                Return Me.integradorField
            End Get
            Set
                Me.integradorField = value
            End Set
        End Property
        
        Public Property Versao() As Integer
            Get
                Return Me.versaoField
            End Get
            Set
                Me.versaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds no members, so a logout sends only the inherited Token, Integrador and Versao. Its own
    ''' XmlType places the type in the logon objects namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects")>  _
    Public Class LogoutRequest
        Inherits Request
        
    End Class
    
    ''' <summary>
    ''' Error detail carried in Response.Excecao; it holds only a message string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Public Class Excecao
        
        Private mensagemField As String
        
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Common result envelope. Sucesso stays False when its element is missing, Excecao may be
    ''' Nothing, and Versao is sent as 0 when unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LogoutResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LoginResponse))>  _
    Public MustInherit Class Response
        
        Private versaoField As Integer
        
        Private sucessoField As Boolean
        
        Private excecaoField As Excecao
        
        Private protocoloServicoField As System.Nullable(Of Long)
        
        Public Property Versao() As Integer
            Get
                Return Me.versaoField
            End Get
            Set
                Me.versaoField = value
            End Set
        End Property
        
        Public Property Sucesso() As Boolean
            Get
                Return Me.sucessoField
            End Get
            Set
                Me.sucessoField = value
            End Set
        End Property
        
        Public Property Excecao() As Excecao
            Get
                Return Me.excecaoField
            End Get
            Set
                Me.excecaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With IsNullable, a Nothing value is written as an xsi:nil element instead of being left
        ''' out, and a nil element reads back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ProtocoloServico() As System.Nullable(Of Long)
            Get
                Return Me.protocoloServicoField
            End Get
            Set
                Me.protocoloServicoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects")>  _
    Public Class LogoutResponse
        Inherits Response
        
    End Class
    
    ''' <summary>
    ''' Of the responses in this namespace, only this one returns a Token. Request-derived types
    ''' send a Token of the same String type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/logon/objects")>  _
    Public Class LoginResponse
        Inherits Response
        
        Private tokenField As String
        
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps the outcome of LoginAsync for LoginCompleted handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw out values from InvokeAsync; index 0 holds the response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LoginResponse
            Get
                ' RaiseExceptionIfNecessary throws when the call was cancelled or ended with an
                ' error, so results(0) is read only after a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LoginResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as LoginCompletedEventArgs, typed for LogoutResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LogoutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LogoutResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LogoutResponse)
            End Get
        End Property
    End Class
End Namespace
