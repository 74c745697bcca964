' Client-side SOAP proxy for MotoristasService, which exposes two operations, Obter and Gravar.
' Each operation can be called blocking through Invoke, or asynchronously through InvokeAsync,
' with the outcome raised on the ObterCompleted or GravarCompleted event. Requests derive from the
' abstract Request, so every call sends Token, Integrador and Versao alongside operation data such
' as the CPF and CNH numbers in ObterRequest. Responses derive from the abstract Response, which
' reports Sucesso, an optional Excecao and a nullable ProtocoloServico. Motorista, Endereco,
' Telefones and Telefone form a nested record tree serialized as XML elements, and the endpoint
' and credential handling follow the same rules as LogonService.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Motorista
    
    ''' <summary>
    ''' Request, Response and Excecao in this namespace are separate CLR types from the same-named
    ''' ones beside LogonService. Their members match, but an instance from one proxy cannot be
    ''' passed to the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MotoristasServiceSoap", [Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Response)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Request))>  _
    Public Class MotoristasService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Built the first time ObterAsync runs and reused afterward.
        ''' </summary>
        Private ObterOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Counterpart of ObterOperationCompleted for GravarAsync.
        ''' </summary>
        Private GravarOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Stays False only when the constructor turned default credentials on for a local
        ''' endpoint. Any assignment through the public UseDefaultCredentials property sets it to
        ''' True permanently.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The shadowed Url setter runs here while MyBase.Url is still Nothing, so the
            ' credential check inside it finds no local endpoint and changes nothing.
            Me.Url = My.MySettings.Default.CentralDranolix_Net_CIOT_efrete_Motorista_MotoristasService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment sets the flag to True through the shadowed setter, and the
                ' following line must reset it. Otherwise a later switch to a remote URL would
                ' keep default credentials on.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' With a remote endpoint the current credential setting is treated as deliberate
                ' and never touched by later Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions are required. Example: moving from localhost on port 5000
                ' to a remote host, with the constructor's automatic setting untouched, clears
                ' default credentials; moving back to localhost afterwards does not turn them on
                ' again.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Assigning through MyBase leaves useDefaultCredentialsSetExplicitly False,
                    ' unlike the public property.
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
                ' Marking the choice as explicit here is what keeps the Url setter from overriding
                ' it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once per finished ObterAsync call, but only when at least one handler is
        ''' attached.
        ''' </summary>
        Public Event ObterCompleted As ObterCompletedEventHandler
        
        Public Event GravarCompleted As GravarCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/motoristas/Obter", RequestNamespace:="http://schemas.ipc.adm.br/efrete/motoristas", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/motoristas", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Obter(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")> ByVal ObterRequest As ObterRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects", IsNullable:=true)> ObterResponse
            ' Invoke wraps ObterRequest in the Obter element, writes it under the motoristas
            ' objects namespace, and returns the deserialized body. Index 0 is the ObterResponse,
            ' which is Nothing if the service returns a nil element. SOAP faults come back as
            ' exceptions thrown here.
            Dim results() As Object = Me.Invoke("Obter", New Object() {ObterRequest})
            Return CType(results(0),ObterResponse)
        End Function
        
        Public Overloads Sub ObterAsync(ByVal ObterRequest As ObterRequest)
            ' Without a userState, handlers cannot tell which of several overlapping ObterAsync
            ' calls finished.
            Me.ObterAsync(ObterRequest, Nothing)
        End Sub
        
        Public Overloads Sub ObterAsync(ByVal ObterRequest As ObterRequest, ByVal userState As Object)
            If (Me.ObterOperationCompleted Is Nothing) Then
                Me.ObterOperationCompleted = AddressOf Me.OnObterOperationCompleted
            End If
            ' Returns before the reply arrives. The base class later calls
            ' OnObterOperationCompleted through the cached callback, passing back userState with
            ' the results, error and cancellation flag.
            Me.InvokeAsync("Obter", New Object() {ObterRequest}, Me.ObterOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterOperationCompleted(ByVal arg As Object)
            ' ObterCompletedEvent is the hidden delegate field behind the ObterCompleted event;
            ' when it is Nothing the completed call's outcome is dropped.
            If (Not (Me.ObterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The new args object keeps Error and Cancelled as received, so reading its Result
                ' property is what surfaces a failure.
                RaiseEvent ObterCompleted(Me, New ObterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/motoristas/Gravar", RequestNamespace:="http://schemas.ipc.adm.br/efrete/motoristas", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/motoristas", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Gravar(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")> ByVal GravarRequest As GravarRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects", IsNullable:=true)> GravarResponse
            ' Synchronous counterpart of GravarAsync. GravarRequest goes out in the motoristas
            ' objects namespace and index 0 of the results is the GravarResponse.
            Dim results() As Object = Me.Invoke("Gravar", New Object() {GravarRequest})
            Return CType(results(0),GravarResponse)
        End Function
        
        Public Overloads Sub GravarAsync(ByVal GravarRequest As GravarRequest)
            Me.GravarAsync(GravarRequest, Nothing)
        End Sub
        
        Public Overloads Sub GravarAsync(ByVal GravarRequest As GravarRequest, ByVal userState As Object)
            If (Me.GravarOperationCompleted Is Nothing) Then
                Me.GravarOperationCompleted = AddressOf Me.OnGravarOperationCompleted
            End If
            ' Follows the ObterAsync pattern with its own callback, so the two operations report
            ' on different events.
            Me.InvokeAsync("Gravar", New Object() {GravarRequest}, Me.GravarOperationCompleted, userState)
        End Sub
        
        Private Sub OnGravarOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached to GravarCompleted.
            If (Not (Me.GravarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GravarCompleted(Me, New GravarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base, which cancels the pending call registered under the same
            ' userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing short-circuits to False, so the constructor and the Url setter can call this
            ' before any URL is set.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws for a malformed or relative string, which would surface from the
            ' constructor or a Url assignment.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: localhost on port 1024 passes, localhost on port 443 fails, and a non-local
            ' host fails whatever its port.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' CPF and CNH are Long, so they travel as plain integers: leading zeros are not kept, and an
    ''' unset value is sent as 0 rather than left out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")>  _
    Public Class ObterRequest
        Inherits Request
        
        Private cPFField As Long
        
        Private cNHField As Long
        
        Public Property CPF() As Long
            Get
                Return Me.cPFField
            End Get
            Set
                Me.cPFField = value
            End Set
        End Property
        
        Public Property CNH() As Long
            Get
                Return Me.cNHField
            End Get
            Set
                Me.cNHField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The two XmlInclude entries let the serializer accept ObterRequest or GravarRequest where a
    ''' Request is declared. Every derived request sends these three base members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GravarRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterRequest))>  _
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
    ''' Nested record holding identity, address and phone data. DataNascimento is its only nullable
    ''' member, and Endereco and Telefones are references that may be Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")>  _
    Public Class Motorista
        
        ''' <summary>
        ''' Long like ObterRequest.CPF, so the value is numeric and has no leading zeros.
        ''' </summary>
        Private cPFField As Long
        
        Private nomeField As String
        
        Private cNHField As Long
        
        ''' <summary>
        ''' Declared as Nullable(Of Date) with IsNullable on its property, so an unknown date is
        ''' written as an xsi:nil element rather than as a default date.
        ''' </summary>
        Private dataNascimentoField As System.Nullable(Of Date)
        
        Private nomeDeSolteiraDaMaeField As String
        
        ''' <summary>
        ''' With no XmlElement IsNullable setting, a Nothing Endereco or Telefones is simply left
        ''' out of the XML.
        ''' </summary>
        Private enderecoField As Endereco
        
        Private telefonesField As Telefones
        
        Public Property CPF() As Long
            Get
                Return Me.cPFField
            End Get
            Set
                Me.cPFField = value
            End Set
        End Property
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        Public Property CNH() As Long
            Get
                Return Me.cNHField
            End Get
            Set
                Me.cNHField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataNascimento() As System.Nullable(Of Date)
            Get
                Return Me.dataNascimentoField
            End Get
            Set
                Me.dataNascimentoField = value
            End Set
        End Property
        
        Public Property NomeDeSolteiraDaMae() As String
            Get
                Return Me.nomeDeSolteiraDaMaeField
            End Get
            Set
                Me.nomeDeSolteiraDaMaeField = value
            End Set
        End Property
        
        Public Property Endereco() As Endereco
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        Public Property Telefones() As Telefones
            Get
                Return Me.telefonesField
            End Get
            Set
                Me.telefonesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Numero and CEP are strings, so formatting and any letters are kept exactly as given.
    ''' CodigoMunicipio is an Integer and is sent as 0 when unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Public Class Endereco
        
        Private bairroField As String
        
        Private ruaField As String
        
        Private numeroField As String
        
        Private complementoField As String
        
        Private cEPField As String
        
        Private codigoMunicipioField As Integer
        
        Public Property Bairro() As String
            Get
                Return Me.bairroField
            End Get
            Set
                Me.bairroField = value
            End Set
        End Property
        
        Public Property Rua() As String
            Get
                Return Me.ruaField
            End Get
            Set
                Me.ruaField = value
            End Set
        End Property
        
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
        
        Public Property Complemento() As String
            Get
                Return Me.complementoField
            End Get
            Set
                Me.complementoField = value
            End Set
        End Property
        
        Public Property CEP() As String
            Get
                Return Me.cEPField
            End Get
            Set
                Me.cEPField = value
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
    End Class
    
    ''' <summary>
    ''' Three separate phone slots; each can be Nothing and is then omitted from the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Public Class Telefones
        
        Private celularField As Telefone
        
        Private fixoField As Telefone
        
        Private faxField As Telefone
        
        Public Property Celular() As Telefone
            Get
                Return Me.celularField
            End Get
            Set
                Me.celularField = value
            End Set
        End Property
        
        Public Property Fixo() As Telefone
            Get
                Return Me.fixoField
            End Get
            Set
                Me.fixoField = value
            End Set
        End Property
        
        Public Property Fax() As Telefone
            Get
                Return Me.faxField
            End Get
            Set
                Me.faxField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' DDD and Numero are Integers, always serialized and 0 when unset. Numero is capped at
    ''' 2147483647, so a nine-digit value such as 999999999 fits but an eleven-digit value does not.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Public Class Telefone
        
        Private dDDField As Integer
        
        Private numeroField As Integer
        
        Public Property DDD() As Integer
            Get
                Return Me.dDDField
            End Get
            Set
                Me.dDDField = value
            End Set
        End Property
        
        Public Property Numero() As Integer
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Error detail referenced from Response.Excecao; it holds only a message.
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
    ''' Common envelope for ObterResponse and GravarResponse, registered through XmlInclude so
    ''' either can stand where a Response is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GravarResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterResponse))>  _
    Public MustInherit Class Response
        
        Private versaoField As Integer
        
        ''' <summary>
        ''' A Boolean rather than a nullable, so a response missing this element reads as False.
        ''' </summary>
        Private sucessoField As Boolean
        
        Private excecaoField As Excecao
        
        ''' <summary>
        ''' Nullable so a missing protocol value can be told apart from 0. Through its IsNullable
        ''' property, Nothing is written as an xsi:nil element.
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
    
End Namespace
