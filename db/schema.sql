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
