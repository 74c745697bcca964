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
