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
