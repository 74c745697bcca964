' Receives one participant record from the service, together with an ErroResponse slot in the same
' reply. Numeric and boolean members are Nullable and paired with ...Specified flags, which the
' XmlSerializer sets True when it reads their elements. String members hold text, or Nothing when
' their elements are nil or absent. For IdParticipante, IdDmTipoPessoa, MunicipioCodigoIBGE and
' Ativo, a caller therefore sees three states: flag False when the element was missing, flag True
' with Nothing when it arrived as nil, or flag True with a value.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Entidade para retorno de dados de um participante
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ParticipanteResponse
        
        ''' <summary>
        ''' Nothing when the reply has no Erro element or marks it nil; test it before
        ''' dereferencing.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Nullable here, unlike CentroDeCustoResponse.IdCentroDeCusto, so a missing identifier
        ''' reads as Nothing rather than 0.
        ''' </summary>
        Private idParticipanteField As System.Nullable(Of Integer)
        
        Private idParticipanteFieldSpecified As Boolean
        
        ''' <summary>
        ''' An Integer code whose values are defined outside this class; no mapping to names exists
        ''' here.
        ''' </summary>
        Private idDmTipoPessoaField As System.Nullable(Of Integer)
        
        Private idDmTipoPessoaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nome and RazaoSocial are separate elements; the class does not choose between them based
        ''' on IdDmTipoPessoa.
        ''' </summary>
        Private nomeField As String
        
        Private razaoSocialField As String
        
        ''' <summary>
        ''' A plain String like BuscaParticipanteRequest.CPFCNPJ, so it can be copied into a search
        ''' request without conversion.
        ''' </summary>
        Private cPFCNPJField As String
        
        Private enderecoField As String
        
        Private bairroField As String
        
        Private cEPField As String
        
        ''' <summary>
        ''' The element name here is MunicipioCodigoIBGE, reversed relative to
        ''' MotoristaRequest.CodigoIBGEMunicipio, so moving the value between the types needs an
        ''' explicit assignment.
        ''' </summary>
        Private municipioCodigoIBGEField As System.Nullable(Of Integer)
        
        Private municipioCodigoIBGEFieldSpecified As Boolean
        
        ''' <summary>
        ''' RNTRC is Nothing when the element is absent or nil; nothing checks its content.
        ''' </summary>
        Private rNTRCField As String
        
        Private ativoField As System.Nullable(Of Boolean)
        
        Private ativoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Email, Telefone and TelefoneCelular are plain strings with no Specified flag, so absence
        ''' and nil both read back as Nothing.
        ''' </summary>
        Private emailField As String
        
        Private telefoneField As String
        
        Private telefoneCelularField As String
        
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
        Public Property IdParticipante() As System.Nullable(Of Integer)
            Get
                Return Me.idParticipanteField
            End Get
            Set
                Me.idParticipanteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore together with the name IdParticipanteSpecified is what links this flag to
        ''' IdParticipante; the serializer sets it while reading.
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdDmTipoPessoa() As System.Nullable(Of Integer)
            Get
                Return Me.idDmTipoPessoaField
            End Get
            Set
                Me.idDmTipoPessoaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdDmTipoPessoaSpecified() As Boolean
            Get
                Return Me.idDmTipoPessoaFieldSpecified
            End Get
            Set
                Me.idDmTipoPessoaFieldSpecified = value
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
        Public Property RazaoSocial() As String
            Get
                Return Me.razaoSocialField
            End Get
            Set
                Me.razaoSocialField = value
            End Set
        End Property
        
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
        ''' Sent only when MunicipioCodigoIBGESpecified is True if this object is ever serialized
        ''' back out.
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
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MunicipioCodigoIBGESpecified() As Boolean
            Get
                Return Me.municipioCodigoIBGEFieldSpecified
            End Get
            Set
                Me.municipioCodigoIBGEFieldSpecified = value
            End Set
        End Property
        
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
        ''' Ativo has three states; a Nothing value means unknown, not False.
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
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AtivoSpecified() As Boolean
            Get
                Return Me.ativoFieldSpecified
            End Get
            Set
                Me.ativoFieldSpecified = value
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

End Namespace
