' Data contracts and async completion arguments for a SOAP web service client built on
' System.Web.Services and XmlSerializer. ParticipanteRequest carries participant data out to the
' service. GeraTokenParaAcessoResponse and InformacaoServicoResponse carry data back, each next to
' an ErroResponse member that the caller inspects. For value-typed members, each data class pairs
' the value with an XmlIgnore'd Boolean "Specified" property, which the serializer reads to decide
' whether the element is written and sets when the element is read back. The CompletedEventArgs
' classes receive the object array produced when an asynchronous call finishes, and expose its
' first item through a typed Result that rethrows failures and cancellations.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    ''' <summary>
    ''' Request body for the participant register/update call. The XmlType namespace qualifies every
    ''' element the serializer writes for this type, so it must match the namespace the service
    ''' expects, or the service will not recognise the elements. Value-typed members are written
    ''' only when their companion Specified flag is True. String members have no flag and, being
    ''' nillable, are written even when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ParticipanteRequest
        
        Inherits Object
        
        ''' <summary>
        ''' Plain Integer, so it defaults to 0 and can never be Nothing. Whether it reaches the wire
        ''' depends only on instrucaoFieldSpecified, not on its value.
        ''' </summary>
        Private instrucaoField As Integer
        
        ''' <summary>
        ''' Defaults to False. If a caller sets Instrucao but leaves this flag unset, the value is
        ''' silently left out of the request.
        ''' </summary>
        Private instrucaoFieldSpecified As Boolean
        
        ''' <summary>
        ''' A Nullable plus a Specified flag gives three outgoing states: element omitted (flag
        ''' False), element written as xsi:nil (flag True, value Nothing), and element written with
        ''' a number (flag True, value set).
        ''' </summary>
        Private idParticipanteField As System.Nullable(Of Integer)
        
        Private idParticipanteFieldSpecified As Boolean
        
        Private idDmTipoPessoaField As System.Nullable(Of Integer)
        
        Private idDmTipoPessoaFieldSpecified As Boolean
        
        ''' <summary>
        ''' String members from here to the end of the class have no Specified companion. Their
        ''' properties are marked IsNullable, so a Nothing value is still written as an explicit nil
        ''' element rather than left out.
        ''' </summary>
        Private nomeField As String
        
        Private razaoSocialField As String
        
        ''' <summary>
        ''' Kept as text, so leading zeros and any punctuation the caller includes are sent exactly
        ''' as given. Nothing in this class checks the format.
        ''' </summary>
        Private cPFCNPJField As String
        
        Private enderecoField As String
        
        Private bairroField As String
        
        ''' <summary>
        ''' Also kept as text, so a leading zero survives serialization; an Integer would lose it.
        ''' </summary>
        Private cEPField As String
        
        ''' <summary>
        ''' Nullable Integer with its own Specified flag. It follows the same three-state rule as
        ''' idParticipanteField.
        ''' </summary>
        Private municipioCodigoIBGEField As System.Nullable(Of Integer)
        
        Private municipioCodigoIBGEFieldSpecified As Boolean
        
        Private rNTRCField As String
        
        ''' <summary>
        ''' Nullable Boolean, so together with its flag it can be omitted, nil, True or False on the
        ''' wire.
        ''' </summary>
        Private ativoField As System.Nullable(Of Boolean)
        
        Private ativoFieldSpecified As Boolean
        
        Private emailField As String
        
        Private telefoneField As String
        
        Private telefoneCelularField As String
        
        ''' <summary>
        ''' No XmlElement attribute, so it is serialized under the default element name and is not
        ''' nillable. Being a value type, it has no nil form anyway.
        ''' </summary>
        Public Property Instrucao() As Integer
            Get
                Return Me.instrucaoField
            End Get
            Set
                Me.instrucaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself off the wire. XmlSerializer still reads it by name when
        ''' writing Instrucao, and sets it to True when an Instrucao element is present on input.
        ''' For example, setting Instrucao = 2 with this flag still False produces no Instrucao
        ''' element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property InstrucaoSpecified() As Boolean
            Get
                Return Me.instrucaoFieldSpecified
            End Get
            Set
                Me.instrucaoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable:=true lets Nothing travel as xsi:nil. For example, Nothing with
        ''' IdParticipanteSpecified = True writes a nil element, while any value with the flag False
        ''' writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdParticipante() As System.Nullable(Of Integer)
            Get
                Return Me.idParticipanteField
            End Get
            Set
                Me.idParticipanteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Must be set to True alongside IdParticipante for the identifier to be sent. Otherwise
        ''' the service receives the request without that element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdParticipanteSpecified() As Boolean
            Get
                Return Me.idParticipanteFieldSpecified
            End Get
            Set
                Me.idParticipanteFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same Nullable-plus-flag arrangement as IdParticipante. The value is passed through
        ''' untouched, with no range check here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdDmTipoPessoa() As System.Nullable(Of Integer)
            Get
                Return Me.idDmTipoPessoaField
            End Get
            Set
                Me.idDmTipoPessoaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gates IdDmTipoPessoa in the same way the other Specified flags gate their values. It is
        ''' False until the caller sets it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdDmTipoPessoaSpecified() As Boolean
            Get
                Return Me.idDmTipoPessoaFieldSpecified
            End Get
            Set
                Me.idDmTipoPessoaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' String with IsNullable:=true. Leaving it Nothing sends an explicit nil element, which
        ''' the service may treat differently from an absent one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property RazaoSocial() As String
            Get
                Return Me.razaoSocialField
            End Get
            Set
                Me.razaoSocialField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is passed through as given; any digit-only or formatted form is decided by the
        ''' caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPFCNPJ() As String
            Get
                Return Me.cPFCNPJField
            End Get
            Set
                Me.cPFCNPJField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Endereco() As String
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Bairro() As String
            Get
                Return Me.bairroField
            End Get
            Set
                Me.bairroField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nillable text. An empty string is written as an empty element, while Nothing is written
        ''' as nil; the two are distinct on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CEP() As String
            Get
                Return Me.cEPField
            End Get
            Set
                Me.cEPField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Both this value and MunicipioCodigoIBGESpecified must be set for a municipality code to
        ''' be sent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioCodigoIBGE() As System.Nullable(Of Integer)
            Get
                Return Me.municipioCodigoIBGEField
            End Get
            Set
                Me.municipioCodigoIBGEField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gate for MunicipioCodigoIBGE. When it is False, the element is left out whatever the
        ''' value holds.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MunicipioCodigoIBGESpecified() As Boolean
            Get
                Return Me.municipioCodigoIBGEFieldSpecified
            End Get
            Set
                Me.municipioCodigoIBGEFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nillable string with no Specified companion, so it is always emitted, as nil when
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property RNTRC() As String
            Get
                Return Me.rNTRCField
            End Get
            Set
                Me.rNTRCField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nullable Boolean, so callers can send True, False, nil, or, with AtivoSpecified False,
        ''' no element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Ativo() As System.Nullable(Of Boolean)
            Get
                Return Me.ativoField
            End Get
            Set
                Me.ativoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gate for Ativo. False by default, so a freshly built request carries no Ativo element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AtivoSpecified() As Boolean
            Get
                Return Me.ativoFieldSpecified
            End Get
            Set
                Me.ativoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nillable free text. No format check happens here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nillable string passed through unchanged; the same rule applies to TelefoneCelular
        ''' below.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Telefone() As String
            Get
                Return Me.telefoneField
            End Get
            Set
                Me.telefoneField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TelefoneCelular() As String
            Get
                Return Me.telefoneCelularField
            End Get
            Set
                Me.telefoneCelularField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of the access-token call. Erro and Token are reference types that may come back
    ''' nil. DataValidade is a plain Date whose presence is reported only through
    ''' DataValidadeSpecified.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class GeraTokenParaAcessoResponse
        
        Inherits Object
        
        ''' <summary>
        ''' ErroResponse, whose members are defined elsewhere. It is nillable, so a successful reply
        ''' can leave it Nothing; callers should test it before reading the token.
        ''' </summary>
        Private erroField As ErroResponse
        
        Private tokenField As String
        
        ''' <summary>
        ''' Non-nullable Date. When the element is absent it keeps Date.MinValue, which is why the
        ''' Specified flag below exists.
        ''' </summary>
        Private dataValidadeField As Date
        
        Private dataValidadeFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No IsNullable here because Date is a value type. Absence can only be detected through
        ''' DataValidadeSpecified.
        ''' </summary>
        Public Property DataValidade() As Date
            Get
                Return Me.dataValidadeField
            End Get
            Set
                Me.dataValidadeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set to True by the deserializer when a DataValidade element arrives. For example, a
        ''' reply without that element leaves this False and DataValidade at 01/01/0001, which must
        ''' not be read as an expiry.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataValidadeSpecified() As Boolean
            Get
                Return Me.dataValidadeFieldSpecified
            End Get
            Set
                Me.dataValidadeFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of the service-information call. It pairs an ErroResponse with a response
    ''' timestamp, a status, a version string and an optional maintenance date. Each value-typed
    ''' member carries a Specified flag telling whether the reply contained it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class InformacaoServicoResponse
        
        Inherits Object
        
        ''' <summary>
        ''' Nillable ErroResponse, Nothing when the reply carries no error element. Check it before
        ''' trusting the other members.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Plain Date, so an absent element leaves Date.MinValue. dataHoraRespostaFieldSpecified
        ''' tells the two cases apart.
        ''' </summary>
        Private dataHoraRespostaField As Date
        
        Private dataHoraRespostaFieldSpecified As Boolean
        
        ''' <summary>
        ''' StatusServico is an enumeration; XmlSerializer maps its text to a member by name. A text
        ''' value that matches no member makes deserialization of the reply fail.
        ''' </summary>
        Private statusField As StatusServico
        
        Private statusFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nillable text returned by the service, stored as received and never parsed here.
        ''' </summary>
        Private versaoField As String
        
        ''' <summary>
        ''' Both Nullable and Specified. An absent element leaves the flag False and the value
        ''' Nothing.
        ''' </summary>
        Private manutencaoProgramadaField As System.Nullable(Of Date)
        
        Private manutencaoProgramadaFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Non-nillable Date element. Read DataHoraRespostaSpecified before using it.
        ''' </summary>
        Public Property DataHoraResposta() As Date
            Get
                Return Me.dataHoraRespostaField
            End Get
            Set
                Me.dataHoraRespostaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' True only when the reply contained a DataHoraResposta element. Otherwise
        ''' DataHoraResposta holds its default.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataHoraRespostaSpecified() As Boolean
            Get
                Return Me.dataHoraRespostaFieldSpecified
            End Get
            Set
                Me.dataHoraRespostaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' An enum defaults to its zero-valued member when the element is missing. StatusSpecified
        ''' is the only way to know the status was actually sent.
        ''' </summary>
        Public Property Status() As StatusServico
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gate for Status. When it is False, the Status value is just the enum default, not
        ''' something the service reported.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property StatusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                Me.statusFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Versao() As String
            Get
                Return Me.versaoField
            End Get
            Set
                Me.versaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nullable Date marked nillable, so a nil element and an absent one both leave the value
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ManutencaoProgramada() As System.Nullable(Of Date)
            Get
                Return Me.manutencaoProgramadaField
            End Get
            Set
                Me.manutencaoProgramadaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reports whether a ManutencaoProgramada element was read. It is False when the reply
        ''' omitted it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ManutencaoProgramadaSpecified() As Boolean
            Get
                Return Me.manutencaoProgramadaFieldSpecified
            End Get
            Set
                Me.manutencaoProgramadaFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of the asynchronous service-information call to its Completed handler.
    ''' It follows the AsyncCompletedEventArgs pattern repeated by every event-args class below:
    ''' error, cancellation and user state go to the base class, and the raw result array is kept
    ''' here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterInformacaoServicoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The object array handed over when the asynchronous call completes. Element 0 holds the
        ''' call's return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in the same assembly can build these arguments. Handlers receive
        ''' them ready-made.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class stores the exception and cancel flag that RaiseExceptionIfNecessary
            ' checks later.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As InformacaoServicoResponse
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping Error if it failed. Reading Result after a
                ' failure therefore throws instead of returning stale data, so check Error and
                ' Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' CType returns Nothing if element 0 is Nothing, and throws InvalidCastException
                ' if it holds another type.
                Return CType(Me.results(0),InformacaoServicoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the token call. Result yields the GeraTokenParaAcessoResponse
    ''' defined above, whose DataValidadeSpecified must still be checked.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GerarTokenParaAcessoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GeraTokenParaAcessoResponse
            Get
                ' Rethrows a failure or cancellation before the cast below is attempted.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GeraTokenParaAcessoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the participant register/update call, the one whose request body is
    ''' ParticipanteResponse's counterpart, ParticipanteRequest above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarParticipanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed view of results(0). Reading it after an error or cancellation throws.
        ''' </summary>
        Public ReadOnly Property Result() As ParticipanteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ParticipanteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the participant search. Result is a paged-result type, so a handler
    ''' gets a page of matches rather than a single record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarParticipanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoParticipanteResponse
            Get
                ' The same guard as the other Result getters: the failure surfaces here as an
                ' exception if the call did not succeed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoParticipanteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the cost-centre register/update call, exposing
    ''' CentroDeCustoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarCentroDeCustoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Cast of element 0 to CentroDeCustoResponse, performed only after the error and
        ''' cancellation check.
        ''' </summary>
        Public ReadOnly Property Result() As CentroDeCustoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CentroDeCustoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the cost-centre search, returning a paged-result response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarCentroDeCustoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoCentroDeCustoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoCentroDeCustoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the driver register/update call, exposing MotoristaResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarMotoristaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws on error or cancellation, otherwise returns results(0) cast to MotoristaResponse.
        ''' </summary>
        Public ReadOnly Property Result() As MotoristaResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),MotoristaResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the driver search, returning a paged-result response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarMotoristaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoMotoristaResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoMotoristaResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the carrier register/update call, exposing TransportadorResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarTransportadorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As TransportadorResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),TransportadorResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the carrier search. Unlike the other searches it returns
    ''' TransportadorResponse, the same type as the register/update call above, not a paged type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarTransportadorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same cast and guard as CadastrarAtualizarTransportadorCompletedEventArgs.Result, so
        ''' handlers for both calls can share code that reads TransportadorResponse.
        ''' </summary>
        Public ReadOnly Property Result() As TransportadorResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),TransportadorResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the standalone card payment call, exposing
    ''' PagamentoAvulsoCartaoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RealizarPagamentoAvulsoCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Rethrows a stored failure, then casts element 0 to PagamentoAvulsoCartaoResponse.
        ''' </summary>
        Public ReadOnly Property Result() As PagamentoAvulsoCartaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PagamentoAvulsoCartaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the standalone card payment search, returning a paged-result
    ''' response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarPagamentoAvulsoCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the standalone fuel card payment call, exposing
    ''' CombustivelAvulsoCartaoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RealizarPagamentoCombustivelAvulsoCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The error and cancellation check happens on every read, not once, so repeated reads
        ''' after a failure keep throwing.
        ''' </summary>
        Public ReadOnly Property Result() As CombustivelAvulsoCartaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CombustivelAvulsoCartaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the standalone fuel card payment search, returning a paged-result
    ''' response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarCombustivelAvulsoCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the toll-voucher purchase search, returning a paged-result
    ''' response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarCompraValePedagioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoBuscaCompraValePedagioResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoBuscaCompraValePedagioResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation register/update call, exposing
    ''' OperacaoTransporteResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Guarded cast of results(0) to OperacaoTransporteResponse.
        ''' </summary>
        Public ReadOnly Property Result() As OperacaoTransporteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),OperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation search, returning a paged-result response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultadoPaginadoOperacaoTransporteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoPaginadoOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation rectification call, exposing
    ''' RetificacaoOperacaoTransporteResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetificarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As RetificacaoOperacaoTransporteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RetificacaoOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation finalisation call, exposing
    ''' FinalizacaoOperacaoTransporteResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FinalizarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws if the finalisation call failed or was cancelled; otherwise returns its typed
        ''' response, possibly Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As FinalizacaoOperacaoTransporteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),FinalizacaoOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the call that registers or updates settlement data of a transport
    ''' operation, exposing CadastroAtualizacaoDadosQuitacaoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CadastroAtualizacaoDadosQuitacaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CadastroAtualizacaoDadosQuitacaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the settlement-details query, exposing DetalhesQuitacaoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterDetalhesQuitacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DetalhesQuitacaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DetalhesQuitacaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation declaration call, exposing
    ''' DeclaracaoOperacaoTransporteResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeclararOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same guard-then-cast sequence as the other Result getters, for
        ''' DeclaracaoOperacaoTransporteResponse.
        ''' </summary>
        Public ReadOnly Property Result() As DeclaracaoOperacaoTransporteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeclaracaoOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the single-instalment payment call, exposing
    ''' PagamentoParcelaIndividualResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PagarParcelaIndividualCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PagamentoParcelaIndividualResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PagamentoParcelaIndividualResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for registering an additional instalment, exposing
    ''' ParcelaAdicionalResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RegistrarParcelaAdicionalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ParcelaAdicionalResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ParcelaAdicionalResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the card-information query, exposing InformacaoCartaoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterInformacaoCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As InformacaoCartaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),InformacaoCartaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the card association/replacement call, exposing
    ''' AssociacaoSubstituicaoCartaoResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AssociarSubstituirCartaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Rethrows the stored failure, then casts element 0 to
        ''' AssociacaoSubstituicaoCartaoResponse.
        ''' </summary>
        Public ReadOnly Property Result() As AssociacaoSubstituicaoCartaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AssociacaoSubstituicaoCartaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation cancellation call, exposing
    ''' CancelamentoOperacaoResponse. A Cancelled flag here refers to the asynchronous call itself,
    ''' not to the operation being cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws InvalidOperationException if the asynchronous request itself was cancelled, even
        ''' though the service call is a cancellation.
        ''' </summary>
        Public ReadOnly Property Result() As CancelamentoOperacaoResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CancelamentoOperacaoResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the transport-operation closing call, exposing
    ''' EncerramentoOperacaoTransporteResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EncerrarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Last of the typed Result getters. It checks the base-class state first, then casts
        ''' results(0) to EncerramentoOperacaoTransporteResponse.
        ''' </summary>
        Public ReadOnly Property Result() As EncerramentoOperacaoTransporteResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),EncerramentoOperacaoTransporteResponse)
            End Get
        End Property
    End Class
End Namespace
