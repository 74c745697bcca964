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
