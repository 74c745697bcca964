' Holds the data classes that XmlSerializer maps to and from the XML messages of a SOAP web
' service client. Each public property becomes one child element named after it, and each class's
' XmlType attribute fixes the XML type name and namespace. OperacaoTransporte is the largest
' aggregate: it nests its Cancelamento and Encerramento states, arrays of Viagem3, Pagamento4 and
' Veiculo2 items, an Impostos block and the parties, where Contratante extends the shared Pessoa
' shape. Response is an abstract base with Versao, Sucesso, Excecao and ProtocoloServico, and each
' reply class here inherits it and adds its own result fields. Every accessor only reads or writes
' its backing field, so the wire rules come entirely from the attributes and the field types.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", TypeName:="ToleranciaDePerdaDeMercadoria")>  _
    Partial Public Class ToleranciaDePerdaDeMercadoria1
        
        ''' <summary>
        ''' Backing field for Tipo. As an enum it is always written, using the member's XML name,
        ''' and an instance built without setting it holds the enum's zero-valued default rather
        ''' than being left out of the XML.
        ''' </summary>
        Private tipoField As TipoToleranciaDePerdaDeMercadoria1
        
        ''' <summary>
        ''' A plain Decimal, so it is always written and an unset instance sends 0. XmlSerializer
        ''' formats it with the invariant culture, so 2.5 goes out as 2.5 even on a machine whose
        ''' locale uses a comma as the decimal separator.
        ''' </summary>
        Private valorField As Decimal
        
        ''' <summary>
        ''' The XmlType attribute gives this class a different XML type name from its class name, so
        ''' the XML shows the TypeName value, not the trailing 1.
        ''' </summary>
        Public Property Tipo() As TipoToleranciaDePerdaDeMercadoria1
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects", TypeName:="Viagem")>  _
    Partial Public Class Viagem3
        
        ''' <summary>
        ''' Strings here are not marked IsNullable, so a Nothing value leaves the element out of the
        ''' XML entirely, while an empty string still writes an empty element.
        ''' </summary>
        Private documentoViagemField As String
        
        ''' <summary>
        ''' Municipality codes are plain Integers, so each is always written and defaults to 0 when
        ''' a trip is built without them. The same holds for the destination code below.
        ''' </summary>
        Private codigoMunicipioOrigemField As Integer
        
        Private codigoMunicipioDestinoField As Integer
        
        ''' <summary>
        ''' Nested reference objects such as Valores and InformacoesBancarias are written as child
        ''' elements holding their own members, and are omitted when Nothing.
        ''' </summary>
        Private valoresField As ViagemValores
        
        ''' <summary>
        ''' Enum-typed, so it is always written, using the XML name of whichever member it holds.
        ''' That includes the zero-valued default when it is never set.
        ''' </summary>
        Private tipoPagamentoField As TipoPagamento2
        
        Private informacoesBancariasField As InformacoesBancarias
        
        ''' <summary>
        ''' XmlSerializer writes this array as a NotasFiscais wrapper element with one child per
        ''' item. A Nothing array omits the wrapper, while an empty array writes an empty wrapper.
        ''' </summary>
        Private notasFiscaisField() As NotaFiscal6
        
        ''' <summary>
        ''' Unlike the nullable dates in other classes, this Date is never absent: an unset value is
        ''' Date.MinValue and is serialized as that. Its Kind decides whether an offset is written:
        ''' Unspecified carries none, Local carries the machine's offset.
        ''' </summary>
        Private dataRegistroField As Date
        
        Public Property DocumentoViagem() As String
            Get
                Return Me.documentoViagemField
            End Get
            Set
                Me.documentoViagemField = value
            End Set
        End Property
        
        Public Property CodigoMunicipioOrigem() As Integer
            Get
                Return Me.codigoMunicipioOrigemField
            End Get
            Set
                Me.codigoMunicipioOrigemField = value
            End Set
        End Property
        
        Public Property CodigoMunicipioDestino() As Integer
            Get
                Return Me.codigoMunicipioDestinoField
            End Get
            Set
                Me.codigoMunicipioDestinoField = value
            End Set
        End Property
        
        Public Property Valores() As ViagemValores
            Get
                Return Me.valoresField
            End Get
            Set
                Me.valoresField = value
            End Set
        End Property
        
        Public Property TipoPagamento() As TipoPagamento2
            Get
                Return Me.tipoPagamentoField
            End Get
            Set
                Me.tipoPagamentoField = value
            End Set
        End Property
        
        Public Property InformacoesBancarias() As InformacoesBancarias
            Get
                Return Me.informacoesBancariasField
            End Get
            Set
                Me.informacoesBancariasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The getter hands out the stored array itself, not a copy, so replacing an element
        ''' through the returned array changes this trip's data.
        ''' </summary>
        Public Property NotasFiscais() As NotaFiscal6()
            Get
                Return Me.notasFiscaisField
            End Get
            Set
                Me.notasFiscaisField = value
            End Set
        End Property
        
        Public Property DataRegistro() As Date
            Get
                Return Me.dataRegistroField
            End Get
            Set
                Me.dataRegistroField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Partial Public Class Encerramento
        
        ''' <summary>
        ''' A plain Boolean, so it is always written, and a newly built Encerramento reports False
        ''' until it is set.
        ''' </summary>
        Private estaEncerradoField As Boolean
        
        ''' <summary>
        ''' Stored as a nullable Date so that the absence of a date can be represented at all; see
        ''' the IsNullable attribute on Data for how that absence is written.
        ''' </summary>
        Private dataField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' A Nothing protocol is omitted from the XML rather than written as nil, because only Data
        ''' in this class carries IsNullable.
        ''' </summary>
        Private protocoloField As String
        
        Public Property EstaEncerrado() As Boolean
            Get
                Return Me.estaEncerradoField
            End Get
            Set
                Me.estaEncerradoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable:=true makes XmlSerializer write an element marked xsi:nil when Data is
        ''' Nothing, instead of dropping it. Reading such an element back leaves Data as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Data() As System.Nullable(Of Date)
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property
        
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Partial Public Class Cancelamento
        
        ''' <summary>
        ''' Mirrors Encerramento: an always-written flag, a nil-able date and an optional protocol,
        ''' plus a Motivo text. The class itself keeps no rule linking the flag to the date.
        ''' </summary>
        Private estaCanceladoField As Boolean
        
        ''' <summary>
        ''' Nothing here is written as an xsi:nil element through the IsNullable attribute on Data,
        ''' so the receiver always sees a Data element, possibly empty.
        ''' </summary>
        Private dataField As System.Nullable(Of Date)
        
        Private protocoloField As String
        
        ''' <summary>
        ''' Optional free text, omitted when Nothing, like the other plain strings in this file.
        ''' </summary>
        Private motivoField As String
        
        Public Property EstaCancelado() As Boolean
            Get
                Return Me.estaCanceladoField
            End Get
            Set
                Me.estaCanceladoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Data() As System.Nullable(Of Date)
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property
        
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
        
        Public Property Motivo() As String
            Get
                Return Me.motivoField
            End Get
            Set
                Me.motivoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Partial Public Class OperacaoTransporte
        
        ''' <summary>
        ''' Cancelamento and Encerramento are nested child objects, each omitted when Nothing. Code
        ''' reading an OperacaoTransporte must check them for Nothing before reading EstaCancelado
        ''' or EstaEncerrado.
        ''' </summary>
        Private cancelamentoField As Cancelamento
        
        Private encerramentoField As Encerramento
        
        ''' <summary>
        ''' The operation's identifier as text. Several reply classes below carry a property of the
        ''' same name and type.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Enum-typed, so it is always written; an instance built without it sends the enum's
        ''' zero-valued default.
        ''' </summary>
        Private tipoViagemField As TipoViagem1
        
        ''' <summary>
        ''' A Long, always written and 0 when unset. Long holds values up to 9223372036854775807.
        ''' </summary>
        Private transacaoField As Long
        
        ''' <summary>
        ''' Kept as a number, so leading zeros are not part of the value. For example, a 14-digit
        ''' identifier starting with 0 is held and written as a 13-digit number, so any zero-padding
        ''' for display must be done by the consumer.
        ''' </summary>
        Private matrizCNPJField As Long
        
        ''' <summary>
        ''' Nullable with IsNullable, so an absent branch CNPJ goes out as a nil element, while
        ''' MatrizCNPJ above is always sent as a number.
        ''' </summary>
        Private filialCNPJField As System.Nullable(Of Long)
        
        Private idOperacaoClienteField As String
        
        ''' <summary>
        ''' DataRegistro is a plain Date, so it is always present and is Date.MinValue if never set.
        ''' </summary>
        Private dataRegistroField As Date
        
        ''' <summary>
        ''' DataInicioViagem is nullable with IsNullable, so a missing start date is sent as a nil
        ''' element.
        ''' </summary>
        Private dataInicioViagemField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' DataFimViagem is a plain Date while DataInicioViagem beside it is nullable. So an end
        ''' date is always sent, as Date.MinValue if unset, whereas a missing start date goes out as
        ''' a nil element.
        ''' </summary>
        Private dataFimViagemField As Date
        
        ''' <summary>
        ''' Nothing until a value is assigned; serialized as a nil element in that state because of
        ''' its IsNullable attribute.
        ''' </summary>
        Private dataRetificacaoField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' An Integer code, so it is always written and 0 when unset. Any leading zeros are not
        ''' part of the stored value.
        ''' </summary>
        Private codigoNCMNaturezaCargaField As Integer
        
        ''' <summary>
        ''' Nullable Decimal with IsNullable: Nothing writes a nil element, and a value such as
        ''' 1500.75 is written with a dot separator.
        ''' </summary>
        Private pesoCargaField As System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' Each array below is written as a wrapper element named after its property, holding one
        ''' child per item. Nothing omits the wrapper, and an empty array writes an empty wrapper.
        ''' </summary>
        Private viagensField() As Viagem3
        
        Private pagamentosField() As Pagamento4
        
        ''' <summary>
        ''' A single nested block of tax amounts; Nothing omits the whole Impostos element.
        ''' </summary>
        Private impostosField As Impostos
        
        ''' <summary>
        ''' Contratado1 and Motorista1 are separate classes; whatever members they declare define
        ''' these elements' contents.
        ''' </summary>
        Private contratadoField As Contratado1
        
        Private motoristaField As Motorista1
        
        Private destinatarioField As Destinatario
        
        ''' <summary>
        ''' Contratante inherits Pessoa, so its element carries the Pessoa members first, in
        ''' base-class order, followed by RNTRC.
        ''' </summary>
        Private contratanteField As Contratante
        
        Private subcontratanteField As Subcontratante
        
        Private consignatarioField As Consignatario
        
        Private veiculosField() As Veiculo2
        
        ''' <summary>
        ''' Single optional string; omitted when Nothing.
        ''' </summary>
        Private avisoTransportadorField As String
        
        ''' <summary>
        ''' String arrays are written as a wrapper element holding one child per entry. The getter
        ''' returns the stored array, so callers share it with this object.
        ''' </summary>
        Private observacoesAoTransportadorField() As String
        
        Private observacoesAoCredenciadoField() As String
        
        ''' <summary>
        ''' A plain Boolean, always written and False by default.
        ''' </summary>
        Private gratuitoField As Boolean
        
        ''' <summary>
        ''' These four counts and amounts are independent nullables, each with IsNullable. Nothing
        ''' ties a count to its amount, so setting QuantidadeSaques without ValorSaques sends one
        ''' value and a nil element for the other.
        ''' </summary>
        Private quantidadeSaquesField As System.Nullable(Of Integer)
        
        Private quantidadeTransferenciasField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Nullable Decimal amounts, written with the invariant culture when present and as nil
        ''' elements when Nothing.
        ''' </summary>
        Private valorSaquesField As System.Nullable(Of Decimal)
        
        Private valorTransferenciasField As System.Nullable(Of Decimal)
        
        Public Property Cancelamento() As Cancelamento
            Get
                Return Me.cancelamentoField
            End Get
            Set
                Me.cancelamentoField = value
            End Set
        End Property
        
        Public Property Encerramento() As Encerramento
            Get
                Return Me.encerramentoField
            End Get
            Set
                Me.encerramentoField = value
            End Set
        End Property
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property TipoViagem() As TipoViagem1
            Get
                Return Me.tipoViagemField
            End Get
            Set
                Me.tipoViagemField = value
            End Set
        End Property
        
        Public Property Transacao() As Long
            Get
                Return Me.transacaoField
            End Get
            Set
                Me.transacaoField = value
            End Set
        End Property
        
        Public Property MatrizCNPJ() As Long
            Get
                Return Me.matrizCNPJField
            End Get
            Set
                Me.matrizCNPJField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FilialCNPJ() As System.Nullable(Of Long)
            Get
                Return Me.filialCNPJField
            End Get
            Set
                Me.filialCNPJField = value
            End Set
        End Property
        
        Public Property IdOperacaoCliente() As String
            Get
                Return Me.idOperacaoClienteField
            End Get
            Set
                Me.idOperacaoClienteField = value
            End Set
        End Property
        
        Public Property DataRegistro() As Date
            Get
                Return Me.dataRegistroField
            End Get
            Set
                Me.dataRegistroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataInicioViagem() As System.Nullable(Of Date)
            Get
                Return Me.dataInicioViagemField
            End Get
            Set
                Me.dataInicioViagemField = value
            End Set
        End Property
        
        Public Property DataFimViagem() As Date
            Get
                Return Me.dataFimViagemField
            End Get
            Set
                Me.dataFimViagemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataRetificacao() As System.Nullable(Of Date)
            Get
                Return Me.dataRetificacaoField
            End Get
            Set
                Me.dataRetificacaoField = value
            End Set
        End Property
        
        Public Property CodigoNCMNaturezaCarga() As Integer
            Get
                Return Me.codigoNCMNaturezaCargaField
            End Get
            Set
                Me.codigoNCMNaturezaCargaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PesoCarga() As System.Nullable(Of Decimal)
            Get
                Return Me.pesoCargaField
            End Get
            Set
                Me.pesoCargaField = value
            End Set
        End Property
        
        Public Property Viagens() As Viagem3()
            Get
                Return Me.viagensField
            End Get
            Set
                Me.viagensField = value
            End Set
        End Property
        
        Public Property Pagamentos() As Pagamento4()
            Get
                Return Me.pagamentosField
            End Get
            Set
                Me.pagamentosField = value
            End Set
        End Property
        
        Public Property Impostos() As Impostos
            Get
                Return Me.impostosField
            End Get
            Set
                Me.impostosField = value
            End Set
        End Property
        
        Public Property Contratado() As Contratado1
            Get
                Return Me.contratadoField
            End Get
            Set
                Me.contratadoField = value
            End Set
        End Property
        
        Public Property Motorista() As Motorista1
            Get
                Return Me.motoristaField
            End Get
            Set
                Me.motoristaField = value
            End Set
        End Property
        
        Public Property Destinatario() As Destinatario
            Get
                Return Me.destinatarioField
            End Get
            Set
                Me.destinatarioField = value
            End Set
        End Property
        
        Public Property Contratante() As Contratante
            Get
                Return Me.contratanteField
            End Get
            Set
                Me.contratanteField = value
            End Set
        End Property
        
        Public Property Subcontratante() As Subcontratante
            Get
                Return Me.subcontratanteField
            End Get
            Set
                Me.subcontratanteField = value
            End Set
        End Property
        
        Public Property Consignatario() As Consignatario
            Get
                Return Me.consignatarioField
            End Get
            Set
                Me.consignatarioField = value
            End Set
        End Property
        
        Public Property Veiculos() As Veiculo2()
            Get
                Return Me.veiculosField
            End Get
            Set
                Me.veiculosField = value
            End Set
        End Property
        
        Public Property AvisoTransportador() As String
            Get
                Return Me.avisoTransportadorField
            End Get
            Set
                Me.avisoTransportadorField = value
            End Set
        End Property
        
        Public Property ObservacoesAoTransportador() As String()
            Get
                Return Me.observacoesAoTransportadorField
            End Get
            Set
                Me.observacoesAoTransportadorField = value
            End Set
        End Property
        
        Public Property ObservacoesAoCredenciado() As String()
            Get
                Return Me.observacoesAoCredenciadoField
            End Get
            Set
                Me.observacoesAoCredenciadoField = value
            End Set
        End Property
        
        Public Property Gratuito() As Boolean
            Get
                Return Me.gratuitoField
            End Get
            Set
                Me.gratuitoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeSaques() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeSaquesField
            End Get
            Set
                Me.quantidadeSaquesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeTransferencias() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeTransferenciasField
            End Get
            Set
                Me.quantidadeTransferenciasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorSaques() As System.Nullable(Of Decimal)
            Get
                Return Me.valorSaquesField
            End Get
            Set
                Me.valorSaquesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorTransferencias() As System.Nullable(Of Decimal)
            Get
                Return Me.valorTransferenciasField
            End Get
            Set
                Me.valorTransferenciasField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class Impostos
        
        ''' <summary>
        ''' All five tax amounts are non-nullable Decimals, so each is always written and defaults
        ''' to 0. A block with only IRRF set therefore still sends SestSenat, INSS, ISSQN and
        ''' OutrosImpostos as 0.
        ''' </summary>
        Private iRRFField As Decimal
        
        Private sestSenatField As Decimal
        
        Private iNSSField As Decimal
        
        Private iSSQNField As Decimal
        
        ''' <summary>
        ''' OutrosImpostos pairs with the free-text DescricaoOutrosImpostos below. The amount is
        ''' always sent, while the description is omitted when Nothing.
        ''' </summary>
        Private outrosImpostosField As Decimal
        
        Private descricaoOutrosImpostosField As String
        
        Public Property IRRF() As Decimal
            Get
                Return Me.iRRFField
            End Get
            Set
                Me.iRRFField = value
            End Set
        End Property
        
        Public Property SestSenat() As Decimal
            Get
                Return Me.sestSenatField
            End Get
            Set
                Me.sestSenatField = value
            End Set
        End Property
        
        Public Property INSS() As Decimal
            Get
                Return Me.iNSSField
            End Get
            Set
                Me.iNSSField = value
            End Set
        End Property
        
        Public Property ISSQN() As Decimal
            Get
                Return Me.iSSQNField
            End Get
            Set
                Me.iSSQNField = value
            End Set
        End Property
        
        Public Property OutrosImpostos() As Decimal
            Get
                Return Me.outrosImpostosField
            End Get
            Set
                Me.outrosImpostosField = value
            End Set
        End Property
        
        Public Property DescricaoOutrosImpostos() As String
            Get
                Return Me.descricaoOutrosImpostosField
            End Get
            Set
                Me.descricaoOutrosImpostosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Contratante)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Subcontratante)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Consignatario)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TomadorServico)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Destinatario)),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class Pessoa
        
        ''' <summary>
        ''' Shared fields for every party. The XmlInclude attributes on this class let XmlSerializer
        ''' accept the listed types where a Pessoa is declared, marking them with xsi:type.
        ''' </summary>
        Private nomeOuRazaoSocialField As String
        
        ''' <summary>
        ''' One Long holds either identifier, so it must be digits only with no punctuation. For
        ''' example, 01234567890 is held and sent as 1234567890, losing the leading zero.
        ''' </summary>
        Private cpfOuCnpjField As Long
        
        ''' <summary>
        ''' Nested address and phone objects; each is omitted when Nothing.
        ''' </summary>
        Private enderecoField As Endereco
        
        Private eMailField As String
        
        Private telefonesField As Telefones
        
        ''' <summary>
        ''' A plain Boolean, always written. A party built without setting it reports False.
        ''' </summary>
        Private responsavelPeloPagamentoField As Boolean
        
        ''' <summary>
        ''' Base-class members such as this are written before any member a subclass like
        ''' Contratante adds.
        ''' </summary>
        Public Property NomeOuRazaoSocial() As String
            Get
                Return Me.nomeOuRazaoSocialField
            End Get
            Set
                Me.nomeOuRazaoSocialField = value
            End Set
        End Property
        
        Public Property CpfOuCnpj() As Long
            Get
                Return Me.cpfOuCnpjField
            End Get
            Set
                Me.cpfOuCnpjField = value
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
        
        Public Property EMail() As String
            Get
                Return Me.eMailField
            End Get
            Set
                Me.eMailField = value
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
        
        Public Property ResponsavelPeloPagamento() As Boolean
            Get
                Return Me.responsavelPeloPagamentoField
            End Get
            Set
                Me.responsavelPeloPagamentoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Partial Public Class Telefones
        
        ''' <summary>
        ''' Telefones uses a different XmlType namespace from Pessoa, so the Celular, Fixo and Fax
        ''' elements are written in that other namespace, even though the Telefones element itself
        ''' follows Pessoa's namespace.
        ''' </summary>
        Private celularField As Telefone
        
        ''' <summary>
        ''' Each phone slot is independent and omitted when Nothing, so a contact with only a mobile
        ''' number sends just Celular.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class Contratante
        Inherits Pessoa
        
        ''' <summary>
        ''' The only member Contratante adds to Pessoa. It is a Long, always written after the
        ''' inherited Pessoa elements and 0 when unset.
        ''' </summary>
        Private rNTRCField As Long
        
        Public Property RNTRC() As Long
            Get
                Return Me.rNTRCField
            End Get
            Set
                Me.rNTRCField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class Documento
        
        ''' <summary>
        ''' The whole file is held in memory as one byte array and travels inside a single element.
        ''' </summary>
        Private arquivoField() As Byte
        
        ''' <summary>
        ''' Text metadata describing the bytes in Arquivo; each is omitted when Nothing.
        ''' </summary>
        Private mimetypeField As String
        
        Private filenameField As String
        
        ''' <summary>
        ''' Links the document to an operation by the same identifier text that OperacaoTransporte
        ''' carries.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' DataType base64Binary makes XmlSerializer encode the bytes as base64 text. For example,
        ''' the three bytes 1, 2, 3 become AQID, and a Nothing array omits the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property Arquivo() As Byte()
            Get
                Return Me.arquivoField
            End Get
            Set
                Me.arquivoField = value
            End Set
        End Property
        
        Public Property Mimetype() As String
            Get
                Return Me.mimetypeField
            End Get
            Set
                Me.mimetypeField = value
            End Set
        End Property
        
        Public Property Filename() As String
            Get
                Return Me.filenameField
            End Get
            Set
                Me.filenameField = value
            End Set
        End Property
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Partial Public Class Excecao
        
        ''' <summary>
        ''' The error text returned by the service. Response exposes an instance of this class
        ''' through its Excecao property.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AdicionarValeFreteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AlterarEntregaDocumentacaoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RegistrarPagamentoQuitacaoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RegistrarPagamentoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RegistrarQuantidadeDaMercadoriaNoDesembarqueResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterVinculoParaTransporteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterTransacoesResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AbonarQuebraDeFreteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterOperacaoTransporteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterOperacaoTransportePdfResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DownloadDocumentoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ConsultarDownloadDocumentoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterOperacaoTransporteParaImpressaoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AlterarDataLiberacaoPagamentoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CancelarPagamentoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AdicionarPagamentoResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AdicionarViagemResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EncerrarOperacaoTransporteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RetificarOperacaoTransporteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CancelarOperacaoTransporteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AdicionarOperacaoTransporteResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ObterOperacoesTransporteAgrupadasPdfResponse)),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
    Partial Public MustInherit Class Response
        
        ''' <summary>
        ''' Response is MustInherit, so XmlSerializer can only build it as one of the subclasses
        ''' listed in its XmlInclude attributes. A reply type absent from that list cannot be read
        ''' or written where a Response is declared.
        ''' </summary>
        Private versaoField As Integer
        
        ''' <summary>
        ''' Sucesso is a plain Boolean and Excecao a separate optional object. Nothing in this class
        ''' requires a failed reply to carry an Excecao, so callers should check Excecao for Nothing
        ''' before reading Mensagem.
        ''' </summary>
        Private sucessoField As Boolean
        
        Private excecaoField As Excecao
        
        ''' <summary>
        ''' Nullable with IsNullable: a reply without a service protocol leaves it Nothing, so check
        ''' HasValue before reading Value.
        ''' </summary>
        Private protocoloServicoField As System.Nullable(Of Long)
        
        ''' <summary>
        ''' Base members are written before each subclass's own members, so every reply starts with
        ''' Versao, Sucesso, Excecao and ProtocoloServico.
        ''' </summary>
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class AdicionarValeFreteResponse
        Inherits Response
        
        ''' <summary>
        ''' Each reply class below adds only its result fields on top of the Response members and
        ''' computes nothing from them.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class AlterarEntregaDocumentacaoResponse
        Inherits Response
        
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Enum-typed and always written, so a reply that omits it deserializes to the enum's
        ''' zero-valued default.
        ''' </summary>
        Private entregaDocumentacaoField As TipoEntregaDocumentacao
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property EntregaDocumentacao() As TipoEntregaDocumentacao
            Get
                Return Me.entregaDocumentacaoField
            End Get
            Set
                Me.entregaDocumentacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class RegistrarPagamentoQuitacaoResponse
        Inherits Response
        
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' The transaction identifier is a String here, while OperacaoTransporte stores Transacao
        ''' as a Long.
        ''' </summary>
        Private transacaoIdField As String
        
        ''' <summary>
        ''' Three separate Decimal amounts, each always written and 0 by default. The class stores
        ''' what the reply contains and computes no relation among net value, loss and freight
        ''' difference.
        ''' </summary>
        Private valorLiquidoField As Decimal
        
        Private valorQuebraField As Decimal
        
        Private valorDiferencaDeFreteField As Decimal
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property TransacaoId() As String
            Get
                Return Me.transacaoIdField
            End Get
            Set
                Me.transacaoIdField = value
            End Set
        End Property
        
        Public Property ValorLiquido() As Decimal
            Get
                Return Me.valorLiquidoField
            End Get
            Set
                Me.valorLiquidoField = value
            End Set
        End Property
        
        Public Property ValorQuebra() As Decimal
            Get
                Return Me.valorQuebraField
            End Get
            Set
                Me.valorQuebraField = value
            End Set
        End Property
        
        Public Property ValorDiferencaDeFrete() As Decimal
            Get
                Return Me.valorDiferencaDeFreteField
            End Get
            Set
                Me.valorDiferencaDeFreteField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class RegistrarPagamentoResponse
        Inherits Response
        
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Same identifier and net-value shape as RegistrarPagamentoQuitacaoResponse, without the
        ''' loss and difference amounts.
        ''' </summary>
        Private transacaoIdField As String
        
        ''' <summary>
        ''' Non-nullable, so an absent element in the reply reads back as 0, not as missing.
        ''' </summary>
        Private valorLiquidoField As Decimal
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property TransacaoId() As String
            Get
                Return Me.transacaoIdField
            End Get
            Set
                Me.transacaoIdField = value
            End Set
        End Property
        
        Public Property ValorLiquido() As Decimal
            Get
                Return Me.valorLiquidoField
            End Get
            Set
                Me.valorLiquidoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class RegistrarQuantidadeDaMercadoriaNoDesembarqueResponse
        Inherits Response
        
        ''' <summary>
        ''' Carries only the operation identifier beyond the inherited Response members.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteResponse
        Inherits Response
        
        ''' <summary>
        ''' Optional text; stays Nothing if the reply leaves it out.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' A nullable enum with IsNullable. When the reply omits it or sends nil, the property
        ''' stays Nothing instead of taking the enum's zero member, so test HasValue before reading
        ''' Value.
        ''' </summary>
        Private estadoCiotField As System.Nullable(Of EstadoCiot)
        
        ''' <summary>
        ''' Plain optional string, distinct from the inherited ProtocoloServico, which is a nullable
        ''' Long.
        ''' </summary>
        Private protocoloField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property EstadoCiot() As System.Nullable(Of EstadoCiot)
            Get
                Return Me.estadoCiotField
            End Get
            Set
                Me.estadoCiotField = value
            End Set
        End Property
        
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterVinculoParaTransporteResponse
        Inherits Response
        
        ''' <summary>
        ''' Both identifiers are Longs, always present and 0 when the reply omits them, so an absent
        ''' element cannot be told apart from the value 0.
        ''' </summary>
        Private cNPJField As Long
        
        Private rNTRCField As Long
        
        ''' <summary>
        ''' Typed as VeiculoResponse rather than the Veiculo2 used by OperacaoTransporte; it is
        ''' written as a wrapper element with one child per vehicle and stays Nothing when the reply
        ''' has none.
        ''' </summary>
        Private veiculosField() As VeiculoResponse
        
        Public Property CNPJ() As Long
            Get
                Return Me.cNPJField
            End Get
            Set
                Me.cNPJField = value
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
        
        ''' <summary>
        ''' Returns the stored array itself; an empty reply list and a missing one differ only in
        ''' whether this is an empty array or Nothing.
        ''' </summary>
        Public Property Veiculos() As VeiculoResponse()
            Get
                Return Me.veiculosField
            End Get
            Set
                Me.veiculosField = value
            End Set
        End Property
    End Class
End Namespace
