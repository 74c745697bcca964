''' <summary>Insurance registration (AverbaATeM): each pending TransportadoraAverbacao row goes to the ATeM
''' stand-in and gets status 3 with the insurer's protocol, or status 2 with the reply's errors.</summary>
Public Class AverbacaoTests
    ''' <summary>
    ''' Namespaces of the fiscal XML stored for the CT-e, NF-e and MDF-e documents. The request
    ''' assertions look for the document XML that the processor rebuilds, so they repeat the same
    ''' namespace, escaped.
    ''' </summary>
    Private Const NsCTe = "http://www.portalfiscal.inf.br/cte", NsNFe = "http://www.portalfiscal.inf.br/nfe", NsMDFe = "http://www.portalfiscal.inf.br/mdfe"
    ''' <summary>
    ''' xUnit creates a new instance of the class for each Fact, so each test opens its own
    ''' connection and Commander. Neither is shared between tests.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    Private ReadOnly cmd As Commander = NovoCommander()

    ''' <summary>A branch that registers with the insurer, with its flags, and no rows of earlier runs.</summary>
    Private Sub Filial(codigo As Integer, senha As String, Optional cte As Integer = 1, Optional mdfe As Integer = 0, Optional nfe As Integer = 0, Optional oc As Integer = 0)
        ' Clearing the branch and every registration row of the branch first lets a test be rerun
        ' against the same database. Each test uses its own branch code, from 881 to 887, so tests
        ' don't remove each other's rows.
        db.Execute("DELETE FROM crp0001.Filial WHERE Codigo = " & codigo)
        db.Execute("DELETE FROM TransportadoraAverbacao WHERE Filial = " & codigo)
        ' The branch code also fills CodigoCidade, the user ('averba' & code) and the insurer code
        ' ('ATM' & code). For example, branch 882 gets user averba882 and code ATM882. The last
        ' four flags choose which document types the branch registers; by default only CT-e.
        db.Execute(String.Format("INSERT INTO crp0001.Filial (Codigo, Nome, Documento, UF, CodigoCidade, AmbienteCTE, UsarAverbacao, AverbacaoUsuario, AverbacaoSenha, AverbacaoCodigo, " &
            "AverbacaoAverbaCTe, AverbacaoAverbaMDFe, AverbacaoAverbaNFeCargaPropria, AverbacaoAverbaOrdemColeta) VALUES ({0}, 'FILIAL {0}', '12.345.678/0001-95', 'SP', {0}, 2, 1, 'averba{0}', '{1}', 'ATM{0}', {2}, {3}, {4}, {5})",
            codigo, senha, cte, mdfe, nfe, oc))
    End Sub

    ''' <summary>
    ''' Inserts one pending registration row. Controle is the row's own key, and ControleOrigem is
    ''' the Controle of the source document. The seeded protocol is 'PROTOCOLO-' &amp; origem, so
    ''' Linha(884102, 884002, …) stores PROTOCOLO-884002. guid goes into the SQL as written, so
    ''' callers pass NULL or a literal that already has its quotes.
    ''' </summary>
    Private Sub Linha(controle As Double, origem As Double, tipo As String, filial As Integer, chave As String, status As Integer, Optional cancelar As Integer = 0, Optional encerrar As Integer = 0, Optional guid As String = "NULL")
        db.Execute(String.Format("INSERT INTO TransportadoraAverbacao (Controle, ControleOrigem, DocumentoTipo, Filial, Chave, Status, StatusCancelar, StatusEncerrar, GUIDFilialAverbacao, AverbacaoProtocolo) " &
            "VALUES ({0}, {1}, '{2}', {3}, '{4}', {5}, {6}, {7}, {8}, 'PROTOCOLO-{1}')", controle, origem, tipo, filial, chave, status, cancelar, encerrar, guid))
    End Sub

    ''' <summary>
    ''' colunas alternates column name and value: even positions are names and odd positions are
    ''' values, with quotes doubled. For example, Documento("MovimentoCTE", 881001, "Versao",
    ''' "4.00") runs INSERT INTO MovimentoCTE (Controle, Versao) VALUES (881001, '4.00'). Arguments
    ''' must come in pairs, or the column and value counts differ. The existing row with that
    ''' Controle is deleted first.
    ''' </summary>
    Private Sub Documento(tabela As String, controle As Double, ParamArray colunas() As String)
        db.Execute("DELETE FROM " & tabela & " WHERE Controle = " & controle)
        db.Execute("INSERT INTO " & tabela & " (Controle" & String.Concat(colunas.Where(Function(c, i) i Mod 2 = 0).Select(Function(c) ", " & c)) & ") VALUES (" & controle &
                   String.Concat(colunas.Where(Function(c, i) i Mod 2 = 1).Select(Function(v) ", '" & v.Replace("'", "''") & "'")) & ")")
    End Sub

    ''' <summary>
    ''' Reads one column of the registration row with that Controle. Callers convert the Object with
    ''' CInt or CStr, or test it with IsDBNull.
    ''' </summary>
    Private Function Coluna(controle As Double, nome As String) As Object
        Return Valor(db, "SELECT " & nome & " AS v FROM TransportadoraAverbacao WHERE Controle = " & controle)
    End Function

    Private Sub Processa()
        ' VB can't start a statement with New, hence Call. Each call builds a new AverbaATeM and
        ' runs exactly one pass. The test with pending actions on the same row depends on that.
        Call New AverbaATeM(cmd, db).Processa()
    End Sub

    ''' <summary>The requests the stand-in logged that contain the text.</summary>
    Public Shared Function Pedidos(texto As String) As String()
        ' Reads every .txt file in the StandInLog folder, sorted by file name, and keeps those
        ' whose text contains the argument. Files from earlier runs stay in the folder and match
        ' too. Callers that take .Last() get the latest request only if file names sort in write
        ' order.
        Return IO.Directory.GetFiles(Setting("StandInLog"), "*.txt").OrderBy(Function(f) f).Select(Function(f) IO.File.ReadAllText(f)).Where(Function(t) t.Contains(texto)).ToArray()
    End Function

    <Fact>
    Public Sub CTeRegistradoECancelado()
        Dim chave = "35240512345678000195570010000881011000881010"
        Filial(881, "Senha881")
        ' The CT-e carries vTPrest 1500.75, and retConsSitCTe carries its authorization (cStat
        ' 100) with nProt. The cancellation event sits in xmlDistribuicaoCancelamento, which the
        ' cancel row needs.
        Documento("cte.CTE", 881001, "XML", "<CTe xmlns=""" & NsCTe & """><infCte Id=""CTe" & chave & """ versao=""4.00""><ide><mod>57</mod><nCT>88101</nCT></ide><vPrest><vTPrest>1500.75</vTPrest></vPrest></infCte></CTe>",
                  "retConsSitCTe", "<retConsSitCTe xmlns=""" & NsCTe & """ versao=""4.00""><protCTe versao=""4.00""><infProt><chCTe>" & chave & "</chCTe><cStat>100</cStat><nProt>135240000881001</nProt></infProt></protCTe></retConsSitCTe>",
                  "xmlDistribuicaoCancelamento", "<procEventoCTe xmlns=""" & NsCTe & """ versao=""4.00""><eventoCTe><infEvento><chCTe>" & chave & "</chCTe><tpEvento>110111</tpEvento></infEvento></eventoCTe></procEventoCTe>")
        Documento("MovimentoCTE", 881001, "Versao", "4.00")
        ' Two rows for the same document: 881101 waits for registration (Status 1), and 881102 is
        ' already registered (Status 3) with a cancellation pending.
        Linha(881101, 881001, "CT-e", 881, chave, 1)
        Linha(881102, 881001, "CT-e", 881, chave, 3, cancelar:=1)
        Processa()
        Assert.Equal(3, CInt(Coluna(881101, "Status")))
        Assert.Matches("^\d{20}$", Coluna(881101, "AverbacaoProtocolo"))
        Assert.NotNull(Coluna(881101, "AverbacaoData"))
        ' The XML holds 1500.75 with a point, but the stored insured value reads back as
        ' "1500,75", with a comma.
        Assert.Equal("1500,75", Valor(db, "SELECT SeguroValorAverbado AS v FROM TransportadoraAverbacaoDadosSeguro WHERE ControleAverbacao = 881101"))
        Assert.Equal(3, CInt(Coluna(881102, "StatusCancelar")))
        ' The cancellation writes its own insurance data row, keyed by the cancel row's Controle,
        ' with SeguroTpMov 2.
        Assert.Equal(2, CInt(Valor(db, "SELECT SeguroTpMov AS v FROM TransportadoraAverbacaoDadosSeguro WHERE ControleAverbacao = 881102")))
        Assert.NotEqual(Coluna(881101, "AverbacaoProtocolo"), Coluna(881102, "AverbacaoProtocoloCancelar"))
        ' The logged request holds the document escaped as text inside the SOAP body. The
        ' processor wrapped the CTe in a cteProc with the nProt taken from retConsSitCTe.
        Assert.Contains(Pedidos(chave), Function(t) t.Contains("urn:ATMWebSvr#averbaCTe") AndAlso t.Contains("&lt;cteProc versao=""4.00"" xmlns=""" & NsCTe & """&gt;") AndAlso t.Contains("&lt;nProt&gt;135240000881001&lt;/nProt&gt;"))
    End Sub

    <Fact>
    Public Sub MDFeDeclaradoCanceladoEEncerradoComAsCredenciaisDaLinha()
        Dim chave = "35240512345678000195580010000882011000882010", guid = "'8820aaaa-0000-0000-0000-000000000882'"
        ' The branch itself registers neither CT-e nor MDF-e. The MDF-e flag and the credentials
        ' come from the FilialAverbacao row that the registration rows name through
        ' GUIDFilialAverbacao.
        Filial(882, "Senha882", cte:=0, mdfe:=0)
        db.Execute("DELETE FROM crp0001.FilialAverbacao WHERE Filial = 882")
        ' The literal guid already includes its quotes, because both this INSERT and Linha place
        ' it into the SQL as it is.
        db.Execute("INSERT INTO crp0001.FilialAverbacao (GUID, Filial, AverbacaoAverbaMDFe, AverbacaoUsuario, AverbacaoSenha, AverbacaoCodigo) VALUES (" & guid & ", 882, 1, 'outra882', 'Outra882', 'ATMO882')")
        ' Besides the authorization, the MDF-e has a cancellation event and a closing event
        ' (encMDFe) with its reply (cStat 135), one for each pending action below.
        Documento("cte.MDFE", 882001, "XML", "<MDFe xmlns=""" & NsMDFe & """><infMDFe Id=""MDFe" & chave & """ versao=""3.00""><ide><mod>58</mod></ide></infMDFe></MDFe>",
                  "retConsSitMDFe", "<retConsSitMDFe xmlns=""" & NsMDFe & """ versao=""3.00""><protMDFe versao=""3.00""><infProt><chMDFe>" & chave & "</chMDFe><cStat>100</cStat></infProt></protMDFe></retConsSitMDFe>",
                  "xmlDistribuicaoCancelamento", "<procEventoMDFe xmlns=""" & NsMDFe & """ versao=""3.00""><eventoMDFe><infEvento><chMDFe>" & chave & "</chMDFe><tpEvento>110111</tpEvento></infEvento></eventoMDFe></procEventoMDFe>",
                  "encMDFe", "<eventoMDFe xmlns=""" & NsMDFe & """ versao=""3.00""><infEvento><chMDFe>" & chave & "</chMDFe><tpEvento>110112</tpEvento><detEvento><evEncMDFe><descEvento>Encerramento</descEvento></evEncMDFe></detEvento></infEvento></eventoMDFe>",
                  "retEncMDFe", "<retEventoMDFe xmlns=""" & NsMDFe & """ versao=""3.00""><infEvento><cStat>135</cStat><chMDFe>" & chave & "</chMDFe></infEvento></retEventoMDFe>")
        Documento("MovimentoMDFE", 882001, "Versao", "3.00")
        Documento("ManifestoMDFE", 882001, "TipoEmitente", "1")
        ' One row per action on the same MDF-e: registration, cancellation and closing, each tied
        ' to the alternate credentials.
        Linha(882101, 882001, "MDF-e", 882, chave, 1, guid:=guid)
        Linha(882102, 882001, "MDF-e", 882, chave, 3, cancelar:=1, guid:=guid)
        Linha(882103, 882001, "MDF-e", 882, chave, 3, encerrar:=1, guid:=guid)
        Processa()
        Assert.Equal(3, CInt(Coluna(882101, "Status")))
        Assert.Matches("^\d{20}$", Coluna(882101, "AverbacaoProtocolo"))
        Assert.Equal(3, CInt(Coluna(882102, "StatusCancelar")))
        Assert.NotNull(Coluna(882102, "AverbacaoDataCancelar"))
        Assert.Equal(3, CInt(Coluna(882103, "StatusEncerrar")))
        Assert.Matches("^\d{20}$", Coluna(882103, "AverbacaoProtocoloEncerrar"))
        Dim enviados = Pedidos(chave).Where(Function(t) t.Contains("urn:ATMWebSvr#declaraMDFe")).ToArray()
        ' Logs of earlier runs with the same key also match, so three is a floor and not an exact
        ' count.
        Assert.True(enviados.Length >= 3)
        ' Every declaraMDFe request must use the row's insurer code ATMO882, never the branch's
        ' own ATM882.
        Assert.All(enviados, Sub(t) Assert.Contains("<codatm xmlns="""">ATMO882</codatm>", t))
    End Sub

    <Fact>
    Public Sub NFeDeCargaPropriaEnfileiradaPeloMDFeRegistradaECancelada()
        Dim chMDFe = "35240512345678000195580010000883011000883010", chNFe = "35240512345678000195550010000883011000883010", chNFe2 = "35240512345678000195550010000883021000883020"
        ' This branch registers MDF-e and NF-e of its own cargo, but not CT-e.
        Filial(883, "Senha883", cte:=0, mdfe:=1, nfe:=1)
        ' Earlier runs leave behind NF-e rows that processing queued from these source documents,
        ' and the manifest's document list. Both are cleared, so the lookup further down finds
        ' only this run's row.
        db.Execute("DELETE FROM TransportadoraAverbacao WHERE ControleOrigem IN (883201, 883202)")
        db.Execute("DELETE FROM ManifestoMDFEDocumentos WHERE ControleMDFE = 883001")
        Documento("cte.MDFE", 883001, "XML", "<MDFe xmlns=""" & NsMDFe & """><infMDFe Id=""MDFe" & chMDFe & """ versao=""3.00""/></MDFe>",
                  "retConsSitMDFe", "<retConsSitMDFe xmlns=""" & NsMDFe & """><protMDFe><infProt><chMDFe>" & chMDFe & "</chMDFe><cStat>100</cStat></infProt></protMDFe></retConsSitMDFe>")
        Documento("MovimentoMDFE", 883001, "Versao", "3.00")
        Documento("ManifestoMDFE", 883001, "TipoEmitente", "2")
        ' Links NF-e chNFe to MDF-e 883001. MovimentoNFE 883201 has the same Chave, so processing
        ' the MDF-e is expected to queue an NF-e row with ControleOrigem 883201.
        db.Execute("INSERT INTO ManifestoMDFEDocumentos (ControleMDFE, Chave) VALUES (883001, '" & chNFe & "')")
        Documento("MovimentoNFE", 883201, "FilialNFE", "883", "DataNFE", "2024-05-02", "SerieNFE", "1", "NotaNFE", "883201", "Chave", chNFe, "Status", "1", "Versao", "4.00")
        Documento("nfe.NFE", 883201, "XML", "<NFe xmlns=""" & NsNFe & """><infNFe Id=""NFe" & chNFe & """ versao=""4.00""><total><ICMSTot><vNF>3200.10</vNF></ICMSTot></total></infNFe></NFe>",
                  "retConsSitNFe", "<retConsSitNFe xmlns=""" & NsNFe & """><protNFe><infProt><chNFe>" & chNFe & "</chNFe><cStat>100</cStat></infProt></protNFe></retConsSitNFe>")
        ' The second NF-e has only a cancellation event, which serves row 883102's pending
        ' cancellation.
        Documento("MovimentoNFE", 883202, "FilialNFE", "883", "Chave", chNFe2, "Status", "1", "Versao", "4.00")
        Documento("nfe.NFE", 883202, "xmlDistribuicaoCancelamento", "<procEventoNFe xmlns=""" & NsNFe & """ versao=""1.00""><evento><infEvento><chNFe>" & chNFe2 & "</chNFe><tpEvento>110111</tpEvento></infEvento></evento></procEventoNFe>")
        Linha(883101, 883001, "MDF-e", 883, chMDFe, 1)
        Linha(883102, 883202, "NF-e", 883, chNFe2, 3, cancelar:=1)
        ' A row of another branch type with no key and already in error (Status 2). The assertion
        ' below checks that the pass leaves it at 2.
        Linha(883103, 883201, "CT-e", 883, "", 2)
        Processa()
        Assert.Equal(3, CInt(Coluna(883101, "Status")))
        ' The queued NF-e row is found by its source, type and branch, and its Controle then feeds
        ' Coluna.
        Dim nfe = Valor(db, "SELECT Controle AS v FROM TransportadoraAverbacao WHERE ControleOrigem = 883201 AND DocumentoTipo = 'NF-e' AND Filial = 883")
        Assert.NotNull(nfe)
        Assert.Equal(3, CInt(Coluna(nfe, "Status")))
        ' vNF 3200.10 in the NF-e XML is read back as "3200,10".
        Assert.Equal("3200,10", Valor(db, "SELECT SeguroValorAverbado AS v FROM TransportadoraAverbacaoDadosSeguro WHERE ControleAverbacao = " & nfe))
        Assert.Equal(3, CInt(Coluna(883102, "StatusCancelar")))
        Assert.Equal(2, CInt(Coluna(883103, "Status")))
        Assert.Contains(Pedidos(chNFe), Function(t) t.Contains("urn:ATMWebSvr#averbaNFe") AndAlso t.Contains("&lt;nfeProc"))
    End Sub

    <Fact>
    Public Sub OrdemDeColetaRegistradaECancelada()
        Filial(884, "Senha884", cte:=0, oc:=1)
        ' Cities, clients, seller, country and the collection, cleared and inserted in one list.
        ' HoraColetaI holds only a time on a placeholder day. Tomador 4 with TomadorOutros 884003
        ' makes the third client the payer.
        For Each comando In {"DELETE FROM Cidade WHERE Codigo IN (884, 884001)", "DELETE FROM Forcli WHERE Codigo IN (884001, 884002, 884003)", "DELETE FROM Vendedor WHERE Codigo = 884",
                         "DELETE FROM LivPaises WHERE Codigo = 1058", "DELETE FROM TransportadoraColeta WHERE Controle = 884001",
                         "INSERT INTO Cidade (Codigo, Nome, UF, CodigoMunicipioFOL) VALUES (884, 'SAO PAULO', 'SP', 3550308), (884001, 'CAMPINAS', 'SP', 3509502)",
                         "INSERT INTO LivPaises (Codigo, Nome) VALUES (1058, 'BRASIL')",
                         "INSERT INTO Forcli (Codigo, Documento, Nome, RazaoSocial, IE, UF, CodigoCidade, CodPais, Endereco, NumeroEndereco, Bairro, CEP) VALUES " &
                         "(884001, '11.111.111/0001-11', 'DESTINO', 'DESTINO LTDA', 'ISENTO', 'SP', 884001, 1058, 'RUA A', '1', 'CENTRO', '13010-000'), " &
                         "(884002, '22.222.222/0001-22', 'ORIGEM', 'ORIGEM LTDA', 'ISENTO', 'SP', 884, 1058, 'RUA B', '2', 'CENTRO', '01010-000'), " &
                         "(884003, '33.333.333/0001-33', 'PAGADOR', 'PAGADOR LTDA', '123', 'SP', 884, 1058, 'RUA C', '3', 'SE', '01001-000')",
                         "INSERT INTO Vendedor (Codigo, Documento) VALUES (884, '123.456.789-09')",
                         "INSERT INTO TransportadoraColeta (Controle, Filial, Numero, Destinatario, Remetente, OrigemPrestacao, DestinoPrestacao, DataColeta, HoraColetaI, Placa, Motorista, Tomador, TomadorOutros, TotalAReceber, Observacao) " &
                         "VALUES (884001, 884, 88401, 884001, 884002, 884, 884001, '2024-05-02', '1900-01-01 14:30:00', 'ABC1D23', 884, 4, 884003, 2500.5, 'COLETA TESTE')"}
            db.Execute(comando)
        Next
        ' OC row for collection 884001, which exists, so it should register.
        Linha(884101, 884001, "OC", 884, "", 1)
        ' A CT-e row already registered for source 884002, with its own protocol. The OC
        ' cancellation for the same source must still send the OC row's protocol,
        ' PROTOCOLO-884002, as the last assertion checks.
        db.Execute("INSERT INTO TransportadoraAverbacao (Controle, ControleOrigem, DocumentoTipo, Filial, Status, AverbacaoProtocolo) VALUES (884100, 884002, 'CT-e', 884, 3, 'PROTOCOLO-CTE884')")
        Linha(884102, 884002, "OC", 884, "", 3, cancelar:=1)
        db.Execute("UPDATE TransportadoraAverbacao SET DataTransmissao = '2024-05-02 15:00:00' WHERE Controle = 884102")
        ' Source 884009 has no TransportadoraColeta row, so this row should end in error with the
        ' collection lookup message.
        Linha(884103, 884009, "OC", 884, "", 1)
        Processa()
        Assert.Equal(3, CInt(Coluna(884101, "Status")))
        Assert.Matches("^\d{20}$", Coluna(884101, "AverbacaoProtocolo"))
        Assert.Equal(3, CInt(Coluna(884102, "StatusCancelar")))
        Assert.Equal(2, CInt(Coluna(884103, "Status")))
        Assert.Contains("Problema com a busca das informações da coleta.", CStr(Coluna(884103, "MensagemErro")))
        ' The collection goes out as CT-e-shaped XML whose nCT is the collection Numero (88401),
        ' so that tag picks out its request.
        Dim pedido = Pedidos("&lt;nCT&gt;88401&lt;/nCT&gt;").Last()
        ' dhEmi joins the date of DataColeta with the time of HoraColetaI and adds a -03:00
        ' offset.
        Assert.Contains("&lt;dhEmi&gt;2024-05-02T14:30:00-03:00&lt;/dhEmi&gt;", pedido)
        ' The payer's document goes out without punctuation, 33.333.333/0001-33 becoming
        ' 33333333000133, under toma04 with toma 4.
        Assert.Contains("&lt;toma04&gt;&lt;toma&gt;4&lt;/toma&gt;&lt;CNPJ&gt;33333333000133&lt;/CNPJ&gt;", pedido)
        Assert.Contains("&lt;nProt&gt;PROTOCOLO-884002&lt;/nProt&gt;", Pedidos("&lt;retCancCTe").Last())
    End Sub

    <Fact>
    Public Sub SenhaErradaGravaOErroNaLinha()
        Dim chave = "35240512345678000195570010000885011000885010"
        Filial(885, "Certa885")
        Documento("cte.CTE", 885001, "XML", "<CTe xmlns=""" & NsCTe & """><infCte Id=""CTe" & chave & """ versao=""4.00""/></CTe>", "retConsSitCTe", "<retConsSitCTe xmlns=""" & NsCTe & """><protCTe><infProt><chCTe>" & chave & "</chCTe><cStat>100</cStat></infProt></protCTe></retConsSitCTe>")
        Documento("MovimentoCTE", 885001, "Versao", "4.00")
        Linha(885101, 885001, "CT-e", 885, chave, 1)
        ' The first pass uses the right password; the password is then changed in the branch row.
        ' The second pass reads the new one and fails.
        Processa()
        db.Execute("UPDATE crp0001.Filial SET AverbacaoSenha = 'Errada885' WHERE Codigo = 885")
        Linha(885102, 885001, "CT-e", 885, chave, 1)
        Processa()
        Assert.Equal(2, CInt(Coluna(885102, "Status")))
        Assert.Contains("Erro ao averbar CT-e: 002 - Usuário ou senha inválidos", CStr(Coluna(885102, "MensagemErro")))
        ' A failed registration leaves the registration date empty.
        Assert.True(IsDBNull(Coluna(885102, "AverbacaoData")))
    End Sub

    ''' <summary>A CT-e and an MDF-e (own issuer) of the branch with the replies their issue stored.</summary>
    Private Sub CTeEMDFe(codigo As Integer, chCTe As String, retCTe As String, chMDFe As String, retMDFe As String)
        ' The CT-e gets Controle code*1000+1 and the MDF-e code*1000+2. For example, 886 gives
        ' 886001 and 886002, the ControleOrigem values the tests' rows use. retConsSit is left
        ' empty and the authorization is stored in retConsReci, so the tests expect it to be read
        ' from there.
        Filial(codigo, "Senha" & codigo, mdfe:=1)
        Documento("cte.CTE", codigo * 1000 + 1, "XML", "<CTe xmlns=""" & NsCTe & """><infCte Id=""CTe" & chCTe & """ versao=""4.00""/></CTe>", "retConsSitCTe", "", "retConsReciCTe", retCTe,
                  "xmlDistribuicaoCancelamento", "<procEventoCTe xmlns=""" & NsCTe & """ versao=""4.00""><eventoCTe><infEvento><chCTe>" & chCTe & "</chCTe><tpEvento>110111</tpEvento></infEvento></eventoCTe></procEventoCTe>")
        Documento("MovimentoCTE", codigo * 1000 + 1, "Versao", "4.00")
        Documento("cte.MDFE", codigo * 1000 + 2, "XML", "<MDFe xmlns=""" & NsMDFe & """><infMDFe Id=""MDFe" & chMDFe & """ versao=""3.00""/></MDFe>", "retConsSitMDFe", "", "retConsReciMDFe", retMDFe,
                  "xmlDistribuicaoCancelamento", "<procEventoMDFe xmlns=""" & NsMDFe & """ versao=""3.00""><eventoMDFe><infEvento><chMDFe>" & chMDFe & "</chMDFe><tpEvento>110111</tpEvento></infEvento></eventoMDFe></procEventoMDFe>")
        Documento("MovimentoMDFE", codigo * 1000 + 2, "Versao", "3.00")
        Documento("ManifestoMDFE", codigo * 1000 + 2, "TipoEmitente", "1")
    End Sub

    <Fact>
    Public Sub AcoesPendentesDaMesmaLinhaVaoUmaPorPasse()
        Dim chCTe = "35240512345678000195570010000886011000886010", chMDFe = "35240512345678000195580010000886011000886010"
        CTeEMDFe(886, chCTe, "<retConsReciCTe xmlns=""" & NsCTe & """><protCTe><infProt><chCTe>" & chCTe & "</chCTe><cStat>100</cStat></infProt></protCTe></retConsReciCTe>",
                 chMDFe, "<retConsReciMDFe xmlns=""" & NsMDFe & """><protMDFe><infProt><chMDFe>" & chMDFe & "</chMDFe><cStat>100</cStat></infProt></protMDFe></retConsReciMDFe>")
        ' Both rows have registration and cancellation pending at once.
        Linha(886101, 886001, "CT-e", 886, chCTe, 1, cancelar:=1)
        Linha(886102, 886002, "MDF-e", 886, chMDFe, 1, cancelar:=1)
        Processa()
        ' After one pass only the registration is done, and each cancellation is still pending
        ' (1).
        For Each c In {886101, 886102}
            Assert.Equal(3, CInt(Coluna(c, "Status")))
            Assert.Equal(1, CInt(Coluna(c, "StatusCancelar")))
        Next
        ' The second pass performs the cancellations, each with its own protocol.
        Processa()
        For Each c In {886101, 886102}
            Assert.Equal(3, CInt(Coluna(c, "StatusCancelar")))
            Assert.NotEqual(Coluna(c, "AverbacaoProtocolo"), Coluna(c, "AverbacaoProtocoloCancelar"))
        Next
    End Sub

    <Fact>
    Public Sub SemProtocoloDaPropriaChaveODocumentoVaiSemProtocolo()
        Dim chCTe = "35240512345678000195570010000887011000887010", outra = "35240512345678000195570010000887021000887020", chMDFe = "35240512345678000195580010000887011000887010"
        ' The CT-e reply authorizes a different key, outra, with nProt 135240000887002. The MDF-e
        ' reply has only cStat 105 and no protMDFe.
        CTeEMDFe(887, chCTe, "<retConsReciCTe xmlns=""" & NsCTe & """><protCTe><infProt><chCTe>" & outra & "</chCTe><cStat>100</cStat><nProt>135240000887002</nProt></infProt></protCTe></retConsReciCTe>",
                 chMDFe, "<retConsReciMDFe xmlns=""" & NsMDFe & """><cStat>105</cStat></retConsReciMDFe>")
        Linha(887101, 887001, "CT-e", 887, chCTe, 1)
        Linha(887102, 887002, "MDF-e", 887, chMDFe, 1)
        Processa()
        ' The CT-e still registers, though without a protocol of its own key.
        Assert.Equal(3, CInt(Coluna(887101, "Status")))
        Assert.Contains("Erro ao declarar MDF-e: 003", CStr(Coluna(887102, "MensagemErro")))
        ' The other key's nProt must not be carried into the CT-e request.
        Assert.DoesNotContain("135240000887002", Pedidos(chCTe).Last())
    End Sub
End Class
