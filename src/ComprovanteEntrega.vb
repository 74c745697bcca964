Option Compare Text
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports CentralDranolix.Net
Imports System.Xml.Schema
''' <summary>
''' Sends delivery-proof ("Comprovante de Entrega") and delivery-failure ("Insucesso") events for
''' NF-e and CT-e keys queued in MovimentoComprovanteEntrega, and sends their cancellations. Each
''' queued row becomes event XML built as text, signed with the branch's certificate, validated
''' against an XSD where one is named, stored back on the row and posted to a fiscal web service.
''' The reply's cStat decides the row's new status. Problems are appended to a daily text log and,
''' through Imprime, written onto the row.
''' </summary>
Public Class ComprovanteEntrega
    ''' <summary>
    ''' Helper supplied by the caller. This class uses it for the base folder (Caminho) of logs,
    ''' schemas and stored files, for ValNull, for stamping every UPDATE through
    ''' AtribuirDataOperador, for the terminal id and for deleting Arquivo rows.
    ''' </summary>
    Private fCommander As Commander
    ''' <summary>
    ''' Connection for every query, UPDATE and stored-procedure call in this class. Filial is read
    ''' from the CRP0001 database by its three-part name, so that database must be reachable from
    ''' this connection too.
    ''' </summary>
    Private dbNFE As Connection

    ''' <summary>
    ''' Guid of the queue row currently being processed. It is set at the top of each row loop so
    ''' that schema errors reported to ValidationEventHandler, and exceptions caught in Processa,
    ''' are written onto that row. It is reset before each batch so a later failure is not charged
    ''' to a row that has already finished.
    ''' </summary>
    Private fErrGuid As Guid
    ''' <summary>
    ''' Paired with fErrGuid and True only while a cancellation row is being processed. Imprime
    ''' receives it as byCancelar, so errors reported out of band set StatusCancelar instead of
    ''' StatusEvento.
    ''' </summary>
    Private fErrCancelamento As Boolean = False

    ''' <summary>
    ''' Namespaces passed to XmlSchemaSet.Add in validaXML. Add throws when the value differs from
    ''' the targetNamespace declared inside the XSD file, so these must match the schema files under
    ''' Caminho\Schema.
    ''' </summary>
    Private fXmlNameSpaceCTe As String = "http://www.portalfiscal.inf.br/cte"
    Private fXmlNameSpaceNFe As String = "http://www.portalfiscal.inf.br/nfe"


    ''' <summary>
    ''' Re-entrancy guard. It is True while IniciaProcesso is working, so a call made during a pass
    ''' does nothing. IniciaProcesso clears it at the end of a normal pass; after an exception,
    ''' Processa clears it.
    ''' </summary>
    Private fRodando As Boolean

    ''' <summary>
    ''' Only stores the two references. Nothing is queried until Processa or IniciaProcesso runs.
    ''' </summary>
    Sub New(ByVal byDB As Connection, ByVal byCommander As Commander)
        dbNFE = byDB
        fCommander = byCommander
    End Sub
    ''' <summary>
    ''' Entry point that runs one pass without letting exceptions escape. An exception raised
    ''' anywhere below ends the whole pass, including the branches not yet visited. Examples are a
    ''' missing XSD file, malformed built XML or a failed conversion inside a Ler method. Imprime
    ''' then logs the exception and writes it onto the row in fErrGuid, setting StatusEvento or
    ''' StatusCancelar to 2 according to fErrCancelamento.
    ''' </summary>
    Public Sub Processa()
        Try

            IniciaProcesso()

        Catch ex As Exception
            Imprime("Processando: " & ex.Message, fErrGuid, True, True, fErrCancelamento)

            ' IniciaProcesso clears fRodando only when it finishes normally, so this line is what
            ' allows the next pass after a failure.
            fRodando = False

        End Try
    End Sub

    ''' <summary>
    ''' Runs one pass over every branch that has queued work. For each branch it runs the six send
    ''' and cancel steps. Processa is the caller that clears fRodando after an exception, so passes
    ''' started here directly rely on finishing normally.
    ''' </summary>
    Public Sub IniciaProcesso()
        Dim tblFilial As New Recordset
        Dim vSQL As String = ""
        Dim tblFilialLoop As New Recordset

        ' A pass already in progress makes this call return at once.
        If fRodando = False Then
            fRodando = True

            ' Clears the error context left by the previous pass.
            fErrGuid = Nothing
            fErrCancelamento = False

            ' Branch codes with at least one row of any origin waiting to be sent (StatusEvento =
            ' 1) or cancelled (StatusCancelar = 1). DISTINCT gives each branch one iteration.
            vSQL = "SELECT DISTINCT Filial FROM MovimentoComprovanteEntrega WHERE (StatusEvento = 1 OR StatusCancelar = 1)"
            tblFilialLoop.Open(vSQL, dbNFE)
            Do While tblFilialLoop.EOF = False

                ' Forgets the last row of the previous branch so an error raised while loading
                ' this branch is not recorded against it.
                fErrGuid = Nothing

                ' Loads the branch's identity document, time-zone settings, environments, CT-e
                ' version, UF and certificate columns. Because of the INNER JOIN on UFRegiao, a
                ' branch whose UF has no UFRegiao row yields no record, and its queue is left
                ' untouched.
                vSQL = "SELECT Filial.Codigo, Filial.TipoDocumento, Filial.Documento, Filial.HorarioVerao, Filial.FusoHorario, UFRegiao.CodigoIBGE, Filial.AmbienteNFE,"
                vSQL = vSQL & " Filial.Certificado,Filial.CertificadoBase64, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha,"
                vSQL = vSQL & " Filial.AmbienteCTE, Filial.VersaoCTE, Filial.UF"
                vSQL = vSQL & " FROM CRP0001.dbo.Filial AS Filial"
                vSQL = vSQL & " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
                ' The branch code is concatenated unquoted, as a numeric literal.
                vSQL = vSQL & " WHERE Filial.Codigo = " & tblFilialLoop.Fields("Filial")
                tblFilial.Open(vSQL, dbNFE)

                ' Runs once per Filial row matching the code. The six steps always run in this
                ' order, and each re-queries its own rows by Origem and status column, so none
                ' depends on another having run earlier in the same pass.
                Do While tblFilial.EOF = False

                    LerComprovanteEntregaNFe(tblFilial)
                    CancelarComprovanteEntregaNFe(tblFilial)

                    LerComprovanteEntregaCTe(tblFilial)
                    CancelarComprovanteEntregaCTe(tblFilial)

                    ' Delivery failures for NF-e and CT-e share this pair of methods and are told
                    ' apart by Origem ('NFeInsu' or 'CTeInsu').
                    LerInsucessoEntrega(tblFilial)
                    CancelarInsucessoEntrega(tblFilial)

                    tblFilial.MoveNext()
                Loop

                tblFilialLoop.MoveNext()
            Loop

            fRodando = False

        End If

    End Sub

    ''' <summary>
    ''' Returns the UTC offset appended to every date-time in the events. With FusoHorario blank,
    ''' the result is "-03:00", or "-02:00" when HorarioVerao is any non-zero value. A six-character
    ''' offset is returned as given, or with its hours reduced by one when HorarioVerao is exactly
    ''' 1: "-04:00" becomes "-03:00". Any other length falls back to "-03:00".
    ''' </summary>
    Private Function FusoHorario(ByVal byHorarioVerao As Byte, ByVal byFusoHorario As String) As String
        FusoHorario = "-03:00"
        If Trim(byFusoHorario) = "" Then
            If byHorarioVerao = 0 Then
                FusoHorario = "-03:00"
            Else
                FusoHorario = "-02:00"
            End If
        Else
            If Len(byFusoHorario) = 6 Then
                FusoHorario = byFusoHorario
                If byHorarioVerao = 1 Then
                    Dim vHoraFuso As Long
                    ' Reads the two hour digits after the sign; "-04:00" gives 4, which becomes 3
                    ' on the next line.
                    vHoraFuso = Mid(byFusoHorario, 2, 2)
                    vHoraFuso = vHoraFuso - 1

                    ' Rebuilds sign, two-digit hours and the original ":mm" part. "-03:30" with
                    ' daylight saving gives "-02:30", keeping the minutes.
                    FusoHorario = Mid(byFusoHorario, 1, 1) & Format(vHoraFuso, "00") & Mid(byFusoHorario, 4, 3)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the Base64 text of the SHA-1 digest of byTexto. The result is always 28 characters
    ''' because the digest is 20 bytes. Bytes come from Encoding.Default, reached through
    ''' ASCIIEncoding: the ANSI code page on .NET Framework and UTF-8 on .NET Core and later. The
    ''' same text can therefore hash differently if the platform encoding changes. Callers pass the
    ''' access key immediately followed by the image's Base64 text.
    ''' </summary>
    Private Function CalculaHashToBase64String(ByVal byTexto As String) As String
        Dim vData As Byte() = System.Text.ASCIIEncoding.Default.GetBytes(byTexto)
        Dim vSha1 As New System.Security.Cryptography.SHA1CryptoServiceProvider()
        Dim vHash As Byte() = vSha1.ComputeHash(vData)
        Dim vHash64 As String = Convert.ToBase64String(vHash)

        CalculaHashToBase64String = vHash64
    End Function
    ''' <summary>
    ''' Adds an enveloped XML-DSig signature over the element whose Id is "ID" &amp; byChave, then
    ''' appends the Signature element as the last child of the document element. Callers pass the
    ''' same vIdAcesso they wrote into infEvento's Id; if no element carries that Id,
    ''' ComputeSignature cannot resolve the reference and throws. It must run before any envEvento
    ''' wrapping so the Signature ends up inside evento/eventoCTe. The certificate is loaded again
    ''' here through ObterCertificado.
    ''' </summary>
    Private Sub geraAssinaturaDigitalXMLID(ByVal bytblFilial As Recordset, ByRef oDocNFE As System.Xml.XmlDocument, ByVal byChave As String)
        Dim vCertificado As X509Certificate2

        ' Exceptions from loading the certificate propagate to the caller, and every caller wraps
        ' this method in Try.
        vCertificado = ObterCertificado(bytblFilial.Fields("CertificadoBase64"), bytblFilial.Fields("Certificado"), bytblFilial.Fields("CertificadoSenha"), bytblFilial.Fields("CertificadoA3"), bytblFilial.Fields("CertificadoA3Senha"))

        ' Verificação de segurança
        If vCertificado Is Nothing Then
            Throw New Exception("Certificado Digital não encontrado")
        End If
        ' The private key becomes SigningKey below, so a certificate without one cannot sign.
        If vCertificado.HasPrivateKey = False Then
            Throw New Exception("Certificado Digital deve possuir chave privada.")
        End If

        ' Cria referencia a tag Infxxxx que será assinada
        Dim vReference As New Reference()
        ' The "#ID" prefix matches the Id attribute that every caller writes as "ID" & vIdAcesso.
        vReference.Uri = "#ID" & byChave
        ' The element digest uses SHA-1, matching the RSA-SHA1 SignatureMethod set on SignedInfo
        ' further down.
        vReference.DigestMethod = SignedXml.XmlDsigSHA1Url

        ' Adiciona transformação especificada (Enveloped) para a referencia
        vReference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        ' The enveloped transform comes first so the Signature element, which is placed inside the
        ' same root, is excluded from the digest. Canonical XML without comments then normalizes
        ' the referenced element.
        vReference.AddTransform(New XmlDsigC14NTransform())

        ' Cria SignedXml (que efetua a assinatura) baseado no documento XML carregado
        Dim vSigned As New SignedXml(oDocNFE)
        ' Informa a chave privada a ser utilizada para a assinatura
        vSigned.SigningKey = vCertificado.PrivateKey
        ' PrivateKey is used as an RSA key for the RSA-SHA1 method, so the certificate must hold
        ' an RSA key.
        vSigned.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url
        ' Adiciona a referencia criada anteriormente
        vSigned.AddReference(vReference)

        ' Calcula a assinatura
        vSigned.ComputeSignature()

        ' Recupera a informação da chave pública
        Dim vKeyInfo As New KeyInfo()
        ' KeyInfo is not covered by SignedInfo, so assigning it after ComputeSignature still adds
        ' the certificate to the output without changing the signature value.
        vKeyInfo.AddClause(New KeyInfoX509Data(vCertificado))
        vSigned.KeyInfo = vKeyInfo

        ' Fornece à SignedXml informação da chave pública
        Dim vXmlDigitalSignature As XmlElement = vSigned.GetXml()
        ' GetXml returns an element owned by another document, so it is imported before being
        ' appended after infEvento.
        oDocNFE.DocumentElement.AppendChild(oDocNFE.ImportNode(vXmlDigitalSignature, True))

    End Sub
    ''' <summary>
    ''' Returns the certificate configured for a branch. With CertificadoA3 blank, an A1 certificate
    ''' is built from bytes and password. The bytes come from the Base64 column when it holds a
    ''' value, otherwise from the Certificado text converted with Encoding.Default. With
    ''' CertificadoA3 filled, that text is the exact Subject searched in the current user's My
    ''' store. Each successful call records the certificate's NotAfter through GravaEntradaPadrao.
    ''' </summary>
    Public Function ObterCertificado(ByVal byCertificadoBase64 As Object, ByVal byCertificado As String, ByVal bySenha As String, ByVal byCertificadoA3 As String, ByVal byCertificadoA3Senha As String) As X509Certificate2

        ' Lê certificado digital (A1)
        Dim vCertificado As New X509Certificate2

        ' A blank or spaces-only CertificadoA3 selects the A1 path; any other text is treated as a
        ' certificate Subject.
        If Trim(byCertificadoA3) = "" Then

            Dim vBinaryCertificado() As Byte

            ' The Base64 column is used when it is neither DBNull nor empty; text that is not
            ' valid Base64 makes FromBase64String throw to the caller.
            If Not IsDBNull(byCertificadoBase64) AndAlso byCertificadoBase64 <> "" Then
                vBinaryCertificado = Convert.FromBase64String(byCertificadoBase64)
            Else
                ' Otherwise the Certificado text column supplies the bytes. An empty column gives
                ' a zero-length array, which is rejected just below.
                vBinaryCertificado = System.Text.ASCIIEncoding.Default.GetBytes(byCertificado)
            End If

            If IsNothing(vBinaryCertificado) = True Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")

            Else

                ' An empty source ends with the same message as a missing certificate.
                If vBinaryCertificado.Length = 0 Then
                    Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
                End If

            End If

            ' PKCS#12 data opened with the stored password. A wrong password or corrupt data
            ' throws CryptographicException to the caller.
            vCertificado = New X509Certificate2(vBinaryCertificado, bySenha)

            ' Each call records the expiry again. Rows that get far enough load the certificate
            ' twice, once for signing and once for sending, so this entry is rewritten for each.
            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", vCertificado.NotAfter.ToString, dbNFE, 0)

            ObterCertificado = vCertificado

        Else

            ' No matching Subject makes obterCertificadoRepositorio return Nothing. Reading
            ' NotAfter below then throws NullReferenceException, which callers report as a
            ' certificate-reading error.
            vCertificado = obterCertificadoRepositorio(byCertificadoA3)

            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", vCertificado.NotAfter.ToString, dbNFE, 0)

            ObterCertificado = vCertificado

        End If

    End Function
    ''' <summary>
    ''' Returns the first certificate in the CurrentUser "My" store whose whole Subject string
    ''' equals sCertificadoSubject, or Nothing if none does. Option Compare Text makes the
    ''' comparison case-insensitive. Otherwise the stored text must reproduce the distinguished name
    ''' exactly, with the same attribute order, separators and spacing.
    ''' </summary>
    Public Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As X509Certificate2
        Dim vStore As X509Store = New X509Store("My", StoreLocation.CurrentUser)
        Try
            ' OpenExistingOnly makes Open throw, rather than create the store, when the store does
            ' not exist for this user; the exception reaches the caller.
            vStore.Open(OpenFlags.OpenExistingOnly)

            For Each certificadoAuxiliar As X509Certificate2 In vStore.Certificates
                If certificadoAuxiliar.Subject = sCertificadoSubject Then
                    obterCertificadoRepositorio = certificadoAuxiliar
                    Exit Function
                End If
            Next

            obterCertificadoRepositorio = Nothing
        Finally
            ' Runs on every exit, including the Exit Function above, so the store is always
            ' closed.
            vStore.Close()
        End Try
    End Function
    ''' <summary>
    ''' Validates byXML against the XSD file at byXSD. Schema problems are not thrown. Each one goes
    ''' to ValidationEventHandler, which records it on the fErrGuid row with status 2 in the column
    ''' chosen by fErrCancelamento. Callers therefore re-read StatusEvento or StatusCancelar
    ''' afterwards to decide whether to transmit. A missing or unreadable XSD file, by contrast,
    ''' throws from Add.
    ''' </summary>
    Private Sub validaXML(ByVal byXML As XmlDocument, ByVal byXSD As String, ByVal byXmlNameSpace As String)
        Dim vSchema As New XmlSchemaSet

        ' Loads the schema from disk on every call; nothing is cached between rows.
        vSchema.Add(byXmlNameSpace, byXSD)

        'Call -> Validate() event
        Dim vReadSettings As New XmlReaderSettings
        vReadSettings.ValidationType = ValidationType.Schema
        vReadSettings.Schemas = vSchema

        ' With a ValidationEventHandler attached, XmlReader reports schema errors through the
        ' event instead of throwing. Each reported error reaches both handlers added here.
        AddHandler vReadSettings.ValidationEventHandler, AddressOf ValidationEventHandler
        AddHandler vReadSettings.ValidationEventHandler, AddressOf ValidationCallBack

        ' The document markup is parsed again by a validating reader; the empty loop only reads to
        ' the end so every node is checked.
        Dim vReader As XmlReader = XmlReader.Create(New System.IO.StringReader(byXML.InnerXml), vReadSettings)
        While vReader.Read()
        End While
        vReader.Close()

    End Sub
    Sub ValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)

    End Sub

    ''' <summary>
    ''' Each schema error is appended to the current row's message history with its line and column
    ''' in the re-parsed text. Imprime's defaults then set the status column chosen by
    ''' fErrCancelamento to 2.
    ''' </summary>
    Sub ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Imprime(("Erro na linha: " & e.Exception.LineNumber & ", coluna: " & e.Exception.LinePosition & ", mensagem: " & e.Exception.Message).ToString(), fErrGuid, True, True, fErrCancelamento)
    End Sub

    ''' <summary>
    ''' Central logging and error-marking routine. It always appends "(time) message" to the daily
    ''' file Caminho\log\ComprovanteEntrega yyyy-MM-dd.txt and ignores any file error. With byGravar
    ''' it also updates every row carrying byGuid: the message is prepended to MensagemErroEvento
    ''' under a timestamp. With byErro it also sets StatusCancelar when byCancelar is True,
    ''' otherwise StatusEvento. The value is byStatusErro when above 0, else 2. Example: (msg, g,
    ''' True, True, False, 3) sets StatusEvento = 3, while (msg, g) sets StatusEvento = 2.
    ''' </summary>
    Private Sub Imprime(ByRef byMSG As String, ByVal byGuid As Guid, Optional ByVal byErro As Boolean = True, Optional ByVal byGravar As Boolean = True, Optional ByVal byCancelar As Boolean = False, Optional ByVal byStatusErro As Byte = 0)
        Dim tblLoop As New Recordset
        Dim tblGravar As New Recordset

        On Error Resume Next
        ' File number 9 is closed first in case an earlier write left it open. Append mode then
        ' accumulates one file per day.
        FileClose(9)
        FileOpen(9, fCommander.Caminho & "\log\ComprovanteEntrega " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        ' TimeOfDay puts only the time on each line; the date is in the file name.
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        On Error GoTo 0

        If byGravar = True Then

            ' Every row with this Guid is updated. Its existing message history is read so the new
            ' entry can be placed on top, newest first.
            tblLoop.Open("SELECT MensagemErroEvento, Guid, ChaveEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE)
            Do While Not tblLoop.EOF
                tblGravar.Add("")
                ' Layout: date-time, newline, message with single quotes doubled, a blank line,
                ' then the earlier messages.
                tblGravar.Add("MensagemErroEvento", FormatDateTime(Now, DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & tblLoop.Fields("MensagemErroEvento"), Recordset.TP.tpString)

                ' With byErro False, used for success messages, only the text is written and no
                ' status changes.
                If byErro = True Then
                    If byCancelar = True Then
                        If byStatusErro > 0 Then
                            tblGravar.Add("StatusCancelar", byStatusErro)
                        Else
                            tblGravar.Add("StatusCancelar", 2)
                        End If
                    Else
                        If byStatusErro > 0 Then
                            tblGravar.Add("StatusEvento", byStatusErro)
                        Else
                            tblGravar.Add("StatusEvento", 2)
                        End If
                    End If
                End If

                ' Every write in this class is stamped through AtribuirDataOperador before its
                ' UPDATE.
                fCommander.AtribuirDataOperador(tblGravar)

                ' Update(False) supplies the text placed between the table name and the WHERE
                ' clause.
                dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & tblGravar.Update(False) & " WHERE Guid = '" & tblLoop.Fields("Guid").ToString() & "'")
                tblLoop.MoveNext()
            Loop

        End If
    End Sub
    ''' <summary>
    ''' Builds and sends the delivery-failure events ('NFeInsu' or 'CTeInsu') queued for this branch
    ''' with StatusEvento = 1. For each row, the lot number, offset and hash are computed and the
    ''' event text is built, loaded and signed. NF-e events are then wrapped in envEvento. The XML
    ''' is stored on the row, NF-e events are schema-checked, and TransmiteInsucessoEntrega sends
    ''' the event unless StatusEvento has already become 2. The LEFT JOIN brings the CT-e's Controle
    ''' and Protocolo when the key matches a MovimentoCTe row.
    ''' </summary>
    Private Sub LerInsucessoEntrega(ByVal byTblFilial As Recordset)
        Dim vtblInsucessoEntrega As New Recordset
        Dim vtblMovimento As New Recordset
        Dim vtblLoteEvento As New Recordset
        Dim vTblGravar As New Recordset

        Dim vCodigoEvento As String
        Dim vSQL As String
        Dim vLoteEvento As Long
        Dim vFuso As String
        Dim vHashEvento As String
        Dim vIdAcesso As String
        Dim vLogEvento As String

        Dim vXMLImportado As New XmlDocument

        ' Forgets the previous step's row so errors raised before the first row here are not
        ' charged to it.
        fErrGuid = Nothing

        vSQL = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.tpAmb,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.DataEvento, MovimentoComprovanteEntrega.nTentativa, MovimentoComprovanteEntrega.xJustMotivo, MovimentoComprovanteEntrega.Latitude,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.Longitude, MovimentoComprovanteEntrega.ImagemBase64, MovimentoComprovanteEntrega.StatusEvento, MovimentoComprovanteEntrega.DataHoraEntrega,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.tpMotivo, MovimentoComprovanteEntrega.Origem, MovimentoCTe.Controle ControleCTe, MovimentoCTe.Protocolo ProtocoloCTe"
        vSQL = vSQL & " FROM MovimentoComprovanteEntrega"
        vSQL = vSQL & " LEFT JOIN MovimentoCTe ON MovimentoCTe.Chave = MovimentoComprovanteEntrega.ChaveEvento"
        vSQL = vSQL & " WHERE MovimentoComprovanteEntrega.StatusEvento = 1"
        vSQL = vSQL & " AND (MovimentoComprovanteEntrega.Origem = 'NFeInsu' OR MovimentoComprovanteEntrega.Origem = 'CTeInsu')"
        'FILIAL
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        vtblInsucessoEntrega.Open(vSQL, dbNFE)
        Do While Not vtblInsucessoEntrega.EOF
            ' From here to the next row, validation errors and exceptions caught in Processa are
            ' recorded in this row's StatusEvento.
            fErrGuid = vtblInsucessoEntrega.Fields("Guid")
            fErrCancelamento = False

            ' The next lot is the largest LoteEvento across every origin, plus one; a largest
            ' value of 41 gives 42. This row's lot is written below before the next iteration
            ' queries MAX again, so rows in one pass receive consecutive lots.
            vtblLoteEvento.Open("SELECT MAX(LoteEvento) AS LoteEvento FROM MovimentoComprovanteEntrega ", dbNFE)

            vLoteEvento = fCommander.ValNull(vtblLoteEvento.Fields("LoteEvento"), "**") + 1

            ' Same offset for every row of the branch; it is appended to each date-time below.
            vFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

            ' Hash over the access key immediately followed by the image's Base64 text, sent as
            ' hashTentativaEntrega. The image itself is not placed in the XML.
            vHashEvento = CalculaHashToBase64String(vtblInsucessoEntrega.Fields("ChaveEvento") & vtblInsucessoEntrega.Fields("ImagemBase64"))

            ' Environment taken from the row's tpAmb. When that yields 0, the branch's AmbienteNFE
            ' is used, for CT-e rows as well.
            Dim vAmbiente As Integer = fCommander.ValNull(vtblInsucessoEntrega.Fields("tpAmb"), "**")

            If vAmbiente = 0 Then vAmbiente = fCommander.ValNull(byTblFilial.Fields("AmbienteNFE"), "**")

            ' Option Compare Text makes this comparison, and every other string comparison and
            ' Select Case in the class, case-insensitive.
            If vtblInsucessoEntrega.Fields("Origem") = "NFeInsu" Then
                vCodigoEvento = "110192"

                ' Id without its "ID" prefix: event code, access key, then the sequence. NF-e pads
                ' the sequence to two digits (sequence 1 ends in "01") and CT-e, below, to three
                ' ("001"). The same text goes into the Id attribute and the signature reference.
                vIdAcesso = vCodigoEvento & vtblInsucessoEntrega.Fields("ChaveEvento") & Format(vtblInsucessoEntrega.Fields("SequenciaEvento"), "00")
            Else
                vCodigoEvento = "110190"

                vIdAcesso = vCodigoEvento & vtblInsucessoEntrega.Fields("ChaveEvento") & Format(vtblInsucessoEntrega.Fields("SequenciaEvento"), "000")
            End If

            ' NF-e failure event. The text is parsed by LoadXml later, so only escaped or numeric
            ' values are inserted into it.
            If vtblInsucessoEntrega.Fields("Origem") = "NFeInsu" Then

                vLogEvento = " <evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
                vLogEvento = vLogEvento & " <infEvento Id=""ID" & vIdAcesso & """>"
                vLogEvento = vLogEvento & " <cOrgao>92</cOrgao>"
                vLogEvento = vLogEvento & " <tpAmb>" & vAmbiente & "</tpAmb>"

                ' TipoDocumento 2 writes a CPF. The document passes through SoNumeros and CDbl and
                ' is formatted with eleven zero placeholders, so a numeric result of 12345 becomes
                ' "00000012345"; a non-numeric result makes CDbl throw. Any other TipoDocumento
                ' writes a CNPJ formatted by TrataMascaraDocumento.
                If byTblFilial.Fields("TipoDocumento") = 2 Then
                    vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
                Else
                    vLogEvento = vLogEvento & " <CNPJ>" & fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento")) & "</CNPJ>"
                End If

                vLogEvento = vLogEvento & " <chNFe>" & vtblInsucessoEntrega.Fields("ChaveEvento") & "</chNFe>"
                ' Date-times are local time plus the offset from FusoHorario. A time of 14:30:00
                ' with "-03:00" ends in "T14:30:00-03:00"; the T in the pattern is copied
                ' literally.
                vLogEvento = vLogEvento & " <dhEvento>" & Format(CType(vtblInsucessoEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
                vLogEvento = vLogEvento & " <tpEvento>" & vCodigoEvento & "</tpEvento>"
                ' nSeqEvento is written unpadded, while the Id above carries the padded form.
                vLogEvento = vLogEvento & " <nSeqEvento>" & vtblInsucessoEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
                vLogEvento = vLogEvento & " <verEvento>1.00</verEvento>"
                vLogEvento = vLogEvento & " <detEvento versao=""1.00"">"
                vLogEvento = vLogEvento & " <descEvento>Insucesso na Entrega da NF-e</descEvento>"
                ' cOrgaoAutor is the first two characters of the access key.
                vLogEvento = vLogEvento & " <cOrgaoAutor>" & Left(vtblInsucessoEntrega.Fields("ChaveEvento"), 2) & "</cOrgaoAutor>"
                vLogEvento = vLogEvento & " <verAplic>1.00</verAplic>"
                vLogEvento = vLogEvento & " <dhTentativaEntrega>" & Format(CType(vtblInsucessoEntrega.Fields("DataHoraEntrega"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhTentativaEntrega>"

                ' nTentativa appears only when greater than zero; the CT-e branch pads it to three
                ' digits.
                If fCommander.ValNull(vtblInsucessoEntrega.Fields("nTentativa"), "**") > 0 Then
                    vLogEvento = vLogEvento & " <nTentativa>" & vtblInsucessoEntrega.Fields("nTentativa") & "</nTentativa>"
                End If

                ' tpMotivo is written as stored, without any check of its value here.
                vLogEvento = vLogEvento & " <tpMotivo>" & vtblInsucessoEntrega.Fields("tpMotivo") & "</tpMotivo>"

                ' The justification is trimmed and escaped (&, <, >, quotes) with
                ' SecurityElement.Escape, and left out when blank.
                If Trim(fCommander.ValNull(vtblInsucessoEntrega.Fields("xJustMotivo"), "")) <> "" Then
                    vLogEvento = vLogEvento & " <xJustMotivo>" & System.Security.SecurityElement.Escape(Trim(vtblInsucessoEntrega.Fields("xJustMotivo"))) & "</xJustMotivo>"
                End If

                'ARMAZENA LOCALIZACAO
                If fCommander.ValNull(vtblInsucessoEntrega.Fields("Latitude"), "") <> "" And fCommander.ValNull(vtblInsucessoEntrega.Fields("Longitude"), "") <> "" Then
                    ' A "." is appended before splitting so a value without decimals still has a
                    ' second part: "-46" gives "-46.000000" and "-23.5" gives "-23.500000".
                    ' PadRight only lengthens, so a value with more than six decimals keeps them
                    ' all.
                    Dim vArraySplitLatitude() As String = Split(vtblInsucessoEntrega.Fields("Latitude") & ".", ".")
                    Dim vLatitude As String = vArraySplitLatitude(0) & "." & vArraySplitLatitude(1).PadRight(6, "0")
                    Dim vArraySplitLongitude() As String = Split(vtblInsucessoEntrega.Fields("Longitude") & ".", ".")
                    Dim vLongitude As String = vArraySplitLongitude(0) & "." & vArraySplitLongitude(1).PadRight(6, "0")

                    vLogEvento = vLogEvento & " <latGPS>" & vLatitude & "</latGPS>"
                    vLogEvento = vLogEvento & " <longGPS>" & vLongitude & "</longGPS>"

                    ' When either value did not already have exactly six decimals, the padded text
                    ' is written back to the row, so the stored coordinates match what is signed
                    ' and sent.
                    If vArraySplitLatitude(1).Length <> 6 Or vArraySplitLongitude(1).Length <> 6 Then
                        vTblGravar.Add("")
                        vTblGravar.Add("Latitude", vLatitude, Recordset.TP.tpString)
                        vTblGravar.Add("Longitude", vLongitude, Recordset.TP.tpString)

                        fCommander.AtribuirDataOperador(vTblGravar)

                        dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & vtblInsucessoEntrega.Fields("Guid").ToString() & "'")
                    End If
                End If

                ' The hash date-time reuses DataEvento, the same value used in dhEvento.
                vLogEvento = vLogEvento & " <hashTentativaEntrega>" & vHashEvento & "</hashTentativaEntrega>"
                vLogEvento = vLogEvento & " <dhHashTentativaEntrega>" & Format(CType(vtblInsucessoEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhHashTentativaEntrega>"
                vLogEvento = vLogEvento & " </detEvento>"
                vLogEvento = vLogEvento & " </infEvento>"
                vLogEvento = vLogEvento & " </evento>"
            Else

                ' CT-e failure event: eventoCTe root with fixed version 4.00, cOrgao from the
                ' branch's UFRegiao.CodigoIBGE, and, in nProt, the CT-e protocol from the LEFT
                ' JOIN.
                vLogEvento = " <eventoCTe versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/cte"">"
                vLogEvento = vLogEvento & " <infEvento Id=""ID" & vIdAcesso & """>"
                vLogEvento = vLogEvento & " <cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>"
                vLogEvento = vLogEvento & " <tpAmb>" & vAmbiente & "</tpAmb>"

                If byTblFilial.Fields("TipoDocumento") = 2 Then
                    vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
                Else
                    vLogEvento = vLogEvento & " <CNPJ>" & fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento")) & "</CNPJ>"
                End If

                vLogEvento = vLogEvento & " <chCTe>" & vtblInsucessoEntrega.Fields("ChaveEvento") & "</chCTe>"
                vLogEvento = vLogEvento & " <dhEvento>" & Format(CType(vtblInsucessoEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
                vLogEvento = vLogEvento & " <tpEvento>" & vCodigoEvento & "</tpEvento>"
                vLogEvento = vLogEvento & " <nSeqEvento>" & vtblInsucessoEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
                vLogEvento = vLogEvento & " <detEvento versaoEvento=""4.00"">"
                vLogEvento = vLogEvento & " <evIECTe>"
                vLogEvento = vLogEvento & " <descEvento>Insucesso na Entrega do CT-e</descEvento>"
                vLogEvento = vLogEvento & " <nProt>" & vtblInsucessoEntrega.Fields("ProtocoloCTe") & "</nProt>"
                vLogEvento = vLogEvento & " <dhTentativaEntrega>" & Format(CType(vtblInsucessoEntrega.Fields("DataHoraEntrega"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhTentativaEntrega>"


                If fCommander.ValNull(vtblInsucessoEntrega.Fields("nTentativa"), "**") > 0 Then
                    vLogEvento = vLogEvento & " <nTentativa>" & Format(vtblInsucessoEntrega.Fields("nTentativa"), "000") & "</nTentativa>"
                End If

                vLogEvento = vLogEvento & " <tpMotivo>" & vtblInsucessoEntrega.Fields("tpMotivo") & "</tpMotivo>"

                ' For CT-e, the justification is sent only together with tpMotivo 4, whereas the
                ' NF-e branch sends any non-blank text.
                If Trim(fCommander.ValNull(vtblInsucessoEntrega.Fields("xJustMotivo"), "")) <> "" And vtblInsucessoEntrega.Fields("tpMotivo") = 4 Then
                    vLogEvento = vLogEvento & " <xJustMotivo>" & System.Security.SecurityElement.Escape(Trim(vtblInsucessoEntrega.Fields("xJustMotivo"))) & "</xJustMotivo>"
                End If

                'ARMAZENA LOCALIZACAO
                If fCommander.ValNull(vtblInsucessoEntrega.Fields("Latitude"), "") <> "" And fCommander.ValNull(vtblInsucessoEntrega.Fields("Longitude"), "") <> "" Then

                    ' Same six-decimal normalization and write-back as the NF-e branch, emitted as
                    ' latitude and longitude elements.
                    Dim vArraySplitLatitude() As String = Split(vtblInsucessoEntrega.Fields("Latitude") & ".", ".")
                    Dim vLatitude As String = vArraySplitLatitude(0) & "." & vArraySplitLatitude(1).PadRight(6, "0")
                    Dim vArraySplitLongitude() As String = Split(vtblInsucessoEntrega.Fields("Longitude") & ".", ".")
                    Dim vLongitude As String = vArraySplitLongitude(0) & "." & vArraySplitLongitude(1).PadRight(6, "0")

                    vLogEvento = vLogEvento & " <latitude>" & vLatitude & "</latitude>"
                    vLogEvento = vLogEvento & " <longitude>" & vLongitude & "</longitude>"

                    If vArraySplitLatitude(1).Length <> 6 Or vArraySplitLongitude(1).Length <> 6 Then
                        vTblGravar.Add("")
                        vTblGravar.Add("Latitude", vLatitude, Recordset.TP.tpString)
                        vTblGravar.Add("Longitude", vLongitude, Recordset.TP.tpString)

                        fCommander.AtribuirDataOperador(vTblGravar)

                        dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & vtblInsucessoEntrega.Fields("Guid").ToString() & "'")
                    End If
                End If

                vLogEvento = vLogEvento & " <hashTentativaEntrega>" & vHashEvento & "</hashTentativaEntrega>"
                vLogEvento = vLogEvento & " <dhHashTentativaEntrega>" & Format(CType(vtblInsucessoEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhHashTentativaEntrega>"

                ' Lists the NF-e keys linked to this CT-e in ConhecimentoNF, with blank keys
                ' excluded in SQL. All of them go inside one infEntrega element, which is omitted
                ' when none exist.
                vSQL = "SELECT ConhecimentoNF.Chave"
                vSQL &= " FROM ConhecimentoNF"
                vSQL &= " WHERE ControleCTe = " & vtblInsucessoEntrega.Fields("ControleCTe")
                vSQL &= " AND ISNULL(ConhecimentoNF.Chave, '') <> ''"
                vtblMovimento.Open(dbNFE, vSQL)
                If Not vtblMovimento.EOF Then
                    vLogEvento &= " <infEntrega>"
                    Do While Not vtblMovimento.EOF
                        vLogEvento &= "<chNFe>" & vtblMovimento.Fields("Chave") & "</chNFe>"
                        vtblMovimento.MoveNext()
                    Loop
                    vLogEvento &= " </infEntrega>"
                End If

                vLogEvento = vLogEvento & " </evIECTe>"
                vLogEvento = vLogEvento & " </detEvento>"
                vLogEvento = vLogEvento & " </infEvento>"
                vLogEvento = vLogEvento & " </eventoCTe>"

            End If

            ' LoadXml replaces whatever the reused document held for the previous row. Malformed
            ' text is not caught here and ends the pass through Processa.
            vXMLImportado.LoadXml(vLogEvento)

            ' A signing failure marks StatusEvento = 2 but does not stop this row. The unsigned
            ' XML is still wrapped and stored, and the status check before transmission keeps it
            ' from being sent.
            Try
                geraAssinaturaDigitalXMLID(byTblFilial, vXMLImportado, vIdAcesso)
            Catch ex As Exception
                Imprime("Erro gerando assinatura certificado", vtblInsucessoEntrega.Fields("Guid"), True, True, False, 2)
            End Try

            ' Only NF-e events are wrapped in envEvento with the lot number; the CT-e event is
            ' stored and sent as the signed eventoCTe alone. Setting InnerXml replaces the whole
            ' document, so from here on vXMLImportado is the envelope.
            If vtblInsucessoEntrega.Fields("Origem") = "NFeInsu" Then
                vXMLImportado.InnerXml = _
               "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> " & _
               "<idLote>" & vLoteEvento & "</idLote>" & vXMLImportado.OuterXml & _
               "</envEvento>"
            End If

            ' Lot, XML and environment are stored before validation and sending, so the row keeps
            ' the exact document even when a later step fails.
            vTblGravar.Add("")
            vTblGravar.Add("LoteEvento", vLoteEvento)
            vTblGravar.Add("xml", vXMLImportado.OuterXml, Recordset.TP.tpString)
            vTblGravar.Add("tpAmb", vAmbiente)

            fCommander.AtribuirDataOperador(vTblGravar)

            ' The lot is saved even for rows that end up not being sent.
            dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & vtblInsucessoEntrega.Fields("Guid").ToString() & "'")

            If vtblInsucessoEntrega.Fields("Origem") = "NFeInsu" Then
                ' Only the NF-e path is schema-checked here. Errors set StatusEvento = 2 through
                ' ValidationEventHandler, which the status check below detects.
                validaXML(vXMLImportado, fCommander.Caminho & "\Schema\envEventoInsucessoNFe_v1.00.xsd", fXmlNameSpaceNFe)
            End If


            'transmite
            vtblLoteEvento.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & vtblInsucessoEntrega.Fields("Guid").ToString & "'", dbNFE)

            ' The status is re-read because the signing catch and ValidationEventHandler write 2
            ' straight to the database; any other value lets the event go out.
            If vtblLoteEvento.Fields("StatusEvento") <> 2 Then
                ' The environment resolved above is passed on, so the chosen URL follows the same
                ' tpAmb written in the XML.
                TransmiteInsucessoEntrega(vXMLImportado, vtblInsucessoEntrega.Fields("ChaveEvento"), vtblInsucessoEntrega.Fields("Guid"), byTblFilial, vAmbiente, vtblInsucessoEntrega.Fields("Origem"))
            End If

            ' The cursor advances whatever the outcome. A row marked 2 is no longer selected,
            ' because later passes look only for StatusEvento = 1.
            vtblInsucessoEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Posts a signed delivery-failure event and records the outcome. The certificate is loaded
    ''' again to serve as the client certificate. Expired or unreadable certificates, request errors
    ''' and unreadable replies all end with StatusEvento = 2. Otherwise the first infEvento of the
    ''' reply decides. cStat 135 or 136 stores protocol, date, reply and distribution XML with
    ''' StatusEvento = 3. 573 or 631 also give StatusEvento = 3, through Imprime, with the message
    ''' but no protocol. Anything else sets 2.
    ''' </summary>
    Private Sub TransmiteInsucessoEntrega(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal byTblFilial As Recordset, ByVal byAmbiente As Integer, ByVal byOrigem As String)
        Dim vCertificado As New X509Certificate2
        Dim oDoc As XmlElement
        Dim vdsRet As New DataSet
        Dim vVerificaAuto As String
        Dim vtblConsulta As New Recordset
        Dim vTblConsultaGravar As New Recordset
        Dim vXMLRetorno As String
        Dim vLogVal As String

        Try
            ' ObterCertificado runs again here; it already ran inside geraAssinaturaDigitalXMLID
            ' for the signature.
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            ' Exibe certificado
            If vCertificado.NotAfter < Now Then
                vLogVal = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."
                Imprime(vLogVal, byGuid)
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception while loading, including an A3 Subject that is not found, ends here
            ' with StatusEvento = 2 and the row Guid in the message.
            vLogVal = "Erro ao ler Certificado. Correção Chave:  [" & byGuid.ToString & "]"
            Imprime(vLogVal, byGuid)
            Exit Sub
        End Try

        Try
            ' NF-e failures use the NFeRecepcaoEvento4SVRS client and CT-e failures the
            ' CTeRecepcaoEventoV4 client. Both take their URL from
            ' RetornaLinkWebServiceInsucessoEntregaNFe by origin and environment, and both present
            ' the branch certificate.
            If byOrigem = "NFeInsu" Then
                Dim vNFeRecepcaoEvento As New NFeRecepcaoEvento4SVRS.NFeRecepcaoEvento4
                vNFeRecepcaoEvento.Url = RetornaLinkWebServiceInsucessoEntregaNFe(byAmbiente, byOrigem)
                vNFeRecepcaoEvento.ClientCertificates.Add(vCertificado)
                oDoc = vNFeRecepcaoEvento.nfeRecepcaoEvento(byXML)
            Else
                Dim vCTeConsultaProtocolo As New CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
                vCTeConsultaProtocolo.Url = RetornaLinkWebServiceInsucessoEntregaNFe(byAmbiente, byOrigem)
                vCTeConsultaProtocolo.ClientCertificates.Add(vCertificado)
                oDoc = vCTeConsultaProtocolo.cteRecepcaoEvento(byXML)
            End If
        Catch ex As Exception
            ' An exception from the client call is logged with the row Guid and leaves
            ' StatusEvento = 2.
            vLogVal = "Erro. Guid: '" & byGuid.ToString & "' - " & ex.Message
            Imprime(vLogVal, byGuid)
            Exit Sub
        End Try

        Try
            ' Carrega os valores de retorno
            vdsRet.ReadXml(XmlReader.Create(New System.IO.StringReader(oDoc.OuterXml)))

            ' cStat arrives as text and is compared with numbers under late binding, so "135"
            ' matches 135.
            If vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 135 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 136 Then

                ' Proceeds only if the row still exists. Its message history is read so the
                ' reply's cStat and xMotivo can be placed on top.
                vVerificaAuto = "SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'"
                vtblConsulta.Open(vVerificaAuto, dbNFE)
                If vtblConsulta.EOF = False Then
                    If byOrigem = "NFeInsu" Then
                        ' The NF-e distribution uses a ProcEventoNFe root holding retEnvEvento;
                        ' the CT-e distribution uses the two-argument overload, rooted at
                        ' eventoCTe.
                        vXMLRetorno = GerarXMLDistribuicaoNFE(byXML.OuterXml, oDoc.OuterXml)
                    Else
                        vXMLRetorno = GerarXMLDistribuicaoCTE(byXML.OuterXml, oDoc.OuterXml)
                    End If

                    vTblConsultaGravar.Add("")
                    ' Reply code and text are prepended to the history, separated by a blank line.
                    vTblConsultaGravar.Add("MensagemErroEvento", vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & vtblConsulta.Fields("MensagemErroEvento"), Recordset.TP.tpString)
                    vTblConsultaGravar.Add("StatusEvento", 3)
                    ' nProt and dhRegEvento from the reply become ProtocoloEvento and
                    ' DataProtocoloEvento; ProtocoloEvento is what the cancellation events later
                    ' quote.
                    vTblConsultaGravar.Add("ProtocoloEvento", vdsRet.Tables("infEvento").Rows(0).Item("nProt"))
                    vTblConsultaGravar.Add("DataProtocoloEvento", vdsRet.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.tpDate)
                    vTblConsultaGravar.Add("XMLResposta", oDoc.OuterXml, Recordset.TP.tpString)
                    vTblConsultaGravar.Add("XMLDistribuicao", vXMLRetorno, Recordset.TP.tpString)
                    fCommander.AtribuirDataOperador(vTblConsultaGravar)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblConsultaGravar.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")

                    ' byErro and byGravar are False, so only the daily log receives this line; the
                    ' row was already updated above.
                    If byOrigem = "NFeInsu" Then
                        vLogVal = "Insucesso de Entrega ref. Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                        Call Imprime(vLogVal, byGuid, False, False)
                    Else
                        vLogVal = "Insucesso de Entrega ref. Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                        Call Imprime(vLogVal, byGuid, False, False)
                    End If
                End If

            ElseIf vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 573 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 631 Then
                ' 573 or 631 are logged and given StatusEvento = 3, the same status as acceptance,
                ' without protocol or distribution XML.
                vLogVal = "Insucesso de Entrega: [" & byChave & "]. validado devido Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Call Imprime(vLogVal, byGuid, True, True, False, 3)

            Else
                ' Any other cStat counts as a rejection, and the default Imprime arguments set
                ' StatusEvento = 2.
                vLogVal = "Erro. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Call Imprime(vLogVal, byGuid)

            End If

        Catch ex As Exception
            ' Reply-parsing errors, such as a missing infEvento table, also set StatusEvento = 2.
            vLogVal = "Erro ao tentar receber retorno do Insucesso de Entrega. Chave: [" & byChave & "]. Erro: " & ex.Message
            Imprime(vLogVal, byGuid)
        End Try

    End Sub
    ''' <summary>
    ''' Builds a ProcEventoNFe document (version 1.00, NF-e namespace) holding the sent XML followed
    ''' by the first retEnvEvento element of the reply, and returns it as text with an XML
    ''' declaration. byXML is whatever the caller sent, so for NF-e it includes the envEvento
    ''' wrapper and idLote. A blank byXMLProt yields the sent XML alone. A reply with no
    ''' retEnvEvento leaves oProtElmt as Nothing, and reading its OuterXml throws; most callers
    ''' catch that and store an empty string.
    ''' </summary>
    Private Function GerarXMLDistribuicaoNFE(ByVal byXML As String, ByVal byXMLProt As String) As String
        Dim oDocNFE As New XmlDocument
        Dim oNFEProc As XmlElement = oDocNFE.CreateElement("ProcEventoNFe", "http://www.portalfiscal.inf.br/nfe")
        Dim oNFE As XmlDocumentFragment = oDocNFE.CreateDocumentFragment

        Dim oDocNFEProt As New XmlDocument
        Dim oProtElmt As XmlElement = Nothing

        Dim i As Long

        ' Monta cabeçalho
        oDocNFE.AppendChild(oDocNFE.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        oNFEProc.SetAttribute("versao", "1.00")
        oDocNFE.AppendChild(oNFEProc)

        ' Adiciona NFE ao processo
        oNFE = oDocNFE.CreateDocumentFragment()
        ' Parsing the sent text into a fragment keeps its own xmlns declarations and its Signature
        ' element inside the new root.
        oNFE.InnerXml = byXML
        oNFEProc.AppendChild(oNFE)

        ' A blank reply skips the second child entirely.
        If Trim(byXMLProt) <> "" Then
            ' Carrega protocolo (obtido como retorno do webservice chamado)
            oDocNFEProt.LoadXml(byXMLProt)

            ' Takes the first match and leaves the loop at once.
            For i = 0 To oDocNFEProt.GetElementsByTagName("retEnvEvento").Count - 1
                oProtElmt = oDocNFEProt.GetElementsByTagName("retEnvEvento").Item(i)
                Exit For
            Next i

            oNFE = oDocNFE.CreateDocumentFragment()
            ' Only the retEnvEvento element is appended, not the reply element around it.
            oNFE.InnerXml = oProtElmt.OuterXml
            oNFEProc.AppendChild(oNFE)
        End If

        GerarXMLDistribuicaoNFE = oDocNFE.OuterXml
    End Function
    ''' <summary>
    ''' Same construction as GerarXMLDistribuicaoNFE, for CT-e. The root is eventoCTe with version
    ''' 4.00 in the CT-e namespace, followed by the sent event and then the first retEventoCTe of
    ''' the reply. It is used only for CT-e delivery failures, and a blank reply, or one without
    ''' retEventoCTe, behaves as in the NF-e version.
    ''' </summary>
    Private Function GerarXMLDistribuicaoCTE(ByVal byXML As String, ByVal byXMLProt As String) As String
        Dim oDocCTE As New XmlDocument
        Dim oEventoCTe As XmlElement = oDocCTE.CreateElement("eventoCTe", "http://www.portalfiscal.inf.br/cte")
        Dim oCTE As XmlDocumentFragment = oDocCTE.CreateDocumentFragment

        Dim oDocCTEProt As New XmlDocument
        Dim oProtElmt As XmlElement = Nothing

        Dim i As Long

        ' Monta cabeçalho
        oDocCTE.AppendChild(oDocCTE.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        oEventoCTe.SetAttribute("versao", "4.00")
        oDocCTE.AppendChild(oEventoCTe)

        ' Adiciona CTE ao processo
        oCTE = oDocCTE.CreateDocumentFragment()
        oCTE.InnerXml = byXML
        oEventoCTe.AppendChild(oCTE)

        If Trim(byXMLProt) <> "" Then
            ' Carrega protocolo (obtido como retorno do webservice chamado)
            oDocCTEProt.LoadXml(byXMLProt)

            For i = 0 To oDocCTEProt.GetElementsByTagName("retEventoCTe").Count - 1
                oProtElmt = oDocCTEProt.GetElementsByTagName("retEventoCTe").Item(i)
                Exit For
            Next i

            oCTE = oDocCTE.CreateDocumentFragment()
            oCTE.InnerXml = oProtElmt.OuterXml
            oEventoCTe.AppendChild(oCTE)
        End If

        GerarXMLDistribuicaoCTE = oDocCTE.OuterXml
    End Function
    ''' <summary>
    ''' Variant rooted at ProcEventoCTe whose versao attribute is byVersao, such as the branch's
    ''' VersaoCTE or "4.00". It is used for CT-e delivery proofs and for both CT-e cancellation
    ''' paths, and otherwise behaves like the two-argument overload.
    ''' </summary>
    Private Function GerarXMLDistribuicaoCTE(ByVal byXML As String, ByVal byXMLProt As String, ByVal byVersao As String) As String
        Dim oDocCTE As New XmlDocument
        Dim oCTeProc As XmlElement = oDocCTE.CreateElement("ProcEventoCTe", fXmlNameSpaceCTe)
        Dim oCTE As XmlDocumentFragment = oDocCTE.CreateDocumentFragment

        Dim oDocCTEProt As New XmlDocument
        Dim oProtElmt As XmlElement = Nothing

        Dim i As Long

        ' Monta cabeçalho
        oDocCTE.AppendChild(oDocCTE.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        oCTeProc.SetAttribute("versao", byVersao)
        oDocCTE.AppendChild(oCTeProc)

        ' Adiciona CTE ao processo
        oCTE = oDocCTE.CreateDocumentFragment()
        oCTE.InnerXml = byXML
        oCTeProc.AppendChild(oCTE)

        If Trim(byXMLProt) <> "" Then
            ' Carrega protocolo (obtido como retorno do webservice chamado)
            oDocCTEProt.LoadXml(byXMLProt)

            For i = 0 To oDocCTEProt.GetElementsByTagName("retEventoCTe").Count - 1
                oProtElmt = oDocCTEProt.GetElementsByTagName("retEventoCTe").Item(i)
                Exit For
            Next i

            oCTE = oDocCTE.CreateDocumentFragment()
            oCTE.InnerXml = oProtElmt.OuterXml
            oCTeProc.AppendChild(oCTE)
        End If

        GerarXMLDistribuicaoCTE = oDocCTE.OuterXml
    End Function
    ''' <summary>
    ''' Selects this branch's delivery-failure rows awaiting cancellation (StatusCancelar = 1) and
    ''' passes each to CancelarInsucessoEntregaEvento. ProtocoloEvento is the protocol stored when
    ''' the failure event was accepted, and the cancellation quotes it.
    ''' </summary>
    Private Sub CancelarInsucessoEntrega(ByVal byTblFilial As Recordset)
        Dim vTblInsucessoEntrega As New Recordset
        Dim vSQL As String

        fErrGuid = Nothing

        vSQL = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.tpAmb, "
        vSQL = vSQL & " MovimentoComprovanteEntrega.ProtocoloEvento, MovimentoComprovanteEntrega.Origem, MovimentoCTe.Protocolo ProtocoloCTe"
        vSQL = vSQL & " FROM MovimentoComprovanteEntrega"
        vSQL = vSQL & " LEFT JOIN MovimentoCTe ON MovimentoCTe.Chave = MovimentoComprovanteEntrega.ChaveEvento"
        vSQL = vSQL & " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1 AND (MovimentoComprovanteEntrega.Origem = 'NFeInsu' OR MovimentoComprovanteEntrega.Origem = 'CTeInsu')"
        'FILIAL
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")

        vTblInsucessoEntrega.Open(vSQL, dbNFE)
        Do While Not vTblInsucessoEntrega.EOF
            ' Set before the call so ValidationEventHandler and Processa can mark this row.
            fErrGuid = vTblInsucessoEntrega.Fields("Guid")

            fErrCancelamento = True
            ' A missing CT-e protocol is passed through ValNull with "" as its second argument.
            ' tpAmb is passed as stored, without the branch fallback used by the other
            ' cancellation paths.
            CancelarInsucessoEntregaEvento(byTblFilial, vTblInsucessoEntrega.Fields("Guid"), vTblInsucessoEntrega.Fields("ChaveEvento"), vTblInsucessoEntrega.Fields("SequenciaEvento"), vTblInsucessoEntrega.Fields("tpAmb"), vTblInsucessoEntrega.Fields("ProtocoloEvento"), fCommander.ValNull(vTblInsucessoEntrega.Fields("ProtocoloCTe"), ""), vTblInsucessoEntrega.Fields("Origem"))

            vTblInsucessoEntrega.MoveNext()
        Loop


    End Sub
    ''' <summary>
    ''' Builds, signs and sends the cancellation of an accepted delivery-failure event. NF-e uses an
    ''' evento with code 110193, wrapped in envEvento with a lot number and schema-checked. CT-e
    ''' uses an eventoCTe with code 110191, sent alone without a schema check. On reply code 135,
    ''' protocol and distribution XML are stored with StatusCancelar = 4 and the stored images are
    ''' deleted. 573 or 631 set StatusCancelar = 4 through Imprime. Any other reply, and every
    ''' earlier failure, sets StatusCancelar = 2.
    ''' </summary>
    Private Sub CancelarInsucessoEntregaEvento(ByVal byTblFilial As Recordset, ByVal byGuid As Guid, ByVal byChaveEvento As String, ByVal bySequenciaEvento As Integer, ByVal byTpAmb As Integer, ByVal byProtocoloEvento As String, ByVal byProtocoloCTe As String, ByVal byOrigem As String)
        Dim vCertificado As New X509Certificate2
        Dim oDoc As XmlElement
        Dim vdsRet As New DataSet
        Dim oDocCTe As New XmlDocument

        Dim vCodigoEvento As String
        Dim vIdAcesso As String
        Dim vLogEvento As String
        Dim vVerificaAuto As String
        Dim vtblConsulta As New Recordset
        Dim vLogVal As String
        Dim vXMLRetorno As String = ""
        Dim vTblConsultaGravar As New Recordset
        Dim vLoteCancelamento As Integer = 0

        ' The branch offset is appended to dhEvento, which here is the current time, not the row's
        ' DataEvento.
        Dim vFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        Try
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            ' Unlike the send paths, failures here pass byCancelar True, so StatusCancelar is the
            ' column marked.
            If vCertificado.NotAfter < Now Then
                vLogVal = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."
                Imprime(vLogVal, byGuid, True, True, True)
                Exit Sub
            End If
        Catch ex As Exception
            vLogVal = "Erro ao ler Certificado. Solicitando Cancelamento do Insucesso da Entrega. Chave [" & byChaveEvento & "]"
            Imprime(vLogVal, byGuid, True, True, True)
            Exit Sub
        End Try

        Try
            If byOrigem = "NFeInsu" Then
                vCodigoEvento = "110193"
                ' NF-e Id: code, key and the row's SequenciaEvento padded to two digits.
                vIdAcesso = vCodigoEvento & byChaveEvento & Format(bySequenciaEvento, "00")
                vLogEvento = "<evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
                vLogEvento = vLogEvento & "<infEvento Id=""ID" & vIdAcesso & """>"
                vLogEvento = vLogEvento & "<cOrgao>92</cOrgao>"
                ' The environment is written exactly as passed from the row, without fallback.
                vLogEvento = vLogEvento & "<tpAmb>" & byTpAmb & "</tpAmb>"

                If byTblFilial.Fields("TipoDocumento") = 2 Then
                    vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
                Else
                    ' This CNPJ drops every non-alphanumeric character and left-pads to 14 with
                    ' zeros, so "1.234/0001-00" becomes "00001234000100".
                    vLogEvento = vLogEvento & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0") & "</CNPJ>"
                End If

                vLogEvento = vLogEvento & "<chNFe>" & byChaveEvento & "</chNFe>"
                ' dhEvento is the current time plus the branch offset.
                vLogEvento = vLogEvento & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
                vLogEvento = vLogEvento & "<tpEvento>" & vCodigoEvento & "</tpEvento>"
                vLogEvento = vLogEvento & "<nSeqEvento>" & bySequenciaEvento & "</nSeqEvento>"
                vLogEvento = vLogEvento & "<verEvento>1.00</verEvento>"
                vLogEvento = vLogEvento & "<detEvento versao=""1.00"">"
                vLogEvento = vLogEvento & "<descEvento>Cancelamento Insucesso na Entrega da NF-e</descEvento>"
                vLogEvento = vLogEvento & "<cOrgaoAutor>" & Left(byChaveEvento, 2) & "</cOrgaoAutor>"
                vLogEvento = vLogEvento & "<verAplic>1.00</verAplic>"
                ' nProtEvento carries the protocol received when the failure event was accepted.
                vLogEvento = vLogEvento & "<nProtEvento>" & byProtocoloEvento & "</nProtEvento>"
                vLogEvento = vLogEvento & "</detEvento>"
                vLogEvento = vLogEvento & "</infEvento>"
                vLogEvento = vLogEvento & "</evento>"
            Else
                vCodigoEvento = "110191"
                ' CT-e Id pads the sequence to three digits, e.g. "...001".
                vIdAcesso = vCodigoEvento & byChaveEvento & Format(bySequenciaEvento, "000")
                vLogEvento = " <eventoCTe versao=""4.00"" xmlns=""http://www.portalfiscal.inf.br/cte"">"
                vLogEvento = vLogEvento & " <infEvento Id=""ID" & vIdAcesso & """>"
                vLogEvento = vLogEvento & " <cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>"
                vLogEvento = vLogEvento & " <tpAmb>" & byTpAmb & "</tpAmb>"

                If byTblFilial.Fields("TipoDocumento") = 2 Then
                    vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
                Else
                    vLogEvento = vLogEvento & " <CNPJ>" & fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento")) & "</CNPJ>"
                End If

                vLogEvento = vLogEvento & " <chCTe>" & byChaveEvento & "</chCTe>"
                vLogEvento = vLogEvento & " <dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
                vLogEvento = vLogEvento & " <tpEvento>" & vCodigoEvento & "</tpEvento>"
                vLogEvento = vLogEvento & " <nSeqEvento>" & bySequenciaEvento & "</nSeqEvento>"
                vLogEvento = vLogEvento & " <detEvento versaoEvento=""4.00"">"
                vLogEvento = vLogEvento & " <evCancIECTe>"
                vLogEvento = vLogEvento & " <descEvento>Cancelamento do Insucesso de Entrega do CT-e</descEvento>"
                ' nProt holds the CT-e's own protocol and nProtIE the protocol of the failure
                ' event being cancelled.
                vLogEvento = vLogEvento & " <nProt>" & byProtocoloCTe & "</nProt>"
                vLogEvento = vLogEvento & " <nProtIE>" & byProtocoloEvento & "</nProtIE>"
                vLogEvento = vLogEvento & " </evCancIECTe>"
                vLogEvento = vLogEvento & " </detEvento>"
                vLogEvento = vLogEvento & " </infEvento>"
                vLogEvento = vLogEvento & " </eventoCTe>"
            End If
            ' Parse errors in the built text are caught below and set StatusCancelar = 2.
            oDocCTe.LoadXml(vLogEvento)

            Try
                ' A signing failure marks StatusCancelar = 2 and stops this row before any
                ' request.
                geraAssinaturaDigitalXMLID(byTblFilial, oDocCTe, vIdAcesso)
            Catch ex As Exception
                ' The message names the branch because certificate problems surface while signing.
                vLogVal = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
                Call Imprime(vLogVal, byGuid, True, True, True, 0)
                Exit Sub
            End Try

            ' The next cancellation lot is the largest LoteCancelamento among 'NFeInsu' rows plus
            ' one, computed for both origins. It is written to the row only after an accepted
            ' reply.
            vtblConsulta.Open("SELECT MAX(LoteCancelamento) AS Lote FROM MovimentoComprovanteEntrega WHERE Origem = 'NFeInsu'", dbNFE)
            vLoteCancelamento = fCommander.ValNull(vtblConsulta.Fields("Lote"), "**") + 1

            If byOrigem = "NFeInsu" Then
                ' Rebuilds the document as envEvento containing the signed evento, and validation
                ' then checks the whole envelope.
                oDocCTe.LoadXml("<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> " &
                   "<idLote>" & vLoteCancelamento & "</idLote>" & oDocCTe.OuterXml &
                   "</envEvento>")
                ' fErrCancelamento is True, so schema errors set StatusCancelar = 2.
                validaXML(oDocCTe, fCommander.Caminho & "\Schema\envEventoCancInsucessoNFe_v1.00.xsd", fXmlNameSpaceNFe)
            Else
                ' CT-e cancellations are sent as the signed eventoCTe with no envelope; the reload
                ' keeps the same content.
                oDocCTe.LoadXml(oDocCTe.OuterXml)
            End If

            ' Re-read because validation errors are written straight to the database; 2 stops the
            ' row before sending.
            vtblConsulta.Open("SELECT StatusCancelar FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE)
            If vtblConsulta.Fields("StatusCancelar") = 2 Then Exit Sub


            If byOrigem = "NFeInsu" Then
                Dim vNFeRecepcaoEvento As New NFeRecepcaoEvento4SVRS.NFeRecepcaoEvento4
                vNFeRecepcaoEvento.Url = RetornaLinkWebServiceInsucessoEntregaNFe(byTpAmb, byOrigem)
                vNFeRecepcaoEvento.ClientCertificates.Add(vCertificado)
                ' The envelope goes to the same client and URL rule used for the failure event
                ' itself.
                oDoc = vNFeRecepcaoEvento.nfeRecepcaoEvento(oDocCTe)
            Else
                Dim vCTeConsultaProtocolo As New CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
                vCTeConsultaProtocolo.Url = RetornaLinkWebServiceInsucessoEntregaNFe(byTpAmb, byOrigem)
                vCTeConsultaProtocolo.ClientCertificates.Add(vCertificado)
                oDoc = vCTeConsultaProtocolo.cteRecepcaoEvento(oDocCTe)
            End If

        Catch ex As Exception
            vLogVal = "Erro montando XML: " & ex.Message
            Imprime(vLogVal, byGuid, True, True, True)
            Exit Sub
        End Try

        Try
            ' Parsed like the send replies; Rows(0) of infEvento decides the outcome.
            vdsRet.ReadXml(XmlReader.Create(New System.IO.StringReader(oDoc.OuterXml)))

            ' Only 135 counts as success for this cancellation.
            If vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 135 Then

                vVerificaAuto = "SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'"
                vtblConsulta.Open(vVerificaAuto, dbNFE)
                If vtblConsulta.EOF = False Then
                    Try
                        ' Errors while building the distribution XML are swallowed and leave
                        ' vXMLRetorno empty, so the row is still updated.
                        If byOrigem = "NFeInsu" Then vXMLRetorno = GerarXMLDistribuicaoNFE(oDocCTe.OuterXml, oDoc.OuterXml) Else vXMLRetorno = GerarXMLDistribuicaoCTE(oDocCTe.OuterXml, oDoc.OuterXml, "4.00")
                    Catch ex As Exception
                    End Try

                    vTblConsultaGravar.Add("")
                    ' The lot number is recorded only on an accepted cancellation.
                    vTblConsultaGravar.Add("LoteCancelamento", vLoteCancelamento)
                    vTblConsultaGravar.Add("MensagemErroEvento", vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & vtblConsulta.Fields("MensagemErroEvento"), Recordset.TP.tpString)
                    vTblConsultaGravar.Add("StatusCancelar", 4)
                    vTblConsultaGravar.Add("ProtocoloCancelar", vdsRet.Tables("infEvento").Rows(0).Item("nProt"))
                    vTblConsultaGravar.Add("DataReciboCancelar", vdsRet.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.tpDate)
                    vTblConsultaGravar.Add("XMLDistribuicaoCancelamento", vXMLRetorno, Recordset.TP.tpString)
                    fCommander.AtribuirDataOperador(vTblConsultaGravar)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblConsultaGravar.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")

                    If byOrigem = "NFeInsu" Then
                        vLogVal = "Cancelamento de Insucesso de Entrega Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                        Imprime(vLogVal, byGuid, False, False, True)
                        ' Once the cancellation is recorded, the files and Arquivo rows stored for
                        ' the key named in the reply are deleted.
                        Call ApagaImagens(vdsRet.Tables("infEvento").Rows(0).Item("chNFe"))
                    Else
                        vLogVal = "Cancelamento de Insucesso de Entrega Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                        Imprime(vLogVal, byGuid, False, False, True)
                        Call ApagaImagens(vdsRet.Tables("infEvento").Rows(0).Item("chCTe"))
                    End If
                End If

            ElseIf vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 573 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 631 Then
                ' 573 or 631 are logged and given StatusCancelar = 4, the same value as an
                ' accepted cancellation, without protocol.
                vLogVal = "Erro cancelando de Insucesso de Entrega chave: [" & byChaveEvento & "]. Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Imprime(vLogVal, byGuid, True, True, True, 4)
            Else
                vLogVal = "Erro cancelando de Insucesso de Entrega chave: [" & byChaveEvento & "]. Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                ' Any other code sets StatusCancelar = 2.
                Imprime(vLogVal, byGuid, True, True, True)
            End If

        Catch ex As Exception
            vLogVal = "Erro ao tentar receber retorno do envio de cancelamento de Insucesso de Entrega. Chave: [" & byChaveEvento & "]. Erro: " & ex.Message
            Imprime(vLogVal, byGuid, True, True, True)
        End Try

    End Sub
    ''' <summary>
    ''' Builds and sends the NF-e delivery-proof events (Origem 'NFe', code 110130) queued for this
    ''' branch with StatusEvento = 1. Each row becomes an evento, which is signed, wrapped in
    ''' envEvento with a lot number, schema-checked and stored. TransmiteComprovanteEntregaNFe then
    ''' sends it unless StatusEvento has become 2. The LEFT JOIN fetches the Controle of a
    ''' MovimentoNFE row with the same key and Status above 0; an accepted proof uses it to update
    ''' that note.
    ''' </summary>
    Private Sub LerComprovanteEntregaNFe(ByVal byTblFilial As Recordset)
        Dim vtblComprovanteEntrega As New Recordset
        Dim vtblMovimento As New Recordset
        Dim vtblLoteEvento As New Recordset

        Dim vSQL As String
        Dim vFuso As String
        Dim vHash As String
        Dim vCodigoEvento As String
        Dim vIdAcesso As String
        Dim vLogEvento As String
        Dim vLoteEvento As Long

        Dim vXMLImportado As New XmlDocument
        Dim vTblGravar As New Recordset
        Dim vAmbiente As Integer

        'NFe
        vCodigoEvento = "110130"

        fErrGuid = Nothing
        ' ImagemBase64 is read only for the hash; it is never placed in the XML.
        vSQL = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.ImagemBase64, MovimentoComprovanteEntrega.SequenciaEvento,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.DataEvento, MovimentoComprovanteEntrega.DataHoraEntrega, MovimentoComprovanteEntrega.DocRecebedor, MovimentoComprovanteEntrega.NomeRecebedor,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.Latitude, MovimentoComprovanteEntrega.Longitude, MovimentoComprovanteEntrega.tpAmb, MovimentoNFE.Controle AS MovimentoNFEControle"
        vSQL = vSQL & " FROM MovimentoComprovanteEntrega"
        vSQL = vSQL & " LEFT JOIN MovimentoNFE ON MovimentoNFE.Chave = MovimentoComprovanteEntrega.ChaveEvento AND MovimentoNFE.Status > 0"
        vSQL = vSQL & " WHERE MovimentoComprovanteEntrega.StatusEvento = 1"
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Origem = 'NFe'"
        'FILIAL
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")

        vtblComprovanteEntrega.Open(vSQL, dbNFE)

        Do While vtblComprovanteEntrega.EOF = False

            ' Ties later validation errors and exceptions to this row, on StatusEvento because
            ' fErrCancelamento is set to False just below.
            fErrGuid = vtblComprovanteEntrega.Fields("Guid")

            fErrCancelamento = False

            ' This lot sequence counts only 'NFe' rows: their largest LoteEvento plus one, so 41
            ' gives 42. The value is written on this row before the next iteration.
            vtblLoteEvento.Open("SELECT MAX(LoteEvento) AS Lote FROM MovimentoComprovanteEntrega WHERE Origem = 'NFe'", dbNFE)
            vLoteEvento = fCommander.ValNull(vtblLoteEvento.Fields("Lote"), "**") + 1

            vFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

            vHash = CalculaHashToBase64String(vtblComprovanteEntrega.Fields("ChaveEvento") & vtblComprovanteEntrega.Fields("ImagemBase64"))

            ' Id: code 110130, key and sequence padded to two digits, so sequence 3 ends in "03".
            vIdAcesso = vCodigoEvento & vtblComprovanteEntrega.Fields("ChaveEvento") & Format(vtblComprovanteEntrega.Fields("SequenciaEvento"), "00")

            ' Environment from the row, falling back to the branch's AmbienteNFE when that yields
            ' 0.
            vAmbiente = fCommander.ValNull(vtblComprovanteEntrega.Fields("tpAmb"), "**")

            If vAmbiente = 0 Then vAmbiente = fCommander.ValNull(byTblFilial.Fields("AmbienteNFE"), "**")

            vLogEvento = " <evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
            vLogEvento = vLogEvento & " <infEvento Id=""ID" & vIdAcesso & """>"
            vLogEvento = vLogEvento & " <cOrgao>91</cOrgao>"
            vLogEvento = vLogEvento & " <tpAmb>" & vAmbiente & "</tpAmb>"

            ' The CPF rule matches the failure event. The CNPJ here is cleaned with a regex
            ' instead: non-alphanumerics removed, then left-padded with zeros to 14 characters.
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
            Else
                vLogEvento = vLogEvento & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0") & "</CNPJ>"
            End If

            vLogEvento = vLogEvento & " <chNFe>" & vtblComprovanteEntrega.Fields("ChaveEvento") & "</chNFe>"
            vLogEvento = vLogEvento & " <dhEvento>" & Format(CType(vtblComprovanteEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
            vLogEvento = vLogEvento & " <tpEvento>" & vCodigoEvento & "</tpEvento>"
            vLogEvento = vLogEvento & " <nSeqEvento>" & vtblComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
            vLogEvento = vLogEvento & " <verEvento>1.00</verEvento>"
            vLogEvento = vLogEvento & " <detEvento versao=""1.00"">"
            vLogEvento = vLogEvento & " <descEvento>Comprovante de Entrega da NF-e</descEvento>"
            ' Unlike the failure event, cOrgaoAutor here is the branch's CodigoIBGE, and tpAutor
            ' is fixed at 1.
            vLogEvento = vLogEvento & " <cOrgaoAutor>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgaoAutor>"
            vLogEvento = vLogEvento & " <tpAutor>1</tpAutor>"
            vLogEvento = vLogEvento & " <verAplic>1.00</verAplic>"
            ' dhEntrega comes from DataHoraEntrega, while dhEvento and dhHashComprovante use
            ' DataEvento.
            vLogEvento = vLogEvento & " <dhEntrega>" & Format(CType(vtblComprovanteEntrega.Fields("DataHoraEntrega"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEntrega>"

            ' Receiver document and name are free-text columns. Escaping keeps characters such as
            ' & or < from breaking LoadXml.
            vLogEvento = vLogEvento & " <nDoc>" & System.Security.SecurityElement.Escape(Trim(vtblComprovanteEntrega.Fields("DocRecebedor"))) & "</nDoc>"
            vLogEvento = vLogEvento & " <xNome>" & System.Security.SecurityElement.Escape(Trim(vtblComprovanteEntrega.Fields("NomeRecebedor"))) & "</xNome>"

            'ARMAZENA LOCALIZACAO
            If fCommander.ValNull(vtblComprovanteEntrega.Fields("Latitude"), "") <> "" And fCommander.ValNull(vtblComprovanteEntrega.Fields("Longitude"), "") <> "" Then

                ' Same six-decimal normalization and write-back as in LerInsucessoEntrega, emitted
                ' as latGPS and longGPS.
                Dim vArraySplitLatitude() As String = Split(vtblComprovanteEntrega.Fields("Latitude") & ".", ".")
                Dim vLatitude As String = vArraySplitLatitude(0) & "." & vArraySplitLatitude(1).PadRight(6, "0")
                Dim vArraySplitLongitude() As String = Split(vtblComprovanteEntrega.Fields("Longitude") & ".", ".")
                Dim vLongitude As String = vArraySplitLongitude(0) & "." & vArraySplitLongitude(1).PadRight(6, "0")

                vLogEvento = vLogEvento & " <latGPS>" & vLatitude & "</latGPS>"
                vLogEvento = vLogEvento & " <longGPS>" & vLongitude & "</longGPS>"
                If vArraySplitLatitude(1).Length <> 6 Or vArraySplitLongitude(1).Length <> 6 Then
                    vTblGravar.Add("")
                    vTblGravar.Add("Latitude", vLatitude, Recordset.TP.tpString)
                    vTblGravar.Add("Longitude", vLongitude, Recordset.TP.tpString)

                    fCommander.AtribuirDataOperador(vTblGravar)

                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & vtblComprovanteEntrega.Fields("Guid").ToString() & "'")
                End If

            End If

            ' Hash of key plus image Base64, dated with DataEvento and the branch offset.
            vLogEvento = vLogEvento & " <hashComprovante>" & vHash & "</hashComprovante>"
            vLogEvento = vLogEvento & " <dhHashComprovante>" & Format(CType(vtblComprovanteEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhHashComprovante>"
            vLogEvento = vLogEvento & " </detEvento>"
            vLogEvento = vLogEvento & " </infEvento>"
            vLogEvento = vLogEvento & " </evento>"

            vXMLImportado.LoadXml(vLogEvento)

            Try
                ' As in the failure path, a signing error marks StatusEvento = 2 and the row
                ' continues to the status check, so its XML is still stored.
                geraAssinaturaDigitalXMLID(byTblFilial, vXMLImportado, vIdAcesso)
            Catch ex As Exception
                Imprime("Erro gerando assinatura certificado", vtblComprovanteEntrega.Fields("Guid"), True, True, False, 2)
            End Try

            ' Every NF-e delivery proof is wrapped in envEvento with its idLote before validation
            ' and sending.
            vXMLImportado.InnerXml = _
                "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> " & _
                "<idLote>" & vLoteEvento & "</idLote>" & vXMLImportado.OuterXml & _
                "</envEvento>"

            ' Validated before the row is written, unlike LerInsucessoEntrega. Errors become
            ' StatusEvento = 2, yet the UPDATE below still stores the XML and lot.
            validaXML(vXMLImportado, fCommander.Caminho & "\Schema\envEventoEntregaNFe_v1.00.xsd", fXmlNameSpaceNFe)

            vTblGravar.Add("")
            vTblGravar.Add("LoteEvento", vLoteEvento)
            vTblGravar.Add("xml", vXMLImportado.OuterXml, Recordset.TP.tpString)
            ' OrgaoEvento records the branch CodigoIBGE that was sent as cOrgaoAutor.
            vTblGravar.Add("OrgaoEvento", byTblFilial.Fields("CodigoIBGE"))
            vTblGravar.Add("tpAmb", vAmbiente)

            fCommander.AtribuirDataOperador(vTblGravar)

            dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & vtblComprovanteEntrega.Fields("Guid").ToString() & "'")

            ' Re-read so that signing and validation failures, already written as 2, stop
            ' transmission.
            vtblLoteEvento.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & vtblComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE)
            If vtblLoteEvento.Fields("StatusEvento") <> 2 Then
                ' Passes the MovimentoNFE Controle from the LEFT JOIN so an accepted proof can
                ' update that note.
                TransmiteComprovanteEntregaNFe(vXMLImportado, vtblComprovanteEntrega.Fields("ChaveEvento"), vtblComprovanteEntrega.Fields("Guid"), byTblFilial, vtblComprovanteEntrega.Fields("MovimentoNFEControle"), vAmbiente)
            End If

            vtblComprovanteEntrega.MoveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Posts an NF-e delivery-proof envEvento through the NFe4RecepcaoEventoAN client and records
    ''' the outcome. A reply of 135 or 136 stores StatusEvento = 3 with protocol, reply and
    ''' distribution XML. If ConfigRelatorio also holds 'CEImpressaoStatusNFeAlterarAposCE',
    ''' Movimento.StatusPedido of byControleNFe is set to that value and the change is logged with
    ''' GravaHistoricoPedido. 573 or 631 give StatusEvento = 3 without protocol. Other replies,
    ''' certificate problems and request errors give 2.
    ''' </summary>
    Private Sub TransmiteComprovanteEntregaNFe(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal byTblFilial As Recordset, ByVal byControleNFe As Long, ByVal byAmbiente As Integer)
        Dim vCertificado As New X509Certificate2
        Dim oDoc As XmlElement
        Dim vdsRet As New DataSet
        Dim vTblConsulta As New Recordset
        Dim vXmlDistribuicao As String
        Dim vTblGravar As New Recordset
        Dim vOperadorNFE As Integer
        Dim vLogVal As String

        Try
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            ' Exibe certificado
            If vCertificado.NotAfter < Now Then
                vLogVal = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."
                Imprime(vLogVal, byGuid)
                Exit Sub
            End If
        Catch ex As Exception
            vLogVal = "Erro ao ler Certificado. Correção Chave:  [" & byGuid.ToString & "]"
            Imprime(vLogVal, byGuid)
            Exit Sub
        End Try

        Try

            Dim vNFeRecepcaoEvento As New NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
            ' Environment 2 selects one URL and any other value the other, regardless of the
            ' branch UF.
            vNFeRecepcaoEvento.Url = RetornaLinkWebServiceComprovanteEntregaNFe(byAmbiente)
            vNFeRecepcaoEvento.ClientCertificates.Add(vCertificado)
            oDoc = vNFeRecepcaoEvento.nfeRecepcaoEventoNF(byXML)


        Catch ex As Exception
            vLogVal = "Erro. Guid: '" & byGuid.ToString & "' - " & ex.Message
            Imprime(vLogVal, byGuid)
            Exit Sub
        End Try

        Try
            ' Carrega os valores de retorno
            vdsRet.ReadXml(XmlReader.Create(New System.IO.StringReader(oDoc.OuterXml)))

            ' 135 and 136 are both treated as accepted.
            If vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 135 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 136 Then

                vTblConsulta.Open("SELECT MensagemErroEvento, OperadorInclusao FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE)
                If vTblConsulta.EOF = False Then
                    ' Operator who queued the row, passed to GravaHistoricoPedido as the author of
                    ' the status change.
                    vOperadorNFE = fCommander.ValNull(vTblConsulta.Fields("OperadorInclusao"), "**")
                    vXmlDistribuicao = ""

                    Try
                        ' An error while building the distribution XML leaves it empty without
                        ' blocking the update.
                        vXmlDistribuicao = GerarXMLDistribuicaoNFE(byXML.OuterXml, oDoc.OuterXml)
                    Catch ex As Exception
                    End Try

                    vTblGravar.Add("")
                    vTblGravar.Add("MensagemErroEvento", vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & vTblConsulta.Fields("MensagemErroEvento"), Recordset.TP.tpString)
                    vTblGravar.Add("StatusEvento", 3)
                    vTblGravar.Add("ProtocoloEvento", vdsRet.Tables("infEvento").Rows(0).Item("nProt"))
                    vTblGravar.Add("DataProtocoloEvento", vdsRet.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.tpDate)
                    vTblGravar.Add("XMLResposta", oDoc.OuterXml, Recordset.TP.tpString)
                    vTblGravar.Add("XMLDistribuicao", vXmlDistribuicao, Recordset.TP.tpString)
                    fCommander.AtribuirDataOperador(vTblGravar)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")

                    vLogVal = "Comprovante de entrega ref. Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(vLogVal, byGuid, False, False)

                    'ATUALIZA STATUS DA NOTA
                    vTblConsulta.Open("SELECT Dado FROM ConfigRelatorio WHERE Chave = 'CEImpressaoStatusNFeAlterarAposCE'", dbNFE)
                    ' The note's status change happens only when this ConfigRelatorio key exists.
                    ' Its Dado becomes both the new StatusPedido and the NovoStatus argument
                    ' below.
                    If vTblConsulta.EOF = False Then
                        vTblGravar.Add("")
                        ' StatusPedido receives Dado exactly as stored in ConfigRelatorio.
                        vTblGravar.Add("StatusPedido", vTblConsulta.Fields("Dado"))

                        fCommander.AtribuirDataOperador(vTblGravar)

                        ' Updates the Movimento row whose Controle came from the LEFT JOIN on
                        ' MovimentoNFE.
                        dbNFE.Execute("UPDATE Movimento " & vTblGravar.Update(False) & " WHERE Controle = " & byControleNFe)
                        ' Arguments in order: operator, terminal (IDTerminal), note Controle, new
                        ' status, 1, note text, 0, as the inline comments label them.
                        dbNFE.Execute("EXEC GravaHistoricoPedido " & vOperadorNFE & "/*Operador*/, " & fCommander.IDTerminal & "/*Terminal*/, " & byControleNFe & "/*ControleNota*/, " & vTblConsulta.Fields("Dado") & "/*NovoStatus*/, 1/*Alterar de forma automatica*/, 'Status alterado por Comprovante de Entrega'/*OBS*/, 0")
                    End If

                End If


            ElseIf vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 573 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 631 Then
                ' 573 and 631 are handled as in the failure path: StatusEvento = 3 with the
                ' message only.
                vLogVal = "Comprovante de Entrega: [" & byChave & "]. validado devido Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Call Imprime(vLogVal, byGuid, True, True, False, 3)

            Else
                vLogVal = "Erro. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Call Imprime(vLogVal, byGuid)

            End If

        Catch ex As Exception
            vLogVal = "Erro ao tentar receber retorno do Comprovante de Entrega. Chave: [" & byChave & "]. Erro: " & ex.Message
            Imprime(vLogVal, byGuid)
        End Try

    End Sub
    ''' <summary>
    ''' Selects this branch's 'NFe' delivery proofs with StatusCancelar = 1 and passes each to
    ''' CancelarWEBComprovanteEntregaEventoNFe, after switching the error context to cancellation.
    ''' </summary>
    Private Sub CancelarComprovanteEntregaNFe(ByVal byTblFilial As Recordset)
        Dim vTblMovimento As New Recordset
        Dim vSQL As String

        fErrGuid = Nothing

        vSQL = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.ChaveEvento,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.tpAmb, MovimentoComprovanteEntrega.ProtocoloEvento"
        vSQL = vSQL & " FROM MovimentoComprovanteEntrega "
        vSQL = vSQL & " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1"
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Origem = 'NFe'"
        ' ProtocoloEvento, from the accepted proof, is sent in nProtEvento.
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo") 'FILIAL

        vTblMovimento.Open(vSQL, dbNFE)
        Do While vTblMovimento.EOF = False
            fErrGuid = vTblMovimento.Fields("Guid")

            fErrCancelamento = True
            ' tpAmb is passed as stored; the callee falls back to AmbienteNFE when it yields 0.
            CancelarWEBComprovanteEntregaEventoNFe(byTblFilial, vTblMovimento.Fields("Guid"), vTblMovimento.Fields("ChaveEvento"), vTblMovimento.Fields("SequenciaEvento"), vTblMovimento.Fields("tpAmb"), vTblMovimento.Fields("ProtocoloEvento"))

            vTblMovimento.MoveNext()
        Loop

    End Sub
    ''' <summary>
    ''' Cancels an accepted NF-e delivery proof with an evento of code 110131 that quotes the
    ''' proof's protocol in nProtEvento. The event is signed, wrapped in envEvento with a lot
    ''' number, schema-checked and posted to the same service as the proof. On 135, StatusCancelar =
    ''' 4, protocol, receipt date and distribution XML are stored and the stored images deleted. 573
    ''' alone sets 4 through Imprime. Any other reply or earlier error sets StatusCancelar = 2.
    ''' </summary>
    Private Sub CancelarWEBComprovanteEntregaEventoNFe(ByVal byTblFilial As Recordset, ByVal byGuid As Guid, ByVal byChaveEvento As String, ByVal bySequenciaEvento As Integer, ByVal byTpAmb As Integer, ByVal byProtocoloEvento As String)
        Dim vCertificado As New X509Certificate2
        Dim oDoc As XmlElement
        Dim vdsRet As New DataSet
        Dim oDocCTe As New XmlDocument
        Dim vtblConsulta As New Recordset
        ' The Integer code is turned into its decimal digits when concatenated into the Id.
        Dim vCodigoEvento As Integer = 110131
        Dim vIdAcesso As String
        Dim vLogEvento As String
        Dim vVerificaAuto As String
        Dim vLogVal As String
        Dim vXMLRetorno As String = ""
        Dim vTblGravar As New Recordset
        Dim vFuso As String
        Dim vTpAmb As Integer

        Dim vLoteCancelamento As Integer

        '' CHAMADA PARA VERIFICAR SE O CERTIFICADO ESTA VÁLIDO
        vFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        Try
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If vCertificado.NotAfter < Now Then
                vLogVal = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."
                ' byCancelar True: the failure is recorded in StatusCancelar.
                Imprime(vLogVal, byGuid, True, True, True)
                Exit Sub
            End If
        Catch ex As Exception
            vLogVal = "Erro ao ler Certificado. Solicitando Cancelamento da nota ref. Chave [" & byChaveEvento & "]"
            Imprime(vLogVal, byGuid, True, True, True)
            Exit Sub
        End Try


        '' CONSTROI E ADICIONA ASSINATURA AO DOCUMENTO
        vTpAmb = fCommander.ValNull(byTpAmb, "**")
        ' Environment 0 falls back to the branch's AmbienteNFE, as in the sending path.
        If vTpAmb = 0 Then vTpAmb = byTblFilial.Fields("AmbienteNFE")

        ' Cancellation lot from 'NFe' rows only. It is computed outside the Try, so a query
        ' failure here reaches Processa.
        vtblConsulta.Open("SELECT MAX(LoteCancelamento) AS Lote FROM MovimentoComprovanteEntrega WHERE Origem = 'NFe'", dbNFE)
        vLoteCancelamento = fCommander.ValNull(vtblConsulta.Fields("Lote"), "**") + 1

        Try
            ' Id: code 110131, key and sequence padded to two digits.
            vIdAcesso = vCodigoEvento & byChaveEvento & Format(bySequenciaEvento, "00")

            vLogEvento = "<evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
            vLogEvento = vLogEvento & "<infEvento Id=""ID" & vIdAcesso & """>"
            vLogEvento = vLogEvento & "<cOrgao>91</cOrgao>"
            vLogEvento = vLogEvento & "<tpAmb>" & vTpAmb & "</tpAmb>"

            If byTblFilial.Fields("TipoDocumento") = 2 Then
                vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
            Else
                vLogEvento = vLogEvento & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0") & "</CNPJ>"
            End If

            vLogEvento = vLogEvento & "<chNFe>" & byChaveEvento & "</chNFe>"
            ' dhEvento is the current time, not the stored DataEvento.
            vLogEvento = vLogEvento & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
            vLogEvento = vLogEvento & "<tpEvento>110131</tpEvento>"
            vLogEvento = vLogEvento & "<nSeqEvento>" & bySequenciaEvento & "</nSeqEvento>"
            vLogEvento = vLogEvento & "<verEvento>1.00</verEvento>"
            vLogEvento = vLogEvento & "<detEvento versao=""1.00"">"
            vLogEvento = vLogEvento & "<descEvento>Cancelamento Comprovante de Entrega da NF-e</descEvento>"
            ' cOrgaoAutor and tpAutor match the values sent in the delivery proof.
            vLogEvento = vLogEvento & "<cOrgaoAutor>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgaoAutor>"
            vLogEvento = vLogEvento & "<tpAutor>1</tpAutor>"
            vLogEvento = vLogEvento & "<verAplic>1.00</verAplic>"
            ' Protocol received when the delivery proof was accepted.
            vLogEvento = vLogEvento & "<nProtEvento>" & byProtocoloEvento & "</nProtEvento>"
            vLogEvento = vLogEvento & "</detEvento>"
            vLogEvento = vLogEvento & "</infEvento>"
            vLogEvento = vLogEvento & "</evento>"
            oDocCTe.LoadXml(vLogEvento)

            Try
                geraAssinaturaDigitalXMLID(byTblFilial, oDocCTe, vIdAcesso)
            Catch ex As Exception
                vLogVal = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
                Imprime(vLogVal, byGuid, True, True, True)
                Exit Sub
            End Try

            ' Wraps the signed evento in envEvento; LoadXml re-parses the combined text.
            oDocCTe.LoadXml( _
               "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> " & _
               "<idLote>" & vLoteCancelamento & "</idLote>" & oDocCTe.OuterXml & _
               "</envEvento>")

            validaXML(oDocCTe, fCommander.Caminho & "\Schema\envEventoCancEntregaNFe_v1.00.xsd", fXmlNameSpaceNFe)

            vtblConsulta.Open("SELECT StatusCancelar FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE)
            ' Validation errors have already written StatusCancelar = 2, and the row stops here
            ' before sending.
            If vtblConsulta.Fields("StatusCancelar") = 2 Then Exit Sub


            Dim NFeRecepcaoEvento As New NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
            NFeRecepcaoEvento.Url = RetornaLinkWebServiceComprovanteEntregaNFe(vTpAmb)
            NFeRecepcaoEvento.ClientCertificates.Add(vCertificado)
            oDoc = NFeRecepcaoEvento.nfeRecepcaoEventoNF(oDocCTe)

        Catch ex As Exception
            vLogVal = "Erro montando XML: " & ex.Message
            Imprime(vLogVal, byGuid, True, True, True)
            Exit Sub
        End Try

        Try
            vdsRet.ReadXml(XmlReader.Create(New System.IO.StringReader(oDoc.OuterXml)))

            ' Only 135 is success here.
            If vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 135 Then

                vVerificaAuto = "SELECT Guid, MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'"
                vtblConsulta.Open(vVerificaAuto, dbNFE)
                If vtblConsulta.EOF = False Then
                    Try
                        vXMLRetorno = GerarXMLDistribuicaoNFE(oDocCTe.OuterXml, oDoc.OuterXml)
                    Catch ex As Exception
                    End Try

                    vTblGravar.Add("")
                    ' LoteCancelamento is written only here, on success.
                    vTblGravar.Add("LoteCancelamento", vLoteCancelamento)
                    vTblGravar.Add("MensagemErroEvento", vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & vtblConsulta.Fields("MensagemErroEvento"), Recordset.TP.tpString)
                    vTblGravar.Add("StatusCancelar", 4)
                    vTblGravar.Add("ProtocoloCancelar", vdsRet.Tables("infEvento").Rows(0).Item("nProt"))
                    vTblGravar.Add("DataReciboCancelar", vdsRet.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.tpDate)
                    vTblGravar.Add("XMLDistribuicaoCancelamento", vXMLRetorno, Recordset.TP.tpString)

                    fCommander.AtribuirDataOperador(vTblGravar)

                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")

                    vLogVal = " Comprovante de Entrega ref. a Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                    Imprime(vLogVal, byGuid, False, False, True)

                    ' Deletes the stored images for the key named in the reply.
                    Call ApagaImagens(vdsRet.Tables("infEvento").Rows(0).Item("chNFe"))

                End If

            ElseIf vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                ' Only 573 gets StatusCancelar = 4 in this path; 631 falls into the generic branch
                ' and gets 2.
                vLogVal = "Erro cancelando chave: [" & byChaveEvento & "]. Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Imprime(vLogVal, byGuid, True, True, True, 4)
            Else
                vLogVal = "Erro cancelando chave: [" & byChaveEvento & "]. Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Imprime(vLogVal, byGuid, True, True, True)
            End If

        Catch ex As Exception
            vLogVal = "Erro ao tentar receber retorno do envio de cancelamento. Chave: [" & byChaveEvento & "]. Erro: " & ex.Message
            Imprime(vLogVal, byGuid, True, True, True)

        End Try

    End Sub
    ''' <summary>
    ''' Builds and sends CT-e delivery-proof events (Origem 'CTe', code 110180) for this branch. The
    ''' event version, detEvento version and XSD file name all come from the branch's VersaoCTE:
    ''' "4.00" selects eventoCTe_v4.00.xsd. Events are sent as the signed eventoCTe with no envelope
    ''' or lot. A signing failure, or StatusEvento 2 after validation, leaves the loop with Exit Do,
    ''' so remaining rows of this branch wait for the next pass. The failed row itself is not
    ''' selected again because its status is no longer 1.
    ''' </summary>
    Private Sub LerComprovanteEntregaCTe(ByVal byTblFilial As Recordset)
        Dim vtblComprovanteEntrega As New Recordset
        Dim vtblMovimento As New Recordset
        Dim vtblMovimentoNF As New Recordset

        Dim vFuso As String
        Dim vHash As String
        Dim vCodigoEvento As String
        Dim vIdAcesso As String
        Dim vLogEvento As String
        Dim vSQL As String
        Dim vXMLImportado As New XmlDocument
        Dim vTblGravar As New Recordset
        Dim vAmbiente As Integer


        vCodigoEvento = "110180"

        fErrGuid = Nothing
        ' ImagemBase64 is read only for the hash.
        vSQL = "SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.ImagemBase64, MovimentoComprovanteEntrega.SequenciaEvento,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.DataEvento, MovimentoComprovanteEntrega.DataHoraEntrega, MovimentoComprovanteEntrega.DocRecebedor, MovimentoComprovanteEntrega.NomeRecebedor,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.Latitude, MovimentoComprovanteEntrega.Longitude, MovimentoComprovanteEntrega.tpAmb,"
        vSQL = vSQL & " MovimentoCTE.Protocolo AS MovimentoCTeProtocolo, MovimentoCTE.Controle AS MovimentoCTeControle"
        vSQL = vSQL & " FROM MovimentoComprovanteEntrega"
        vSQL = vSQL & " LEFT JOIN MovimentoCTE ON MovimentoCTE.Chave = MovimentoComprovanteEntrega.ChaveEvento AND MovimentoCTE.Status > 0"
        vSQL = vSQL & " WHERE MovimentoComprovanteEntrega.StatusEvento = 1"
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Origem = 'CTe'"

        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        vtblComprovanteEntrega.Open(vSQL, dbNFE)

        If vtblComprovanteEntrega.EOF = False Then

            Do While vtblComprovanteEntrega.EOF = False
                ' Error context for this row, recorded on StatusEvento.
                fErrGuid = vtblComprovanteEntrega.Fields("Guid")

                fErrCancelamento = False

                vFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

                vHash = CalculaHashToBase64String(vtblComprovanteEntrega.Fields("ChaveEvento") & vtblComprovanteEntrega.Fields("ImagemBase64"))

                ' Id pads the sequence to three digits, so sequence 1 ends in "001".
                vIdAcesso = vCodigoEvento & vtblComprovanteEntrega.Fields("ChaveEvento") & Format(vtblComprovanteEntrega.Fields("SequenciaEvento"), "000")

                vAmbiente = fCommander.ValNull(vtblComprovanteEntrega.Fields("tpAmb"), "**")

                ' The fallback environment here is the branch's AmbienteCTE.
                If vAmbiente = 0 Then vAmbiente = fCommander.ValNull(byTblFilial.Fields("AmbienteCTE"), "**")

                vLogEvento = "<eventoCTe xmlns=""http://www.portalfiscal.inf.br/cte"" versao=""" & byTblFilial.Fields("VersaoCTE") & """>"
                vLogEvento = vLogEvento & " <infEvento Id=""ID" & vIdAcesso & """>"
                vLogEvento = vLogEvento & "<cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>"
                vLogEvento = vLogEvento & "<tpAmb>" & vAmbiente & "</tpAmb>"

                If byTblFilial.Fields("TipoDocumento") = 2 Then
                    vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
                Else
                    vLogEvento = vLogEvento & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0") & "</CNPJ>"
                End If

                vLogEvento = vLogEvento & "<chCTe>" & vtblComprovanteEntrega.Fields("ChaveEvento") & "</chCTe>"
                ' dhEvento and dhHashEntrega use DataEvento, and dhEntrega uses DataHoraEntrega,
                ' each with the branch offset.
                vLogEvento = vLogEvento & "<dhEvento>" & Format(CType(vtblComprovanteEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
                vLogEvento = vLogEvento & "<tpEvento>" & vCodigoEvento & "</tpEvento>"
                vLogEvento = vLogEvento & "<nSeqEvento>" & vtblComprovanteEntrega.Fields("SequenciaEvento") & "</nSeqEvento>"
                vLogEvento = vLogEvento & "<detEvento versaoEvento=""" & byTblFilial.Fields("VersaoCTE") & """>"
                vLogEvento = vLogEvento & "<evCECTe>"
                vLogEvento = vLogEvento & "<descEvento>Comprovante de Entrega do CT-e</descEvento>"

                ' CT-e protocol from the LEFT JOIN, which only matches MovimentoCTE rows with
                ' Status above 0.
                vLogEvento = vLogEvento & "<nProt>" & fCommander.ValNull(vtblComprovanteEntrega.Fields("MovimentoCTeProtocolo"), "**") & "</nProt>"
                vLogEvento = vLogEvento & "<dhEntrega>" & Format(CType(vtblComprovanteEntrega.Fields("DataHoraEntrega"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEntrega>"

                ' Receiver document and name are trimmed and escaped, as in the NF-e proof.
                vLogEvento = vLogEvento & "<nDoc>" & System.Security.SecurityElement.Escape(Trim(vtblComprovanteEntrega.Fields("DocRecebedor"))) & "</nDoc>"
                vLogEvento = vLogEvento & "<xNome>" & System.Security.SecurityElement.Escape(Trim(vtblComprovanteEntrega.Fields("NomeRecebedor"))) & "</xNome>"

                'ARMAZENA LOCALIZACAO
                If fCommander.ValNull(vtblComprovanteEntrega.Fields("Latitude"), "") <> "" And fCommander.ValNull(vtblComprovanteEntrega.Fields("Longitude"), "") <> "" Then
                    ' Coordinates are written exactly as stored, without the six-decimal
                    ' normalization of the NF-e events.
                    vLogEvento = vLogEvento & "<latitude>" & vtblComprovanteEntrega.Fields("Latitude") & "</latitude><longitude>" & vtblComprovanteEntrega.Fields("Longitude") & "</longitude>"
                End If

                vLogEvento = vLogEvento & "<hashEntrega>" & vHash & "</hashEntrega>"
                vLogEvento = vLogEvento & "<dhHashEntrega>" & Format(CType(vtblComprovanteEntrega.Fields("DataEvento"), Date), "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhHashEntrega>"

                'VERIFICA TODAS  NOTAS AMARRADAS A CTE
                If fCommander.ValNull(vtblComprovanteEntrega.Fields("MovimentoCTeControle"), "**") > 0 Then
                    ' Each non-empty linked NF-e key gets its own infEntrega element, unlike the
                    ' failure event, which groups all keys in one. Blank keys are filtered here in
                    ' code rather than in SQL.
                    vtblMovimentoNF.Open("SELECT Chave FROM ConhecimentoNF WHERE ControleCTE = " & vtblComprovanteEntrega.Fields("MovimentoCTeControle"), dbNFE)
                    Do While vtblMovimentoNF.EOF = False


                        If vtblMovimentoNF.Fields("Chave") <> "" Then
                            vLogEvento = vLogEvento & "<infEntrega><chNFe>" & vtblMovimentoNF.Fields("Chave") & "</chNFe></infEntrega>"
                        End If

                        vtblMovimentoNF.MoveNext()
                    Loop
                End If

                vLogEvento = vLogEvento & "</evCECTe>"
                vLogEvento = vLogEvento & "</detEvento>"
                vLogEvento = vLogEvento & "</infEvento>"
                vLogEvento = vLogEvento & "</eventoCTe>"

                vXMLImportado.LoadXml(vLogEvento)

                Try
                    ' On a signing failure the row is marked 2, and Exit Do abandons the rest of
                    ' this branch's CT-e rows for this pass.
                    geraAssinaturaDigitalXMLID(byTblFilial, vXMLImportado, vIdAcesso)
                Catch ex As Exception
                    Imprime("Erro gerando assinatura certificado", vtblComprovanteEntrega.Fields("Guid"), True, True, False, 2)
                    Exit Do
                End Try

                ' The signed XML, OrgaoEvento and environment are saved before validation, so they
                ' persist even if schema errors stop the row.
                vTblGravar.Add("")
                vTblGravar.Add("xml", vXMLImportado.OuterXml, Recordset.TP.tpString)
                vTblGravar.Add("OrgaoEvento", byTblFilial.Fields("CodigoIBGE"))
                vTblGravar.Add("tpAmb", vAmbiente)

                fCommander.AtribuirDataOperador(vTblGravar)

                dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & vtblComprovanteEntrega.Fields("Guid").ToString() & "'")

                ' The schema file name follows VersaoCTE; a missing file throws from validaXML and
                ' ends the pass through Processa.
                validaXML(vXMLImportado, fCommander.Caminho & "\Schema\eventoCTe_v" & byTblFilial.Fields("VersaoCTE") & ".xsd", fXmlNameSpaceCTe)

                vtblMovimento.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & vtblComprovanteEntrega.Fields("Guid").ToString & "'", dbNFE)
                ' A 2 left by validation ends the loop, not just this row.
                If vtblMovimento.Fields("StatusEvento") = 2 Then Exit Do

                TransmiteComprovanteEntregaCTe(vXMLImportado, vtblComprovanteEntrega.Fields("ChaveEvento"), vtblComprovanteEntrega.Fields("Guid"), byTblFilial, fCommander.ValNull(vtblComprovanteEntrega.Fields("MovimentoCTeControle"), "**"), byTblFilial.Fields("VersaoCTE"), vAmbiente)

                ' Reached only when the row was sent or its send failed on its own terms; the Exit
                ' Do paths skip it.
                vtblComprovanteEntrega.MoveNext()

            Loop

        End If
    End Sub
    ''' <summary>
    ''' Posts a CT-e delivery proof to the URL chosen from the branch UF and environment, recording
    ''' the outcome as in the NF-e version. A reply of 135 or 136 gives StatusEvento = 3 with
    ''' protocol, reply and a ProcEventoCTe distribution of version byVersaoEvento. When
    ''' 'CEImpressaoStatusCTeAlterarAposCE' exists, ConhecimentoE.StatusConhecimento is also
    ''' changed. 573 or 631 give 3 through Imprime, and other replies 2. A UF without a URL returns
    ''' early.
    ''' </summary>
    Private Sub TransmiteComprovanteEntregaCTe(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal byTblFilial As Recordset, ByVal byControleCTe As Long, ByVal byVersaoEvento As String, ByVal byAmbiente As Integer)
        Dim vCertificado As New X509Certificate2
        Dim oDoc As XmlElement
        Dim vdsRet As New DataSet
        Dim vTblConsulta As New Recordset
        Dim vXmlDistribuicao As String
        Dim vTblGravar As New Recordset
        Dim vOperadorCTE As Integer
        Dim vLogVal As String

        Try
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            ' Exibe certificado
            If vCertificado.NotAfter < Now Then
                vLogVal = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."
                Imprime(vLogVal, byGuid)
                Exit Sub
            End If
        Catch ex As Exception
            vLogVal = "Erro ao ler Certificado. Correção Chave:  [" & byGuid.ToString & "]"
            Imprime(vLogVal, byGuid)
            Exit Sub
        End Try

        Try

            Dim vURL As String = ""
            ' False means the UF has no URL. The row is already marked, with StatusEvento = 2,
            ' because fErrCancelamento is False during sending.
            If RetornaLinkWebServiceComprovanteEntregaCTe(byTblFilial.Fields("UF"), byAmbiente, vURL, byGuid) = False Then Exit Sub

            Dim vCTeRecepcaoEvento As New CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
            vCTeRecepcaoEvento.Url = vURL
            vCTeRecepcaoEvento.ClientCertificates.Add(vCertificado)
            ' The signed eventoCTe is posted without an envelope.
            oDoc = vCTeRecepcaoEvento.cteRecepcaoEvento(byXML)


        Catch ex As Exception
            vLogVal = "Erro. Guid: '" & byGuid.ToString & "' - " & ex.Message
            Imprime(vLogVal, byGuid)
            Exit Sub
        End Try

        Try
            ' Carrega os valores de retorno
            vdsRet.ReadXml(XmlReader.Create(New System.IO.StringReader(oDoc.OuterXml)))

            If vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 135 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 136 Then

                vTblConsulta.Open("SELECT MensagemErroEvento, OperadorInclusao FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE)
                If vTblConsulta.EOF = False Then
                    ' Operator who queued the row, reported in the status history.
                    vOperadorCTE = fCommander.ValNull(vTblConsulta.Fields("OperadorInclusao"), "**")

                    vTblGravar.Add("")
                    vTblGravar.Add("MensagemErroEvento", vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & vTblConsulta.Fields("MensagemErroEvento"), Recordset.TP.tpString)
                    vTblGravar.Add("StatusEvento", 3)
                    vTblGravar.Add("ProtocoloEvento", vdsRet.Tables("infEvento").Rows(0).Item("nProt"))
                    vTblGravar.Add("DataProtocoloEvento", vdsRet.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.tpDate)
                    vTblGravar.Add("XMLResposta", oDoc.OuterXml, Recordset.TP.tpString)

                    ' The ProcEventoCTe root carries byVersaoEvento, which is the branch's
                    ' VersaoCTE.
                    vXmlDistribuicao = GerarXMLDistribuicaoCTE(byXML.OuterXml, oDoc.OuterXml, byVersaoEvento)
                    vTblGravar.Add("XMLDistribuicao", vXmlDistribuicao, Recordset.TP.tpString)

                    fCommander.AtribuirDataOperador(vTblGravar)
                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")

                    vLogVal = "Conhecimento ref. Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(vLogVal, byGuid, False, False)

                    'ATUALIZA STATUS DA NOTA
                    vTblConsulta.Open("SELECT Dado FROM ConfigRelatorio WHERE Chave = 'CEImpressaoStatusCTeAlterarAposCE'", dbNFE)
                    ' Optional status change, driven by the CT-e key in ConfigRelatorio.
                    If vTblConsulta.EOF = False Then
                        vTblGravar.Add("")
                        vTblGravar.Add("StatusConhecimento", vTblConsulta.Fields("Dado"))

                        fCommander.AtribuirDataOperador(vTblGravar)

                        ' Updates ConhecimentoE by the CT-e Controle passed from the LEFT JOIN.
                        dbNFE.Execute("UPDATE ConhecimentoE " & vTblGravar.Update(False) & " WHERE Controle = " & byControleCTe)
                        ' Same history call as the NF-e path, except that the Controle is passed
                        ' quoted.
                        dbNFE.Execute("EXEC GravaHistoricoPedido " & vOperadorCTE & "/*Operador*/, " & fCommander.IDTerminal & "/*Terminal*/, '" & byControleCTe & "'/*ControleNota*/, " & vTblConsulta.Fields("Dado") & "/*NovoStatus*/, 1/*Alterar de forma automatica*/, 'Status alterado por Comprovante de Entrega'/*OBS*/, 0")
                    End If

                End If

            ElseIf vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 573 Or vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 631 Then
                vLogVal = "Comprovante de Entrega: [" & byChave & "]. validado devido Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Call Imprime(vLogVal, byGuid, True, True, False, 3)

            Else
                vLogVal = "Erro. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Call Imprime(vLogVal, byGuid)

            End If

        Catch ex As Exception
            vLogVal = "Erro ao tentar receber retorno do Comprovante de Entrega. Chave: [" & byChave & "]. Erro: " & ex.Message
            Imprime(vLogVal, byGuid)
        End Try

    End Sub
    ''' <summary>
    ''' Selects this branch's 'CTe' delivery proofs with StatusCancelar = 1. MovimentoCTE is joined
    ''' by key, without the Status filter used when sending, to get the CT-e protocol. Each row goes
    ''' to CancelarWEBComprovanteEntregaEventoCTe under the cancellation error context.
    ''' </summary>
    Private Sub CancelarComprovanteEntregaCTe(ByVal byTblFilial As Recordset)
        Dim vTblMovimento As New Recordset
        Dim vSQL As String

        fErrGuid = Nothing

        vSQL = " SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.ChaveEvento, MovimentoComprovanteEntrega.SequenciaEvento, MovimentoComprovanteEntrega.tpAmb,"
        vSQL = vSQL & " MovimentoComprovanteEntrega.ProtocoloEvento, MovimentoCTE.Protocolo AS MovimentoCTeProtocolo"
        vSQL = vSQL & " FROM MovimentoComprovanteEntrega"
        vSQL = vSQL & " LEFT JOIN MovimentoCTE ON MovimentoComprovanteEntrega.ChaveEvento = MovimentoCTE.Chave"
        vSQL = vSQL & " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1"
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Origem = 'CTe'"
        'FILIAL
        vSQL = vSQL & " AND MovimentoComprovanteEntrega.Filial = " & byTblFilial.Fields("Codigo")
        vTblMovimento.Open(vSQL, dbNFE)
        Do While vTblMovimento.EOF = False
            fErrGuid = vTblMovimento.Fields("Guid")

            fErrCancelamento = True
            ' The CT-e protocol is missing when no MovimentoCTE row matched the key.
            CancelarWEBComprovanteEntregaEventoCTe(byTblFilial, vTblMovimento.Fields("Guid"), vTblMovimento.Fields("ChaveEvento"), vTblMovimento.Fields("SequenciaEvento"), vTblMovimento.Fields("tpAmb"), vTblMovimento.Fields("ProtocoloEvento"), vTblMovimento.Fields("MovimentoCTeProtocolo"))

            vTblMovimento.MoveNext()
        Loop

    End Sub
    ''' <summary>
    ''' Cancels an accepted CT-e delivery proof with an eventoCTe of code 110181 carrying the CT-e
    ''' protocol (nProt) and the proof's protocol (nProtCE). Version attributes and the
    ''' evCancCECTe_v{VersaoCTE}.xsd schema come from the branch, and the URL from the branch UF. On
    ''' 135, StatusCancelar = 4, protocol, receipt date and distribution XML are stored and the
    ''' images deleted. 573 alone sets 4 through Imprime. Anything else, or any failure before the
    ''' reply, sets StatusCancelar = 2.
    ''' </summary>
    Private Sub CancelarWEBComprovanteEntregaEventoCTe(ByVal byTblFilial As Recordset, ByVal byGuid As Guid, ByVal byChaveEvento As String, ByVal bySequenciaEvento As Integer, ByVal byTpAmb As Integer, ByVal byProtocoloEvento As String, ByVal byMovimentoCTeProtocolo As String)
        Dim vCertificado As New X509Certificate2
        Dim oDoc As XmlElement
        Dim vdsRet As New DataSet
        Dim oDocCTe As New XmlDocument
        Dim vCodigoEvento As Integer = 110181

        Dim vIdAcesso As String
        Dim vLogEvento As String
        Dim vVerificaAuto As String
        Dim vtblConsulta As New Recordset
        Dim vLogVal As String
        Dim vXMLRetorno As String = ""
        Dim vTblGravar As New Recordset
        Dim vAmbiente As Integer
        Dim vFuso As String

        vAmbiente = fCommander.ValNull(byTpAmb, "**")
        ' The environment fallback here uses AmbienteNFE, whereas the CT-e sending path uses
        ' AmbienteCTE.
        If vAmbiente = 0 Then vAmbiente = byTblFilial.Fields("AmbienteNFE")

        '' CHAMADA PARA VERIFICAR SE O CERTIFICADO ESTA VÁLIDO
        vFuso = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        Try
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If vCertificado.NotAfter < Now Then
                vLogVal = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."
                Imprime(vLogVal, byGuid, True, True, True)
                Exit Sub
            End If
        Catch ex As Exception
            vLogVal = "Erro ao ler Certificado. Solicitando Cancelamento da nota ref. Chave [" & byChaveEvento & "]"
            Imprime(vLogVal, byGuid, True, True, True)
            Exit Sub
        End Try

        Try
            ' Id: code 110181, key and sequence padded to three digits.
            vIdAcesso = vCodigoEvento & byChaveEvento & Format(bySequenciaEvento, "000")
            vLogEvento = "<eventoCTe versao=""" & byTblFilial.Fields("VersaoCTE") & """ xmlns=""http://www.portalfiscal.inf.br/cte"">"
            vLogEvento = vLogEvento & "<infEvento Id=""ID" & vIdAcesso & """>"
            vLogEvento = vLogEvento & "<cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>"
            vLogEvento = vLogEvento & "<tpAmb>" & vAmbiente & "</tpAmb>"

            If byTblFilial.Fields("TipoDocumento") = 2 Then
                vLogEvento = vLogEvento & " <CPF>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(byTblFilial.Fields("Documento"), CStr(0)), "")), "00000000000") & "</CPF>"
            Else
                vLogEvento = vLogEvento & " <CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0") & "</CNPJ>"
            End If

            vLogEvento = vLogEvento & "<chCTe>" & byChaveEvento & "</chCTe>"
            ' dhEvento is the current time with the branch offset.
            vLogEvento = vLogEvento & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & vFuso & "</dhEvento>"
            vLogEvento = vLogEvento & "<tpEvento>" & vCodigoEvento & "</tpEvento>"
            vLogEvento = vLogEvento & "<nSeqEvento>" & bySequenciaEvento & "</nSeqEvento>"
            vLogEvento = vLogEvento & "<detEvento versaoEvento=""" & byTblFilial.Fields("VersaoCTE") & """>"
            vLogEvento = vLogEvento & "<evCancCECTe>"
            vLogEvento = vLogEvento & "<descEvento>Cancelamento do Comprovante de Entrega do CT-e</descEvento>"
            ' nProt carries the CT-e protocol from the join, and nProtCE the protocol of the proof
            ' being cancelled.
            vLogEvento = vLogEvento & "<nProt>" & fCommander.ValNull(byMovimentoCTeProtocolo, CStr(0)) & "</nProt>"
            vLogEvento = vLogEvento & "<nProtCE>" & byProtocoloEvento & "</nProtCE>"
            vLogEvento = vLogEvento & "</evCancCECTe>"
            vLogEvento = vLogEvento & "</detEvento>"
            vLogEvento = vLogEvento & "</infEvento>"
            vLogEvento = vLogEvento & "</eventoCTe>"
            oDocCTe.LoadXml(vLogEvento)

            Try
                geraAssinaturaDigitalXMLID(byTblFilial, oDocCTe, vIdAcesso)
            Catch ex As Exception
                vLogVal = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
                Imprime(vLogVal, byGuid, True, True, True)

                Exit Sub
            End Try

            ' The whole eventoCTe is checked against the cancellation schema named after
            ' VersaoCTE. Errors set StatusCancelar = 2, which the next query detects.
            validaXML(oDocCTe, fCommander.Caminho & "\Schema\evCancCECTe_v" & byTblFilial.Fields("VersaoCTE") & ".xsd", fXmlNameSpaceCTe)


            ' Validation errors have already set StatusCancelar = 2, and the row stops here.
            vtblConsulta.Open("SELECT StatusCancelar FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbNFE)
            If vtblConsulta.Fields("StatusCancelar") = 2 Then Exit Sub

            Dim vURL As String = ""
            ' False means the UF has no URL. The row has already been given StatusCancelar = 2
            ' through Imprime, since fErrCancelamento is True.
            If RetornaLinkWebServiceComprovanteEntregaCTe(byTblFilial.Fields("UF"), vAmbiente, vURL, byGuid) = False Then Exit Sub

            Dim vCTeRecepcaoEvento As New CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
            vCTeRecepcaoEvento.Url = vURL
            vCTeRecepcaoEvento.ClientCertificates.Add(vCertificado)
            oDoc = vCTeRecepcaoEvento.cteRecepcaoEvento(oDocCTe)


        Catch ex As Exception
            vLogVal = "Erro montando XML: " & ex.Message
            Imprime(vLogVal, byGuid, True, True, True)
            Exit Sub
        End Try

        Try
            vdsRet.ReadXml(XmlReader.Create(New System.IO.StringReader(oDoc.OuterXml)))

            ' Only 135 is success here.
            If vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 135 Then

                vVerificaAuto = "SELECT Guid, MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'"
                vtblConsulta.Open(vVerificaAuto, dbNFE)
                If vtblConsulta.EOF = False Then
                    Try
                        vXMLRetorno = GerarXMLDistribuicaoCTE(oDocCTe.OuterXml, oDoc.OuterXml, byTblFilial.Fields("VersaoCTE"))
                    Catch ex As Exception
                    End Try

                    vTblGravar.Add("")
                    vTblGravar.Add("MensagemErroEvento", vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & vtblConsulta.Fields("MensagemErroEvento"), Recordset.TP.tpString)
                    ' StatusCancelar 4 with protocol, receipt date and distribution XML; CT-e
                    ' cancellations store no lot number.
                    vTblGravar.Add("StatusCancelar", 4)
                    vTblGravar.Add("ProtocoloCancelar", vdsRet.Tables("infEvento").Rows(0).Item("nProt"))
                    vTblGravar.Add("DataReciboCancelar", vdsRet.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.tpDate)
                    vTblGravar.Add("XMLDistribuicaoCancelamento", vXMLRetorno, Recordset.TP.tpString)


                    fCommander.AtribuirDataOperador(vTblGravar)

                    dbNFE.Execute("UPDATE MovimentoComprovanteEntrega " & vTblGravar.Update(False) & " WHERE Guid = '" & byGuid.ToString & "'")

                    vLogVal = " Comprovante de Entrega com Chave : [" & vdsRet.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                    Call Imprime(vLogVal, byGuid, False, False, True)
                    ' Deletes the stored images for the CT-e key named in the reply.
                    Call ApagaImagens(vdsRet.Tables("infEvento").Rows(0).Item("chCTe"))
                End If


            ElseIf vdsRet.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                vLogVal = "Erro cancelando chave: [" & byChaveEvento & "]. Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                ' Only 573 is given StatusCancelar = 4; other codes, including 631, get 2.
                Imprime(vLogVal, byGuid, True, True, True, 4)
            Else
                vLogVal = "Erro cancelando chave: [" & byChaveEvento & "]. Erro: " & vdsRet.Tables("infEvento").Rows(0).Item("cStat") & " - " & vdsRet.Tables("infEvento").Rows(0).Item("xMotivo")
                Imprime(vLogVal, byGuid, True, True, True)
            End If

        Catch ex As Exception
            vLogVal = "Erro ao tentar receber retorno do envio de cancelamento. Chave: [" & byChaveEvento & "]. Erro: " & ex.Message
            Imprime(vLogVal, byGuid, True, True, True)

        End Try

    End Sub
    ''' <summary>
    ''' Fills byRetornoLink with the CT-e event-service URL for the branch UF and returns True. RS,
    ''' PR, PA, SC and SP are handled, with PA and SC sharing one address. Each case holds the
    ''' address used for environment 2 and swaps the host with Replace for any other environment. UF
    ''' matching is case-insensitive under Option Compare Text. Any other UF is logged against the
    ''' row Guid in byControleCTE, with fErrCancelamento choosing the status column. False is then
    ''' returned and byRetornoLink is left unchanged.
    ''' </summary>
    Private Function RetornaLinkWebServiceComprovanteEntregaCTe(ByVal byUF As String, ByVal byAmbiente As Byte, ByRef byRetornoLink As String, ByVal byControleCTE As Guid) As Boolean
        Select Case byUF
            Case "RS"
                byRetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
                ' Replace rewrites only the host; the path stays the same in both environments.
                If byAmbiente <> 2 Then byRetornoLink = Replace(byRetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
            Case "PR"
                byRetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteRecepcaoEvento?wsdl"
                If byAmbiente <> 2 Then byRetornoLink = Replace(byRetornoLink, "https://homologacao.cte.fazenda.pr.gov.br", "https://cte.fazenda.pr.gov.br")
            Case "PA", "SC"
                byRetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcaoevento/cterecepcaoevento.asmx"
                If byAmbiente <> 2 Then byRetornoLink = Replace(byRetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
            Case "SP"
                byRetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteweb/services/cteRecepcaoEvento.asmx"
                If byAmbiente <> 2 Then byRetornoLink = Replace(byRetornoLink, "https://homologacao.nfe.fazenda.sp.gov.br", "https://nfe.fazenda.sp.gov.br")
            Case Else
                ' The message is recorded on the row and marks StatusEvento or StatusCancelar
                ' according to fErrCancelamento, so both sending and cancelling callers end up
                ' marked.
                Imprime("Link do webservica não encontrado para a UF do emitente [" & byUF & "]!", byControleCTE, True, True, fErrCancelamento)
                Return False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Deletes the stored files for an access key. For each Arquivo row with origin
    ''' 'MovimentoComprovanteEntrega' and this Chave, the file under
    ''' Caminho\Arquivo\MovimentoComprovanteEntrega is removed and the row deleted through Exclusao.
    ''' Single quotes in the key are doubled for the SQL literal. The cancellation paths call it
    ''' after a cancellation is accepted.
    ''' </summary>
    Public Sub ApagaImagens(ByVal byChave As String)
        Dim vTblLoop As New Recordset
        Dim vSQL As String

        vSQL = "SELECT Controle, Arquivo"
        vSQL = vSQL & " FROM Arquivo"
        vSQL = vSQL & " WHERE Origem = 'MovimentoComprovanteEntrega'"
        vSQL = vSQL & " AND Chave = '" & Replace(byChave, "'", "''") & "'"

        vTblLoop.Open(vSQL, dbNFE)
        Do While vTblLoop.EOF = False

            ' Any file error is ignored, so the Arquivo row is removed even when its file is
            ' already gone.
            On Error Resume Next
            Kill(fCommander.Caminho & "\Arquivo\MovimentoComprovanteEntrega\" & vTblLoop.Fields("arquivo"))
            On Error GoTo 0

            ' Deletes by Controle within the same origin, one row per loop iteration.
            fCommander.Exclusao("Arquivo", " WHERE Origem = 'MovimentoComprovanteEntrega' AND Controle = " & vTblLoop.Fields("Controle"), dbNFE)

            vTblLoop.MoveNext()
        Loop

    End Sub

    ''' <summary>
    ''' Environment 2 selects the first URL and any other value the second. Used for NF-e delivery
    ''' proofs and their cancellations.
    ''' </summary>
    Private Function RetornaLinkWebServiceComprovanteEntregaNFe(ByVal byAmbiente As Byte) As String
        If byAmbiente = 2 Then
            RetornaLinkWebServiceComprovanteEntregaNFe = "https://hom1.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx"
        Else
            RetornaLinkWebServiceComprovanteEntregaNFe = "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx"
        End If
    End Function

    ''' <summary>
    ''' Chooses first by origin, 'NFeInsu' versus anything else (callers pass only 'NFeInsu' or
    ''' 'CTeInsu'), then by environment, 2 versus any other value. Used for delivery failures and
    ''' their cancellations.
    ''' </summary>
    Private Function RetornaLinkWebServiceInsucessoEntregaNFe(ByVal byAmbiente As Byte, ByVal byOrigem As String) As String
        If byOrigem = "NFeInsu" Then
            If byAmbiente = 2 Then
                RetornaLinkWebServiceInsucessoEntregaNFe = "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx"
            Else
                RetornaLinkWebServiceInsucessoEntregaNFe = "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx"
            End If
        Else
            If byAmbiente = 2 Then
                RetornaLinkWebServiceInsucessoEntregaNFe = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
            Else
                RetornaLinkWebServiceInsucessoEntregaNFe = "https://cte.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
            End If
        End If
    End Function


End Class
