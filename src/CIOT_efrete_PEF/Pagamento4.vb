' Describes one payment of an operation in the ObterOperacaoTransporteObjects namespace under the
' XML type name Pagamento: a client id, registration and release dates, amount, type and category,
' a document, bank details, free text, and a PagamentoCancelamento object that records
' cancellation.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(TypeName:="Pagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")> _
Public Class Pagamento4

    ''' <summary>
    ''' IdPagamentoCliente is a free string; nothing in this class checks it for uniqueness across
    ''' payments.
    ''' </summary>
    Private idPagamentoClienteField As String

    ''' <summary>
    ''' Both dates are plain Date values, so neither can be absent; an unset date reads as
    ''' Date.MinValue.
    ''' </summary>
    Private dataDeRegistroField As Date

    Private dataDeLiberacaoField As Date

    Private valorField As Decimal

    ''' <summary>
    ''' TipoPagamento2 and CategoriaPagamento1 are plain enums and cannot be Nothing.
    ''' </summary>
    Private tipoPagamentoField As TipoPagamento2

    Private categoriaField As CategoriaPagamento1

    Private documentoField As String

    ''' <summary>
    ''' When Nothing, the bank details element is omitted; the InformacoesBancarias type is shared
    ''' with Viagem.
    ''' </summary>
    Private informacoesBancariasField As InformacoesBancarias

    Private informacaoAdicionalField As String

    ''' <summary>
    ''' Cancellation is a nested object rather than a flag: when it is Nothing the element is left
    ''' out, so a reader must check for Nothing before reading EstaCancelado, or a
    ''' NullReferenceException follows.
    ''' </summary>
    Private canceladoField As PagamentoCancelamento

    Public Property IdPagamentoCliente() As String
        Get
            Return Me.idPagamentoClienteField
        End Get
        Set
            Me.idPagamentoClienteField = Value
        End Set
    End Property

    Public Property DataDeRegistro() As Date
        Get
            Return Me.dataDeRegistroField
        End Get
        Set
            Me.dataDeRegistroField = Value
        End Set
    End Property

    Public Property DataDeLiberacao() As Date
        Get
            Return Me.dataDeLiberacaoField
        End Get
        Set
            Me.dataDeLiberacaoField = Value
        End Set
    End Property

    Public Property Valor() As Decimal
        Get
            Return Me.valorField
        End Get
        Set
            Me.valorField = Value
        End Set
    End Property

    Public Property TipoPagamento() As TipoPagamento2
        Get
            Return Me.tipoPagamentoField
        End Get
        Set
            Me.tipoPagamentoField = Value
        End Set
    End Property

    Public Property Categoria() As CategoriaPagamento1
        Get
            Return Me.categoriaField
        End Get
        Set
            Me.categoriaField = Value
        End Set
    End Property

    Public Property Documento() As String
        Get
            Return Me.documentoField
        End Get
        Set
            Me.documentoField = Value
        End Set
    End Property

    Public Property InformacoesBancarias() As InformacoesBancarias
        Get
            Return Me.informacoesBancariasField
        End Get
        Set
            Me.informacoesBancariasField = Value
        End Set
    End Property

    Public Property InformacaoAdicional() As String
        Get
            Return Me.informacaoAdicionalField
        End Get
        Set
            Me.informacaoAdicionalField = Value
        End Set
    End Property

    Public Property Cancelado() As PagamentoCancelamento
        Get
            Return Me.canceladoField
        End Get
        Set
            Me.canceladoField = Value
        End Set
    End Property
End Class

End Namespace
