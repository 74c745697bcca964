' Request payloads for the freight web service. A MustInherit base class carries a token, an
' integrator string and a version number, and each concrete request class adds the fields its call
' needs. XmlInclude attributes on the base list the derived requests, so XmlSerializer can write a
' value declared as Request with an xsi:type naming the concrete class and can read it back to
' that class. A derived request missing from that list raises an InvalidOperationException when
' serialized through the base type. Properties only store values; nothing is checked before
' sending.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
''' <summary>
''' Each request class inherits Token, Integrador and Versao from here. Because the class is
''' MustInherit, only its subclasses can be created, and any new subclass needs an XmlInclude line
''' in the list below.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/objects")>
<XmlInclude(GetType(AdicionarOperacaoTransporteRequest))>
<XmlInclude(GetType(CancelarOperacaoTransporteRequest))>
<XmlInclude(GetType(RetificarOperacaoTransporteRequest))>
<XmlInclude(GetType(EncerrarOperacaoTransporteRequest))>
<XmlInclude(GetType(AdicionarViagemRequest))>
<XmlInclude(GetType(AdicionarPagamentoRequest))>
<XmlInclude(GetType(CancelarPagamentoRequest))>
<XmlInclude(GetType(AlterarDataLiberacaoPagamentoRequest))>
<XmlInclude(GetType(ObterOperacaoTransporteParaImpressaoRequest))>
<XmlInclude(GetType(ConsultarDownloadDocumentoRequest))>
<XmlInclude(GetType(DownloadDocumentoRequest))>
<XmlInclude(GetType(ObterOperacaoTransportePdfRequest))>
<XmlInclude(GetType(ObterOperacoesTransporteAgrupadasPdfRequest))>
<XmlInclude(GetType(ObterOperacaoTransporteRequest))>
<XmlInclude(GetType(AbonarQuebraDeFreteRequest))>
<XmlInclude(GetType(ObterTransacoesRequest))>
<XmlInclude(GetType(ObterVinculoParaTransporteRequest))>
<XmlInclude(GetType(ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest))>
<XmlInclude(GetType(AdicionarDadosBancariosRequest))>
<XmlInclude(GetType(AdicionarValeFreteRequest))>
<XmlInclude(GetType(RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest))>
<XmlInclude(GetType(RegistrarPagamentoRequest))>
<XmlInclude(GetType(RegistrarPagamentoQuitacaoRequest))>
<XmlInclude(GetType(AlterarEntregaDocumentacaoRequest))>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public MustInherit Class Request
    Inherits Object

    ''' <summary>
    ''' A string sent with every request; if it is left as Nothing, the element is dropped.
    ''' </summary>
    Private tokenField As String

    Private integradorField As String

    ''' <summary>
    ''' An Integer with no nullable wrapper, so every request carries a version element and an unset
    ''' version is sent as 0.
    ''' </summary>
    Private versaoField As Integer

    '''<remarks/>
    Public Property Token() As String
        Get
            Return Me.tokenField
        End Get
        Set(value As String)
            Me.tokenField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Integrador() As String
        Get
            Return Me.integradorField
        End Get
        Set(value As String)
            Me.integradorField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Versao() As Integer
        Get
            Return Me.versaoField
        End Get
        Set(value As Integer)
            Me.versaoField = Value
        End Set
    End Property
End Class

''' <summary>
''' A flat request that takes parties as strings instead of the Long-based Contratado and Motorista
''' classes, so tax numbers keep leading zeros: 00123 stays 00123 here but would become 123 in
''' Contratado.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class AdicionarValeFreteRequest
    Inherits Request

    Private contratanteCpfOuCnpjField As String

    Private contratadoCpfOuCnpjField As String

    ''' <summary>
    ''' The one numeric party identifier in this request, so the leading-zero loss described for
    ''' Contratado applies only to this value.
    ''' </summary>
    Private contratadoRNTRCField As Long

    Private contratadoPlacaField As String

    Private motoristaCPFField As String

    Private motoristaCelularField As String

    ''' <summary>
    ''' A Decimal that is always sent; an unset amount is 0.
    ''' </summary>
    Private valorField As Decimal

    Private idOperacaoClienteField As String

    '''<remarks/>
    Public Property ContratanteCpfOuCnpj() As String
        Get
            Return Me.contratanteCpfOuCnpjField
        End Get
        Set(value As String)
            Me.contratanteCpfOuCnpjField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property ContratadoCpfOuCnpj() As String
        Get
            Return Me.contratadoCpfOuCnpjField
        End Get
        Set(value As String)
            Me.contratadoCpfOuCnpjField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property ContratadoRNTRC() As Long
        Get
            Return Me.contratadoRNTRCField
        End Get
        Set(value As Long)
            Me.contratadoRNTRCField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property ContratadoPlaca() As String
        Get
            Return Me.contratadoPlacaField
        End Get
        Set(value As String)
            Me.contratadoPlacaField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property MotoristaCPF() As String
        Get
            Return Me.motoristaCPFField
        End Get
        Set(value As String)
            Me.motoristaCPFField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property MotoristaCelular() As String
        Get
            Return Me.motoristaCelularField
        End Get
        Set(value As String)
            Me.motoristaCelularField = Value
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
    Public Property IdOperacaoCliente() As String
        Get
            Return Me.idOperacaoClienteField
        End Get
        Set(value As String)
            Me.idOperacaoClienteField = Value
        End Set
    End Property
End Class

''' <summary>
''' Identifies an operation by its code string and carries one delivery setting for its
''' documentation.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class AlterarEntregaDocumentacaoRequest
    Inherits Request

    Private codigoIdentificacaoOperacaoField As String

    Private entregaDocumentacaoField As TipoEntregaDocumentacao

    '''<remarks/>
    Public Property CodigoIdentificacaoOperacao() As String
        Get
            Return Me.codigoIdentificacaoOperacaoField
        End Get
        Set(value As String)
            Me.codigoIdentificacaoOperacaoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property EntregaDocumentacao() As TipoEntregaDocumentacao
        Get
            Return Me.entregaDocumentacaoField
        End Get
        Set(value As TipoEntregaDocumentacao)
            Me.entregaDocumentacaoField = Value
        End Set
    End Property
End Class

''' <summary>
''' An operation code plus an array of NotaFiscal5 items.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class RegistrarPagamentoQuitacaoRequest
    Inherits Request

    Private codigoIdentificacaoOperacaoField As String

    Private notasFiscaisField() As NotaFiscal5

    '''<remarks/>
    Public Property CodigoIdentificacaoOperacao() As String
        Get
            Return Me.codigoIdentificacaoOperacaoField
        End Get
        Set(value As String)
            Me.codigoIdentificacaoOperacaoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlArray(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects/RegistrarPagamentoQuitacao")>
    Public Property NotasFiscais() As NotaFiscal5()
        Get
            Return Me.notasFiscaisField
        End Get
        Set(value As NotaFiscal5())
            Me.notasFiscaisField = Value
        End Set
    End Property
End Class

''' <summary>
''' Records one payment against an operation, identified by its code, with a category and an amount.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class RegistrarPagamentoRequest
    Inherits Request

    Private codigoIdentificacaoOperacaoField As String

    ''' <summary>
    ''' Not nullable, unlike Pagamento.Categoria, so a category is always sent, even when it was
    ''' never assigned.
    ''' </summary>
    Private categoriaField As CategoriaPagamento

    ''' <summary>
    ''' A Decimal that is always written; an unset amount is 0.
    ''' </summary>
    Private valorField As Decimal

    '''<remarks/>
    Public Property CodigoIdentificacaoOperacao() As String
        Get
            Return Me.codigoIdentificacaoOperacaoField
        End Get
        Set(value As String)
            Me.codigoIdentificacaoOperacaoField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property Categoria() As CategoriaPagamento
        Get
            Return Me.categoriaField
        End Get
        Set(value As CategoriaPagamento)
            Me.categoriaField = Value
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
''' An operation code plus an array of NotaFiscal4 items.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class RegistrarQuantidadeDaMercadoriaNoDesembarqueRequest
    Inherits Request

    Private codigoIdentificacaoOperacaoField As String

    Private notasFiscaisField() As NotaFiscal4

    '''<remarks/>
    Public Property CodigoIdentificacaoOperacao() As String
        Get
            Return Me.codigoIdentificacaoOperacaoField
        End Get
        Set(value As String)
            Me.codigoIdentificacaoOperacaoField = Value
        End Set
    End Property

    '''<remarks/>
    <XmlArray(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects/RegistrarQuantidadeDaMercadoriaNoDesembarque")>
    Public Property NotasFiscais() As NotaFiscal4()
        Get
            Return Me.notasFiscaisField
        End Get
        Set(value As NotaFiscal4())
            Me.notasFiscaisField = Value
        End Set
    End Property
End Class

''' <summary>
''' Looks up by a Long CNPJ and a string client operation id, so the CNPJ loses leading zeros while
''' the id keeps its exact text.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteRequest
    Inherits Request

    Private matrizCNPJField As Long

    Private idOperacaoClienteField As String

    '''<remarks/>
    Public Property MatrizCNPJ() As Long
        Get
            Return Me.matrizCNPJField
        End Get
        Set(value As Long)
            Me.matrizCNPJField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property IdOperacaoCliente() As String
        Get
            Return Me.idOperacaoClienteField
        End Get
        Set(value As String)
            Me.idOperacaoClienteField = Value
        End Set
    End Property
End Class

''' <summary>
''' Three Long identifiers plus a vehicle list. Each Long is sent as 0 when unset and cannot keep
''' leading zeros.
''' </summary>
<Serializable()>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
<GeneratedCode("System.Xml", "4.8.9340.0")>
Public Class ObterVinculoParaTransporteRequest
    Inherits Request

    Private transportadoraInteressadaCNPJField As Long

    Private cNPJField As Long

    Private rNTRCField As Long

    ''' <summary>
    ''' An array without XmlArray: Nothing omits the Veiculos element, while an empty array writes
    ''' it with no items.
    ''' </summary>
    Private veiculosField() As VeiculoRequest

    '''<remarks/>
    Public Property TransportadoraInteressadaCNPJ() As Long
        Get
            Return Me.transportadoraInteressadaCNPJField
        End Get
        Set(value As Long)
            Me.transportadoraInteressadaCNPJField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property CNPJ() As Long
        Get
            Return Me.cNPJField
        End Get
        Set(value As Long)
            Me.cNPJField = Value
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

    '''<remarks/>
    Public Property Veiculos() As VeiculoRequest()
        Get
            Return Me.veiculosField
        End Get
        Set(value As VeiculoRequest())
            Me.veiculosField = Value
        End Set
    End Property
End Class
End Namespace
