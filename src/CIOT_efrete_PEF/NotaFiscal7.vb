' Describes a nota fiscal attached to a Transacao, in the ObterTransacoesObjects namespace under
' the XML type name NotaFiscal, which NotaFiscal6 also uses in another namespace. Unlike
' NotaFiscal6, every date, quantity and amount here is a plain value type that cannot be Nothing,
' the unit is a free string rather than an enum, and the abono is an Integer percentage together
' with the CPF of the user who granted it.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="NotaFiscal", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterTransacoesObjects")> _
Public Class NotaFiscal7

    Private numeroField As String

    Private serieField As String

    ''' <summary>
    ''' Data is a plain Date, so a missing date reads as Date.MinValue instead of Nothing.
    ''' </summary>
    Private dataField As Date

    Private valorDaMercadoriaPorQuantidadeUnitariaField As Decimal

    Private codigoDaMercadoriaField As Integer

    Private descricaoMercadoriaField As String

    ''' <summary>
    ''' Both quantities are plain Decimals: a nota with no arrival quantity recorded cannot be told
    ''' apart from one whose arrival quantity is 0.
    ''' </summary>
    Private quantidadeDeSaidaField As Decimal

    Private quantidadeDeChegadaField As Decimal

    Private unidadeDeMedidaDaQuantidadeField As String

    ''' <summary>
    ''' ValorDaQuebraDeFrete and ValorDaDiferencaDeFrete are stored separately; this class does not
    ''' compute either from the other or from the quantities.
    ''' </summary>
    Private valorDaQuebraDeFreteField As Decimal

    Private valorDaDiferencaDeFreteField As Decimal

    ''' <summary>
    ''' An Integer percentage cannot hold fractions: a value such as 2.5 must be converted before
    ''' assignment, and CInt(2.5) gives 2 because VB rounds halves to the nearest even number.
    ''' </summary>
    Private porcentagemDeAbonoDeQuebraField As Integer

    ''' <summary>
    ''' Held as a Long, so the CPF keeps no leading zeros, and an unset value reads as 0.
    ''' </summary>
    Private cPFUsuarioQueAbonouQuebraField As Long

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

    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = Value
        End Set
    End Property

    Public Property ValorDaMercadoriaPorQuantidadeUnitaria() As Decimal
        Get
            Return Me.valorDaMercadoriaPorQuantidadeUnitariaField
        End Get
        Set
            Me.valorDaMercadoriaPorQuantidadeUnitariaField = Value
        End Set
    End Property

    Public Property CodigoDaMercadoria() As Integer
        Get
            Return Me.codigoDaMercadoriaField
        End Get
        Set
            Me.codigoDaMercadoriaField = Value
        End Set
    End Property

    Public Property DescricaoMercadoria() As String
        Get
            Return Me.descricaoMercadoriaField
        End Get
        Set
            Me.descricaoMercadoriaField = Value
        End Set
    End Property

    Public Property QuantidadeDeSaida() As Decimal
        Get
            Return Me.quantidadeDeSaidaField
        End Get
        Set
            Me.quantidadeDeSaidaField = Value
        End Set
    End Property

    Public Property QuantidadeDeChegada() As Decimal
        Get
            Return Me.quantidadeDeChegadaField
        End Get
        Set
            Me.quantidadeDeChegadaField = Value
        End Set
    End Property

    Public Property UnidadeDeMedidaDaQuantidade() As String
        Get
            Return Me.unidadeDeMedidaDaQuantidadeField
        End Get
        Set
            Me.unidadeDeMedidaDaQuantidadeField = Value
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

    Public Property ValorDaDiferencaDeFrete() As Decimal
        Get
            Return Me.valorDaDiferencaDeFreteField
        End Get
        Set
            Me.valorDaDiferencaDeFreteField = Value
        End Set
    End Property

    Public Property PorcentagemDeAbonoDeQuebra() As Integer
        Get
            Return Me.porcentagemDeAbonoDeQuebraField
        End Get
        Set
            Me.porcentagemDeAbonoDeQuebraField = Value
        End Set
    End Property

    Public Property CPFUsuarioQueAbonouQuebra() As Long
        Get
            Return Me.cPFUsuarioQueAbonouQuebraField
        End Get
        Set
            Me.cPFUsuarioQueAbonouQuebraField = Value
        End Set
    End Property
End Class

End Namespace
