''' <summary>CIOT_NDD: each pending MovimentoCIOT of a branch (LayoutCIOT 2) through the NDD stand-in.</summary>
Public Class CiotNddTests
    ''' <summary>
    ''' A new instance per test gives each test its own connection and worker.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    ''' <summary>
    ''' This worker instance is reused across every pass of a test, which the fifteen-pass test
    ''' depends on.
    ''' </summary>
    Private ReadOnly worker As New CIOT_NDD(db, NovoCommander())

    ''' <summary>
    ''' Branches 911 and 912 share everything except the client user and secret, so the token test
    ''' can tell their requests apart.
    ''' </summary>
    Public Sub New()
        db.Execute("DELETE FROM crp0001.Filial WHERE Codigo IN (911, 912); DELETE FROM UFRegiao WHERE Estado = 'SC'; DELETE FROM Cidade WHERE Codigo IN (9011, 9012)")
        db.Execute("DELETE FROM Transportadora WHERE Codigo = 911; DELETE FROM TransportadoraVeiculo WHERE CodigoTransportadora = 911; DELETE FROM Forcli WHERE Codigo IN (911, 912)")
        Grava("UFRegiao", "Estado", "SC", "CodigoIBGE", 42)
        For Each f In {911, 912}
            Grava("CRP0001..Filial", "Codigo", f, "Nome", "Filial " & f, "Documento", "12.345.678/0001-95", "UF", "SC", "UsarCIOT", 1, "LayoutCIOT", 2,
                  "AmbienteCIOT", 2, "UsuarioCIOT", "cliente-" & f, "SenhaCIOT", "segredo-" & f)
        Next
        Grava("Cidade", "Codigo", 9011, "Nome", "Joinville", "CodigoMunicipioFOL", 4209102)
        Grava("Cidade", "Codigo", 9012, "Nome", "Itajaí", "CodigoMunicipioFOL", 4208203)
        ' The carrier gets a full address and phone, and its five-digit RNTRC is expected as
        ' "000054321" in the sent JSON.
        Grava("Transportadora", "Codigo", 911, "Documento", "111.444.777-35", "RNTRC", "54321", "Nome", "Transportador TAC", "TipoTransportadora", 2,
              "Fone", "(47) 3333-4444", "IE", "ISENTO", "UF", "SC", "Bairro", "Centro", "CodigoCidade", 9011, "Endereco", "Rua A", "NumeroEndereco", "10",
              "CEP", "89201-000", "EnderecoComplemento", "")
        Grava("TransportadoraVeiculo", "CodigoTransportadora", 911, "Placa", "NDD1A23", "NumeroDeEixos", 3, "Modelo", "FH/540", "TipoTracao", 0)
        ' Customer 911 is placed in city 9011 and 912 in city 9012 (9011 + c - 911).
        For Each c In {911, 912}
            Grava("Forcli", "Codigo", c, "Documento", If(c = 911, "98.765.432/0001-98", "11.222.333/0001-81"), "Nome", "Cliente " & c, "UF", "SC",
                  "CodigoCidade", 9011 + c - 911, "Bairro", "Centro", "Endereco", "Rua B", "NumeroEndereco", "20", "CEP", "88301-000", "EnderecoComplemento", "")
        Next
    End Sub

    ''' <summary>
    ''' These wrappers reuse the ANTT class's shared helpers, including their Codigo/Controle key
    ''' rule, on this class's connection.
    ''' </summary>
    Private Sub Grava(tabela As String, ParamArray campos() As Object)
        CiotAnttTests.Grava(db, tabela, campos)
    End Sub

    Private Sub Muda(tabela As String, controle As Double, ParamArray campos() As Object)
        CiotAnttTests.Muda(db, tabela, controle, campos)
    End Sub

    ''' <summary>
    ''' The Controle is pasted into the query, and the column is aliased as v for Valor.
    ''' </summary>
    Private Function Campo(coluna As String, controle As Double, Optional tabela As String = "MovimentoCIOT") As Object
        Return Valor(db, "SELECT " & coluna & " AS v FROM " & tabela & " WHERE Controle = " & controle)
    End Function

    Private Sub Semeia(controle As Double, Optional filial As Integer = 911, Optional tipo As String = "Carga Lotação")
        db.Execute("DELETE FROM CIOTMovto WHERE Controle = " & controle & "; DELETE FROM MovimentoCIOT WHERE Controle = " & controle &
                   "; DELETE FROM CIOTPagamentos WHERE ControleCIOT = " & controle & "; DELETE FROM MovimentoCIOTRetificar WHERE ControleCIOT = " & controle)
        ' Each seed draws a fresh two-digit suffix from the sequence: for Controle 91101, with
        ' nextval % 100 = 37, numero is 9110137; this stays well within Integer for these
        ' Controles.
        Dim numero = CInt(controle) * 100 + CInt(Valor(db, "SELECT nextval('ControleSeq') % 100 AS v"))
        Grava("CIOTMovto", "Controle", controle, "Codigo", numero, "Filial", filial, "Layout", 2, "TipoViagem", tipo, "Contratado", 911,
              "Contratante", 911, "Destinatario", 912, "ValorFrete", 2500.0, "DataInicioViagem", Today, "DataFimViagem", Today.AddDays(2), "Placa1", "NDD1A23",
              "CodigoMunicipioOrigem", 9011, "CodigoMunicipioDestino", 9012, "CEPOrigem", "89201-000", "CEPDestino", "88301-000", "DistanciaPercorrida", 90,
              "CodigoNCMNaturezaCarga", "0901", "PesoCarga", 8000, "TipoCargaANTT", "5", "AltoDesempenho", 0, "RetornaVazio", 0, "QtdViagens", 1)
        ' The same number is stored as the operation's Codigo and as CodigoCIOT.
        Grava("MovimentoCIOT", "Controle", controle, "FilialCIOT", filial, "Status", 0, "StatusCancelar", 0, "StatusEncerrar", 0, "DataCIOT", Now, "CodigoCIOT", CStr(numero))
        ' A single Pix payment covers the whole freight of 2500.
        Grava("CIOTPagamentos", "ControleCIOT", controle, "TipoPagamento", "1 - Pix", "Valor", 2500.0)
    End Sub

    ' Seeds an operation and runs one pass: declared, then queried for its CIOT.
    Private Sub Declarada(controle As Double, Optional tipo As String = "Carga Lotação")
        Semeia(controle, tipo:=tipo)
        ' One pass both declares the operation and queries it, so the row reaches Status 4 without
        ' a second pass.
        worker.Processa()
        Assert.Equal(4, CInt(Campo("Status", controle)))
    End Sub

    <Fact>
    Public Sub GerarCIOTDeclaresAndConsultaCIOTTakesCiotAndCode()
        Semeia(91101)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("Status", 91101)))
        ' The CIOT must be twelve digits, IdOperacaoTransporte four digits, and Protocolo a
        ' 36-character hex-and-hyphen identifier.
        Assert.Matches("^\d{12}$", CStr(Campo("CIOT", 91101)))
        Assert.Matches("^\d{4}$", CStr(Campo("IdOperacaoTransporte", 91101)))
        Assert.Matches("^[0-9a-f-]{36}$", CStr(Campo("Protocolo", 91101)))
        Assert.Contains("""rntrc"":""000054321""", CStr(Campo("JSON", 91101, "CTE..CIOT")))
        Assert.Contains("""concluido"":true", CStr(Campo("retJSON", 91101, "CTE..CIOT")))
    End Sub

    <Fact>
    Public Sub WrongClientSecretIsRecordedOnTheRow()
        Declarada(91102)
        ' The secret is changed only after 91102 is declared; the new row is then run by a
        ' separate worker, and only that row is checked.
        Muda("CRP0001..Filial", 911, "SenhaCIOT", "errado")
        Semeia(91103)
        Dim outro As New CIOT_NDD(db, NovoCommander())
        outro.Processa()
        Assert.Equal(2, CInt(Campo("Status", 91103)))
        Assert.Contains("client_secret inválido", CStr(Campo("MensagemErro", 91103)))
    End Sub

    <Fact>
    Public Sub RefusedDeclarationRecordsTheErrors()
        Semeia(91104)
        ' The carrier's RNTRC is made ten digits after seeding; the service's field path and
        ' reason are recorded on the row.
        Muda("Transportadora", 911, "RNTRC", "1234567890")
        worker.Processa()
        Assert.Equal(2, CInt(Campo("Status", 91104)))
        Assert.Contains("Campo: transp.rntrc. Erro: RNTRC deve ter 9", CStr(Campo("MensagemErro", 91104)))
    End Sub

    <Fact>
    Public Sub CancelarCIOTAndItsQueryCancelTheOperation()
        Declarada(91105)
        ' The cancel request and its query both run in one pass, ending with StatusCancelar 4
        ' while Status stays 4.
        Muda("MovimentoCIOT", 91105, "StatusCancelar", 1, "MotivoCancelar", "Carga desistida")
        worker.Processa()
        Assert.Equal(4, CInt(Campo("StatusCancelar", 91105)))
        Assert.Equal(4, CInt(Campo("Status", 91105)))
        Assert.Contains("Carga desistida", CStr(Campo("cancJSON", 91105, "CTE..CIOT")))
        Assert.Contains("""sucesso"":true", CStr(Campo("retCancJSON", 91105, "CTE..CIOT")))
    End Sub

    <Fact>
    Public Sub EncerrarCIOTAndItsQueryCloseTheOperation()
        Declarada(91106)
        ' The close and its query run in one pass; the query's answer must name the operation's
        ' CIOT.
        Muda("MovimentoCIOT", 91106, "StatusEncerrar", 1)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("StatusEncerrar", 91106)))
        Assert.Equal(4, CInt(Campo("Status", 91106)))
        Assert.Contains("""PesoTotalCarga"":""8000.00""", CStr(Campo("enceJSON", 91106, "CTE..CIOT")))
        Assert.Contains(CStr(Campo("CIOT", 91106)), CStr(Campo("retEnceJSON", 91106, "CTE..CIOT")))
    End Sub

    <Fact>
    Public Sub AlterarCIOTAndItsQueryAlterATacOperation()
        Declarada(91107, "TAC Agregado")
        db.Execute("DELETE FROM MovimentoCIOTRetificar WHERE Controle = 91197")
        ' The alteration row points at 91107, a TAC Agregado operation; the NCM 1201 goes out as
        ' codigoSH.
        Grava("MovimentoCIOTRetificar", "Controle", 91197, "ControleCIOT", 91107, "Status", 1, "ValorFrete", 2750.5, "DataFimViagem", Today.AddDays(4),
              "CodigoMunicipioOrigem", 9011, "CodigoMunicipioDestino", 9012, "CEPOrigem", "89201-000", "CEPDestino", "88301-000",
              "CodigoNCMNaturezaCarga", 1201, "PesoCarga", 7000, "TipoCargaANTT", "5")
        worker.Processa()
        Assert.Equal(3, CInt(Campo("Status", 91197, "MovimentoCIOTRetificar")))
        ' On success the alteration takes the operation's IdOperacaoTransporte as its
        ' IdRetificacaoOperacaoTransporte.
        Assert.Equal(CStr(Campo("IdOperacaoTransporte", 91107)), CStr(Campo("IdRetificacaoOperacaoTransporte", 91197, "MovimentoCIOTRetificar")))
        Assert.Contains("""ValorFrete"":""2750.50""", CStr(Campo("retificJSON", 91107, "CTE..CIOT")))
        Assert.Contains("""codigoSH"":""1201""", CStr(Campo("retificJSON", 91107, "CTE..CIOT")))
        Assert.Contains("""numero"":""" & CStr(Campo("CIOT", 91107)), CStr(Campo("retRetificJSON", 91107, "CTE..CIOT")))
    End Sub

    <Fact>
    Public Sub ResumoCIOTEveryFifteenthPassRestoresTheCode()
        Declarada(91108)
        Dim codigo = Campo("IdOperacaoTransporte", 91108)
        ' Status 5 with the code cleared leaves the row waiting for the summary query to bring the
        ' code back.
        Muda("MovimentoCIOT", 91108, "Status", 5, "IdOperacaoTransporte", Nothing)
        For i = 1 To 13 ' the pass that declared it was the first
            worker.Processa()
        Next
        ' After fourteen passes in all, the row is still at 5.
        Assert.Equal(5, CInt(Campo("Status", 91108)))
        ' The fifteenth pass runs the summary, which restores Status 4 and the original code.
        worker.Processa()
        Assert.Equal(4, CInt(Campo("Status", 91108)))
        Assert.Equal(codigo, Campo("IdOperacaoTransporte", 91108))
        Assert.Contains("""status"":""0""", CStr(Campo("retJSON", 91108, "CTE..CIOT")))
    End Sub

    <Fact>
    Public Sub FailedQueriesMarkTheStatusOfTheirOwnRequest()
        Declarada(91109)
        Declarada(91110)
        ' Status 3 with a Protocolo that names no request makes each query fail: cancel on 91109,
        ' close on 91110, and the alteration on 91198.
        Muda("MovimentoCIOT", 91109, "StatusCancelar", 3, "Protocolo", "sem-pedido-cancelar")
        Muda("MovimentoCIOT", 91110, "StatusEncerrar", 3, "Protocolo", "sem-pedido-encerrar")
        db.Execute("DELETE FROM MovimentoCIOTRetificar WHERE Controle = 91198")
        Grava("MovimentoCIOTRetificar", "Controle", 91198, "ControleCIOT", 91110, "Status", 5, "ProtocoloRetificacao", "sem-pedido-alterar", "Mensagem", "")
        worker.Processa()
        ' Each failure sets only its own request's status to 2, and the operations keep Status 4.
        Assert.Equal(2, CInt(Campo("StatusCancelar", 91109)))
        Assert.Equal(2, CInt(Campo("StatusEncerrar", 91110)))
        Assert.Equal(4, CInt(Campo("Status", 91109)))
        Assert.Equal(4, CInt(Campo("Status", 91110)))
        Assert.Equal(2, CInt(Campo("Status", 91198, "MovimentoCIOTRetificar")))
        Assert.Contains("Nenhum pedido de alterar", CStr(Campo("Mensagem", 91198, "MovimentoCIOTRetificar")))
    End Sub

    <Fact>
    Public Sub EachBranchAsksForATokenWithItsOwnClient()
        ' The log snapshot limits the check to requests made during this test.
        Dim antes As New HashSet(Of String)(IO.Directory.GetFiles(Setting("StandInLog")))
        Semeia(91111)
        Semeia(91112, 912)
        worker.Processa()
        Assert.Equal(4, CInt(Campo("Status", 91112)))
        Dim tokens = IO.Directory.GetFiles(Setting("StandInLog")).Where(Function(f) Not antes.Contains(f)).Select(Function(f) IO.File.ReadAllText(f)).Where(Function(t) t.Contains("/auth/token")).ToList()
        ' The trailing & keeps "cliente-911" from matching a longer client id; one token request
        ' is expected for each branch in the same pass.
        Assert.Contains(tokens, Function(t) t.Contains("client_id=cliente-911&"))
        Assert.Contains(tokens, Function(t) t.Contains("client_id=cliente-912&"))
    End Sub
End Class
