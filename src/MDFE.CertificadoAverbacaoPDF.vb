' Records MDF-e processing work against the shared database and the file system. It writes status
' logs and builds event distribution XML. It loads the signing certificate, either as an A1 file
' or from the user's store, then signs a key string or an XML element. It also resolves web
' service addresses, saves pending documents, queues insurance registration rows and creates
' delivery occurrences for the notes carried. Option Compare Text makes every string "=" and "<>"
' in this file case-insensitive, including the certificate subject match.
Option Compare Text

Imports System.Web.Services
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports RestSharp
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports CentralDranolix.Net

Partial Public Class MDFE

#Region "Propriedades"
#End Region

    Public Sub ImprimeStatusServico(byControle As Double, byMensagem As String, byStatus As Byte)
        Dim tblNFeStatusServico As New Recordset
        ' FreeFile hands out the next unused handle number, so the FileClose before FileOpen only
        ' releases that number if it is somehow still held.
        Dim nFile As Integer = FreeFile()

        ' Log writes go to one file per day, named by the yyyy-MM-dd date under the log folder.
        ' Any I/O failure is swallowed after closing the handle, so the database update below
        ' still runs.
        Try
            FileClose(nFile)
            FileOpen(nFile, fCommander.Caminho & "\log\MDF-e " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append, OpenAccess.ReadWrite, OpenShare.Shared)
            PrintLine(nFile, "(" & TimeOfDay & ") " & byMensagem)
            FileClose(nFile)
        Catch ex As Exception
            FileClose(nFile)
        End Try

        tblNFeStatusServico.Clear()
        tblNFeStatusServico.Add("Status", byStatus, Recordset.TP.tpAutoInc)
        tblNFeStatusServico.Add("Mensagem", byMensagem, Recordset.TP.tpString)
        fCommander.AtribuirDataOperador(tblNFeStatusServico)
        dbMDFE.Execute("UPDATE MDFeStatusServico " & tblNFeStatusServico.Update(False) & " WHERE Controle = " & byControle)
    End Sub

    ''' <summary>
    ''' Wraps an event XML under a ProcEventoMDFe root carrying the given versao attribute. When a
    ''' protocol XML is supplied, its first retEventoMDFe element is appended after the event. With
    ''' a blank protocol the result holds the event alone.
    ''' </summary>
    Public Function GerarXMLDistribuicaoCCE(byXML As String, byXMLProt As String, byVersao As String) As String
        Dim xmlDoc As New XmlDocument
        Dim xmlNode As XmlElement = xmlDoc.CreateElement("ProcEventoMDFe", xmlNameSpace)
        Dim xmlFrag As XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
        Dim xmlProtNode As XmlElement = Nothing
        Dim docProt As New XmlDocument

        xmlDoc.AppendChild(xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))

        xmlNode.SetAttribute("versao", byVersao)
        xmlDoc.AppendChild(xmlNode)

        xmlFrag = xmlDoc.CreateDocumentFragment
        ' Parsing through a fragment created by xmlDoc makes the event nodes belong to this
        ' document, so they can be appended without ImportNode.
        xmlFrag.InnerXml = byXML
        xmlNode.AppendChild(xmlFrag)

        If Trim(byXMLProt) <> "" Then
            docProt.LoadXml(byXMLProt)
            ' The loop exits on its first pass, so only the first retEventoMDFe found anywhere in
            ' the protocol document is kept.
            For i As Long = 0 To docProt.GetElementsByTagName("retEventoMDFe").Count - 1
                xmlProtNode = docProt.GetElementsByTagName("retEventoMDFe").Item(i)
                Exit For
            Next

            xmlFrag = xmlDoc.CreateDocumentFragment
            xmlFrag.InnerXml = xmlProtNode.OuterXml
            xmlNode.AppendChild(xmlFrag)
        End If

        Return xmlDoc.OuterXml
    End Function

    ''' <summary>
    ''' Picks the certificate source by whether an A3 subject is set. A blank subject loads an A1
    ''' PFX from Base64 text, or else from the raw certificate string converted with the system
    ''' default encoding. Otherwise the certificate is looked up in the current user's store. When a
    ''' certificate is obtained, its NotAfter value is saved as a default entry.
    ''' </summary>
    Public Function ObterCertificado(byCertificadoBase64 As Object, byCertificado As String, bySenha As String, byCertificadoA3 As String, byCertificadoA3Senha As String) As X509Certificate2
        Dim bFile() As Byte
        Dim xCertificado As New X509Certificate2

        If Trim(byCertificadoA3) = "" Then
            ' A DBNull or empty Base64 column falls back to byCertificado. An empty result in
            ' either path raises the A1 error below.
            If Not IsDBNull(byCertificadoBase64) Then
                If byCertificadoBase64 <> "" Then
                    bFile = Convert.FromBase64String(byCertificadoBase64)
                Else
                    bFile = System.Text.Encoding.Default.GetBytes(byCertificado)
                End If
            Else
                bFile = System.Text.Encoding.Default.GetBytes(byCertificado)
            End If

            If IsNothing(bFile) Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
            ElseIf bFile.Length = 0 Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
            End If

            ' bySenha is the PFX password; a wrong password or bad bytes make this constructor
            ' throw.
            xCertificado = New X509Certificate2(bFile, bySenha)
            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", xCertificado.NotAfter.ToString, dbMDFE, 0)

            Return xCertificado
        Else
            xCertificado = obterCertificadoRepositorio(byCertificadoA3)
            If xCertificado IsNot Nothing Then
                fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", xCertificado.NotAfter.ToString, dbMDFE, 0)
            End If

            Return xCertificado
        End If
    End Function

    ''' <summary>
    ''' Opens the current user's personal store, which must already exist, and returns the first
    ''' certificate whose full Subject string equals the argument. The match ignores case. Returns
    ''' Nothing when no certificate matches, and the store is closed on every path.
    ''' </summary>
    Public Function obterCertificadoRepositorio(sCertificadoSubject As String) As X509Certificate2
        Dim xCertificadoSelected As X509Certificate2 = Nothing
        Dim xCertificados As X509Certificate2Collection
        Dim xStore As New X509Store("My", StoreLocation.CurrentUser)

        Try
            xStore.Open(OpenFlags.OpenExistingOnly)
            xCertificados = xStore.Certificates

            For Each xCertificado As X509Certificate2 In xCertificados
                If xCertificado.Subject = sCertificadoSubject Then
                    xCertificadoSelected = xCertificado
                    Exit For
                End If
            Next
        Finally
            xStore.Close()
        End Try

        Return xCertificadoSelected
    End Function

    ''' <summary>
    ''' Produces a Base64 RSA PKCS#1 signature of the SHA-1 hash of the ASCII bytes of byChave. The
    ''' signature is as long as the key, so a 2048-bit key gives 256 bytes, which encode to 344
    ''' Base64 characters.
    ''' </summary>
    Public Function geraAssinaturaDigitalMDfe(byTblFilial As Recordset, byChave As String) As String
        Dim xCertificado As X509Certificate2 = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"),
                                                                byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

        If xCertificado Is Nothing Then
            Throw New Exception("Certificado Digital não encontrado")
        ElseIf Not xCertificado.HasPrivateKey Then
            Throw New Exception("Certificado Digital deve possuir chave privada.")
        End If

        Dim oRSA As RSAPKCS1SignatureFormatter = New RSAPKCS1SignatureFormatter(xCertificado.PrivateKey)
        Dim oSHA1 As SHA1CryptoServiceProvider = New SHA1CryptoServiceProvider()
        Dim bAssinaturaDigital() As Byte

        oRSA.SetHashAlgorithm("SHA1")

        bAssinaturaDigital = oRSA.CreateSignature(oSHA1.ComputeHash(System.Text.Encoding.ASCII.GetBytes(byChave)))

        Return Convert.ToBase64String(bAssinaturaDigital)
    End Function

    ''' <summary>
    ''' Adds an enveloped XML-DSig signature to oDocNFE in place. It signs the element whose Id
    ''' attribute is "ID" followed by byChave. For example, a chave of 123 gives the reference
    ''' "#ID123".
    ''' </summary>
    Private Sub geraAssinaturaDigitalXMLID(byTblFilial As Recordset, ByRef oDocNFE As XmlDocument, byChave As String)
        Dim xCertificado As X509Certificate2 = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"),
                                                                byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

        If xCertificado Is Nothing Then
            Throw New Exception("Certificado Digital não encontrado")
        ElseIf Not xCertificado.HasPrivateKey Then
            Throw New Exception("Certificado Digital deve possuir chave privada.")
        End If

        Dim Ref As Reference = New Reference()
        Ref.Uri = "#ID" & byChave
        Ref.DigestMethod = System.Security.Cryptography.Xml.SignedXml.XmlDsigSHA1Url
        ' The enveloped transform runs first so the Signature element is excluded from the digest,
        ' then C14N canonicalizes what remains.
        Ref.AddTransform(New XmlDsigEnvelopedSignatureTransform)
        Ref.AddTransform(New XmlDsigC14NTransform)

        Dim SignedXml As SignedXml = New SignedXml(oDocNFE)

        SignedXml.SigningKey = xCertificado.PrivateKey
        SignedXml.SignedInfo.SignatureMethod = System.Security.Cryptography.Xml.SignedXml.XmlDsigRSASHA1Url
        SignedXml.AddReference(Ref)
        SignedXml.ComputeSignature()

        ' KeyInfo is set after ComputeSignature and is not covered by SignedInfo. It only needs to
        ' be present before GetXml so the certificate is embedded in the output.
        Dim KeyInf As KeyInfo = New KeyInfo()
        KeyInf.AddClause(New KeyInfoX509Data(xCertificado))
        SignedXml.KeyInfo = KeyInf

        Dim xm As XmlElement = SignedXml.GetXml()

        ' The signature becomes the last child of the document root. ImportNode is required
        ' because GetXml builds the element in another document.
        oDocNFE.DocumentElement.AppendChild(oDocNFE.ImportNode(xm, True))
    End Sub

    ''' <summary>
    ''' Turns a decimal comma into a point, e.g. "12,50" becomes "12.50".
    ''' </summary>
    Public Function CPonto(byValor As String) As String
        CPonto = Replace(byValor, ",", ".")
    End Function

    ''' <summary>
    ''' Chooses the service path by link type on the homologation host. It then swaps in the
    ''' production host for any ambiente other than 2. A type matching no branch leaves RetornoLink
    ''' as passed in, with only the host swap applied. The result is always True.
    ''' </summary>
    Private Function LinkWebService(byTipoLink As MDFe_TipoLink, byUF As String, byAmbiente As Byte, byVersao As String, ByRef RetornoLink As String, byControleMDFE As Double) As Boolean
        LinkWebService = False

        If byTipoLink = MDFe_TipoLink.MDFeRecepcao Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFerecepcao/MDFeRecepcao.asmx"
        End If
        If byTipoLink = MDFe_TipoLink.MDFeRetRecepcao Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeRetRecepcao/MDFeRetRecepcao.asmx"
        End If
        If byTipoLink = MDFe_TipoLink.MDFeRecepcaoEvento Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeRecepcaoEvento/MDFeRecepcaoEvento.asmx"
        End If
        If byTipoLink = MDFe_TipoLink.MDFeConsulta Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeConsulta/MDFeConsulta.asmx"
        End If
        If byTipoLink = MDFe_TipoLink.MDFeStatusServico Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeStatusServico/MDFeStatusServico.asmx"
        End If
        If byTipoLink = MDFe_TipoLink.MDFeConsNaoEnc Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeConsNaoEnc/MDFeConsNaoEnc.asmx"
        End If
        If byTipoLink = MDFe_TipoLink.MDFeRecepcaoSinc Then
            RetornoLink = "https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeRecepcaoSinc/MDFeRecepcaoSinc.asmx"
        End If
        If byAmbiente <> 2 Then
            RetornoLink = Replace(RetornoLink, "https://mdfe-homologacao.svrs.rs.gov.br", "https://mdfe.svrs.rs.gov.br")
        End If

        Return True
    End Function

    ''' <summary>
    ''' Handles at most ten MDF-e of this branch flagged with DAMDFE = 1 per call. For each one it
    ''' sets the shared fProcessandoEvento and fControle state before calling SalvarMDFE.
    ''' </summary>
    Public Sub SalvarPDF(byTblFilial As Recordset)
        Dim SqlOperacao As String
        Dim TblLocaliza As New Recordset
        Dim vCaminho As String

        SqlOperacao = "SELECT TOP 10 Controle, DataMDFE"
        SqlOperacao = SqlOperacao & " FROM MovimentoMDFE"
        SqlOperacao = SqlOperacao & " WHERE ISNULL(DAMDFE,0) = 1"
        SqlOperacao = SqlOperacao & " AND FilialMDFE = " & byTblFilial.Fields("Codigo")
        TblLocaliza.Open(SqlOperacao, dbMDFE, True, 0, 10, 0, "")

        Do While Not TblLocaliza.EOF
            fProcessandoEvento = ProcessandoEvento.MDFE
            fControle = TblLocaliza.Fields("Controle")
            vCaminho = fRepositorio & fCommander.SoNumeros(byTblFilial.Fields("Documento"), "") & "\" & Format(TblLocaliza.Fields("DataMDFE"), "yyyy-MM") & "\MDF-e\"
            ' The folder is the repository plus the branch document stripped to letters and
            ' digits, then a yyyy-MM month folder and MDF-e. For example, "12.345/67" becomes
            ' "1234567".
            vCaminho = fRepositorio & Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "") & "\" & Format(TblLocaliza.Fields("DataMDFE"), "yyyy-MM") & "\MDF-e\"
            SalvarMDFE(vCaminho, TblLocaliza.Fields("Controle"), True)
            TblLocaliza.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Runs only when the branch has both insurance registration and MDF-e registration enabled. An
    ''' existing TransportadoraAverbacao row for this document gets one status flag set to 1 unless
    ''' it is already 1 or 3. Cancel takes precedence over close, and close over plain send. Without
    ''' a row, a new one is inserted unless cancelling; a close request with no row therefore
    ''' inserts a Status 1 row.
    ''' </summary>
    Private Sub GravaAverbacao(byTblFilial As Recordset, byControle As Double, Optional byCancelar As Boolean = False, Optional byEncerrar As Boolean = False)
        If fCommander.ValNull(byTblFilial.Fields("UsarAverbacao"), "**") = 0 Or fCommander.ValNull(byTblFilial.Fields("AverbacaoAverbaMDFe"), "**") = 0 Then
            Exit Sub
        End If

        Dim Sql As String
        Dim Recordset As New Recordset
        Dim tblCTeNF As Recordset = New Recordset

        Recordset.Open("SELECT Controle FROM TransportadoraAverbacao WHERE ControleOrigem = " & byControle, dbMDFE, True, 0, 10, 0, "")
        If Not Recordset.EOF Then
            If byCancelar Then
                tblCTeNF.Add("", Nothing, Recordset.TP.tpAutoInc)
                tblCTeNF.Add("StatusCancelar", 1, Recordset.TP.tpNumeric)
                fCommander.AtribuirDataOperador(tblCTeNF)
                dbMDFE.Execute("UPDATE TransportadoraAverbacao " & tblCTeNF.Update(False) & " WHERE ControleOrigem = " & byControle & " AND StatusCancelar NOT IN (1,3)")
                Exit Sub
            ElseIf byEncerrar Then
                tblCTeNF.Add("", Nothing, Recordset.TP.tpAutoInc)
                tblCTeNF.Add("StatusEncerrar", 1, Recordset.TP.tpNumeric)
                fCommander.AtribuirDataOperador(tblCTeNF)
                dbMDFE.Execute("UPDATE TransportadoraAverbacao " & tblCTeNF.Update(False) & " WHERE ControleOrigem = " & byControle & " AND StatusEncerrar NOT IN (1,3)")
                Exit Sub
            Else
                tblCTeNF.Add("", Nothing, Recordset.TP.tpAutoInc)
                tblCTeNF.Add("Status", 1, Recordset.TP.tpNumeric)
                fCommander.AtribuirDataOperador(tblCTeNF)
                dbMDFE.Execute("UPDATE TransportadoraAverbacao " & tblCTeNF.Update(False) & " WHERE ControleOrigem = " & byControle & " AND Status NOT IN (1,3)")
                Exit Sub
            End If
        End If

        If Not byCancelar Then
            Sql = "SELECT FilialMDFE, DataMDFE, SerieMDFE, NumeroMDFE, Chave,"
            ' Falls back to the text of Guid.Empty when neither insurance configuration query
            ' below finds a GUID.
            Sql = Sql & String.Format(" ISNULL(GUIDFilialAverbacao.GUID,'{0}') AS GUIDFilialAverbacao", Guid.Empty)
            Sql = Sql & " FROM MovimentoMDFE"
            Sql = Sql & " OUTER APPLY ("
            Sql = Sql & " SELECT TOP 1 GUID"
            Sql = Sql & " FROM ("
            ' Priority 1 is a branch insurance configuration enabled for MDF-e. Priority 2 is the
            ' Tipo 0 configuration whose code, user and password equal the branch's own fields.
            ' TOP 1 with ORDER BY Prioridade keeps the first that exists.
            Sql = Sql & " SELECT FA.GUID,"
            Sql = Sql & " 1 AS Prioridade"
            Sql = Sql & " FROM CRP0001..FilialAverbacao FA"
            Sql = Sql & " WHERE FA.Filial = MovimentoMDFE.FilialMDFE"
            Sql = Sql & " AND FA.AverbacaoAverbaMDFe = 1"
            Sql = Sql & " UNION"
            Sql = Sql & " SELECT FA2.GUID,"
            Sql = Sql & " 2 AS Prioridade"
            Sql = Sql & " FROM CRP0001..Filial F"
            Sql = Sql & " INNER JOIN CRP0001..FilialAverbacao FA2 "
            Sql = Sql & " ON FA2.Filial = F.Codigo"
            Sql = Sql & " AND FA2.Tipo = 0"
            Sql = Sql & " AND FA2.AverbacaoCodigo = F.AverbacaoCodigo"
            Sql = Sql & " AND FA2.AverbacaoUsuario = F.AverbacaoUsuario"
            Sql = Sql & " AND FA2.AverbacaoSenha = F.AverbacaoSenha"
            Sql = Sql & " WHERE F.Codigo = MovimentoMDFE.FilialMDFE"
            Sql = Sql & " AND F.AverbacaoAverbaMDFe = 1"
            Sql = Sql & " AND ("
            Sql = Sql & " ISNULL(F.AverbacaoCodigo, '') <> ''"
            Sql = Sql & " OR ISNULL(F.AverbacaoUsuario, '') <> ''"
            Sql = Sql & " OR ISNULL(F.AverbacaoSenha, '') <> ''"
            Sql = Sql & " OR ISNULL(F.AverbacaoAverbaCTe, 0) <> 0"
            Sql = Sql & " OR ISNULL(F.AverbacaoAverbaMDFe, 0) <> 0"
            Sql = Sql & " OR ISNULL(F.AverbacaoAverbaNFeCargaPropria, 0) <> 0"
            Sql = Sql & " OR ISNULL(F.AverbacaoAverbaOrdemColeta, 0) <> 0"
            Sql = Sql & " )"
            Sql = Sql & " ) X"
            Sql = Sql & " ORDER BY Prioridade"
            Sql = Sql & " ) AS GUIDFilialAverbacao"
            Sql = Sql & " WHERE Controle = " & byControle

            Recordset.Open(Sql, dbMDFE, True, 0, 10, 0, "")

            If Not Recordset.EOF Then
                Sql = ""

                Do While Not Recordset.EOF
                    tblCTeNF.Add("", Nothing, Recordset.TP.tpAutoInc)
                    ' "@Controle" is passed as text so the INSERT refers to the SQL variable that
                    ' the EXEC above it fills per row.
                    tblCTeNF.Add("Controle", "@Controle", Recordset.TP.tpNumeric)
                    tblCTeNF.Add("ControleOrigem", byControle, Recordset.TP.tpAutoInc)
                    tblCTeNF.Add("DocumentoTipo", "MDF-e", Recordset.TP.tpString)
                    tblCTeNF.Add("Status", 1, Recordset.TP.tpNumeric)
                    tblCTeNF.Add("Filial", Recordset.Fields("FilialMDFE"), Recordset.TP.tpNumeric)
                    tblCTeNF.Add("Data", Recordset.Fields("DataMDFE"), Recordset.TP.tpData)
                    tblCTeNF.Add("Serie", Recordset.Fields("SerieMDFE"), Recordset.TP.tpString)
                    tblCTeNF.Add("Numero", Recordset.Fields("NumeroMDFE"), Recordset.TP.tpNumeric)
                    tblCTeNF.Add("Chave", Recordset.Fields("Chave"), Recordset.TP.tpString)
                    tblCTeNF.Add("GUIDFilialAverbacao", Recordset.Fields("GUIDFilialAverbacao").ToString(), Recordset.TP.tpString)
                    fCommander.AtribuirDataOperador(tblCTeNF)
                    Sql = Sql & "EXEC RetornaIDTerminal " & fCommander.IDTerminal & ", @Controle OUTPUT;" & vbCrLf
                    Sql = Sql & "INSERT INTO TransportadoraAverbacao " & tblCTeNF.Insert(False) & ";" & vbCrLf

                    Recordset.MoveNext()
                Loop

                ' The variable is declared once at the head of the batch, so every EXEC/INSERT
                ' pair in one Execute call shares it.
                Sql = "DECLARE @Controle FLOAT;" & vbCrLf & Sql

                dbMDFE.Execute(Sql)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a branch currently at TpEmissaoMDFe 2 is switched to 1 in the Filial table. The
    ''' byTblFilial fields are not changed here, so the caller's recordset still reads 2.
    ''' </summary>
    Private Sub AlterarParaEmissaoNormal(ByRef byTblFilial As Recordset)
        If fCommander.ValNull(byTblFilial.Fields("TpEmissaoMDFe"), 1) <> 2 Then
            Exit Sub
        End If

        dbMDFE.Execute("UPDATE CRP0001..Filial SET TpEmissaoMDFe = 1 WHERE Codigo = " & byTblFilial.Fields("Codigo"))
    End Sub

    ''' <summary>
    ''' Creates one delivery occurrence per note linked to the MDF-e with this key, using the
    ''' configured occurrence code. It exits early when the key or that code is empty. A non-numeric
    ''' code makes CInt throw on the first note.
    ''' </summary>
    Private Sub GravaOcorrencaAutomatico(byMDFeChave As String)
        Dim Sql As String
        Dim chNFe As String = ""
        Dim tblLista As New Recordset
        Dim tblCTeNf As New Recordset
        Dim vOcorrenciaEntregaOcorrenciaMDFeCodigo As String

        If byMDFeChave = "" Then
            Exit Sub
        End If

        vOcorrenciaEntregaOcorrenciaMDFeCodigo = fCommander.ValNull(fCommander.BuscaEntradaPadrao("OcorrenciaEntregaOcorrenciaMDFeCodigo", dbMDFE), "")
        If vOcorrenciaEntregaOcorrenciaMDFeCodigo = "" Then
            Exit Sub
        End If

        ' The first half collects notes reached through CT-e documents (TipoDocumento 1); the
        ' second takes notes listed directly (TipoDocumento 3). UNION drops duplicate rows.
        Sql = "SELECT ConhecimentoNF.Chave, ConhecimentoNF.Numero, ConhecimentoNF.Serie "
        Sql = Sql & " FROM MovimentoMDFe"
        Sql = Sql & " INNER JOIN ManifestoMDFEDocumentos ON ManifestoMDFEDocumentos.ControleMDFE =  MovimentoMDFe.Controle"
        Sql = Sql & " INNER JOIN MovimentoCTE ON MovimentoCTE.Chave = ManifestoMDFEDocumentos.Chave"
        Sql = Sql & " INNER JOIN ConhecimentoE ON ConhecimentoE.Controle = MovimentoCTE.Controle"
        Sql = Sql & " INNER JOIN ConhecimentoNF ON ConhecimentoNF.ControleCTE = ConhecimentoE.Controle"
        Sql = Sql & " WHERE MovimentoMDFe.Chave = '" & Replace(byMDFeChave, "'", "''") & "'"
        Sql = Sql & " AND ManifestoMDFEDocumentos.TipoDocumento = 1"
        Sql = Sql & " UNION"
        Sql = Sql & " SELECT ManifestoMDFEDocumentos.Chave, ManifestoMDFEDocumentos.Numero, ManifestoMDFEDocumentos.Serie "
        Sql = Sql & " FROM MovimentoMDFe"
        Sql = Sql & " INNER JOIN ManifestoMDFEDocumentos ON ManifestoMDFEDocumentos.ControleMDFE =  MovimentoMDFe.Controle"
        Sql = Sql & " WHERE MovimentoMDFe.Chave = '" & Replace(byMDFeChave, "'", "''") & "'"
        Sql = Sql & " AND ManifestoMDFEDocumentos.TipoDocumento = 3"
        tblLista.Open(Sql, dbMDFE, True, 0, 10, 0, "")


        Do While Not tblLista.EOF
            '--Salva a Ocorrência Automatico
            tblCTeNf.Add("", Nothing, Recordset.TP.tpAutoInc)
            tblCTeNf.Add("Tipo", "NF-e", Recordset.TP.tpString)
            tblCTeNf.Add("Chave", tblLista.Fields("Chave"), Recordset.TP.tpString)
            tblCTeNf.Add("Numero", tblLista.Fields("Numero"), Recordset.TP.tpNumeric)
            tblCTeNf.Add("Serie", tblLista.Fields("Serie"), Recordset.TP.tpNumeric)
            tblCTeNf.Add("OcorrenciaCodigo", CInt(vOcorrenciaEntregaOcorrenciaMDFeCodigo), Recordset.TP.tpNumeric)
            tblCTeNf.Add("OcorrenciaData", Format(Now, "yyyy-MM-dd HH:mm:ss"), Recordset.TP.tpData)
            fCommander.AtribuirDataOperador(tblCTeNf)
            dbMDFE.Execute("OcorrenciaEntrega", tblCTeNf, fCommander.IDTerminal, "", True)
            ' Numbers are prepended, so notes 10 then 20 build "20, 10, ". Trim drops the trailing
            ' space and Left cuts two characters from the original length of 8, leaving "20, 10".
            ' With no notes the log shows empty brackets.
            chNFe = tblLista.Fields("Numero") & ", " & chNFe
            tblLista.MoveNext()
        Loop
        If Len(chNFe) >= 2 Then
            chNFe = Left(Trim(chNFe), Len(chNFe) - 2)
        End If
        ImprimeNovo(" Criado Ocorrência para Notas : [" & chNFe & "].", 0, 0, False, False, 0)
    End Sub
End Class
