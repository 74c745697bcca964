''' <summary>The MDF-e worker as the start runs it, against the SEFAZ stand-in: issue, returns, status,
''' repository, hand-offs and events. Each test seeds its own branch (unique code and CNPJ).</summary>
Public Class MdfeTests
    ''' <summary>
    ''' Shared by the seeding helpers, the readers and every MDFE worker these tests build.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    Private ReadOnly cmd As Commander = NovoCommander()
    ''' <summary>
    ''' Branch code drawn once per test instance in the constructor, so separate runs do not share a
    ''' branch.
    ''' </summary>
    Private ReadOnly fFilial As Integer
    ''' <summary>
    ''' The branch CNPJ, also unique per instance. The repository path and several key assertions
    ''' depend on it.
    ''' </summary>
    Private ReadOnly fCnpj As String

    Public Sub New()
        ' Maps the sequence into 100 to 9099; for example, nextval 12345 gives 12345 % 9000 + 100
        ' = 3445.
        fFilial = CInt(Valor(db, "SELECT (nextval('geral.ControleSeq') % 9000 + 100)::int AS v"))
        ' Builds twelve base digits, ten from the clock and two from fFilial Mod 100 (45 for
        ' 3445), to which Cnpj appends the check digits.
        fCnpj = Cnpj(Format(Now, "MMddHHmmss") & Format(fFilial Mod 100, "00"))
        ' Moves every row still pending in any of the worker's queues to 9, so a run acts only on
        ' rows this test seeds. The tests assert states 0 to 5 and never 9.
        db.Execute("UPDATE MovimentoMDFE SET Status = 9, StatusCancelar = 9, StatusEncerrar = 9, StatusPagamento = 9, DAMDFE = 9 WHERE Status IN (0, 1, 5) OR StatusCancelar IN (1, 5) OR StatusEncerrar = 1 OR StatusPagamento = 1 OR DAMDFE = 1")
        ' Parks leftover status-service requests, not-closed queries and DF-e inclusion events the
        ' same way.
        db.Execute("UPDATE MDFeStatusServico SET Status = 9 WHERE Status = 0; UPDATE ManifestoMDFENaoEncerrados SET Status = 9 WHERE Status = 0; UPDATE ManifestoMDFEEventoIncluirDFe SET Status = 9 WHERE Status = 1")
        ' Reference rows shared by all tests, inserted only when absent.
        db.Execute("INSERT INTO UFRegiao (Estado, CodigoIBGE) VALUES ('RS', 43) ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO Cidade (Codigo, Nome, UF, CodigoMunicipioFOL) VALUES (4314902, 'PORTO ALEGRE', 'RS', 4314902), (4305108, 'CAXIAS DO SUL', 'RS', 4305108) ON CONFLICT DO NOTHING")
        ' Every test starts with the valid certificate; the expiry test replaces it.
        Certificado("a1")
    End Sub

    ''' <summary>
    ''' Appends two modulo-11 check digits. Weights 2 to 9 repeat from the rightmost digit, first
    ''' over 12 digits, then over 13 including the first check digit. For 112223330001 the sum is
    ''' 102, and 102 Mod 11 = 3 gives 8. The second pass sums 120, remainder 10, which gives 1,
    ''' producing 11222333000181.
    ''' </summary>
    Private Shared Function Cnpj(base As String) As String
        For Each n In {12, 13}
            Dim soma = 0
            For i = 0 To n - 1
                ' base(n - 1 - i) walks right to left while i Mod 8 + 2 cycles the weight through
                ' 2 to 9.
                soma += Val(base(n - 1 - i)) * (i Mod 8 + 2)
            Next
            ' A remainder of 0 or 1 gives digit 0; the Integer is concatenated as text.
            base &= If(soma Mod 11 < 2, 0, 11 - soma Mod 11)
        Next
        Return base
    End Function

    ''' <summary>The branch with the setup's A1 certificate (a1 or a1-expired).</summary>
    Private Sub Certificado(nome As String)
        ' The certificate bytes and trimmed password are read from the setup's directory and
        ' stored on the branch row, the bytes as base64.
        Dim pfx = Convert.ToBase64String(IO.File.ReadAllBytes("/var/lib/veldatia/" & nome & ".pfx"))
        Dim senha = IO.File.ReadAllText("/var/lib/veldatia/" & nome & ".pwd").Trim()
        ' Deleting first lets both the constructor and the expiry test call this, with the later
        ' call replacing the row.
        db.Execute("DELETE FROM CRP0001..Filial WHERE Codigo = " & fFilial)
        ' UsarAverbacao and AverbacaoAverbaMDFe at 1 are what the tests rely on for
        ' TransportadoraAverbacao rows after issue, cancel and close.
        db.Execute("INSERT INTO CRP0001..Filial (Codigo, Nome, RazaoSocial, Documento, UF, CodigoCidade, IE, Endereco, NumeroEndereco, Bairro, CEP, Fone, RNTRC, CertificadoBase64, CertificadoSenha, UsarAverbacao, AverbacaoAverbaMDFe) " &
                   "VALUES (" & fFilial & ", 'FILIAL TESTE', 'TRANSPORTES TESTE LTDA', '" & fCnpj & "', 'RS', 4314902, '0960000001', 'RUA A', '10', 'CENTRO', '90000-000', '5133330000', '12345678', '" & pfx & "', '" & senha & "', 1, 1)")
    End Sub

    ''' <summary>A manifest with two CT-e and a vehicle with its driver, Status 0; returns its Controle.</summary>
    Private Function Manifesto() As Double
        ' New Controle for the manifest. The same value keys ManifestoMDFE, MovimentoMDFE and
        ' every child row below.
        Dim c = CDbl(Valor(db, "SELECT RetornaIDTerminal(1) AS v"))
        ' Carrier 1, the vehicle and driver 1 are shared across tests and inserted only if absent.
        ' The vehicle's plate is what the schema test alters and restores.
        db.Execute("INSERT INTO Transportadora (Codigo, Documento, TipoDocumento, RNTRC, Nome, IE, UF) VALUES (1, '" & fCnpj & "', 1, '12345678', 'PROPRIA', '0960000001', 'RS') ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO TransportadoraVeiculo (Placa, CodigoTransportadora, Renavam, Tara, CapacidadeKG, CapacidadeM3, TipoRodado, TipoCarroceria, UFLicenciado) SELECT 'MDF1E23', 1, '12345678901', 9000, 25000, 80, '03', '02', 'RS' WHERE NOT EXISTS (SELECT 1 FROM TransportadoraVeiculo WHERE Placa = 'MDF1E23')")
        db.Execute("INSERT INTO Vendedor (Codigo, Nome, Documento) VALUES (1, 'MOTORISTA TESTE', '12345678909') ON CONFLICT DO NOTHING")
        ' Numero is c Mod 1000000, at most six digits, and QuantidadeCTe 2 matches the two
        ' documents added below.
        db.Execute("INSERT INTO ManifestoMDFE (Controle, Filial, Data, Hora, Numero, Transportadora, UFInicio, UFDestino, Placa, ValorCarga, PesoBruto, QuantidadeCTe, ProdutoPredominante, TipoCarga) " &
                   "VALUES (" & c & ", " & fFilial & ", '" & Format(Now, "yyyy-MM-dd") & "', '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "', " & (c Mod 1000000) & ", 1, 'RS', 'RS', 'MDF1E23', 1500.75, 1200, 2, 'CARGA GERAL', '05')")
        ' Status 0 is the state the worker picks up for issue.
        db.Execute("INSERT INTO MovimentoMDFE (Controle, FilialMDFE, DataMDFE, NumeroMDFE, Status) VALUES (" & c & ", " & fFilial & ", current_date, " & (c Mod 1000000) & ", 0)")
        db.Execute("INSERT INTO ManifestoMDFEMunicipios (ControleMDFE, Municipio, Tipo) VALUES (" & c & ", 4314902, 0)")
        db.Execute("INSERT INTO ManifestoMDFEMotorista (ControleMDFE, Motorista) VALUES (" & c & ", 1)")
        For i = 1 To 2
            ' Each key joins fixed digits, the year-month, the branch CNPJ and the nine-digit
            ' number c Mod 1000000 + i, so the two keys differ from each other and from other
            ' manifests.
            db.Execute("INSERT INTO ManifestoMDFEDocumentos (ControleMDFE, MunicipioDescarga, TipoDocumento, Chave, Numero, Serie) VALUES (" & c & ", 4305108, 1, '43" & Format(Now, "yyMM") & fCnpj & "57001" & Format(c Mod 1000000 + i, "000000000") & "1" & Format(i, "00000000") & "0', " & i & ", '1')")
        Next
        Return c
    End Function

    ''' <summary>
    ''' Builds a fresh worker per call, so nothing a worker keeps between runs carries over. The
    ''' every-15th test keeps one instance instead.
    ''' </summary>
    Private Function Processa() As MDFE
        Dim w As New MDFE(db, cmd)
        w.Processa()
        Return w
    End Function

    ''' <summary>
    ''' Reads one MovimentoMDFE column by Controle, with the column name spliced in as given.
    ''' </summary>
    Private Function Mov(c As Double, col As String) As Object
        Return Valor(db, "SELECT " & col & " AS v FROM MovimentoMDFE WHERE Controle = " & c)
    End Function

    ''' <summary>
    ''' Seeds a manifest, issues it and asserts Status 3, the starting point of the event tests.
    ''' </summary>
    Private Function Autorizado() As Double
        Dim c = Manifesto()
        Processa()
        Assert.Equal(3, CInt(Mov(c, "Status")))
        Return c
    End Function

    <Fact>
    Public Sub IssueAuthorisesTheManifestFilesItsXmlAndDamdfeAndHandsOffTheAverbacao()
        Dim c = Manifesto()
        ' The contract row is what puts NroContrato into the signed XML checked below.
        db.Execute("INSERT INTO ManifestoMDFEContratante (ControleMDFE, TipoDocumento, Documento, NumeroContrato, ValorContrato) VALUES (" & c & ", 1, '" & fCnpj & "', 'CT-2026/A', 1500.75)")
        Processa()
        Assert.Equal(3, CInt(Mov(c, "Status")))
        ' Protocol numbers are checked only by length, 15 characters.
        Assert.Equal(15, CStr(Mov(c, "Protocolo")).Length)
        Assert.NotNull(Mov(c, "DataProtocolo"))
        Assert.Equal(3, CInt(Mov(c, "DAMDFE")))
        Dim xml = CStr(Valor(db, "SELECT XML AS v FROM CTE..MDFE WHERE Controle = " & c))
        Assert.Contains("<Signature", xml)
        Assert.Contains("<tpCarga>05</tpCarga>", xml)
        Assert.Contains("<cUnid>01</cUnid>", xml)
        Assert.Contains("<NroContrato>CT-2026/A</NroContrato>", xml)
        Assert.Contains("<cStat>100</cStat>", CStr(Valor(db, "SELECT retConsReciMDFe AS v FROM CTE..MDFE WHERE Controle = " & c)))
        ' The path is the base folder, Repositorio, the branch CNPJ, the current year-month,
        ' MDF-e, then the access key. The .xml must hold the mdfeProc and the .pdf a PDF.
        Dim pasta = cmd.Caminho & "/Repositorio/" & fCnpj & "/" & Format(Now, "yyyy-MM") & "/MDF-e/" & CStr(Mov(c, "Chave"))
        Assert.Contains("<mdfeProc", IO.File.ReadAllText(pasta & ".xml"))
        Assert.StartsWith("%PDF", IO.File.ReadAllText(pasta & ".pdf"))
        ' Issue hands the MDF-e to averbacao as a row at Status 1.
        Assert.Equal(1, CInt(Valor(db, "SELECT Status AS v FROM TransportadoraAverbacao WHERE DocumentoTipo = 'MDF-e' AND ControleOrigem = " & c)))
    End Sub

    <Fact>
    Public Sub ServiceStatusRecords107AndTheCertificate()
        ' A status-service request keyed by the branch code; Status 0 makes it pending.
        db.Execute("INSERT INTO MDFeStatusServico (Controle, Filial, Status) VALUES (" & fFilial & ", " & fFilial & ", 0)")
        Processa()
        Assert.Equal(107, CInt(Valor(db, "SELECT cStat AS v FROM MDFeStatusServico WHERE Controle = " & fFilial)))
        Assert.Equal(3, CInt(Valor(db, "SELECT Status AS v FROM MDFeStatusServico WHERE Controle = " & fFilial)))
        ' The subject comes from the certificate file loaded for this branch.
        Assert.Contains("EMPRESA TESTE", CStr(Valor(db, "SELECT CertificadoSubject AS v FROM MDFeStatusServico WHERE Controle = " & fFilial)))
    End Sub

    <Fact>
    Public Sub BatchReturnAuthorisesByReceiptAndRecordsDeliveryOccurrences()
        Dim c = Manifesto()
        ' A type-3 document keyed 'NFE' plus c, on which the authorisation records a delivery
        ' occurrence.
        db.Execute("INSERT INTO ManifestoMDFEDocumentos (ControleMDFE, MunicipioDescarga, TipoDocumento, Chave, Numero, Serie) VALUES (" & c & ", 4305108, 3, 'NFE" & c & "', 77, '2')")
        ' Sets the occurrence code the worker records for the documents of an authorised MDF-e.
        cmd.GravaEntradaPadrao("OcorrenciaEntregaOcorrenciaMDFeCodigo", "1", db)
        Dim w As New MDFE(db, cmd), f As New Recordset, m As New Recordset
        ' The branch recordset joins UFRegiao for CodigoIBGE, the shape GerarMDFE_3 receives here.
        f.Open("SELECT Filial.*, UFRegiao.CodigoIBGE FROM CRP0001..Filial AS Filial INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado WHERE Codigo = " & fFilial, db)
        m.Open("SELECT Controle, Chave, TpEmissao FROM MovimentoMDFE WHERE Controle = " & c, db)
        ' A lot number above any used so far.
        Dim lote = CLng(Valor(db, "SELECT MAX(Lote) + 1 AS v FROM MovimentoMDFE"))
        ' Loads the version 3.00 schemas before GerarMDFE_3 runs.
        w.CarregaXSDeSchema("3.00")
        Assert.True(w.GerarMDFE_3(f, m, lote))
        Dim doc As New Xml.XmlDocument
        ' Wraps the stored signed MDF-e in an enviMDFe batch carrying this lot's idLote, the
        ' document TransmiteMDFE sends.
        doc.LoadXml("<enviMDFe versao=""3.00"" xmlns=""http://www.portalfiscal.inf.br/mdfe""><idLote>" & lote & "</idLote>" & CStr(Valor(db, "SELECT XML AS v FROM CTE..MDFE WHERE Controle = " & c)) & "</enviMDFe>")
        w.TransmiteMDFE(doc, lote, f)
        ' Status 1: sent, with the receipt not yet queried.
        Assert.Equal(1, CInt(Mov(c, "Status")))
        ' This run queries the receipt and completes the authorisation.
        Processa()
        ' Cleared before any assert can throw, so the setting cannot carry into other tests.
        cmd.GravaEntradaPadrao("OcorrenciaEntregaOcorrenciaMDFeCodigo", "", db)
        Assert.Equal(3, CInt(Mov(c, "Status")))
        Assert.Equal(15, CStr(Mov(c, "Protocolo")).Length)
        ' Code 1 is the value stored above.
        Assert.Equal(1, CInt(Valor(db, "SELECT OcorrenciaCodigo AS v FROM OcorrenciaEntrega WHERE Chave = 'NFE" & c & "'")))
    End Sub

    <Fact>
    Public Sub QueryByKeyOnEvery15thCallRecoversALostAuthorisation()
        Dim c = Autorizado()
        ' Simulates an authorisation whose reply was lost: Status 5 and no protocol.
        db.Execute("UPDATE MovimentoMDFE SET Status = 5, Protocolo = NULL WHERE Controle = " & c)
        Dim w As New MDFE(db, cmd)
        ' Fourteen runs leave the row at 5 and the fifteenth recovers it, so all fifteen must go
        ' through one worker instance.
        For i = 1 To 14
            w.Processa()
        Next
        Assert.Equal(5, CInt(Mov(c, "Status")))
        w.Processa()
        Assert.Equal(3, CInt(Mov(c, "Status")))
        Assert.Equal(15, CStr(Mov(c, "Protocolo")).Length)
    End Sub

    <Fact>
    Public Sub KeyCheckDigitsNumericAndAlphanumeric()
        Dim c = Manifesto()
        ' 12345678 becomes the eight digits before the check digit in both expected keys.
        db.Execute("UPDATE MovimentoMDFE SET Numero = 12345678 WHERE Controle = " & c)
        Dim w As New MDFE(db, cmd)
        ' The two calls share every argument but the CNPJ. The numeric form takes
        ' 11.222.333/0001-81 as digits, while the alphanumeric form keeps the letters of
        ' 12.ABC.345/01DE-35. Each key ends in its own check digit, 3 and 4.
        Assert.Equal("43261211222333000181580010000000421123456783", w.CalcularChaveMDFE(c, "RS", "15/12/2026", "11.222.333/0001-81", 42, 0, "1", 1, "3.00"))
        Assert.Equal("43261212ABC34501DE35580010000000421123456784", w.CalcularChaveMDFEAlfanumerica(c, "RS", "15/12/2026", "12.ABC.345/01DE-35", 42, 0, "1", 1, "3.00"))
        ' The key stored on the row matches the alphanumeric call, the last one made.
        Assert.Equal("43261212ABC34501DE35580010000000421123456784", CStr(Mov(c, "Chave")))
    End Sub

    <Fact>
    Public Sub MirrorSkipsOnlyTheSchemaValidation()
        Dim c = Manifesto()
        ' The plate is changed on the shared vehicle, which the Finally block restores.
        db.Execute("UPDATE TransportadoraVeiculo SET Placa = 'abc-123' WHERE Placa = 'MDF1E23'")
        Try
            Dim w As New MDFE(db, cmd), f As New Recordset, m As New Recordset
            f.Open("SELECT Filial.*, UFRegiao.CodigoIBGE FROM CRP0001..Filial AS Filial INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado WHERE Codigo = " & fFilial, db)
            m.Open("SELECT Controle, Chave, TpEmissao FROM MovimentoMDFE WHERE Controle = " & c, db)
            db.Execute("UPDATE ManifestoMDFE SET Placa = 'abc-123' WHERE Controle = " & c)
            w.CarregaXSDeSchema("3.00")
            ' With True as fourth argument the XML is still generated and stored, with lot 99,
            ' despite the altered plate.
            Assert.True(w.GerarMDFE_3(f, m, 99, True))
            Assert.Equal(99, CInt(Mov(c, "Lote")))
            Assert.Contains("<placa>abc-123</placa>", CStr(Valor(db, "SELECT XML AS v FROM CTE..MDFE WHERE Controle = " & c)))
            ' Without it the call still returns True, but the lot goes back to 0.
            Assert.True(w.GerarMDFE_3(f, m, 99))
            Assert.Equal(0, CInt(Mov(c, "Lote")))
        Finally
            db.Execute("UPDATE TransportadoraVeiculo SET Placa = 'MDF1E23' WHERE Placa = 'abc-123'")
        End Try
    End Sub

    <Fact>
    Public Sub ExpiredCertificateIsRecordedOnTheRowAndNothingIsSent()
        ' Replaces the branch row with the expired certificate before the manifest is seeded.
        Certificado("a1-expired")
        Dim c = Manifesto()
        Processa()
        Assert.Equal(2, CInt(Mov(c, "Status")))
        Assert.Contains("CERTIFICADO VENCEU", CStr(Mov(c, "MensagemErro")))
        ' An empty retConsReciMDFe shows no request went out.
        Assert.Equal("", Valor(db, "SELECT retConsReciMDFe AS v FROM CTE..MDFE WHERE Controle = " & c))
    End Sub

    <Fact>
    Public Sub DuplicateKeyIs204AndGoesToTheCheckByKey()
        Dim a = Autorizado()
        Dim c = Manifesto()
        ' Copying the authorised manifest's number into both tables makes c produce the same key
        ' as a.
        db.Execute("UPDATE MovimentoMDFE SET Numero = " & CLng(Mov(a, "Numero")) & " WHERE Controle = " & c)
        db.Execute("UPDATE ManifestoMDFE SET Numero = " & CLng(Valor(db, "SELECT Numero AS v FROM ManifestoMDFE WHERE Controle = " & a)) & " WHERE Controle = " & c)
        Processa()
        Assert.Equal(Mov(a, "Chave"), Mov(c, "Chave"))
        ' The 204 reply leaves the row at 5, to be settled by a query by key.
        Assert.Equal(5, CInt(Mov(c, "Status")))
    End Sub

    <Fact>
    Public Sub RejectionOtherThan100SetsStatus2()
        ' Replaces the last two digits so the check digits no longer match. A CNPJ ending 81
        ' becomes …00, and one ending 00 becomes …01, so it always changes.
        db.Execute("UPDATE CRP0001..Filial SET Documento = '" & Left(fCnpj, 12) & If(fCnpj.EndsWith("00"), "01", "00") & "' WHERE Codigo = " & fFilial)
        Dim c = Manifesto()
        Processa()
        Assert.Equal(2, CInt(Mov(c, "Status")))
        Assert.Contains("207", CStr(Mov(c, "MensagemErro")))
    End Sub

    <Fact>
    Public Sub CancelRecordsProtocolDistributionXmlAndAverbacaoCancel()
        Dim c = Autorizado()
        ' StatusCancelar 1 requests the cancel, with its reason and time.
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 1, MotivoCancelar = 'DESISTENCIA DO TRANSPORTE', DataHoraCancelar = now() WHERE Controle = " & c)
        Processa()
        Assert.Equal(4, CInt(Mov(c, "StatusCancelar")))
        Assert.Equal(15, CStr(Mov(c, "ProtocoloCancelar")).Length)
        Assert.Contains("110111", CStr(Valor(db, "SELECT XMLDistribuicaoCancelamento AS v FROM CTE..MDFE WHERE Controle = " & c)))
        ' The repository folder is per CNPJ, and the CNPJ is unique to this test instance, so
        ' exactly one event file must exist.
        Assert.Single(IO.Directory.GetFiles(cmd.Caminho & "/Repositorio/" & fCnpj, "*ProcEventoMDFe.xml", IO.SearchOption.AllDirectories))
        Assert.Equal(1, CInt(Valor(db, "SELECT StatusCancelar AS v FROM TransportadoraAverbacao WHERE ControleOrigem = " & c)))
    End Sub

    <Fact>
    Public Sub CloseRecordsProtocolAndAverbacaoClose()
        Dim c = Autorizado()
        ' StatusEncerrar 1 requests the close in municipality 4305108.
        db.Execute("UPDATE MovimentoMDFE SET StatusEncerrar = 1, MunicipioEncerrar = 4305108, DataHoraEncerrar = now() WHERE Controle = " & c)
        Processa()
        Assert.Equal(4, CInt(Mov(c, "StatusEncerrar")))
        Assert.Equal(15, CStr(Mov(c, "ProtocoloEncerrar")).Length)
        Assert.NotNull(Mov(c, "DataReciboEncerrar"))
        Assert.Equal(1, CInt(Valor(db, "SELECT StatusEncerrar AS v FROM TransportadoraAverbacao WHERE ControleOrigem = " & c)))
    End Sub

    <Fact>
    Public Sub PaymentGetsItsProtocol()
        Dim c = Autorizado()
        db.Execute("INSERT INTO Forcli (Codigo, Nome, RazaoSocial, TipoDocumento, Documento) VALUES (1, 'CONTRATANTE', 'CONTRATANTE SA', 1, '11222333000181') ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO ManifestoMDFEPagamento (ControleMDFE, CodigoResponsavelPagamento, vContrato, indPag, codBanco, codAgencia, FormOrigem) VALUES (" & c & ", 1, 2500, 0, '001', '1234', 1)")
        db.Execute("INSERT INTO ManifestoMDFEPagamentoComponentes (ControleMDFEPagamento, tpComp, vComp) SELECT Controle, 2, 2500 FROM ManifestoMDFEPagamento WHERE ControleMDFE = " & c)
        ' Two instalments of 1250 due 30 and 60 days ahead, summing to the 2500 contract.
        db.Execute("INSERT INTO ManifestoMDFEPagamentoPrazo (ControleMDFEPagamento, nParcela, dVenc, vParcela) SELECT Controle, n, current_date + n * 30, 1250 FROM ManifestoMDFEPagamento, generate_series(1, 2) AS n WHERE ControleMDFE = " & c)
        db.Execute("UPDATE MovimentoMDFE SET StatusPagamento = 1, qtdViagens = 1, nroViagem = 1 WHERE Controle = " & c)
        Processa()
        Assert.Equal(3, CInt(Mov(c, "StatusPagamento")))
        Assert.Equal(15, CStr(Mov(c, "ProtocoloPagamento")).Length)
        ' Finds the one logged request holding event 110116 and this manifest's key; Single fails
        ' on none or several.
        Dim evento = IO.Directory.GetFiles(Setting("StandInLog"), "*mdfe*.txt").Select(Function(f) IO.File.ReadAllText(f)).Single(Function(t) t.Contains("110116") AndAlso t.Contains(CStr(Mov(c, "Chave"))))
        ' tpComp and nParcela must go out zero-padded.
        Assert.Contains("<tpComp>02</tpComp>", evento)
        Assert.Contains("<nParcela>001</nParcela>", evento)
        Assert.Contains("<nParcela>002</nParcela>", evento)
    End Sub

    <Fact>
    Public Sub AmpersandInThePayerNameAndTheCancelReasonGoesEscaped()
        Dim c = Autorizado()
        ' The ampersand appears in the payer's names and, below, in the cancel reason. Reaching
        ' StatusPagamento 3 and StatusCancelar 4 shows both requests went through.
        db.Execute("INSERT INTO Forcli (Codigo, Nome, RazaoSocial, TipoDocumento, Documento) VALUES (2, 'SILVA & FILHOS', 'SILVA & FILHOS LTDA', 1, '11222333000181') ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO ManifestoMDFEPagamento (ControleMDFE, CodigoResponsavelPagamento, vContrato, indPag, codBanco, codAgencia, FormOrigem) VALUES (" & c & ", 2, 2500, 0, '001', '1234', 1)")
        db.Execute("INSERT INTO ManifestoMDFEPagamentoComponentes (ControleMDFEPagamento, tpComp, vComp) SELECT Controle, 2, 2500 FROM ManifestoMDFEPagamento WHERE ControleMDFE = " & c)
        db.Execute("UPDATE MovimentoMDFE SET StatusPagamento = 1, qtdViagens = 1, nroViagem = 1 WHERE Controle = " & c)
        Processa()
        Assert.Equal(3, CInt(Mov(c, "StatusPagamento")))
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 1, MotivoCancelar = 'PERDA & AVARIA DA CARGA', DataHoraCancelar = now() WHERE Controle = " & c)
        Processa()
        Assert.Equal(4, CInt(Mov(c, "StatusCancelar")))
    End Sub

    <Fact>
    Public Sub DfeInclusionEventGetsItsProtocol()
        Dim c = Autorizado()
        ' A new Controle for the inclusion event, separate from the manifest's.
        Dim e = CDbl(Valor(db, "SELECT RetornaIDTerminal(1) AS v"))
        db.Execute("INSERT INTO ManifestoMDFEEventoIncluirDFe (Controle, Sequencia, Status) VALUES (" & e & ", 1, 1)")
        ' The included key is built like the CT-e keys, from the year-month and the branch CNPJ.
        db.Execute("INSERT INTO ManifestoMDFEEventoIncluirDFeChave (IncluirDFeControle, ControleMDFE, Chave, MunicipioCarga, MunicipioDescarga) VALUES (" & e & ", " & c & ", '43" & Format(Now, "yyMM") & fCnpj & "550010000000771000000010', 4314902, 4305108)")
        Processa()
        Assert.Equal(3, CInt(Valor(db, "SELECT Status AS v FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & e)))
        Assert.Equal(15, CStr(Valor(db, "SELECT nProt AS v FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & e)).Length)
        Assert.NotNull(Valor(db, "SELECT dhRegEvento AS v FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & e))
        ' The manifest's stored XML still carries its signature after the event.
        Assert.Contains("<Signature", CStr(Valor(db, "SELECT XML AS v FROM CTE..MDFE WHERE Controle = " & c)))
    End Sub

    <Fact>
    Public Sub NotClosedQueryListsExactlyTheOpenManifest()
        ' Two authorised manifests; the second is cancelled so only the first stays open.
        Dim aberto = Autorizado(), cancelado = Autorizado()
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 1, MotivoCancelar = 'DESISTENCIA DO TRANSPORTE', DataHoraCancelar = now() WHERE Controle = " & cancelado)
        Processa()
        ' A not-closed query for the branch's own CNPJ, keyed by the branch code.
        db.Execute("INSERT INTO ManifestoMDFENaoEncerrados (Controle, Filial, Status, CNPJ) VALUES (" & fFilial & ", " & fFilial & ", 0, '" & fCnpj & "')")
        ' An emitter with no manifest open is answered 112, which is no error either.
        db.Execute("DELETE FROM ManifestoMDFENaoEncerrados WHERE Controle = " & fFilial + 10000)
        ' fFilial + 10000 is added before concatenating, since + binds tighter than &. The result
        ' lies above the 100 to 9099 branch range, so it cannot clash with a branch-keyed query.
        db.Execute("INSERT INTO ManifestoMDFENaoEncerrados (Controle, Filial, Status, CNPJ) VALUES (" & fFilial + 10000 & ", " & fFilial & ", 0, '11222333000181')")
        Processa()
        Assert.Equal(3, CInt(Valor(db, "SELECT Status AS v FROM ManifestoMDFENaoEncerrados WHERE Controle = " & fFilial)))
        ' cStat and Status in one value: 112, and 3 for a completed query.
        Assert.Equal("112-3", Valor(db, "SELECT cStat || '-' || Status AS v FROM ManifestoMDFENaoEncerrados WHERE Controle = " & fFilial + 10000))
        ' string_agg over every returned key must equal the open manifest's key alone, so the
        ' cancelled one must be absent.
        Assert.Equal(CStr(Mov(aberto, "Chave")), Valor(db, "SELECT string_agg(Chave, ',') AS v FROM ManifestoMDFENaoEncerradosRetorno WHERE ControleConsulta = " & fFilial))
        Assert.Equal(CLng(Mov(aberto, "NumeroMDFE")), CLng(Valor(db, "SELECT NumeroMDFE AS v FROM ManifestoMDFENaoEncerradosRetorno WHERE ControleConsulta = " & fFilial)))
    End Sub

    <Fact>
    Public Sub RepeatedCancelIs573AndGoesToTheCheckByKey()
        Dim c = Autorizado()
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 1, MotivoCancelar = 'DESISTENCIA DO TRANSPORTE', DataHoraCancelar = now() WHERE Controle = " & c)
        Processa()
        ' Requesting the cancel again draws 573, and the row goes to 5 for a check by key.
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 1 WHERE Controle = " & c)
        Processa()
        Assert.Equal(5, CInt(Mov(c, "StatusCancelar")))
    End Sub

    <Fact>
    Public Sub CloseOfACancelledManifestIs218AndIsNotSentAgain()
        Dim c = Autorizado()
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 1, MotivoCancelar = 'DESISTENCIA DO TRANSPORTE', DataHoraCancelar = now() WHERE Controle = " & c)
        Processa()
        ' StatusCancelar is cleared so only the close is pending; the next assert shows the run
        ' sets it back to 4.
        db.Execute("UPDATE MovimentoMDFE SET StatusCancelar = 0, StatusEncerrar = 1, MunicipioEncerrar = 4305108, DataHoraEncerrar = now() WHERE Controle = " & c)
        Processa()
        Assert.Equal(4, CInt(Mov(c, "StatusCancelar")))
        Assert.True(IsDBNull(Mov(c, "ProtocoloEncerrar")))
        ' Rejected with 218, the close gets no protocol and StatusEncerrar goes to 2.
        Assert.Equal(2, CInt(Mov(c, "StatusEncerrar")))
        Processa()
        ' Two parts means "218 - " occurs once, so the third run did not resend the close.
        Assert.Equal(2, Split(CStr(Mov(c, "MensagemErro")), "218 - ").Length)
    End Sub

    <Fact>
    Public Sub EventWithAnotherProtocolIsRejected()
        Dim c = Autorizado()
        ' A 15-digit protocol that is not the manifest's own; the payment event must be rejected
        ' with 222.
        db.Execute("UPDATE MovimentoMDFE SET StatusPagamento = 1, qtdViagens = 1, nroViagem = 1, Protocolo = 999999999999999 WHERE Controle = " & c)
        Processa()
        Assert.Equal(2, CInt(Mov(c, "StatusPagamento")))
        Assert.Contains("222", CStr(Mov(c, "MensagemErro")))
    End Sub
    <Fact>
    Public Sub NotClosedQueryErrorIsRecordedOnTheQueryRow()
        ' The status row is already at 3, and its Mensagem must stay empty while the not-closed
        ' query fails.
        db.Execute("INSERT INTO MDFeStatusServico (Controle, Filial, Status) VALUES (" & fFilial & ", " & fFilial & ", 3)")
        ' The query row has tpAmb NULL, and the resulting error must be recorded on this row at
        ' Status 2.
        db.Execute("INSERT INTO ManifestoMDFENaoEncerrados (Controle, Filial, Status, tpAmb, CNPJ) VALUES (" & fFilial & ", " & fFilial & ", 0, NULL, '" & fCnpj & "')")
        Processa()
        Assert.Equal(2, CInt(Valor(db, "SELECT Status AS v FROM ManifestoMDFENaoEncerrados WHERE Controle = " & fFilial)))
        Assert.Contains("Processando MDF-e", CStr(Valor(db, "SELECT MensagemErro AS v FROM ManifestoMDFENaoEncerrados WHERE Controle = " & fFilial)))
        Assert.Equal("", Valor(db, "SELECT Mensagem AS v FROM MDFeStatusServico WHERE Controle = " & fFilial))
    End Sub

    <Fact>
    Public Sub DfeInclusionErrorIsRecordedOnTheEventRow()
        Dim c = Autorizado()
        Dim e = CDbl(Valor(db, "SELECT RetornaIDTerminal(1) AS v"))
        ' Sequencia NULL and a key of 'NFE' plus e; the error must land on the event row, which
        ' goes to Status 2.
        db.Execute("INSERT INTO ManifestoMDFEEventoIncluirDFe (Controle, Sequencia, Status) VALUES (" & e & ", NULL, 1)")
        db.Execute("INSERT INTO ManifestoMDFEEventoIncluirDFeChave (IncluirDFeControle, ControleMDFE, Chave, MunicipioCarga, MunicipioDescarga) VALUES (" & e & ", " & c & ", 'NFE" & e & "', 4314902, 4305108)")
        Processa()
        Assert.Equal(2, CInt(Valor(db, "SELECT Status AS v FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & e)))
        Assert.Contains("Processando MDF-e", CStr(Valor(db, "SELECT MensagemErro AS v FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & e)))
    End Sub
End Class
