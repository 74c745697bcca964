-- The database the program reads and writes, in plain PostgreSQL: one schema per SQL Server
-- database of the original (crp0001, cte, geral, nfe); geral is the default search_path.
-- Flags are smallint; Controle ids are float8 from one sequence.
CREATE SCHEMA IF NOT EXISTS crp0001;
CREATE SCHEMA IF NOT EXISTS cte;
CREATE SCHEMA IF NOT EXISTS geral;
CREATE SCHEMA IF NOT EXISTS nfe;
SET search_path = geral;

-- ===== Foundation =====
CREATE SEQUENCE geral.ControleSeq START 1000;

CREATE FUNCTION geral.RetornaIDTerminal(terminal int) RETURNS float8
    LANGUAGE sql AS $$ SELECT nextval('geral.ControleSeq')::float8 $$;

CREATE TABLE geral.HistoricoPedido (
    Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'),
    Operador int, Terminal int, ControleNota float8, NovoStatus int, Automatico smallint, Obs text, Tipo int,
    DataHora timestamp DEFAULT now()
);

CREATE FUNCTION geral.GravaHistoricoPedido(operador int, terminal int, controlenota float8, novostatus int, automatico int, obs text, tipo int) RETURNS void
    LANGUAGE sql AS $$ INSERT INTO geral.HistoricoPedido (Operador, Terminal, ControleNota, NovoStatus, Automatico, Obs, Tipo)
                       VALUES (operador, terminal, controlenota, novostatus, automatico, obs, tipo) $$;

CREATE TABLE geral.ConfigRelatorio (
    Chave text PRIMARY KEY,
    Dado text
);

CREATE TABLE geral.Arquivo (
    Controle float8, Origem text, Chave text, Arquivo text,
    DataAlt timestamp, OperadorAlt int
);

CREATE TABLE crp0001.Filial (
    Codigo int PRIMARY KEY,
    Nome text,
    Documento text,
    DataAlt timestamp, OperadorAlt int
);

CREATE TABLE geral.UFRegiao (
    Estado text PRIMARY KEY,
    CodigoIBGE int
);

CREATE TABLE geral.Cidade (
    Codigo int PRIMARY KEY,
    Nome text,
    UF text,
    CodigoIBGE int
);

-- ===== MDF-e (issues 5 and 6) =====
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS FusoHorario text DEFAULT '',
    ADD COLUMN IF NOT EXISTS AmbienteMDFE smallint DEFAULT 2, ADD COLUMN IF NOT EXISTS SerieMDFE text DEFAULT '1',
    ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS VersaoMDFE text DEFAULT '3.00',
    ADD COLUMN IF NOT EXISTS Certificado text DEFAULT '', ADD COLUMN IF NOT EXISTS CertificadoBase64 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CertificadoSenha text DEFAULT '', ADD COLUMN IF NOT EXISTS CertificadoA3 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CertificadoA3Senha text DEFAULT '', ADD COLUMN IF NOT EXISTS HorarioVerao smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS UsarAverbacao smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS TipoDocumento smallint DEFAULT 1,
    ADD COLUMN IF NOT EXISTS AverbacaoAverbaMDFe smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS TpEmissaoMDFe smallint DEFAULT 1,
    ADD COLUMN IF NOT EXISTS CodigoCidade int, ADD COLUMN IF NOT EXISTS IE text DEFAULT '', ADD COLUMN IF NOT EXISTS RazaoSocial text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Endereco text DEFAULT '', ADD COLUMN IF NOT EXISTS NumeroEndereco text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Bairro text DEFAULT '', ADD COLUMN IF NOT EXISTS CEP text DEFAULT '', ADD COLUMN IF NOT EXISTS Fone text DEFAULT '',
    ADD COLUMN IF NOT EXISTS RNTRC text DEFAULT '', ADD COLUMN IF NOT EXISTS AverbacaoCodigo text DEFAULT '',
    ADD COLUMN IF NOT EXISTS AverbacaoUsuario text DEFAULT '', ADD COLUMN IF NOT EXISTS AverbacaoSenha text DEFAULT '',
    ADD COLUMN IF NOT EXISTS AverbacaoAverbaCTe smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS AverbacaoAverbaNFeCargaPropria smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS AverbacaoAverbaOrdemColeta smallint DEFAULT 0;
CREATE TABLE IF NOT EXISTS crp0001.FilialAverbacao (Filial int, GUID text, Tipo smallint DEFAULT 0);
ALTER TABLE crp0001.FilialAverbacao ADD COLUMN IF NOT EXISTS AverbacaoAverbaMDFe smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS AverbacaoCodigo text DEFAULT '', ADD COLUMN IF NOT EXISTS AverbacaoUsuario text DEFAULT '',
    ADD COLUMN IF NOT EXISTS AverbacaoSenha text DEFAULT '';
CREATE TABLE crp0001.FilialAutorizacaoXML (Filial int, Modelo text, TipoDocumento smallint, Documento text);
CREATE TABLE crp0001.FilialRepositorioXML (Filial int, Modelo text, Caminho text);
-- UFRegiao.Codigo is read by no code and makes "Codigo" ambiguous in the Filial ⋈ UFRegiao selects.
ALTER TABLE geral.UFRegiao ADD COLUMN IF NOT EXISTS CodigoIBGE int;
ALTER TABLE geral.UFRegiao DROP COLUMN IF EXISTS Codigo;
ALTER TABLE geral.Cidade ADD COLUMN IF NOT EXISTS CodigoMunicipioFOL int;

CREATE TABLE geral.MovimentoMDFE (
    Controle float8 PRIMARY KEY, FilialMDFE int, DataMDFE date, SerieMDFE text DEFAULT '1', NumeroMDFE bigint,
    Status smallint DEFAULT 0, StatusCancelar smallint DEFAULT 0, StatusEncerrar smallint DEFAULT 0,
    StatusPagamento smallint DEFAULT 0, DAMDFE smallint DEFAULT 0, Lote bigint DEFAULT 0, Chave text DEFAULT '',
    Numero bigint DEFAULT 0, Digito int DEFAULT 0, Versao text DEFAULT '', Recibo numeric(15), DataRecibo timestamp,
    Protocolo numeric(15), DataProtocolo timestamp, TpEmissao smallint, Tentativa int NOT NULL DEFAULT 0,
    MensagemErro text DEFAULT '',
    MotivoCancelar text DEFAULT '', DataHoraCancelar timestamp, HorarioVeraoCancelar smallint DEFAULT 0,
    ProtocoloCancelar numeric(15), DataReciboCancelar timestamp,
    MunicipioEncerrar int, DataHoraEncerrar timestamp, HorarioVeraoEncerrar smallint DEFAULT 0,
    ProtocoloEncerrar numeric(15), DataReciboEncerrar timestamp,
    qtdViagens int, nroViagem int, ProtocoloPagamento numeric(15), DataReciboPagamento timestamp,
    DataAlt timestamp, OperadorAlt int
);
CREATE TABLE cte.MDFE (
    Controle float8 PRIMARY KEY, XML text DEFAULT '', retEnviMDFe text DEFAULT '', consReciMDFe text DEFAULT '',
    retConsReciMDFe text DEFAULT '', consSitMDFe text DEFAULT '', retConsSitMDFe text DEFAULT '',
    cancMDFe text DEFAULT '', retCancMDFe text DEFAULT '', XMLDistribuicaoCancelamento text DEFAULT '',
    encMDFe text DEFAULT '', retEncMDFe text DEFAULT '', pagMDFE text DEFAULT '', retPagMDFE text DEFAULT '',
    DataAlt timestamp, OperadorAlt int
);
CREATE TABLE geral.ManifestoMDFE (
    Controle float8 PRIMARY KEY, Filial int, Data date, Hora timestamp, Numero bigint, TipoEmitente smallint DEFAULT 1,
    Transportadora int, UFInicio text, UFDestino text, DataViagemInicio timestamp, CarregamentoPosterior smallint DEFAULT 0,
    CodigoAgendamentoPorto text DEFAULT '', categCombVeic text DEFAULT '', Placa text DEFAULT '', PlacaCarreta text DEFAULT '',
    PlacaCarreta2 text DEFAULT '', PlacaCarreta3 text DEFAULT '', ModalidadeTransporte smallint DEFAULT 1,
    ProdutoPredominante text DEFAULT '', ProdutoPredominanteEAN text DEFAULT '', ProdutoPredominanteNCM text DEFAULT '',
    TipoCarga text DEFAULT '', QuantidadeCTe int DEFAULT 0, QuantidadeNFe int DEFAULT 0, QuantidadeCT int DEFAULT 0,
    QuantidadeNF int DEFAULT 0, ValorCarga numeric(15,2) DEFAULT 0, CodigoUNPesoBruto text DEFAULT '01',
    PesoBruto numeric(15,4) DEFAULT 0, InformacoesComplementares text DEFAULT '', InformacoesAdicionais text DEFAULT '',
    DataAlt timestamp, OperadorAlt int
);
CREATE TABLE geral.ManifestoMDFEMunicipios (ControleMDFE float8, Municipio int, Tipo smallint);
CREATE TABLE geral.ManifestoMDFEUFPercurso (ControleMDFE float8, UF text);
CREATE TABLE geral.ManifestoMDFECIOT (ControleMDFE float8, CIOT text, CPF text DEFAULT '', CNPJ text DEFAULT '');
CREATE TABLE geral.ManifestoMDFEValePedagio (ControleMDFE float8, CNPJFornecedor text DEFAULT '', CNPJPagamento text DEFAULT '',
    CPFPagamento text DEFAULT '', Numero text DEFAULT '', Valor numeric(15,2), tpValePed text DEFAULT '');
CREATE TABLE geral.ManifestoMDFEContratante (ControleMDFE float8, TipoDocumento smallint, Documento text, NumeroContrato text DEFAULT '',
    ValorContrato numeric(15,2));
CREATE TABLE geral.ManifestoMDFEPagamento (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleMDFE float8,
    CodigoResponsavelPagamento int, CodigoIPEF int, vContrato numeric(15,2) DEFAULT 0, indPag smallint DEFAULT 0,
    codBanco text DEFAULT '', codAgencia text DEFAULT '', ModoPag smallint DEFAULT 0, AnteciparParcelas smallint DEFAULT 0,
    PIX text DEFAULT '', FormOrigem smallint DEFAULT 0);
CREATE TABLE geral.ManifestoMDFEPagamentoComponentes (ControleMDFEPagamento float8, tpComp text, vComp numeric(15,2), xComp text DEFAULT '');
CREATE TABLE geral.ManifestoMDFEPagamentoPrazo (ControleMDFEPagamento float8, nParcela text, dVenc date, vParcela numeric(15,2));
CREATE TABLE geral.ManifestoMDFEMotorista (ControleMDFE float8, Motorista int);
CREATE TABLE geral.ManifestoMDFEDocumentos (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'), ControleMDFE float8,
    MunicipioDescarga int, TipoDocumento smallint, Chave text DEFAULT '', SegCodBarra text DEFAULT '', Numero bigint,
    Serie text DEFAULT '', Subserie text DEFAULT '', Data date, Valor numeric(15,2), CNPJEmitente text DEFAULT '',
    UFDestinatario text DEFAULT '', PINSUFRAMA text DEFAULT '', CEPCarga text DEFAULT '', CEPDescarga text DEFAULT '');
CREATE TABLE geral.ManifestoMDFEUnidadeTransporte (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'),
    ControleDocumento float8, Tipo smallint, Identificacao text);
CREATE TABLE geral.ManifestoMDFEUnidadeTransporteLacres (ControleUnidadeTransporte float8, Lacre text);
CREATE TABLE geral.ManifestoMDFEUnidadeCarga (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'),
    ControleUnidadeTransporte float8, Tipo smallint, Identificacao text);
CREATE TABLE geral.ManifestoMDFEUnidadeCargaLacres (ControleUnidadeCarga float8, Lacre text);
CREATE TABLE geral.ManifestoMDFEProdutosPerigosos (ControleDocumento float8, NumeroONU text, Nome text, ClasseRisco text,
    GrupoEmbalagem text, Quantidade text, QuantidadeTipoVolume text);
CREATE TABLE geral.ManifestoMDFESeguradora (ControleMDFe float8, NumeroApolice text DEFAULT '', NumeroAverbacao text DEFAULT '',
    ResponsavelSeguro smallint, ResponsavelDocumento text DEFAULT '', ResponsavelTipoDocumento smallint,
    SeguradoraNome text DEFAULT '', SeguradoraCNPJ text DEFAULT '');
CREATE TABLE geral.ManifestoMDFELacres (ControleMDFE float8, Lacre text);
CREATE TABLE geral.ManifestoMDFEEventoIncluirDFe (Controle float8 PRIMARY KEY, Sequencia int DEFAULT 1, Status smallint DEFAULT 0,
    MensagemErro text DEFAULT '', nProt text, dhRegEvento timestamp, DataAlt timestamp, OperadorAlt int);
CREATE TABLE geral.ManifestoMDFEEventoIncluirDFeChave (IncluirDFeControle float8, ControleMDFE float8, Chave text,
    MunicipioCarga int, MunicipioDescarga int);
CREATE TABLE geral.ManifestoMDFENaoEncerrados (Controle float8 PRIMARY KEY, Filial int, Status smallint DEFAULT 0,
    Versao text DEFAULT '3.00', tpAmb smallint DEFAULT 2, xServ text DEFAULT 'CONSULTAR NÃO ENCERRADOS', CNPJ text,
    MensagemErro text DEFAULT '', RetornoConsulta text DEFAULT '', cStat int, xMotivo text, cUF int, DataAlt timestamp, OperadorAlt int);
CREATE TABLE geral.ManifestoMDFENaoEncerradosRetorno (Controle float8 PRIMARY KEY, ControleConsulta float8, Chave text,
    Protocolo text, NumeroMDFE bigint, SerieMDFE text, DataAlt timestamp, OperadorAlt int);
CREATE TABLE geral.MDFeStatusServico (Controle float8 PRIMARY KEY, Filial int, Status smallint DEFAULT 0, Mensagem text DEFAULT '',
    cStat int, xMotivo text, tpAmb smallint, verAplic text, cUF int, dhRecbto timestamp, tMed int, versao text,
    CertificadoNotAfter timestamp, CertificadoSubject text, CertificadoIssuer text, DataAlt timestamp, OperadorAlt int);
CREATE TABLE IF NOT EXISTS geral.TransportadoraAverbacao (Controle float8 PRIMARY KEY, ControleOrigem float8);
ALTER TABLE geral.TransportadoraAverbacao ADD COLUMN IF NOT EXISTS DocumentoTipo text, ADD COLUMN IF NOT EXISTS Status smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS StatusCancelar smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS StatusEncerrar smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS Data date, ADD COLUMN IF NOT EXISTS Serie text,
    ADD COLUMN IF NOT EXISTS Numero bigint, ADD COLUMN IF NOT EXISTS Chave text, ADD COLUMN IF NOT EXISTS GUIDFilialAverbacao text,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;
CREATE TABLE IF NOT EXISTS geral.OcorrenciaEntrega (Controle float8 PRIMARY KEY);
ALTER TABLE geral.OcorrenciaEntrega ADD COLUMN IF NOT EXISTS Tipo text, ADD COLUMN IF NOT EXISTS Chave text,
    ADD COLUMN IF NOT EXISTS Numero bigint, ADD COLUMN IF NOT EXISTS Serie text, ADD COLUMN IF NOT EXISTS OcorrenciaCodigo int,
    ADD COLUMN IF NOT EXISTS OcorrenciaData timestamp, ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;
CREATE TABLE IF NOT EXISTS geral.Transportadora (Codigo int PRIMARY KEY);
ALTER TABLE geral.Transportadora ADD COLUMN IF NOT EXISTS TipoTransportadora smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS Documento text,
    ADD COLUMN IF NOT EXISTS TipoDocumento smallint, ADD COLUMN IF NOT EXISTS RNTRC text, ADD COLUMN IF NOT EXISTS Nome text,
    ADD COLUMN IF NOT EXISTS IE text, ADD COLUMN IF NOT EXISTS UF text;
CREATE TABLE IF NOT EXISTS geral.TransportadoraVeiculo (Placa text);
ALTER TABLE geral.TransportadoraVeiculo ADD COLUMN IF NOT EXISTS CodigoTransportadora int, ADD COLUMN IF NOT EXISTS Renavam text,
    ADD COLUMN IF NOT EXISTS Tara int, ADD COLUMN IF NOT EXISTS CapacidadeKG int, ADD COLUMN IF NOT EXISTS CapacidadeM3 int,
    ADD COLUMN IF NOT EXISTS TipoRodado text, ADD COLUMN IF NOT EXISTS TipoCarroceria text, ADD COLUMN IF NOT EXISTS UFLicenciado text,
    ADD COLUMN IF NOT EXISTS NaoIdentificarProprietarioMDFe smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS TipoProprietarioCodigo smallint DEFAULT 0;
CREATE TABLE IF NOT EXISTS geral.Vendedor (Codigo int PRIMARY KEY);
ALTER TABLE geral.Vendedor ADD COLUMN IF NOT EXISTS Nome text, ADD COLUMN IF NOT EXISTS Documento text;
CREATE TABLE IF NOT EXISTS geral.Forcli (Codigo int PRIMARY KEY);
ALTER TABLE geral.Forcli ADD COLUMN IF NOT EXISTS Nome text, ADD COLUMN IF NOT EXISTS RazaoSocial text,
    ADD COLUMN IF NOT EXISTS TipoDocumento smallint, ADD COLUMN IF NOT EXISTS Documento text;
CREATE TABLE IF NOT EXISTS geral.MovimentoCTE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCTE ADD COLUMN IF NOT EXISTS Chave text;
CREATE TABLE IF NOT EXISTS geral.ConhecimentoE (Controle float8 PRIMARY KEY);
CREATE TABLE IF NOT EXISTS geral.ConhecimentoNF (ControleCTE float8);
ALTER TABLE geral.ConhecimentoNF ADD COLUMN IF NOT EXISTS Chave text, ADD COLUMN IF NOT EXISTS Numero bigint, ADD COLUMN IF NOT EXISTS Serie text;

-- ===== PDF =====
-- DACTE/DAMDFE: the branch's logo and e-mail; the canhoto model 1 looks up whether the payer is blocked.
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS NFeLogotipoBase64 text, ADD COLUMN IF NOT EXISTS Email text;
CREATE TABLE IF NOT EXISTS geral.MovimentoCTE (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'));
ALTER TABLE geral.MovimentoCTE ADD COLUMN IF NOT EXISTS Chave text;
CREATE TABLE IF NOT EXISTS geral.ConhecimentoE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.ConhecimentoE ADD COLUMN IF NOT EXISTS Tomador int, ADD COLUMN IF NOT EXISTS Remetente int,
    ADD COLUMN IF NOT EXISTS RedespachoConsignatario int, ADD COLUMN IF NOT EXISTS Destinatario int, ADD COLUMN IF NOT EXISTS TomadorOutros int;
CREATE TABLE IF NOT EXISTS geral.Forcli (Codigo int PRIMARY KEY);
ALTER TABLE geral.Forcli ADD COLUMN IF NOT EXISTS BloquearVenda smallint;
-- ===== CIOT Target =====
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS UsarCIOT smallint,
    ADD COLUMN IF NOT EXISTS LayoutCIOT smallint, ADD COLUMN IF NOT EXISTS AmbienteCIOT smallint,
    ADD COLUMN IF NOT EXISTS VersaoCIOT text, ADD COLUMN IF NOT EXISTS HorarioVerao smallint,
    ADD COLUMN IF NOT EXISTS UsuarioCIOT text, ADD COLUMN IF NOT EXISTS SenhaCIOT text;
ALTER TABLE geral.Cidade ADD COLUMN IF NOT EXISTS CodigoMunicipioFOL int;

CREATE TABLE IF NOT EXISTS geral.MovimentoCIOT (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCIOT ADD COLUMN IF NOT EXISTS FilialCIOT int, ADD COLUMN IF NOT EXISTS Status smallint,
    ADD COLUMN IF NOT EXISTS CodigoCIOT int, ADD COLUMN IF NOT EXISTS DataCIOT timestamp, ADD COLUMN IF NOT EXISTS CIOT text,
    ADD COLUMN IF NOT EXISTS IdOperacaoTransporte bigint, ADD COLUMN IF NOT EXISTS Protocolo text,
    ADD COLUMN IF NOT EXISTS DataProtocolo timestamp, ADD COLUMN IF NOT EXISTS DispensadoPelaANTT smallint,
    ADD COLUMN IF NOT EXISTS ObservacoesANTT text, ADD COLUMN IF NOT EXISTS MensagemErro text,
    ADD COLUMN IF NOT EXISTS StatusCancelar smallint, ADD COLUMN IF NOT EXISTS MotivoCancelar text,
    ADD COLUMN IF NOT EXISTS ProtocoloCancelar text, ADD COLUMN IF NOT EXISTS DataHoraCancelar timestamp,
    ADD COLUMN IF NOT EXISTS IdCancelamentoOperacaoTransporte bigint, ADD COLUMN IF NOT EXISTS StatusEncerrar smallint,
    ADD COLUMN IF NOT EXISTS ProtocoloEncerrar text, ADD COLUMN IF NOT EXISTS IdEncerramentoOperacaoTransporte bigint,
    ADD COLUMN IF NOT EXISTS DataEncerramento timestamp,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

CREATE TABLE IF NOT EXISTS geral.CIOTMovto (Controle float8 PRIMARY KEY);
ALTER TABLE geral.CIOTMovto ADD COLUMN IF NOT EXISTS Codigo int, ADD COLUMN IF NOT EXISTS Contratado int,
    ADD COLUMN IF NOT EXISTS Motorista int, ADD COLUMN IF NOT EXISTS Destinatario int, ADD COLUMN IF NOT EXISTS Contratante int,
    ADD COLUMN IF NOT EXISTS Subcontratante int, ADD COLUMN IF NOT EXISTS Consignatario int,
    ADD COLUMN IF NOT EXISTS CodigoMunicipioOrigem int, ADD COLUMN IF NOT EXISTS CodigoMunicipioDestino int,
    ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text, ADD COLUMN IF NOT EXISTS ProprietarioCarga text,
    ADD COLUMN IF NOT EXISTS PesoCarga numeric, ADD COLUMN IF NOT EXISTS TipoViagem text,
    ADD COLUMN IF NOT EXISTS DataInicioViagem timestamp, ADD COLUMN IF NOT EXISTS DataFimViagem timestamp,
    ADD COLUMN IF NOT EXISTS ValorFrete numeric, ADD COLUMN IF NOT EXISTS Combustivel numeric, ADD COLUMN IF NOT EXISTS Pedagio numeric,
    ADD COLUMN IF NOT EXISTS Despesas numeric, ADD COLUMN IF NOT EXISTS SestSenat numeric, ADD COLUMN IF NOT EXISTS IRRF numeric,
    ADD COLUMN IF NOT EXISTS INSS numeric, ADD COLUMN IF NOT EXISTS ISSQN numeric, ADD COLUMN IF NOT EXISTS ISS numeric,
    ADD COLUMN IF NOT EXISTS ModoCompraValePedagio smallint, ADD COLUMN IF NOT EXISTS CategoriaVeiculo smallint,
    ADD COLUMN IF NOT EXISTS Placa1 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa2 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa3 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa4 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa5 text DEFAULT '', ADD COLUMN IF NOT EXISTS DeduzirImpostos smallint,
    ADD COLUMN IF NOT EXISTS TarifasBancarias numeric, ADD COLUMN IF NOT EXISTS QuantidadeTarifasBancarias int,
    ADD COLUMN IF NOT EXISTS NumeroLacreTransporteCombustivel text, ADD COLUMN IF NOT EXISTS NumeroCartaoValePedagio text,
    ADD COLUMN IF NOT EXISTS DocumentoValePedagio text, ADD COLUMN IF NOT EXISTS CepOrigem text, ADD COLUMN IF NOT EXISTS CepDestino text,
    ADD COLUMN IF NOT EXISTS TipoCargaANTT int, ADD COLUMN IF NOT EXISTS DistanciaPercorrida int,
    ADD COLUMN IF NOT EXISTS AltoDesempenho smallint, ADD COLUMN IF NOT EXISTS DestinacaoComercial smallint,
    ADD COLUMN IF NOT EXISTS FreteRetorno smallint, ADD COLUMN IF NOT EXISTS CEPRetorno text, ADD COLUMN IF NOT EXISTS DistanciaRetorno int,
    ADD COLUMN IF NOT EXISTS QuantidadeSaques int, ADD COLUMN IF NOT EXISTS QuantidadeTransferencias int;

CREATE TABLE IF NOT EXISTS geral.CIOTPagamentos (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'));
CREATE TABLE IF NOT EXISTS geral.MovimentoCIOTRetificarPagamentos (Controle float8 PRIMARY KEY);
ALTER TABLE geral.CIOTPagamentos ADD COLUMN IF NOT EXISTS ControleCIOT float8;
ALTER TABLE geral.MovimentoCIOTRetificarPagamentos ADD COLUMN IF NOT EXISTS ControleRetificar float8;
DO $$ DECLARE t text; BEGIN FOREACH t IN ARRAY ARRAY['ciotpagamentos', 'movimentociotretificarpagamentos'] LOOP
    EXECUTE format('ALTER TABLE geral.%I ADD COLUMN IF NOT EXISTS DataDeLiberacao timestamp, ADD COLUMN IF NOT EXISTS Valor numeric,
        ADD COLUMN IF NOT EXISTS Categoria text, ADD COLUMN IF NOT EXISTS InstituicaoBancaria text, ADD COLUMN IF NOT EXISTS Agencia text,
        ADD COLUMN IF NOT EXISTS Conta text, ADD COLUMN IF NOT EXISTS DConta text, ADD COLUMN IF NOT EXISTS CartaoPagamento text,
        ADD COLUMN IF NOT EXISTS TipoPagamento text, ADD COLUMN IF NOT EXISTS ContaPoupanca smallint,
        ADD COLUMN IF NOT EXISTS VariacaoContaPoupanca text, ADD COLUMN IF NOT EXISTS InformacaoAdicional text', t);
END LOOP; END $$;

CREATE TABLE IF NOT EXISTS geral.MovimentoCIOTRetificar (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCIOTRetificar ADD COLUMN IF NOT EXISTS ControleCIOT float8, ADD COLUMN IF NOT EXISTS Status smallint,
    ADD COLUMN IF NOT EXISTS Sequencia int, ADD COLUMN IF NOT EXISTS Mensagem text, ADD COLUMN IF NOT EXISTS DataRetificacao timestamp,
    ADD COLUMN IF NOT EXISTS IdRetificacaoOperacaoTransporte bigint,
    ADD COLUMN IF NOT EXISTS DataInicioViagem timestamp, ADD COLUMN IF NOT EXISTS DataFimViagem timestamp,
    ADD COLUMN IF NOT EXISTS Placa1 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa2 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa3 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa4 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa5 text DEFAULT '', ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text,
    ADD COLUMN IF NOT EXISTS CodigoMunicipioOrigem int, ADD COLUMN IF NOT EXISTS CodigoMunicipioDestino int,
    ADD COLUMN IF NOT EXISTS PesoCarga numeric, ADD COLUMN IF NOT EXISTS ValorFrete numeric, ADD COLUMN IF NOT EXISTS Combustivel numeric,
    ADD COLUMN IF NOT EXISTS Pedagio numeric, ADD COLUMN IF NOT EXISTS Despesas numeric, ADD COLUMN IF NOT EXISTS SestSenat numeric,
    ADD COLUMN IF NOT EXISTS IRRF numeric, ADD COLUMN IF NOT EXISTS INSS numeric, ADD COLUMN IF NOT EXISTS ISSQN numeric,
    ADD COLUMN IF NOT EXISTS AjusteCombustivel numeric, ADD COLUMN IF NOT EXISTS AjusteServicos numeric,
    ADD COLUMN IF NOT EXISTS AjusteManutencao numeric, ADD COLUMN IF NOT EXISTS AjusteOutros numeric,
    ADD COLUMN IF NOT EXISTS DeduzirImpostos smallint, ADD COLUMN IF NOT EXISTS TarifasBancarias numeric,
    ADD COLUMN IF NOT EXISTS QuantidadeTarifasBancarias int,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

CREATE TABLE IF NOT EXISTS geral.Transportadora (Codigo int PRIMARY KEY);
CREATE TABLE IF NOT EXISTS geral.Vendedor (Codigo int PRIMARY KEY);
CREATE TABLE IF NOT EXISTS geral.Forcli (Codigo int PRIMARY KEY);
DO $$ DECLARE t text; BEGIN FOREACH t IN ARRAY ARRAY['transportadora', 'vendedor', 'forcli'] LOOP
    EXECUTE format('ALTER TABLE geral.%I ADD COLUMN IF NOT EXISTS Nome text, ADD COLUMN IF NOT EXISTS RazaoSocial text,
        ADD COLUMN IF NOT EXISTS Documento text, ADD COLUMN IF NOT EXISTS RG text, ADD COLUMN IF NOT EXISTS RGOrgaoExpedidor text,
        ADD COLUMN IF NOT EXISTS Email text, ADD COLUMN IF NOT EXISTS Endereco text, ADD COLUMN IF NOT EXISTS NumeroEndereco text,
        ADD COLUMN IF NOT EXISTS EnderecoComplemento text, ADD COLUMN IF NOT EXISTS Bairro text, ADD COLUMN IF NOT EXISTS CEP text,
        ADD COLUMN IF NOT EXISTS CodigoCidade int', t);
END LOOP; END $$;
ALTER TABLE geral.Transportadora ADD COLUMN IF NOT EXISTS RNTRC text, ADD COLUMN IF NOT EXISTS IE text,
    ADD COLUMN IF NOT EXISTS DataNascimento timestamp, ADD COLUMN IF NOT EXISTS Habilitacao text,
    ADD COLUMN IF NOT EXISTS HabilitacaoCategoria text, ADD COLUMN IF NOT EXISTS HabilitacaoVencimento timestamp,
    ADD COLUMN IF NOT EXISTS PisPasep text, ADD COLUMN IF NOT EXISTS CodForcliContato int;
ALTER TABLE geral.Vendedor ADD COLUMN IF NOT EXISTS DataNascimento timestamp, ADD COLUMN IF NOT EXISTS Sexo text,
    ADD COLUMN IF NOT EXISTS EstadoCivil smallint, ADD COLUMN IF NOT EXISTS Pai text, ADD COLUMN IF NOT EXISTS Mae text,
    ADD COLUMN IF NOT EXISTS Cidade text, ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS Inativo smallint,
    ADD COLUMN IF NOT EXISTS Nacionalidade text;
ALTER TABLE geral.Forcli ADD COLUMN IF NOT EXISTS Inativo smallint;

CREATE TABLE IF NOT EXISTS geral.TransportadoraVeiculo (Controle float8 PRIMARY KEY DEFAULT nextval('geral.ControleSeq'));
ALTER TABLE geral.TransportadoraVeiculo ADD COLUMN IF NOT EXISTS CodigoTransportadora int, ADD COLUMN IF NOT EXISTS Placa text,
    ADD COLUMN IF NOT EXISTS RNTC text;

CREATE TABLE IF NOT EXISTS geral.Telefone (TabelaOrigem text, Codigo int, Tipo text, DDD text, Fone text, DataAlt timestamp, OperadorAlt int);
CREATE TABLE IF NOT EXISTS geral.BancoConta (Tabela text, Chave int, Banco int, Agencia text, AgenciaD text, Conta text, DConta text);
CREATE TABLE IF NOT EXISTS geral.Portador (Codigo int PRIMARY KEY, Nome text);
-- ===== CIOT ANTT / NDD =====
-- The branch query of both workers selects Codigo, AmbienteCIOT, ... unqualified over Filial JOIN UFRegiao:
-- UFRegiao keeps only Estado and CodigoIBGE, or Codigo would be ambiguous (the code reads no UFRegiao.Codigo).
ALTER TABLE geral.UFRegiao DROP COLUMN IF EXISTS Codigo;
ALTER TABLE geral.UFRegiao ADD COLUMN IF NOT EXISTS CodigoIBGE int;
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS UsarCIOT smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS LayoutCIOT smallint, ADD COLUMN IF NOT EXISTS AmbienteCIOT smallint, ADD COLUMN IF NOT EXISTS VersaoCIOT text,
    ADD COLUMN IF NOT EXISTS HorarioVerao smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS UsuarioCIOT text, ADD COLUMN IF NOT EXISTS SenhaCIOT text,
    ADD COLUMN IF NOT EXISTS CertificadoBase64 text, ADD COLUMN IF NOT EXISTS Certificado text DEFAULT '', ADD COLUMN IF NOT EXISTS CertificadoSenha text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CertificadoA3 text DEFAULT '', ADD COLUMN IF NOT EXISTS CertificadoA3Senha text DEFAULT '';
ALTER TABLE geral.Cidade ADD COLUMN IF NOT EXISTS CodigoMunicipioFOL int;

-- CIOTMovto has no Status column: the workers filter on Status unqualified (MovimentoCIOT.Status).
CREATE TABLE IF NOT EXISTS geral.CIOTMovto (Controle float8 PRIMARY KEY);
ALTER TABLE geral.CIOTMovto ADD COLUMN IF NOT EXISTS Codigo int, ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS Layout smallint,
    ADD COLUMN IF NOT EXISTS TipoViagem text, ADD COLUMN IF NOT EXISTS Contratado int, ADD COLUMN IF NOT EXISTS Contratante int,
    ADD COLUMN IF NOT EXISTS Destinatario int, ADD COLUMN IF NOT EXISTS Motorista int, ADD COLUMN IF NOT EXISTS ValorFrete float8,
    ADD COLUMN IF NOT EXISTS DataInicioViagem timestamp, ADD COLUMN IF NOT EXISTS DataFimViagem timestamp,
    ADD COLUMN IF NOT EXISTS Placa1 text, ADD COLUMN IF NOT EXISTS Placa2 text, ADD COLUMN IF NOT EXISTS Placa3 text,
    ADD COLUMN IF NOT EXISTS Placa4 text, ADD COLUMN IF NOT EXISTS Placa5 text,
    ADD COLUMN IF NOT EXISTS CodigoMunicipioOrigem int, ADD COLUMN IF NOT EXISTS CodigoMunicipioDestino int,
    ADD COLUMN IF NOT EXISTS CEPOrigem text, ADD COLUMN IF NOT EXISTS CEPDestino text,
    ADD COLUMN IF NOT EXISTS LatitudeOrigem text, ADD COLUMN IF NOT EXISTS LongitudeOrigem text,
    ADD COLUMN IF NOT EXISTS LatitudeDestino text, ADD COLUMN IF NOT EXISTS LongitudeDestino text,
    ADD COLUMN IF NOT EXISTS DistanciaPercorrida float8, ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text,
    ADD COLUMN IF NOT EXISTS PesoCarga float8, ADD COLUMN IF NOT EXISTS TipoCargaANTT text, ADD COLUMN IF NOT EXISTS TipoPagamento text,
    ADD COLUMN IF NOT EXISTS AltoDesempenho smallint, ADD COLUMN IF NOT EXISTS RetornaVazio smallint, ADD COLUMN IF NOT EXISTS QtdViagens int;

-- IdOperacaoTransporte is numeric: the code tests ISNULL(IdOperacaoTransporte, 0) = 0 and pads the NDD verifier it keeps there.
CREATE TABLE IF NOT EXISTS geral.MovimentoCIOT (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCIOT ADD COLUMN IF NOT EXISTS FilialCIOT int, ADD COLUMN IF NOT EXISTS Status smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS StatusCancelar smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS StatusEncerrar smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS IdOperacaoTransporte numeric(20), ADD COLUMN IF NOT EXISTS DataCIOT timestamp,
    ADD COLUMN IF NOT EXISTS Protocolo text, ADD COLUMN IF NOT EXISTS DataProtocolo timestamp, ADD COLUMN IF NOT EXISTS MotivoCancelar text,
    ADD COLUMN IF NOT EXISTS MensagemErro text, ADD COLUMN IF NOT EXISTS CIOT text, ADD COLUMN IF NOT EXISTS CodigoCIOT text,
    ADD COLUMN IF NOT EXISTS Tentativa int DEFAULT 0, ADD COLUMN IF NOT EXISTS ProtocoloCancelar text,
    ADD COLUMN IF NOT EXISTS DataHoraCancelar timestamp, ADD COLUMN IF NOT EXISTS IdCancelamentoOperacaoTransporte text,
    ADD COLUMN IF NOT EXISTS ProtocoloEncerrar text, ADD COLUMN IF NOT EXISTS IdEncerramentoOperacaoTransporte text,
    ADD COLUMN IF NOT EXISTS DataEncerramento timestamp, ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

CREATE TABLE IF NOT EXISTS geral.MovimentoCIOTRetificar (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCIOTRetificar ADD COLUMN IF NOT EXISTS ControleCIOT float8, ADD COLUMN IF NOT EXISTS Status smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS ValorFrete float8, ADD COLUMN IF NOT EXISTS DataFimViagem timestamp,
    ADD COLUMN IF NOT EXISTS CodigoMunicipioOrigem int, ADD COLUMN IF NOT EXISTS CodigoMunicipioDestino int,
    ADD COLUMN IF NOT EXISTS CEPOrigem text, ADD COLUMN IF NOT EXISTS CEPDestino text, ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text,
    ADD COLUMN IF NOT EXISTS PesoCarga float8, ADD COLUMN IF NOT EXISTS TipoCargaANTT text, ADD COLUMN IF NOT EXISTS Mensagem text,
    ADD COLUMN IF NOT EXISTS DataRetificacao timestamp, ADD COLUMN IF NOT EXISTS IdRetificacaoOperacaoTransporte text,
    ADD COLUMN IF NOT EXISTS ProtocoloRetificacao text, ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

CREATE TABLE IF NOT EXISTS geral.CIOTRemetentes (ControleCIOT float8, Documento text);
CREATE TABLE IF NOT EXISTS geral.CIOTPagamentos (ControleCIOT float8);
ALTER TABLE geral.CIOTPagamentos ADD COLUMN IF NOT EXISTS TipoPagamento text, ADD COLUMN IF NOT EXISTS InstituicaoBancaria text,
    ADD COLUMN IF NOT EXISTS Agencia text, ADD COLUMN IF NOT EXISTS Conta text, ADD COLUMN IF NOT EXISTS CartaoPagamento text,
    ADD COLUMN IF NOT EXISTS RecebedorPagamento int, ADD COLUMN IF NOT EXISTS DataDeLiberacao timestamp, ADD COLUMN IF NOT EXISTS Valor float8,
    ADD COLUMN IF NOT EXISTS ContaPoupanca smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS InformacaoAdicional text;
CREATE TABLE IF NOT EXISTS geral.CIOTNotasFiscais (ControleCIOT float8);

CREATE TABLE IF NOT EXISTS cte.CIOT (Controle float8);
ALTER TABLE cte.CIOT ADD COLUMN IF NOT EXISTS JSON text, ADD COLUMN IF NOT EXISTS retJSON text, ADD COLUMN IF NOT EXISTS cancJSON text,
    ADD COLUMN IF NOT EXISTS retCancJSON text, ADD COLUMN IF NOT EXISTS enceJSON text, ADD COLUMN IF NOT EXISTS retEnceJSON text,
    ADD COLUMN IF NOT EXISTS retificJSON text, ADD COLUMN IF NOT EXISTS retRetificJSON text,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

CREATE TABLE IF NOT EXISTS geral.Transportadora (Codigo int PRIMARY KEY);
ALTER TABLE geral.Transportadora ADD COLUMN IF NOT EXISTS Documento text, ADD COLUMN IF NOT EXISTS RNTRC text, ADD COLUMN IF NOT EXISTS Nome text,
    ADD COLUMN IF NOT EXISTS TipoTransportadora int, ADD COLUMN IF NOT EXISTS Fone text, ADD COLUMN IF NOT EXISTS IE text,
    ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS Bairro text, ADD COLUMN IF NOT EXISTS CodigoCidade int,
    ADD COLUMN IF NOT EXISTS Endereco text, ADD COLUMN IF NOT EXISTS NumeroEndereco text, ADD COLUMN IF NOT EXISTS CEP text,
    ADD COLUMN IF NOT EXISTS EnderecoComplemento text;
CREATE TABLE IF NOT EXISTS geral.TransportadoraVeiculo (CodigoTransportadora int, Placa text);
ALTER TABLE geral.TransportadoraVeiculo ADD COLUMN IF NOT EXISTS RNTC text, ADD COLUMN IF NOT EXISTS NumeroDeEixos int,
    ADD COLUMN IF NOT EXISTS Modelo text, ADD COLUMN IF NOT EXISTS TipoTracao int;
CREATE TABLE IF NOT EXISTS geral.Forcli (Codigo int PRIMARY KEY);
ALTER TABLE geral.Forcli ADD COLUMN IF NOT EXISTS Documento text, ADD COLUMN IF NOT EXISTS Nome text, ADD COLUMN IF NOT EXISTS UF text,
    ADD COLUMN IF NOT EXISTS CodigoCidade int, ADD COLUMN IF NOT EXISTS Bairro text, ADD COLUMN IF NOT EXISTS Endereco text,
    ADD COLUMN IF NOT EXISTS NumeroEndereco text, ADD COLUMN IF NOT EXISTS CEP text, ADD COLUMN IF NOT EXISTS EnderecoComplemento text;
CREATE TABLE IF NOT EXISTS geral.Vendedor (Codigo int PRIMARY KEY);
ALTER TABLE geral.Vendedor ADD COLUMN IF NOT EXISTS Nome text, ADD COLUMN IF NOT EXISTS Documento text;

-- ===== Delivery proof (ComprovanteEntrega) =====
-- ConfigRelatorio entries it reads (none by default): CEImpressaoStatusNFeAlterarAposCE / CEImpressaoStatusCTeAlterarAposCE,
-- Dado = the Movimento.StatusPedido / ConhecimentoE.StatusConhecimento an accepted proof sets (then GravaHistoricoPedido).
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS TipoDocumento smallint, ADD COLUMN IF NOT EXISTS HorarioVerao smallint,
    ADD COLUMN IF NOT EXISTS FusoHorario text, ADD COLUMN IF NOT EXISTS AmbienteNFE smallint, ADD COLUMN IF NOT EXISTS AmbienteCTE smallint,
    ADD COLUMN IF NOT EXISTS VersaoCTE text, ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS Certificado text,
    ADD COLUMN IF NOT EXISTS CertificadoBase64 text, ADD COLUMN IF NOT EXISTS CertificadoSenha text,
    ADD COLUMN IF NOT EXISTS CertificadoA3 text, ADD COLUMN IF NOT EXISTS CertificadoA3Senha text;
ALTER TABLE geral.UFRegiao ADD COLUMN IF NOT EXISTS CodigoIBGE int;

CREATE TABLE geral.MovimentoComprovanteEntrega (
    Guid uuid PRIMARY KEY, Filial int, Origem text, ChaveEvento text, SequenciaEvento int, tpAmb smallint,
    DataEvento timestamp, DataHoraEntrega timestamp, DocRecebedor text, NomeRecebedor text, Latitude text, Longitude text,
    ImagemBase64 text, nTentativa int, tpMotivo int, xJustMotivo text, OperadorInclusao int,
    StatusEvento smallint, StatusCancelar smallint, MensagemErroEvento text, LoteEvento int, LoteCancelamento int,
    xml text, OrgaoEvento int, ProtocoloEvento text, DataProtocoloEvento timestamp, XMLResposta text, XMLDistribuicao text,
    ProtocoloCancelar text, DataReciboCancelar timestamp, XMLDistribuicaoCancelamento text,
    DataAlt timestamp, OperadorAlt int
);

CREATE TABLE IF NOT EXISTS geral.MovimentoNFE (Controle float8);
ALTER TABLE geral.MovimentoNFE ADD COLUMN IF NOT EXISTS Chave text, ADD COLUMN IF NOT EXISTS Status smallint;
CREATE TABLE IF NOT EXISTS geral.MovimentoCTE (Controle float8);
ALTER TABLE geral.MovimentoCTE ADD COLUMN IF NOT EXISTS Chave text, ADD COLUMN IF NOT EXISTS Status smallint,
    ADD COLUMN IF NOT EXISTS Protocolo text;
CREATE TABLE IF NOT EXISTS geral.ConhecimentoNF (ControleCTE float8);
ALTER TABLE geral.ConhecimentoNF ADD COLUMN IF NOT EXISTS Chave text;
CREATE TABLE IF NOT EXISTS geral.Movimento (Controle float8);
ALTER TABLE geral.Movimento ADD COLUMN IF NOT EXISTS StatusPedido int,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;
CREATE TABLE IF NOT EXISTS geral.ConhecimentoE (Controle float8);
ALTER TABLE geral.ConhecimentoE ADD COLUMN IF NOT EXISTS StatusConhecimento int,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

-- ===== Averbacao ATeM (issue 8), Lognex and SimFrete (issue 13) =====
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS RazaoSocial text,
    ADD COLUMN IF NOT EXISTS CodigoCidade int, ADD COLUMN IF NOT EXISTS AmbienteCTE smallint,
    ADD COLUMN IF NOT EXISTS UsarAverbacao smallint, ADD COLUMN IF NOT EXISTS AverbacaoUsuario text,
    ADD COLUMN IF NOT EXISTS AverbacaoSenha text, ADD COLUMN IF NOT EXISTS AverbacaoCodigo text,
    ADD COLUMN IF NOT EXISTS AverbacaoAverbaCTe smallint, ADD COLUMN IF NOT EXISTS AverbacaoAverbaMDFe smallint,
    ADD COLUMN IF NOT EXISTS AverbacaoAverbaOrdemColeta smallint, ADD COLUMN IF NOT EXISTS AverbacaoAverbaNFeCargaPropria smallint,
    ADD COLUMN IF NOT EXISTS UsarLognex smallint, ADD COLUMN IF NOT EXISTS UsarSimFrete smallint,
    ADD COLUMN IF NOT EXISTS SimFreteUsuario text, ADD COLUMN IF NOT EXISTS SimFreteSenha text,
    ADD COLUMN IF NOT EXISTS SimFreteAmbiente smallint;
ALTER TABLE geral.Cidade ADD COLUMN IF NOT EXISTS CodigoMunicipioFOL int;

CREATE TABLE IF NOT EXISTS crp0001.FilialAverbacao (GUID uuid PRIMARY KEY);
ALTER TABLE crp0001.FilialAverbacao ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS AverbacaoAverbaMDFe smallint,
    ADD COLUMN IF NOT EXISTS AverbacaoUsuario text, ADD COLUMN IF NOT EXISTS AverbacaoSenha text, ADD COLUMN IF NOT EXISTS AverbacaoCodigo text;

-- Status, StatusCancelar, StatusEncerrar: 1 pending, 3 done, 2 error.
CREATE TABLE IF NOT EXISTS geral.TransportadoraAverbacao (Controle float8 PRIMARY KEY);
ALTER TABLE geral.TransportadoraAverbacao ADD COLUMN IF NOT EXISTS ControleOrigem float8, ADD COLUMN IF NOT EXISTS DocumentoTipo text,
    ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS Chave text, ADD COLUMN IF NOT EXISTS Data timestamp,
    ADD COLUMN IF NOT EXISTS Serie text, ADD COLUMN IF NOT EXISTS Numero int, ADD COLUMN IF NOT EXISTS GUIDFilialAverbacao uuid,
    ADD COLUMN IF NOT EXISTS Status smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS StatusCancelar smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS StatusEncerrar smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS MensagemErro text,
    ADD COLUMN IF NOT EXISTS DataTransmissao timestamp,
    ADD COLUMN IF NOT EXISTS AverbacaoProtocolo text, ADD COLUMN IF NOT EXISTS AverbacaoData timestamp,
    ADD COLUMN IF NOT EXISTS AverbacaoProtocoloCancelar text, ADD COLUMN IF NOT EXISTS AverbacaoDataCancelar timestamp,
    ADD COLUMN IF NOT EXISTS AverbacaoProtocoloEncerrar text, ADD COLUMN IF NOT EXISTS AverbacaoDataEncerrar timestamp,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

-- The GUIDs are uuid whichever section made the columns: AverbaATeM reads the row's GUID back as a Guid.
ALTER TABLE geral.TransportadoraAverbacao ALTER COLUMN GUIDFilialAverbacao TYPE uuid USING NULLIF(GUIDFilialAverbacao::text, '')::uuid;
ALTER TABLE crp0001.FilialAverbacao ALTER COLUMN GUID TYPE uuid USING NULLIF(GUID::text, '')::uuid;

-- SeguroValorAverbado holds the reply's value with a decimal comma, as the code writes it.
CREATE TABLE IF NOT EXISTS geral.TransportadoraAverbacaoDadosSeguro (
    Controle float8 PRIMARY KEY, ControleAverbacao float8, SeguroNumeroAverbacao text, SeguroCNPJ text, SeguroNome text,
    SeguroNumeroApolice text, SeguroTpMov int, SeguroTpDDR int, SeguroValorAverbado text, SeguroRamoAverbado int,
    DataAlt timestamp, OperadorAlt int
);

CREATE TABLE IF NOT EXISTS geral.Forcli (Codigo int PRIMARY KEY);
ALTER TABLE geral.Forcli ADD COLUMN IF NOT EXISTS Documento text, ADD COLUMN IF NOT EXISTS Nome text,
    ADD COLUMN IF NOT EXISTS RazaoSocial text, ADD COLUMN IF NOT EXISTS IE text, ADD COLUMN IF NOT EXISTS UF text,
    ADD COLUMN IF NOT EXISTS CodigoCidade int, ADD COLUMN IF NOT EXISTS CodPais int, ADD COLUMN IF NOT EXISTS Endereco text,
    ADD COLUMN IF NOT EXISTS NumeroEndereco text, ADD COLUMN IF NOT EXISTS Bairro text, ADD COLUMN IF NOT EXISTS CEP text,
    ADD COLUMN IF NOT EXISTS LognexAccountId text, ADD COLUMN IF NOT EXISTS LognexAccountKey text, ADD COLUMN IF NOT EXISTS LognexCompany text;
CREATE TABLE IF NOT EXISTS geral.LivPaises (Codigo int PRIMARY KEY, Nome text);
CREATE TABLE IF NOT EXISTS geral.Vendedor (Codigo int PRIMARY KEY);
ALTER TABLE geral.Vendedor ADD COLUMN IF NOT EXISTS Documento text;

CREATE TABLE IF NOT EXISTS geral.TransportadoraColeta (Controle float8 PRIMARY KEY);
ALTER TABLE geral.TransportadoraColeta ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS Numero int,
    ADD COLUMN IF NOT EXISTS Destinatario int, ADD COLUMN IF NOT EXISTS Remetente int, ADD COLUMN IF NOT EXISTS OrigemPrestacao int,
    ADD COLUMN IF NOT EXISTS DestinoPrestacao int, ADD COLUMN IF NOT EXISTS DataColeta timestamp, ADD COLUMN IF NOT EXISTS HoraColetaI timestamp,
    ADD COLUMN IF NOT EXISTS Placa text, ADD COLUMN IF NOT EXISTS Motorista int, ADD COLUMN IF NOT EXISTS Tomador int,
    ADD COLUMN IF NOT EXISTS TomadorOutros int, ADD COLUMN IF NOT EXISTS TotalAReceber numeric, ADD COLUMN IF NOT EXISTS Observacao text;

-- The documents: stored XML is kept as bare elements (no <?xml?> declaration).
CREATE TABLE IF NOT EXISTS cte.CTE (Controle float8 PRIMARY KEY);
ALTER TABLE cte.CTE ADD COLUMN IF NOT EXISTS XML text, ADD COLUMN IF NOT EXISTS retConsSitCTe text,
    ADD COLUMN IF NOT EXISTS retConsReciCTe text, ADD COLUMN IF NOT EXISTS xmlDistribuicaoCancelamento text;
CREATE TABLE IF NOT EXISTS geral.MovimentoCTE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCTE ADD COLUMN IF NOT EXISTS Chave text, ADD COLUMN IF NOT EXISTS Versao text,
    ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS Data timestamp;
CREATE TABLE IF NOT EXISTS cte.MDFE (Controle float8 PRIMARY KEY);
ALTER TABLE cte.MDFE ADD COLUMN IF NOT EXISTS XML text, ADD COLUMN IF NOT EXISTS retConsSitMDFe text,
    ADD COLUMN IF NOT EXISTS retConsReciMDFe text, ADD COLUMN IF NOT EXISTS xmlDistribuicaoCancelamento text,
    ADD COLUMN IF NOT EXISTS encMDFe text, ADD COLUMN IF NOT EXISTS retEncMDFe text;
CREATE TABLE IF NOT EXISTS geral.MovimentoMDFE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoMDFE ADD COLUMN IF NOT EXISTS Versao text;
CREATE TABLE IF NOT EXISTS geral.ManifestoMDFE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.ManifestoMDFE ADD COLUMN IF NOT EXISTS TipoEmitente smallint;
CREATE TABLE IF NOT EXISTS geral.ManifestoMDFEDocumentos (ControleMDFE float8);
ALTER TABLE geral.ManifestoMDFEDocumentos ADD COLUMN IF NOT EXISTS Chave text;
CREATE TABLE IF NOT EXISTS nfe.NFE (Controle float8 PRIMARY KEY);
ALTER TABLE nfe.NFE ADD COLUMN IF NOT EXISTS XML text, ADD COLUMN IF NOT EXISTS retConsSitNFe text,
    ADD COLUMN IF NOT EXISTS retConsReciNFe text, ADD COLUMN IF NOT EXISTS xmlDistribuicaoCancelamento text;
CREATE TABLE IF NOT EXISTS geral.MovimentoNFE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoNFE ADD COLUMN IF NOT EXISTS FilialNFE int, ADD COLUMN IF NOT EXISTS DataNFE timestamp,
    ADD COLUMN IF NOT EXISTS SerieNFE text, ADD COLUMN IF NOT EXISTS NotaNFE int, ADD COLUMN IF NOT EXISTS Chave text,
    ADD COLUMN IF NOT EXISTS Status smallint, ADD COLUMN IF NOT EXISTS Versao text;

-- Lognex and SimFrete: the delivery occurrences (Status 2 = to send, 0 = sent, 1 = error) and the billing.
CREATE TABLE IF NOT EXISTS geral.OcorrenciaEntrega (Controle float8 PRIMARY KEY);
ALTER TABLE geral.OcorrenciaEntrega ADD COLUMN IF NOT EXISTS Tipo text, ADD COLUMN IF NOT EXISTS Chave text,
    ADD COLUMN IF NOT EXISTS Numero numeric, ADD COLUMN IF NOT EXISTS Serie numeric, ADD COLUMN IF NOT EXISTS OcorrenciaCodigo int,
    ADD COLUMN IF NOT EXISTS OcorrenciaData timestamp, ADD COLUMN IF NOT EXISTS ImagemBase64 text,
    ADD COLUMN IF NOT EXISTS DataHoraEntrega timestamp, ADD COLUMN IF NOT EXISTS Status smallint,
    ADD COLUMN IF NOT EXISTS MensagemErro text, ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;
CREATE TABLE IF NOT EXISTS geral.OcorrenciaEntregaCodigo (Codigo int PRIMARY KEY, Nome text);
CREATE TABLE IF NOT EXISTS geral.ConhecimentoE (Controle float8 PRIMARY KEY);
ALTER TABLE geral.ConhecimentoE ADD COLUMN IF NOT EXISTS Numero int, ADD COLUMN IF NOT EXISTS Serie text,
    ADD COLUMN IF NOT EXISTS ControleTitulo float8, ADD COLUMN IF NOT EXISTS Tomador int;
CREATE TABLE IF NOT EXISTS geral.ConhecimentoNF (ControleCTE float8);
ALTER TABLE geral.ConhecimentoNF ADD COLUMN IF NOT EXISTS Cnpj text, ADD COLUMN IF NOT EXISTS Numero int,
    ADD COLUMN IF NOT EXISTS Serie text, ADD COLUMN IF NOT EXISTS Chave text;
CREATE TABLE IF NOT EXISTS crp0001.Titulo (Controle float8 PRIMARY KEY);
ALTER TABLE crp0001.Titulo ADD COLUMN IF NOT EXISTS Filial int, ADD COLUMN IF NOT EXISTS Serie text,
    ADD COLUMN IF NOT EXISTS Titulo int, ADD COLUMN IF NOT EXISTS Forcli int, ADD COLUMN IF NOT EXISTS ControleNota float8;
CREATE TABLE IF NOT EXISTS crp0001.TituloParcelas (Controle float8 PRIMARY KEY);
ALTER TABLE crp0001.TituloParcelas ADD COLUMN IF NOT EXISTS ControleTitulo float8, ADD COLUMN IF NOT EXISTS Data timestamp,
    ADD COLUMN IF NOT EXISTS DataVcto timestamp, ADD COLUMN IF NOT EXISTS Valor numeric;
CREATE TABLE IF NOT EXISTS geral.APIEnvio (Controle float8 PRIMARY KEY);
ALTER TABLE geral.APIEnvio ADD COLUMN IF NOT EXISTS API text, ADD COLUMN IF NOT EXISTS TipoDocumento text,
    ADD COLUMN IF NOT EXISTS Status smallint, ADD COLUMN IF NOT EXISTS MensagemErro text,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

-- ===== CIOT eFrete =====
-- Branches with LayoutCIOT = 3 use eFrete. VersaoCIOT stays text (the code compares it with "3.8").
-- Certificado holds the A1 as text (the worker reads it through Encoding.Default).
ALTER TABLE crp0001.Filial ADD COLUMN IF NOT EXISTS UF text, ADD COLUMN IF NOT EXISTS UsarCIOT smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS LayoutCIOT smallint, ADD COLUMN IF NOT EXISTS AmbienteCIOT smallint, ADD COLUMN IF NOT EXISTS VersaoCIOT text,
    ADD COLUMN IF NOT EXISTS Certificado text DEFAULT '', ADD COLUMN IF NOT EXISTS CertificadoSenha text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CertificadoA3 text DEFAULT '', ADD COLUMN IF NOT EXISTS CertificadoA3Senha text DEFAULT '';
ALTER TABLE geral.Cidade ADD COLUMN IF NOT EXISTS CodigoMunicipioFOL int;

CREATE TABLE IF NOT EXISTS geral.MovimentoCIOT (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCIOT ADD COLUMN IF NOT EXISTS FilialCIOT int, ADD COLUMN IF NOT EXISTS Status smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS StatusCancelar smallint DEFAULT 0, ADD COLUMN IF NOT EXISTS StatusEncerrar smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS CIOT text, ADD COLUMN IF NOT EXISTS Protocolo text, ADD COLUMN IF NOT EXISTS ProtocoloEncerrar text,
    ADD COLUMN IF NOT EXISTS MensagemErro text DEFAULT '', ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

CREATE TABLE IF NOT EXISTS geral.CIOTMovto (Controle float8 PRIMARY KEY);
ALTER TABLE geral.CIOTMovto ADD COLUMN IF NOT EXISTS Codigo int, ADD COLUMN IF NOT EXISTS TipoViagem text,
    ADD COLUMN IF NOT EXISTS EmissaoGratuita text DEFAULT 'Não', ADD COLUMN IF NOT EXISTS DataInicioViagem timestamp,
    ADD COLUMN IF NOT EXISTS DataFimViagem timestamp, ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text DEFAULT '',
    ADD COLUMN IF NOT EXISTS PesoCarga numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS DocumentoViagem text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CodigoMunicipioOrigem int, ADD COLUMN IF NOT EXISTS CodigoMunicipioDestino int,
    ADD COLUMN IF NOT EXISTS TotalOperacao numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TotalViagem numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS TotalDeAdiantamento numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TotalDeQuitacao numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS Combustivel numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS Pedagio numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS OutrosCreditos numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS JustificativaOutrosCreditos text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Seguro numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS OutrosDebitos numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS JustificativaOutrosDebitos text DEFAULT '', ADD COLUMN IF NOT EXISTS TipoPagamento text DEFAULT 'eFRETE',
    ADD COLUMN IF NOT EXISTS Motorista int, ADD COLUMN IF NOT EXISTS Contratado int, ADD COLUMN IF NOT EXISTS Contratante int,
    ADD COLUMN IF NOT EXISTS Subcontratante int, ADD COLUMN IF NOT EXISTS Consignatario int, ADD COLUMN IF NOT EXISTS TomadorServico int,
    ADD COLUMN IF NOT EXISTS Destinatario int, ADD COLUMN IF NOT EXISTS ResponsavelPagamento text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa1 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa2 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa3 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa4 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa5 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CodigoIdentificacaoOperacaoPrincipal text DEFAULT '', ADD COLUMN IF NOT EXISTS ObservacoesAoTransportador text DEFAULT '',
    ADD COLUMN IF NOT EXISTS ObservacoesAoCredenciado text DEFAULT '', ADD COLUMN IF NOT EXISTS EntregaDocumentacao text DEFAULT '',
    ADD COLUMN IF NOT EXISTS QuantidadeSaques int DEFAULT 0, ADD COLUMN IF NOT EXISTS QuantidadeTransferencias int DEFAULT 0,
    ADD COLUMN IF NOT EXISTS IRRF numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS SestSenat numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS INSS numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS ISSQN numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS OutrosImpostos numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS DescricaoOutrosImpostos text DEFAULT '';

CREATE TABLE IF NOT EXISTS geral.CIOTNotasFiscais (ControleCIOT float8);
ALTER TABLE geral.CIOTNotasFiscais ADD COLUMN IF NOT EXISTS Numero int, ADD COLUMN IF NOT EXISTS Serie text, ADD COLUMN IF NOT EXISTS Data timestamp,
    ADD COLUMN IF NOT EXISTS ValorTotal numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS ValorDaMercadoriaPorUnidade numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text DEFAULT '', ADD COLUMN IF NOT EXISTS DescricaoDaMercadoria text DEFAULT '',
    ADD COLUMN IF NOT EXISTS UnidadeDeMedidaDaMercadoria text DEFAULT 'Kg', ADD COLUMN IF NOT EXISTS TipoDeCalculo text DEFAULT 'Sem Quebra',
    ADD COLUMN IF NOT EXISTS ValorDoFretePorUnidadeDeMercadoria numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS QuantidadeDaMercadoriaNoEmbarque numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS ToleranciaDePerdaDeMercadoriaTipo text DEFAULT 'Nenhum', ADD COLUMN IF NOT EXISTS ToleranciaDePerdaDeMercadoriaValor numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS DiferencaDeFreteTipo text DEFAULT '', ADD COLUMN IF NOT EXISTS DiferencaDeFreteBase text DEFAULT '',
    ADD COLUMN IF NOT EXISTS DiferencaDeFreteToleranciaTipo text DEFAULT '', ADD COLUMN IF NOT EXISTS DiferencaDeFreteToleranciaValor numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS DiferencaDeFreteMargemGanhoTipo text DEFAULT '', ADD COLUMN IF NOT EXISTS DiferencaDeFreteMargemGanhoValor numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS DiferencaDeFreteMargemPerdaTipo text DEFAULT '', ADD COLUMN IF NOT EXISTS DiferencaDeFreteMargemPerdaValor numeric DEFAULT 0;

CREATE TABLE IF NOT EXISTS geral.CIOTPagamentos (ControleCIOT float8);
ALTER TABLE geral.CIOTPagamentos ADD COLUMN IF NOT EXISTS Codigo text, ADD COLUMN IF NOT EXISTS DataDeLiberacao timestamp,
    ADD COLUMN IF NOT EXISTS Valor numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS TipoPagamento text, ADD COLUMN IF NOT EXISTS Categoria text,
    ADD COLUMN IF NOT EXISTS Documento text DEFAULT '', ADD COLUMN IF NOT EXISTS InstituicaoBancaria text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Agencia text DEFAULT '', ADD COLUMN IF NOT EXISTS Conta text DEFAULT '', ADD COLUMN IF NOT EXISTS InformacaoAdicional text DEFAULT '';

CREATE TABLE IF NOT EXISTS geral.MovimentoCIOTRetificar (Controle float8 PRIMARY KEY);
ALTER TABLE geral.MovimentoCIOTRetificar ADD COLUMN IF NOT EXISTS ControleCIOT float8, ADD COLUMN IF NOT EXISTS Status smallint DEFAULT 0,
    ADD COLUMN IF NOT EXISTS Sequencia int, ADD COLUMN IF NOT EXISTS DataInicioViagem timestamp, ADD COLUMN IF NOT EXISTS DataFimViagem timestamp,
    ADD COLUMN IF NOT EXISTS Placa1 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa2 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa3 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Placa4 text DEFAULT '', ADD COLUMN IF NOT EXISTS Placa5 text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CodigoNCMNaturezaCarga text DEFAULT '', ADD COLUMN IF NOT EXISTS CodigoMunicipioOrigem int,
    ADD COLUMN IF NOT EXISTS CodigoMunicipioDestino int, ADD COLUMN IF NOT EXISTS PesoCarga numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS Mensagem text DEFAULT '', ADD COLUMN IF NOT EXISTS DataRetificacao timestamp,
    ADD COLUMN IF NOT EXISTS DataAlt timestamp, ADD COLUMN IF NOT EXISTS OperadorAlt int;

-- Driver (Vendedor), owner and parties (Transportadora, Forcli), vehicle and phones, as the worker reads them.
CREATE TABLE IF NOT EXISTS geral.Vendedor (Codigo int PRIMARY KEY);
ALTER TABLE geral.Vendedor ADD COLUMN IF NOT EXISTS Nome text DEFAULT '', ADD COLUMN IF NOT EXISTS Documento text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Habilitacao text DEFAULT '', ADD COLUMN IF NOT EXISTS DataNascimento timestamp,
    ADD COLUMN IF NOT EXISTS Bairro text DEFAULT '', ADD COLUMN IF NOT EXISTS CEP text DEFAULT '', ADD COLUMN IF NOT EXISTS Endereco text DEFAULT '',
    ADD COLUMN IF NOT EXISTS NumeroEndereco text DEFAULT '', ADD COLUMN IF NOT EXISTS EnderecoComplemento text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CodigoCidade int;
CREATE TABLE IF NOT EXISTS geral.Transportadora (Codigo int PRIMARY KEY);
ALTER TABLE geral.Transportadora ADD COLUMN IF NOT EXISTS RazaoSocial text DEFAULT '', ADD COLUMN IF NOT EXISTS Nome text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Documento text DEFAULT '', ADD COLUMN IF NOT EXISTS RNTRC text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Bairro text DEFAULT '', ADD COLUMN IF NOT EXISTS CEP text DEFAULT '', ADD COLUMN IF NOT EXISTS Endereco text DEFAULT '',
    ADD COLUMN IF NOT EXISTS NumeroEndereco text DEFAULT '', ADD COLUMN IF NOT EXISTS EnderecoComplemento text DEFAULT '',
    ADD COLUMN IF NOT EXISTS CodigoCidade int;
CREATE TABLE IF NOT EXISTS geral.Forcli (Codigo int PRIMARY KEY);
ALTER TABLE geral.Forcli ADD COLUMN IF NOT EXISTS RazaoSocial text DEFAULT '', ADD COLUMN IF NOT EXISTS Nome text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Documento text DEFAULT '', ADD COLUMN IF NOT EXISTS Bairro text DEFAULT '', ADD COLUMN IF NOT EXISTS CEP text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Endereco text DEFAULT '', ADD COLUMN IF NOT EXISTS NumeroEndereco text DEFAULT '',
    ADD COLUMN IF NOT EXISTS EnderecoComplemento text DEFAULT '', ADD COLUMN IF NOT EXISTS CodigoCidade int;
CREATE TABLE IF NOT EXISTS geral.TransportadoraVeiculo (Placa text);
ALTER TABLE geral.TransportadoraVeiculo ADD COLUMN IF NOT EXISTS AnoFab int, ADD COLUMN IF NOT EXISTS AnoMod int,
    ADD COLUMN IF NOT EXISTS CapacidadeKg numeric DEFAULT 0, ADD COLUMN IF NOT EXISTS CapacidadeM3 numeric DEFAULT 0,
    ADD COLUMN IF NOT EXISTS Chassi text DEFAULT '', ADD COLUMN IF NOT EXISTS Cor text DEFAULT '', ADD COLUMN IF NOT EXISTS Marca text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Modelo text DEFAULT '', ADD COLUMN IF NOT EXISTS NumeroDeEixos int DEFAULT 2, ADD COLUMN IF NOT EXISTS RNTC text DEFAULT '',
    ADD COLUMN IF NOT EXISTS Renavam text DEFAULT '', ADD COLUMN IF NOT EXISTS Tara int DEFAULT 0, ADD COLUMN IF NOT EXISTS CodigoCidadeLicenciado int;
CREATE TABLE IF NOT EXISTS geral.Telefone (TabelaOrigem text, Codigo int);
ALTER TABLE geral.Telefone ADD COLUMN IF NOT EXISTS Tipo text, ADD COLUMN IF NOT EXISTS DDD text DEFAULT '', ADD COLUMN IF NOT EXISTS Fone text DEFAULT '',
    ADD COLUMN IF NOT EXISTS DataAlt timestamp;
