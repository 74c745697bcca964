-- The database the program reads and writes, in plain PostgreSQL: one schema per SQL Server
-- database of the original (crp0001, cte, geral, nfe); geral is the default search_path.
-- Flags are smallint; Controle ids are float8 from one sequence. Written tables carry DataAlt and
-- OperadorAlt (AtribuirDataOperador).
CREATE SCHEMA IF NOT EXISTS crp0001;
CREATE SCHEMA IF NOT EXISTS cte;
CREATE SCHEMA IF NOT EXISTS geral;
CREATE SCHEMA IF NOT EXISTS nfe;
SET search_path = geral;

CREATE SEQUENCE geral.ControleSeq START 1000;

-- LayoutCIOT: 0 Target, 1 ANTT, 2 NDD, 3 eFrete. Certificado holds the A1 as text (read through Encoding.Default).
CREATE TABLE crp0001.Filial (
    Codigo int PRIMARY KEY, Nome text, Documento text, DataAlt timestamp, OperadorAlt int,
    FusoHorario text DEFAULT '', AmbienteMDFE smallint DEFAULT 2, SerieMDFE text DEFAULT '1', UF text,
    VersaoMDFE text DEFAULT '3.00', Certificado text DEFAULT '', CertificadoBase64 text DEFAULT '',
    CertificadoSenha text DEFAULT '', CertificadoA3 text DEFAULT '', CertificadoA3Senha text DEFAULT '',
    HorarioVerao smallint DEFAULT 0, UsarAverbacao smallint DEFAULT 0, TipoDocumento smallint DEFAULT 1,
    AverbacaoAverbaMDFe smallint DEFAULT 0, TpEmissaoMDFe smallint DEFAULT 1, CodigoCidade int,
    IE text DEFAULT '', RazaoSocial text DEFAULT '', Endereco text DEFAULT '',
    NumeroEndereco text DEFAULT '', Bairro text DEFAULT '', CEP text DEFAULT '', Fone text DEFAULT '',
    RNTRC text DEFAULT '', AverbacaoCodigo text DEFAULT '', AverbacaoUsuario text DEFAULT '',
    AverbacaoSenha text DEFAULT '', AverbacaoAverbaCTe smallint DEFAULT 0,
    AverbacaoAverbaNFeCargaPropria smallint DEFAULT 0, AverbacaoAverbaOrdemColeta smallint DEFAULT 0,
    NFeLogotipoBase64 text, Email text, UsarCIOT smallint, LayoutCIOT smallint, AmbienteCIOT smallint,
    VersaoCIOT text, UsuarioCIOT text, SenhaCIOT text, AmbienteNFE smallint, AmbienteCTE smallint,
    VersaoCTE text, UsarLognex smallint, UsarSimFrete smallint, SimFreteUsuario text, SimFreteSenha text,
    SimFreteAmbiente smallint
);

CREATE TABLE crp0001.FilialAutorizacaoXML (
    Filial int, Modelo text, TipoDocumento smallint, Documento text
);

CREATE TABLE crp0001.FilialAverbacao (
    Filial int, GUID uuid, Tipo smallint DEFAULT 0, AverbacaoAverbaMDFe smallint DEFAULT 0,
    AverbacaoCodigo text DEFAULT '', AverbacaoUsuario text DEFAULT '', AverbacaoSenha text DEFAULT ''
);

CREATE TABLE crp0001.FilialRepositorioXML (
    Filial int, Modelo text, Caminho text
);

CREATE TABLE crp0001.Titulo (
    Controle float8 PRIMARY KEY, Filial int, Serie text, Titulo int, Forcli int, ControleNota float8
);

CREATE TABLE crp0001.TituloParcelas (
    Controle float8 PRIMARY KEY, ControleTitulo float8, Data timestamp, DataVcto timestamp, Valor numeric
);

CREATE TABLE cte.CIOT (
    Controle float8, JSON text, retJSON text, cancJSON text, retCancJSON text, enceJSON text,
    retEnceJSON text, retificJSON text, retRetificJSON text, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE cte.CTE (
    Controle float8 PRIMARY KEY, XML text, retConsSitCTe text, retConsReciCTe text,
    XMLDistribuicaoCancelamento text
);

CREATE TABLE cte.MDFE (
    Controle float8 PRIMARY KEY, XML text DEFAULT '', retEnviMDFe text DEFAULT '',
    consReciMDFe text DEFAULT '', retConsReciMDFe text DEFAULT '', consSitMDFe text DEFAULT '',
    retConsSitMDFe text DEFAULT '', cancMDFe text DEFAULT '', retCancMDFe text DEFAULT '',
    XMLDistribuicaoCancelamento text DEFAULT '', encMDFe text DEFAULT '', retEncMDFe text DEFAULT '',
    pagMDFE text DEFAULT '', retPagMDFE text DEFAULT '', DataAlt timestamp, OperadorAlt int
);

CREATE TABLE cte.testedoc (
    Controle float8, texto text, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.APIEnvio (
    Controle float8 PRIMARY KEY, API text, TipoDocumento text, Status smallint, MensagemErro text,
    DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.Arquivo (
    Controle float8, Origem text, Chave text, Arquivo text, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.BancoConta (
    Tabela text, Chave int, Banco int, Agencia text, AgenciaD text, Conta text, DConta text
);

CREATE TABLE geral.Cidade (
    Codigo int PRIMARY KEY, Nome text, UF text, CodigoIBGE int, CodigoMunicipioFOL int
);

-- No Status column: the CIOT workers filter on Status unqualified (MovimentoCIOT.Status).
CREATE TABLE geral.CIOTMovto (
    Controle float8 PRIMARY KEY, Codigo int, Contratado int, Motorista int, Destinatario int,
    Contratante int, Subcontratante int, Consignatario int, CodigoMunicipioOrigem int,
    CodigoMunicipioDestino int, CodigoNCMNaturezaCarga text, ProprietarioCarga text, PesoCarga numeric,
    TipoViagem text, DataInicioViagem timestamp, DataFimViagem timestamp, ValorFrete numeric,
    Combustivel numeric, Pedagio numeric, Despesas numeric, SestSenat numeric, IRRF numeric, INSS numeric,
    ISSQN numeric, ISS numeric, ModoCompraValePedagio smallint, CategoriaVeiculo smallint,
    Placa1 text DEFAULT '', Placa2 text DEFAULT '', Placa3 text DEFAULT '', Placa4 text DEFAULT '',
    Placa5 text DEFAULT '', DeduzirImpostos smallint, TarifasBancarias numeric,
    QuantidadeTarifasBancarias int, NumeroLacreTransporteCombustivel text, NumeroCartaoValePedagio text,
    DocumentoValePedagio text, CepOrigem text, CepDestino text, TipoCargaANTT int, DistanciaPercorrida int,
    AltoDesempenho smallint, DestinacaoComercial smallint, FreteRetorno smallint, CEPRetorno text,
    DistanciaRetorno int, QuantidadeSaques int, QuantidadeTransferencias int, Filial int, Layout smallint,
    LatitudeOrigem text, LongitudeOrigem text, LatitudeDestino text, LongitudeDestino text,
    TipoPagamento text, RetornaVazio smallint, qtdViagens int, EmissaoGratuita text DEFAULT 'Não',
    DocumentoViagem text DEFAULT '', TotalOperacao numeric DEFAULT 0, TotalViagem numeric DEFAULT 0,
    TotalDeAdiantamento numeric DEFAULT 0, TotalDeQuitacao numeric DEFAULT 0,
    OutrosCreditos numeric DEFAULT 0, JustificativaOutrosCreditos text DEFAULT '', Seguro numeric DEFAULT 0,
    OutrosDebitos numeric DEFAULT 0, JustificativaOutrosDebitos text DEFAULT '', TomadorServico int,
    ResponsavelPagamento text DEFAULT '', CodigoIdentificacaoOperacaoPrincipal text DEFAULT '',
    ObservacoesAoTransportador text DEFAULT '', ObservacoesAoCredenciado text DEFAULT '',
    EntregaDocumentacao text DEFAULT '', OutrosImpostos numeric DEFAULT 0,
    DescricaoOutrosImpostos text DEFAULT ''
);

CREATE TABLE geral.CIOTNotasFiscais (
    ControleCIOT float8, Numero int, Serie text, Data timestamp, ValorTotal numeric DEFAULT 0,
    ValorDaMercadoriaPorUnidade numeric DEFAULT 0, CodigoNCMNaturezaCarga text DEFAULT '',
    DescricaoDaMercadoria text DEFAULT '', UnidadeDeMedidaDaMercadoria text DEFAULT 'Kg',
    TipoDeCalculo text DEFAULT 'Sem Quebra', ValorDoFretePorUnidadeDeMercadoria numeric DEFAULT 0,
    QuantidadeDaMercadoriaNoEmbarque numeric DEFAULT 0,
    ToleranciaDePerdaDeMercadoriaTipo text DEFAULT 'Nenhum',
    ToleranciaDePerdaDeMercadoriaValor numeric DEFAULT 0, DiferencaDeFreteTipo text DEFAULT '',
    DiferencaDeFreteBase text DEFAULT '', DiferencaDeFreteToleranciaTipo text DEFAULT '',
    DiferencaDeFreteToleranciaValor numeric DEFAULT 0, DiferencaDeFreteMargemGanhoTipo text DEFAULT '',
    DiferencaDeFreteMargemGanhoValor numeric DEFAULT 0, DiferencaDeFreteMargemPerdaTipo text DEFAULT '',
    DiferencaDeFreteMargemPerdaValor numeric DEFAULT 0
);

CREATE TABLE geral.CIOTPagamentos (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleCIOT float8,
    DataDeLiberacao timestamp, Valor numeric, Categoria text, InstituicaoBancaria text, Agencia text,
    Conta text, DConta text, CartaoPagamento text, TipoPagamento text, ContaPoupanca smallint,
    VariacaoContaPoupanca text, InformacaoAdicional text, RecebedorPagamento int, Codigo text,
    Documento text DEFAULT ''
);

CREATE TABLE geral.CIOTRemetentes (
    ControleCIOT float8, Documento text
);

-- Settings read by BuscaEntradaPadrao, e.g. CEImpressaoStatusNFeAlterarAposCE / CEImpressaoStatusCTeAlterarAposCE
-- (status set after an accepted delivery proof) and OcorrenciaEntregaSQLConsultaRegistros<branch>Lognex (a T-SQL query).
CREATE TABLE geral.ConfigRelatorio (
    Chave text PRIMARY KEY, Dado text
);

CREATE TABLE geral.ConhecimentoE (
    Controle float8 PRIMARY KEY, Tomador int, Remetente int, RedespachoConsignatario int, Destinatario int,
    TomadorOutros int, StatusConhecimento int, DataAlt timestamp, OperadorAlt int, Numero int, Serie text,
    ControleTitulo float8
);

CREATE TABLE geral.ConhecimentoNF (
    ControleCTE float8, Chave text, Numero bigint, Serie text, CNPJ text
);

CREATE TABLE geral.Forcli (
    Codigo int PRIMARY KEY, Nome text, RazaoSocial text, TipoDocumento smallint, Documento text,
    BloquearVenda smallint, RG text, RGOrgaoExpedidor text, Email text, Endereco text, NumeroEndereco text,
    EnderecoComplemento text, Bairro text, CEP text, CodigoCidade int, Inativo smallint, UF text, IE text,
    CodPais int, LognexAccountId text, LognexAccountKey text, LognexCompany text
);

CREATE TABLE geral.HistoricoPedido (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), Operador int, Terminal int,
    ControleNota float8, NovoStatus int, Automatico smallint, Obs text, Tipo int,
    DataHora timestamp DEFAULT now()
);

CREATE TABLE geral.LivPaises (
    Codigo int PRIMARY KEY, Nome text
);

CREATE TABLE geral.ManifestoMDFE (
    Controle float8 PRIMARY KEY, Filial int, Data date, Hora timestamp, Numero bigint,
    TipoEmitente smallint DEFAULT 1, Transportadora int, UFInicio text, UFDestino text,
    DataViagemInicio timestamp, CarregamentoPosterior smallint DEFAULT 0,
    CodigoAgendamentoPorto text DEFAULT '', categCombVeic text DEFAULT '', Placa text DEFAULT '',
    PlacaCarreta text DEFAULT '', PlacaCarreta2 text DEFAULT '', PlacaCarreta3 text DEFAULT '',
    ModalidadeTransporte smallint DEFAULT 1, ProdutoPredominante text DEFAULT '',
    ProdutoPredominanteEAN text DEFAULT '', ProdutoPredominanteNCM text DEFAULT '',
    TipoCarga int, QuantidadeCTe int DEFAULT 0, QuantidadeNFe int DEFAULT 0,
    QuantidadeCT int DEFAULT 0, QuantidadeNF int DEFAULT 0, ValorCarga numeric(15,2) DEFAULT 0,
    CodigoUNPesoBruto int DEFAULT 1, PesoBruto numeric(15,4) DEFAULT 0,
    InformacoesComplementares text DEFAULT '', InformacoesAdicionais text DEFAULT '', DataAlt timestamp,
    OperadorAlt int
);

CREATE TABLE geral.ManifestoMDFECIOT (
    ControleMDFE float8, CIOT text, CPF text DEFAULT '', CNPJ text DEFAULT ''
);

CREATE TABLE geral.ManifestoMDFEContratante (
    ControleMDFE float8, TipoDocumento smallint, Documento text, NumeroContrato text DEFAULT '',
    ValorContrato numeric(15,2)
);

CREATE TABLE geral.ManifestoMDFEDocumentos (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleMDFE float8,
    MunicipioDescarga int, TipoDocumento smallint, Chave text DEFAULT '', SegCodBarra text DEFAULT '',
    Numero bigint, Serie text DEFAULT '', Subserie text DEFAULT '', Data date, Valor numeric(15,2),
    CNPJEmitente text DEFAULT '', UFDestinatario text DEFAULT '', PINSUFRAMA text DEFAULT '',
    CEPCarga text DEFAULT '', CEPDescarga text DEFAULT ''
);

CREATE TABLE geral.ManifestoMDFEEventoIncluirDFe (
    Controle float8 PRIMARY KEY, Sequencia int DEFAULT 1, Status smallint DEFAULT 0,
    MensagemErro text DEFAULT '', nProt text, dhRegEvento timestamp, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.ManifestoMDFEEventoIncluirDFeChave (
    IncluirDFeControle float8, ControleMDFE float8, Chave text, MunicipioCarga int, MunicipioDescarga int
);

CREATE TABLE geral.ManifestoMDFELacres (
    ControleMDFE float8, Lacre text
);

CREATE TABLE geral.ManifestoMDFEMotorista (
    ControleMDFE float8, Motorista int
);

CREATE TABLE geral.ManifestoMDFEMunicipios (
    ControleMDFE float8, Municipio int, Tipo smallint
);

CREATE TABLE geral.ManifestoMDFENaoEncerrados (
    Controle float8 PRIMARY KEY, Filial int, Status smallint DEFAULT 0, Versao text DEFAULT '3.00',
    tpAmb smallint DEFAULT 2, xServ text DEFAULT 'CONSULTAR NÃO ENCERRADOS', CNPJ text,
    MensagemErro text DEFAULT '', RetornoConsulta text DEFAULT '', cStat int, xMotivo text, cUF int,
    DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.ManifestoMDFENaoEncerradosRetorno (
    Controle float8 PRIMARY KEY, ControleConsulta float8, Chave text, Protocolo text, NumeroMDFE bigint,
    SerieMDFE text, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.ManifestoMDFEPagamento (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleMDFE float8,
    CodigoResponsavelPagamento int, CodigoIPEF int, vContrato numeric(15,2) DEFAULT 0,
    indPag smallint DEFAULT 0, codBanco text DEFAULT '', codAgencia text DEFAULT '',
    ModoPag smallint DEFAULT 0, AnteciparParcelas smallint DEFAULT 0, PIX text DEFAULT '',
    FormOrigem smallint DEFAULT 0
);

CREATE TABLE geral.ManifestoMDFEPagamentoComponentes (
    ControleMDFEPagamento float8, tpComp int, vComp numeric(15,2), xComp text DEFAULT ''
);

CREATE TABLE geral.ManifestoMDFEPagamentoPrazo (
    ControleMDFEPagamento float8, nParcela int, dVenc date, vParcela numeric(15,2)
);

CREATE TABLE geral.ManifestoMDFEProdutosPerigosos (
    ControleDocumento float8, NumeroONU text, Nome text, ClasseRisco text, GrupoEmbalagem text,
    Quantidade text, QuantidadeTipoVolume text
);

CREATE TABLE geral.ManifestoMDFESeguradora (
    ControleMDFE float8, NumeroApolice text DEFAULT '', NumeroAverbacao text DEFAULT '',
    ResponsavelSeguro smallint, ResponsavelDocumento text DEFAULT '', ResponsavelTipoDocumento smallint,
    SeguradoraNome text DEFAULT '', SeguradoraCNPJ text DEFAULT ''
);

CREATE TABLE geral.ManifestoMDFEUFPercurso (
    ControleMDFE float8, UF text
);

CREATE TABLE geral.ManifestoMDFEUnidadeCarga (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleUnidadeTransporte float8,
    Tipo smallint, Identificacao text
);

CREATE TABLE geral.ManifestoMDFEUnidadeCargaLacres (
    ControleUnidadeCarga float8, Lacre text
);

CREATE TABLE geral.ManifestoMDFEUnidadeTransporte (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleDocumento float8,
    Tipo smallint, Identificacao text
);

CREATE TABLE geral.ManifestoMDFEUnidadeTransporteLacres (
    ControleUnidadeTransporte float8, Lacre text
);

CREATE TABLE geral.ManifestoMDFEValePedagio (
    ControleMDFE float8, CNPJFornecedor text DEFAULT '', CNPJPagamento text DEFAULT '',
    CPFPagamento text DEFAULT '', Numero text DEFAULT '', Valor numeric(15,2), tpValePed text DEFAULT ''
);

CREATE TABLE geral.MDFeStatusServico (
    Controle float8 PRIMARY KEY, Filial int, Status smallint DEFAULT 0, Mensagem text DEFAULT '', cStat int,
    xMotivo text, tpAmb smallint, verAplic text, cUF int, dhRecbto timestamp, tMed int, Versao text,
    CertificadoNotAfter timestamp, CertificadoSubject text, CertificadoIssuer text, DataAlt timestamp,
    OperadorAlt int
);

CREATE TABLE geral.Movimento (
    Controle float8, StatusPedido int, DataAlt timestamp, OperadorAlt int
);

-- IdOperacaoTransporte is numeric: the code tests ISNULL(IdOperacaoTransporte, 0) = 0.
CREATE TABLE geral.MovimentoCIOT (
    Controle float8 PRIMARY KEY, FilialCIOT int, Status smallint, CodigoCIOT int, DataCIOT timestamp,
    CIOT text, IdOperacaoTransporte bigint, Protocolo text, DataProtocolo timestamp,
    DispensadoPelaANTT smallint, ObservacoesANTT text, MensagemErro text, StatusCancelar smallint,
    MotivoCancelar text, ProtocoloCancelar text, DataHoraCancelar timestamp,
    IdCancelamentoOperacaoTransporte bigint, StatusEncerrar smallint, ProtocoloEncerrar text,
    IdEncerramentoOperacaoTransporte bigint, DataEncerramento timestamp, DataAlt timestamp, OperadorAlt int,
    Tentativa int DEFAULT 0
);

CREATE TABLE geral.MovimentoCIOTRetificar (
    Controle float8 PRIMARY KEY, ControleCIOT float8, Status smallint, Sequencia int, Mensagem text,
    DataRetificacao timestamp, IdRetificacaoOperacaoTransporte bigint, DataInicioViagem timestamp,
    DataFimViagem timestamp, Placa1 text DEFAULT '', Placa2 text DEFAULT '', Placa3 text DEFAULT '',
    Placa4 text DEFAULT '', Placa5 text DEFAULT '', CodigoNCMNaturezaCarga int, CodigoMunicipioOrigem int,
    CodigoMunicipioDestino int, PesoCarga numeric, ValorFrete numeric, Combustivel numeric, Pedagio numeric,
    Despesas numeric, SestSenat numeric, IRRF numeric, INSS numeric, ISSQN numeric,
    AjusteCombustivel numeric, AjusteServicos numeric, AjusteManutencao numeric, AjusteOutros numeric,
    DeduzirImpostos smallint, TarifasBancarias numeric, QuantidadeTarifasBancarias int, DataAlt timestamp,
    OperadorAlt int, CepOrigem text, CepDestino text, TipoCargaANTT text, ProtocoloRetificacao text
);

CREATE TABLE geral.MovimentoCIOTRetificarPagamentos (
    Controle float8 PRIMARY KEY, ControleRetificar float8, DataDeLiberacao timestamp, Valor numeric,
    Categoria text, InstituicaoBancaria text, Agencia text, Conta text, DConta text, CartaoPagamento text,
    TipoPagamento text, ContaPoupanca smallint, VariacaoContaPoupanca text, InformacaoAdicional text
);

CREATE TABLE geral.MovimentoComprovanteEntrega (
    GUID uuid PRIMARY KEY, Filial int, Origem text, ChaveEvento text, SequenciaEvento int, tpAmb smallint,
    DataEvento timestamp, DataHoraEntrega timestamp, DocRecebedor text, NomeRecebedor text, Latitude text,
    Longitude text, ImagemBase64 text, nTentativa int, tpMotivo int, xJustMotivo text, OperadorInclusao int,
    StatusEvento smallint, StatusCancelar smallint, MensagemErroEvento text, LoteEvento int,
    LoteCancelamento int, XML text, OrgaoEvento int, ProtocoloEvento text, DataProtocoloEvento timestamp,
    XMLResposta text, XMLDistribuicao text, ProtocoloCancelar text, DataReciboCancelar timestamp,
    XMLDistribuicaoCancelamento text, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.MovimentoCTE (
    Controle float8 PRIMARY KEY, Chave text, Status smallint, Protocolo text, Versao text, Filial int,
    Data timestamp
);

CREATE TABLE geral.MovimentoMDFE (
    Controle float8 PRIMARY KEY, FilialMDFE int, DataMDFE date, SerieMDFE text DEFAULT '1',
    NumeroMDFE bigint, Status smallint DEFAULT 0, StatusCancelar smallint DEFAULT 0,
    StatusEncerrar smallint DEFAULT 0, StatusPagamento smallint DEFAULT 0, DAMDFE smallint DEFAULT 0,
    Lote bigint DEFAULT 0, Chave text DEFAULT '', Numero bigint DEFAULT 0, Digito int DEFAULT 0,
    Versao text DEFAULT '', Recibo numeric(15,0), DataRecibo timestamp, Protocolo numeric(15,0),
    DataProtocolo timestamp, TpEmissao smallint, Tentativa int NOT NULL DEFAULT 0,
    MensagemErro text DEFAULT '', MotivoCancelar text DEFAULT '', DataHoraCancelar timestamp,
    HorarioVeraoCancelar smallint DEFAULT 0, ProtocoloCancelar numeric(15,0), DataReciboCancelar timestamp,
    MunicipioEncerrar int, DataHoraEncerrar timestamp, HorarioVeraoEncerrar smallint DEFAULT 0,
    ProtocoloEncerrar numeric(15,0), DataReciboEncerrar timestamp, qtdViagens int, nroViagem int,
    ProtocoloPagamento numeric(15,0), DataReciboPagamento timestamp, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.MovimentoNFE (
    Controle float8, Chave text, Status smallint, FilialNFE int, DataNFE timestamp, SerieNFE text,
    NotaNFE int, Versao text
);

-- Lognex and SimFrete: Status 2 to send, 0 sent, 1 error.
CREATE TABLE geral.OcorrenciaEntrega (
    Controle float8 PRIMARY KEY, Tipo text, Chave text, Numero bigint, Serie text, OcorrenciaCodigo int,
    OcorrenciaData timestamp, DataAlt timestamp, OperadorAlt int, ImagemBase64 text,
    DataHoraEntrega timestamp, Status smallint, MensagemErro text
);

CREATE TABLE geral.OcorrenciaEntregaCodigo (
    Codigo int PRIMARY KEY, Nome text
);

CREATE TABLE geral.Portador (
    Codigo int PRIMARY KEY, Nome text
);

CREATE TABLE geral.Telefone (
    TabelaOrigem text, Codigo int, Tipo text, DDD text, Fone text, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.testemov (
    Controle float8, Chave text, Valor numeric, quando timestamp, Status smallint, DataAlt timestamp,
    OperadorAlt int
);

CREATE TABLE geral.Transportadora (
    Codigo int PRIMARY KEY, TipoTransportadora smallint DEFAULT 0, Documento text, TipoDocumento smallint,
    RNTRC text, Nome text, IE text, UF text, RazaoSocial text, RG text, RGOrgaoExpedidor text, Email text,
    Endereco text, NumeroEndereco text, EnderecoComplemento text, Bairro text, CEP text, CodigoCidade int,
    DataNascimento timestamp, Habilitacao text, HabilitacaoCategoria text, HabilitacaoVencimento timestamp,
    PisPasep text, CodForcliContato int, Fone text
);

-- Status, StatusCancelar, StatusEncerrar: 1 pending, 3 done, 2 error. The GUIDs are uuid: AverbaATeM reads
-- them back as a Guid. SeguroValorAverbado (DadosSeguro) keeps the decimal comma the code writes.
CREATE TABLE geral.TransportadoraAverbacao (
    Controle float8 PRIMARY KEY, ControleOrigem float8, DocumentoTipo text, Status smallint DEFAULT 0,
    StatusCancelar smallint DEFAULT 0, StatusEncerrar smallint DEFAULT 0, Filial int, Data date, Serie text,
    Numero bigint, Chave text, GUIDFilialAverbacao uuid, DataAlt timestamp, OperadorAlt int,
    MensagemErro text, DataTransmissao timestamp, AverbacaoProtocolo text, AverbacaoData timestamp,
    AverbacaoProtocoloCancelar text, AverbacaoDataCancelar timestamp, AverbacaoProtocoloEncerrar text,
    AverbacaoDataEncerrar timestamp
);

CREATE TABLE geral.TransportadoraAverbacaoDadosSeguro (
    Controle float8 PRIMARY KEY, ControleAverbacao float8, SeguroNumeroAverbacao text, SeguroCNPJ text,
    SeguroNome text, SeguroNumeroApolice text, SeguroTpMov int, SeguroTpDDR int, SeguroValorAverbado text,
    SeguroRamoAverbado int, DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.TransportadoraColeta (
    Controle float8 PRIMARY KEY, Filial int, Numero int, Destinatario int, Remetente int,
    OrigemPrestacao int, DestinoPrestacao int, DataColeta timestamp, HoraColetaI timestamp, Placa text,
    Motorista int, Tomador int, TomadorOutros int, TotalAReceber numeric, Observacao text
);

CREATE TABLE geral.TransportadoraVeiculo (
    Placa text, CodigoTransportadora int, Renavam text, Tara int, CapacidadeKG int, CapacidadeM3 int,
    TipoRodado text, TipoCarroceria text, UFLicenciado text,
    NaoIdentificarProprietarioMDFe smallint DEFAULT 0, TipoProprietarioCodigo smallint DEFAULT 0, RNTC text,
    NumeroDeEixos int, Modelo text, TipoTracao int, AnoFab int, AnoMod int, Chassi text DEFAULT '',
    Cor text DEFAULT '', Marca text DEFAULT '', CodigoCidadeLicenciado int
);

-- No Codigo column: the branch queries select Codigo unqualified over Filial JOIN UFRegiao.
CREATE TABLE geral.UFRegiao (
    Estado text PRIMARY KEY, CodigoIBGE int
);

CREATE TABLE geral.Vendedor (
    Codigo int PRIMARY KEY, Nome text, Documento text, RazaoSocial text, RG text, RGOrgaoExpedidor text,
    Email text, Endereco text, NumeroEndereco text, EnderecoComplemento text, Bairro text, CEP text,
    CodigoCidade int, DataNascimento timestamp, Sexo text, EstadoCivil smallint, Pai text, Mae text,
    Cidade text, UF text, Inativo smallint, Nacionalidade text, Habilitacao text DEFAULT ''
);

CREATE TABLE nfe.NFE (
    Controle float8 PRIMARY KEY, XML text, retConsSitNFe text, retConsReciNFe text,
    XMLDistribuicaoCancelamento text
);


CREATE FUNCTION geral.RetornaIDTerminal(terminal int) RETURNS float8
    LANGUAGE sql AS $$ SELECT nextval('geral.ControleSeq')::float8 $$;

CREATE FUNCTION geral.GravaHistoricoPedido(operador int, terminal int, controlenota float8, novostatus int, automatico int, obs text, tipo int) RETURNS void
    LANGUAGE sql AS $$ INSERT INTO geral.HistoricoPedido (Operador, Terminal, ControleNota, NovoStatus, Automatico, Obs, Tipo)
                       VALUES (operador, terminal, controlenota, novostatus, automatico, obs, tipo) $$;
