Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum CategoriaPagamento
        
        '''<remarks/>
        SemCategoria = 0
        
        '''<remarks/>
        Adiantamento = 1
        
        '''<remarks/>
        Quitacao = 2
        
        '''<remarks/>
        Estadia = 3
        
        '''<remarks/>
        Frota = 4
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="CategoriaPagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Public Enum CategoriaPagamento1
        
        '''<remarks/>
        SemCategoria = 0
        
        '''<remarks/>
        Adiantamento = 1
        
        '''<remarks/>
        Quitacao = 2
        
        '''<remarks/>
        Estadia = 3
        
        '''<remarks/>
        Frota = 4
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum DiferencaFreteBaseCalculo
        
        '''<remarks/>
        QuantidadeDesembarque = 0
        
        '''<remarks/>
        QuantidadeMenor = 1
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum DiferencaFreteTipo
        
        '''<remarks/>
        SemDiferenca = 0
        
        '''<remarks/>
        SomenteUltrapassado = 1
        
        '''<remarks/>
        Integral = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum EstadoCiot
        
        '''<remarks/>
        EmViagem = 0
        
        '''<remarks/>
        Encerrado = 1
        
        '''<remarks/>
        Cancelado = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterTransacoesObjects")>  _
    Public Enum TipoDeCobranca
        
        '''<remarks/>
        SemCategoria = 0
        
        '''<remarks/>
        Adiantamento = 1
        
        '''<remarks/>
        Quitacao = 2
        
        '''<remarks/>
        Estadia = 3
        
        '''<remarks/>
        Frota = 4
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum TipoAbonoDeQuebra
        
        '''<remarks/>
        Nenhum = 0
        
        '''<remarks/>
        Porcentagem = 1
        
        '''<remarks/>
        ValorAbsoluto = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="TipoAbonoDeQuebra", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Public Enum TipoAbonoDeQuebra1
        
        '''<remarks/>
        Nenhum = 0
        
        '''<remarks/>
        Porcentagem = 1
        
        '''<remarks/>
        ValorAbsoluto = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum TipoEntregaDocumentacao
        
        '''<remarks/>
        RedeCredenciada = 0
        
        '''<remarks/>
        Cliente = 1
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum TipoPagamento
        
        '''<remarks/>
        TransferenciaBancaria = 0
        
        '''<remarks/>
        eFRETE = 1
        
        '''<remarks/>
        Parceiro = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="TipoPagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte")>  _
    Public Enum TipoPagamento1
        
        '''<remarks/>
        TransferenciaBancaria = 0
        
        '''<remarks/>
        eFRETE = 1
        
        '''<remarks/>
        Parceiro = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="TipoPagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Public Enum TipoPagamento2
        
        '''<remarks/>
        TransferenciaBancaria = 0
        
        '''<remarks/>
        eFRETE = 1
        
        '''<remarks/>
        Parceiro = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum TipoProporcao
        
        '''<remarks/>
        Nenhum = 0
        
        '''<remarks/>
        Porcentagem = 1
        
        '''<remarks/>
        Absoluto = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>  _
    Public Enum TipoToleranciaDePerdaDeMercadoria
        
        '''<remarks/>
        Nenhum = 0
        
        '''<remarks/>
        Porcentagem = 1
        
        '''<remarks/>
        ValorAbsoluto = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="TipoToleranciaDePerdaDeMercadoria", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum TipoToleranciaDePerdaDeMercadoria1
        
        '''<remarks/>
        Nenhum = 0
        
        '''<remarks/>
        Porcentagem = 1
        
        '''<remarks/>
        ValorAbsoluto = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum TipoViagem
        
        '''<remarks/>
        Indefinido = 0
        
        '''<remarks/>
        Padrao = 1
        
        '''<remarks/>
        TAC_Agregado = 2
        
        '''<remarks/>
        Frota = 3
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="TipoViagem", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Public Enum TipoViagem1
        
        '''<remarks/>
        Indefinido = 0
        
        '''<remarks/>
        Padrao = 1
        
        '''<remarks/>
        TAC_Agregado = 2
        
        '''<remarks/>
        Frota = 3
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterTransacoesObjects")>  _
    Public Enum TransacaoStatus
        
        '''<remarks/>
        Ativo = 0
        
        '''<remarks/>
        Estornado = 1
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>  _
    Public Enum UnidadeDeMedidaDaMercadoria
        
        '''<remarks/>
        Indefinido = 0
        
        '''<remarks/>
        Tonelada = 1
        
        '''<remarks/>
        Kg = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="UnidadeDeMedidaDaMercadoria", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum UnidadeDeMedidaDaMercadoria1
        
        '''<remarks/>
        Indefinido = 0
        
        '''<remarks/>
        Tonelada = 1
        
        '''<remarks/>
        Kg = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="UnidadeDeMedidaDaMercadoria", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Public Enum UnidadeDeMedidaDaMercadoria2
        
        '''<remarks/>
        Indefinido = 0
        
        '''<remarks/>
        Tonelada = 1
        
        '''<remarks/>
        Kg = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarOperacaoTransporte")>  _
    Public Enum ViagemTipoDeCalculo
        
        '''<remarks/>
        SemQuebra = 0
        
        '''<remarks/>
        QuebraSomenteUltrapassado = 1
        
        '''<remarks/>
        QuebraIntegral = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="ViagemTipoDeCalculo", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Public Enum ViagemTipoDeCalculo1
        
        '''<remarks/>
        SemQuebra = 0
        
        '''<remarks/>
        QuebraSomenteUltrapassado = 1
        
        '''<remarks/>
        QuebraIntegral = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="ViagemTipoDeCalculo", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterOperacaoTransporteObjects")>  _
    Public Enum ViagemTipoDeCalculo2
        
        '''<remarks/>
        SemQuebra = 0
        
        '''<remarks/>
        QuebraSomenteUltrapassado = 1
        
        '''<remarks/>
        QuebraIntegral = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompletedEventHandler(ByVal sender As Object, ByVal e As ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterTransacoesCompletedEventHandler(ByVal sender As Object, ByVal e As ObterTransacoesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterVinculoParaTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As ObterVinculoParaTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AdicionarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As AdicionarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub CancelarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RetificarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As RetificarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RegistrarQuantidadeDaMercadoriaNoDesembarqueCompletedEventHandler(ByVal sender As Object, ByVal e As RegistrarQuantidadeDaMercadoriaNoDesembarqueCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AbonarQuebraDeFreteCompletedEventHandler(ByVal sender As Object, ByVal e As AbonarQuebraDeFreteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AdicionarValeFreteCompletedEventHandler(ByVal sender As Object, ByVal e As AdicionarValeFreteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AdicionarViagemCompletedEventHandler(ByVal sender As Object, ByVal e As AdicionarViagemCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AlterarEntregaDocumentacaoCompletedEventHandler(ByVal sender As Object, ByVal e As AlterarEntregaDocumentacaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AlterarDataLiberacaoPagamentoCompletedEventHandler(ByVal sender As Object, ByVal e As AlterarDataLiberacaoPagamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As ObterOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterOperacaoTransporteParaImpressaoCompletedEventHandler(ByVal sender As Object, ByVal e As ObterOperacaoTransporteParaImpressaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterOperacoesTransporteAgrupadasPdfCompletedEventHandler(ByVal sender As Object, ByVal e As ObterOperacoesTransporteAgrupadasPdfCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterOperacaoTransportePdfCompletedEventHandler(ByVal sender As Object, ByVal e As ObterOperacaoTransportePdfCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub EncerrarOperacaoTransporteCompletedEventHandler(ByVal sender As Object, ByVal e As EncerrarOperacaoTransporteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RegistrarPagamentoCompletedEventHandler(ByVal sender As Object, ByVal e As RegistrarPagamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub RegistrarPagamentoQuitacaoCompletedEventHandler(ByVal sender As Object, ByVal e As RegistrarPagamentoQuitacaoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub AdicionarPagamentoCompletedEventHandler(ByVal sender As Object, ByVal e As AdicionarPagamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub CancelarPagamentoCompletedEventHandler(ByVal sender As Object, ByVal e As CancelarPagamentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ConsultarDownloadDocumentoCompletedEventHandler(ByVal sender As Object, ByVal e As ConsultarDownloadDocumentoCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub DownloadDocumentoCompletedEventHandler(ByVal sender As Object, ByVal e As DownloadDocumentoCompletedEventArgs)
    
End Namespace
