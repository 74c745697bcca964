' Holds the shared request base, the invoice structures returned by both date-range queries, and
' the error record carried in replies. Request supplies the token, integrator and version that
' each query request inherits. A reply holds an array of invoices, each invoice holds arrays of
' items, other entries and payments, and each item points to one transaction record. There are two
' parallel families: Credenciado types for the CNPJ query and Transportadora types for the
' MatrizCNPJ query. Their layouts match, except that the Transportadora invoice, item and payment
' carry a few extra fields. All are plain property bags read and written by XmlSerializer, so
' property names and declaration order decide the XML.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace CIOT_efrete_Faturamento

''' <summary>
''' Request is MustInherit. The XmlInclude entries let XmlSerializer write either query request
''' wherever a Request is declared, tagged with xsi:type, so each new request subclass must be
''' listed here too.
''' </summary>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest)),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public MustInherit Class Request
    
    ''' <summary>
    ''' Token and Integrador are plain strings with no checks here. A Nothing value leaves the
    ''' element out of the XML instead of sending an empty one.
    ''' </summary>
    Private tokenField As String
    
    Private integradorField As String
    
    ''' <summary>
    ''' Versao defaults to 0 and is always written, since an Integer cannot be left out.
    ''' </summary>
    Private versaoField As Integer
    
    ''' <summary>
    ''' Renaming a property changes the element name XmlSerializer writes. This holds for every
    ''' class in this file, so names must match what the service expects unless an XmlElement name
    ''' is added.
    ''' </summary>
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
''' One payment toward a CNPJ-side invoice: a date and an amount, both always written because
''' neither is nullable.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoCredenciadoFaturaPagamento
    
    ''' <summary>
    ''' A non-nullable Date reads back as Date.MinValue when its element is missing. A payment date
    ''' of 0001-01-01 can therefore mean the reply had no value.
    ''' </summary>
    Private dataField As Date
    
    ''' <summary>
    ''' Valor is Decimal, which keeps currency amounts exact when summed. For example, adding 0.10
    ''' three times gives exactly 0.30, with no binary rounding error.
    ''' </summary>
    Private valorField As Decimal
    
    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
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

''' <summary>
''' An invoice entry that is neither an item nor a payment. Tipo, TipoLancamento, Documento and
''' Detalhes are free text with no enumeration behind them, so any value the reply sends is kept as
''' it came.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoCredenciadoFaturaOutro
    
    ''' <summary>
    ''' Data and Valor follow the same rules as in the payment class: always written, and a default
    ''' value when missing on input.
    ''' </summary>
    Private dataField As Date
    
    Private valorField As Decimal
    
    ''' <summary>
    ''' Each string field is Nothing when its element is absent, so comparing or trimming it needs a
    ''' check first.
    ''' </summary>
    Private tipoField As String
    
    Private tipoLancamentoField As String
    
    Private documentoField As String
    
    Private detalhesField As String
    
    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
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
    
    Public Property Tipo() As String
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property
    
    Public Property TipoLancamento() As String
        Get
            Return Me.tipoLancamentoField
        End Get
        Set
            Me.tipoLancamentoField = value
        End Set
    End Property
    
    Public Property Documento() As String
        Get
            Return Me.documentoField
        End Get
        Set
            Me.documentoField = value
        End Set
    End Property
    
    Public Property Detalhes() As String
        Get
            Return Me.detalhesField
        End Get
        Set
            Me.detalhesField = value
        End Set
    End Property
End Class

''' <summary>
''' Transaction details behind one CNPJ-side invoice item. Id is text while Recibo is a 32-bit
''' Integer, so a receipt number above 2,147,483,647 in the XML makes XmlSerializer throw and the
''' whole reply fails to read.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoCredenciadoFaturaItemTransacao
    
    Private idField As String
    
    Private reciboField As Integer
    
    Private dataField As Date
    
    ''' <summary>
    ''' DocumentoViagem is free text with no format enforced here.
    ''' </summary>
    Private documentoViagemField As String
    
    ''' <summary>
    ''' The three freight adjustments are nullable and nil-able, so Nothing (sent as xsi:nil) is
    ''' different from a real 0. In Visual Basic, 5 + Nothing gives Nothing, so summing these across
    ''' items without checking HasValue can lose the whole total.
    ''' </summary>
    Private quantidadeDaMercadoriaNoDesembarqueField As System.Nullable(Of Decimal)
    
    Private valorDiferencaDeFreteField As System.Nullable(Of Decimal)
    
    Private valorQuebraDeFreteField As System.Nullable(Of Decimal)
    
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    Public Property Recibo() As Integer
        Get
            Return Me.reciboField
        End Get
        Set
            Me.reciboField = value
        End Set
    End Property
    
    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
        End Set
    End Property
    
    Public Property DocumentoViagem() As String
        Get
            Return Me.documentoViagemField
        End Get
        Set
            Me.documentoViagemField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property QuantidadeDaMercadoriaNoDesembarque() As System.Nullable(Of Decimal)
        Get
            Return Me.quantidadeDaMercadoriaNoDesembarqueField
        End Get
        Set
            Me.quantidadeDaMercadoriaNoDesembarqueField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ValorDiferencaDeFrete() As System.Nullable(Of Decimal)
        Get
            Return Me.valorDiferencaDeFreteField
        End Get
        Set
            Me.valorDiferencaDeFreteField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ValorQuebraDeFrete() As System.Nullable(Of Decimal)
        Get
            Return Me.valorQuebraDeFreteField
        End Get
        Set
            Me.valorQuebraDeFreteField = value
        End Set
    End Property
End Class

''' <summary>
''' One line of a CNPJ-side invoice: the CIOT string, its transaction and six Decimal amounts. The
''' amounts are independent fields, and nothing here totals them or checks them against the invoice.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoCredenciadoFaturaItem
    
    ''' <summary>
    ''' CIOT is kept as a string, so any leading zeros in the XML survive.
    ''' </summary>
    Private cIOTField As String
    
    ''' <summary>
    ''' Transacao is Nothing when its element is absent, so reading Transacao.Id needs a check
    ''' first.
    ''' </summary>
    Private transacaoField As FaturamentoCredenciadoFaturaItemTransacao
    
    ''' <summary>
    ''' Each of the six amounts defaults to 0 and is always serialized, so a missing element and a
    ''' real zero look the same after reading.
    ''' </summary>
    Private adiantamentoField As Decimal
    
    Private livreField As Decimal
    
    Private estadiaField As Decimal
    
    Private quitacaoField As Decimal
    
    Private frotaField As Decimal
    
    Private servicoField As Decimal
    
    Public Property CIOT() As String
        Get
            Return Me.cIOTField
        End Get
        Set
            Me.cIOTField = value
        End Set
    End Property
    
    Public Property Transacao() As FaturamentoCredenciadoFaturaItemTransacao
        Get
            Return Me.transacaoField
        End Get
        Set
            Me.transacaoField = value
        End Set
    End Property
    
    Public Property Adiantamento() As Decimal
        Get
            Return Me.adiantamentoField
        End Get
        Set
            Me.adiantamentoField = value
        End Set
    End Property
    
    Public Property Livre() As Decimal
        Get
            Return Me.livreField
        End Get
        Set
            Me.livreField = value
        End Set
    End Property
    
    Public Property Estadia() As Decimal
        Get
            Return Me.estadiaField
        End Get
        Set
            Me.estadiaField = value
        End Set
    End Property
    
    Public Property Quitacao() As Decimal
        Get
            Return Me.quitacaoField
        End Get
        Set
            Me.quitacaoField = value
        End Set
    End Property
    
    Public Property Frota() As Decimal
        Get
            Return Me.frotaField
        End Get
        Set
            Me.frotaField = value
        End Set
    End Property
    
    Public Property Servico() As Decimal
        Get
            Return Me.servicoField
        End Get
        Set
            Me.servicoField = value
        End Set
    End Property
End Class

''' <summary>
''' Invoice returned by the CNPJ query. Tipo and Status use the Transportadora enum types, which the
''' other invoice family shares.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoCredenciadoFatura
    
    ''' <summary>
    ''' Fechamento and Vencimento are non-nullable dates: always present in output, and
    ''' Date.MinValue when missing on input.
    ''' </summary>
    Private fechamentoField As Date
    
    Private vencimentoField As Date
    
    ''' <summary>
    ''' Credenciado is plain text; it takes the place of Transportadora in the MatrizCNPJ invoice.
    ''' </summary>
    Private credenciadoField As String
    
    ''' <summary>
    ''' Numero is a 64-bit Long, so values up to 9,223,372,036,854,775,807 read without overflow.
    ''' </summary>
    Private numeroField As Long
    
    ''' <summary>
    ''' Taxa and Tarifa are separate Decimals. Nothing here links them to the item amounts or
    ''' derives one from the other.
    ''' </summary>
    Private taxaField As Decimal
    
    Private tarifaField As Decimal
    
    ''' <summary>
    ''' A non-nullable enum is always written. When reading, text that the enum does not declare
    ''' makes XmlSerializer throw, so the whole reply fails, not just this field.
    ''' </summary>
    Private tipoField As FaturamentoTransportadoraTipoFatura
    
    Private statusField As FaturamentoTransportadoraTipoStatus
    
    ''' <summary>
    ''' Itens, Outros and Pagamentos are independent arrays with no cross-references. Any of them is
    ''' Nothing when its wrapper element is absent.
    ''' </summary>
    Private itensField() As FaturamentoCredenciadoFaturaItem
    
    Private outrosField() As FaturamentoCredenciadoFaturaOutro
    
    ''' <summary>
    ''' The payments array holds the short payment shape with only Data and Valor; interest and fine
    ''' fields exist only on the MatrizCNPJ side.
    ''' </summary>
    Private pagamentosField() As FaturamentoCredenciadoFaturaPagamento
    
    Public Property Fechamento() As Date
        Get
            Return Me.fechamentoField
        End Get
        Set
            Me.fechamentoField = value
        End Set
    End Property
    
    Public Property Vencimento() As Date
        Get
            Return Me.vencimentoField
        End Get
        Set
            Me.vencimentoField = value
        End Set
    End Property
    
    Public Property Credenciado() As String
        Get
            Return Me.credenciadoField
        End Get
        Set
            Me.credenciadoField = value
        End Set
    End Property
    
    Public Property Numero() As Long
        Get
            Return Me.numeroField
        End Get
        Set
            Me.numeroField = value
        End Set
    End Property
    
    Public Property Taxa() As Decimal
        Get
            Return Me.taxaField
        End Get
        Set
            Me.taxaField = value
        End Set
    End Property
    
    Public Property Tarifa() As Decimal
        Get
            Return Me.tarifaField
        End Get
        Set
            Me.tarifaField = value
        End Set
    End Property
    
    Public Property Tipo() As FaturamentoTransportadoraTipoFatura
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property
    
    Public Property Status() As FaturamentoTransportadoraTipoStatus
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    Public Property Itens() As FaturamentoCredenciadoFaturaItem()
        Get
            Return Me.itensField
        End Get
        Set
            Me.itensField = value
        End Set
    End Property
    
    Public Property Outros() As FaturamentoCredenciadoFaturaOutro()
        Get
            Return Me.outrosField
        End Get
        Set
            Me.outrosField = value
        End Set
    End Property
    
    Public Property Pagamentos() As FaturamentoCredenciadoFaturaPagamento()
        Get
            Return Me.pagamentosField
        End Get
        Set
            Me.pagamentosField = value
        End Set
    End Property
End Class

''' <summary>
''' Payment toward a MatrizCNPJ-side invoice. It adds Juros and Multa to the CNPJ-side shape, as
''' separate Decimals that are never added into Valor here. For example, Valor 100.00, Juros 1.50
''' and Multa 2.00 stay three values, and a total of 103.50 has to be computed by the caller.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoTransportadoraFaturaPagamento
    
    Private dataField As Date
    
    Private valorField As Decimal
    
    Private jurosField As Decimal
    
    Private multaField As Decimal
    
    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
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
    
    Public Property Juros() As Decimal
        Get
            Return Me.jurosField
        End Get
        Set
            Me.jurosField = value
        End Set
    End Property
    
    Public Property Multa() As Decimal
        Get
            Return Me.multaField
        End Get
        Set
            Me.multaField = value
        End Set
    End Property
End Class

''' <summary>
''' Same fields as FaturamentoCredenciadoFaturaOutro, but a separate class, so instances of one
''' cannot be assigned to the other. Copying between the families needs field-by-field assignment.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoTransportadoraFaturaOutro
    
    ''' <summary>
    ''' Same defaulting rules as the CNPJ-side entry: Date and Decimal are always written, and the
    ''' strings are left out when Nothing.
    ''' </summary>
    Private dataField As Date
    
    Private valorField As Decimal
    
    Private tipoField As String
    
    Private tipoLancamentoField As String
    
    Private documentoField As String
    
    Private detalhesField As String
    
    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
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
    
    Public Property Tipo() As String
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property
    
    Public Property TipoLancamento() As String
        Get
            Return Me.tipoLancamentoField
        End Get
        Set
            Me.tipoLancamentoField = value
        End Set
    End Property
    
    Public Property Documento() As String
        Get
            Return Me.documentoField
        End Get
        Set
            Me.documentoField = value
        End Set
    End Property
    
    Public Property Detalhes() As String
        Get
            Return Me.detalhesField
        End Get
        Set
            Me.detalhesField = value
        End Set
    End Property
End Class

''' <summary>
''' Transaction record for a MatrizCNPJ-side item. It matches the CNPJ-side transaction field for
''' field and is kept as its own type for the same reason.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoTransportadoraFaturaItemTransacao
    
    Private idField As String
    
    ''' <summary>
    ''' Recibo has the same 32-bit limit as on the CNPJ side.
    ''' </summary>
    Private reciboField As Integer
    
    Private dataField As Date
    
    Private documentoViagemField As String
    
    ''' <summary>
    ''' Nullable and nil-able like the CNPJ-side counterparts, so Nothing is not zero and arithmetic
    ''' needs HasValue checks.
    ''' </summary>
    Private quantidadeDaMercadoriaNoDesembarqueField As System.Nullable(Of Decimal)
    
    Private valorDiferencaDeFreteField As System.Nullable(Of Decimal)
    
    Private valorQuebraDeFreteField As System.Nullable(Of Decimal)
    
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    Public Property Recibo() As Integer
        Get
            Return Me.reciboField
        End Get
        Set
            Me.reciboField = value
        End Set
    End Property
    
    Public Property Data() As Date
        Get
            Return Me.dataField
        End Get
        Set
            Me.dataField = value
        End Set
    End Property
    
    Public Property DocumentoViagem() As String
        Get
            Return Me.documentoViagemField
        End Get
        Set
            Me.documentoViagemField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property QuantidadeDaMercadoriaNoDesembarque() As System.Nullable(Of Decimal)
        Get
            Return Me.quantidadeDaMercadoriaNoDesembarqueField
        End Get
        Set
            Me.quantidadeDaMercadoriaNoDesembarqueField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ValorDiferencaDeFrete() As System.Nullable(Of Decimal)
        Get
            Return Me.valorDiferencaDeFreteField
        End Get
        Set
            Me.valorDiferencaDeFreteField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ValorQuebraDeFrete() As System.Nullable(Of Decimal)
        Get
            Return Me.valorQuebraDeFreteField
        End Get
        Set
            Me.valorQuebraDeFreteField = value
        End Set
    End Property
End Class

''' <summary>
''' One line of a MatrizCNPJ-side invoice. Beyond the CNPJ-side item it adds DataDeclaracao,
''' IdOperacaoCliente and an item-level Tipo enum.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoTransportadoraFaturaItem
    
    ''' <summary>
    ''' DataDeclaracao is declared first, so XmlSerializer writes it before CIOT; reordering these
    ''' fields changes the element order in the XML.
    ''' </summary>
    Private dataDeclaracaoField As Date
    
    Private cIOTField As String
    
    ''' <summary>
    ''' IdOperacaoCliente is a string with no format rule enforced here, and Nothing leaves the
    ''' element out.
    ''' </summary>
    Private idOperacaoClienteField As String
    
    ''' <summary>
    ''' Transacao follows the same rule as on the CNPJ side: Nothing when absent, so check it before
    ''' use.
    ''' </summary>
    Private transacaoField As FaturamentoTransportadoraFaturaItemTransacao
    
    ''' <summary>
    ''' The six amounts behave as on the CNPJ-side item: always written, 0 when missing, and never
    ''' totalled here.
    ''' </summary>
    Private adiantamentoField As Decimal
    
    Private livreField As Decimal
    
    Private estadiaField As Decimal
    
    Private quitacaoField As Decimal
    
    Private frotaField As Decimal
    
    Private servicoField As Decimal
    
    ''' <summary>
    ''' Tipo is the item-level enum, separate from the invoice-level
    ''' FaturamentoTransportadoraTipoFatura. When unset it holds the enum's zero value, which is
    ''' still written.
    ''' </summary>
    Private tipoField As FaturamentoTransportadoraFaturaItemTipo
    
    Public Property DataDeclaracao() As Date
        Get
            Return Me.dataDeclaracaoField
        End Get
        Set
            Me.dataDeclaracaoField = value
        End Set
    End Property
    
    Public Property CIOT() As String
        Get
            Return Me.cIOTField
        End Get
        Set
            Me.cIOTField = value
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
    
    Public Property Transacao() As FaturamentoTransportadoraFaturaItemTransacao
        Get
            Return Me.transacaoField
        End Get
        Set
            Me.transacaoField = value
        End Set
    End Property
    
    Public Property Adiantamento() As Decimal
        Get
            Return Me.adiantamentoField
        End Get
        Set
            Me.adiantamentoField = value
        End Set
    End Property
    
    Public Property Livre() As Decimal
        Get
            Return Me.livreField
        End Get
        Set
            Me.livreField = value
        End Set
    End Property
    
    Public Property Estadia() As Decimal
        Get
            Return Me.estadiaField
        End Get
        Set
            Me.estadiaField = value
        End Set
    End Property
    
    Public Property Quitacao() As Decimal
        Get
            Return Me.quitacaoField
        End Get
        Set
            Me.quitacaoField = value
        End Set
    End Property
    
    Public Property Frota() As Decimal
        Get
            Return Me.frotaField
        End Get
        Set
            Me.frotaField = value
        End Set
    End Property
    
    Public Property Servico() As Decimal
        Get
            Return Me.servicoField
        End Get
        Set
            Me.servicoField = value
        End Set
    End Property
    
    Public Property Tipo() As FaturamentoTransportadoraFaturaItemTipo
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property
End Class

''' <summary>
''' Invoice returned by the MatrizCNPJ query. It mirrors FaturamentoCredenciadoFatura, with
''' Transportadora in place of Credenciado and with the richer item and payment types.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoTransportadoraFatura
    
    Private fechamentoField As Date
    
    Private vencimentoField As Date
    
    ''' <summary>
    ''' Transportadora is plain text and is the only field naming the party on this side.
    ''' </summary>
    Private transportadoraField As String
    
    Private numeroField As Long
    
    Private taxaField As Decimal
    
    Private tarifaField As Decimal
    
    Private tipoField As FaturamentoTransportadoraTipoFatura
    
    ''' <summary>
    ''' Tipo and Status are the same enum types used by the CNPJ invoice, so changing either enum
    ''' affects both invoice families.
    ''' </summary>
    Private statusField As FaturamentoTransportadoraTipoStatus
    
    ''' <summary>
    ''' Each array is Nothing when its wrapper is missing and empty when the wrapper has no
    ''' children, so a loop needs a Nothing check first.
    ''' </summary>
    Private itensField() As FaturamentoTransportadoraFaturaItem
    
    Private outrosField() As FaturamentoTransportadoraFaturaOutro
    
    Private pagamentosField() As FaturamentoTransportadoraFaturaPagamento
    
    Public Property Fechamento() As Date
        Get
            Return Me.fechamentoField
        End Get
        Set
            Me.fechamentoField = value
        End Set
    End Property
    
    Public Property Vencimento() As Date
        Get
            Return Me.vencimentoField
        End Get
        Set
            Me.vencimentoField = value
        End Set
    End Property
    
    Public Property Transportadora() As String
        Get
            Return Me.transportadoraField
        End Get
        Set
            Me.transportadoraField = value
        End Set
    End Property
    
    Public Property Numero() As Long
        Get
            Return Me.numeroField
        End Get
        Set
            Me.numeroField = value
        End Set
    End Property
    
    Public Property Taxa() As Decimal
        Get
            Return Me.taxaField
        End Get
        Set
            Me.taxaField = value
        End Set
    End Property
    
    Public Property Tarifa() As Decimal
        Get
            Return Me.tarifaField
        End Get
        Set
            Me.tarifaField = value
        End Set
    End Property
    
    Public Property Tipo() As FaturamentoTransportadoraTipoFatura
        Get
            Return Me.tipoField
        End Get
        Set
            Me.tipoField = value
        End Set
    End Property
    
    Public Property Status() As FaturamentoTransportadoraTipoStatus
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    Public Property Itens() As FaturamentoTransportadoraFaturaItem()
        Get
            Return Me.itensField
        End Get
        Set
            Me.itensField = value
        End Set
    End Property
    
    Public Property Outros() As FaturamentoTransportadoraFaturaOutro()
        Get
            Return Me.outrosField
        End Get
        Set
            Me.outrosField = value
        End Set
    End Property
    
    Public Property Pagamentos() As FaturamentoTransportadoraFaturaPagamento()
        Get
            Return Me.pagamentosField
        End Get
        Set
            Me.pagamentosField = value
        End Set
    End Property
End Class

''' <summary>
''' Error detail placed in Response.Excecao. It shares the base XML namespace with Request and
''' Response, not the query namespace.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public Class Excecao
    
    ''' <summary>
    ''' Mensagem is the only field, and it is Nothing when the element is absent, so string
    ''' operations on it need a check.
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

End Namespace
