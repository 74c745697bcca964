''' <summary>Delivery proofs and failed deliveries: ComprovanteEntrega's Processa sends the NF-e and CT-e
''' events of the rows seeded here to the stand-in and writes its answers back.</summary>
Public Class ComprovanteTests
    ''' <summary>
    ''' Shared by every test instance: one connection, one Commander, and the directory whose files
    ''' hold each request the service received, which Enviados reads.
    ''' </summary>
    Private Shared ReadOnly db As Connection = Conectar(), cmd As Commander = NovoCommander(), Log = Setting("StandInLog")
    Private Const Filial = 7001, A1 = "/var/lib/veldatia/a1"
    Private Shared ReadOnly Sorteio As New Random

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test: it empties the
    ''' proof table and rewrites the branch, the RS region row and the two status settings, which
    ''' also undoes the UF change made by the MG cancel test.
    ''' </summary>
    Public Sub New()
        db.Execute("DELETE FROM MovimentoComprovanteEntrega")
        ' The branch row carries the A1 certificate bytes as Base64 and the password read from the
        ' file beside it, with both environment fields set to 2.
        Grava("crp0001.Filial", "Codigo", Filial, {"Codigo", Filial, "Documento", "12.345.678/0001-95", "TipoDocumento", 1, "HorarioVerao", 0, "FusoHorario", "",
            "AmbienteNFE", 2, "AmbienteCTE", 2, "VersaoCTE", "4.00", "UF", "RS", "Certificado", "", "CertificadoBase64", Convert.ToBase64String(IO.File.ReadAllBytes(A1 & ".pfx")),
            "CertificadoSenha", IO.File.ReadAllText(A1 & ".pwd").Trim, "CertificadoA3", "", "CertificadoA3Senha", ""})
        ' CodigoIBGE 43 matches the first two digits NovaChave puts in every key, and the 43 that
        ' the protocol assertions require.
        Grava("UFRegiao", "Estado", "'RS'", {"Estado", "RS", "CodigoIBGE", 43})
        ' The NF-e and CT-e proof tests expect the order to reach 7 and the bill of lading to
        ' reach 9, the two values seeded here.
        Grava("ConfigRelatorio", "Chave", "'CEImpressaoStatusNFeAlterarAposCE'", {"Chave", "CEImpressaoStatusNFeAlterarAposCE", "Dado", "7"})
        Grava("ConfigRelatorio", "Chave", "'CEImpressaoStatusCTeAlterarAposCE'", {"Chave", "CEImpressaoStatusCTeAlterarAposCE", "Dado", "9"})
    End Sub

    ' Deletes the row with that key and inserts the name/value pairs.
    Private Sub Grava(tabela As String, chave As String, valor As Object, campos As Object())
        ' The key value is spliced in raw, so text keys must arrive already quoted, as in "'RS'";
        ' deleting first lets a test reseed a key it used before.
        db.Execute("DELETE FROM " & tabela & " WHERE " & chave & " = " & valor)
        Dim rs As New Recordset
        ' campos alternates names and values, so an odd length throws on campos(i + 1).
        For i = 0 To campos.Length - 1 Step 2
            rs.Add(campos(i), campos(i + 1))
        Next
        db.Execute("INSERT INTO " & tabela & " " & rs.Insert())
    End Sub

    ' A new access key of the model (55 NF-e, 57 CT-e) with its check digit; bDigitoErrado spoils it.
    Private Shared Function NovaChave(modelo As String, Optional bDigitoErrado As Boolean = False) As String
        ' Parts: UF 43, year and month, the branch document's 14 digits, model, series 001, nine
        ' random digits (Next excludes its upper bound), a 1, and eight random digits, which makes
        ' 43 characters before the check digit.
        Dim c = "43" & Format(Now, "yyMM") & "12345678000195" & modelo & "001" & Sorteio.Next(100000000, 999999999) & "1" & Sorteio.Next(10000000, 99999999)
        Dim soma = 0
        ' Modulo 11 with weights 2 to 9 repeating from the rightmost digit: i = 0 weighs c(42) by
        ' 2, i = 7 weighs c(35) by 9, and i = 8 starts again at 2.
        For i = 0 To 42
            soma += Val(c(42 - i)) * (2 + i Mod 8)
        Next
        ' A remainder of 0 or 1 gives 11 or 10, and both become 0; a remainder of 4 gives 7.
        Dim dv = If(11 - soma Mod 11 >= 10, 0, 11 - soma Mod 11)
        ' (dv + 1) Mod 10 always differs from dv because dv lies in 0 to 9; for example, a dv of 9
        ' becomes 0.
        Return c & If(bDigitoErrado, (dv + 1) Mod 10, dv)
    End Function

    ''' <summary>
    ''' Inserts one pending proof row for the branch with sequence 1, StatusEvento 1 and
    ''' StatusCancelar 0. Extra name/value pairs are appended after the defaults, and tests pass
    ''' listed columns such as Latitude or StatusEvento again to seed other values.
    ''' </summary>
    Private Function Semeia(origem As String, chave As String, ParamArray extra As Object()) As Guid
        Dim g = Guid.NewGuid
        Grava("MovimentoComprovanteEntrega", "Guid", "'" & g.ToString & "'", New Object() {"Guid", g.ToString, "Filial", Filial, "Origem", origem, "ChaveEvento", chave, "SequenciaEvento", 1,
            "DataEvento", Now, "DataHoraEntrega", Now.AddHours(-1), "DocRecebedor", "12345678909", "NomeRecebedor", "Maria Recebedora", "Latitude", "-30.0277", "Longitude", "-51.2287",
            "ImagemBase64", "aW1hZ2Vt", "nTentativa", 1, "tpMotivo", 1, "xJustMotivo", "", "OperadorInclusao", 5, "StatusEvento", 1, "StatusCancelar", 0}.Concat(extra).ToArray)
        Return g
    End Function

    Private Function Campo(g As Guid, coluna As String) As Object
        Return Valor(db, "SELECT " & coluna & " AS v FROM MovimentoComprovanteEntrega WHERE Guid = '" & g.ToString & "'")
    End Function

    ' Requests the stand-in received for this event of this key.
    Private Function Enviados(tpEvento As String, chave As String) As String()
        ' Each log file holds a request followed by its reply after the "=== reply" marker, and
        ' only the request part is searched. The random key keeps requests from other tests and
        ' earlier runs out of the count.
        Return IO.Directory.GetFiles(Log).Select(Function(f) IO.File.ReadAllText(f).Split({"=== reply"}, StringSplitOptions.None)(0)) _
            .Where(Function(t) t.Contains("<tpEvento>" & tpEvento & "</tpEvento>") AndAlso t.Contains(chave)).ToArray
    End Function

    ' Seeds the documents of the origin and a row to send, runs Processa, and checks the protocol it got.
    Private Function Prova(origem As String, tpEvento As String, ByRef chave As String, ByRef controle As Double, ParamArray extra As Object()) As Guid
        ' Origins starting with NFe, NFeInsu included, get model 55; every other origin gets 57.
        chave = NovaChave(If(origem.StartsWith("NFe"), "55", "57"))
        controle = Sorteio.Next(1, 1000000000)
        ' Only the exact origin NFe seeds an invoice and its order, so NFeInsu runs with no
        ' invoice row. CTe and CTeInsu both seed the CT-e, its bill of lading and one linked NF-e
        ' key.
        If origem = "NFe" Then
            Grava("MovimentoNFE", "Chave", "'" & chave & "'", {"Controle", controle, "Chave", chave, "Status", 1})
            Grava("Movimento", "Controle", controle, {"Controle", controle, "StatusPedido", 1})
        ElseIf origem.StartsWith("CTe") Then
            Grava("MovimentoCTE", "Chave", "'" & chave & "'", {"Controle", controle, "Chave", chave, "Status", 1, "Protocolo", "143260000012345"})
            Grava("ConhecimentoE", "Controle", controle, {"Controle", controle, "StatusConhecimento", 1})
            ' This NF-e key is what the CT-e proof test expects inside infEntrega/chNFe.
            Grava("ConhecimentoNF", "ControleCTE", controle, {"ControleCTE", controle, "Chave", NovaChave("55")})
        End If
        Dim g = Semeia(origem, chave, extra)
        ' Processa receives only the connection and Commander, not the row, so it finds the row in
        ' the table, which the constructor empties before each test.
        Call New ComprovanteEntrega(db, cmd).Processa()
        Assert.Equal(3, CInt(Campo(g, "StatusEvento")))
        Assert.Matches("^43\d{13}$", Campo(g, "ProtocoloEvento"))
        Assert.False(IsDBNull(Campo(g, "DataProtocoloEvento")))
        ' Exactly one request with this event type and key must reach the service, so a resend
        ' fails here.
        Assert.Single(Enviados(tpEvento, chave))
        Return g
    End Function

    ' Asks to cancel the accepted event of the row, runs Processa, and checks the protocol and the images.
    Private Sub Cancela(g As Guid, chave As String, tpEvento As String)
        ' The image sits under cmd.Caminho in Arquivo/MovimentoComprovanteEntrega, named by the
        ' row's Guid, and is listed in Arquivo under the access key; both the file and the listing
        ' must be gone after the cancel.
        Dim nome = g.ToString & ".jpg", imagem = IO.Path.Combine(cmd.Caminho, "Arquivo", "MovimentoComprovanteEntrega", nome)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(imagem))
        IO.File.WriteAllText(imagem, "jpg")
        Grava("Arquivo", "Chave", "'" & chave & "'", {"Controle", Sorteio.Next(1, 1000000000), "Origem", "MovimentoComprovanteEntrega", "Chave", chave, "Arquivo", nome})
        ' StatusCancelar 1 marks the accepted row for cancelling, and the test expects 4 once the
        ' cancel is accepted.
        db.Execute("UPDATE MovimentoComprovanteEntrega SET StatusCancelar = 1 WHERE Guid = '" & g.ToString & "'")
        Call New ComprovanteEntrega(db, cmd).Processa()
        Assert.Equal(4, CInt(Campo(g, "StatusCancelar")))
        Assert.Matches("^43\d{13}$", Campo(g, "ProtocoloCancelar"))
        ' The cancel must carry its own protocol rather than reuse the event's.
        Assert.NotEqual(Campo(g, "ProtocoloEvento"), Campo(g, "ProtocoloCancelar"))
        Assert.False(IsDBNull(Campo(g, "DataReciboCancelar")))
        Assert.Contains("<retEvento", Campo(g, "XMLDistribuicaoCancelamento"))
        Assert.Single(Enviados(tpEvento, chave))
        Assert.Equal(0, CInt(Valor(db, "SELECT COUNT(*) AS v FROM Arquivo WHERE Chave = '" & chave & "'")))
        Assert.False(IO.File.Exists(imagem))
    End Sub

    <Fact>
    Public Sub ComprovanteNFe110130MudaOStatusDoPedido()
        Dim chave = "", controle = 0.0
        ' Latitude "-30" must be sent with six decimals and stored back in the same form.
        Dim g = Prova("NFe", "110130", chave, controle, "Latitude", "-30")
        Assert.Contains("<latGPS>-30.000000</latGPS>", Enviados("110130", chave)(0))
        Assert.Equal("-30.000000", Campo(g, "Latitude"))
        ' The 7 comes from the constructor's NF-e setting and operator 5 from the row's
        ' OperadorInclusao; controle is the order that Prova seeded.
        Assert.Equal(7, CInt(Valor(db, "SELECT StatusPedido AS v FROM Movimento WHERE Controle = " & controle)))
        Assert.Equal(7, CInt(Valor(db, "SELECT NovoStatus AS v FROM HistoricoPedido WHERE Operador = 5 AND ControleNota = " & controle)))
    End Sub

    <Fact>
    Public Sub ComprovanteSemGpsComEComercialNoRecebedor()
        Dim chave = "", controle = 0.0
        ' Nothing leaves both coordinates null, and the ampersand in the receiver name must be
        ' escaped in the XML.
        Prova("NFe", "110130", chave, controle, "Latitude", Nothing, "Longitude", Nothing, "NomeRecebedor", "Silva & Filhos")
        Assert.Contains("<xNome>Silva &amp; Filhos</xNome>", Enviados("110130", chave)(0))
        ' This second Prova overwrites chave and controle, so the next check reads the CT-e key.
        Prova("CTe", "110180", chave, controle, "Latitude", Nothing, "Longitude", Nothing, "NomeRecebedor", "Silva & Filhos")
        Assert.Contains("<xNome>Silva &amp; Filhos</xNome>", Enviados("110180", chave)(0))
    End Sub

    <Fact>
    Public Sub CancelamentoComprovanteNFe110131()
        Dim chave = "", controle = 0.0
        Cancela(Prova("NFe", "110130", chave, controle), chave, "110131")
    End Sub

    <Fact>
    Public Sub ComprovanteCTe110180MudaOStatusDoConhecimento()
        Dim chave = "", controle = 0.0
        Prova("CTe", "110180", chave, controle)
        ' 9 is the value of the constructor's CT-e status setting.
        Assert.Equal(9, CInt(Valor(db, "SELECT StatusConhecimento AS v FROM ConhecimentoE WHERE Controle = " & controle)))
        Assert.Equal(9, CInt(Valor(db, "SELECT NovoStatus AS v FROM HistoricoPedido WHERE Operador = 5 AND ControleNota = " & controle)))
        Assert.Contains("<infEntrega><chNFe>", Enviados("110180", chave)(0))
    End Sub

    <Fact>
    Public Sub CancelamentoComprovanteCTe110181()
        Dim chave = "", controle = 0.0
        Cancela(Prova("CTe", "110180", chave, controle), chave, "110181")
    End Sub

    <Fact>
    Public Sub InsucessoNFe110192()
        Dim chave = "", controle = 0.0
        ' NFeInsu seeds no invoice row, and the event must still be accepted.
        Prova("NFeInsu", "110192", chave, controle)
    End Sub

    <Fact>
    Public Sub CancelamentoInsucessoNFe110193()
        Dim chave = "", controle = 0.0
        Cancela(Prova("NFeInsu", "110192", chave, controle), chave, "110193")
    End Sub

    <Fact>
    Public Sub InsucessoCTe110190()
        Dim chave = "", controle = 0.0
        Prova("CTeInsu", "110190", chave, controle)
    End Sub

    <Fact>
    Public Sub CancelamentoInsucessoCTe110191()
        Dim chave = "", controle = 0.0
        Cancela(Prova("CTeInsu", "110190", chave, controle), chave, "110191")
    End Sub

    <Fact>
    Public Sub RepeticaoRespondida573FicaAceitaSemNovoProtocolo()
        Dim chave = "", controle = 0.0
        ' Prova gets the first row accepted. The second row for the same key then goes through a
        ' fresh Processa and must end in status 3 with no protocol and 573 in its message.
        Prova("NFe", "110130", chave, controle)
        Dim g = Semeia("NFe", chave)
        Call New ComprovanteEntrega(db, cmd).Processa()
        Assert.Equal(3, CInt(Campo(g, "StatusEvento")))
        Assert.True(IsDBNull(Campo(g, "ProtocoloEvento")))
        Assert.Contains("573", Campo(g, "MensagemErroEvento"))
    End Sub

    <Fact>
    Public Sub RejeicaoDaChaveDeixaOEventoEmErro()
        ' The spoiled check digit must leave the row in status 2, with 236 in the message and no
        ' protocol.
        Dim chave = NovaChave("55", True)
        Grava("MovimentoNFE", "Chave", "'" & chave & "'", {"Controle", Sorteio.Next(1, 1000000000), "Chave", chave, "Status", 1})
        Dim g = Semeia("NFe", chave)
        Call New ComprovanteEntrega(db, cmd).Processa()
        Assert.Equal(2, CInt(Campo(g, "StatusEvento")))
        Assert.True(IsDBNull(Campo(g, "ProtocoloEvento")))
        Assert.Contains("236", Campo(g, "MensagemErroEvento"))
    End Sub

    <Fact>
    Public Sub CancelamentoDeComprovanteCTeSemLinkNaUFNaoViraInsucesso()
        ' The branch moves to MG for this test only, because the constructor rewrites it as RS
        ' before the next test.
        Grava("UFRegiao", "Estado", "'MG'", {"Estado", "MG", "CodigoIBGE", 31})
        db.Execute("UPDATE crp0001.Filial SET UF = 'MG' WHERE Codigo = " & Filial)
        Dim chave = NovaChave("57")
        Grava("MovimentoCTE", "Chave", "'" & chave & "'", {"Controle", Sorteio.Next(1, 1000000000), "Chave", chave, "Status", 1, "Protocolo", "131260000012345"})
        ' The row is seeded as already accepted and marked for cancelling. The cancel must end in
        ' status 2, and no 110191 request may be sent.
        Dim g = Semeia("CTe", chave, "StatusEvento", 3, "StatusCancelar", 1, "tpAmb", 2, "ProtocoloEvento", "431260000099999")
        Call New ComprovanteEntrega(db, cmd).Processa()
        Assert.Equal(3, CInt(Campo(g, "StatusEvento")))
        Assert.Equal(2, CInt(Campo(g, "StatusCancelar")))
        Assert.Empty(Enviados("110191", chave))
    End Sub

    <Fact>
    Public Sub CancelamentoSemComprovanteFicaEmErro()
        ' No document or image row exists for this key, so cancelling the seeded accepted row must
        ' end in status 2, with no cancel protocol and 494 in the message.
        Dim chave = NovaChave("55")
        Dim g = Semeia("NFe", chave, "StatusEvento", 3, "StatusCancelar", 1, "tpAmb", 2, "ProtocoloEvento", "143260000099999")
        Call New ComprovanteEntrega(db, cmd).Processa()
        Assert.Equal(2, CInt(Campo(g, "StatusCancelar")))
        Assert.True(IsDBNull(Campo(g, "ProtocoloCancelar")))
        Assert.Contains("494", Campo(g, "MensagemErroEvento"))
    End Sub
End Class
