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
