Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Permissions
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports CentralDranolix.Net

Imports System.Net
Imports System.Security.Cryptography.Xml
Imports System.Net.Security

''' <summary>
''' Builds, signs, validates and transmits NF-e and CT-e delivery-proof events and NF-e
''' failed-delivery events queued in MovimentoComprovanteEntrega, plus their cancellations, and
''' writes each outcome back to the row. The status columns drive the queue. Rows with StatusEvento
''' = 1 or StatusCancelar = 1 are picked up; success sets 3 for an event or 4 for a cancellation,
''' and errors reach Imprime, which sets 2. Option Compare Text makes string comparisons here ignore
''' case, including the Select Case on UF and the certificate Subject match.
''' </summary>
Public Class NFeInsucessoEntrega
    ''' <summary>
    ''' Supplies the base folder (Caminho) for the log and schema files, the operator and terminal
    ''' ids passed to GravaHistoricoPedido, and the ValNull and SoNumeros helpers used when reading
    ''' fields.
    ''' </summary>
    Private fCommander As CentralDranolix.Net.Commander
    ''' <summary>
    ''' One connection carries every SELECT, UPDATE and EXEC in the class, including the branch
    ''' query that reaches CRP0001.dbo.Filial.
    ''' </summary>
    Private dbNFE As CentralDranolix.Net.Connection
    ''' <summary>
    ''' Guid of the queue row being processed. ValidationEventHandler and the catch in Processa have
    ''' no row argument, so they attach their messages to this row. Each reader and cancel loop sets
    ''' it per row and clears it before starting.
    ''' </summary>
    Private fErrGuid As Guid
    ''' <summary>
    ''' Set True by the cancellation loops and False by the event readers. ValidationEventHandler
    ''' and Processa pass it to Imprime as byCancelar; both also pass byErro False, so in those
    ''' calls it never picks a status column to change.
    ''' </summary>
    Private fErrCancelamento As Boolean = False
    ''' <summary>
    ''' Target namespaces handed to validaXML. Each must match the xmlns written into the event
    ''' strings built below, because the schema set is keyed by namespace.
    ''' </summary>
    Private fXmlNameSpaceCTe As String = "http://www.portalfiscal.inf.br/cte"
    Private fXmlNameSpaceNFe As String = "http://www.portalfiscal.inf.br/nfe"
    ''' <summary>
    ''' Re-entry guard. IniciaProcesso returns at once while a pass is running. Processa clears the
    ''' flag after an escaped exception; without that, every later call would return at once.
    ''' </summary>
    Private fRodando As Boolean

    ''' <summary>
    ''' Stores the connection and the helper object. It also assigns the process-wide
    ''' ServicePointManager validation callback, which accepts a server certificate only when
    ''' SslPolicyErrors is None. The assignment affects every HTTPS connection in the process that
    ''' goes through ServicePointManager, not only the web-service calls made here.
    ''' </summary>
    Sub New(ByVal byCommander As CentralDranolix.Net.Commander, ByVal byDB As CentralDranolix.Net.Connection)
        ServicePointManager.ServerCertificateValidationCallback = Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None
        dbNFE = byDB
        fCommander = byCommander
    End Sub
    ''' <summary>
    ''' Entry point. An exception escaping a pass is logged through Imprime against fErrGuid with
    ''' byErro False. The text is appended to that row's MensagemErroEvento, its status columns stay
    ''' as they are, and fRodando is reset so later calls can run.
    ''' </summary>
    Sub Processa()
        Try
            IniciaProcesso()
        Catch ex As Exception
            Call Imprime("Processando: " & ex.Message, fErrGuid, False, True, fErrCancelamento)
            fRodando = False
        End Try
    End Sub
    ''' <summary>
    ''' Runs one pass. It finds the branches (Filial) with at least one row waiting for an event or
    ''' a cancellation, loads each branch's document, timezone, certificate and CT-e version
    ''' settings, and runs six steps for it. LerInsucessoEntrega filters only by status and branch,
    ''' so it sees whatever rows the NF-e and CT-e readers before it left at StatusEvento = 1.
    ''' </summary>
    Sub IniciaProcesso()
        Dim tblFilial As New CentralDranolix.Net.Recordset
        Dim Sql As String = ""
        Dim tblConsulta As New CentralDranolix.Net.Recordset

        ' Checked and set before any query, so a second call made while this pass runs leaves
        ' here. The flag is reset at the end of the method and in the catch in Processa.
        If fRodando Then
            Exit Sub
        End If
        fRodando = True
        fErrGuid = System.Guid.Empty
        fErrCancelamento = False

        ' DISTINCT gives each branch one iteration however many rows it has waiting. The OR covers
        ' branches that only have cancellations pending.
        Sql = "SELECT DISTINCT Filial FROM MovimentoComprovanteEntrega WHERE (StatusEvento = 1 OR StatusCancelar = 1)"
        tblConsulta.Open(Sql, dbNFE, True, 0, 10, 0, "")
        Do While Not tblConsulta.EOF
            fErrGuid = System.Guid.Empty
            ' CodigoIBGE comes from UFRegiao, joined on the branch's UF, and becomes cOrgao or
            ' cOrgaoAutor in several events. The certificate columns feed ObterCertificado,
            ' VersaoCTE picks the CT-e event version and schema file, and UF picks the CT-e
            ' web-service host.
            Sql = "SELECT Filial.Codigo, Filial.TipoDocumento, Filial.Documento, Filial.HorarioVerao, Filial.FusoHorario, UFRegiao.CodigoIBGE, Filial.AmbienteNFE,"
            Sql &= " Filial.Certificado,Filial.CertificadoBase64, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha,"
            Sql &= " Filial.VersaoCTE, Filial.UF"
            Sql &= " FROM CRP0001.dbo.Filial AS Filial"
            Sql &= " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
            ' The branch code is concatenated as a bare number. Each outer iteration re-opens
            ' tblFilial with this query, replacing the previous branch's rows.
            Sql = Sql & " WHERE Filial.Codigo = " & tblConsulta.Fields("Filial")
            tblFilial.Open(Sql, dbNFE, True, 0, 10, 0, "")
            ' Each step receives tblFilial positioned on the current branch row and reads its
            ' fields directly, so none of them may move the recordset.
            Do While Not tblFilial.EOF
                ' Order per branch: NF-e delivery proofs, their cancellations, CT-e delivery
                ' proofs, their cancellations, then failed-delivery events and their
                ' cancellations. Each cancel step handles at most one row per pass because of its
                ' TOP 1 query.
                Call LerComprovanteEntregaNFe(tblFilial)
                Call CancelarComprovanteEntregaNFe(tblFilial)
                Call LerComprovanteEntregaCTe(tblFilial)
                Call CancelarComprovanteEntregaCTe(tblFilial)
                Call LerInsucessoEntrega(tblFilial)
                Call CancelarInsucessoEntrega(tblFilial)
                tblFilial.MoveNext()
            Loop
            tblConsulta.MoveNext()
        Loop
        ' Reached only when nothing escaped. Otherwise Processa clears the flag.
        fRodando = False
    End Sub
    ''' <summary>
    ''' Returns the UTC offset appended to every event timestamp. A blank byFusoHorario gives
    ''' -03:00, or -02:00 when byHorarioVerao is any non-zero value. A six-character value is used
    ''' as given, and when byHorarioVerao is exactly 1 its hour is reduced by one, so -03:00 becomes
    ''' -02:00 and -04:00 becomes -03:00. Any other length falls back to -03:00, and byHorarioVerao
    ''' is then ignored.
    ''' </summary>
    Private Function FusoHorario(ByVal byHorarioVerao As Byte, ByVal byFusoHorario As String) As String
        Dim lFuso As Long

        FusoHorario = "-03:00"
        If Trim(byFusoHorario) = "" Then
            If byHorarioVerao = 0 Then
                FusoHorario = "-03:00"
            Else
                FusoHorario = "-02:00"
            End If
            Exit Function
        End If
        If Len(byFusoHorario) = 6 Then
            FusoHorario = byFusoHorario
            If byHorarioVerao = 1 Then
                ' Mid(…, 2, 2) takes the two hour digits after the sign, and the implicit
                ' conversion to Long throws for non-digit text. Format "00" below keeps two
                ' digits, so 3 - 1 prints as "02".
                lFuso = Mid(byFusoHorario, 2, 2)
                lFuso = lFuso - 1
                ' Reassembles the value as sign, two-digit hour and the ":MM" part taken from
                ' position 4: "-03:00" becomes "-" & "02" & ":00".
                FusoHorario = Mid(byFusoHorario, 1, 1) & Format(lFuso, "00") & Mid(byFusoHorario, 4, 3)
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the SHA-1 digest of the text's bytes in the platform default encoding, as Base64.
    ''' The 20-byte digest always gives a 28-character string. Callers hash the access key
    ''' concatenated with the Base64 image, so changing either the key or the image changes the hash
    ''' sent in the event.
    ''' </summary>
    Private Function CalculaHashToBase64String(ByVal byTexto As String) As String
        Dim oBytes() As Byte

        ' Encoding.Default depends on the platform and machine, so the same text can give
        ' different bytes, and a different hash, on another system.
        oBytes = System.Text.Encoding.Default.GetBytes(byTexto)
        Dim oSHA1 As New System.Security.Cryptography.SHA1CryptoServiceProvider
        oBytes = oSHA1.ComputeHash(oBytes)
        CalculaHashToBase64String = System.Convert.ToBase64String(oBytes)
    End Function
    ''' <summary>
    ''' Signs oDocNFE in place with the branch certificate. It adds one reference to "#ID" &amp;
    ''' byChave, which must equal the Id attribute the caller wrote on infEvento, computes the
    ''' signature, and appends the Signature element, with the certificate in KeyInfo, as the last
    ''' child of the root. Callers sign the bare evento or eventoCTe before wrapping it in
    ''' envEvento, so the Signature stays inside the event element. It throws when no certificate is
    ''' found or the certificate has no private key.
    ''' </summary>
    Private Sub geraAssinaturaDigitalXMLID(byTblFilial As CentralDranolix.Net.Recordset, ByRef oDocNFE As System.Xml.XmlDocument, ByVal byChave As String)
        Dim oCertDigital As X509Certificate2
        Dim oAssinaturaDigital As SignedXml
        Dim oDadosChaveObjects As KeyInfo
        Dim oRef As Reference
        Dim oXmlSig As System.Xml.XmlElement

        ' The same five branch columns are passed by every caller, so the signing certificate and
        ' the TLS client certificate come from the same source.
        oCertDigital = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
        If oCertDigital Is Nothing Then
            Throw New Exception("Certificado Digital não encontrado")
        End If
        If oCertDigital.HasPrivateKey = False Then
            Throw New Exception("Certificado Digital deve possuir chave privada.")
        End If
        oRef = New Reference
        ' SignedXml resolves the fragment by looking for an element whose Id attribute is "ID" &
        ' byChave. If no element matches, ComputeSignature throws and the caller's Catch logs it.
        oRef.Uri = "#ID" & byChave
        ' Transforms apply in the order added: enveloped-signature first, then canonical XML
        ' without comments.
        oRef.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        oRef.AddTransform(New XmlDsigC14NTransform())
        oAssinaturaDigital = New SignedXml(oDocNFE)
        ' SigningKey must be set before ComputeSignature.
        oAssinaturaDigital.SigningKey = oCertDigital.PrivateKey
        oAssinaturaDigital.AddReference(oRef)
        oAssinaturaDigital.ComputeSignature()
        ' KeyInfo is attached after ComputeSignature. It is not part of SignedInfo, so it does not
        ' affect the signature value, and GetXml still includes it.
        oDadosChaveObjects = New KeyInfo
        oDadosChaveObjects.AddClause(New KeyInfoX509Data(oCertDigital))
        oAssinaturaDigital.KeyInfo = oDadosChaveObjects
        oXmlSig = oAssinaturaDigital.GetXml
        ' ImportNode is needed because GetXml builds the element outside oDocNFE. Appending to
        ' DocumentElement places Signature after infEvento.
        oDocNFE.DocumentElement.AppendChild(oDocNFE.ImportNode(oXmlSig, True))
    End Sub

    ''' <summary>
    ''' Resolves the branch certificate. A blank CertificadoA3 means a certificate file. Its bytes
    ''' come from CertificadoBase64 when that is neither DBNull nor empty, otherwise from the
    ''' Certificado string in the default encoding, and they are opened with bySenha. A non-blank
    ''' CertificadoA3 is a subject looked up in the current user's store, and that lookup may return
    ''' Nothing. Each certificate found has its NotAfter passed to fCommander.GravaEntradaPadrao
    ''' under "DATA VALIDADE CERTIFICADO".
    ''' </summary>
    Function ObterCertificado(ByVal byCertificadoBase64 As Object, ByVal byCertificado As String, ByVal bySenha As String, ByVal byCertificadoA3 As String, ByVal byCertificadoA3Senha As String) As X509Certificate2
        ' This instance is replaced on both paths before anything is returned.
        Dim oCertDigital As New X509Certificate2
        Dim CertificadoBytes() As Byte

        If Trim(byCertificadoA3) = "" Then
            If IsDBNull(byCertificadoBase64) = False Then
                ' Convert.FromBase64String throws FormatException on text that is not valid
                ' Base64. The exception goes to the caller.
                If byCertificadoBase64 <> "" Then
                    CertificadoBytes = Convert.FromBase64String(byCertificadoBase64)
                Else
                    CertificadoBytes = System.Text.Encoding.Default.GetBytes(byCertificado)
                End If
            Else
                CertificadoBytes = System.Text.Encoding.Default.GetBytes(byCertificado)
            End If
            ' Both checks raise the same message before X509Certificate2 is built from nothing.
            ' With no Base64 value and an empty Certificado, GetBytes returns zero bytes and the
            ' Length check stops it.
            If IsNothing(CertificadoBytes) Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
            End If
            If CertificadoBytes.Length = 0 Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
            End If
            ' A wrong password or unreadable data throws CryptographicException here. Callers
            ' catch it, either directly or around geraAssinaturaDigitalXMLID.
            oCertDigital = New X509Certificate2(CertificadoBytes, bySenha)
            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", oCertDigital.NotAfter.ToString, dbNFE, 0)
            Return oCertDigital
        Else
            ' When no subject matches, Nothing is returned. geraAssinaturaDigitalXMLID turns that
            ' into an exception, and the transmit and cancel methods hit a NullReferenceException
            ' on NotAfter, which their Catch logs as a certificate read error.
            oCertDigital = obterCertificadoRepositorio(byCertificadoA3)
            If oCertDigital IsNot Nothing Then
                fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", oCertDigital.NotAfter.ToString, dbNFE, 0)
            End If
            Return oCertDigital
        End If
    End Function
    ''' <summary>
    ''' Returns the first certificate in the CurrentUser "My" store whose Subject equals the
    ''' argument in full, ignoring case under Option Compare Text. Returns Nothing when no
    ''' certificate matches.
    ''' </summary>
    Public Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As X509Certificate2
        'Este procedimento utiliza um Subject para localizar um certificado no Repositorio

        Dim certDigital As X509Certificate2 = Nothing

        Dim store As New X509Store("My", StoreLocation.CurrentUser)
        Try
            ' OpenExistingOnly makes Open throw rather than create the store when it does not
            ' exist. Finally closes the store whether or not a match was found.
            store.Open(OpenFlags.OpenExistingOnly)
            Dim ObjetoColecao As X509Certificate2Enumerator = store.Certificates.GetEnumerator()

            While ObjetoColecao.MoveNext()

                Dim cert As X509Certificate2 = ObjetoColecao.Current

                ' A partial subject does not match, because the whole distinguished-name string is
                ' compared.
                If cert.Subject = sCertificadoSubject Then
                    certDigital = cert
                    Exit While
                End If
            End While
        Finally
            store.Close()
        End Try

        obterCertificadoRepositorio = certDigital

    End Function
    ''' <summary>
    ''' Validates the document against one XSD by reading its InnerXml through a validating
    ''' XmlReader. Because a ValidationEventHandler is attached, schema errors do not throw: each
    ''' one reaches ValidationEventHandler, which appends it to the current row's message, and
    ''' reading continues. A schema file that cannot be loaded, or malformed XML, still throws to
    ''' the caller. Line and column in the messages refer to the InnerXml string, not to a formatted
    ''' file.
    ''' </summary>
    Private Sub validaXML(ByVal byXML As XmlDocument, ByVal byXSD As String, ByVal byXmlNameSpace As String)
        Dim sc As XmlSchemaSet
        Dim settings As XmlReaderSettings
        Dim reader As XmlReader

        sc = New XmlSchemaSet()
        ' The namespace must match the schema's targetNamespace. Add reads the file from
        ' Caminho\Schema right away.
        sc.Add(byXmlNameSpace, byXSD)
        settings = New XmlReaderSettings()
        settings.ValidationType = ValidationType.Schema
        settings.Schemas = sc
        ' Both handlers receive every validation error, and ValidationCallBack does nothing with
        ' it. Warnings are not reported, because ReportValidationWarnings is not set.
        AddHandler settings.ValidationEventHandler, AddressOf ValidationEventHandler
        AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBack

        ' Validation runs over a re-serialized copy of the document, so oDocNFE itself is not
        ' changed.
        reader = XmlReader.Create(New System.IO.StringReader(byXML.InnerXml), settings)

        ' Reading to the end is what drives the validation. The content itself is discarded.
        While reader.Read()
        End While

        reader.Close()
    End Sub
    ''' <summary>
    ''' Empty second handler. It gets the same events as ValidationEventHandler.
    ''' </summary>
    Public Sub ValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
    End Sub
    ''' <summary>
    ''' Logs one schema error with its line and column against fErrGuid, passing byErro False. The
    ''' row's message grows but neither status column changes. The status re-checks after validaXML
    ''' therefore react to errors set elsewhere, such as a failed signature, and not to schema
    ''' errors.
    ''' </summary>
    Public Sub ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Call Imprime(("Erro na linha: " & e.Exception.LineNumber & ", coluna: " & e.Exception.LinePosition & ", mensagem: " & e.Exception.Message).ToString, fErrGuid, False, True, fErrCancelamento)
    End Sub

    ''' <summary>
    ''' Central logger and error recorder. It appends a time-stamped line to a daily file under
    ''' Caminho\log. When byGravar is True, it also puts the current date-time and the message in
    ''' front of MensagemErroEvento for rows with byGuid, so the newest message comes first. When
    ''' byErro is True as well, it sets StatusCancelar (byCancelar True) or StatusEvento to
    ''' byStatusErro, or to 2 when byStatusErro is 0. Callers pass 3 or 4 to close a row on a
    ''' duplicate-event reply.
    ''' </summary>
    Private Sub Imprime(ByRef byMSG As String, ByVal byGuid As Guid, Optional ByVal byErro As Boolean = True, Optional ByVal byGravar As Boolean = True, Optional ByVal byCancelar As Boolean = False, Optional ByVal byStatusErro As Byte = 0)
        Dim tblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim updateMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset

        ' On Error Resume Next covers only the file block. A missing log folder or a locked file
        ' is skipped so logging cannot stop processing, and On Error GoTo 0 restores normal errors
        ' before the database work.
        On Error Resume Next
        ' File number 9 is fixed. Closing it first releases a handle left open by an earlier
        ' failed write. The file name carries the day in yyyy-MM-dd form and is opened for append.
        FileClose(9)
        FileOpen(9, fCommander.Caminho & "\log\ComprovanteEntrega " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        Call PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        On Error GoTo 0
        If byGravar Then
            ' Selects by Guid and reads back the existing message, so the new text can be put in
            ' front of it rather than replacing it.
            tblMovimentoComprovanteEntrega.Open("SELECT MensagemErroEvento, Guid, Chave FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE, True, 0, 10, 0, "")
            Do While Not tblMovimentoComprovanteEntrega.EOF
                Call updateMovimentoComprovanteEntrega.Add("", Nothing, Recordset.TP.Numero)
                ' The new text goes first, followed by a blank line and the stored text. Single
                ' quotes in byMSG are doubled before being added.
                Call updateMovimentoComprovanteEntrega.Add("MensagemErroEvento", FormatDateTime(Now) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & tblMovimentoComprovanteEntrega.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                ' Empty Then branch: with byErro False only the message is written and no status
                ' changes.
                If Not byErro Then
                Else
                    If byCancelar Then
                        ' A non-zero byStatusErro overrides the default 2. Duplicate-event replies
                        ' pass 3 for events and 4 for cancellations, closing the row instead of
                        ' flagging it.
                        If byStatusErro > 0 Then
                            Call updateMovimentoComprovanteEntrega.Add("StatusCancelar", byStatusErro, Recordset.TP.Numero)
                        Else
                            Call updateMovimentoComprovanteEntrega.Add("StatusCancelar", 2, Recordset.TP.Numero)
                        End If
                    Else
                        If byStatusErro > 0 Then
                            Call updateMovimentoComprovanteEntrega.Add("StatusEvento", byStatusErro, Recordset.TP.Numero)
                        Else
                            Call updateMovimentoComprovanteEntrega.Add("StatusEvento", 2, Recordset.TP.Numero)
                        End If

                    End If
                End If

                ' Called on every update batch in the class just before Update, so
                ' AtribuirDataOperador runs for each write.
                Call fCommander.AtribuirDataOperador(updateMovimentoComprovanteEntrega)
                ' Uses the Guid read back from the row, one UPDATE per row found.
                dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & updateMovimentoComprovanteEntrega.Update(False) & " WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'")
                tblMovimentoComprovanteEntrega.MoveNext()
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Builds and sends one failed-delivery event (tpEvento 110192) per row of this branch with
    ''' StatusEvento = 1. For each row it takes a lot number, hashes the key plus the image,
    ''' resolves the environment, and builds the event with attempt time, optional attempt count,
    ''' reason, optional justification and GPS. It then signs the event, wraps it in envEvento with
    ''' idLote, stores xml, lot and tpAmb, validates, re-reads the status and transmits unless the
    ''' status is now 2.
    ''' </summary>
    Private Sub LerInsucessoEntrega(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim tblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim tblConsulta As New CentralDranolix.Net.Recordset
        Dim updateMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim Lote As Long
        Dim FusoHorarioEvento As String
        Dim ChaveEvento As String
        ' Kept as a string so it concatenates directly into the Id and into the tpEvento element.
        Dim tpEvento As String = "110192"
        Dim HashEvento As String
        Dim oDocNFE As New XmlDocument
        Dim sValor As String
        Dim tpAmb As Integer


        ' Cleared before the query so a message raised before the first row is not attached to a
        ' row from an earlier step.
        fErrGuid = System.Guid.Empty
        sValor = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.tpAmb,"
        sValor = sValor & " MovimentoComprovanteEntrega.DataEvento, MovimentoComprovanteEntrega.nTentativa, MovimentoComprovanteEntrega.xJustMotivo, MovimentoComprovanteEntrega.Latitude,"
        sValor = sValor & " MovimentoComprovanteEntrega.Longitude, MovimentoComprovanteEntrega.ImagemBase64, MovimentoComprovanteEntrega.StatusEvento, MovimentoComprovanteEntrega.DataHoraTentativaEntrega, MovimentoComprovanteEntrega.tpMotivo"
        sValor = sValor & " FROM MovimentoComprovanteEntrega"
        ' No Origem filter here, unlike the two delivery-proof readers.
        sValor = sValor & " WHERE MovimentoComprovanteEntrega.StatusEvento = 1"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        tblMovimentoComprovanteEntrega.Open(sValor, dbNFE, True, 0, 10, 0, "")
        Do While Not tblMovimentoComprovanteEntrega.EOF
            fErrGuid = tblMovimentoComprovanteEntrega.Fields("Guid")
            fErrCancelamento = False
            ' MAX over the whole table. With 41 as the highest LoteEvento, the lot is 42. The lot
            ' is written to the row before the next iteration, so the next row's query sees it and
            ' gets 43.
            tblConsulta.Open("SELECT MAX(LoteEvento) AS LoteEvento FROM MovimentoComprovanteEntrega ", dbNFE, True, 0, 10, 0, "")
            Lote = fCommander.ValNull(tblConsulta.Fields("LoteEvento"), "**") + 1
            ' Recomputed per row from the same branch fields, so every row of a branch gets the
            ' same offset.
            FusoHorarioEvento = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

            'Calculo Hash
            HashEvento = CalculaHashToBase64String(tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & tblMovimentoComprovanteEntrega.Fields("ImagemBase64"))

            ' A tpAmb stored on the row takes priority. 0 falls back to the branch's AmbienteNFE.
            ' The resolved value is written back with the XML and picks the web-service host: 2 is
            ' homologation, anything else production.
            tpAmb = fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("tpAmb"), "**")
            If tpAmb = 0 Then
                tpAmb = fCommander.ValNull(byTblFilial.Fields("AmbienteNFE"), "**")
            End If
            ' The Id suffix is tpEvento, the access key and the sequence padded to two digits, so
            ' sequence 1 gives "110192" + key + "01". The same string is passed to the signer as
            ' its reference target.
            ChaveEvento = tpEvento & tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & Format(tblMovimentoComprovanteEntrega.Fields("SequenciaEvento"), "00")
            sValor = " <evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
            sValor = sValor & " <infEvento Id=""ID" & ChaveEvento & """>"
            ' cOrgao is fixed at 92 in this event and its cancellation; the NF-e delivery-proof
            ' events use 91.
            sValor = sValor & " <cOrgao>92</cOrgao>"
            sValor = sValor & " <tpAmb>" & tpAmb & "</tpAmb>"
            ' TipoDocumento 2 writes the branch document as an 11-digit CPF: the SoNumeros result
            ' is converted to Double and zero-padded, so 1234567890 becomes 01234567890. Any other
            ' type writes a CNPJ: non-alphanumeric characters are removed and the rest is
            ' left-padded to 14, so "1.234/0001-00" becomes "00001234000100".
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                sValor = sValor & " <CPF>" & Format(CDbl(fCommander.SoNumeros(CStr(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0))), "")), "00000000000") & "</CPF>"
            Else
                sValor = sValor & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
            End If
            sValor = sValor & " <chNFe>" & tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & "</chNFe>"
            ' Timestamps are the row's DataEvento in the form yyyy-MM-ddTHH:mm:ss plus the branch
            ' offset, for example ending in T14:05:09-03:00. The same DataEvento is reused for
            ' dhHashTentativaEntrega below.
            sValor = sValor & " <dhEvento>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhEvento>"
            sValor = sValor & " <tpEvento>" & tpEvento & "</tpEvento>"
            sValor = sValor & " <nSeqEvento>" & tblMovimentoComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
            sValor = sValor & " <verEvento>1.00</verEvento>"
            sValor = sValor & " <detEvento versao=""1.00"">"
            sValor = sValor & " <descEvento>Insucesso na Entrega da NF-e</descEvento>"
            ' The author code is the first two characters of the access key, not the branch's
            ' CodigoIBGE.
            sValor = sValor & " <cOrgaoAutor>" & Left(tblMovimentoComprovanteEntrega.Fields("ChaveEvento"), 2) & "</cOrgaoAutor>"
            sValor = sValor & " <verAplic>1.00</verAplic>"

            ' The attempt time has its own column, DataHoraTentativaEntrega, but uses the same
            ' offset as dhEvento.
            sValor = sValor & " <dhTentativaEntrega>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataHoraTentativaEntrega")), "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhTentativaEntrega>"
            ' nTentativa is written only when it is greater than zero, so 0 or NULL leaves the
            ' element out.
            If fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("nTentativa"), "**") > 0 Then
                sValor = sValor & " <nTentativa>" & tblMovimentoComprovanteEntrega.Fields("nTentativa") & "</nTentativa>"
            End If
            sValor = sValor & " <tpMotivo>" & tblMovimentoComprovanteEntrega.Fields("tpMotivo") & "</tpMotivo>"
            ' The justification is optional and trimmed. A blank value leaves the element out.
            If Trim(fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("xJustMotivo"), "")) <> "" Then
                sValor = sValor & " <xJustMotivo>" & Trim(tblMovimentoComprovanteEntrega.Fields("xJustMotivo")) & "</xJustMotivo>"
            End If
            'Latitude / longitude
            If fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("Latitude"), "") <> "" And fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("Longitude"), "") <> "" Then
                ' Appending "." before Split ensures a second element even without a decimal
                ' point. The fraction is right-padded to six digits, so "-23.5" gives "-23.500000"
                ' and "-23" gives "-23.000000". A longer fraction is kept as it is, because
                ' PadRight never truncates.
                Dim vLatitude() As String = Split(tblMovimentoComprovanteEntrega.Fields("Latitude") & ".", ".")
                Dim cLatitude As String = vLatitude(0) & "." & vLatitude(1).PadRight(6, "0"c)
                Dim vLongitude() As String = Split(tblMovimentoComprovanteEntrega.Fields("Longitude") & ".", ".")
                Dim cLongitude As String = vLongitude(0) & "." & vLongitude(1).PadRight(6, "0"c)
                sValor = sValor & " <latGPS>" & cLatitude & "</latGPS>"
                sValor = sValor & " <longGPS>" & cLongitude & "</longGPS>"
                ' When either fraction did not already have exactly six digits, the padded strings
                ' are written back to Latitude and Longitude. A seven-digit fraction also triggers
                ' this write, with unchanged text.
                If vLatitude(1).Length <> 6 Or vLongitude(1).Length <> 6 Then
                    Call updateMovimentoComprovanteEntrega.Add("", Nothing, Recordset.TP.Numero)
                    Call updateMovimentoComprovanteEntrega.Add("Latitude", cLatitude, Recordset.TP.Texto)
                    Call updateMovimentoComprovanteEntrega.Add("Longitude", cLongitude, Recordset.TP.Texto)
                    Call fCommander.AtribuirDataOperador(updateMovimentoComprovanteEntrega)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & updateMovimentoComprovanteEntrega.Update(False) & " WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'")
                End If
            End If
            ' The hash was computed at the top of the iteration from the key and the image.
            sValor = sValor & " <hashTentativaEntrega>" & HashEvento & "</hashTentativaEntrega>"
            sValor = sValor & " <dhHashTentativaEntrega>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhHashTentativaEntrega>"
            sValor = sValor & " </detEvento>"
            sValor = sValor & " </infEvento>"
            sValor = sValor & " </evento>"
            ' Replaces the document's previous content, so one XmlDocument serves every row.
            oDocNFE.LoadXml(sValor)
            ' A signing failure sets StatusEvento to 2 through Imprime but does not end the
            ' iteration. The unsigned event is still wrapped and stored, and the status re-check
            ' below keeps it from being sent.
            Try
                Call geraAssinaturaDigitalXMLID(byTblFilial, oDocNFE, ChaveEvento)
            Catch ex As Exception
                Call Imprime("Erro gerando assinatura certificado", tblMovimentoComprovanteEntrega.Fields("Guid"), True, True, False, 2)
            End Try
            ' Wrapping comes after signing, so the Signature stays inside evento and the new root,
            ' envEvento, carries the lot number. Assigning InnerXml replaces the whole document.
            oDocNFE.InnerXml = "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> <idLote>" & Lote & "</idLote>" & oDocNFE.OuterXml & "</envEvento>"
            ' Stores the lot, the full envelope and the resolved tpAmb before validation, so they
            ' are saved even if the row is later skipped.
            Call updateMovimentoComprovanteEntrega.Add("", Nothing, Recordset.TP.Numero)
            Call updateMovimentoComprovanteEntrega.Add("LoteEvento", Lote, Recordset.TP.Numero)
            Call updateMovimentoComprovanteEntrega.Add("xml", oDocNFE.OuterXml, Recordset.TP.Texto)
            Call updateMovimentoComprovanteEntrega.Add("tpAmb", tpAmb, Recordset.TP.Numero)
            Call fCommander.AtribuirDataOperador(updateMovimentoComprovanteEntrega)
            dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & updateMovimentoComprovanteEntrega.Update(False) & " WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'")

            ' Schema errors only add text to the row's message; they do not block the transmission
            ' below.
            Call validaXML(oDocNFE, fCommander.Caminho & "\Schema\envEventoInsucessoNFe_v1.00.xsd", fXmlNameSpaceNFe)
            ' Reads the status fresh from the database, because Imprime may have changed it during
            ' this iteration; a signing failure sets 2.
            tblConsulta.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
            If tblConsulta.Fields("StatusEvento") <> 2 Then
                'Transmitir
                Call TransmiteInsucessoEntrega(oDocNFE, tblMovimentoComprovanteEntrega.Fields("ChaveEvento"), tblMovimentoComprovanteEntrega.Fields("Guid"), byTblFilial, tpAmb)
            End If
            ' Moves to the next queued row of this branch. The XmlDocument and the update
            ' recordset carry over to it.
            tblMovimentoComprovanteEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Sends the envelope to the failed-delivery web service and records the reply. Certificate
    ''' problems, transport errors and reply-parsing errors each end in Imprime's defaults, which
    ''' set StatusEvento to 2. The reply is loaded into a DataSet and only the first infEvento row
    ''' is read. cStat 135 or 136 marks the row 3 with protocol, registration time, reply XML and
    ''' distribution XML; 573 marks it 3 through Imprime; any other value marks it 2.
    ''' </summary>
    Private Sub TransmiteInsucessoEntrega(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byAmbiente As Integer)
        Dim cCert As X509Certificate2
        Dim oResultado As System.Xml.XmlElement
        Dim oRetornoNfe As System.Data.DataSet
        Dim tblConsultaMotivo As CentralDranolix.Net.Recordset
        Dim tblUpdate As New CentralDranolix.Net.Recordset
        Dim msg As String
        Dim oAssinatura As VeldaTia.Net.NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
        cCert = New X509Certificate2
        Try
            cCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            ' A certificate past NotAfter is not used. When ObterCertificado returns Nothing, this
            ' line throws and the Catch below handles it.
            If cCert.NotAfter < Now Then
                msg = "CERTIFICADO VENCEU EM [" & cCert.NotAfter.ToString & "]."
                Call Imprime(msg, byGuid)
                Exit Sub
            End If
        Catch ex As Exception
            msg = "Erro ao ler Certificado. Correção Chave:  [" & byGuid.ToString & "]"
            Call Imprime(msg, byGuid)
            Exit Sub
        End Try
        Try
            oAssinatura = New VeldaTia.Net.NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
            ' byAmbiente 2 selects the homologation host, any other value production. The Integer
            ' is narrowed to Byte by the call.
            oAssinatura.Url = RetornaLinkWebServiceInsucessoEntregaNFe(byAmbiente)
            ' The client certificate authenticates the TLS connection. It comes from the same
            ' branch columns that signed the XML.
            oAssinatura.ClientCertificates.Add(cCert)
            oResultado = oAssinatura.nfeRecepcaoEventoNF(byXML)
        Catch ex As Exception
            msg = "Erro. Guid: '" & byGuid.ToString & "' - " & ex.Message
            Call Imprime(msg, byGuid)
            Exit Sub
        End Try
        Try
            oRetornoNfe = New System.Data.DataSet
            ' DataSet.ReadXml infers tables from element names, so infEvento becomes a table whose
            ' first row holds cStat, xMotivo, nProt, dhRegEvento and chNFe. A reply without that
            ' table throws here and the Catch logs it.
            oRetornoNfe.ReadXml(XmlReader.Create(New StringReader(oResultado.OuterXml)))
            ' cStat is compared as a number after implicit conversion of the cell value.
            If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 135 Or oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 136 Then
                tblConsultaMotivo = New CentralDranolix.Net.Recordset
                tblConsultaMotivo.Open("SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE, True, 0, 10, 0, "")
                ' The success update runs only when the row can still be read back; otherwise
                ' nothing is written.
                If Not tblConsultaMotivo.EOF Then
                    Dim XMLDistribuicao As String
                    ' Combines the sent envelope with the first retEnvEvento of the reply.
                    XMLDistribuicao = GerarXMLDistribuicaoNFE(byXML.OuterXml, oResultado.OuterXml)
                    Call tblUpdate.Add("", Nothing, Recordset.TP.Numero)
                    ' The reply text goes in front of the stored messages, newest first.
                    Call tblUpdate.Add("MensagemErroEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & tblConsultaMotivo.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                    ' 3 is the success state for events. The readers select only 1, so the row is
                    ' not sent again.
                    Call tblUpdate.Add("StatusEvento", 3, Recordset.TP.Numero)
                    Call tblUpdate.Add("ProtocoloEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    Call tblUpdate.Add("DataProtocoloEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    Call tblUpdate.Add("XMLResposta", oResultado.OuterXml, Recordset.TP.Texto)
                    Call tblUpdate.Add("XMLDistribuicao", XMLDistribuicao, Recordset.TP.Texto)
                    Call fCommander.AtribuirDataOperador(tblUpdate)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblUpdate.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")
                    msg = "Conhecimento ref. Chave : [" & oRetornoNfe.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    ' byGravar False writes only to the log file, since the row was just updated.
                    Call Imprime(msg, byGuid, False, False)
                End If
            Else
                ' A duplicate reply is treated as already registered: Imprime closes the row with
                ' status 3 instead of 2.
                If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                    ' Duplicidade de evento
                    msg = "Insucesso de Entrega: [" & byChave & "]. validado devido Erro: " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid, True, True, False, 3)
                Else
                    msg = "Erro. " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    ' Any other cStat uses Imprime's defaults, so StatusEvento becomes 2 and the
                    ' reply text is kept in the row's message.
                    Call Imprime(msg, byGuid)
                End If
            End If
        Catch ex As Exception
            msg = "Erro ao tentar receber retorno do Insucesso de Entrega. Chave: [" & byChave & "]. Erro: " & ex.Message
            Call Imprime(msg, byGuid)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the distribution document. It holds an XML declaration, a ProcEventoNFe root with
    ''' versao 1.00 in the NF-e namespace, the sent XML as the first child and, when the reply is
    ''' not blank, the first retEnvEvento element of the reply as the second child. Callers pass the
    ''' whole envEvento envelope as byXML. If the reply has no retEnvEvento, xmlRetorno stays
    ''' Nothing and the method throws.
    ''' </summary>
    Private Function GerarXMLDistribuicaoNFE(ByVal byXML As String, ByVal byXMLProt As String) As String
        Dim oDocNFE As XmlDocument = New XmlDocument()
        Dim oNodeNFE As XmlElement = oDocNFE.CreateElement("ProcEventoNFe", "http://www.portalfiscal.inf.br/nfe")
        Dim oDocument As XmlDocumentFragment = oDocNFE.CreateDocumentFragment()
        Dim xmlPROC As XmlDocument = New XmlDocument()
        Dim xmlRetorno As XmlElement = Nothing
        ' The declaration is added as a processing-instruction node, so OuterXml starts with it,
        ' stating UTF-8.
        oDocNFE.AppendChild(oDocNFE.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        oNodeNFE.SetAttribute("versao", "1.00")
        oDocNFE.AppendChild(oNodeNFE)
        'Add The Authorization 
        oDocument = oDocNFE.CreateDocumentFragment()
        ' Parsing the text into a fragment keeps the sent XML's own namespace declarations when it
        ' is appended under the new root.
        oDocument.InnerXml = byXML
        oNodeNFE.AppendChild(oDocument)
        If Trim(byXMLProt) <> "" Then
            xmlPROC.LoadXml(byXMLProt)
            ' The loop only picks the first match and exits.
            For Each xmlRetorno In xmlPROC.GetElementsByTagName("retEnvEvento")
                Exit For
            Next
            'Add the Protocols 
            oDocument = oDocNFE.CreateDocumentFragment()
            oDocument.InnerXml = xmlRetorno.OuterXml
            oNodeNFE.AppendChild(oDocument)
        End If
        GerarXMLDistribuicaoNFE = oDocNFE.OuterXml
    End Function
    ''' <summary>
    ''' Same layout as GerarXMLDistribuicaoNFE, with a ProcEventoCTe root in the CT-e namespace,
    ''' versao taken from byVersao (the branch's VersaoCTE), and the first retEventoCTe of the reply
    ''' as the second child.
    ''' </summary>
    Private Function GerarXMLDistribuicaoCTe(ByVal byXML As String, ByVal byXMLProt As String, ByVal byVersao As String) As String
        Dim oDocNFE As XmlDocument = New XmlDocument()
        Dim oNodeNFE As XmlElement = oDocNFE.CreateElement("ProcEventoCTe", fXmlNameSpaceCTe)
        Dim oDocument As XmlDocumentFragment = oDocNFE.CreateDocumentFragment()
        Dim xmlPROC As XmlDocument = New XmlDocument()
        Dim xmlRetorno As XmlElement = Nothing

        oDocNFE.AppendChild(oDocNFE.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        oNodeNFE.SetAttribute("versao", byVersao)
        oDocNFE.AppendChild(oNodeNFE)
        'Add The Authorization 
        oDocument = oDocNFE.CreateDocumentFragment()
        oDocument.InnerXml = byXML
        oNodeNFE.AppendChild(oDocument)
        If Trim(byXMLProt) <> "" Then
            xmlPROC.LoadXml(byXMLProt)
            ' Only the first retEventoCTe is taken. If there is none, the next line throws on
            ' Nothing.
            For Each xmlRetorno In xmlPROC.GetElementsByTagName("retEventoCTe")
                Exit For
            Next
            'Add the Protocols 
            oDocument = oDocNFE.CreateDocumentFragment()
            oDocument.InnerXml = xmlRetorno.OuterXml
            oNodeNFE.AppendChild(oDocument)
        End If
        GerarXMLDistribuicaoCTe = oDocNFE.OuterXml
    End Function
    ''' <summary>
    ''' Selects at most one row per branch per pass (TOP 1) with StatusCancelar = 1, without an
    ''' Origem filter, and hands it to CancelarInsucessoEntregaEvento. Further rows wait for later
    ''' passes.
    ''' </summary>
    Private Sub CancelarInsucessoEntrega(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim tblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim sValor As String

        fErrGuid = System.Guid.Empty
        sValor = "SELECT TOP 1 MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.tpAmb, MovimentoComprovanteEntrega.ProtocoloEvento"
        sValor = sValor & " FROM MovimentoComprovanteEntrega"
        sValor = sValor & " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        tblMovimentoComprovanteEntrega.Open(sValor, dbNFE, True, 0, 10, 0, "")
        Do While Not tblMovimentoComprovanteEntrega.EOF
            fErrGuid = tblMovimentoComprovanteEntrega.Fields("Guid")
            fErrCancelamento = True
            Call CancelarInsucessoEntregaEvento(byTblFilial, tblMovimentoComprovanteEntrega)
            tblMovimentoComprovanteEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Cancels an authorized failed-delivery event (tpEvento 110193). It loads the certificate,
    ''' builds an event that cites the original ProtocoloEvento, signs it, wraps it with the next
    ''' LoteCancelamento, validates it, re-checks StatusCancelar and calls the failed-delivery web
    ''' service. Errors are logged with byCancelar True, so StatusCancelar becomes 2. cStat 135 sets
    ''' it to 4 and stores the lot, protocol, time and distribution XML; 573 also sets 4.
    ''' </summary>
    Private Sub CancelarInsucessoEntregaEvento(ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byTblNFeInsucessoEntrega As CentralDranolix.Net.Recordset)
        Dim cCert As X509Certificate2
        Dim oResultado As System.Xml.XmlElement
        Dim oRetornoNfe As System.Data.DataSet
        Dim oDocNfe As XmlDocument = New XmlDocument()
        Dim tblConsulta As New CentralDranolix.Net.Recordset
        Dim tblUpdate As New CentralDranolix.Net.Recordset
        Dim Msg As String
        Dim Chave As String
        Dim XML As String
        Dim XMLDistribuicao As String = ""
        Dim Lote As Integer = 0
        Dim tpEvento As String = "110193"
        Dim FusoHorarioEvento As String

        ' The offset is computed once. dhEvento here is the current time, not a stored DataEvento.
        FusoHorarioEvento = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        cCert = New X509Certificate2
        Try
            cCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If cCert.NotAfter < Now Then
                Msg = "CERTIFICADO VENCEU EM [" & cCert.NotAfter.ToString & "]."
                ' byCancelar True makes Imprime set StatusCancelar to 2, leaving the authorized
                ' StatusEvento alone.
                Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True)
                Exit Sub
            End If
        Catch ex As Exception
            Msg = "Erro ao ler Certificado. Solicitando Cancelamento do Insucesso da Entrega. Chave [" & byTblNFeInsucessoEntrega.Fields("ChaveEvento") & "]"
            Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True)
            Exit Sub
        End Try
        Try
            ' The Id is "110193" + access key + two-digit sequence and must match what
            ' geraAssinaturaDigitalXMLID references.
            Chave = tpEvento & byTblNFeInsucessoEntrega.Fields("ChaveEvento") & Format(byTblNFeInsucessoEntrega.Fields("SequenciaEvento"), "00")
            XML = "<evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
            XML = XML & "<infEvento Id=""ID" & Chave & """>"
            XML = XML & "<cOrgao>92</cOrgao>"
            ' The row's tpAmb is used as stored, without the AmbienteNFE fallback. The reader
            ' already wrote its resolved value back, and the same value picks the URL below.
            XML = XML & "<tpAmb>" & byTblNFeInsucessoEntrega.Fields("tpAmb") & "</tpAmb>"
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                XML = XML & " <CPF>" & Format(CDbl(fCommander.SoNumeros(CStr(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0))), "")), "00000000000") & "</CPF>"
            Else
                XML = XML & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
            End If
            XML = XML & "<chNFe>" & byTblNFeInsucessoEntrega.Fields("ChaveEvento") & "</chNFe>"
            ' The cancellation is timestamped with the current time plus the branch offset.
            XML = XML & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhEvento>"
            XML = XML & "<tpEvento>" & tpEvento & "</tpEvento>"
            XML = XML & "<nSeqEvento>" & byTblNFeInsucessoEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
            XML = XML & "<verEvento>1.00</verEvento>"
            XML = XML & "<detEvento versao=""1.00"">"
            XML = XML & "<descEvento>Cancelamento do Insucesso na Entrega da NF-e</descEvento>"
            XML = XML & "<cOrgaoAutor>" & Left(byTblNFeInsucessoEntrega.Fields("ChaveEvento"), 2) & "</cOrgaoAutor>"
            XML = XML & "<verAplic>1.00</verAplic>"
            ' nProtEvento is the protocol received when the failed-delivery event was authorized.
            XML = XML & "<nProtEvento>" & byTblNFeInsucessoEntrega.Fields("ProtocoloEvento") & "</nProtEvento>"
            XML = XML & "</detEvento>"
            XML = XML & "</infEvento>"
            XML = XML & "</evento>"
            oDocNfe.LoadXml(XML)

            ' Unlike the readers, a signing failure here stops before anything is sent.
            Try
                Call geraAssinaturaDigitalXMLID(byTblFilial, oDocNfe, Chave)
            Catch ex As Exception
                Msg = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
                Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True)
                Exit Sub
            End Try

            ' The lot is computed after signing, from the maximum over the whole table. It is
            ' saved only when the cancellation succeeds, so a failed attempt's number comes up
            ' again on the next try.
            tblConsulta.Open("SELECT MAX(LoteCancelamento) AS Lote FROM MovimentoComprovanteEntrega", dbNFE, True, 0, 10, 0, "")
            Lote = fCommander.ValNull(tblConsulta.Fields("Lote"), "**") + 1
            ' LoadXml of the concatenated string rebuilds the document with envEvento as the root
            ' around the signed evento.
            oDocNfe.LoadXml("<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> <idLote>" & Lote & "</idLote>" & oDocNfe.OuterXml & "</envEvento>")

            Call validaXML(oDocNfe, fCommander.Caminho & "\Schema\envEventoCancInsucessoNFe_v1.00.xsd", fXmlNameSpaceNFe)
            tblConsulta.Open("SELECT StatusCancelar FROM MovimentoComprovanteEntrega WHERE Guid = '" & byTblNFeInsucessoEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
            ' Stops when the row's StatusCancelar in the database is 2 at this point.
            If tblConsulta.Fields("StatusCancelar") = 2 Then
                Exit Sub
            End If

            Dim oAss As New VeldaTia.Net.NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
            oAss.Url = RetornaLinkWebServiceInsucessoEntregaNFe(byTblNFeInsucessoEntrega.Fields("tpAmb"))
            oAss.ClientCertificates.Add(cCert)

            ' Exceptions from building, validating or sending all fall to the Catch below, logged
            ' as "Erro montando XML".
            oResultado = oAss.nfeRecepcaoEventoNF(oDocNfe)
        Catch ex As Exception
            Msg = "Erro montando XML: " & ex.Message
            Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True)
            Exit Sub
        End Try
        Try
            oRetornoNfe = New System.Data.DataSet
            oRetornoNfe.ReadXml(XmlReader.Create(New StringReader(oResultado.OuterXml)))
            ' Only 135 counts as success for cancellations; 136 is not accepted here.
            If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 135 Then
                tblConsulta.Open("SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byTblNFeInsucessoEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
                If Not tblConsulta.EOF Then
                    ' A failure building the distribution XML is swallowed and XMLDistribuicao
                    ' stays empty. The cancellation is still recorded.
                    Try
                        XMLDistribuicao = GerarXMLDistribuicaoNFE(oDocNfe.OuterXml, oResultado.OuterXml)
                    Catch ex As Exception
                    End Try
                    Call tblUpdate.Add("", Nothing, Recordset.TP.Numero)
                    Call tblUpdate.Add("LoteCancelamento", Lote, Recordset.TP.Numero)
                    Call tblUpdate.Add("MensagemErroEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & tblConsulta.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                    ' 4 is the success state for cancellations, separate from the event's
                    ' StatusEvento.
                    Call tblUpdate.Add("StatusCancelar", 4, Recordset.TP.Numero)
                    Call tblUpdate.Add("ProtocoloCancelar", oRetornoNfe.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    Call tblUpdate.Add("DataReciboCancelar", oRetornoNfe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    Call tblUpdate.Add("XMLDistribuicaoCancelamento", XMLDistribuicao, Recordset.TP.Texto)
                    Call fCommander.AtribuirDataOperador(tblUpdate)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblUpdate.Update(False) & " WHERE Guid = '" & byTblNFeInsucessoEntrega.Fields("Guid").ToString & "'")
                    Msg = "Cancelamento de Insucesso de Entrega Chave : [" & oRetornoNfe.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), False, False, True)
                End If
            Else
                If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                    ' Duplicidade de evento
                    Msg = "Erro cancelando de Insucesso de Entrega chave: [" & byTblNFeInsucessoEntrega.Fields("ChaveEvento") & "]. Erro: " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    ' A duplicate cancellation reply closes the row with StatusCancelar 4 instead
                    ' of 2.
                    Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True, 4)
                Else
                    Msg = "Erro cancelando de Insucesso de Entrega chave: [" & byTblNFeInsucessoEntrega.Fields("ChaveEvento") & "]. Erro: " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True)
                End If
            End If
        Catch ex As Exception
            Msg = "Erro ao tentar receber retorno do envio de cancelamento de Insucesso de Entrega. Chave: [" & byTblNFeInsucessoEntrega.Fields("ChaveEvento") & "]. Erro: " & ex.Message
            Call Imprime(Msg, byTblNFeInsucessoEntrega.Fields("Guid"), True, True, True)
        End Try

    End Sub
    ''' <summary>
    ''' Builds and sends NF-e delivery-proof events (tpEvento 110130) for this branch's rows with
    ''' Origem 'NFe' and StatusEvento = 1. The LEFT JOIN to MovimentoNFE with Status &gt; 0 brings
    ''' the invoice's Controle, which the transmit step uses to update the order status on success.
    ''' Each row follows the same path as the failed-delivery reader: lot, hash, Id, environment,
    ''' event XML with receiver, delivery time, optional GPS and hash, then sign, wrap, validate,
    ''' save, and transmit unless the status is now 2.
    ''' </summary>
    Private Sub LerComprovanteEntregaNFe(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim tblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim tblConsultaProtocolo As New CentralDranolix.Net.Recordset
        Dim tblConsulta As New CentralDranolix.Net.Recordset
        Dim updateMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim sValor As String
        Dim oDocNFE As New XmlDocument
        Dim Lote As Long
        Dim FusoHorarioEvento As String
        Dim HashEvento As String
        Dim ChaveEvento As String
        Dim tpEvento As String = "110130"
        Dim tpAmb As Integer

        fErrGuid = System.Guid.Empty
        sValor = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.ImagemBase64, MovimentoComprovanteEntrega.SequenciaEvento,"
        sValor = sValor & " MovimentoComprovanteEntrega.DataEvento, MovimentoComprovanteEntrega.DataHoraEntrega, MovimentoComprovanteEntrega.DocRecebedor, MovimentoComprovanteEntrega.NomeRecebedor,"
        sValor = sValor & " MovimentoComprovanteEntrega.Latitude, MovimentoComprovanteEntrega.Longitude, MovimentoComprovanteEntrega.tpAmb, MovimentoNFE.Controle AS MovimentoNFEControle"
        sValor = sValor & " FROM MovimentoComprovanteEntrega"
        sValor = sValor & " LEFT JOIN MovimentoNFE ON MovimentoNFE.Chave = MovimentoComprovanteEntrega.ChaveEvento AND MovimentoNFE.Status > 0"
        sValor = sValor & " WHERE MovimentoComprovanteEntrega.StatusEvento = 1"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Origem = 'NFe'"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")

        tblMovimentoComprovanteEntrega.Open(sValor, dbNFE, True, 0, 10, 0, "")
        Do While Not tblMovimentoComprovanteEntrega.EOF
            fErrGuid = tblMovimentoComprovanteEntrega.Fields("Guid")
            fErrCancelamento = False
            ' The lot here is the maximum among NFe-origin rows plus one, unlike the table-wide
            ' maximum in LerInsucessoEntrega.
            tblConsulta.Open("SELECT MAX(LoteEvento) AS Lote FROM MovimentoComprovanteEntrega WHERE Origem = 'NFe'", dbNFE, True, 0, 10, 0, "")
            Lote = fCommander.ValNull(tblConsulta.Fields("Lote"), "**") + 1
            FusoHorarioEvento = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

            'Calculo Hash
            HashEvento = CalculaHashToBase64String(tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & tblMovimentoComprovanteEntrega.Fields("ImagemBase64"))

            ' Two-digit sequence, so sequence 3 gives "110130" + key + "03".
            ChaveEvento = tpEvento & tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & Format(tblMovimentoComprovanteEntrega.Fields("SequenciaEvento"), "00")

            tpAmb = fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("tpAmb"), "**")
            If tpAmb = 0 Then
                tpAmb = fCommander.ValNull(byTblFilial.Fields("AmbienteNFE"), "**")
            End If

            sValor = " <evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
            sValor = sValor & " <infEvento Id=""ID" & ChaveEvento & """>"
            ' cOrgao is fixed at 91. cOrgaoAutor comes from the branch state's CodigoIBGE, with
            ' tpAutor 1.
            sValor = sValor & " <cOrgao>91</cOrgao>"
            sValor = sValor & " <tpAmb>" & tpAmb & "</tpAmb>"
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                sValor = sValor & " <CPF>" & Format(CDbl(fCommander.SoNumeros(CStr(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0))), "")), "00000000000") & "</CPF>"
            Else
                sValor = sValor & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
            End If
            sValor = sValor & " <chNFe>" & tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & "</chNFe>"
            sValor = sValor & " <dhEvento>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhEvento>"
            sValor = sValor & " <tpEvento>" & tpEvento & "</tpEvento>"
            sValor = sValor & " <nSeqEvento>" & tblMovimentoComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
            sValor = sValor & " <verEvento>1.00</verEvento>"
            sValor = sValor & " <detEvento versao=""1.00"">"
            sValor = sValor & " <descEvento>Comprovante de Entrega da NF-e</descEvento>"
            sValor = sValor & " <cOrgaoAutor>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgaoAutor>"
            sValor = sValor & " <tpAutor>1</tpAutor>"
            sValor = sValor & " <verAplic>1.00</verAplic>"
            ' The delivery time comes from DataHoraEntrega with the same branch offset as
            ' dhEvento.
            sValor = sValor & " <dhEntrega>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataHoraEntrega")), "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhEntrega>"
            ' The receiver's document and name are trimmed.
            sValor = sValor & " <nDoc>" & Trim(tblMovimentoComprovanteEntrega.Fields("DocRecebedor")) & "</nDoc>"
            sValor = sValor & " <xNome>" & Trim(tblMovimentoComprovanteEntrega.Fields("NomeRecebedor")) & "</xNome>"
            'Latitude / longitude
            If fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("Latitude"), "") <> "" And fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("Longitude"), "") <> "" Then
                ' Same normalisation as the failed-delivery reader: "-46.6" becomes "-46.600000"
                ' and is written back to the row.
                Dim vLatitude() As String = Split(tblMovimentoComprovanteEntrega.Fields("Latitude") & ".", ".")
                Dim cLatitude As String = vLatitude(0) & "." & vLatitude(1).PadRight(6, "0"c)
                Dim vLongitude() As String = Split(tblMovimentoComprovanteEntrega.Fields("Longitude") & ".", ".")
                Dim cLongitude As String = vLongitude(0) & "." & vLongitude(1).PadRight(6, "0"c)
                sValor = sValor & " <latGPS>" & cLatitude & "</latGPS>"
                sValor = sValor & " <longGPS>" & cLongitude & "</longGPS>"
                If vLatitude(1).Length <> 6 Or vLongitude(1).Length <> 6 Then
                    Call updateMovimentoComprovanteEntrega.Add("", Nothing, Recordset.TP.Numero)
                    Call updateMovimentoComprovanteEntrega.Add("Latitude", cLatitude, Recordset.TP.Texto)
                    Call updateMovimentoComprovanteEntrega.Add("Longitude", cLongitude, Recordset.TP.Texto)
                    Call fCommander.AtribuirDataOperador(updateMovimentoComprovanteEntrega)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & updateMovimentoComprovanteEntrega.Update(False) & " WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'")
                End If
            End If
            sValor = sValor & " <hashComprovante>" & HashEvento & "</hashComprovante>"
            sValor = sValor & " <dhHashComprovante>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhHashComprovante>"
            sValor = sValor & " </detEvento>"
            sValor = sValor & " </infEvento>"
            sValor = sValor & " </evento>"
            ' Replaces the previous row's content in the shared document.
            oDocNFE.LoadXml(sValor)
            Try
                Call geraAssinaturaDigitalXMLID(byTblFilial, oDocNFE, ChaveEvento)
            Catch ex As Exception
                ' Status 2 is set here and the unsigned event continues until the status re-check.
                Call Imprime("Erro gerando assinatura certificado", tblMovimentoComprovanteEntrega.Fields("Guid"), True, True, False, 2)
            End Try
            ' Wraps after signing. Here validation runs before the row update, the reverse of the
            ' failed-delivery reader; schema errors never change the status, so the result is the
            ' same.
            oDocNFE.InnerXml = "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> <idLote>" & Lote & "</idLote>" & oDocNFE.OuterXml & "</envEvento>"
            Call validaXML(oDocNFE, fCommander.Caminho & "\Schema\envEventoEntregaNFe_v1.00.xsd", fXmlNameSpaceNFe)
            Call updateMovimentoComprovanteEntrega.Add("", Nothing, Recordset.TP.Numero)
            Call updateMovimentoComprovanteEntrega.Add("LoteEvento", Lote, Recordset.TP.Numero)
            Call updateMovimentoComprovanteEntrega.Add("xml", oDocNFE.OuterXml, Recordset.TP.Texto)
            ' OrgaoEvento stores the same CodigoIBGE written as cOrgaoAutor.
            Call updateMovimentoComprovanteEntrega.Add("OrgaoEvento", byTblFilial.Fields("CodigoIBGE"), Recordset.TP.Numero)
            Call updateMovimentoComprovanteEntrega.Add("tpAmb", tpAmb, Recordset.TP.Numero)
            Call fCommander.AtribuirDataOperador(updateMovimentoComprovanteEntrega)
            dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & updateMovimentoComprovanteEntrega.Update(False) & " WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'")
            tblConsulta.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
            ' Fresh read, so a status 2 set by Imprime during this iteration prevents
            ' transmission.
            If tblConsulta.Fields("StatusEvento") <> 2 Then
                'Transmitir
                Call TransmiteComprovanteEntregaNFe(oDocNFE, tblMovimentoComprovanteEntrega.Fields("ChaveEvento"), tblMovimentoComprovanteEntrega.Fields("Guid"), byTblFilial, tblMovimentoComprovanteEntrega.Fields("MovimentoNFEControle"), tpAmb)
            End If
            tblMovimentoComprovanteEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Sends an NF-e delivery proof and records the reply. Error handling matches
    ''' TransmiteInsucessoEntrega, except that 573 and 631 both close the row with status 3. On 135
    ''' or 136, when ConfigRelatorio has the key CEImpressaoStatusNFeAlterarAposCE, the invoice's
    ''' Movimento.StatusPedido is set to that row's Dado and GravaHistoricoPedido records the change
    ''' with the operator and terminal.
    ''' </summary>
    Private Sub TransmiteComprovanteEntregaNFe(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byControleNFe As Long, ByVal byAmbiente As Integer)
        Dim cCert As X509Certificate2
        Dim oResultado As System.Xml.XmlElement
        Dim oRetornoNfe As System.Data.DataSet
        Dim tblConsultaLote As New CentralDranolix.Net.Recordset
        Dim tblConsultaMotivo As CentralDranolix.Net.Recordset
        Dim tblUpdate As New CentralDranolix.Net.Recordset
        Dim msg As String

        cCert = New X509Certificate2
        Try
            cCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If cCert.NotAfter < Now Then
                msg = "CERTIFICADO VENCEU EM [" & cCert.NotAfter.ToString & "]."
                Call Imprime(msg, byGuid)
                Exit Sub
            End If
        Catch ex As Exception
            msg = "Erro ao ler Certificado. Correção Chave:  [" & byGuid.ToString & "]"
            Call Imprime(msg, byGuid)
            Exit Sub
        End Try

        Try
            Dim oAssinatura As New VeldaTia.Net.NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
            ' Delivery proofs use a different host from failed-delivery events, chosen by the same
            ' environment rule.
            oAssinatura.Url = RetornaLinkWebServiceComprovanteEntregaNFe(byAmbiente)
            oAssinatura.ClientCertificates.Add(cCert)
            oResultado = oAssinatura.nfeRecepcaoEventoNF(byXML)
        Catch ex As Exception
            msg = "Erro. Guid: '" & byGuid.ToString & "' - " & ex.Message
            Call Imprime(msg, byGuid)
            Exit Sub
        End Try
        Try
            oRetornoNfe = New System.Data.DataSet
            oRetornoNfe.ReadXml(XmlReader.Create(New StringReader(oResultado.OuterXml)))
            ' 136 is accepted alongside 135 for events, as in the failed-delivery transmit.
            If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 135 Or oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 136 Then
                tblConsultaMotivo = New CentralDranolix.Net.Recordset
                tblConsultaMotivo.Open("SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE, True, 0, 10, 0, "")
                If Not tblConsultaMotivo.EOF Then
                    Call tblUpdate.Add("", Nothing, Recordset.TP.Numero)
                    Call tblUpdate.Add("MensagemErroEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & tblConsultaMotivo.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                    Call tblUpdate.Add("StatusEvento", 3, Recordset.TP.Numero)
                    Call tblUpdate.Add("ProtocoloEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    Call tblUpdate.Add("DataProtocoloEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    Call tblUpdate.Add("XMLResposta", oResultado.OuterXml, Recordset.TP.Texto)
                    Dim XMLDistribuicao As String
                    XMLDistribuicao = GerarXMLDistribuicaoNFE(byXML.OuterXml, oResultado.OuterXml)
                    Call tblUpdate.Add("XMLDistribuicao", XMLDistribuicao, Recordset.TP.Texto)

                    Call fCommander.AtribuirDataOperador(tblUpdate)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblUpdate.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")
                    msg = "Comprovante de entrega ref. Chave : [" & oRetornoNfe.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid, False, False)
                    ' The setting is optional. With no ConfigRelatorio row, the order status is
                    ' left as it is.
                    tblConsultaLote.Open("SELECT Dado FROM ConfigRelatorio WHERE Chave = 'CEImpressaoStatusNFeAlterarAposCE'", dbNFE, True, 0, 10, 0, "")
                    If Not tblConsultaLote.EOF Then
                        ' byControleNFe is the Controle from the reader's LEFT JOIN on the access
                        ' key; the UPDATE matches Movimento by it.
                        dbNFE.Execute("UPDATE Movimento SET StatusPedido = " & tblConsultaLote.Fields("Dado") & " WHERE Controle = " & byControleNFe)
                        ' Arguments in order: operator, terminal, invoice control, new status, 1,
                        ' note, 0. The inline comments name each position.
                        dbNFE.Execute("EXEC GravaHistoricoPedido " & fCommander.Operador & "/*Operador*/, " & fCommander.IDTerminal & "/*Terminal*/, " & byControleNFe & "/*ControleNota*/, " & tblConsultaLote.Fields("Dado") & "/*NovoStatus*/, 1/*Alterar de forma automatica*/, 'Status alterado por Comprovante de Entrega'/*OBS*/, 0")
                    End If
                End If
            Else
                ' 631 is handled the same way as 573: the row is closed with status 3.
                If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 573 Or oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 631 Then
                    ' Duplicidade de evento
                    msg = "Comprovante de Entrega: [" & byChave & "]. validado devido Erro: " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid, True, True, False, 3)
                Else
                    msg = "Erro. " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid)
                End If
            End If
        Catch ex As Exception
            msg = "Erro ao tentar receber retorno do Comprovante de Entrega. Chave: [" & byChave & "]. Erro: " & ex.Message
            Call Imprime(msg, byGuid)
        End Try
    End Sub
    ''' <summary>
    ''' Selects at most one row per branch per pass (TOP 1) with Origem 'NFe' and StatusCancelar =
    ''' 1, for CancelarWEBComprovanteEntregaEventoNFe.
    ''' </summary>
    Private Sub CancelarComprovanteEntregaNFe(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim tblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim sValor As String

        fErrGuid = System.Guid.Empty
        sValor = "SELECT TOP 1 MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.tpAmb, MovimentoComprovanteEntrega.ProtocoloEvento"
        sValor = sValor & " FROM MovimentoComprovanteEntrega "
        sValor = sValor & " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Origem = 'NFe'"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        tblMovimentoComprovanteEntrega.Open(sValor, dbNFE, True, 0, 10, 0, "")
        Do While Not tblMovimentoComprovanteEntrega.EOF
            fErrGuid = tblMovimentoComprovanteEntrega.Fields("Guid")
            fErrCancelamento = True
            Call CancelarWEBComprovanteEntregaEventoNFe(byTblFilial, tblMovimentoComprovanteEntrega)
            tblMovimentoComprovanteEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Cancels an authorized NF-e delivery proof (tpEvento 110131). It follows the failed-delivery
    ''' cancellation, with three differences: tpAmb falls back to the branch's AmbienteNFE when 0,
    ''' the lot is computed before the XML is built, and the event carries cOrgao 91, the branch's
    ''' CodigoIBGE as author and tpAutor 1. cStat 135 sets StatusCancelar to 4, 573 sets 4, and
    ''' other outcomes set 2.
    ''' </summary>
    Private Sub CancelarWEBComprovanteEntregaEventoNFe(ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byTblComprovanteEntrega As CentralDranolix.Net.Recordset)
        Dim cCert As X509Certificate2
        Dim oResultado As System.Xml.XmlElement
        Dim oRetornoNfe As System.Data.DataSet
        Dim oDocNfe As XmlDocument = New XmlDocument()
        Dim tblConsulta As New CentralDranolix.Net.Recordset
        Dim tblUpdate As New CentralDranolix.Net.Recordset
        Dim Msg As String
        Dim Chave As String
        Dim XML As String
        Dim XMLDistribuicao As String = ""
        Dim Lote As Integer = 0
        Dim tpEvento As Integer = 110131
        Dim FusoHorarioEvento As String
        Dim tpAmb As Integer

        FusoHorarioEvento = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        cCert = New X509Certificate2
        Try
            cCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If cCert.NotAfter < Now Then
                Msg = "CERTIFICADO VENCEU EM [" & cCert.NotAfter.ToString & "]."
                Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
                Exit Sub
            End If
        Catch ex As Exception
            Msg = "Erro ao ler Certificado. Solicitando Cancelamento da nota ref. Chave [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]"
            Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
            Exit Sub
        End Try

        ' The row's tpAmb comes first and AmbienteNFE is used when it is 0. The value goes into
        ' both the XML and the URL choice.
        tpAmb = fCommander.ValNull(byTblComprovanteEntrega.Fields("tpAmb"), "**")
        If tpAmb = 0 Then
            tpAmb = byTblFilial.Fields("AmbienteNFE")
        End If

        ' Maximum over the whole table. The lot is saved to LoteCancelamento only on success, so a
        ' failed attempt's number is reused next time.
        tblConsulta.Open("SELECT MAX(LoteCancelamento) AS Lote FROM MovimentoComprovanteEntrega ", dbNFE, True, 0, 10, 0, "")

        Lote = fCommander.ValNull(tblConsulta.Fields("Lote"), "**") + 1

        Try
            ' tpEvento is an Integer here; concatenation turns it into the text "110131".
            Chave = tpEvento & byTblComprovanteEntrega.Fields("ChaveEvento") & Format(byTblComprovanteEntrega.Fields("SequenciaEvento"), "00")
            XML = "<evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
            XML = XML & "<infEvento Id=""ID" & Chave & """>"
            XML = XML & "<cOrgao>91</cOrgao>"
            XML = XML & "<tpAmb>" & tpAmb & "</tpAmb>"
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                XML = XML & " <CPF>" & Format(CDbl(fCommander.SoNumeros(CStr(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0))), "")), "00000000000") & "</CPF>"
            Else
                XML = XML & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
            End If
            XML = XML & "<chNFe>" & byTblComprovanteEntrega.Fields("ChaveEvento") & "</chNFe>"
            XML = XML & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhEvento>"
            ' Written as a literal, equal to the value of tpEvento.
            XML = XML & "<tpEvento>110131</tpEvento>"
            XML = XML & "<nSeqEvento>" & byTblComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
            XML = XML & "<verEvento>1.00</verEvento>"
            XML = XML & "<detEvento versao=""1.00"">"
            XML = XML & "<descEvento>Cancelamento Comprovante de Entrega da NF-e</descEvento>"
            XML = XML & "<cOrgaoAutor>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgaoAutor>"
            XML = XML & "<tpAutor>1</tpAutor>"
            XML = XML & "<verAplic>1.00</verAplic>"
            ' The protocol of the delivery proof being cancelled.
            XML = XML & "<nProtEvento>" & byTblComprovanteEntrega.Fields("ProtocoloEvento") & "</nProtEvento>"
            XML = XML & "</detEvento>"
            XML = XML & "</infEvento>"
            XML = XML & "</evento>"
            oDocNfe.LoadXml(XML)
            Try
                Call geraAssinaturaDigitalXMLID(byTblFilial, oDocNfe, Chave)
            Catch ex As Exception
                ' A signing failure sets StatusCancelar to 2 and stops before sending.
                Msg = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
                Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
                Exit Sub
            End Try

            ' Rebuilds the document with envEvento and idLote around the signed evento.
            oDocNfe.LoadXml("<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> <idLote>" & Lote & "</idLote>" & oDocNfe.OuterXml & "</envEvento>")
            Call validaXML(oDocNfe, fCommander.Caminho & "\Schema\envEventoCancEntregaNFe_v1.00.xsd", fXmlNameSpaceNFe)
            tblConsulta.Open("SELECT StatusCancelar FROM MovimentoComprovanteEntrega WHERE Guid = '" & byTblComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
            ' Stops when StatusCancelar is 2 in the database.
            If tblConsulta.Fields("StatusCancelar") = 2 Then
                Exit Sub
            End If
            Dim oAss As New VeldaTia.Net.NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
            ' The same host pair as the delivery proof, chosen by the resolved tpAmb.
            oAss.Url = RetornaLinkWebServiceComprovanteEntregaNFe(tpAmb)
            oAss.ClientCertificates.Add(cCert)
            oResultado = oAss.nfeRecepcaoEventoNF(oDocNfe)
        Catch ex As Exception
            Msg = "Erro montando XML: " & ex.Message
            Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
            Exit Sub
        End Try

        Try
            oRetornoNfe = New System.Data.DataSet
            oRetornoNfe.ReadXml(XmlReader.Create(New StringReader(oResultado.OuterXml)))
            ' Only 135 counts as success for cancellations.
            If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 135 Then
                tblConsulta.Open("SELECT Guid, MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byTblComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
                If Not tblConsulta.EOF Then
                    Try
                        ' The distribution XML is optional here; a failure leaves it empty and the
                        ' update still runs.
                        XMLDistribuicao = GerarXMLDistribuicaoNFE(oDocNfe.OuterXml, oResultado.OuterXml)
                    Catch ex As Exception
                    End Try
                    Call tblUpdate.Add("", Nothing, Recordset.TP.Numero)
                    Call tblUpdate.Add("LoteCancelamento", Lote, Recordset.TP.Numero)
                    Call tblUpdate.Add("MensagemErroEvento", oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & tblConsulta.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                    Call tblUpdate.Add("StatusCancelar", 4, Recordset.TP.Numero)
                    Call tblUpdate.Add("ProtocoloCancelar", oRetornoNfe.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    Call tblUpdate.Add("DataReciboCancelar", oRetornoNfe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    Call tblUpdate.Add("XMLDistribuicaoCancelamento", XMLDistribuicao, Recordset.TP.Texto)
                    Call fCommander.AtribuirDataOperador(tblUpdate)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblUpdate.Update(False) & " WHERE Guid = '" & byTblComprovanteEntrega.Fields("Guid").ToString & "'")
                    Msg = " Comprovante de Entrega ref. a Chave : [" & oRetornoNfe.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), False, False, True)
                End If
            Else
                If oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                    ' Duplicidade de evento
                    Msg = "Erro cancelando chave: [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]. Erro: " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    ' A duplicate cancellation reply closes the row with StatusCancelar 4.
                    Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True, 4)
                Else
                    Msg = "Erro cancelando chave: [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]. Erro: " & oRetornoNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
                End If
            End If
        Catch ex As Exception
            Msg = "Erro ao tentar receber retorno do envio de cancelamento. Chave: [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]. Erro: " & ex.Message
            Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and sends CT-e delivery-proof events (tpEvento 110180) for this branch's rows with
    ''' Origem 'CTe' and StatusEvento = 1. The LEFT JOIN to MovimentoCTE with Status &gt; 0 supplies
    ''' the CT-e protocol for nProt and the Controle used to list linked NF-e keys and to update the
    ''' CT-e status on success. The signed eventoCTe is sent as it is, with no envelope or lot. A
    ''' signing failure or a status of 2 ends the loop for the whole branch.
    ''' </summary>
    Private Sub LerComprovanteEntregaCTe(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim tblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim tblConsultaNota As New CentralDranolix.Net.Recordset
        Dim updateMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim tblConsultaStatus As New CentralDranolix.Net.Recordset
        Dim sEvento As String
        Dim sFuso As String
        Dim sHash As String
        Dim sChave As String
        Dim oDocCTe As New XmlDocument
        Dim eTipo As String = "110180"
        Dim sValor As String
        Dim tpAmb As Integer

        fErrGuid = System.Guid.Empty
        sValor = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.ImagemBase64, MovimentoComprovanteEntrega.SequenciaEvento,"
        sValor = sValor & " MovimentoComprovanteEntrega.DataEvento, MovimentoComprovanteEntrega.DataHoraEntrega, MovimentoComprovanteEntrega.DocRecebedor, MovimentoComprovanteEntrega.NomeRecebedor,"
        sValor = sValor & " MovimentoComprovanteEntrega.Latitude, MovimentoComprovanteEntrega.Longitude, MovimentoComprovanteEntrega.tpAmb,"
        sValor = sValor & " MovimentoCTE.Protocolo AS MovimentoCTeProtocolo, MovimentoCTE.Controle AS MovimentoCTeControle"
        sValor = sValor & " FROM MovimentoComprovanteEntrega"
        sValor = sValor & " LEFT JOIN MovimentoCTE ON MovimentoCTE.Chave = MovimentoComprovanteEntrega.ChaveEvento AND MovimentoCTE.Status > 0"
        sValor = sValor & " WHERE MovimentoComprovanteEntrega.StatusEvento = 1"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Origem = 'CTe'"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        tblMovimentoComprovanteEntrega.Open(sValor, dbNFE, True, 0, 10, 0, "")
        If Not tblMovimentoComprovanteEntrega.EOF Then
            Do While Not tblMovimentoComprovanteEntrega.EOF
                fErrGuid = tblMovimentoComprovanteEntrega.Fields("Guid")
                fErrCancelamento = False
                ' Same offset for every row of the branch.
                sFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

                'Calculo Hash
                sHash = CalculaHashToBase64String(tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & tblMovimentoComprovanteEntrega.Fields("ImagemBase64"))

                ' CT-e Ids use a three-digit sequence, so sequence 1 gives "110180" + key + "001".
                sChave = eTipo & tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & Format(tblMovimentoComprovanteEntrega.Fields("SequenciaEvento"), "000")
                tpAmb = fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("tpAmb"), "**")
                If tpAmb = 0 Then
                    tpAmb = fCommander.ValNull(byTblFilial.Fields("AmbienteNFE"), "**")
                End If
                ' The version attribute comes from the branch's VersaoCTE, and the namespace is
                ' the CT-e one.
                sEvento = "<eventoCTe xmlns=""http://www.portalfiscal.inf.br/cte"" versao=""" & byTblFilial.Fields("VersaoCTE") & """>"
                sEvento = sEvento & " <infEvento Id=""ID" & sChave & """>"
                ' cOrgao is the branch state's CodigoIBGE, not a fixed code.
                sEvento = sEvento & "<cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>"
                sEvento = sEvento & "<tpAmb>" & tpAmb & "</tpAmb>"
                If byTblFilial.Fields("TipoDocumento") = 2 Then
                    sEvento = sEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(CStr(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0))), "")), "00000000000") & "</CPF>"
                Else
                    sEvento = sEvento & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
                End If
                sEvento = sEvento & "<chCTe>" & tblMovimentoComprovanteEntrega.Fields("ChaveEvento") & "</chCTe>"
                sEvento = sEvento & "<dhEvento>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & sFuso & "</dhEvento>"
                sEvento = sEvento & "<tpEvento>" & eTipo & "</tpEvento>"
                sEvento = sEvento & "<nSeqEvento>" & tblMovimentoComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
                ' detEvento uses versaoEvento, with the same VersaoCTE value.
                sEvento = sEvento & "<detEvento versaoEvento=""" & byTblFilial.Fields("VersaoCTE") & """>"
                sEvento = sEvento & "<evCECTe>"
                sEvento = sEvento & "<descEvento>" & "Comprovante de Entrega do CT-e" & "</descEvento>"

                ' nProt is the CT-e authorization protocol from the LEFT JOIN, read through
                ' ValNull.
                sEvento = sEvento & "<nProt>" & fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("MovimentoCTeProtocolo"), "**") & "</nProt>"

                ' Delivery time with the branch offset, as in the NF-e proof.
                sEvento = sEvento & "<dhEntrega>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataHoraEntrega")), "yyyy-MM-ddTHH:mm:ss") & sFuso & "</dhEntrega>"
                sEvento = sEvento & "<nDoc>" & Trim(tblMovimentoComprovanteEntrega.Fields("DocRecebedor")) & "</nDoc>"
                sEvento = sEvento & "<xNome>" & Trim(tblMovimentoComprovanteEntrega.Fields("NomeRecebedor")) & "</xNome>"
                'Latitude / longitude
                If tblMovimentoComprovanteEntrega.Fields("Latitude") <> "" And tblMovimentoComprovanteEntrega.Fields("Longitude") <> "" Then
                    ' Coordinates are written as stored, without the six-digit normalisation used
                    ' for NF-e. Both fields are compared directly above, not through ValNull.
                    sEvento = sEvento & "<latitude>" & tblMovimentoComprovanteEntrega.Fields("Latitude") & "</latitude><longitude>" & tblMovimentoComprovanteEntrega.Fields("Longitude") & "</longitude>"
                End If
                sEvento = sEvento & "<hashEntrega>" & sHash & "</hashEntrega>"
                sEvento = sEvento & "<dhHashEntrega>" & Format(CDate(tblMovimentoComprovanteEntrega.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & sFuso & "</dhHashEntrega>"

                ' When the CT-e Controle is greater than zero, each non-blank NF-e key linked to
                ' it in ConhecimentoNF adds one infEntrega element, in query order.
                If fCommander.ValNull(tblMovimentoComprovanteEntrega.Fields("MovimentoCTeControle"), "**") > 0 Then
                    tblConsultaNota.Open("SELECT Chave FROM ConhecimentoNF WHERE ControleCTE = " & tblMovimentoComprovanteEntrega.Fields("MovimentoCTeControle"), dbNFE, True, 0, 10, 0, "")
                    Do While Not tblConsultaNota.EOF
                        If tblConsultaNota.Fields("Chave") <> "" Then
                            sEvento = sEvento & "<infEntrega><chNFe>" & tblConsultaNota.Fields("Chave") & "</chNFe></infEntrega>"
                        End If
                        tblConsultaNota.MoveNext()
                    Loop
                End If

                sEvento = sEvento & "</evCECTe>"
                sEvento = sEvento & "</detEvento>"
                sEvento = sEvento & "</infEvento>"
                sEvento = sEvento & "</eventoCTe>"
                ' Replaces the previous row's document. This root is signed and sent as it is.
                oDocCTe.LoadXml(sEvento)
                Try
                    Call geraAssinaturaDigitalXMLID(byTblFilial, oDocCTe, sChave)
                Catch ex As Exception
                    Call Imprime("Erro gerando assinatura certificado", tblMovimentoComprovanteEntrega.Fields("Guid"), True, True, False, 2)
                    ' Exit Do ends the loop for this branch, so the failing row and any remaining
                    ' rows stay at status 1 or 2 until a later pass.
                    Exit Do
                End Try

                Call updateMovimentoComprovanteEntrega.Add("", Nothing, Recordset.TP.Numero)
                ' The xml is stored before validation, and no lot is written for CT-e rows.
                Call updateMovimentoComprovanteEntrega.Add("xml", oDocCTe.OuterXml, Recordset.TP.Texto)
                Call updateMovimentoComprovanteEntrega.Add("OrgaoEvento", byTblFilial.Fields("CodigoIBGE"), Recordset.TP.Numero)
                Call updateMovimentoComprovanteEntrega.Add("tpAmb", tpAmb, Recordset.TP.Numero)
                Call fCommander.AtribuirDataOperador(updateMovimentoComprovanteEntrega)
                dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & updateMovimentoComprovanteEntrega.Update(False) & " WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'")
                ' The schema file name includes VersaoCTE, so version 4.00 loads
                ' eventoCTe_v4.00.xsd.
                Call validaXML(oDocCTe, fCommander.Caminho & "\Schema\eventoCTe_v" & byTblFilial.Fields("VersaoCTE") & ".xsd", fXmlNameSpaceCTe)
                tblConsultaStatus.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & tblMovimentoComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
                ' Status 2 also ends the branch's loop rather than skipping to the next row.
                If tblConsultaStatus.Fields("StatusEvento") = 2 Then
                    Exit Do
                End If
                ' VersaoCTE is passed on as the versao of the distribution document.
                Call TransmiteComprovanteEntregaCTe(oDocCTe, tblMovimentoComprovanteEntrega.Fields("ChaveEvento"), tblMovimentoComprovanteEntrega.Fields("Guid"), byTblFilial, tblMovimentoComprovanteEntrega.Fields("MovimentoCTeControle"), byTblFilial.Fields("VersaoCTE"), tpAmb)
                tblMovimentoComprovanteEntrega.MoveNext()
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Sends a CT-e delivery proof and records the reply. It follows
    ''' TransmiteComprovanteEntregaNFe, except that the URL depends on the branch's UF and 573 and
    ''' 631 close the row with status 3. On 135 or 136, when ConfigRelatorio has
    ''' CEImpressaoStatusCTeAlterarAposCE, ConhecimentoE.StatusConhecimento is set to its Dado and
    ''' GravaHistoricoPedido records the change.
    ''' </summary>
    Private Sub TransmiteComprovanteEntregaCTe(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byControleCTe As Long, ByVal byVersaoEvento As String, ByVal byAmbiente As Integer)
        Dim cCert As X509Certificate2
        Dim oResultado As System.Xml.XmlElement
        Dim oRetornoCTe As System.Data.DataSet
        Dim tblConsultaLote As New CentralDranolix.Net.Recordset
        Dim tblConsultaMotivo As CentralDranolix.Net.Recordset
        Dim tblUpdate As New CentralDranolix.Net.Recordset
        Dim msg As String

        cCert = New X509Certificate2
        Try
            cCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If cCert.NotAfter < Now Then
                msg = "CERTIFICADO VENCEU EM [" & cCert.NotAfter.ToString & "]."
                Call Imprime(msg, byGuid)
                Exit Sub
            End If
        Catch ex As Exception
            msg = "Erro ao ler Certificado. Correção Chave:  [" & byGuid.ToString & "]"
            Call Imprime(msg, byGuid)
            Exit Sub
        End Try

        Try
            Dim urlAmbiente As String = ""
            ' An unsupported UF makes the lookup log the error itself and return False, so nothing
            ' is sent.
            If RetornaLinkWebServiceComprovanteEntregaCTe(byTblFilial.Fields("UF"), byAmbiente, urlAmbiente, byGuid) = False Then
                Exit Sub
            End If
            Dim oAssinatura As New VeldaTia.Net.CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
            oAssinatura.Url = urlAmbiente
            oAssinatura.ClientCertificates.Add(cCert)
            ' The CT-e client sends the signed eventoCTe document as the request body.
            oResultado = oAssinatura.cteRecepcaoEvento(byXML)
        Catch ex As Exception
            msg = "Erro. Guid: '" & byGuid.ToString & "' - " & ex.Message
            Call Imprime(msg, byGuid)
            Exit Sub
        End Try
        Try
            oRetornoCTe = New System.Data.DataSet
            oRetornoCTe.ReadXml(XmlReader.Create(New StringReader(oResultado.OuterXml)))
            ' Same success codes as the NF-e transmit.
            If oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") = 135 Or oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") = 136 Then
                tblConsultaMotivo = New CentralDranolix.Net.Recordset
                tblConsultaMotivo.Open("SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE, True, 0, 10, 0, "")
                If Not tblConsultaMotivo.EOF Then
                    Call tblUpdate.Add("", Nothing, Recordset.TP.Numero)
                    Call tblUpdate.Add("MensagemErroEvento", oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & tblConsultaMotivo.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                    Call tblUpdate.Add("StatusEvento", 3, Recordset.TP.Numero)
                    Call tblUpdate.Add("ProtocoloEvento", oRetornoCTe.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    Call tblUpdate.Add("DataProtocoloEvento", oRetornoCTe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    Call tblUpdate.Add("XMLResposta", oResultado.OuterXml, Recordset.TP.Texto)
                    Dim XMLDistribuicao As String
                    ' The distribution root's versao is the branch's VersaoCTE.
                    XMLDistribuicao = GerarXMLDistribuicaoCTe(byXML.OuterXml, oResultado.OuterXml, byVersaoEvento)
                    Call tblUpdate.Add("XMLDistribuicao", XMLDistribuicao, Recordset.TP.Texto)

                    Call fCommander.AtribuirDataOperador(tblUpdate)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblUpdate.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")
                    msg = "Conhecimento ref. Chave : [" & oRetornoCTe.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid, False, False)
                    tblConsultaLote.Open("SELECT Dado FROM ConfigRelatorio WHERE Chave = 'CEImpressaoStatusCTeAlterarAposCE'", dbNFE, True, 0, 10, 0, "")
                    If Not tblConsultaLote.EOF Then
                        ' ConhecimentoE is matched by the CT-e Controle from the reader's LEFT
                        ' JOIN.
                        dbNFE.Execute("UPDATE ConhecimentoE SET StatusConhecimento = " & tblConsultaLote.Fields("Dado") & " WHERE Controle = " & byControleCTe)
                        ' Here the control value is passed as a quoted string, while the NF-e
                        ' version passes it unquoted.
                        dbNFE.Execute("EXEC GravaHistoricoPedido " & fCommander.Operador & "/*Operador*/, " & fCommander.IDTerminal & "/*Terminal*/, '" & byControleCTe & "'/*ControleNota*/, " & tblConsultaLote.Fields("Dado") & "/*NovoStatus*/, 1/*Alterar de forma automatica*/, 'Status alterado por Comprovante de Entrega'/*OBS*/, 0")
                    End If
                End If
            Else
                ' 631 closes the row with status 3, just like 573.
                If oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") = 573 Or oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") = 631 Then
                    ' Duplicidade de evento
                    msg = "Comprovante de Entrega: [" & byChave & "]. validado devido Erro: " & oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid, True, True, False, 3)
                Else
                    msg = "Erro. " & oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(msg, byGuid)
                End If
            End If
        Catch ex As Exception
            msg = "Erro ao tentar receber retorno do Comprovante de Entrega. Chave: [" & byChave & "]. Erro: " & ex.Message
            Call Imprime(msg, byGuid)
        End Try
    End Sub
    ''' <summary>
    ''' Selects at most one row per branch per pass (TOP 1) with Origem 'CTe' and StatusCancelar =
    ''' 1. The LEFT JOIN to MovimentoCTE has no Status filter and brings the CT-e protocol used as
    ''' nProt.
    ''' </summary>
    Private Sub CancelarComprovanteEntregaCTe(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim TblMovimentoComprovanteEntrega As New CentralDranolix.Net.Recordset
        Dim sValor As String

        fErrGuid = System.Guid.Empty
        sValor = " SELECT TOP 1 MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.tpAmb,"
        sValor = sValor & " MovimentoComprovanteEntrega.ProtocoloEvento, MovimentoCTE.Protocolo AS MovimentoCTeProtocolo"
        sValor = sValor & " FROM MovimentoComprovanteEntrega"
        sValor = sValor & " LEFT JOIN MovimentoCTE ON MovimentoComprovanteEntrega.ChaveEvento = MovimentoCTE.Chave"
        sValor = sValor & " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Origem = 'CTe'"
        sValor = sValor & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        TblMovimentoComprovanteEntrega.Open(sValor, dbNFE, True, 0, 10, 0, "")
        Do While Not TblMovimentoComprovanteEntrega.EOF
            fErrGuid = TblMovimentoComprovanteEntrega.Fields("Guid")
            fErrCancelamento = True
            Call CancelarWEBComprovanteEntregaEventoCTe(byTblFilial, TblMovimentoComprovanteEntrega)
            TblMovimentoComprovanteEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Cancels an authorized CT-e delivery proof (tpEvento 110181). It resolves tpAmb, loads the
    ''' certificate, builds an eventoCTe citing both the CT-e protocol and the delivery-proof
    ''' protocol, signs it, validates it, re-checks StatusCancelar, finds the URL for the branch's
    ''' UF and sends it with no lot wrapper. cStat 135 sets StatusCancelar to 4, 573 sets 4, and
    ''' other outcomes set 2.
    ''' </summary>
    Private Sub CancelarWEBComprovanteEntregaEventoCTe(ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byTblComprovanteEntrega As CentralDranolix.Net.Recordset)
        Dim cCert As X509Certificate2
        Dim oResultado As System.Xml.XmlElement
        Dim oRetornoCTe As System.Data.DataSet
        Dim oDocCTe As XmlDocument = New XmlDocument()
        Dim tblConsulta As New CentralDranolix.Net.Recordset
        Dim tblUpdate As New CentralDranolix.Net.Recordset
        Dim Msg As String
        Dim Chave As String
        Dim XML As String
        Dim XMLDistribuicao As String = ""
        Dim tpEvento As Integer = 110181
        Dim FusoHorarioEvento As String
        Dim tpAmb As Integer

        ' Resolved before the certificate, so the value is ready for both the XML and the URL.
        tpAmb = fCommander.ValNull(byTblComprovanteEntrega.Fields("tpAmb"), "**")
        If tpAmb = 0 Then
            tpAmb = byTblFilial.Fields("AmbienteNFE")
        End If
        FusoHorarioEvento = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))
        cCert = New X509Certificate2
        Try
            cCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If cCert.NotAfter < Now Then
                Msg = "CERTIFICADO VENCEU EM [" & cCert.NotAfter.ToString & "]."
                Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
                Exit Sub
            End If
        Catch ex As Exception
            Msg = "Erro ao ler Certificado. Solicitando Cancelamento da nota ref. Chave [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]"
            Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
            Exit Sub
        End Try

        Try
            ' Three-digit sequence, as in the CT-e delivery proof: "110181" + key + "001" for
            ' sequence 1.
            Chave = tpEvento & byTblComprovanteEntrega.Fields("ChaveEvento") & Format(byTblComprovanteEntrega.Fields("SequenciaEvento"), "000")
            XML = "<eventoCTe versao=""" & byTblFilial.Fields("VersaoCTE") & """ xmlns=""http://www.portalfiscal.inf.br/cte"">"
            XML = XML & "<infEvento Id=""ID" & Chave & """>"
            XML = XML & "<cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>"
            XML = XML & "<tpAmb>" & tpAmb & "</tpAmb>"
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                XML = XML & " <CPF>" & Format(CDbl(fCommander.SoNumeros(CStr(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0))), "")), "00000000000") & "</CPF>"
            Else
                XML = XML & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
            End If
            XML = XML & "<chCTe>" & byTblComprovanteEntrega.Fields("ChaveEvento") & "</chCTe>"
            XML = XML & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & FusoHorarioEvento & "</dhEvento>"
            XML = XML & "<tpEvento>" & tpEvento & "</tpEvento>"
            XML = XML & "<nSeqEvento>" & byTblComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
            ' versaoEvento and the root versao both come from VersaoCTE.
            XML = XML & "<detEvento versaoEvento=""" & byTblFilial.Fields("VersaoCTE") & """>"
            XML = XML & "<evCancCECTe>"
            XML = XML & "<descEvento>Cancelamento do Comprovante de Entrega do CT-e</descEvento>"
            XML = XML & "<nProt>" & fCommander.ValNull(byTblComprovanteEntrega.Fields("MovimentoCTeProtocolo"), CStr(0)) & "</nProt>"
            ' nProtCE is the protocol returned when the delivery proof was authorized.
            XML = XML & "<nProtCE>" & byTblComprovanteEntrega.Fields("ProtocoloEvento") & "</nProtCE>"
            XML = XML & "</evCancCECTe>"
            XML = XML & "</detEvento>"
            XML = XML & "</infEvento>"
            XML = XML & "</eventoCTe>"
            oDocCTe.LoadXml(XML)
            Try
                Call geraAssinaturaDigitalXMLID(byTblFilial, oDocCTe, Chave)
            Catch ex As Exception
                Msg = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
                Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
                Exit Sub
            End Try

            ' The schema file name includes VersaoCTE, for example evCancCECTe_v4.00.xsd.
            Call validaXML(oDocCTe, fCommander.Caminho & "\Schema\evCancCECTe_v" & byTblFilial.Fields("VersaoCTE") & ".xsd", fXmlNameSpaceCTe)
            tblConsulta.Open("SELECT StatusCancelar FROM MovimentoComprovanteEntrega WHERE Guid = '" & byTblComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
            ' Stops when StatusCancelar is 2 in the database.
            If tblConsulta.Fields("StatusCancelar") = 2 Then
                Exit Sub
            End If

            Dim urlAmbiente As String = ""
            ' For an unsupported UF the lookup logs and returns False, and nothing is sent.
            If RetornaLinkWebServiceComprovanteEntregaCTe(byTblFilial.Fields("UF"), tpAmb, urlAmbiente, byTblComprovanteEntrega.Fields("Guid")) = False Then
                Exit Sub
            End If

            Dim oAssinaturaPadraoRetorno As New VeldaTia.Net.CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
            oAssinaturaPadraoRetorno.Url = urlAmbiente
            oAssinaturaPadraoRetorno.ClientCertificates.Add(cCert)
            oResultado = oAssinaturaPadraoRetorno.cteRecepcaoEvento(oDocCTe)
        Catch ex As Exception
            Msg = "Erro montando XML: " & ex.Message
            Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
            Exit Sub
        End Try

        Try
            oRetornoCTe = New System.Data.DataSet
            oRetornoCTe.ReadXml(XmlReader.Create(New StringReader(oResultado.OuterXml)))
            ' Only 135 counts as success for cancellations.
            If oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") = 135 Then
                tblConsulta.Open("SELECT Guid, MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byTblComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE, True, 0, 10, 0, "")
                If Not tblConsulta.EOF Then
                    Try
                        ' Distribution XML built from the signed eventoCTe and the reply. A
                        ' failure leaves it empty and the update still runs.
                        XMLDistribuicao = GerarXMLDistribuicaoCTe(oDocCTe.OuterXml, oResultado.OuterXml, byTblFilial.Fields("VersaoCTE"))
                    Catch ex As Exception
                    End Try
                    Call tblUpdate.Add("", Nothing, Recordset.TP.Numero)
                    Call tblUpdate.Add("MensagemErroEvento", oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & tblConsulta.Fields("MensagemErroEvento"), Recordset.TP.Texto)
                    Call tblUpdate.Add("StatusCancelar", 4, Recordset.TP.Numero)
                    Call tblUpdate.Add("ProtocoloCancelar", oRetornoCTe.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    Call tblUpdate.Add("DataReciboCancelar", oRetornoCTe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    Call tblUpdate.Add("XMLDistribuicaoCancelamento", XMLDistribuicao, Recordset.TP.Texto)
                    Call fCommander.AtribuirDataOperador(tblUpdate)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblUpdate.Update(False) & " WHERE Guid = '" & byTblComprovanteEntrega.Fields("Guid").ToString & "'")
                    Msg = " Comprovante de Entrega com Chave : [" & oRetornoCTe.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), False, False, True)
                End If
            Else
                If oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                    ' Duplicidade de evento
                    Msg = "Erro cancelando chave: [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]. Erro: " & oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo")
                    ' A duplicate cancellation reply closes the row with StatusCancelar 4.
                    Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True, 4)
                Else
                    Msg = "Erro cancelando chave: [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]. Erro: " & oRetornoCTe.Tables("infEvento").Rows(0).Item("cStat") & " - " & oRetornoCTe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
                End If
            End If
        Catch ex As Exception
            Msg = "Erro ao tentar receber retorno do envio de cancelamento. Chave: [" & byTblComprovanteEntrega.Fields("ChaveEvento") & "]. Erro: " & ex.Message
            Call Imprime(Msg, byTblComprovanteEntrega.Fields("Guid"), True, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the CT-e event URL from the branch's UF and returns it through byRetornoLink. Each
    ''' supported UF starts from its homologation URL; when byAmbiente is not 2, the scheme and host
    ''' are swapped for the production ones and the path is kept. RS uses the V4 path, PA and SC
    ''' share another path on the same hosts, and PR and SP have their own hosts. Any other UF calls
    ''' Imprime with byErro True and byCancelar False, setting that row's StatusEvento to 2, and
    ''' returns False with byRetornoLink unchanged.
    ''' </summary>
    Private Function RetornaLinkWebServiceComprovanteEntregaCTe(ByVal byUF As String, ByVal byAmbiente As Byte, ByRef byRetornoLink As String, ByVal byControleCTE As Guid) As Boolean
        Select Case byUF
            Case "RS"
                byRetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
                ' 2 keeps the homologation host; 1, 0 or any other value is treated as production.
                If byAmbiente <> 2 Then
                    byRetornoLink = Replace(byRetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
                End If
            Case "PR"
                byRetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteRecepcaoEvento?wsdl"
                If byAmbiente <> 2 Then
                    byRetornoLink = Replace(byRetornoLink, "https://homologacao.cte.fazenda.pr.gov.br", "https://cte.fazenda.pr.gov.br")
                End If
            ' PA and SC share one path on the same hosts as RS, different from the RS V4 path.
            Case "PA", "SC"
                byRetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcaoevento/cterecepcaoevento.asmx"
                If byAmbiente <> 2 Then
                    byRetornoLink = Replace(byRetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
                End If
            Case "SP"
                byRetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteweb/services/cteRecepcaoEvento.asmx"
                If byAmbiente <> 2 Then
                    byRetornoLink = Replace(byRetornoLink, "https://homologacao.nfe.fazenda.sp.gov.br", "https://nfe.fazenda.sp.gov.br")
                End If
            ' The message goes to the row whose Guid was passed, even when the caller is a
            ' cancellation.
            Case Else
                Dim msg As String = "Link do webservica não encontrado para a UF do emitente [" & byUF & "]!"
                Call Imprime(msg, byControleCTE, True, True)
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' NF-e delivery-proof events and their cancellations go to one host pair: 2 selects
    ''' homologation, any other value production. Because the parameter is a Byte, an Integer tpAmb
    ''' outside 0 to 255 throws OverflowException at the call.
    ''' </summary>
    Private Function RetornaLinkWebServiceComprovanteEntregaNFe(ByVal byAmbiente As Byte) As String
        If byAmbiente = 2 Then
            RetornaLinkWebServiceComprovanteEntregaNFe = "https://hom1.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx"
        Else
            RetornaLinkWebServiceComprovanteEntregaNFe = "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx"
        End If
    End Function
    ''' <summary>
    ''' Failed-delivery events and their cancellations use a different host pair, with the same rule
    ''' of 2 for homologation and anything else for production.
    ''' </summary>
    Private Function RetornaLinkWebServiceInsucessoEntregaNFe(ByVal byAmbiente As Byte) As String
        If byAmbiente = 2 Then
            RetornaLinkWebServiceInsucessoEntregaNFe = "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx"
        Else
            RetornaLinkWebServiceInsucessoEntregaNFe = "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx"
        End If
    End Function


End Class
