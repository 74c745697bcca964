' Describes one Viagem inside an AdicionarOperacaoTransporteRequest: its DocumentoViagem, origin
' and destination municipio codes, a ViagemValores breakdown, TipoPagamento, bank details and its
' notas fiscais. The class lives in the AdicionarOperacaoTransporte namespace, but Valores,
' TipoPagamento and InformacoesBancarias are written as elements of the objects namespace.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")> _
Public Class Viagem

    Private documentoViagemField As String

    ''' <summary>
    ''' The municipio codes are Integers, so they read 0 when unset and keep no leading zeros.
    ''' </summary>
    Private codigoMunicipioOrigemField As Integer

    Private codigoMunicipioDestinoField As Integer

    Private valoresField As ViagemValores

    ''' <summary>
    ''' TipoPagamento is a plain enum, so unlike InformacoesBancarias it cannot be left out.
    ''' </summary>
    Private tipoPagamentoField As TipoPagamento

    Private informacoesBancariasField As InformacoesBancarias

    ''' <summary>
    ''' NotaFiscal is a separate class from NotaFiscal6 and NotaFiscal7. Without an XmlElement
    ''' attribute, this array is written inside a NotasFiscais wrapper element with one child per
    ''' nota.
    ''' </summary>
    Private notasFiscaisField() As NotaFiscal

    Public Property DocumentoViagem() As String
        Get
            Return Me.documentoViagemField
        End Get
        Set
            Me.documentoViagemField = Value
        End Set
    End Property

    Public Property CodigoMunicipioOrigem() As Integer
        Get
            Return Me.codigoMunicipioOrigemField
        End Get
        Set
            Me.codigoMunicipioOrigemField = Value
        End Set
    End Property

    Public Property CodigoMunicipioDestino() As Integer
        Get
            Return Me.codigoMunicipioDestinoField
        End Get
        Set
            Me.codigoMunicipioDestinoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property Valores() As ViagemValores
        Get
            Return Me.valoresField
        End Get
        Set
            Me.valoresField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property TipoPagamento() As TipoPagamento
        Get
            Return Me.tipoPagamentoField
        End Get
        Set
            Me.tipoPagamentoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>
    Public Property InformacoesBancarias() As InformacoesBancarias
        Get
            Return Me.informacoesBancariasField
        End Get
        Set
            Me.informacoesBancariasField = Value
        End Set
    End Property

    Public Property NotasFiscais() As NotaFiscal()
        Get
            Return Me.notasFiscaisField
        End Get
        Set
            Me.notasFiscaisField = Value
        End Set
    End Property
End Class

End Namespace
