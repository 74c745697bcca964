''' <summary>Lognex (OCOREN, DOCCOB) and SimFrete: the per-branch stored query picks the rows, the JSON goes to
''' the stand-in, and the reply is recorded on OcorrenciaEntrega / APIEnvio.</summary>
Public Class LognexSimFreteTests
    ''' <summary>
    ''' Each test instance gets its own connection from Conectar, and the seeding helpers, the
    ''' readers and the workers built in each test all share it.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    ''' <summary>
    ''' The commander holds stored entries. The tests write each branch's query into it with
    ''' GravaEntradaPadrao under the key the workers look up, and read it back through Entrada.
    ''' </summary>
    Private ReadOnly cmd As Commander = NovoCommander()

    ' The stored queries, written the way the program's settings hold them (T-SQL; the workers narrow the status).
    Private Const ConsultaOcoren = "SELECT OE.Controle, FNF.Documento AS FilialEmitenteNFeDocumento, NF.Cnpj AS CNPJ, NF.Numero, NF.Serie, OE.OcorrenciaCodigo, OE.OcorrenciaData," &
        " CE.Serie AS SerieCTE, CE.Numero AS NumeroCTE, F.Documento AS FilialEmitenteCTeDocumento FROM OcorrenciaEntrega OE" &
        " INNER JOIN ConhecimentoNF NF ON NF.Chave = OE.Chave INNER JOIN ConhecimentoE CE ON CE.Controle = NF.ControleCTE" &
        " INNER JOIN MovimentoCTE MC ON MC.Controle = CE.Controle INNER JOIN CRP0001..Filial F ON F.Codigo = MC.Filial" &
        " LEFT JOIN CRP0001..Filial FNF ON FNF.Documento = NF.Cnpj WHERE MC.Filial = {0} AND ISNULL(OE.Status, 1) <> 0 ORDER BY OE.Controle"
    ''' <summary>
    ''' Picks instalments of the branch's titles that have no APIEnvio row at Status 0, so once a
    ''' parcel is recorded as sent it is no longer selected.
    ''' </summary>
    Private Const ConsultaDoccob = "SELECT TP.Controle AS ControleParcela FROM CRP0001..TituloParcelas TP INNER JOIN CRP0001..Titulo T ON T.Controle = TP.ControleTitulo" &
        " WHERE T.Filial = {0} AND NOT EXISTS (SELECT 1 FROM APIEnvio WHERE APIEnvio.Controle = TP.Controle AND APIEnvio.Status = 0)"
    ''' <summary>
    ''' Uses the same row source as the OCOREN query, adding the occurrence name, the CT-e key and
    ''' date, the payer (tomador) document, the proof image and the delivery time.
    ''' </summary>
    Private Const ConsultaSimFrete = "SELECT OE.Controle, OE.OcorrenciaCodigo, OC.Nome, MC.Chave AS ChaveCTe, OE.OcorrenciaData, F.Documento AS FilialEmitenteCTeDocumento," &
        " CE.Numero AS NumeroCTE, CE.Serie AS SerieCTE, MC.Data AS DataCTe, FNF.Documento AS FilialEmitenteNFeDocumento, NF.Cnpj AS CNPJ," &
        " T.Documento AS TomadorDocumento, NF.Numero, NF.Chave, NF.Serie, OE.ImagemBase64, OE.DataHoraEntrega FROM OcorrenciaEntrega OE" &
        " INNER JOIN ConhecimentoNF NF ON NF.Chave = OE.Chave INNER JOIN ConhecimentoE CE ON CE.Controle = NF.ControleCTE" &
        " INNER JOIN MovimentoCTE MC ON MC.Controle = CE.Controle INNER JOIN CRP0001..Filial F ON F.Codigo = MC.Filial" &
        " INNER JOIN OcorrenciaEntregaCodigo OC ON OC.Codigo = OE.OcorrenciaCodigo LEFT JOIN CRP0001..Filial FNF ON FNF.Documento = NF.Cnpj" &
        " LEFT JOIN Forcli T ON T.Codigo = CE.Tomador WHERE MC.Filial = {0} AND ISNULL(OE.Status, 1) <> 0 ORDER BY OE.Controle"

    ''' <summary>A branch with one CT-e (f*1000+101) carrying the given NF-e (key, issuer document), one occurrence
    ''' (Status 2) per NF-e, and the NF-e issuers as customers with Lognex credentials.</summary>
    Private Sub Cenario(f As Integer, lognex As Integer, simfrete As Integer, ParamArray notas() As String)
        ' Every Controle in the scenario is offset from c, so branches never overlap. For f = 891,
        ' c = 891000, the CT-e is 891101, occurrences start at 891201, NF-e numbers at 891501,
        ' issuer customers at 891801, and the payer is 891900. The DELETEs clear c to c + 999
        ' first, so a rerun starts from the same rows.
        Dim c = f * 1000
        ' The placeholders are {0} branch code, {1} base c, {2} Lognex flag and {3} SimFrete flag.
        ' The CT-e number {0}01 gives 89101 for branch 891, and the payer document
        ' 99.999.999/0001-99 later shows as cnpjPagador without punctuation.
        For Each comando In {"DELETE FROM crp0001.Filial WHERE Codigo = {0}", "DELETE FROM OcorrenciaEntrega WHERE Controle BETWEEN {1} AND {1} + 999",
                         "DELETE FROM ConhecimentoNF WHERE ControleCTE BETWEEN {1} AND {1} + 999", "DELETE FROM ConhecimentoE WHERE Controle BETWEEN {1} AND {1} + 999",
                         "DELETE FROM MovimentoCTE WHERE Controle BETWEEN {1} AND {1} + 999", "DELETE FROM Forcli WHERE Codigo BETWEEN {1} AND {1} + 999",
                         "DELETE FROM OcorrenciaEntregaCodigo WHERE Codigo IN (1, 5)", "INSERT INTO OcorrenciaEntregaCodigo (Codigo, Nome) VALUES (1, 'ENTREGA REALIZADA'), (5, 'RECUSA DO DESTINATARIO')",
                         "INSERT INTO crp0001.Filial (Codigo, Nome, Documento, RazaoSocial, UsarLognex, UsarSimFrete, SimFreteUsuario, SimFreteSenha, SimFreteAmbiente) VALUES ({0}, 'FILIAL {0}', '12.345.678/0001-95', 'TRANSPORTES TESTE LTDA', {2}, {3}, 'sim{0}', 'senha{0}', 1)",
                         "INSERT INTO Forcli (Codigo, Documento, Nome) VALUES ({1} + 900, '99.999.999/0001-99', 'TOMADOR')",
                         "INSERT INTO ConhecimentoE (Controle, Numero, Serie, Tomador) VALUES ({1} + 101, {0}01, '1', {1} + 900)",
                         "INSERT INTO MovimentoCTE (Controle, Chave, Filial, Data, Versao) VALUES ({1} + 101, '352405123456780001955700100{0}011{0}0101', {0}, '2024-05-02 10:00:00', '4.00')"}
            ' Every command gets the same four arguments, and String.Format ignores those a
            ' command does not reference.
            db.Execute(String.Format(comando, f, c, lognex, simfrete))
        Next
        ' notas alternates key and issuer document, so Length \ 2 pairs are read. With four
        ' strings, i runs 0 and 1, and an odd trailing element is ignored.
        For i = 0 To notas.Length \ 2 - 1
            ' The NF-e number is c + 501 + i, e.g. 891502 for the second note of branch 891, which
            ' is how the tests find its request.
            db.Execute(String.Format("INSERT INTO ConhecimentoNF (ControleCTE, Cnpj, Numero, Serie, Chave) VALUES ({0} + 101, '{1}', {2}, '1', '{3}')", c, notas(2 * i + 1), c + 501 + i, notas(2 * i)))
            ' Occurrence i gets Controle c + 201 + i and minute i in its time (14:00, 14:01). The
            ' first note gets code 1 and an image, the rest get code 5 and NULL. All get Status 2,
            ' which passes the ISNULL(Status, 1) <> 0 filter. The minute is a single digit, so
            ' times stay valid for up to ten notes.
            db.Execute(String.Format("INSERT INTO OcorrenciaEntrega (Controle, Tipo, Chave, Numero, Serie, OcorrenciaCodigo, OcorrenciaData, ImagemBase64, DataHoraEntrega, Status) " &
                "VALUES ({0} + 201 + {1}, 'NF-e', '{2}', {3}, 1, {4}, '2024-05-03 14:0{1}:00', {5}, '2024-05-03 13:00:00', 2)", c, i, notas(2 * i), c + 501 + i, If(i = 0, 1, 5), If(i = 0, "'/9j/4AAQSkZJRg=='", "NULL")))
            ' Removing any customer with this document keeps one customer per issuer. When two
            ' notes share an issuer, the second pass deletes the first row and only c + 802
            ' remains.
            db.Execute(String.Format("DELETE FROM Forcli WHERE Documento = '{0}'", notas(2 * i + 1)))
            ' The credentials derive from the branch code: acc891, key891 and company 891-01 for f
            ' = 891.
            db.Execute(String.Format("INSERT INTO Forcli (Codigo, Documento, Nome, LognexAccountId, LognexAccountKey, LognexCompany) VALUES ({0} + 801 + {1}, '{2}', 'EMBARCADOR', 'acc{3}', 'key{3}', '{3}-01') ON CONFLICT DO NOTHING", c, i, notas(2 * i + 1), f))
        Next
    End Sub

    ''' <summary>
    ''' Reads one column of one occurrence through Valor, with the column name spliced into the SQL
    ''' as given.
    ''' </summary>
    Private Function Ocorrencia(controle As Double, coluna As String) As Object
        Return Valor(db, "SELECT " & coluna & " AS v FROM OcorrenciaEntrega WHERE Controle = " & controle)
    End Function

    ''' <summary>
    ''' Reads the stored query back; an empty result is how the tests see that a worker has cleared
    ''' the branch's entry.
    ''' </summary>
    Private Function Entrada(chave As String) As String
        Return cmd.BuscaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & chave, db)
    End Function

    <Fact>
    Public Sub OcorenEnviadoEOcorrenciasMarcadas()
        ' Branch 891 with Lognex on and SimFrete off, and two NF-e from the same issuer.
        Cenario(891, 1, 0, "35240544444444000144550010008915011008915010", "44.444.444/0001-44", "35240544444444000144550010008915021008915020", "44.444.444/0001-44")
        cmd.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros891Lognex", String.Format(ConsultaOcoren, 891), db)
        Call New Lognex(db, cmd).Processa()
        ' The two occurrences seeded for notes 0 and 1 must both end at Status 0 with an empty
        ' message.
        For Each controle In {891201, 891202}
            Assert.Equal(0, CInt(Ocorrencia(controle, "Status")))
            Assert.Equal("", Ocorrencia(controle, "MensagemErro"))
        Next
        Assert.Equal("", Entrada("891Lognex"))
        ' Finds the requests carrying the second note's number (891502) and takes the last match.
        Dim pedido = AverbacaoTests.Pedidos("""numeroNotaFiscal"":""891502""").Last()
        Assert.Contains("accountid: acc891", pedido)
        ' The company sent is the stored 891-01 with its hyphen removed.
        Assert.Contains("company: 89101", pedido)
        ' Code 5 goes out zero-padded to three digits, and minute 1 from the seed appears in the
        ' ISO time.
        Assert.Contains("""codigoOcorrencia"":""005"",""dataHoraOcorrencia"":""2024-05-03T14:01:00Z""", pedido)
        Assert.Contains("""cgcEmpresaEmissoraNotaFiscal"":""44444444000144""", pedido)
    End Sub

    <Fact>
    Public Sub DoccobEnviadoERegistradoEmAPIEnvio()
        Cenario(895, 1, 0, "35240544444444000144550010008955011008955010", "44.444.444/0001-44")
        ' Links CT-e 895101 to title 895301, adds a second CT-e 895102 with no notes as the
        ' title's ControleNota, and adds one instalment of 1500.75. Forcli 895801 is the issuer
        ' customer Cenario created (c + 801 + 0). The APIEnvio delete lets the DOCCOB query select
        ' the parcel.
        For Each comando In {"DELETE FROM crp0001.Titulo WHERE Controle = 895301", "DELETE FROM crp0001.TituloParcelas WHERE Controle = 895401", "DELETE FROM APIEnvio WHERE Controle = 895401",
                         "UPDATE ConhecimentoE SET ControleTitulo = 895301 WHERE Controle = 895101",
                         "INSERT INTO ConhecimentoE (Controle, Numero, Serie, ControleTitulo) VALUES (895102, 89502, '1', NULL)", "INSERT INTO MovimentoCTE (Controle, Filial) VALUES (895102, 895)",
                         "INSERT INTO crp0001.Titulo (Controle, Filial, Serie, Titulo, Forcli, ControleNota) VALUES (895301, 895, 'A', 89530, 895801, 895102)",
                         "INSERT INTO crp0001.TituloParcelas (Controle, ControleTitulo, Data, DataVcto, Valor) VALUES (895401, 895301, '2024-05-02', '2024-06-01', 1500.75)"}
            db.Execute(comando)
        Next
        cmd.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros895LognexDOCCOB", String.Format(ConsultaDoccob, 895), db)
        Call New Lognex(db, cmd).Processa()
        ' After the send, the parcel has an APIEnvio row at Status 0 for this API and document
        ' type, which keeps it out of the next query.
        Assert.Equal(0, CInt(Valor(db, "SELECT Status AS v FROM APIEnvio WHERE Controle = 895401 AND API = 'Lognex' AND TipoDocumento = 'DOCCOB'")))
        Assert.Equal("", Entrada("895LognexDOCCOB"))
        Dim pedido = AverbacaoTests.Pedidos("""numeroFatura"":""89530""").Last()
        Assert.Contains("""valorCobranca"":1500.75", pedido)
        ' The CT-e linked through ControleTitulo lists its note 895501, while the CT-e reached
        ' through ControleNota goes with an empty nfes list.
        Assert.Contains("""nfes"":[{""numeroNfe"":""895501"",""serieNfe"":""1""}]", pedido)
        Assert.Contains("""numeroCte"":""89502"",""serieCte"":""1"",""nfes"":[]", pedido)
        Assert.Contains("""cnpjEmissorNfe"":""44444444000144""", pedido)
    End Sub

    <Fact>
    Public Sub SimFreteRecebeAsDuasOcorrencias()
        ' Same two-note layout on branch 892, with only SimFrete enabled.
        Cenario(892, 0, 1, "35240544444444000144550010008925011008925010", "44.444.444/0001-44", "35240544444444000144550010008925021008925020", "44.444.444/0001-44")
        cmd.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros892SimFrete", String.Format(ConsultaSimFrete, 892), db)
        ' One instance is kept so the second Processa runs on the state the first left.
        Dim worker As New SimFrete(db, cmd)
        worker.Processa()
        Assert.Equal(0, CInt(Ocorrencia(892201, "Status")))
        ' The reply text is stored in MensagemErro even when the import succeeds.
        Assert.Equal("Nota[2]: importada com sucesso!", Ocorrencia(892202, "MensagemErro"))
        Dim pedido = AverbacaoTests.Pedidos("""login"":""sim892""").Last()
        Assert.Contains("portalws.simfrete.com", pedido)
        Assert.Contains("""comprovanteEntrega"":""data:image/jpeg;base64;charset=utf-8,/9j/4AAQSkZJRg==""", pedido)
        ' The payer is the Forcli row linked to the CT-e as Tomador, sent as digits only.
        Assert.Contains("""cnpjPagador"":""99999999000199""", pedido)
        ' The stored entry survives the first run and is emptied only by the second.
        Assert.NotEqual("", Entrada("892SimFrete"))
        worker.Processa()
        Assert.Equal("", Entrada("892SimFrete"))
    End Sub

    <Fact>
    Public Sub DocumentoRecusadoFicaComErro()
        ' Both integrations are on, and the only note's issuer has an eleven-digit document.
        Cenario(893, 1, 1, "35240512345678909550010008935011008935010", "123.456.789-09")
        cmd.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros893Lognex", String.Format(ConsultaOcoren, 893), db)
        Call New Lognex(db, cmd).Processa()
        Assert.Equal(1, CInt(Ocorrencia(893201, "Status")))
        ' The rejection message quotes the document as digits only.
        Assert.Contains("campo cgcEmpresaEmissoraNotaFiscal invalido: '12345678909'", CStr(Ocorrencia(893201, "MensagemErro")))
        ' Puts the row back at 2, the status Cenario seeds, so the SimFrete run handles it again.
        db.Execute("UPDATE OcorrenciaEntrega SET Status = 2 WHERE Controle = 893201")
        cmd.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros893SimFrete", String.Format(ConsultaSimFrete, 893), db)
        Call New SimFrete(db, cmd).Processa()
        Assert.Equal(1, CInt(Ocorrencia(893201, "Status")))
        ' Equal rather than Contains: the SimFrete reply replaces the Lognex message instead of
        ' being appended to it.
        Assert.Equal("Nota[1]: chave da NF-e invalida", Ocorrencia(893201, "MensagemErro"))
    End Sub
End Class
