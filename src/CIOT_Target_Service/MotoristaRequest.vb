' Models a driver registration sent to the service: an operation code, CPFCNPJTransportador, the
' driver's identifier and personal data, address, municipality code, bank account details and
' active state. Each member is a private field behind a pass-through property, so no value is
' validated, trimmed or formatted before the XmlSerializer writes it. The six value-typed members
' (Instrucao, IdMotorista, DataNascimento, CodigoIBGEMunicipio, FlagContaPoupanca and Ativo) each
' have a ...Specified flag that must be True for the element to appear. Every string member is
' written on every serialization, as a nil element when Nothing.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Entidade para manutenção do cadastro de uma motorista da transportadora
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class MotoristaRequest
        
        ''' <summary>
        ''' Operation selector with the same shape as CentroDeCustoRequest.Instrucao: a plain
        ''' Integer with no range check, defaulting to 0 and written only when InstrucaoSpecified is
        ''' True.
        ''' </summary>
        Private instrucaoField As Integer
        
        Private instrucaoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Held as a String, so any digits keep their leading zeros; no format, length or
        ''' check-digit test happens in this class.
        ''' </summary>
        Private cPFCNPJTransportadorField As String
        
        ''' <summary>
        ''' Nullable identifier with a Specified partner: leave the flag False to omit the element,
        ''' or set it True with Nothing to send an explicit nil.
        ''' </summary>
        Private idMotoristaField As System.Nullable(Of Integer)
        
        Private idMotoristaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nome and Sobrenome are separate elements; nothing here joins, splits or trims them.
        ''' </summary>
        Private nomeField As String
        
        Private sobrenomeField As String
        
        ''' <summary>
        ''' Free text like CPFCNPJTransportador; an empty string becomes an empty element, while
        ''' Nothing becomes a nil element, and the two are different payloads.
        ''' </summary>
        Private cPFField As String
        
        ''' <summary>
        ''' NumeroRG and OrgaoEmissorRg are independent strings; the class does not require one when
        ''' the other is set.
        ''' </summary>
        Private numeroRGField As String
        
        Private orgaoEmissorRgField As String
        
        ''' <summary>
        ''' Sent only when DataNascimentoSpecified is set; the DataNascimento property notes how the
        ''' value is written.
        ''' </summary>
        Private dataNascimentoField As System.Nullable(Of Date)
        
        Private dataNascimentoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Sexo and EstadoCivil are free-form strings; no enumeration restricts the codes accepted
        ''' by this class.
        ''' </summary>
        Private sexoField As String
        
        Private estadoCivilField As String
        
        Private nomePaiField As String
        
        Private nomeMaeField As String
        
        ''' <summary>
        ''' Email and both phone fields are passed through without validation or formatting.
        ''' </summary>
        Private emailField As String
        
        Private telefoneField As String
        
        Private telefoneCelularField As String
        
        Private nacionalidadeField As String
        
        ''' <summary>
        ''' Street, number and complement travel as three strings; because NumeroEndereco is a
        ''' String, non-numeric numbering fits.
        ''' </summary>
        Private enderecoField As String
        
        Private numeroEnderecoField As String
        
        Private enderecoComplementoField As String
        
        ''' <summary>
        ''' CEP is a String, so whether it carries punctuation is up to the caller; nothing here
        ''' normalizes it.
        ''' </summary>
        Private cEPField As String
        
        Private bairroField As String
        
        ''' <summary>
        ''' Municipality code as a Nullable Integer: being numeric, it cannot keep leading zeros,
        ''' and it reaches the XML only when CodigoIBGEMunicipioSpecified is True.
        ''' </summary>
        Private codigoIBGEMunicipioField As System.Nullable(Of Integer)
        
        Private codigoIBGEMunicipioFieldSpecified As Boolean
        
        ''' <summary>
        ''' Bank, branch, branch digit, account and account digit are five independent strings; no
        ''' check digit is computed or verified here.
        ''' </summary>
        Private codigoBancoField As String
        
        Private codigoAgenciaField As String
        
        Private digitoAgenciaField As String
        
        Private contaCorrenteField As String
        
        Private digitoContaCorrenteField As String
        
        ''' <summary>
        ''' FlagContaPoupanca and FlagContaPoupancaSpecified must both be set, or the element is
        ''' left out.
        ''' </summary>
        Private flagContaPoupancaField As System.Nullable(Of Boolean)
        
        Private flagContaPoupancaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written on every serialization, nil if Nothing, whatever FlagContaPoupanca holds;
        ''' nothing here ties the two together.
        ''' </summary>
        Private variacaoContaPoupancaField As String
        
        ''' <summary>
        ''' Three wire outcomes: AtivoSpecified False sends nothing, True with Nothing sends nil,
        ''' and True with False sends an explicit false.
        ''' </summary>
        Private ativoField As System.Nullable(Of Boolean)
        
        Private ativoFieldSpecified As Boolean
        
        Public Property Instrucao() As Integer
            Get
                Return Me.instrucaoField
            End Get
            Set
                Me.instrucaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML; the serializer finds it only by the name
        ''' InstrucaoSpecified, so renaming either member silently loses the control over omission.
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
        ''' IsNullable makes a Nothing value appear as an element marked nil instead of being
        ''' omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPFCNPJTransportador() As String
            Get
                Return Me.cPFCNPJTransportadorField
            End Get
            Set
                Me.cPFCNPJTransportadorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Example: IdMotorista = 12 with IdMotoristaSpecified False sends no identifier; setting
        ''' the flag True sends 12.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdMotorista() As System.Nullable(Of Integer)
            Get
                Return Me.idMotoristaField
            End Get
            Set
                Me.idMotoristaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdMotoristaSpecified() As Boolean
            Get
                Return Me.idMotoristaFieldSpecified
            End Get
            Set
                Me.idMotoristaFieldSpecified = value
            End Set
        End Property
        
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
        Public Property Sobrenome() As String
            Get
                Return Me.sobrenomeField
            End Get
            Set
                Me.sobrenomeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' CPF has no Specified flag, so it appears in every serialized request, even when unset.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPF() As String
            Get
                Return Me.cPFField
            End Get
            Set
                Me.cPFField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroRG() As String
            Get
                Return Me.numeroRGField
            End Get
            Set
                Me.numeroRGField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OrgaoEmissorRg() As String
            Get
                Return Me.orgaoEmissorRgField
            End Get
            Set
                Me.orgaoEmissorRgField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer writes a Date as xs:dateTime, so a date-only value still carries a
        ''' midnight time part. The value's Kind decides whether a zone offset or Z is appended, so
        ''' a Local value's text depends on the machine's time zone.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataNascimento() As System.Nullable(Of Date)
            Get
                Return Me.dataNascimentoField
            End Get
            Set
                Me.dataNascimentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flag True with DataNascimento Nothing produces a nil element; flag False produces no
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataNascimentoSpecified() As Boolean
            Get
                Return Me.dataNascimentoFieldSpecified
            End Get
            Set
                Me.dataNascimentoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Sexo() As String
            Get
                Return Me.sexoField
            End Get
            Set
                Me.sexoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property EstadoCivil() As String
            Get
                Return Me.estadoCivilField
            End Get
            Set
                Me.estadoCivilField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NomePai() As String
            Get
                Return Me.nomePaiField
            End Get
            Set
                Me.nomePaiField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NomeMae() As String
            Get
                Return Me.nomeMaeField
            End Get
            Set
                Me.nomeMaeField = value
            End Set
        End Property
        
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
        ''' Telefone and TelefoneCelular are distinct elements; filling only one leaves the other as
        ''' a nil element.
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Nacionalidade() As String
            Get
                Return Me.nacionalidadeField
            End Get
            Set
                Me.nacionalidadeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Endereco is sent verbatim; the number and complement are not parsed out of it.
        ''' </summary>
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
        Public Property NumeroEndereco() As String
            Get
                Return Me.numeroEnderecoField
            End Get
            Set
                Me.numeroEnderecoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property EnderecoComplemento() As String
            Get
                Return Me.enderecoComplementoField
            End Get
            Set
                Me.enderecoComplementoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CEP() As String
            Get
                Return Me.cEPField
            End Get
            Set
                Me.cEPField = value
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
        ''' The name here is CodigoIBGEMunicipio, while ParticipanteResponse uses
        ''' MunicipioCodigoIBGE for its own value, so copying between the two types needs explicit
        ''' code.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoIBGEMunicipio() As System.Nullable(Of Integer)
            Get
                Return Me.codigoIBGEMunicipioField
            End Get
            Set
                Me.codigoIBGEMunicipioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' On deserialization the serializer sets this True when it reads the element, so a
        ''' round-tripped instance shows which optional values it actually carried.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoIBGEMunicipioSpecified() As Boolean
            Get
                Return Me.codigoIBGEMunicipioFieldSpecified
            End Get
            Set
                Me.codigoIBGEMunicipioFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoBanco() As String
            Get
                Return Me.codigoBancoField
            End Get
            Set
                Me.codigoBancoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoAgencia() As String
            Get
                Return Me.codigoAgenciaField
            End Get
            Set
                Me.codigoAgenciaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DigitoAgencia and DigitoContaCorrente are Strings, so a non-digit check character fits.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DigitoAgencia() As String
            Get
                Return Me.digitoAgenciaField
            End Get
            Set
                Me.digitoAgenciaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ContaCorrente() As String
            Get
                Return Me.contaCorrenteField
            End Get
            Set
                Me.contaCorrenteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DigitoContaCorrente() As String
            Get
                Return Me.digitoContaCorrenteField
            End Get
            Set
                Me.digitoContaCorrenteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FlagContaPoupanca() As System.Nullable(Of Boolean)
            Get
                Return Me.flagContaPoupancaField
            End Get
            Set
                Me.flagContaPoupancaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' If this stays False while FlagContaPoupanca holds True, no flag is sent at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FlagContaPoupancaSpecified() As Boolean
            Get
                Return Me.flagContaPoupancaFieldSpecified
            End Get
            Set
                Me.flagContaPoupancaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property VariacaoContaPoupanca() As String
            Get
                Return Me.variacaoContaPoupancaField
            End Get
            Set
                Me.variacaoContaPoupancaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Ativo() As System.Nullable(Of Boolean)
            Get
                Return Me.ativoField
            End Get
            Set
                Me.ativoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AtivoSpecified() As Boolean
            Get
                Return Me.ativoFieldSpecified
            End Get
            Set
                Me.ativoFieldSpecified = value
            End Set
        End Property
    End Class

End Namespace
