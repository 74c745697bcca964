''' <summary>DAMDFE and DACTE: the PDFs written from an XML and its protocol, read back with
''' poppler (pdftotext, pdftoppm) and the QR code decoded with ZXing from the rendered page.</summary>
Public Class PdfTests
    ''' <summary>
    ''' Each test instance opens its own connection; the constructor below and every test use it for
    ''' setup rows and hand it to the PDF generators.
    ''' </summary>
    Private ReadOnly db As Connection = Conectar()
    Private ReadOnly cmd As Commander = NovoCommander()
    ''' <summary>
    ''' The MDF-e key appears in the Id attribute, the protocol, the QR URL and the output file
    ''' name, so the printed key can be checked against one constant.
    ''' </summary>
    Private Const ChaveMDFe As String = "41261212345678000199580010000001231000001230"
    ''' <summary>
    ''' The CT-e key is both the CT-e Id and the document listed inside the MDF-e, and it links the
    ''' MovimentoCTE row in the canhoto test to the XML.
    ''' </summary>
    Private Const ChaveCTe As String = "41261212345678000199570010000004561000004567"
    ''' <summary>
    ''' Kept unescaped: the XML stores it with &amp;amp;, and the text decoded from the rendered QR
    ''' code must equal this exact string.
    ''' </summary>
    Private Const UrlQr As String = "https://dfe-portal.svrs.rs.gov.br/mdfe/qrCode?chMDFe=" & ChaveMDFe & "&tpAmb=1"

    Public Sub New()
        ' Deleting before inserting lets the constructor run again for every test without a key
        ' clash on branch 901.
        db.Execute("DELETE FROM crp0001.Filial WHERE Codigo = 901")
        db.Execute("INSERT INTO crp0001.Filial (Codigo, Nome, Email) VALUES (901, 'Filial PDF', 'pdf@transp.com.br')")
        ' Clears the print settings, such as the canhoto model stored by the canhoto test, so that
        ' no test sees another test's configuration.
        db.Execute("DELETE FROM geral.ConfigRelatorio WHERE Chave LIKE 'CTEImpressao%' OR Chave LIKE 'MDFeImpressao%'")
        IO.Directory.CreateDirectory(IO.Path.Combine(cmd.Caminho, "pdf"))
    End Sub

    Private Function Arquivo(ByVal nome As String) As String
        Dim f = IO.Path.Combine(cmd.Caminho, "pdf", nome)
        ' Removing an old copy means each assertion reads only a PDF written by the current run.
        IO.File.Delete(f)
        Return f
    End Function

    Private Shared Function Rodar(ByVal exe As String, ByVal args As String) As String
        Dim p = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Standard output is read to the end before WaitForExit so a child that fills the pipe
        ' buffer cannot block both processes.
        Dim s = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return s
    End Function

    ''' <summary>The text of the PDF with spaces removed, so the key printed in groups reads whole.</summary>
    Private Shared Function Texto(ByVal pdf As String) As String
        ' The trailing "-" makes pdftotext write to standard output; the check for the grouped
        ' protocol and time also relies on the stripped spaces.
        Return Rodar("pdftotext", """" & pdf & """ -").Replace(" ", "")
    End Function

    Private Shared Function Mdfe(ByVal tpAmb As Integer) As String
        ' tpAmb is the only variable part; the QR URL is escaped with &amp; to keep the XML well
        ' formed.
        Return "<MDFe xmlns=""http://www.portalfiscal.inf.br/mdfe""><infMDFe versao=""3.00"" Id=""MDFe" & ChaveMDFe & """>" &
            "<ide><tpAmb>" & tpAmb & "</tpAmb><mod>58</mod><serie>1</serie><nMDF>123</nMDF><dhEmi>2026-12-15T10:00:00-03:00</dhEmi><tpEmis>1</tpEmis>" &
            "<UFIni>PR</UFIni><UFFim>SP</UFFim><dhIniViagem>2026-12-15T11:00:00-03:00</dhIniViagem></ide>" &
            "<emit><CNPJ>12345678000199</CNPJ><IE>9012345678</IE><xNome>TRANSPORTES TESTE LTDA</xNome><enderEmit><xLgr>RUA XV</xLgr><nro>100</nro>" &
            "<xBairro>CENTRO</xBairro><xMun>CURITIBA</xMun><CEP>80020000</CEP><UF>PR</UF><fone>4133330000</fone></enderEmit></emit>" &
            "<infModal versaoModal=""3.00""><rodo><infANTT><RNTRC>12345678</RNTRC></infANTT><veicTracao><placa>ABC1D23</placa><RENAVAM>123456789</RENAVAM>" &
            "<condutor><xNome>JOAO MOTORISTA</xNome><CPF>12345678909</CPF></condutor></veicTracao></rodo></infModal>" &
            "<infDoc><infMunDescarga><infCTe><chCTe>" & ChaveCTe & "</chCTe></infCTe></infMunDescarga></infDoc>" &
            "<tot><qCTe>1</qCTe><vCarga>1500.00</vCarga><cUnid>01</cUnid><qCarga>1490.0000</qCarga></tot></infMDFe>" &
            "<infMDFeSupl><qrCodMDFe>" & UrlQr.Replace("&", "&amp;") & "</qrCodMDFe></infMDFeSupl></MDFe>"
    End Function

    Private Shared Function Protocolo(ByVal doc As String, ByVal chave As String) As String
        ' Both chMDFe and chCTe carry the same key so one builder serves either document; doc
        ' becomes part of the element names, e.g. "MDFe" gives retConsSitMDFe and protMDFe.
        Return "<retConsSit" & doc & "><prot" & doc & "><infProt><chMDFe>" & chave & "</chMDFe><chCTe>" & chave & "</chCTe><dhRecbto>2026-12-15T10:05:00-03:00</dhRecbto>" &
            "<nProt>941260000012345</nProt><cStat>100</cStat></infProt></prot" & doc & "></retConsSit" & doc & ">"
    End Function

    <Fact>
    Public Sub DamdfeShowsKeyProtocolPlateAndItsQrCode()
        Dim pdf = Arquivo(ChaveMDFe & ".pdf")
        Dim g As New PDFMDFe(cmd, db)
        ' The final argument is 0 here, while the cancelled test passes 3 and expects the
        ' CANCELADO mark.
        g.Processar(pdf, cmd.Caminho & "\cte", Mdfe(1), Protocolo("MDFe", ChaveMDFe), cmd.Caminho & "\CTE\logotipo901.jpg", 901, False, 0)
        g.Dispose()
        Dim t = Texto(pdf)
        Assert.Contains(ChaveMDFe, t)
        ' The protocol number, a hyphen and the receipt date and time run together because Texto
        ' strips the spaces.
        Assert.Contains("941260000012345-15/12/202610:05:00", t)
        Assert.Contains("ABC1D23", t)
        Assert.DoesNotContain("CANCELADO", t)
        ' No .tmp file may remain beside the PDF once Processar has returned.
        Assert.False(IO.File.Exists(pdf & ".tmp"))

        ' With -singlefile and the PDF path as output root, pdftoppm writes the page to the PDF
        ' path plus ".png", which is the file opened below.
        Rodar("pdftoppm", "-r 200 -png -singlefile """ & pdf & """ """ & pdf & """")
        Dim leitor As New ZXing.BarcodeReader
        leitor.Options.PossibleFormats = {ZXing.BarcodeFormat.QR_CODE}
        ' TryHarder with only QR_CODE allowed gives the decoder more time on the 200 dpi render
        ' without matching other barcode types.
        leitor.Options.TryHarder = True
        Using png As New Drawing.Bitmap(pdf & ".png")
            Assert.Equal(UrlQr, leitor.Decode(png).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DamdfeOfCancelledMdfeIsMarked()
        Dim pdf = Arquivo("cancelado.pdf")
        Dim g As New PDFMDFe(cmd, db)
        ' An empty logo path is also accepted; only the final argument differs from the previous
        ' test.
        g.Processar(pdf, cmd.Caminho & "\cte", Mdfe(1), Protocolo("MDFe", ChaveMDFe), "", 901, False, 3)
        g.Dispose()
        Assert.Contains("CANCELADO", Texto(pdf))
    End Sub

    <Fact>
    Public Sub DamdfeListsEachInsuranceEntryWithItsOwnInsurer()
        Dim pdf = Arquivo("seguro.pdf")
        Dim g As New PDFMDFe(cmd, db)
        ' Two seg entries are added after tot: one with only a policy number, and one with an
        ' infSeg naming an insurer and its CNPJ.
        g.Processar(pdf, cmd.Caminho & "\cte", Mdfe(1).Replace("</tot>", "</tot><seg><nApol>APOLICE-SEM</nApol></seg>" &
            "<seg><infSeg><xSeg>SEGURADORA BOA</xSeg><CNPJ>11222333000181</CNPJ></infSeg><nApol>APOLICE-COM</nApol></seg>"), Protocolo("MDFe", ChaveMDFe), "", 901, False, 0)
        g.Dispose()
        ' -layout keeps the page columns, so each printed row of the insurance table lands on one
        ' text line after splitting on line feeds.
        Dim linhas = Rodar("pdftotext", "-layout """ & pdf & """ -").Split(CChar(vbLf))
        ' The policy without infSeg must not pick up the insurer name of the other entry.
        Assert.Contains(linhas, Function(l) l.Contains("APOLICE-SEM") AndAlso Not l.Contains("SEGURADORA"))
        ' The raw CNPJ 11222333000181 must print masked as 11.222.333/0001-81 on the same row as
        ' its own insurer and policy.
        Assert.Contains(linhas, Function(l) l.Contains("11.222.333/0001-81") AndAlso l.Contains("SEGURADORA BOA") AndAlso l.Contains("APOLICE-COM"))
    End Sub

    Private Shared Function Cte() As String
        Return "<CTe xmlns=""http://www.portalfiscal.inf.br/cte""><infCte versao=""4.00"" Id=""CTe" & ChaveCTe & """>" &
            "<ide><CFOP>5353</CFOP><natOp>PRESTACAO DE SERVICO</natOp><mod>57</mod><serie>1</serie><nCT>456</nCT><dhEmi>2026-12-15T10:00:00-03:00</dhEmi>" &
            "<tpEmis>1</tpEmis><tpAmb>1</tpAmb><tpCTe>0</tpCTe><indGlobalizado>0</indGlobalizado><tpServ>0</tpServ><xMunIni>CURITIBA</xMunIni><UFIni>PR</UFIni>" &
            "<xMunFim>SAO PAULO</xMunFim><UFFim>SP</UFFim><toma3><toma>0</toma></toma3></ide>" &
            "<compl><xObs>ENTREGAR NO DOCA 3</xObs></compl>" &
            "<emit><CNPJ>12345678000199</CNPJ><IE>9012345678</IE><xNome>TRANSPORTES TESTE LTDA</xNome><enderEmit><xLgr>RUA XV</xLgr><nro>100</nro>" &
            "<xBairro>CENTRO</xBairro><xMun>CURITIBA</xMun><CEP>80020000</CEP><UF>PR</UF><fone>4133330000</fone></enderEmit></emit>" &
            "<rem><CNPJ>11222333000181</CNPJ><IE>1</IE><xNome>REMETENTE INDUSTRIA SA</xNome><enderReme><xLgr>AV BRASIL</xLgr><nro>5</nro><xBairro>CIC</xBairro>" &
            "<xMun>CURITIBA</xMun><CEP>81000000</CEP><UF>PR</UF><xPais>BRASIL</xPais></enderReme></rem>" &
            "<dest><CNPJ>44555666000102</CNPJ><IE>2</IE><xNome>DESTINATARIO COMERCIO LTDA</xNome><enderDest><xLgr>RUA AUGUSTA</xLgr><nro>9</nro><xBairro>CONSOLACAO</xBairro>" &
            "<xMun>SAO PAULO</xMun><CEP>01300000</CEP><UF>SP</UF><xPais>BRASIL</xPais></enderDest></dest>" &
            "<vPrest><vTPrest>1234.56</vTPrest><vRec>1234.56</vRec><Comp><xNome>FRETE PESO</xNome><vComp>1234.56</vComp></Comp></vPrest>" &
            "<imp><ICMS><ICMS00><CST>00</CST><vBC>1234.56</vBC><pICMS>12.00</pICMS><vICMS>148.15</vICMS></ICMS00></ICMS></imp>" &
            "<infCTeNorm><infCarga><vCarga>25000.00</vCarga><proPred>PECAS</proPred><infQ><cUnid>01</cUnid><tpMed>PESO BRUTO</tpMed><qCarga>1490.0000</qCarga></infQ></infCarga>" &
            "<infDoc><infNFe><chave>41261211222333000181550010000007891000007890</chave></infNFe></infDoc>" &
            "<infModal versaoModal=""4.00""><rodo><RNTRC>12345678</RNTRC></rodo></infModal></infCTeNorm></infCte>" &
            "<infCTeSupl><qrCodCTe>https://dfe-portal.svrs.rs.gov.br/cte/qrCode?chCTe=" & ChaveCTe & "&amp;tpAmb=1</qrCodCTe></infCTeSupl></CTe>"
    End Function

    <Fact>
    Public Sub DacteShowsKeyPartiesAndValues()
        Dim pdf = Arquivo(ChaveCTe & ".pdf")
        Dim g As New PDFCTe(cmd, db)
        ' The lower-case "Cte" gives the element names retConsSitCte and protCte.
        g.Processar(pdf, cmd.Caminho & "\cte", Cte(), Protocolo("Cte", ChaveCTe), "", 901, False, 0)
        g.Dispose()
        Dim t = Texto(pdf)
        Assert.Contains(ChaveCTe, t)
        Assert.Contains("REMETENTEINDUSTRIASA", t)
        Assert.Contains("DESTINATARIOCOMERCIOLTDA", t)
        ' vTPrest 1234.56 prints in Brazilian format with a dot for thousands and a comma for
        ' decimals; vICMS 148.15 likewise prints as 148,15.
        Assert.Contains("1.234,56", t)
        Assert.Contains("148,15", t)
        Assert.Contains("941260000012345", t)
    End Sub

    <Fact>
    Public Sub CanhotoModel1MarksABlockedPayerWithTheRaio()
        ' Rows keyed 9901 are removed first so reruns can insert them again.
        db.Execute("DELETE FROM MovimentoCTE WHERE Controle = 9901; DELETE FROM ConhecimentoE WHERE Controle = 9901; DELETE FROM Forcli WHERE Codigo = 9901")
        ' The movement row ties the CT-e key to record 9901, whose payer code 0 matches toma 0 in
        ' the XML and whose sender is client 9901.
        db.Execute("INSERT INTO MovimentoCTE (Controle, Chave) VALUES (9901, '" & ChaveCTe & "'); INSERT INTO ConhecimentoE (Controle, Tomador, Remetente) VALUES (9901, 0, 9901)")
        ' Client 9901 is the sender and has BloquearVenda set.
        db.Execute("INSERT INTO Forcli (Codigo, BloquearVenda) VALUES (9901, 1)")
        cmd.GravaEntradaPadrao("CTEImpressaoCanhotoModelo", "1", db)
        Dim pdf = Arquivo("canhoto.pdf")
        Dim g As New PDFCTe(cmd, db)
        g.Processar(pdf, cmd.Caminho & "\cte", Cte(), Protocolo("Cte", ChaveCTe), "", 901, False, 0)
        g.Dispose()
        Assert.Contains("PAGADOR:REMETENTEINDUSTRIASA", Texto(pdf))
        ' pdfimages -list must show an image row 50 pixels wide and 50 high.
        Assert.Matches("image\s+50\s+50\s", Rodar("pdfimages", "-list """ & pdf & """"))
    End Sub

    <Fact>
    Public Sub DacteOfATestCTeWithoutRecipientAndWithoutProtocolHasNoneOfTheLastOne()
        Dim g As New PDFCTe(cmd, db)
        ' The same generator first prints a CT-e with a protocol, so the second call shows whether
        ' that protocol carries over.
        g.Processar(Arquivo(ChaveCTe & ".pdf"), cmd.Caminho & "\cte", Cte(), Protocolo("Cte", ChaveCTe), "", 901, False, 0)
        Dim pdf = Arquivo("homologacao.pdf")
        ' tpAmb becomes 2, Remove cuts everything from <dest> up to <vPrest>, so the whole
        ' recipient block goes, and the protocol is an empty string.
        g.Processar(pdf, cmd.Caminho & "\cte", Cte().Replace("<tpAmb>1</tpAmb>", "<tpAmb>2</tpAmb>").Remove(Cte().IndexOf("<dest>"), Cte().IndexOf("<vPrest>") - Cte().IndexOf("<dest>")), "", "", 901, False, 0)
        g.Dispose()
        Dim t = Texto(pdf)
        Assert.Contains("ESPELHO", t)
        ' The protocol number from the first call must not appear in the second PDF.
        Assert.DoesNotContain("941260000012345", t)
    End Sub
End Class
