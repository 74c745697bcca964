Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ' The service's data types that CIOT_Target reads or writes, with only the members it uses.
    ' A member with an XxxSpecified companion is written only when that flag is True.

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class TransportadorRequest
        ''' <summary>
        ''' Instrucao defaults to 0 like any Integer, and assigning it does not change
        ''' InstrucaoSpecified. For example, setting Instrucao = 2 while the flag stays False sends
        ''' a request with no Instrucao element at all, so the value and the flag must be set
        ''' together.
        ''' </summary>
        Public Property Instrucao As Integer
        <XmlIgnore> Public Property InstrucaoSpecified As Boolean
        ''' <summary>
        ''' Plain strings such as RNTRC have no flag. The serializer leaves one out when it is
        ''' Nothing and writes it otherwise, so clearing a field means setting it back to Nothing.
        ''' </summary>
        Public Property RNTRC As String
        Public Property CPFCNPJ As String
        Public Property RazaoSocial As String
        Public Property NomeFantasia As String
        Public Property NomeContato As String
        Public Property CargoContato As String
        Public Property CPFCNPJContato As String
        Public Property EmailContato As String
        Public Property RGContato As String
        Public Property OrgaoEmissorRgContato As String
        Public Property TelefoneFixoContato As String
        ''' <summary>
        ''' Unlike its neighbours, this string also has a flag, so an assigned number is still
        ''' dropped while TelefoneFixoContatoSpecified is False. The same holds for
        ''' TelefoneCelularContato, TelefoneFixo and TelefoneCelular.
        ''' </summary>
        <XmlIgnore> Public Property TelefoneFixoContatoSpecified As Boolean
        Public Property TelefoneCelularContato As String
        <XmlIgnore> Public Property TelefoneCelularContatoSpecified As Boolean
        ''' <summary>
        ''' An unset Date holds Date.MinValue (0001-01-01). The flag keeps that default off the
        ''' wire, so set the flag only after assigning a real date.
        ''' </summary>
        Public Property DataNascimentoContato As Date
        <XmlIgnore> Public Property DataNascimentoContatoSpecified As Boolean
        Public Property Nome As String
        Public Property Sobrenome As String
        Public Property DataNascimento As Date
        <XmlIgnore> Public Property DataNascimentoSpecified As Boolean
        Public Property RG As String
        Public Property OrgaoEmissorRg As String
        Public Property CNH As String
        Public Property TipoCNH As String
        Public Property DataValidadeCNH As Date
        <XmlIgnore> Public Property DataValidadeCNHSpecified As Boolean
        Public Property Sexo As String
        Public Property InscricaoEstadual As String
        Public Property DataInscricao As Date
        <XmlIgnore> Public Property DataInscricaoSpecified As Boolean
        Public Property Endereco As String
        Public Property NumeroEndereco As String
        Public Property EnderecoComplemento As String
        Public Property Bairro As String
        Public Property CEP As String
        ''' <summary>
        ''' CodigoIBGEMunicipio is an Integer with a flag, so a code of 0 cannot be told apart from
        ''' no code unless the flag is checked. The serializer writes the number as it is, with no
        ''' range check.
        ''' </summary>
        Public Property CodigoIBGEMunicipio As Integer
        <XmlIgnore> Public Property CodigoIBGEMunicipioSpecified As Boolean
        Public Property IdentificadorEndereco As String
        Public Property TelefoneFixo As String
        <XmlIgnore> Public Property TelefoneFixoSpecified As Boolean
        Public Property TelefoneCelular As String
        <XmlIgnore> Public Property TelefoneCelularSpecified As Boolean
        ''' <summary>
        ''' EstadoCivil travels as a bare Integer. Nothing here limits it to a set of values, so the
        ''' service receives whatever number is assigned.
        ''' </summary>
        Public Property EstadoCivil As Integer
        <XmlIgnore> Public Property EstadoCivilSpecified As Boolean
        Public Property Email As String
        ''' <summary>
        ''' The bank fields are all strings, so leading zeros in CodigoBanco or CodigoAgencia
        ''' survive serialization exactly as given.
        ''' </summary>
        Public Property CodigoBanco As String
        Public Property CodigoAgencia As String
        Public Property DigitoAgencia As String
        Public Property ContaCorrente As String
        Public Property DigitoContaCorrente As String
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class TransportadorResponse
        ''' <summary>
        ''' When XmlSerializer reads a reply, any element the reply lacks leaves its property at the
        ''' default. So Erro and CPFCNPJ are both Nothing when the reply carries neither.
        ''' </summary>
        Public Property Erro As ErroResponse
        Public Property CPFCNPJ As String
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class BuscaTransportadorRequest
        ''' <summary>
        ''' With no Specified flags, both paging Integers are always written, as 0 when left unset,
        ''' and CPFCNPJ is omitted when Nothing.
        ''' </summary>
        Public Property QuantidadeItensPorPagina As Integer
        Public Property NumeroPagina As Integer
        Public Property CPFCNPJ As String
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class MotoristaResponse
        Public Property Erro As ErroResponse
        Public Property IdMotorista As Integer
        Public Property Nome As String
        Public Property CPF As String
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class ResultadoPaginadoMotoristaResponse
        Public Property Erro As ErroResponse
        ''' <summary>
        ''' IsNullable makes a Nothing array appear as a nil Itens element. On reading, Itens is
        ''' Nothing when the reply has it nil or absent, and an empty array when the element is
        ''' present but holds no items, so callers must test for Nothing before looping.
        ''' </summary>
        <XmlArray(IsNullable:=True)> Public Property Itens As MotoristaResponse()
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class BuscaMotoristaRequest
        Public Property QuantidadeItensPorPagina As Integer
        Public Property NumeroPagina As Integer
        Public Property CPFCNPJTransportador As String
        Public Property CPF As String
        ''' <summary>
        ''' Ativo has no flag, so every search sends it, as False unless set; a search cannot omit
        ''' it.
        ''' </summary>
        Public Property Ativo As Boolean
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class OperacaoTransporteRequest
        Public Property Instrucao As Integer
        <XmlIgnore> Public Property InstrucaoSpecified As Boolean
        Public Property IdIntegrador As String
        Public Property NCM As String
        Public Property ProprietarioCarga As Integer
        <XmlIgnore> Public Property ProprietarioCargaSpecified As Boolean
        ''' <summary>
        ''' PesoCarga is a Decimal. For example, setting PesoCarga = 1500.5 without
        ''' PesoCargaSpecified = True sends no weight. The same pairing applies to every flagged
        ''' value member below, including the Boolean ParcelaUnica, where False with its flag True
        ''' is sent as false rather than omitted.
        ''' </summary>
        Public Property PesoCarga As Decimal
        <XmlIgnore> Public Property PesoCargaSpecified As Boolean
        Public Property TipoOperacao As Integer
        <XmlIgnore> Public Property TipoOperacaoSpecified As Boolean
        Public Property MunicipioOrigemCodigoIBGE As Integer
        <XmlIgnore> Public Property MunicipioOrigemCodigoIBGESpecified As Boolean
        Public Property MunicipioDestinoCodigoIBGE As Integer
        <XmlIgnore> Public Property MunicipioDestinoCodigoIBGESpecified As Boolean
        Public Property DataHoraInicio As Date
        <XmlIgnore> Public Property DataHoraInicioSpecified As Boolean
        Public Property DataHoraTermino As Date
        <XmlIgnore> Public Property DataHoraTerminoSpecified As Boolean
        Public Property CPFCNPJContratado As String
        Public Property ValorFrete As Decimal
        <XmlIgnore> Public Property ValorFreteSpecified As Boolean
        Public Property ValorCombustivel As Decimal
        <XmlIgnore> Public Property ValorCombustivelSpecified As Boolean
        Public Property ValorPedagio As Decimal
        <XmlIgnore> Public Property ValorPedagioSpecified As Boolean
        Public Property ValorDespesas As Decimal
        <XmlIgnore> Public Property ValorDespesasSpecified As Boolean
        Public Property ValorImpostoSestSenat As Decimal
        <XmlIgnore> Public Property ValorImpostoSestSenatSpecified As Boolean
        Public Property ValorImpostoIRRF As Decimal
        <XmlIgnore> Public Property ValorImpostoIRRFSpecified As Boolean
        Public Property ValorImpostoINSS As Decimal
        <XmlIgnore> Public Property ValorImpostoINSSSpecified As Boolean
        Public Property ValorImpostoIcmsIssqn As Decimal
        <XmlIgnore> Public Property ValorImpostoIcmsIssqnSpecified As Boolean
        Public Property ValorImpostoISS As Decimal
        <XmlIgnore> Public Property ValorImpostoISSSpecified As Boolean
        Public Property ParcelaUnica As Boolean
        <XmlIgnore> Public Property ParcelaUnicaSpecified As Boolean
        Public Property ModoCompraValePedagio As Integer
        <XmlIgnore> Public Property ModoCompraValePedagioSpecified As Boolean
        Public Property CategoriaVeiculo As Integer
        <XmlIgnore> Public Property CategoriaVeiculoSpecified As Boolean
        Public Property NomeMotorista As String
        Public Property CPFMotorista As String
        ''' <summary>
        ''' With IsNullable True, Parcelas left as Nothing is still written, as an element marked
        ''' xsi:nil, instead of being omitted. An empty array writes an empty Parcelas element.
        ''' Veiculos on the next line behaves the same way.
        ''' </summary>
        <XmlArray(IsNullable:=True)> Public Property Parcelas As OperacaoTransporteParcelaRequest()
        <XmlArray(IsNullable:=True)> Public Property Veiculos As OperacaoTransporteVeiculoRequest()
        Public Property DeduzirImpostos As Boolean
        <XmlIgnore> Public Property DeduzirImpostosSpecified As Boolean
        Public Property TarifasBancarias As Decimal
        <XmlIgnore> Public Property TarifasBancariasSpecified As Boolean
        Public Property QuantidadeTarifasBancarias As Integer
        <XmlIgnore> Public Property QuantidadeTarifasBancariasSpecified As Boolean
        Public Property CPFCNPJParticipanteDestinatario As String
        Public Property CPFCNPJParticipanteContratante As String
        Public Property CPFCNPJParticipanteSubcontratante As String
        Public Property CPFCNPJParticipanteConsignatario As String
        Public Property NumeroLacreTransporteCombustivel As String
        Public Property NumeroCartaoValePedagio As String
        Public Property DocumentoValePedagio As String
        Public Property TipoFormaPagamento As TipoFormaPagamento
        <XmlIgnore> Public Property TipoFormaPagamentoSpecified As Boolean
        Public Property CepOrigem As String
        Public Property CepDestino As String
        Public Property TipoCarga As Integer
        <XmlIgnore> Public Property TipoCargaSpecified As Boolean
        ''' <summary>
        ''' Element names come from property names, so this spelling is exactly what the service
        ''' receives. Renaming the property, here or on any member of these types, changes the XML
        ''' element.
        ''' </summary>
        Public Property DistanciaPercorrrida As Integer
        <XmlIgnore> Public Property DistanciaPercorrridaSpecified As Boolean
        Public Property AltoDesempenho As Boolean
        <XmlIgnore> Public Property AltoDesempenhoSpecified As Boolean
        Public Property DestinacaoComercial As Boolean
        <XmlIgnore> Public Property DestinacaoComercialSpecified As Boolean
        ''' <summary>
        ''' FreteRetorno has no flag and is left out while Nothing. Once it is set, its own
        ''' DistanciaRetorno is still omitted unless DistanciaRetornoSpecified is True.
        ''' </summary>
        Public Property FreteRetorno As DadosFreteRetornoRequest
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class OperacaoTransporteParcelaRequest
        ''' <summary>
        ''' Each OperacaoTransporteParcelaRequest in Parcelas carries its own flags, so every array
        ''' element must set them separately; a flag set on one item has no effect on the others.
        ''' </summary>
        Public Property DescricaoParcela As String
        Public Property Valor As Decimal
        <XmlIgnore> Public Property ValorSpecified As Boolean
        Public Property NumeroParcela As Integer
        <XmlIgnore> Public Property NumeroParcelaSpecified As Boolean
        Public Property DataVencimento As Date
        <XmlIgnore> Public Property DataVencimentoSpecified As Boolean
        Public Property TipoDaParcela As Integer
        <XmlIgnore> Public Property TipoDaParcelaSpecified As Boolean
        Public Property FormaPagamento As Integer
        <XmlIgnore> Public Property FormaPagamentoSpecified As Boolean
        Public Property CartaoPagamento As String
        Public Property CodigoBanco As String
        Public Property AgenciaDeposito As String
        Public Property ContaDeposito As String
        Public Property DigitoContaDeposito As String
        Public Property FlagContaPoupanca As Boolean
        <XmlIgnore> Public Property FlagContaPoupancaSpecified As Boolean
        Public Property VariacaoContaPoupanca As String
        Public Property FlagContaDePagamento As Boolean
        <XmlIgnore> Public Property FlagContaDePagamentoSpecified As Boolean
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class OperacaoTransporteVeiculoRequest
        ''' <summary>
        ''' Both fields are strings with no flag, so a vehicle whose RNTRC is Nothing is sent with
        ''' Placa only.
        ''' </summary>
        Public Property Placa As String
        Public Property RNTRC As String
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class DadosFreteRetornoRequest
        Public Property CepRetorno As String
        Public Property DistanciaRetorno As Integer
        <XmlIgnore> Public Property DistanciaRetornoSpecified As Boolean
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class OperacaoTransporteResponse
        Public Property Erro As ErroResponse
        ''' <summary>
        ''' IdOperacaoTransporte has no flag, so a reply without it reads as 0.
        ''' </summary>
        Public Property IdOperacaoTransporte As Integer
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class BuscaOperacaoTransporteRequest
        Public Property QuantidadeItensPorPagina As Integer
        Public Property NumeroPagina As Integer
        ''' <summary>
        ''' IdOperacao is sent only when IdOperacaoSpecified is True. Without the flag, the request
        ''' carries only the paging values, which are always written.
        ''' </summary>
        Public Property IdOperacao As Integer
        <XmlIgnore> Public Property IdOperacaoSpecified As Boolean
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class ResultadoPaginadoOperacaoTransporteResponse
        Public Property Erro As ErroResponse
        <XmlArray(IsNullable:=True)> Public Property Itens As OperacaoTransporteResponse()
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class EmissaoDocumentoRequest
        ''' <summary>
        ''' Tipo and IdEntidade each need their own flag. With neither flag set, the request element
        ''' goes out with no children.
        ''' </summary>
        Public Property Tipo As Integer
        <XmlIgnore> Public Property TipoSpecified As Boolean
        Public Property IdEntidade As Integer
        <XmlIgnore> Public Property IdEntidadeSpecified As Boolean
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class EmissaoDocumentoResponse
        Public Property Erro As ErroResponse
        ''' <summary>
        ''' DataType base64Binary makes the serializer carry the bytes as base64 text and decode
        ''' them back into the array. A nil element reads as Nothing, so check DocumentoBinario
        ''' before using it.
        ''' </summary>
        <XmlElement(DataType:="base64Binary", IsNullable:=True)> Public Property DocumentoBinario As Byte()
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class CancelamentoOperacaoRequest
        ''' <summary>
        ''' IdOperacao is sent only when IdOperacaoSpecified is True, while MotivoCancelamento is
        ''' sent whenever it is not Nothing.
        ''' </summary>
        Public Property IdOperacao As Integer
        <XmlIgnore> Public Property IdOperacaoSpecified As Boolean
        Public Property MotivoCancelamento As String
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class CancelamentoOperacaoResponse
        Public Property Erro As ErroResponse
        Public Property ProtocoloCancelamento As String
        ''' <summary>
        ''' DataCancelamento and IdCancelamentoOperacaoTransporte have no flags, so a reply that
        ''' lacks them reads as Date.MinValue and 0.
        ''' </summary>
        Public Property DataCancelamento As Date
        Public Property IdCancelamentoOperacaoTransporte As Integer
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class EncerramentoOperacaoTransporteRequest
        ''' <summary>
        ''' CodigoOperacao is this request's only member, so without CodigoOperacaoSpecified the
        ''' request goes out empty.
        ''' </summary>
        Public Property CodigoOperacao As Integer
        <XmlIgnore> Public Property CodigoOperacaoSpecified As Boolean
    End Class

    ''' <summary>
    ''' The class has no members, so an instance serializes to an empty element and carries no data.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class OperacaoTransporteViagemRequest
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class RetificacaoOperacaoTransporteRequest
        ''' <summary>
        ''' Unlike OperacaoTransporteRequest, this request has no Specified flags.
        ''' IdOperacaoTransporte, PesoCarga, the two Municipio...CodigoIBGE members and both dates
        ''' are therefore always written: an unset number goes out as 0 and an unset date as
        ''' 0001-01-01T00:00:00. NCM is left out when Nothing.
        ''' </summary>
        Public Property IdOperacaoTransporte As Integer
        Public Property NCM As String
        Public Property PesoCarga As Decimal
        Public Property MunicipioOrigemCodigoIBGE As Integer
        Public Property MunicipioDestinoCodigoIBGE As Integer
        Public Property DataHoraInicio As Date
        Public Property DataHoraTermino As Date
        ''' <summary>
        ''' Valores is omitted while Nothing.
        ''' </summary>
        Public Property Valores As RetificacaoValoresRequest
        ''' <summary>
        ''' Because Veiculos is nullable, it is sent as a nil element when Nothing rather than left
        ''' out.
        ''' </summary>
        <XmlArray(IsNullable:=True)> Public Property Veiculos As OperacaoTransporteVeiculoRequest()
    End Class

    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>
    Public Class RetificacaoOperacaoTransporteResponse
        Public Property Erro As ErroResponse
        ''' <summary>
        ''' DataHoraRetificacao has no flag, so a reply without it reads as Date.MinValue rather
        ''' than Nothing.
        ''' </summary>
        Public Property DataHoraRetificacao As Date
        Public Property IdRetificacaoOperacaoTransporte As Integer
    End Class

End Namespace
