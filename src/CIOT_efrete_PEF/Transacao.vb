' Describes one transaction in the ObterTransacoesObjects namespace: its Id, the transportadora
' and credenciado CNPJ numbers, DataDeOperacao, the CIOT and DocumentoViagem it belongs to,
' TransacaoDoCIOT, TipoDeCobranca and Status, the NotaFiscal7 entries it covers, and ValorPago.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterTransacoesObjects")> _
Public Class Transacao

    Private idField As String

    Private transportadoraCNPJField As Long

    Private credenciadoCNPJField As Long

    ''' <summary>
    ''' DataDeOperacao is a plain Date; an unset value reads as Date.MinValue.
    ''' </summary>
    Private dataDeOperacaoField As Date

    ''' <summary>
    ''' CIOT is a string, so unlike the CNPJ fields it keeps leading zeros and any non-digit
    ''' characters.
    ''' </summary>
    Private cIOTField As String

    Private documentoViagemField As String

    ''' <summary>
    ''' A plain Integer, so it reads 0 when unset.
    ''' </summary>
    Private transacaoDoCIOTField As Integer

    ''' <summary>
    ''' Both are plain enums and cannot be Nothing.
    ''' </summary>
    Private tipoDeCobrancaField As TipoDeCobranca

    Private statusField As TransacaoStatus

    ''' <summary>
    ''' Without an XmlElement attribute, the notas are written inside a NotasFiscais wrapper
    ''' element, one NotaFiscal child per item. Nothing omits the wrapper, while an empty array
    ''' writes it with no children.
    ''' </summary>
    Private notasFiscaisField() As NotaFiscal7

    ''' <summary>
    ''' ValorPago is stored as given; nothing here sums it from the notas.
    ''' </summary>
    Private valorPagoField As Decimal

    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = Value
        End Set
    End Property

    Public Property TransportadoraCNPJ() As Long
        Get
            Return Me.transportadoraCNPJField
        End Get
        Set
            Me.transportadoraCNPJField = Value
        End Set
    End Property

    Public Property CredenciadoCNPJ() As Long
        Get
            Return Me.credenciadoCNPJField
        End Get
        Set
            Me.credenciadoCNPJField = Value
        End Set
    End Property

    Public Property DataDeOperacao() As Date
        Get
            Return Me.dataDeOperacaoField
        End Get
        Set
            Me.dataDeOperacaoField = Value
        End Set
    End Property

    Public Property CIOT() As String
        Get
            Return Me.cIOTField
        End Get
        Set
            Me.cIOTField = Value
        End Set
    End Property

    Public Property DocumentoViagem() As String
        Get
            Return Me.documentoViagemField
        End Get
        Set
            Me.documentoViagemField = Value
        End Set
    End Property

    Public Property TransacaoDoCIOT() As Integer
        Get
            Return Me.transacaoDoCIOTField
        End Get
        Set
            Me.transacaoDoCIOTField = Value
        End Set
    End Property

    Public Property TipoDeCobranca() As TipoDeCobranca
        Get
            Return Me.tipoDeCobrancaField
        End Get
        Set
            Me.tipoDeCobrancaField = Value
        End Set
    End Property

    Public Property Status() As TransacaoStatus
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = Value
        End Set
    End Property

    Public Property NotasFiscais() As NotaFiscal7()
        Get
            Return Me.notasFiscaisField
        End Get
        Set
            Me.notasFiscaisField = Value
        End Set
    End Property

    Public Property ValorPago() As Decimal
        Get
            Return Me.valorPagoField
        End Get
        Set
            Me.valorPagoField = Value
        End Set
    End Property
End Class

End Namespace
