' Calls a remote SOAP service that has two operations, Obter and Gravar, each usable as a blocking
' or an asynchronous call, and defines the XML-serialized request and response types they
' exchange. A blocking call goes through Invoke and returns element 0 of the results array as the
' typed response. An asynchronous call goes through InvokeAsync with a cached callback that raises
' the matching Completed event with a typed event-args object when the call ends. Url and
' UseDefaultCredentials are shadowed so that default credentials switched on for a localhost URL
' are switched off again when the URL moves elsewhere, unless the caller set them explicitly.
' Requests derive from Request, responses derive from Response, and XmlInclude attributes let the
' serializer handle the derived types.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Proprietario
''' <summary>
''' The XmlInclude attributes let the serializer accept the concrete request and response types
''' wherever the abstract Request or Response appears.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ProprietariosServiceSoap", [Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Response)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Request))>  _
Public Class ProprietariosService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Created on the first ObterAsync call and reused for every later one.
    ''' </summary>
    Private ObterOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Same lazy, reused callback as ObterOperationCompleted, for Gravar.
    ''' </summary>
    Private GravarOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' True once the caller has chosen credentials, or when the URL was not local at construction;
    ''' the Url setter reads it to decide whether it may clear default credentials.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' The endpoint comes from application settings, so changing the target needs no code
        ' change.
        Me.Url = My.MySettings.Default.CentralDranolix_Net_CIOT_efrete_Proprietario_ProprietariosService
        ' A localhost URL on port 1024 or above turns on default credentials, but leaves the flag
        ' false so that a later move to another host can turn them off again.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' Any other URL counts as an explicit choice, so the Url setter will never change
            ' credentials for this instance.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' Shadows the base Url so that changing the address can also adjust credentials.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            Return MyBase.Url
        End Get
        Set
            ' Compares the old URL in MyBase.Url with the new value, so the assignment below must
            ' come after this check. For example, moving from localhost port 8080 to any other
            ' host, with credentials never set by the caller, clears default credentials.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' Writes the base property directly so the flag stays false and this is not
                ' recorded as the caller's choice.
                MyBase.UseDefaultCredentials = false
            End If
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' Shadows the base property so that any assignment made through this class marks credentials
    ''' as chosen.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            MyBase.UseDefaultCredentials = value
            ' From here on the Url setter leaves credentials alone.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    '''<remarks/>
    Public Event ObterCompleted As ObterCompletedEventHandler
    
    '''<remarks/>
    Public Event GravarCompleted As GravarCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/proprietarios/Obter", RequestNamespace:="http://schemas.ipc.adm.br/efrete/proprietarios", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/proprietarios", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Obter(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")> ByVal ObterRequest As ObterRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects", IsNullable:=true)> ObterResponse
        ' Blocks until the reply arrives; the request is sent as the single wrapped parameter, and
        ' a SOAP fault or transport failure comes back as an exception instead of a result.
        Dim results() As Object = Me.Invoke("Obter", New Object() {ObterRequest})
        ' The response element is nullable, so this can be Nothing.
        Return CType(results(0),ObterResponse)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ObterAsync(ByVal ObterRequest As ObterRequest)
        ' No user state, so the caller cannot tell this call apart from others in the Completed
        ' handler or cancel it by state.
        Me.ObterAsync(ObterRequest, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ObterAsync(ByVal ObterRequest As ObterRequest, ByVal userState As Object)
        ' The delegate is built once and kept, so repeated calls do not allocate new callbacks.
        If (Me.ObterOperationCompleted Is Nothing) Then
            Me.ObterOperationCompleted = AddressOf Me.OnObterOperationCompleted
        End If
        ' Returns at once; the callback runs when the call finishes, fails or is cancelled,
        ' carrying userState through to the event.
        Me.InvokeAsync("Obter", New Object() {ObterRequest}, Me.ObterOperationCompleted, userState)
    End Sub
    
    Private Sub OnObterOperationCompleted(ByVal arg As Object)
        ' ObterCompletedEvent is the hidden delegate field behind the event; it is Nothing when no
        ' handler is attached, and then no event-args object is built.
        If (Not (Me.ObterCompletedEvent) Is Nothing) Then
            ' The base class always passes InvokeCompletedEventArgs to this callback.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Errors and cancellation are handed to the args unchanged; they only throw when the
            ' handler reads Result.
            RaiseEvent ObterCompleted(Me, New ObterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/proprietarios/Gravar", RequestNamespace:="http://schemas.ipc.adm.br/efrete/proprietarios", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/proprietarios", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Gravar(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")> ByVal GravarRequest As GravarRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects", IsNullable:=true)> GravarResponse
        ' Same blocking path as Obter, with the Gravar action and request.
        Dim results() As Object = Me.Invoke("Gravar", New Object() {GravarRequest})
        ' Nothing if the service returns an empty, nil response element.
        Return CType(results(0),GravarResponse)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GravarAsync(ByVal GravarRequest As GravarRequest)
        ' Passes Nothing as the user state.
        Me.GravarAsync(GravarRequest, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GravarAsync(ByVal GravarRequest As GravarRequest, ByVal userState As Object)
        ' Lazy creation of the shared Gravar callback.
        If (Me.GravarOperationCompleted Is Nothing) Then
            Me.GravarOperationCompleted = AddressOf Me.OnGravarOperationCompleted
        End If
        ' Completion is reported through OnGravarOperationCompleted and the GravarCompleted event.
        Me.InvokeAsync("Gravar", New Object() {GravarRequest}, Me.GravarOperationCompleted, userState)
    End Sub
    
    Private Sub OnGravarOperationCompleted(ByVal arg As Object)
        ' Skips all work when GravarCompleted has no subscribers.
        If (Not (Me.GravarCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, error, cancel flag and user state go into the typed args unchanged.
            RaiseEvent GravarCompleted(Me, New GravarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending call started with this same userState object.
        MyBase.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' Nothing or String.Empty returns false before parsing, so an unset URL is not treated as
        ' local.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' A relative or malformed URL makes the Uri constructor throw, and that exception
        ' propagates out of the constructor or the Url setter.
        Dim wsUri As System.Uri = New System.Uri(url)
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")>  _
Public Class ObterRequest
    Inherits Request
    
    ''' <summary>
    ''' Held as a Long, so any leading zeros of the number are not kept.
    ''' </summary>
    Private cNPJField As Long
    
    ''' <summary>
    ''' Also numeric; 0 is what gets sent when it is not set.
    ''' </summary>
    Private rNTRCField As Long
    
    '''<observacao/>
    Public Property CNPJ() As Long
        Get
            Return Me.cNPJField
        End Get
        Set
            Me.cNPJField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property RNTRC() As Long
        Get
            Return Me.rNTRCField
        End Get
        Set
            Me.rNTRCField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(GravarRequest)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterRequest))>  _
Public MustInherit Class Request
    
    ''' <summary>
    ''' Shared by every request type; the serializer emits these fields along with the derived
    ''' type's own fields.
    ''' </summary>
    Private tokenField As String
    
    Private integradorField As String
    
    ''' <summary>
    ''' An Integer that defaults to 0 when the caller never sets it.
    ''' </summary>
    Private versaoField As Integer
    
    '''<observacao/>
    Public Property Token() As String
        Get
            Return Me.tokenField
        End Get
        Set
            Me.tokenField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Integrador() As String
        Get
            Return Me.integradorField
        End Get
        Set
            Me.integradorField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Versao() As Integer
        Get
            Return Me.versaoField
        End Get
        Set
            Me.versaoField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")>  _
Public Class Proprietario
    
    ''' <summary>
    ''' Numeric, like the CNPJ on the requests, so leading zeros are not kept.
    ''' </summary>
    Private cNPJField As Long
    
    Private razaoSocialField As String
    
    Private rNTRCField As Long
    
    ''' <summary>
    ''' Its allowed values are defined by TipoTransportador.
    ''' </summary>
    Private tipoField As TipoTransportador
    
    ''' <summary>
    ''' Defaults to False when the response omits it.
    ''' </summary>
    Private tACouEquiparadoField As Boolean
    
    Private enderecoField As Endereco
    
    Private telefonesField As Telefones
    
    ''' <summary>
    ''' With IsNullable on the element, an unset date is written as a nil element rather than left
    ''' out.
    ''' </summary>
    Private dataValidadeRNTRCField As System.Nullable(Of Date)
    
    ''' <summary>
    ''' Defaults to False when absent from the XML.
    ''' </summary>
    Private rNTRCAtivoField As Boolean
    
    '''<observacao/>
    Public Property CNPJ() As Long
        Get
            Return Me.cNPJField
        End Get
        Set
            Me.cNPJField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property RazaoSocial() As String
        Get
            Return Me.razaoSocialField
        End Get
        Set
            Me.razaoSocialField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property RNTRC() As Long
        Get
            Return Me.rNTRCField
        End Get
        Set
            Me.rNTRCField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Tipo() As TipoTransportador
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property TACouEquiparado() As Boolean
        Get
            Return Me.tACouEquiparadoField
        End Get
        Set
            Me.tACouEquiparadoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Endereco() As Endereco
        Get
            Return Me.enderecoField
        End Get
        Set
            Me.enderecoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Telefones() As Telefones
        Get
            Return Me.telefonesField
        End Get
        Set
            Me.telefonesField = value
        End Set
    End Property
    
    '''<observacao/>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property DataValidadeRNTRC() As System.Nullable(Of Date)
        Get
            Return Me.dataValidadeRNTRCField
        End Get
        Set
            Me.dataValidadeRNTRCField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property RNTRCAtivo() As Boolean
        Get
            Return Me.rNTRCAtivoField
        End Get
        Set
            Me.rNTRCAtivoField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public Class Endereco
    
    Private bairroField As String
    
    Private ruaField As String
    
    ''' <summary>
    ''' A string, so values that are not plain digits can be held.
    ''' </summary>
    Private numeroField As String
    
    Private complementoField As String
    
    ''' <summary>
    ''' Kept as text, so formatting and leading zeros survive.
    ''' </summary>
    Private cEPField As String
    
    ''' <summary>
    ''' Integer code; 0 when not set.
    ''' </summary>
    Private codigoMunicipioField As Integer
    
    '''<observacao/>
    Public Property Bairro() As String
        Get
            Return Me.bairroField
        End Get
        Set
            Me.bairroField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Rua() As String
        Get
            Return Me.ruaField
        End Get
        Set
            Me.ruaField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Numero() As String
        Get
            Return Me.numeroField
        End Get
        Set
            Me.numeroField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Complemento() As String
        Get
            Return Me.complementoField
        End Get
        Set
            Me.complementoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property CEP() As String
        Get
            Return Me.cEPField
        End Get
        Set
            Me.cEPField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property CodigoMunicipio() As Integer
        Get
            Return Me.codigoMunicipioField
        End Get
        Set
            Me.codigoMunicipioField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public Class Telefones
    
    ''' <summary>
    ''' Each phone is optional; a Nothing entry is left out of the serialized XML.
    ''' </summary>
    Private celularField As Telefone
    
    Private fixoField As Telefone
    
    Private faxField As Telefone
    
    '''<observacao/>
    Public Property Celular() As Telefone
        Get
            Return Me.celularField
        End Get
        Set
            Me.celularField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Fixo() As Telefone
        Get
            Return Me.fixoField
        End Get
        Set
            Me.fixoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Fax() As Telefone
        Get
            Return Me.faxField
        End Get
        Set
            Me.faxField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public Class Telefone
    
    ''' <summary>
    ''' Held as an Integer, so a leading zero is dropped.
    ''' </summary>
    Private dDDField As Integer
    
    ''' <summary>
    ''' An Integer holds at most 2147483647, so a number with more digits than that cannot be stored
    ''' here.
    ''' </summary>
    Private numeroField As Integer
    
    '''<observacao/>
    Public Property DDD() As Integer
        Get
            Return Me.dDDField
        End Get
        Set
            Me.dDDField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Numero() As Integer
        Get
            Return Me.numeroField
        End Get
        Set
            Me.numeroField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public Class Excecao
    
    ''' <summary>
    ''' Error text sent by the service; read it together with Response.Sucesso.
    ''' </summary>
    Private mensagemField As String
    
    '''<observacao/>
    Public Property Mensagem() As String
        Get
            Return Me.mensagemField
        End Get
        Set
            Me.mensagemField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(GravarResponse)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterResponse))>  _
Public MustInherit Class Response
    
    ''' <summary>
    ''' Base of every response; Sucesso and Excecao tell whether the call worked, separately from
    ''' any transport exception.
    ''' </summary>
    Private versaoField As Integer
    
    ''' <summary>
    ''' False when the element is missing.
    ''' </summary>
    Private sucessoField As Boolean
    
    ''' <summary>
    ''' Nothing when the response carries no exception element.
    ''' </summary>
    Private excecaoField As Excecao
    
    ''' <summary>
    ''' Nullable and marked IsNullable, so a missing protocol number comes back as Nothing rather
    ''' than 0.
    ''' </summary>
    Private protocoloServicoField As System.Nullable(Of Long)
    
    '''<observacao/>
    Public Property Versao() As Integer
        Get
            Return Me.versaoField
        End Get
        Set
            Me.versaoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Sucesso() As Boolean
        Get
            Return Me.sucessoField
        End Get
        Set
            Me.sucessoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Excecao() As Excecao
        Get
            Return Me.excecaoField
        End Get
        Set
            Me.excecaoField = value
        End Set
    End Property
    
    '''<observacao/>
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

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")>  _
Public Class GravarResponse
    Inherits Response
    
    ''' <summary>
    ''' The record returned after Gravar; Nothing if the response has no such element.
    ''' </summary>
    Private proprietarioField As Proprietario
    
    '''<observacao/>
    Public Property Proprietario() As Proprietario
        Get
            Return Me.proprietarioField
        End Get
        Set
            Me.proprietarioField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")>  _
Public Class ObterResponse
    Inherits Response
    
    ''' <summary>
    ''' The record returned by Obter; check Sucesso before relying on it.
    ''' </summary>
    Private proprietarioField As Proprietario
    
    '''<observacao/>
    Public Property Proprietario() As Proprietario
        Get
            Return Me.proprietarioField
        End Get
        Set
            Me.proprietarioField = value
        End Set
    End Property
End Class

'''<observacao/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")>  _
Public Class GravarRequest
    Inherits Request
    
    ''' <summary>
    ''' Numeric CNPJ, as on ObterRequest.
    ''' </summary>
    Private cNPJField As Long
    
    Private razaoSocialField As String
    
    Private rNTRCField As Long
    
    ''' <summary>
    ''' Nothing leaves the address out of the request.
    ''' </summary>
    Private enderecoField As Endereco
    
    Private telefonesField As Telefones
    
    '''<observacao/>
    Public Property CNPJ() As Long
        Get
            Return Me.cNPJField
        End Get
        Set
            Me.cNPJField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property RazaoSocial() As String
        Get
            Return Me.razaoSocialField
        End Get
        Set
            Me.razaoSocialField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property RNTRC() As Long
        Get
            Return Me.rNTRCField
        End Get
        Set
            Me.rNTRCField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Endereco() As Endereco
        Get
            Return Me.enderecoField
        End Get
        Set
            Me.enderecoField = value
        End Set
    End Property
    
    '''<observacao/>
    Public Property Telefones() As Telefones
        Get
            Return Me.telefonesField
        End Get
        Set
            Me.telefonesField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 of the results array is the ObterResponse.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in this assembly, such as OnObterOperationCompleted, builds these args.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As ObterResponse
        Get
            ' Throws if the call failed or was cancelled, before the array is touched.
            Me.RaiseExceptionIfNecessary
            ' Nothing if the service returned an empty response element.
            Return CType(Me.results(0),ObterResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GravarCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Results from the Gravar call; only the first element is used.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As GravarResponse
        Get
            ' Rethrows any stored failure or cancellation before the cast below.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),GravarResponse)
        End Get
    End Property
End Class
End Namespace
