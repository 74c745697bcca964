' A SOAP client for a vehicle web service with two operations, ObterPorPlaca and Gravar, each
' callable either blocking or through event-based asynchronous calls. Request and response classes
' are plain serializable data holders deriving from the abstract Request and Response bases, whose
' shared fields travel with every call. A blocking call goes through Invoke and casts the first
' result element. An asynchronous call goes through InvokeAsync with a callback created on first
' use, which wraps the outcome in a typed event-args class and raises the matching event. The Url
' and UseDefaultCredentials properties share a private flag, so default credentials switched on
' for a localhost endpoint are switched off again when the URL moves elsewhere, unless the caller
' set them explicitly.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Veiculo
    
    ''' <summary>
    ''' Proxy for the VeiculosServiceSoap binding. The XmlInclude attributes let the serializer
    ''' recognize the abstract Request and Response bases, which the operation signatures reach only
    ''' through derived types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="VeiculosServiceSoap", [Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Response)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Request))>  _
    Public Class VeiculosService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for ObterPorPlacaAsync. It stays Nothing until the first
        ''' asynchronous call creates it, and that one delegate is then reused by every later call
        ''' on this instance.
        ''' </summary>
        Private ObterPorPlacaOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Completion callback for GravarAsync. It is created on first use and reused like the
        ''' ObterPorPlaca one.
        ''' </summary>
        Private GravarOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once credentials count as chosen on purpose: the caller set UseDefaultCredentials,
        ''' or the starting URL was not a local endpoint. While it is False, the Url setter may turn
        ''' default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Takes the endpoint from application settings. The assignment goes through the shadowing
        ''' Url property below, not straight to the base class.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_CIOT_efrete_Veiculo_VeiculosService
            ' A localhost endpoint on port 1024 or above gets default credentials. The flag is
            ' reset to False afterwards because the UseDefaultCredentials setter on the previous
            ' line has just set it to True. Swapping these two lines would make the automatic
            ' choice look explicit, and a later URL change would then keep the credentials on.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With any other starting URL, the Url setter never changes credentials
                ' afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Declared Shadows, so the credential logic runs only when the property is reached through
        ''' a VeiculosService reference. A reference typed as the base class sets the URL directly.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is always stored, whether or not the credentials changed.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also declared Shadows. Assigning through this property marks the credential choice as
        ''' explicit, and the Url setter then leaves it alone.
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
        ''' Raised from OnObterPorPlacaOperationCompleted when an ObterPorPlacaAsync call finishes,
        ''' fails or is cancelled.
        ''' </summary>
        Public Event ObterPorPlacaCompleted(ByVal sender As Object, ByVal e As ObterPorPlacaCompletedEventArgs)
        
        ''' <summary>
        ''' Raised from OnGravarOperationCompleted when a GravarAsync call finishes, fails or is
        ''' cancelled.
        ''' </summary>
        Public Event GravarCompleted(ByVal sender As Object, ByVal e As GravarCompletedEventArgs)
        
        ''' <summary>
        ''' Blocking document/literal wrapped call. The request is serialized in the objects
        ''' namespace, and the reply is deserialized into ObterPorPlacaResponse, which may be
        ''' Nothing because the element is nullable. SOAP faults and transport failures surface as
        ''' exceptions from Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/veiculos/ObterPorPlaca", RequestNamespace:="http://schemas.ipc.adm.br/efrete/veiculos", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/veiculos", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterPorPlaca(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")> ByVal ObterPorPlacaRequest As ObterPorPlacaRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects", IsNullable:=true)> ObterPorPlacaResponse
            ' Invoke returns the deserialized out values in order. This operation has only its
            ' return value, so it sits at index 0.
            Dim results() As Object = Me.Invoke("ObterPorPlaca", New Object() {ObterPorPlacaRequest})
            Return CType(results(0),ObterPorPlacaResponse)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completion event carries no caller token.
        ''' </summary>
        Public Overloads Sub ObterPorPlacaAsync(ByVal ObterPorPlacaRequest As ObterPorPlacaRequest)
            Me.ObterPorPlacaAsync(ObterPorPlacaRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call and returns at once. userState comes back unchanged in the event args,
        ''' and it is the token CancelAsync matches against.
        ''' </summary>
        Public Overloads Sub ObterPorPlacaAsync(ByVal ObterPorPlacaRequest As ObterPorPlacaRequest, ByVal userState As Object)
            ' Creates the delegate only once, so repeated calls do not allocate a new callback
            ' each time.
            If (Me.ObterPorPlacaOperationCompleted Is Nothing) Then
                Me.ObterPorPlacaOperationCompleted = AddressOf Me.OnObterPorPlacaOperationCompleted
            End If
            Me.InvokeAsync("ObterPorPlaca", New Object() {ObterPorPlacaRequest}, Me.ObterPorPlacaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync completes. arg is the base class's InvokeCompletedEventArgs, whose
        ''' results, error, cancel flag and user state are copied into the typed args. If no handler
        ''' is attached, the outcome, including any error, is dropped.
        ''' </summary>
        Private Sub OnObterPorPlacaOperationCompleted(ByVal arg As Object)
            ' ObterPorPlacaCompletedEvent is the backing delegate field that Visual Basic creates
            ' for the ObterPorPlacaCompleted event. It is Nothing while no handler is attached.
            If (Not (Me.ObterPorPlacaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterPorPlacaCompleted(Me, New ObterPorPlacaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Blocking Gravar call, with the same binding style, namespaces and nullable result as
        ''' ObterPorPlaca.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/veiculos/Gravar", RequestNamespace:="http://schemas.ipc.adm.br/efrete/veiculos", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/veiculos", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Gravar(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")> ByVal GravarRequest As GravarRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects", IsNullable:=true)> GravarResponse
            ' The single return value is read from index 0 and cast to GravarResponse.
            Dim results() As Object = Me.Invoke("Gravar", New Object() {GravarRequest})
            Return CType(results(0),GravarResponse)
        End Function
        
        ''' <summary>
        ''' Same as the two-argument overload, but with no userState.
        ''' </summary>
        Public Overloads Sub GravarAsync(ByVal GravarRequest As GravarRequest)
            Me.GravarAsync(GravarRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts Gravar without waiting. The result arrives through GravarCompleted, together with
        ''' the userState given here.
        ''' </summary>
        Public Overloads Sub GravarAsync(ByVal GravarRequest As GravarRequest, ByVal userState As Object)
            If (Me.GravarOperationCompleted Is Nothing) Then
                Me.GravarOperationCompleted = AddressOf Me.OnGravarOperationCompleted
            End If
            Me.InvokeAsync("Gravar", New Object() {GravarRequest}, Me.GravarOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base completion data into GravarCompletedEventArgs. When nothing is
        ''' subscribed, the result and any error are dropped.
        ''' </summary>
        Private Sub OnGravarOperationCompleted(ByVal arg As Object)
            If (Not (Me.GravarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravarCompleted(Me, New GravarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class. userState must be the same object passed to the Async call
        ''' that should be cancelled. That call's event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Lookup request for ObterPorPlaca. It also carries the Token, Integrador and Versao fields
    ''' inherited from Request.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Class ObterPorPlacaRequest
        Inherits Request
        
        Private placaField As String
        
        ''' <summary>
        ''' A Long, not Nullable, so it is always serialized and is sent as 0 when never set.
        ''' </summary>
        Private rNTRCField As Long
        
        Public Property Placa() As String
            Get
                Return Me.placaField
            End Get
            Set
                Me.placaField = value
            End Set
        End Property
        
        Public Property RNTRC() As Long
            Get
                Return Me.rNTRCField
            End Get
            Set
                Me.rNTRCField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Common base of every request. XmlInclude lets the serializer write derived instances with
    ''' their concrete xsi:type. Its own fields live in the shared objects namespace, while derived
    ''' fields use the veiculos/objects namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GravarRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterPorPlacaRequest)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Public MustInherit Class Request
        
        Private tokenField As String
        
        Private integradorField As String
        
        ''' <summary>
        ''' An Integer, so it is always written, as 0 when left unset.
        ''' </summary>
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
    ''' Error detail the service sends back inside a Response. It carries a single message string.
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
    ''' Common base of every reply. Callers read Sucesso and Excecao here whichever operation they
    ''' called. XmlInclude maps each derived reply to its concrete type during deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GravarResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterPorPlacaResponse)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Public MustInherit Class Response
        
        Private versaoField As Integer
        
        ''' <summary>
        ''' Defaults to False when the element is missing from the reply.
        ''' </summary>
        Private sucessoField As Boolean
        
        Private excecaoField As Excecao
        
        ''' <summary>
        ''' Nullable and marked IsNullable, so a missing value is written as an xsi:nil element
        ''' instead of being left out.
        ''' </summary>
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
        ''' A nil element in the XML maps to a ProtocoloServico with no value.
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
    
    ''' <summary>
    ''' Reply to Gravar. It adds the Veiculo data to the shared Response fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Class GravarResponse
        Inherits Response
        
        Private veiculoField As Veiculo
        
        Public Property Veiculo() As Veiculo
            Get
                Return Me.veiculoField
            End Get
            Set
                Me.veiculoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Vehicle record, sent in GravarRequest and returned by both operations. Non-nullable numeric
    ''' fields are always serialized. The Nullable fields marked IsNullable are written as xsi:nil
    ''' when empty, and string fields left as Nothing are omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Class Veiculo
        
        Private placaField As String
        
        ''' <summary>
        ''' A Long, so an unset value still goes out as 0.
        ''' </summary>
        Private renavamField As Long
        
        Private chassiField As String
        
        Private rNTRCField As Long
        
        Private numeroDeEixosField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' An Integer, so it is always present in the XML, as 0 when not assigned.
        ''' </summary>
        Private codigoMunicipioField As Integer
        
        Private marcaField As String
        
        Private modeloField As String
        
        Private anoFabricacaoField As System.Nullable(Of Integer)
        
        Private anoModeloField As System.Nullable(Of Integer)
        
        Private corField As String
        
        Private taraField As System.Nullable(Of Integer)
        
        Private capacidadeKgField As System.Nullable(Of Integer)
        
        Private capacidadeM3Field As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Nullable enum, so a missing value becomes nil instead of the enum's default member.
        ''' </summary>
        Private tipoRodadoField As System.Nullable(Of TipoRodado)
        
        Private tipoCarroceriaField As System.Nullable(Of TipoCarroceria)
        
        Public Property Placa() As String
            Get
                Return Me.placaField
            End Get
            Set
                Me.placaField = value
            End Set
        End Property
        
        Public Property Renavam() As Long
            Get
                Return Me.renavamField
            End Get
            Set
                Me.renavamField = value
            End Set
        End Property
        
        Public Property Chassi() As String
            Get
                Return Me.chassiField
            End Get
            Set
                Me.chassiField = value
            End Set
        End Property
        
        Public Property RNTRC() As Long
            Get
                Return Me.rNTRCField
            End Get
            Set
                Me.rNTRCField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroDeEixos() As System.Nullable(Of Integer)
            Get
                Return Me.numeroDeEixosField
            End Get
            Set
                Me.numeroDeEixosField = value
            End Set
        End Property
        
        Public Property CodigoMunicipio() As Integer
            Get
                Return Me.codigoMunicipioField
            End Get
            Set
                Me.codigoMunicipioField = value
            End Set
        End Property
        
        Public Property Marca() As String
            Get
                Return Me.marcaField
            End Get
            Set
                Me.marcaField = value
            End Set
        End Property
        
        Public Property Modelo() As String
            Get
                Return Me.modeloField
            End Get
            Set
                Me.modeloField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property AnoFabricacao() As System.Nullable(Of Integer)
            Get
                Return Me.anoFabricacaoField
            End Get
            Set
                Me.anoFabricacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property AnoModelo() As System.Nullable(Of Integer)
            Get
                Return Me.anoModeloField
            End Get
            Set
                Me.anoModeloField = value
            End Set
        End Property
        
        Public Property Cor() As String
            Get
                Return Me.corField
            End Get
            Set
                Me.corField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Tara() As System.Nullable(Of Integer)
            Get
                Return Me.taraField
            End Get
            Set
                Me.taraField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CapacidadeKg() As System.Nullable(Of Integer)
            Get
                Return Me.capacidadeKgField
            End Get
            Set
                Me.capacidadeKgField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CapacidadeM3() As System.Nullable(Of Integer)
            Get
                Return Me.capacidadeM3Field
            End Get
            Set
                Me.capacidadeM3Field = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoRodado() As System.Nullable(Of TipoRodado)
            Get
                Return Me.tipoRodadoField
            End Get
            Set
                Me.tipoRodadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoCarroceria() As System.Nullable(Of TipoCarroceria)
            Get
                Return Me.tipoCarroceriaField
            End Get
            Set
                Me.tipoCarroceriaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reply to ObterPorPlaca. Veiculo holds the record found, and Sucesso and Excecao from
    ''' Response report the outcome.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Class ObterPorPlacaResponse
        Inherits Response
        
        Private veiculoField As Veiculo
        
        Public Property Veiculo() As Veiculo
            Get
                Return Me.veiculoField
            End Get
            Set
                Me.veiculoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request for Gravar. The Veiculo assigned here is what gets serialized, along with the
    ''' inherited Token, Integrador and Versao.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Class GravarRequest
        Inherits Request
        
        Private veiculoField As Veiculo
        
        Public Property Veiculo() As Veiculo
            Get
                Return Me.veiculoField
            End Get
            Set
                Me.veiculoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Typed arguments for ObterPorPlacaCompleted. They hold the raw results array until Result is
    ''' read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterPorPlacaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array InvokeAsync produced. Only index 0, the reply, is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, namely the proxy's completion callback, builds
        ''' these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ObterPorPlacaResponse
            Get
                ' Throws when the call failed or was cancelled, so handlers should check Error and
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ObterPorPlacaResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Typed arguments for GravarCompleted. They work the same way as the ObterPorPlaca args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Stores the raw results. The base constructor keeps the error, the cancel flag and
        ''' userState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GravarResponse
            Get
                ' Throws when Error is set or Cancelled is True, before the results array is
                ' touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GravarResponse)
            End Get
        End Property
    End Class
    
End Namespace
