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
    Codigo int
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
