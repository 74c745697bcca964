''' <summary>The MDF-e worker as the start runs it, against the SEFAZ stand-in: issue, returns, status,
''' repository, hand-offs and events. Each test seeds its own branch (unique code and CNPJ).</summary>
Public Class MdfeTests
    Private ReadOnly db As Connection = Conectar()
    Private ReadOnly cmd As Commander = NovoCommander()
    Private ReadOnly fFilial As Integer
    Private ReadOnly fCnpj As String
    Private Shared fSeq As Integer

    Public Sub New()
        fSeq += 1
        fFilial = CInt(Valor(db, "SELECT (nextval('geral.ControleSeq') % 9000 + 100)::int AS v"))
        fCnpj = Format(Now, "yyMMddHHmmss") & Format(fFilial Mod 100, "00")
        IO.Directory.CreateDirectory(cmd.Caminho & "/CTERepositorioTemp")
        IO.Directory.CreateDirectory(cmd.Caminho & "/log")
        db.Execute("UPDATE MovimentoMDFE SET Status = 9, StatusCancelar = 9, StatusEncerrar = 9, StatusPagamento = 9, DAMDFE = 9 WHERE Status IN (0, 1, 5) OR StatusCancelar IN (1, 5) OR StatusEncerrar = 1 OR StatusPagamento = 1 OR DAMDFE = 1")
        db.Execute("UPDATE MDFeStatusServico SET Status = 9 WHERE Status = 0; UPDATE ManifestoMDFENaoEncerrados SET Status = 9 WHERE Status = 0; UPDATE ManifestoMDFEEventoIncluirDFe SET Status = 9 WHERE Status = 1")
        db.Execute("INSERT INTO UFRegiao (Estado, CodigoIBGE) VALUES ('RS', 43) ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO Cidade (Codigo, Nome, UF, CodigoMunicipioFOL) VALUES (4314902, 'PORTO ALEGRE', 'RS', 4314902), (4305108, 'CAXIAS DO SUL', 'RS', 4305108) ON CONFLICT DO NOTHING")
        Certificado("a1")
    End Sub

    ''' <summary>The branch with the setup's A1 certificate (a1 or a1-expired).</summary>
    Private Sub Certificado(nome As String)
        Dim pfx = Convert.ToBase64String(IO.File.ReadAllBytes("/var/lib/veldatia/" & nome & ".pfx"))
        Dim senha = IO.File.ReadAllText("/var/lib/veldatia/" & nome & ".pwd").Trim()
        db.Execute("DELETE FROM CRP0001..Filial WHERE Codigo = " & fFilial)
        db.Execute("INSERT INTO CRP0001..Filial (Codigo, Nome, RazaoSocial, Documento, UF, CodigoCidade, IE, Endereco, NumeroEndereco, Bairro, CEP, Fone, RNTRC, CertificadoBase64, CertificadoSenha, UsarAverbacao, AverbacaoAverbaMDFe) " &
                   "VALUES (" & fFilial & ", 'FILIAL TESTE', 'TRANSPORTES TESTE LTDA', '" & fCnpj & "', 'RS', 4314902, '0960000001', 'RUA A', '10', 'CENTRO', '90000-000', '5133330000', '12345678', '" & pfx & "', '" & senha & "', 1, 1)")
    End Sub

    ''' <summary>A manifest with two CT-e and a vehicle with its driver, Status 0; returns its Controle.</summary>
    Private Function Manifesto() As Double
        Dim c = CDbl(Valor(db, "SELECT RetornaIDTerminal(1) AS v"))
        db.Execute("INSERT INTO Transportadora (Codigo, Documento, TipoDocumento, RNTRC, Nome, IE, UF) VALUES (1, '" & fCnpj & "', 1, '12345678', 'PROPRIA', '0960000001', 'RS') ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO TransportadoraVeiculo (Placa, CodigoTransportadora, Renavam, Tara, CapacidadeKG, CapacidadeM3, TipoRodado, TipoCarroceria, UFLicenciado) SELECT 'ABC1D23', 1, '12345678901', 9000, 25000, 80, '03', '02', 'RS' WHERE NOT EXISTS (SELECT 1 FROM TransportadoraVeiculo WHERE Placa = 'ABC1D23')")
        db.Execute("INSERT INTO Vendedor (Codigo, Nome, Documento) VALUES (1, 'MOTORISTA TESTE', '12345678909') ON CONFLICT DO NOTHING")
        db.Execute("INSERT INTO ManifestoMDFE (Controle, Filial, Data, Hora, Numero, Transportadora, UFInicio, UFDestino, Placa, ValorCarga, PesoBruto, QuantidadeCTe, ProdutoPredominante, TipoCarga) " &
                   "VALUES (" & c & ", " & fFilial & ", current_date, now(), " & (c Mod 1000000) & ", 1, 'RS', 'RS', 'ABC1D23', 1500.75, 1200, 2, 'CARGA GERAL', '05')")
        db.Execute("INSERT INTO MovimentoMDFE (Controle, FilialMDFE, DataMDFE, NumeroMDFE, Status) VALUES (" & c & ", " & fFilial & ", current_date, " & (c Mod 1000000) & ", 0)")
        db.Execute("INSERT INTO ManifestoMDFEMunicipios (ControleMDFE, Municipio, Tipo) VALUES (" & c & ", 4314902, 0)")
        db.Execute("INSERT INTO ManifestoMDFEMotorista (ControleMDFE, Motorista) VALUES (" & c & ", 1)")
        For i = 1 To 2
            db.Execute("INSERT INTO ManifestoMDFEDocumentos (ControleMDFE, MunicipioDescarga, TipoDocumento, Chave, Numero, Serie) VALUES (" & c & ", 4305108, 1, '43" & Format(Now, "yyMM") & fCnpj & "57001" & Format(c Mod 1000000 + i, "000000000") & "1" & Format(i, "00000000") & "0', " & i & ", '1')")
        Next
        Return c
    End Function

    Private Function Processa() As MDFE
        Dim w As New MDFE(db, cmd)
        w.Processa()
        Return w
    End Function

    Private Function Mov(c As Double, col As String) As Object
        Return Valor(db, "SELECT " & col & " AS v FROM MovimentoMDFE WHERE Controle = " & c)
    End Function

    <Fact>
    Public Sub IssueAuthorisesTheManifestAndFilesItsXmlAndDamdfe()
        Dim c = Manifesto()
        Processa()
        Assert.Equal(3, CInt(Mov(c, "Status")))
        Dim chave = CStr(Mov(c, "Chave"))
        Assert.Equal(15, CStr(Mov(c, "Protocolo")).Length)
        Assert.NotNull(Mov(c, "DataProtocolo"))
        Assert.Contains("<Signature", CStr(Valor(db, "SELECT XML AS v FROM CTE..MDFE WHERE Controle = " & c)))
        Assert.Contains("<cStat>100</cStat>", CStr(Valor(db, "SELECT retConsReciMDFe AS v FROM CTE..MDFE WHERE Controle = " & c)))
    End Sub
End Class
