''' <summary>CIOT_ANTT: each pending MovimentoCIOT of a branch (LayoutCIOT 1) through the ANTT stand-in.</summary>
Public Class CiotAnttTests
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test gets its own
    ''' connection and the constructor reseeds the fixtures before it runs; the assembly-wide
    ''' setting in Banco keeps the test classes from running at the same time against the shared
    ''' rows.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    ''' <summary>
    ''' The worker shares the test's connection, so rows written through db are the ones its
    ''' Processa pass reads; the Commander supplies Caminho, which the declaration test later checks
    ''' for its Repositorio file.
    ''' </summary>
    Private ReadOnly worker As New CIOT_ANTT(db, NovoCommander())

    ''' <summary>
    ''' Every fixture row is deleted before it is inserted again, so a run starts from the same
    ''' state whatever an earlier test or run left behind, including the branch certificate that the
    ''' expired-certificate test overwrites.
    ''' </summary>
    Public Sub New()
        ' The certificate is stored as Base64 text in the branch row, and the password is trimmed
        ' so that a trailing newline in the file does not become part of it.
        Dim cert = Convert.ToBase64String(IO.File.ReadAllBytes("/var/lib/veldatia/a1.pfx")), senha = IO.File.ReadAllText("/var/lib/veldatia/a1.pwd").Trim()
        db.Execute("DELETE FROM crp0001.Filial WHERE Codigo IN (901, 902, 903); DELETE FROM UFRegiao WHERE Estado = 'SP'; DELETE FROM Cidade WHERE Codigo IN (9001, 9002)")
        db.Execute("DELETE FROM Transportadora WHERE Codigo = 901; DELETE FROM TransportadoraVeiculo WHERE CodigoTransportadora = 901; DELETE FROM Forcli WHERE Codigo IN (901, 902)")
        Grava("UFRegiao", "Estado", "SP", "CodigoIBGE", 35)
        ' The three branches differ only in two ways: 902 has AmbienteCIOT 1 and is the branch the
        ' production-ID test seeds, and 903 has the malformed Documento "12.345" that the GerarId
        ' refusal test relies on; 901, the default in Semeia, is the homologation branch.
        For Each f In {901, 902, 903}
            Grava("CRP0001..Filial", "Codigo", f, "Nome", "Filial " & f, "Documento", If(f = 903, "12.345", "12.345.678/0001-95"), "UF", "SP", "UsarCIOT", 1, "LayoutCIOT", 1,
                  "AmbienteCIOT", If(f = 902, 1, 2), "CertificadoBase64", cert, "Certificado", "", "CertificadoSenha", senha, "CertificadoA3", "", "CertificadoA3Senha", "")
        Next
        ' These two cities are the origin (9001) and destination (9002) of every operation Semeia
        ' writes.
        Grava("Cidade", "Codigo", 9001, "Nome", "Campinas", "CodigoMunicipioFOL", 3509502)
        Grava("Cidade", "Codigo", 9002, "Nome", "Santos", "CodigoMunicipioFOL", 3548500)
        ' The five-digit RNTRC is expected in the sent JSON as "000012345", zero-padded to nine;
        ' Semeia rewrites this column on each seed because some tests change it.
        Grava("Transportadora", "Codigo", 901, "Documento", "111.444.777-35", "RNTRC", "12345", "Nome", "Transportador TAC")
        ' The plate matches Placa1 in Semeia; RNTC is left empty.
        Grava("TransportadoraVeiculo", "CodigoTransportadora", 901, "Placa", "ABC1D23", "RNTC", "", "NumeroDeEixos", 3)
        ' Forcli 901 is the Contratante and 902 the Destinatario of every seeded CIOTMovto.
        Grava("Forcli", "Codigo", 901, "Documento", "98.765.432/0001-98", "Nome", "Contratante")
        Grava("Forcli", "Codigo", 902, "Documento", "11.222.333/0001-81", "Nome", "Destinatario")
    End Sub

    ''' <summary>
    ''' The instance overload binds this test's connection; the Object() array goes on to the shared
    ''' ParamArray as it is, not wrapped as one element.
    ''' </summary>
    Private Sub Grava(tabela As String, ParamArray campos() As Object)
        Grava(db, tabela, campos)
    End Sub

    ' Inserts a row; the values go through the data library's field list, which quotes them.
    Friend Shared Sub Grava(db As Connection, tabela As String, ParamArray campos() As Object)
        ' The Recordset is never opened here; it only collects name/value pairs so that Insert()
        ' can render the column list and the quoted values.
        Dim rs As New Recordset
        ' The arguments are alternating column names and values, read two at a time; an odd count
        ' makes campos(i + 1) run past the end and throw.
        For i = 0 To campos.Length - 1 Step 2
            rs.Add(campos(i), campos(i + 1))
        Next
        ' The table name is pasted in as given, so cross-database names such as CRP0001..Filial or
        ' CTE..CIOT work unchanged.
        db.Execute("INSERT INTO " & tabela & " " & rs.Insert())
    End Sub

    ''' <summary>
    ''' The instance overload passes this test's connection to the shared Muda.
    ''' </summary>
    Private Sub Muda(tabela As String, controle As Double, ParamArray campos() As Object)
        Muda(db, tabela, controle, campos)
    End Sub

    ''' <summary>
    ''' The key column is picked from the table name: tables ending in Filial, and Transportadora,
    ''' are matched on Codigo, and every other table on Controle.
    ''' </summary>
    Friend Shared Sub Muda(db As Connection, tabela As String, controle As Double, ParamArray campos() As Object)
        Dim rs As New Recordset
        For i = 0 To campos.Length - 1 Step 2
            rs.Add(campos(i), campos(i + 1))
        Next
        ' For example, Muda("CRP0001..Filial", 901, "CertificadoSenha", s) updates WHERE Codigo =
        ' 901, while Muda("MovimentoCIOT", 92110, "Status", 0) updates WHERE Controle = 92110; the
        ' integral Double renders without a decimal part.
        db.Execute("UPDATE " & tabela & " " & rs.Update() & " WHERE " & If(tabela.EndsWith("Filial") OrElse tabela = "Transportadora", "Codigo", "Controle") & " = " & controle)
    End Sub

    Private Function Campo(sql As String, controle As Double) As Object
        Return Valor(db, sql.Replace("@c", controle.ToString()))
    End Function

    ' A pending operation of the branch: CIOTMovto, MovimentoCIOT (Status 0) and one payment.
    Private Sub Semeia(controle As Double, Optional filial As Integer = 901, Optional rntrc As String = "12345")
        ' The operation's rows in all four tables are cleared first, so each test can reuse its
        ' own fixed Controle on every run.
        db.Execute("DELETE FROM CIOTMovto WHERE Controle = " & controle & "; DELETE FROM MovimentoCIOT WHERE Controle = " & controle &
                   "; DELETE FROM CIOTPagamentos WHERE ControleCIOT = " & controle & "; DELETE FROM MovimentoCIOTRetificar WHERE ControleCIOT = " & controle)
        ' The RNTRC goes back to the valid "12345" unless a test asks for another, undoing what a
        ' previous test left on carrier 901.
        Muda("Transportadora", 901, "RNTRC", rntrc)
        ' The values fix what the assertions expect: ValorFrete 1500.5 must reach the JSON as
        ' "1500.50" and PesoCarga 12000 as "12000.00"; Codigo is the Controle as an integer.
        Grava("CIOTMovto", "Controle", controle, "Codigo", CInt(controle), "Filial", filial, "Layout", 1, "TipoViagem", "Carga Lotação", "Contratado", 901,
              "Contratante", 901, "Destinatario", 902, "ValorFrete", 1500.5, "DataInicioViagem", Today, "DataFimViagem", Today.AddDays(3), "Placa1", "ABC1D23",
              "CodigoMunicipioOrigem", 9001, "CodigoMunicipioDestino", 9002, "CEPOrigem", "13010-000", "CEPDestino", "11010-000", "DistanciaPercorrida", 80,
              "CodigoNCMNaturezaCarga", "0901", "PesoCarga", 12000, "TipoCargaANTT", "5", "AltoDesempenho", 0, "RetornaVazio", 0, "QtdViagens", 1)
        ' Status 0 with StatusCancelar and StatusEncerrar at 0 makes this a pending declaration
        ' with no cancel or close request.
        Grava("MovimentoCIOT", "Controle", controle, "FilialCIOT", filial, "Status", 0, "StatusCancelar", 0, "StatusEncerrar", 0, "DataCIOT", Now)
        ' A single bank-account payment covers the whole freight of 1500.5.
        Grava("CIOTPagamentos", "ControleCIOT", controle, "TipoPagamento", "2 - Conta", "InstituicaoBancaria", "001", "Agencia", "1234", "Conta", "56789-0", "ContaPoupanca", 0, "Valor", 1500.5)
    End Sub

    ' Seeds and declares an operation (homologation branch), as the first pass does.
    Private Sub Declarada(controle As Double)
        Semeia(controle)
        ' One pass is enough to take the row from 0 to 4, which the cancel, close, query and
        ' rectify tests then build on.
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", controle)))
    End Sub

    <Fact>
    Public Sub GerarIdProducaoTakesTheIdFromTheGenerator()
        ' Branch 902 is the AmbienteCIOT 1 branch, so this operation takes its ID from the
        ' generator rather than the homologation path.
        Semeia(92101, 902)
        worker.Processa()
        Dim id = Campo("SELECT IdOperacaoTransporte AS v FROM MovimentoCIOT WHERE Controle = @c", 92101)
        ' The ID must be exactly twelve digits and start with 9.
        Assert.Matches("^9\d{11}$", CStr(id))
        ' The request JSON kept in CTE..CIOT must carry the same ID that was saved on the
        ' MovimentoCIOT row.
        Assert.Contains("""IdOperacaoTransporte"":""" & CStr(id), CStr(Campo("SELECT JSON AS v FROM CTE..CIOT WHERE Controle = @c", 92101)))
    End Sub

    <Fact>
    Public Sub GerarCIOTDeclaresAndStoresCiotCodeAndProtocol()
        Semeia(92102)
        worker.Processa()
        Dim rs As New Recordset
        ' The join reads the status, codes and the stored request and response of the operation in
        ' one row.
        rs.Open("SELECT m.Status, m.CIOT, m.Protocolo, m.IdOperacaoTransporte, c.JSON, c.retJSON FROM MovimentoCIOT m JOIN CTE..CIOT c ON c.Controle = m.Controle WHERE m.Controle = 92102", db)
        Assert.Equal(4, CInt(rs.Fields("Status")))
        Assert.Matches("^[0-9A-F]{4}$", CStr(rs.Fields("CIOT")))
        ' Protocolo must be the current year's digits directly followed by IdOperacaoTransporte,
        ' with no separator between them.
        Assert.Equal(Year(Now) & CStr(rs.Fields("IdOperacaoTransporte")), rs.Fields("Protocolo"))
        ' The carrier's "12345" is sent zero-padded to nine digits, and values go out with two
        ' decimals and a period separator.
        Assert.Contains("""RNTRCContratado"":""000012345""", CStr(rs.Fields("JSON")))
        Assert.Contains("""ValorFrete"":""1500.50""", CStr(rs.Fields("JSON")))
        Assert.Contains("""PesoCarga"":""12000.00""", CStr(rs.Fields("JSON")))
        Assert.Contains("""Codigo"":""110""", CStr(rs.Fields("retJSON")))
        ' The pass also writes UltimoCIOTGerado.txt under the Commander's Caminho.
        Assert.True(IO.File.Exists(NovoCommander().Caminho & "/Repositorio/UltimoCIOTGerado.txt"))
    End Sub

    <Fact>
    Public Sub RejectedDeclarationIsRecordedOnTheRow()
        ' A ten-digit RNTRC is refused by the service; the refusal sets Status 2 and keeps the
        ' reason in MensagemErro.
        Semeia(92103, rntrc:="1234567890")
        worker.Processa()
        Assert.Equal(2, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92103)))
        Assert.Contains("RNTRCContratado deve ter 9", CStr(Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92103)))
    End Sub

    <Fact>
    Public Sub DeclarationAfterARefusalKeepsTheEarlierMessageOnce()
        Semeia(92111, rntrc:="1234567890")
        worker.Processa()
        ' The cause is corrected and the row reset to pending, so the second pass declares it
        ' while the earlier message is still in MensagemErro.
        Muda("Transportadora", 901, "RNTRC", "12345")
        Muda("MovimentoCIOT", 92111, "Status", 0)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92111)))
        Dim mensagem = CStr(Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92111))
        ' The second pass may keep the old refusal text, but only once; a message that repeated it
        ' would fail Assert.Single.
        Assert.Single(Text.RegularExpressions.Regex.Matches(mensagem, "RNTRCContratado deve ter 9"))
    End Sub

    <Fact>
    Public Sub PixPaymentSendsItsKeyWithOrWithoutAnIdentifier()
        Semeia(92112)
        ' The PIX key is read from CartaoPagamento, and InformacaoAdicional set to NULL covers the
        ' case with no identifier.
        db.Execute("UPDATE CIOTPagamentos SET TipoPagamento = '1 - PIX', CartaoPagamento = 'pix@transportador.example', InformacaoAdicional = NULL WHERE ControleCIOT = 92112")
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92112)))
        Assert.Contains("""ChavePix"":""pix@transportador.example""", CStr(Campo("SELECT JSON AS v FROM CTE..CIOT WHERE Controle = @c", 92112)))
    End Sub

    <Fact>
    Public Sub GerarIdRefusedJoinsTheErrorsOnTheRow()
        ' Branch 903's short Documento fails while the GerarId JSON is being built, so the row
        ' ends at Status 2 with that error in MensagemErro.
        Semeia(92109, 903)
        worker.Processa()
        Assert.Equal(2, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92109)))
        Assert.Contains("Erro montagem JSON GerarId: CpfCnpj inválido", CStr(Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92109)))
    End Sub

    <Fact>
    Public Sub RepeatedDeclarationAnswered219LeavesTheRowPending()
        Declarada(92110)
        ' The message is captured so the second pass can be shown to leave it untouched.
        Dim mensagem = Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92110)
        Muda("MovimentoCIOT", 92110, "Status", 0)
        worker.Processa()
        ' Sending the same operation again leaves the row at 0 rather than marking it refused or
        ' declared, and MensagemErro stays as it was.
        Assert.Equal(0, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92110)))
        Assert.Equal(mensagem, Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92110))
        ' The row is put back to 4 so it is not picked up again as pending by the passes of later
        ' tests.
        Muda("MovimentoCIOT", 92110, "Status", 4)
    End Sub

    <Fact>
    Public Sub ConsultaCIOTFindsTheDeclaredOperationOrMarksTheError()
        Declarada(92104)
        Dim id = Campo("SELECT IdOperacaoTransporte AS v FROM MovimentoCIOT WHERE Controle = @c", 92104)
        ' Status 5 asks the pass to look the operation up; 92104 really was declared, so the
        ' lookup should restore Status 4 with the same ID.
        Muda("MovimentoCIOT", 92104, "Status", 5)
        Semeia(92105)
        ' 92105 carries an ID that was never declared, so its lookup should fail with Status 2.
        Muda("MovimentoCIOT", 92105, "Status", 5, "IdOperacaoTransporte", 123456789012)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92104)))
        Assert.Equal(id, Campo("SELECT IdOperacaoTransporte AS v FROM MovimentoCIOT WHERE Controle = @c", 92104))
        Assert.Equal(2, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92105)))
        Assert.Contains("Nenhuma operação declarada", CStr(Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92105)))
    End Sub

    <Fact>
    Public Sub CancelarCIOTCancelsAndARepeatAnswer222EndsTheRequest()
        Declarada(92106)
        ' StatusCancelar 1 with a reason requests the cancellation; success sets 4 and fills
        ' ProtocoloCancelar and DataHoraCancelar.
        Muda("MovimentoCIOT", 92106, "StatusCancelar", 1, "MotivoCancelar", "Viagem desfeita")
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT StatusCancelar AS v FROM MovimentoCIOT WHERE Controle = @c", 92106)))
        Assert.NotNull(Campo("SELECT ProtocoloCancelar AS v FROM MovimentoCIOT WHERE Controle = @c AND DataHoraCancelar IS NOT NULL", 92106))
        Assert.Contains("Viagem desfeita", CStr(Campo("SELECT cancJSON AS v FROM CTE..CIOT WHERE Controle = @c", 92106)))
        ' Asking again for an operation that is already cancelled still ends at 4, with the
        ' service's "já cancelada" answer recorded instead of an error status.
        Muda("MovimentoCIOT", 92106, "StatusCancelar", 1)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT StatusCancelar AS v FROM MovimentoCIOT WHERE Controle = @c", 92106)))
        Assert.Contains("já cancelada", CStr(Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92106)))
    End Sub

    <Fact>
    Public Sub CancelWithAnExpiredCertificateMarksStatusCancelarAndKeepsTheDeclaration()
        Declarada(92113)
        ' Only branch 901's stored certificate is swapped after the declaration, so the failure
        ' can only come from the cancel call; the constructor restores the valid certificate for
        ' the next test.
        Muda("CRP0001..Filial", 901, "CertificadoBase64", Convert.ToBase64String(IO.File.ReadAllBytes("/var/lib/veldatia/a1-expired.pfx")),
             "CertificadoSenha", IO.File.ReadAllText("/var/lib/veldatia/a1-expired.pwd").Trim())
        Muda("MovimentoCIOT", 92113, "StatusCancelar", 1, "MotivoCancelar", "Viagem desfeita")
        worker.Processa()
        ' A failed cancel marks only StatusCancelar as 2; the declaration keeps Status 4.
        Assert.Equal(4, CInt(Campo("SELECT Status AS v FROM MovimentoCIOT WHERE Controle = @c", 92113)))
        Assert.Equal(2, CInt(Campo("SELECT StatusCancelar AS v FROM MovimentoCIOT WHERE Controle = @c", 92113)))
        Assert.Contains("CERTIFICADO VENCEU", CStr(Campo("SELECT MensagemErro AS v FROM MovimentoCIOT WHERE Controle = @c", 92113)))
    End Sub

    <Fact>
    Public Sub EncerrarCIOTClosesTheOperation()
        Declarada(92107)
        ' StatusEncerrar 1 requests the close; success sets 4 and fills DataEncerramento, and the
        ' close JSON carries the total weight with two decimals.
        Muda("MovimentoCIOT", 92107, "StatusEncerrar", 1)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("SELECT StatusEncerrar AS v FROM MovimentoCIOT WHERE Controle = @c AND DataEncerramento IS NOT NULL", 92107)))
        Assert.Contains("""PesoTotalCarga"":""12000.00""", CStr(Campo("SELECT enceJSON AS v FROM CTE..CIOT WHERE Controle = @c", 92107)))
        Assert.Contains("""Codigo"":""110""", CStr(Campo("SELECT retEnceJSON AS v FROM CTE..CIOT WHERE Controle = @c", 92107)))
    End Sub

    <Fact>
    Public Sub RetificarCIOTRectifiesTheOperation()
        Declarada(92108)
        db.Execute("DELETE FROM MovimentoCIOTRetificar WHERE Controle = 92198")
        ' The rectification row points at 92108 through ControleCIOT and is pending with Status 1;
        ' it changes the freight, end date and NCM.
        Grava("MovimentoCIOTRetificar", "Controle", 92198, "ControleCIOT", 92108, "Status", 1, "ValorFrete", 1800.75, "DataFimViagem", Today.AddDays(5),
              "CodigoMunicipioOrigem", 9001, "CodigoMunicipioDestino", 9002, "CodigoNCMNaturezaCarga", 1201, "PesoCarga", 11000, "TipoCargaANTT", "5")
        worker.Processa()
        ' A done rectification ends at Status 3, not 4, and gets DataRetificacao and
        ' ProtocoloRetificacao.
        Assert.Equal(3, CInt(Campo("SELECT Status AS v FROM MovimentoCIOTRetificar WHERE Controle = @c AND DataRetificacao IS NOT NULL", 92198)))
        Assert.NotNull(Campo("SELECT ProtocoloRetificacao AS v FROM MovimentoCIOTRetificar WHERE Controle = @c", 92198))
        Assert.Contains("""ValorFrete"":""1800.75""", CStr(Campo("SELECT retificJSON AS v FROM CTE..CIOT WHERE Controle = @c", 92108)))
        ' The seeded CodigoNCMNaturezaCarga is sent under the name CodigoNaturezaCarga.
        Assert.Contains("""CodigoNaturezaCarga"":""1201""", CStr(Campo("SELECT retificJSON AS v FROM CTE..CIOT WHERE Controle = @c", 92108)))
        Assert.Contains("retificada", CStr(Campo("SELECT retRetificJSON AS v FROM CTE..CIOT WHERE Controle = @c", 92108)))
    End Sub
End Class
