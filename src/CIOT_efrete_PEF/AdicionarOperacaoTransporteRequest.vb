' Describes one transport operation to be added: TipoViagem, the matriz and filial CNPJ numbers,
' start and end dates, cargo code and weight, the Viagens with their notas fiscais, Pagamentos,
' Impostos, the parties involved, the Veiculos, and saque and transferencia counts and amounts. It
' extends Request and is shaped for XmlSerializer: the class maps to the objects namespace, while
' Viagens, Pagamentos, Contratado, Motorista and Veiculos are written as elements of the
' AdicionarOperacaoTransporte namespace. Optional scalars use Nullable(Of T) with IsNullable, so a
' missing value is written as an xsi:nil element instead of being left out. Each property here
' only stores and returns its field, with no checks.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
Public Class AdicionarOperacaoTransporteRequest
    Inherits Request

    Private tipoViagemField As TipoViagem

    ''' <summary>
    ''' Nothing (HasValue False) differs from False here: with IsNullable on the property, Nothing
    ''' is written as an xsi:nil element, while False is written as the literal false.
    ''' </summary>
    Private emissaoGratuitaField As System.Nullable(Of Boolean)

    Private bloquearNaoEquiparadoField As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Unlike FilialCNPJ this is a plain Long, so it cannot be absent and a request that never sets
    ''' it carries 0; being a number, it keeps no leading zeros.
    ''' </summary>
    Private matrizCNPJField As Long

    Private filialCNPJField As System.Nullable(Of Long)

    Private idOperacaoClienteField As String

    Private dataInicioViagemField As System.Nullable(Of Date)

    ''' <summary>
    ''' DataInicioViagem may be Nothing, but DataFimViagem is a plain Date with no empty state; a
    ''' request built without setting it carries Date.MinValue as its end date.
    ''' </summary>
    Private dataFimViagemField As Date

    ''' <summary>
    ''' Held as an Integer, so a code written with leading zeros loses them, and a value above
    ''' Integer.MaxValue (2,147,483,647) cannot be assigned.
    ''' </summary>
    Private codigoNCMNaturezaCargaField As Integer

    Private pesoCargaField As System.Nullable(Of Decimal)

    ''' <summary>
    ''' Arrays stay Nothing until assigned; the property returns this same array object, so changing
    ''' its elements changes the request itself.
    ''' </summary>
    Private viagensField() As Viagem

    Private impostosField As Impostos

    Private pagamentosField() As Pagamento

    Private contratadoField As Contratado

    Private motoristaField As Motorista

    Private destinatarioField As Destinatario

    Private contratanteField As Contratante

    Private subcontratanteField As Subcontratante

    Private consignatarioField As Consignatario

    Private tomadorServicoField As TomadorServico

    Private veiculosField() As Veiculo

    Private codigoIdentificacaoOperacaoPrincipalField As String

    ''' <summary>
    ''' Without an XmlElement attribute, XmlSerializer writes each of these string arrays inside a
    ''' wrapper element named after the property, one child per string. Viagens, Pagamentos and
    ''' Veiculos are instead written as repeated elements with no wrapper.
    ''' </summary>
    Private observacoesAoTransportadorField() As String

    Private observacoesAoCredenciadoField() As String

    ''' <summary>
    ''' Nothing is written as an xsi:nil element; a set value is written as the XML name of the enum
    ''' member.
    ''' </summary>
    Private entregaDocumentacaoField As System.Nullable(Of TipoEntregaDocumentacao)

    ''' <summary>
    ''' The four saque and transferencia fields are independent: no code here ties a count to its
    ''' amount, so a count of 0 alongside a non-zero amount is stored as given.
    ''' </summary>
    Private quantidadeSaquesField As System.Nullable(Of Integer)

    Private quantidadeTransferenciasField As System.Nullable(Of Integer)

    Private valorSaquesField As System.Nullable(Of Decimal)

    Private valorTransferenciasField As System.Nullable(Of Decimal)

    ''' <summary>
    ''' A plain enum, so a request that never sets it carries the enum's 0 value.
    ''' </summary>
    Public Property TipoViagem() As TipoViagem
        Get
            Return Me.tipoViagemField
        End Get
        Set
            Me.tipoViagemField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property EmissaoGratuita() As System.Nullable(Of Boolean)
        Get
            Return Me.emissaoGratuitaField
        End Get
        Set
            Me.emissaoGratuitaField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property BloquearNaoEquiparado() As System.Nullable(Of Boolean)
        Get
            Return Me.bloquearNaoEquiparadoField
        End Get
        Set
            Me.bloquearNaoEquiparadoField = Value
        End Set
    End Property

    Public Property MatrizCNPJ() As Long
        Get
            Return Me.matrizCNPJField
        End Get
        Set
            Me.matrizCNPJField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property FilialCNPJ() As System.Nullable(Of Long)
        Get
            Return Me.filialCNPJField
        End Get
        Set
            Me.filialCNPJField = Value
        End Set
    End Property

    Public Property IdOperacaoCliente() As String
        Get
            Return Me.idOperacaoClienteField
        End Get
        Set
            Me.idOperacaoClienteField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property DataInicioViagem() As System.Nullable(Of Date)
        Get
            Return Me.dataInicioViagemField
        End Get
        Set
            Me.dataInicioViagemField = Value
        End Set
    End Property

    Public Property DataFimViagem() As Date
        Get
            Return Me.dataFimViagemField
        End Get
        Set
            Me.dataFimViagemField = Value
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

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property PesoCarga() As System.Nullable(Of Decimal)
        Get
            Return Me.pesoCargaField
        End Get
        Set
            Me.pesoCargaField = Value
        End Set
    End Property

    ''' <summary>
    ''' A named XmlElement on an array writes each Viagem as its own Viagens element directly under
    ''' the request, with no wrapping list element; a request with two trips therefore emits two
    ''' sibling Viagens elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Viagens", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
    Public Property Viagens() As Viagem()
        Get
            Return Me.viagensField
        End Get
        Set
            Me.viagensField = Value
        End Set
    End Property

    Public Property Impostos() As Impostos
        Get
            Return Me.impostosField
        End Get
        Set
            Me.impostosField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Pagamentos", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
    Public Property Pagamentos() As Pagamento()
        Get
            Return Me.pagamentosField
        End Get
        Set
            Me.pagamentosField = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the element namespace changes: Contratado and Motorista are written in the
    ''' AdicionarOperacaoTransporte namespace, while Destinatario, Contratante and the other parties
    ''' below take the class's objects namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
    Public Property Contratado() As Contratado
        Get
            Return Me.contratadoField
        End Get
        Set
            Me.contratadoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
    Public Property Motorista() As Motorista
        Get
            Return Me.motoristaField
        End Get
        Set
            Me.motoristaField = Value
        End Set
    End Property

    Public Property Destinatario() As Destinatario
        Get
            Return Me.destinatarioField
        End Get
        Set
            Me.destinatarioField = Value
        End Set
    End Property

    Public Property Contratante() As Contratante
        Get
            Return Me.contratanteField
        End Get
        Set
            Me.contratanteField = Value
        End Set
    End Property

    Public Property Subcontratante() As Subcontratante
        Get
            Return Me.subcontratanteField
        End Get
        Set
            Me.subcontratanteField = Value
        End Set
    End Property

    Public Property Consignatario() As Consignatario
        Get
            Return Me.consignatarioField
        End Get
        Set
            Me.consignatarioField = Value
        End Set
    End Property

    Public Property TomadorServico() As TomadorServico
        Get
            Return Me.tomadorServicoField
        End Get
        Set
            Me.tomadorServicoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Veiculos", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>
    Public Property Veiculos() As Veiculo()
        Get
            Return Me.veiculosField
        End Get
        Set
            Me.veiculosField = Value
        End Set
    End Property

    ''' <summary>
    ''' Left Nothing, this string is omitted from the XML entirely, unlike the IsNullable
    ''' properties, which emit an xsi:nil element.
    ''' </summary>
    Public Property CodigoIdentificacaoOperacaoPrincipal() As String
        Get
            Return Me.codigoIdentificacaoOperacaoPrincipalField
        End Get
        Set
            Me.codigoIdentificacaoOperacaoPrincipalField = Value
        End Set
    End Property

    Public Property ObservacoesAoTransportador() As String()
        Get
            Return Me.observacoesAoTransportadorField
        End Get
        Set
            Me.observacoesAoTransportadorField = Value
        End Set
    End Property

    Public Property ObservacoesAoCredenciado() As String()
        Get
            Return Me.observacoesAoCredenciadoField
        End Get
        Set
            Me.observacoesAoCredenciadoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property EntregaDocumentacao() As System.Nullable(Of TipoEntregaDocumentacao)
        Get
            Return Me.entregaDocumentacaoField
        End Get
        Set
            Me.entregaDocumentacaoField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property QuantidadeSaques() As System.Nullable(Of Integer)
        Get
            Return Me.quantidadeSaquesField
        End Get
        Set
            Me.quantidadeSaquesField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property QuantidadeTransferencias() As System.Nullable(Of Integer)
        Get
            Return Me.quantidadeTransferenciasField
        End Get
        Set
            Me.quantidadeTransferenciasField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property ValorSaques() As System.Nullable(Of Decimal)
        Get
            Return Me.valorSaquesField
        End Get
        Set
            Me.valorSaquesField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public Property ValorTransferencias() As System.Nullable(Of Decimal)
        Get
            Return Me.valorTransferenciasField
        End Get
        Set
            Me.valorTransferenciasField = Value
        End Set
    End Property
End Class
End Namespace
