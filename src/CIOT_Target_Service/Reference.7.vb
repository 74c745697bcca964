Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ConsultarSituacaoEmpresaTransportadorAnttCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarSituacaoEmpresaTransportadorAnttCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ConsultarSituacaoTransportadorAnttCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarSituacaoTransportadorAnttCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ConsultarTaxasCalculadasCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarTaxasCalculadasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/TARGET.VectioFrete.InterfaceTMS.Data")>  _
    Public Enum LiberacaoCarga
        
        '''<remarks/>
        Liberado = 0
        
        '''<remarks/>
        ImpedidoNaoVinculado = 1
        
        '''<remarks/>
        ImpedidoStatus = 2
        
        '''<remarks/>
        ImpedidoAdministradora = 3
        
        '''<remarks/>
        ImpedidoInexistente = 4
        
        '''<remarks/>
        ImpedidoVencimento = 5
        
        '''<remarks/>
        ImpedidoAdministradoraExcetoPedagio = 6
        
        '''<remarks/>
        ImpedidoWhiteListOut = 7
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ListarRotasCompletedEventHandler(ByVal sender As Object, ByVal e As ListarRotasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterCustoRotaCompletedEventHandler(ByVal sender As Object, ByVal e As ObterCustoRotaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterCustoRotaPorPracasCompletedEventHandler(ByVal sender As Object, ByVal e As ObterCustoRotaPorPracasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/TARGET.VectioFrete.InterfaceTMS.Data")>  _
    Public Enum StatusCartao
        
        '''<remarks/>
        Ativo = 0
        
        '''<remarks/>
        RouboFurto = 1
        
        '''<remarks/>
        PerdaRoubo = 2
        
        '''<remarks/>
        Remessa = 3
        
        '''<remarks/>
        Bloqueado = 4
        
        '''<remarks/>
        Cancelado = 5
        
        '''<remarks/>
        BloqueadoPreventivo = 6
        
        '''<remarks/>
        ImpedidoBanco = 7
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/TARGET.VectioFrete.InterfaceTMS.Data")>  _
    Public Enum TipoFormaPagamento
        
        '''<remarks/>
        BaseadoNasParcelas = 0
        
        '''<remarks/>
        OutraIPEF = 1
        
        '''<remarks/>
        Outro = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/TARGET.VectioFrete.InterfaceTMS.Data")>  _
    Public Enum TipoPessoaProdutoCartao
        
        '''<remarks/>
        NaoDefinido = 0
        
        '''<remarks/>
        Fisica = 1
        
        '''<remarks/>
        Juridica = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/TARGET.VectioFrete.InterfaceTMS.Data")>  _
    Public Enum TipoTransportador
        
        '''<remarks/>
        TAC = 0
        
        '''<remarks/>
        ETC = 1
        
        '''<remarks/>
        CTC = 2
        
        '''<remarks/>
        TER = 3
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Enum StatusServico
        
        '''<remarks/>
        Disponivel = 0
        
        '''<remarks/>
        Indisponivel = 1
        
        '''<remarks/>
        Manutencao = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterInformacaoCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As ObterInformacaoCartaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterInformacaoServicoCompletedEventHandler(ByVal sender As Object, ByVal e As ObterInformacaoServicoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ConfirmarPedagioTAGCompletedEventHandler(ByVal sender As Object, ByVal e As ConfirmarPedagioTAGCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ComprarPedagioPorPracasCompletedEventHandler(ByVal sender As Object, ByVal e As ComprarPedagioPorPracasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub TrocarPlacaCompraValePedagioTAGCompletedEventHandler(ByVal sender As Object, ByVal e As TrocarPlacaCompraValePedagioTAGCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterDetalhesQuitacaoCompletedEventHandler(ByVal sender As Object, ByVal e As ObterDetalhesQuitacaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RegistrarParcelaAdicionalCompletedEventHandler(ByVal sender As Object, ByVal e As RegistrarParcelaAdicionalCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub DeclararOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As DeclararOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub GerarTokenParaAcessoCompletedEventHandler(ByVal sender As Object, ByVal e As GerarTokenParaAcessoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub PagarParcelaIndividualCompletedEventHandler(ByVal sender As Object, ByVal e As PagarParcelaIndividualCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RetificarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As RetificarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub FinalizarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As FinalizarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RealizarPagamentoCombustivelAvulsoCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As RealizarPagamentoCombustivelAvulsoCartaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RealizarPagamentoAvulsoCartaoCompletedEventHandler(ByVal sender As Object, ByVal e As RealizarPagamentoAvulsoCartaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub EncerrarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As EncerrarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub EmitirDocumentoCompletedEventHandler(ByVal sender As Object, ByVal e As EmitirDocumentoCompletedEventArgs)
    
End Namespace
