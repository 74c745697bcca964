' Plain data classes that XmlSerializer writes to and reads from the XML bodies of several
' transport-operation calls. Each operation has its own XML namespace. Every class keeps each
' value in a private backing field behind a public property, with no validation or computation, so
' whatever a caller assigns is written as is. XmlType attributes on the classes choose the
' namespace and wire name of each type, and XmlElement attributes on some properties move those
' child elements into a shared objects namespace. The classes nest: a trip holds payment, banking
' and an invoice array, and an invoice holds a loss tolerance and, in one variant, a
' freight-difference block.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
''' <summary>
''' Serialized under the XML type name Viagem in the EncerrarOperacaoTransporte namespace, so the
''' wire name and the class name differ; the trailing 1 only keeps the class name distinct inside
''' this namespace. Serializable permits runtime serialization, and DebuggerStepThrough makes the
''' debugger step over these accessors.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(TypeName:="Viagem", Namespace:="http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class Viagem1

    ''' <summary>
    ''' Held as a string, so leading zeros and formatting in the document identifier survive; if
    ''' left as Nothing, the element is omitted from the XML.
    ''' </summary>
    Private documentoViagemField As String

    ''' <summary>
    ''' A plain Integer with no Nullable wrapper, so it is always serialized; an origin code that
    ''' was never set goes out as 0 rather than being left out.
    ''' </summary>
    Private codigoMunicipioOrigemField As Integer

    ''' <summary>
    ''' Follows the same rule as the origin code: an unset destination is sent as 0.
    ''' </summary>
    Private codigoMunicipioDestinoField As Integer

    Private valoresField As ViagemValores

    Private tipoPagamentoField As TipoPagamento

    ''' <summary>
    ''' The banking block is a reference type with no IsNullable flag, so a Nothing value drops the
    ''' element instead of writing a nil marker.
    ''' </summary>
    Private informacoesBancariasField As InformacoesBancarias

    ''' <summary>
    ''' An array with no XmlArray attribute, so the serializer wraps its items in a NotasFiscais
    ''' element; Nothing omits the wrapper, while an empty array writes an empty wrapper.
    ''' </summary>
    Private notasFiscaisField() As NotaFiscal1

    '''<remarks/>
    Public Property DocumentoViagem() As String
        Get
            Return Me.documentoViagemField
        End Get
        Set(value As String)
            Me.documentoViagemField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoMunicipioOrigem() As Integer
        Get
            Return Me.codigoMunicipioOrigemField
        End Get
        Set(value As Integer)
            Me.codigoMunicipioOrigemField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoMunicipioDestino() As Integer
        Get
            Return Me.codigoMunicipioDestinoField
        End Get
        Set(value As Integer)
            Me.codigoMunicipioDestinoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property Valores() As ViagemValores
        Get
            ' The XmlElement attribute puts this element, and the next two, in the objects
            ' namespace instead of the class's own namespace, so one Viagem element mixes two
            ' namespaces.
            Return Me.valoresField
        End Get
        Set(value As ViagemValores)
            Me.valoresField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property TipoPagamento() As TipoPagamento
        Get
            Return Me.tipoPagamentoField
        End Get
        Set(value As TipoPagamento)
            Me.tipoPagamentoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property InformacoesBancarias() As InformacoesBancarias
        Get
            Return Me.informacoesBancariasField
        End Get
        Set(value As InformacoesBancarias)
            Me.informacoesBancariasField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property NotasFiscais() As NotaFiscal1()
        Get
            ' Returns the stored array reference itself, so a caller that changes its items
            ' changes this trip's invoices.
            Return Me.notasFiscaisField
        End Get
        Set(value As NotaFiscal1())
            Me.notasFiscaisField = Value
        End Set
    End Property
End Class

''' <summary>
''' Invoice for the EncerrarOperacaoTransporte namespace, written under type name NotaFiscal.
''' Compared with NotaFiscal, it adds the unloaded quantity, has no freight-difference block, and
''' uses the 1-suffixed unit, calculation and tolerance types.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(TypeName:="NotaFiscal", Namespace:="http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class NotaFiscal1

    Private numeroField As String

    Private serieField As String

    ''' <summary>
    ''' A nullable date with IsNullable on the property, so Nothing is written as an element flagged
    ''' xsi:nil rather than omitted; for example, Data = Nothing sends a nil Data element, and a
    ''' real date sends its date-time text.
    ''' </summary>
    Private dataField As Nullable(Of Date)

    ''' <summary>
    ''' A plain Decimal that is always written; a total that was never assigned is sent as 0.
    ''' </summary>
    Private valorTotalField As Decimal

    ''' <summary>
    ''' An optional unit price that is handled like Data: Nothing becomes a nil element, not 0.
    ''' </summary>
    Private valorDaMercadoriaPorUnidadeField As Nullable(Of Decimal)

    ''' <summary>
    ''' An Integer, so leading zeros cannot be kept; a code entered as 0101 is stored and sent as
    ''' 101.
    ''' </summary>
    Private codigoNCMNaturezaCargaField As Integer

    Private descricaoDaMercadoriaField As String

    Private unidadeDeMedidaDaMercadoriaField As UnidadeDeMedidaDaMercadoria1

    Private tipoDeCalculoField As ViagemTipoDeCalculo1

    Private valorDoFretePorUnidadeDeMercadoriaField As Nullable(Of Decimal)

    ''' <summary>
    ''' The loaded quantity is not nullable, so it is always present, even when it was never set.
    ''' </summary>
    Private quantidadeDaMercadoriaNoEmbarqueField As Decimal

    ''' <summary>
    ''' Nullable and nil-able, so an invoice without a measured unloaded quantity is sent as nil
    ''' rather than 0; this keeps "not recorded" apart from "zero unloaded", which a plain Decimal
    ''' could not do.
    ''' </summary>
    Private quantidadeDaMercadoriaNoDesembarqueField As Nullable(Of Decimal)

    Private toleranciaDePerdaDeMercadoriaField As ToleranciaDePerdaDeMercadoria1

    '''<remarks/>
    Public Property Numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(value As String)
            Me.numeroField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Serie() As String
        Get
            Return Me.serieField
        End Get
        Set(value As String)
            Me.serieField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property Data() As Nullable(Of Date)
        Get
            Return Me.dataField
        End Get
        Set(value As Nullable(Of Date))
            Me.dataField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property ValorTotal() As Decimal
        Get
            Return Me.valorTotalField
        End Get
        Set(value As Decimal)
            Me.valorTotalField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property ValorDaMercadoriaPorUnidade() As Nullable(Of Decimal)
        Get
            Return Me.valorDaMercadoriaPorUnidadeField
        End Get
        Set(value As Nullable(Of Decimal))
            Me.valorDaMercadoriaPorUnidadeField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoNCMNaturezaCarga() As Integer
        Get
            Return Me.codigoNCMNaturezaCargaField
        End Get
        Set(value As Integer)
            Me.codigoNCMNaturezaCargaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property DescricaoDaMercadoria() As String
        Get
            Return Me.descricaoDaMercadoriaField
        End Get
        Set(value As String)
            Me.descricaoDaMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property UnidadeDeMedidaDaMercadoria() As UnidadeDeMedidaDaMercadoria1
        Get
            ' This property, TipoDeCalculo and ToleranciaDePerdaDeMercadoria are moved into the
            ' objects namespace by their attributes, while the other invoice members stay in the
            ' class's own namespace.
            Return Me.unidadeDeMedidaDaMercadoriaField
        End Get
        Set(value As UnidadeDeMedidaDaMercadoria1)
            Me.unidadeDeMedidaDaMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property TipoDeCalculo() As ViagemTipoDeCalculo1
        Get
            Return Me.tipoDeCalculoField
        End Get
        Set(value As ViagemTipoDeCalculo1)
            Me.tipoDeCalculoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property ValorDoFretePorUnidadeDeMercadoria() As Nullable(Of Decimal)
        Get
            Return Me.valorDoFretePorUnidadeDeMercadoriaField
        End Get
        Set(value As Nullable(Of Decimal))
            Me.valorDoFretePorUnidadeDeMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property QuantidadeDaMercadoriaNoEmbarque() As Decimal
        Get
            Return Me.quantidadeDaMercadoriaNoEmbarqueField
        End Get
        Set(value As Decimal)
            Me.quantidadeDaMercadoriaNoEmbarqueField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property QuantidadeDaMercadoriaNoDesembarque() As Nullable(Of Decimal)
        Get
            Return Me.quantidadeDaMercadoriaNoDesembarqueField
        End Get
        Set(value As Nullable(Of Decimal))
            Me.quantidadeDaMercadoriaNoDesembarqueField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property ToleranciaDePerdaDeMercadoria() As ToleranciaDePerdaDeMercadoria1
        Get
            Return Me.toleranciaDePerdaDeMercadoriaField
        End Get
        Set(value As ToleranciaDePerdaDeMercadoria1)
            Me.toleranciaDePerdaDeMercadoriaField = Value
        End Set
    End Property
End Class

''' <summary>
''' A plate-only vehicle mapped to type name Veiculo in the RetificarOperacaoTransporte namespace.
''' It has the same shape as Veiculo, but the serializer treats the two as different types because
''' their namespaces differ, so one cannot stand in for the other.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(TypeName:="Veiculo", Namespace:="http://schemas.ipc.adm.br/efrete/pef/RetificarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class Veiculo1

    Private placaField As String

    '''<remarks/>
    Public Property Placa() As String
        Get
            Return Me.placaField
        End Get
        Set(value As String)
            Me.placaField = Value
        End Set
    End Property
End Class

''' <summary>
''' A plate-only vehicle in the AdicionarOperacaoTransporte namespace; no TypeName is given, so its
''' wire name is the class name.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class Veiculo

    Private placaField As String

    '''<remarks/>
    Public Property Placa() As String
        Get
            Return Me.placaField
        End Get
        Set(value As String)
            Me.placaField = Value
        End Set
    End Property
End Class

''' <summary>
''' A driver record of two Long numbers and a nested phone object, all of which the caller sets
''' directly.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class Motorista

    ''' <summary>
    ''' Held as Long, so leading zeros are lost: a number entered as 00123 is stored and sent as
    ''' 123. An unset value is sent as 0 and cannot be told apart from a real 0.
    ''' </summary>
    Private cpfOuCnpjField As Long

    Private cNHField As Long

    ''' <summary>
    ''' Sent in the objects namespace; a Nothing phone omits the Celular element.
    ''' </summary>
    Private celularField As Telefone

    '''<remarks/>
    Public Property CpfOuCnpj() As Long
        Get
            Return Me.cpfOuCnpjField
        End Get
        Set(value As Long)
            Me.cpfOuCnpjField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property CNH() As Long
        Get
            Return Me.cNHField
        End Get
        Set(value As Long)
            Me.cNHField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property Celular() As Telefone
        Get
            Return Me.celularField
        End Get
        Set(value As Telefone)
            Me.celularField = Value
        End Set
    End Property
End Class

''' <summary>
''' Pairs the contracted party's tax number with its RNTRC, both as Long, so the zero-padding and
''' unset-means-0 rules described for Motorista apply here too.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class Contratado

    Private cpfOuCnpjField As Long

    Private rNTRCField As Long

    '''<remarks/>
    Public Property CpfOuCnpj() As Long
        Get
            Return Me.cpfOuCnpjField
        End Get
        Set(value As Long)
            Me.cpfOuCnpjField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property RNTRC() As Long
        Get
            Return Me.rNTRCField
        End Get
        Set(value As Long)
            Me.rNTRCField = Value
        End Set
    End Property
End Class

''' <summary>
''' A payment entry in the AdicionarOperacaoTransporte namespace; its payment-type, category and
''' banking members go to the objects namespace through their XmlElement attributes.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class Pagamento

    ''' <summary>
    ''' A free string identifier chosen by the caller; nothing here checks it for uniqueness across
    ''' payments.
    ''' </summary>
    Private idPagamentoClienteField As String

    ''' <summary>
    ''' A DateTime without Nullable, so it is always written; if never assigned, it goes out as
    ''' DateTime.MinValue.
    ''' </summary>
    Private dataDeLiberacaoField As DateTime

    ''' <summary>
    ''' A Decimal that is always sent; an unset amount is 0.
    ''' </summary>
    Private valorField As Decimal

    Private tipoPagamentoField As TipoPagamento

    ''' <summary>
    ''' A nullable category marked IsNullable: Nothing is sent as a nil element rather than omitted
    ''' or replaced by a default category.
    ''' </summary>
    Private categoriaField As Nullable(Of CategoriaPagamento)

    Private documentoField As String

    ''' <summary>
    ''' A reference to a banking block; Nothing drops the element.
    ''' </summary>
    Private informacoesBancariasField As InformacoesBancarias

    Private informacaoAdicionalField As String

    '''<remarks/>
    Public Property IdPagamentoCliente() As String
        Get
            Return Me.idPagamentoClienteField
        End Get
        Set(value As String)
            Me.idPagamentoClienteField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property DataDeLiberacao() As DateTime
        Get
            Return Me.dataDeLiberacaoField
        End Get
        Set(value As DateTime)
            Me.dataDeLiberacaoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Valor() As Decimal
        Get
            Return Me.valorField
        End Get
        Set(value As Decimal)
            Me.valorField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property TipoPagamento() As TipoPagamento
        Get
            Return Me.tipoPagamentoField
        End Get
        Set(value As TipoPagamento)
            Me.tipoPagamentoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=True)>
    Public Property Categoria() As Nullable(Of CategoriaPagamento)
        Get
            Return Me.categoriaField
        End Get
        Set(value As Nullable(Of CategoriaPagamento))
            Me.categoriaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Documento() As String
        Get
            Return Me.documentoField
        End Get
        Set(value As String)
            Me.documentoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property InformacoesBancarias() As InformacoesBancarias
        Get
            Return Me.informacoesBancariasField
        End Get
        Set(value As InformacoesBancarias)
            Me.informacoesBancariasField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property InformacaoAdicional() As String
        Get
            Return Me.informacaoAdicionalField
        End Get
        Set(value As String)
            Me.informacaoAdicionalField = Value
        End Set
    End Property
End Class

''' <summary>
''' A proportion kind paired with a Decimal amount. DiferencaDeFrete reuses this one class for both
''' its gain and its loss margin.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class DiferencaFreteMargem

    Private tipoField As TipoProporcao

    Private valorField As Decimal

    '''<remarks/>
    Public Property Tipo() As TipoProporcao
        Get
            Return Me.tipoField
        End Get
        Set(value As TipoProporcao)
            Me.tipoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Valor() As Decimal
        Get
            Return Me.valorField
        End Get
        Set(value As Decimal)
            Me.valorField = Value
        End Set
    End Property
End Class

''' <summary>
''' Has the same two members as DiferencaFreteMargem but is a separate class, so the tolerance
''' serializes under its own XML type name.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class DiferencaFreteTolerancia

    Private tipoField As TipoProporcao

    Private valorField As Decimal

    '''<remarks/>
    Public Property Tipo() As TipoProporcao
        Get
            Return Me.tipoField
        End Get
        Set(value As TipoProporcao)
            Me.tipoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Valor() As Decimal
        Get
            Return Me.valorField
        End Get
        Set(value As Decimal)
            Me.valorField = Value
        End Set
    End Property
End Class

''' <summary>
''' Groups a difference kind, a calculation base, a tolerance and two margins in the objects
''' namespace. In this file, only NotaFiscal refers to it.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class DiferencaDeFrete

    Private tipoField As DiferencaFreteTipo

    Private baseField As DiferencaFreteBaseCalculo

    Private toleranciaField As DiferencaFreteTolerancia

    ''' <summary>
    ''' The gain and loss margins share one type, and nothing here ties either to a sign or range,
    ''' so assigning them the wrong way round would not be detected.
    ''' </summary>
    Private margemGanhoField As DiferencaFreteMargem

    Private margemPerdaField As DiferencaFreteMargem

    '''<remarks/>
    Public Property Tipo() As DiferencaFreteTipo
        Get
            Return Me.tipoField
        End Get
        Set(value As DiferencaFreteTipo)
            Me.tipoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Base() As DiferencaFreteBaseCalculo
        Get
            Return Me.baseField
        End Get
        Set(value As DiferencaFreteBaseCalculo)
            Me.baseField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Tolerancia() As DiferencaFreteTolerancia
        Get
            Return Me.toleranciaField
        End Get
        Set(value As DiferencaFreteTolerancia)
            Me.toleranciaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property MargemGanho() As DiferencaFreteMargem
        Get
            Return Me.margemGanhoField
        End Get
        Set(value As DiferencaFreteMargem)
            Me.margemGanhoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property MargemPerda() As DiferencaFreteMargem
        Get
            Return Me.margemPerdaField
        End Get
        Set(value As DiferencaFreteMargem)
            Me.margemPerdaField = Value
        End Set
    End Property
End Class

''' <summary>
''' A loss tolerance with a kind and a Decimal amount, for the AdicionarOperacaoTransporte
''' namespace; the closing-operation invoice uses ToleranciaDePerdaDeMercadoria1 instead.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class ToleranciaDePerdaDeMercadoria

    Private tipoField As TipoToleranciaDePerdaDeMercadoria

    Private valorField As Decimal

    '''<remarks/>
    Public Property Tipo() As TipoToleranciaDePerdaDeMercadoria
        Get
            Return Me.tipoField
        End Get
        Set(value As TipoToleranciaDePerdaDeMercadoria)
            Me.tipoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Valor() As Decimal
        Get
            Return Me.valorField
        End Get
        Set(value As Decimal)
            Me.valorField = Value
        End Set
    End Property
End Class

''' <summary>
''' Invoice for the AdicionarOperacaoTransporte namespace. It shares most members with NotaFiscal1,
''' but it has a freight-difference block and no unloaded quantity.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class NotaFiscal

    Private numeroField As String

    Private serieField As String

    ''' <summary>
    ''' Nullable with IsNullable, so Nothing is sent as a nil Data element.
    ''' </summary>
    Private dataField As Nullable(Of Date)

    Private valorTotalField As Decimal

    Private valorDaMercadoriaPorUnidadeField As Nullable(Of Decimal)

    Private codigoNCMNaturezaCargaField As Integer

    Private descricaoDaMercadoriaField As String

    ''' <summary>
    ''' Unlike in NotaFiscal1, the unit, calculation and tolerance properties here carry no
    ''' namespace attribute, so their elements stay in this class's namespace.
    ''' </summary>
    Private unidadeDeMedidaDaMercadoriaField As UnidadeDeMedidaDaMercadoria

    Private tipoDeCalculoField As ViagemTipoDeCalculo

    Private valorDoFretePorUnidadeDeMercadoriaField As Nullable(Of Decimal)

    ''' <summary>
    ''' Always written; an unset loaded quantity is sent as 0.
    ''' </summary>
    Private quantidadeDaMercadoriaNoEmbarqueField As Decimal

    Private toleranciaDePerdaDeMercadoriaField As ToleranciaDePerdaDeMercadoria

    ''' <summary>
    ''' The optional freight-difference block; Nothing omits the element entirely.
    ''' </summary>
    Private diferencaDeFreteField As DiferencaDeFrete

    '''<remarks/>
    Public Property Numero() As String
        Get
            Return Me.numeroField
        End Get
        Set(value As String)
            Me.numeroField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Serie() As String
        Get
            Return Me.serieField
        End Get
        Set(value As String)
            Me.serieField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property Data() As Nullable(Of Date)
        Get
            Return Me.dataField
        End Get
        Set(value As Nullable(Of Date))
            Me.dataField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property ValorTotal() As Decimal
        Get
            Return Me.valorTotalField
        End Get
        Set(value As Decimal)
            Me.valorTotalField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property ValorDaMercadoriaPorUnidade() As Nullable(Of Decimal)
        Get
            Return Me.valorDaMercadoriaPorUnidadeField
        End Get
        Set(value As Nullable(Of Decimal))
            Me.valorDaMercadoriaPorUnidadeField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property CodigoNCMNaturezaCarga() As Integer
        Get
            Return Me.codigoNCMNaturezaCargaField
        End Get
        Set(value As Integer)
            Me.codigoNCMNaturezaCargaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property DescricaoDaMercadoria() As String
        Get
            Return Me.descricaoDaMercadoriaField
        End Get
        Set(value As String)
            Me.descricaoDaMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property UnidadeDeMedidaDaMercadoria() As UnidadeDeMedidaDaMercadoria
        Get
            Return Me.unidadeDeMedidaDaMercadoriaField
        End Get
        Set(value As UnidadeDeMedidaDaMercadoria)
            Me.unidadeDeMedidaDaMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property TipoDeCalculo() As ViagemTipoDeCalculo
        Get
            Return Me.tipoDeCalculoField
        End Get
        Set(value As ViagemTipoDeCalculo)
            Me.tipoDeCalculoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlElement(IsNullable:=True)>
    Public Property ValorDoFretePorUnidadeDeMercadoria() As Nullable(Of Decimal)
        Get
            Return Me.valorDoFretePorUnidadeDeMercadoriaField
        End Get
        Set(value As Nullable(Of Decimal))
            Me.valorDoFretePorUnidadeDeMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property QuantidadeDaMercadoriaNoEmbarque() As Decimal
        Get
            Return Me.quantidadeDaMercadoriaNoEmbarqueField
        End Get
        Set(value As Decimal)
            Me.quantidadeDaMercadoriaNoEmbarqueField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property ToleranciaDePerdaDeMercadoria() As ToleranciaDePerdaDeMercadoria
        Get
            Return Me.toleranciaDePerdaDeMercadoriaField
        End Get
        Set(value As ToleranciaDePerdaDeMercadoria)
            Me.toleranciaDePerdaDeMercadoriaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property DiferencaDeFrete() As DiferencaDeFrete
        Get
            Return Me.diferencaDeFreteField
        End Get
        Set(value As DiferencaDeFrete)
            Me.diferencaDeFreteField = Value
        End Set
    End Property
End Class

End Namespace
