Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions

''' <summary>CIOT_eFrete through Processa, as the start runs it, against the eFrete stand-in: branch
''' 930 (LayoutCIOT 3) with its driver, owner, vehicle and parties; each test seeds its own operation.</summary>
Public Class CiotEfreteTests
    ''' <summary>
    ''' A new instance per test gives each test its own connection and Commander.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    Private ReadOnly cmd As Commander = NovoCommander()
    ''' <summary>
    ''' The files already in the StandInLog folder when the test starts are remembered, so Pedidos
    ''' sees only the requests logged during this test.
    ''' </summary>
    Private ReadOnly antes As New HashSet(Of String)(Directory.GetFiles(Setting("StandInLog")))

    Public Sub New()
        ' The branch's A1 (made by the setup) goes in as its certificate in PEM text, which survives Encoding.Default.
        Dim a1 As New X509Certificate2("/var/lib/veldatia/a1.pfx", File.ReadAllText("/var/lib/veldatia/a1.pwd").Trim())
        ' The PEM body is the DER bytes as one Base64 line between the two markers.
        Dim pem = "-----BEGIN CERTIFICATE-----" & vbLf & Convert.ToBase64String(a1.RawData) & vbLf & "-----END CERTIFICATE-----"
        ' Child rows are removed before MovimentoCIOT because their subqueries find branch 930's
        ' Controles through it; deleting it first would leave them behind, and the Arquivo range
        ' covers the Controles these tests seed.
        db.Execute("DELETE FROM crp0001.Filial WHERE Codigo = 930; DELETE FROM UFRegiao WHERE Estado = 'MT'; DELETE FROM Cidade WHERE Codigo = 930;" &
            "DELETE FROM Vendedor WHERE Codigo = 930; DELETE FROM Transportadora WHERE Codigo = 930; DELETE FROM Forcli WHERE Codigo = 930;" &
            "DELETE FROM TransportadoraVeiculo WHERE Placa = 'EFR0A30'; DELETE FROM Telefone WHERE Codigo = 930;" &
            "DELETE FROM Arquivo WHERE Origem = 'CIOT' AND Controle BETWEEN 930000 AND 930099;" &
            "DELETE FROM CIOTNotasFiscais WHERE ControleCIOT IN (SELECT Controle FROM MovimentoCIOT WHERE FilialCIOT = 930);" &
            "DELETE FROM CIOTPagamentos WHERE ControleCIOT IN (SELECT Controle FROM MovimentoCIOT WHERE FilialCIOT = 930);" &
            "DELETE FROM MovimentoCIOTRetificar WHERE ControleCIOT IN (SELECT Controle FROM MovimentoCIOT WHERE FilialCIOT = 930);" &
            "DELETE FROM CIOTMovto WHERE Controle IN (SELECT Controle FROM MovimentoCIOT WHERE FilialCIOT = 930); DELETE FROM MovimentoCIOT WHERE FilialCIOT = 930")
        ' The PEM goes in as a bound parameter rather than pasted into the SQL; VersaoCIOT and
        ' LayoutCIOT 3 select this worker's layout.
        db.Execute("INSERT INTO crp0001.Filial (Codigo, Nome, Documento, UF, UsarCIOT, LayoutCIOT, AmbienteCIOT, VersaoCIOT, Certificado, CertificadoSenha)" &
            " VALUES (930, 'FILIAL EFRETE', '12.345.678/0001-95', 'MT', 1, 3, 2, '3.8', @pem, 'x')", New Dictionary(Of String, Object) From {{"pem", pem}})
        ' Driver, carrier, customer and city all share code 930, so one seeded operation can name
        ' 930 for every party; the vehicle is keyed by plate instead.
        db.Execute("INSERT INTO UFRegiao (Estado, CodigoIBGE) VALUES ('MT', 51); INSERT INTO Cidade (Codigo, Nome, UF, CodigoMunicipioFOL) VALUES (930, 'CUIABA', 'MT', 5103403);" &
            "INSERT INTO Vendedor (Codigo, Nome, Documento, Habilitacao, DataNascimento, Bairro, CEP, Endereco, NumeroEndereco, CodigoCidade)" &
            " VALUES (930, 'JOSE MOTORISTA', '123.456.789-09', '01234567890', '1980-05-17', 'CENTRO', '01001000', 'RUA A', '10', 930);" &
            "INSERT INTO Telefone (TabelaOrigem, Codigo, Tipo, DDD, Fone, DataAlt) VALUES ('Vendedor', 930, 'CELULAR', '11', '98765-4321', now());" &
            "INSERT INTO Transportadora (Codigo, RazaoSocial, Documento, RNTRC, Bairro, CEP, Endereco, NumeroEndereco, CodigoCidade)" &
            " VALUES (930, 'TRANSPORTES TESTE LTDA', '98.765.432/0001-10', '12345678', 'CENTRO', '01001000', 'RUA B', '20', 930);" &
            "INSERT INTO Forcli (Codigo, RazaoSocial, Documento, Bairro, CEP, Endereco, NumeroEndereco, CodigoCidade)" &
            " VALUES (930, 'CLIENTE TESTE SA', '11.222.333/0001-81', 'CENTRO', '01001000', 'RUA C', '30', 930);" &
            "INSERT INTO TransportadoraVeiculo (Placa, AnoFab, AnoMod, CapacidadeKg, CapacidadeM3, Chassi, Cor, Marca, Modelo, NumeroDeEixos, RNTC, Renavam, Tara, CodigoCidadeLicenciado)" &
            " VALUES ('EFR0A30', 2020, 2021, 30000, 90, '9BWZZZ377VT004251', 'BRANCA', 'VOLVO', 'FH 540', 3, '12345678', '00123456789', 8000, 930)")
        ' These inserts list only some columns, so their remaining text and number columns are
        ' blanked afterwards.
        For Each tabela In {"Vendedor", "Transportadora", "Forcli"}
            SemNulos(tabela, "Codigo = 930")
        Next
        SemNulos("TransportadoraVeiculo", "Placa = 'EFR0A30'")
    End Sub

    ''' <summary>The text and number columns a seed leaves out hold '' and 0, as the branch's own rows do
    ''' (other areas' sections may create these tables without defaults).</summary>
    Private Sub SemNulos(tabela As String, filtro As String)
        ' Only columns of the listed types in schema geral are touched, and the name is lowercased
        ' to match how the catalog stores unquoted names; dates and other types stay NULL.
        Dim rs As New Recordset
        rs.Open("SELECT column_name AS c, data_type AS t FROM information_schema.columns WHERE table_schema = 'geral' AND table_name = @t" &
                " AND data_type IN ('text', 'numeric', 'integer', 'smallint', 'double precision')", db, parametros:=New Dictionary(Of String, Object) From {{"t", LCase(tabela)}})
        Do While Not rs.EOF
            ' For a text column c of Forcli this runs UPDATE Forcli SET c = '' WHERE c IS NULL AND
            ' Codigo = 930, so only NULLs in the filtered rows change.
            db.Execute("UPDATE " & tabela & " SET " & rs("c") & " = " & If(rs("t") = "text", "''", "0") & " WHERE " & rs("c") & " IS NULL AND " & filtro)
            rs.MoveNext()
        Loop
    End Sub

    ''' <summary>A MovimentoCIOT row (Status 0) of branch 930 and its CIOTMovto, every party 930.</summary>
    Private Sub Semeia(controle As Double, tipo As String, Optional statusEncerrar As Integer = 0)
        ' @c fills both Controle and Codigo; @t sets TipoViagem, and @e lets a test request the
        ' close in the same pass.
        db.Execute("INSERT INTO MovimentoCIOT (Controle, FilialCIOT, Status, StatusEncerrar, MensagemErro) VALUES (@c, 930, 0, @e, '');" &
            "INSERT INTO CIOTMovto (Controle, Codigo, TipoViagem, DataInicioViagem, DataFimViagem, CodigoNCMNaturezaCarga, PesoCarga, DocumentoViagem," &
            " CodigoMunicipioOrigem, CodigoMunicipioDestino, TotalOperacao, TotalViagem, Motorista, Contratado, Contratante, Subcontratante, Consignatario," &
            " TomadorServico, Destinatario, ResponsavelPagamento, Placa1, QuantidadeSaques, QuantidadeTransferencias, TipoPagamento, EmissaoGratuita)" &
            " VALUES (@c, @c, @t, '2026-12-16 08:00', '2026-12-18 18:00', '10059010', 25000, 'CTE-1', 930, 930, 5000, 5000, 930, 930, 930, 930, 930, 930, 930," &
            " 'Contratante', 'EFR0A30', 1, 1, 'eFRETE', 'Não')", New Dictionary(Of String, Object) From {{"c", controle}, {"e", statusEncerrar}, {"t", tipo}})
        ' The CIOTMovto columns the insert leaves out are then set to '' or 0.
        SemNulos("CIOTMovto", "Controle = " & controle)
    End Sub

    Private Sub Processa()
        ' A new CIOT_eFrete is built for each call on the shared connection and Commander.
        Dim worker As New CIOT_eFrete(db, cmd)
        worker.Processa()
    End Sub

    ''' <summary>The request bodies the stand-in logged since the test began for the eFrete operation.</summary>
    Private Function Pedidos(operacao As String) As List(Of String)
        ' Log files from before the test are skipped; the rest are sorted by name, read, and kept
        ' only when the body contains the operation path followed by a quote, so "/Gravar\""
        ' cannot match a longer path.
        Return Directory.GetFiles(Setting("StandInLog"), "*efrete.com.txt").Where(Function(f) Not antes.Contains(f)).OrderBy(Function(f) f) _
            .Select(Function(f) File.ReadAllText(f)).Where(Function(t) t.Contains("/" & operacao & """")).ToList()
    End Function

    Private Function Campo(controle As Double, coluna As String, Optional tabela As String = "MovimentoCIOT") As Object
        ' The Controle is pasted into the query, and the column is aliased as v for Valor.
        Return Valor(db, "SELECT " & coluna & " AS v FROM " & tabela & " WHERE Controle = " & controle)
    End Function

    <Fact>
    Public Sub StandardOperationIsIssuedWithEachInvoiceAndPaymentItsOwnAndClosed()
        ' StatusEncerrar 1 asks the same pass to close the operation once it has been issued.
        Semeia(930010, "Padrão", 1)
        ' Two invoices use the two tolerance types (1 as a percentage, 50 as an absolute value),
        ' and two payments go to banks 001 and 341.
        db.Execute("INSERT INTO CIOTNotasFiscais (ControleCIOT, Numero, Serie, Data, ValorTotal, CodigoNCMNaturezaCarga, QuantidadeDaMercadoriaNoEmbarque, ToleranciaDePerdaDeMercadoriaTipo, ToleranciaDePerdaDeMercadoriaValor)" &
            " VALUES (930010, 1, '1', '2026-12-15', 1000, '10059010', 12000, 'Porcentagem', 1), (930010, 2, '1', '2026-12-15', 2000, '10059010', 13000, 'Valor Absoluto', 50);" &
            "INSERT INTO CIOTPagamentos (ControleCIOT, Codigo, DataDeLiberacao, Valor, TipoPagamento, Categoria, InstituicaoBancaria, Agencia, Conta)" &
            " VALUES (930010, 'P1', '2026-12-16', 2000, 'Transferência Bancária', 'Adiantamento', '001', '1234', '5678-9'), (930010, 'P2', '2026-12-20', 3000, 'Transferência Bancária', 'Quitação', '341', '4321', '9876-5')")
        SemNulos("CIOTNotasFiscais", "ControleCIOT = 930010")
        SemNulos("CIOTPagamentos", "ControleCIOT = 930010")
        ' Carrier 930 and customer 930 get different area codes, 65 and 21, so the parties' phones
        ' show which table each one came from.
        db.Execute("INSERT INTO Telefone (TabelaOrigem, Codigo, Tipo, DDD, Fone, DataAlt) VALUES ('Transportadora', 930, 'CELULAR', '65', '99999-0001', now()), ('Forcli', 930, 'CELULAR', '21', '98888-0002', now())")

        Processa()

        For Each registro In {"motoristas/Gravar", "proprietarios/Gravar", "veiculos/Gravar"}
            ' Each registration (driver, owner, vehicle) must be sent exactly once and be answered
            ' as a success.
            Assert.Contains("<Sucesso xmlns=""http://schemas.ipc.adm.br/efrete/objects"">true", Pedidos(registro).Single())
        Next
        Dim emissao = Pedidos("AdicionarOperacaoTransporte").Single()
        Dim ciot = CStr(Campo(930010, "CIOT"))
        Assert.Contains("<CodigoIdentificacaoOperacao>" & ciot & "<", emissao)
        Assert.NotEmpty(CStr(Campo(930010, "Protocolo")))
        ' The tolerance values appear in invoice order, one for each invoice.
        Assert.Equal({"1", "50"}, Regex.Matches(emissao, "<ToleranciaDePerdaDeMercadoria[^>]*>.*?<Valor>([^<]*)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Assert.Equal({"001", "341"}, Regex.Matches(emissao, "<InstituicaoBancaria>([^<]*)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        ' Contratante and Subcontratante are carriers: their phones are the carrier's, not those of the customer with the same code.
        Assert.Equal({"21", "65", "65", "21", "21"}, Regex.Matches(emissao, "<(?:Destinatario|Contratante|Subcontratante|Consignatario|TomadorServico)>.*?<DDD[^>]*>([^<]*)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        ' Issued (3), its PDF fetched (4), then closed: Status back to 3 for the closed operation's PDF.
        Assert.Contains("<CodigoIdentificacaoOperacao>" & ciot & "<", Pedidos("EncerrarOperacaoTransporte").Single())
        ' The close ends at 4 with its own protocol.
        Assert.Equal(4, CInt(Campo(930010, "StatusEncerrar")))
        Assert.NotEmpty(CStr(Campo(930010, "ProtocoloEncerrar")))
        ' After the close, Status is 3 again, as the comment above explains.
        Assert.Equal(3, CInt(Campo(930010, "Status")))
    End Sub

    <Fact>
    Public Sub TacAgregadoIsIssuedGetsItsTripAndReachesItsPdf()
        ' No close is requested here, so the pass ends once the PDF has been fetched.
        Semeia(930020, "TAC Agregado")

        Processa()

        Dim ciot = CStr(Campo(930020, "CIOT"))
        ' "TAC Agregado" goes out as TAC_Agregado.
        Assert.Contains("<TipoViagem>TAC_Agregado<", Pedidos("AdicionarOperacaoTransporte").Single())
        ' This trip type also gets exactly one AdicionarViagem for the new CIOT, with one trip.
        Dim viagem = Pedidos("AdicionarViagem").Single()
        Assert.Contains("<CodigoIdentificacaoOperacao>" & ciot & "<", viagem)
        Assert.Contains("<QuantidadeViagens>1<", viagem)
        Assert.Equal(4, CInt(Campo(930020, "Status")))
        ' The PDF is recorded in Arquivo under Origem CIOT; the path ends in
        ' branch_Controle_CIOT.pdf, and the file must start with the PDF signature.
        Dim pdf = CStr(Valor(db, "SELECT Arquivo AS v FROM Arquivo WHERE Origem = 'CIOT' AND Controle = 930020"))
        Assert.EndsWith("930_930020_" & ciot & ".pdf", pdf)
        Assert.Equal("%PDF-", Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf), 0, 5))
    End Sub

    <Fact>
    Public Sub RectificationOfAFleetOperationGetsItsDate()
        Semeia(930030, "Frota")
        ' The rectification 930031 points at operation 930030 and is pending with Status 1; its
        ' weight and NCM differ from the seed.
        db.Execute("INSERT INTO MovimentoCIOTRetificar (Controle, ControleCIOT, Status, Sequencia, DataInicioViagem, DataFimViagem, Placa1, CodigoNCMNaturezaCarga," &
            " CodigoMunicipioOrigem, CodigoMunicipioDestino, PesoCarga) VALUES (930031, 930030, 1, 1, '2026-12-16 08:00', '2026-12-19 12:00', 'EFR0A30', 1201, 930, 930, 27000)")
        SemNulos("MovimentoCIOTRetificar", "Controle = 930031")

        Processa()

        Dim retificacao = Pedidos("RetificarOperacaoTransporte").Single()
        Assert.Contains("<PesoCarga>27000</PesoCarga>", retificacao)
        Assert.Contains("<CodigoNCMNaturezaCarga>1201</CodigoNCMNaturezaCarga>", retificacao)
        ' A done rectification ends at 3 and is dated with the day of the pass.
        Assert.Equal(3, CInt(Campo(930031, "Status", "MovimentoCIOTRetificar")))
        Assert.Equal(Today, CDate(Campo(930031, "DataRetificacao", "MovimentoCIOTRetificar")).Date)
    End Sub

    <Fact>
    Public Sub RefusalFromTheServiceIsRecordedOnTheRow()
        ' The request for this trip type is still sent and answered false; the refusal puts Status
        ' 2 and the service's message on the row.
        Semeia(930040, "Bitrem")

        Processa()

        Assert.Contains("<Sucesso xmlns=""http://schemas.ipc.adm.br/efrete/objects"">false", Pedidos("AdicionarOperacaoTransporte").Single())
        Assert.Equal(2, CInt(Campo(930040, "Status")))
        Assert.Contains("Tipo de viagem inválido: Indefinido", CStr(Campo(930040, "MensagemErro")))
        ' A refused operation gets no CIOT code.
        Assert.True(IsDBNull(Campo(930040, "CIOT")))
    End Sub
End Class
