Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ' Types that only the proxies' signatures and events name: the completion delegates, and the
    ' service's other data types, declared without members (CIOT_Target calls none of these operations).

    Public Delegate Sub AssociarSubstituirCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As AssociarSubstituirCartaoCompletedEventArgs)
    ''' <summary>
    ''' Each delegate here takes the sender as Object and a completion args type specific to its
    ''' operation. A handler whose second parameter is typed for one operation's args does not match
    ''' another operation's delegate.
    ''' </summary>
    Public Delegate Sub AtualizarPedagioAvulsoCompletedEventHandler(ByVal sender As Object, ByVal e As AtualizarPedagioAvulsoCompletedEventArgs)
    ''' <summary>
    ''' Delegates are multicast: when several handlers are attached to the same event, all of them
    ''' run, in the order they were added.
    ''' </summary>
    Public Delegate Sub BuscarCartoesPortadorCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarCartoesPortadorCompletedEventArgs)
    Public Delegate Sub BuscarCentroDeCustoCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarCentroDeCustoCompletedEventArgs)
    Public Delegate Sub BuscarCombustivelAvulsoCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarCombustivelAvulsoCartaoCompletedEventArgs)
    Public Delegate Sub BuscarCompraValePedagioCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarCompraValePedagioCompletedEventArgs)
    Public Delegate Sub BuscarInformacoesContratacaoCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarInformacoesContratacaoCompletedEventArgs)
    Public Delegate Sub BuscarItemReguaImpostoCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarItemReguaImpostoCompletedEventArgs)
    ''' <summary>
    ''' Visual Basic's relaxed delegate conversion also accepts a Sub that takes both parameters as
    ''' Object, or one with no parameters at all, when it is attached with AddressOf.
    ''' </summary>
    Public Delegate Sub BuscarMotoristaCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarMotoristaCompletedEventArgs)
    ''' <summary>
    ''' If one handler throws, the exception propagates to the code raising the event, and handlers
    ''' attached after it do not run.
    ''' </summary>
    Public Delegate Sub BuscarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarOperacaoTransporteCompletedEventArgs)
    Public Delegate Sub BuscarPagamentoAvulsoCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarPagamentoAvulsoCartaoCompletedEventArgs)
    Public Delegate Sub BuscarParticipanteCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarParticipanteCompletedEventArgs)
    Public Delegate Sub BuscarRoteiroCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarRoteiroCompletedEventArgs)
    Public Delegate Sub BuscarTerminaisCarregamentoAutorizadosCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarTerminaisCarregamentoAutorizadosCompletedEventArgs)
    Public Delegate Sub BuscarTransacoesFinanceirasCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarTransacoesFinanceirasCompletedEventArgs)
    ''' <summary>
    ''' The delegate name is part of the public surface. A variable or parameter declared with this
    ''' type stops compiling if the delegate is renamed, but methods wired with AddressOf that never
    ''' name the type are unaffected.
    ''' </summary>
    Public Delegate Sub BuscarTransportadorCompletedEventHandler(ByVal sender As Object, ByVal e As BuscarTransportadorCompletedEventArgs)
    Public Delegate Sub CadastrarAtualizarCentroDeCustoCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarCentroDeCustoCompletedEventArgs)
    Public Delegate Sub CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarDadosQuitacaoOperacaoTransporteCompletedEventArgs)
    Public Delegate Sub CadastrarAtualizarItemReguaImpostoCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarItemReguaImpostoCompletedEventArgs)
    Public Delegate Sub CadastrarAtualizarMotoristaCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarMotoristaCompletedEventArgs)
    ''' <summary>
    ''' A handler can be detached with RemoveHandler using the same AddressOf target. Removing a
    ''' handler that was never added does nothing.
    ''' </summary>
    Public Delegate Sub CadastrarAtualizarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarOperacaoTransporteCompletedEventArgs)
    Public Delegate Sub CadastrarAtualizarParticipanteCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarParticipanteCompletedEventArgs)
    Public Delegate Sub CadastrarAtualizarTransportadorCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarAtualizarTransportadorCompletedEventArgs)
    Public Delegate Sub CadastrarRoteiroCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarRoteiroCompletedEventArgs)
    Public Delegate Sub CadastrarRoteiroCustomizadoCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarRoteiroCustomizadoCompletedEventArgs)
    Public Delegate Sub CadastrarRoteiroDetalhadoCompletedEventHandler(ByVal sender As Object, ByVal e As CadastrarRoteiroDetalhadoCompletedEventArgs)
    ''' <summary>
    ''' A handler attached twice runs twice per completion, because multicast delegates keep
    ''' duplicates. RemoveHandler removes one occurrence at a time.
    ''' </summary>
    Public Delegate Sub CalcularImpostosFreteCompletedEventHandler(ByVal sender As Object, ByVal e As CalcularImpostosFreteCompletedEventArgs)
    Public Delegate Sub CalcularValorTabelaFreteCompletedEventHandler(ByVal sender As Object, ByVal e As CalcularValorTabelaFreteCompletedEventArgs)
    Public Delegate Sub CalcularValoresPisCofinsCompletedEventHandler(ByVal sender As Object, ByVal e As CalcularValoresPisCofinsCompletedEventArgs)
    Public Delegate Sub CancelarCompraValePedagioCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarCompraValePedagioCompletedEventArgs)
    Public Delegate Sub CancelarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarOperacaoTransporteCompletedEventArgs)
    Public Delegate Sub ComprarPedagioAvulsoCompletedEventHandler(ByVal sender As Object, ByVal e As ComprarPedagioAvulsoCompletedEventArgs)

    ''' <summary>
    ''' These classes have no members, so an instance serializes to an empty element under the
    ''' XmlType namespace and sends no data.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class AssociacaoSubstituicaoCartaoRequest : End Class
    ''' <summary>
    ''' When XmlSerializer reads a reply into one of these types, no child element has a matching
    ''' property. Each one is skipped, raising the serializer's UnknownElement event if that is
    ''' handled, so the returned object holds nothing.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class AssociacaoSubstituicaoCartaoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaCombustivelAvulsoCartaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaCompraValePedagioRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaInformacoesContratacaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaInformacoesContratacaoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaItemReguaImpostoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaPagamentoAvulsoCartaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaRoteiroRequest : End Class
    ''' <summary>
    ''' A member added to one of these types must use the service's element name as its property
    ''' name. The serializer maps elements to properties by name and otherwise keeps skipping the
    ''' element.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaTerminaisCarregamentoAutorizadosResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class BuscaTransacoesFinanceirasRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CadastroAtualizacaoDadosItemReguaImpostoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CadastroAtualizacaoDadosItemReguaImpostoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CadastroAtualizacaoDadosQuitacaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CadastroRoteiroCustomizadoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CadastroRoteiroCustomizadoResponse : End Class
    ''' <summary>
    ''' Because every class here is empty, two instances cannot be told apart by content. Reference
    ''' equality, inherited from Object, is the only default comparison these types have.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CalculoImpostosFreteRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CalculoImpostosFreteResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CalculoValorTabelaFreteRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CalculoValorTabelaFreteResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CalculoValoresPisCofinsRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CalculoValoresPisCofinsResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CombustivelAvulsoCartaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CombustivelAvulsoCartaoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class CompraValePedagioPorPracaRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ConsultaSituacaoEmpresaTransportadorAnttRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ConsultaSituacaoEmpresaTransportadorAnttResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ConsultaSituacaoTransportadorAnttRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ConsultaSituacaoTransportadorAnttResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ConsultaTaxasCalculadasRequest : End Class
    ''' <summary>
    ''' DadosComplementaresCompraValePedagio has no Request or Response suffix, but it is declared
    ''' the same way and serializes to an empty element like the rest.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class DadosComplementaresCompraValePedagio : End Class
    ''' <summary>
    ''' Each class carries the same XmlType namespace as the populated types. Changing it on one
    ''' class changes how that type is qualified in the XML, so it would no longer agree with the
    ''' others.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class FinalizacaoOperacaoTransporteRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class FinalizacaoOperacaoTransporteResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class InformacaoCartaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class InformacaoCartaoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ListarRotasClienteResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ObtencaoCustoRotaPorPracasRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ObtencaoCustoRotaRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ObtencaoCustoRotaResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class PagamentoAvulsoCartaoRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class PagamentoAvulsoCartaoResponse : End Class
    ''' <summary>
    ''' The ResultadoPaginado types in this group have no Itens or Erro members. A paged reply read
    ''' into one of them yields no items and no error details, unlike
    ''' ResultadoPaginadoMotoristaResponse.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoBuscaCombustivelAvulsoCartaoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoBuscaCompraValePedagioResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoBuscaItemReguaImpostoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoBuscaPagamentoAvulsoCartaoResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoBuscaTransacoesFinanceirasResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoConsultaTaxasCalculadasResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class ResultadoPaginadoRoteiroResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class RotaDetalhadaRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class RotaDetalhadaResponse : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class RoteiroRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class RoteiroResponse : End Class
    ''' <summary>
    ''' Because these types hold no state, their instances are interchangeable. Creating one with
    ''' New and passing it sends the same empty payload every time.
    ''' </summary>
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class TrocaPlacaCompraValePedagioTAGRequest : End Class
    <XmlType([Namespace]:="http://tmsfrete.v2.targetmp.com.br")> Public Class TrocaPlacaCompraValePedagioTAGResponse : End Class

End Namespace
