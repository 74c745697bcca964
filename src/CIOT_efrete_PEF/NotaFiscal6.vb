' Describes one nota fiscal of an operation in the ObterOperacaoTransporteObjects namespace,
' serialized under the XML type name NotaFiscal. It carries identification (Numero, Serie, Data),
' total value and NCM code, the merchandise description and unit, TipoDeCalculo, embarque and
' desembarque quantities and dates, and the tolerance, abono and ValorDaQuebraDeFrete. Each
' property only stores its field; nothing here relates the quantities, tolerance and quebra value
' to one another.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="NotaFiscal", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class NotaFiscal6

    ''' <summary>
    ''' Numero and Serie are strings, so leading zeros in them are kept.
    ''' </summary>
    Private numeroField As String

    Private serieField As String

    ''' <summary>
    ''' Data and every other Nullable(Of T) member here carry IsNullable, so a missing value is
    ''' written as an xsi:nil element rather than dropped.
    ''' </summary>
    Private dataField As System.Nullable(Of Date)

    ''' <summary>
    ''' ValorTotal is a plain Decimal: it cannot be absent and reads 0 when unset.
    ''' </summary>
    Private valorTotalField As Decimal

    Private valorDaMercadoriaPorUnidadeField As System.Nullable(Of Decimal)

    ''' <summary>
    ''' An Integer code keeps no leading zeros and cannot exceed Integer.MaxValue.
    ''' </summary>
    Private codigoNCMNaturezaCargaField As Integer

    Private descricaoDaMercadoriaField As String

    ''' <summary>
    ''' Both enums are plain value types, so they are never Nothing; an unset nota reads as each
    ''' enum's 0 value.
    ''' </summary>
    Private unidadeDeMedidaDaMercadoriaField As UnidadeDeMedidaDaMercadoria2

    Private tipoDeCalculoField As ViagemTipoDeCalculo2

    Private valorDoFretePorUnidadeDeMercadoriaField As System.Nullable(Of Decimal)

    ''' <summary>
    ''' The embarque quantity is always held, but the desembarque quantity and DataDesembarque can
    ''' be Nothing, so a reader comparing the two must check HasValue first; reading Value on an
    ''' empty Nullable throws InvalidOperationException.
    ''' </summary>
    Private quantidadeDaMercadoriaNoEmbarqueField As Decimal

    Private quantidadeDaMercadoriaNoDesembarqueField As System.Nullable(Of Decimal)

    Private dataDesembarqueField As System.Nullable(Of Date)

    ''' <summary>
    ''' ToleranciaDePerdaDeMercadoria1 and AbonoDeQuebra1 are reference types without IsNullable, so
    ''' when left Nothing their elements are omitted from the XML.
    ''' </summary>
    Private toleranciaDePerdaDeMercadoriaField As ToleranciaDePerdaDeMercadoria1

    Private abonoDeQuebraField As AbonoDeQuebra1

    ''' <summary>
    ''' A plain Decimal, so a missing quebra value and a quebra of zero both read as 0.
    ''' </summary>
    Private valorDaQuebraDeFreteField As Decimal

    Public Property Numero() As String
        Get
            Return Me.numeroField
        End Get
        Set
            Me.numeroField = Value
        End Set
    End Property

    Public Property Serie() As String
        Get
            Return Me.serieField
        End Get
        Set
            Me.serieField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property Data() As System.Nullable(Of Date)
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = Value
        End Set
    End Property

    Public Property ValorTotal() As Decimal
        Get
            Return Me.valorTotalField
        End Get
        Set
            Me.valorTotalField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property ValorDaMercadoriaPorUnidade() As System.Nullable(Of Decimal)
        Get
            Return Me.valorDaMercadoriaPorUnidadeField
        End Get
        Set
            Me.valorDaMercadoriaPorUnidadeField = Value
        End Set
    End Property

    Public Property CodigoNCMNaturezaCarga() As Integer
        Get
            Return Me.codigoNCMNaturezaCargaField
        End Get
        Set
            Me.codigoNCMNaturezaCargaField = Value
        End Set
    End Property

    Public Property DescricaoDaMercadoria() As String
        Get
            Return Me.descricaoDaMercadoriaField
        End Get
        Set
            Me.descricaoDaMercadoriaField = Value
        End Set
    End Property

    Public Property UnidadeDeMedidaDaMercadoria() As UnidadeDeMedidaDaMercadoria2
        Get
            Return Me.unidadeDeMedidaDaMercadoriaField
        End Get
        Set
            Me.unidadeDeMedidaDaMercadoriaField = Value
        End Set
    End Property

    Public Property TipoDeCalculo() As ViagemTipoDeCalculo2
        Get
            Return Me.tipoDeCalculoField
        End Get
        Set
            Me.tipoDeCalculoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property ValorDoFretePorUnidadeDeMercadoria() As System.Nullable(Of Decimal)
        Get
            Return Me.valorDoFretePorUnidadeDeMercadoriaField
        End Get
        Set
            Me.valorDoFretePorUnidadeDeMercadoriaField = Value
        End Set
    End Property

    Public Property QuantidadeDaMercadoriaNoEmbarque() As Decimal
        Get
            Return Me.quantidadeDaMercadoriaNoEmbarqueField
        End Get
        Set
            Me.quantidadeDaMercadoriaNoEmbarqueField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property QuantidadeDaMercadoriaNoDesembarque() As System.Nullable(Of Decimal)
        Get
            Return Me.quantidadeDaMercadoriaNoDesembarqueField
        End Get
        Set
            Me.quantidadeDaMercadoriaNoDesembarqueField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
    Public Property DataDesembarque() As System.Nullable(Of Date)
        Get
            Return Me.dataDesembarqueField
        End Get
        Set
            Me.dataDesembarqueField = Value
        End Set
    End Property

    Public Property ToleranciaDePerdaDeMercadoria() As ToleranciaDePerdaDeMercadoria1
        Get
            Return Me.toleranciaDePerdaDeMercadoriaField
        End Get
        Set
            Me.toleranciaDePerdaDeMercadoriaField = Value
        End Set
    End Property

    Public Property AbonoDeQuebra() As AbonoDeQuebra1
        Get
            Return Me.abonoDeQuebraField
        End Get
        Set
            Me.abonoDeQuebraField = Value
        End Set
    End Property

    Public Property ValorDaQuebraDeFrete() As Decimal
        Get
            Return Me.valorDaQuebraDeFreteField
        End Get
        Set
            Me.valorDaQuebraDeFreteField = Value
        End Set
    End Property
End Class

End Namespace
