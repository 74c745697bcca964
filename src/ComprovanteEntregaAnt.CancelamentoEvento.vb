' Cancels a registered delivery receipt for an NF-e or CT-e. CancelarWEBComprovanteEntregaEvento
' builds the cancellation event XML, signs it with geraAssinaturaDigitalXMLID, checks it against
' an XSD through validaXML, posts it to the matching web service and stores the returned protocol.
' ImprimeComprovanteEntrega receives every outcome: it appends to a daily log file and, when
' asked, writes the message and a status code into MovimentoComprovanteEntrega. Schema errors
' reach it through ValidationEventHandler, which depends on the shared errCancelarCE flag and
' errControleCE Guid that the caller sets before validating. Option Compare Text makes string
' comparisons such as fModeloSigla = "NFe" and byVersao = "3.00" case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports CentralDranolix.Net

Partial Public Class ComprovanteEntregaAnt

    ''' <summary>
    ''' True only while validaXML runs for a cancellation. ValidationEventHandler passes it as
    ''' byCancelar, so schema errors land in StatusCancelar rather than StatusEvento.
    ''' </summary>
    Private errCancelarCE As Boolean

    ''' <summary>
    ''' byProtocoloCE is the protocol of the receipt being cancelled. byProtocoloNFeCTe is read only
    ''' on the CT-e path. Each failure before the reply is parsed is logged through
    ''' ImprimeComprovanteEntrega with byCancelar True, and the method then returns.
    ''' </summary>
    Private Sub CancelarWEBComprovanteEntregaEvento(byProtocoloCE As Double, byProtocoloNFeCTe As Double, byAmbiente As Byte, byChave As String,
                                              byControle As Guid, mTblCE As Recordset, byHorarioVerao As Byte, byDataHoraCancelar As String, byVersao As String, bySeqEvento As Integer)
        Dim oCertificado As New X509Certificate2
        Dim fResult As XmlElement
        Dim mdsNfe As New DataSet
        Dim mdocReturno As New XmlDocument
        Dim mdocRetornoProt As New XmlDocument
        Dim mdocRetorno As New XmlDocument
        Dim mTblMovimento As New Recordset
        Dim fCabecalho As New CTeRecepcaoEvento.cteCabecMsg
        Dim iTPEV As String
        Dim idLote As String
        Dim byIDCanc As String
        Dim byXML As String
        Dim bySeqEventoCanc As Byte = "01"
        Dim mTblRetorno As New Recordset
        Dim byTimeZone As String
        Dim mLote As Integer

        ' The parameter replaces the initial value, and this is the sequence used in the event Id
        ' on both paths.
        bySeqEventoCanc = bySeqEvento

        '318 -> 0 = Horario de Verao
        If fCommander.ValNull(byHorarioVerao, "**") = 0 Then
            ' A byHorarioVerao of 0 gives "-03:00" and any other value gives "-02:00". The offset
            ' is appended verbatim to dhEvento.
            byTimeZone = "-03:00"
        Else
            byTimeZone = "-02:00"
        End If

        ' This check covers only byDataHoraCancelar. Both branches take dhEvento from it.
        If Not IsDate(byDataHoraCancelar) Then
            ' Stops before any certificate or XML work. The message names the library to update;
            ' for example, it names NFeImpressao.dll when fModeloSigla is "NFe".
            iTPEV = "ERRO: DATA DO CANCELAMENTO NÃO INFORMADO! Atualizar " & fModeloSigla & "Impressao.dll"
            ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
            Exit Sub
        End If

        Try
            oCertificado = ObterCertificado(mTblCE.Fields("CertificadoBase64"), mTblCE.Fields("Certificado"), mTblCE.Fields("CertificadoSenha"), mTblCE.Fields("CertificadoA3"), mTblCE.Fields("CertificadoA3Senha"))
            ' An expired certificate is rejected here, before signing, by comparing NotAfter with
            ' the local clock.
            If oCertificado.NotAfter < Now Then
                iTPEV = "CERTIFICADO VENCEU EM [" & oCertificado.NotAfter.ToString & "]."
                ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception while loading or inspecting the certificate ends here. The message
            ' carries the key, not ex.Message.
            iTPEV = "Erro ao ler Certificado. Solicitando Cancelamento da nota ref. Chave [" & byChave & "]"
            ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
            Exit Sub
        End Try

        'Cabecalho
        fCabecalho.versaoDados = byVersao
        fCabecalho.cUF = mTblCE.Fields("CodigoIBGE")

        Try

            If fModeloSigla = "NFe" Then

                ' The Id body is the type, then the key, then a two-digit sequence, so sequence 1
                ' ends in "01". The same string goes to the signer, whose Reference URI must match
                ' this Id attribute.
                byIDCanc = fTipoEventoCanc & byChave & Format(bySeqEventoCanc, "00")

                byXML = "<evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
                byXML = byXML & "<infEvento Id=""ID" & byIDCanc & """>"
                byXML = byXML & "<cOrgao>91</cOrgao>"
                byXML = byXML & "<tpAmb>" & mTblCE.Fields("Ambiente") & "</tpAmb>"
                ' The digits are reformatted to 14 places with leading zeros; for example, 1234
                ' becomes 00000000001234.
                byXML = byXML & "<CNPJ>" & Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(mTblCE.Fields("Documento"), ""), "**")), "00000000000000") & "</CNPJ>"
                byXML = byXML & "<chNFe>" & mTblCE.Fields("ChaveEvento") & "</chNFe>"
                ' CDate parses the caller's string with the current culture. The result has the
                ' form yyyy-MM-ddTHH:mm:ss followed by the fixed offset.
                byXML = byXML & "<dhEvento>" & Format(CDate(byDataHoraCancelar), "yyyy-MM-ddTHH:mm:ss") & byTimeZone & "</dhEvento>"
                byXML = byXML & "<tpEvento>110131</tpEvento>"
                ' Taken from the row's SequenciaEvento, whereas the Id above uses the bySeqEvento
                ' parameter.
                byXML = byXML & "<nSeqEvento>" & mTblCE.Fields("SequenciaEvento") & "</nSeqEvento>"
                byXML = byXML & "<verEvento>1.00</verEvento>"
                byXML = byXML & "<detEvento versao=""1.00"">"
                byXML = byXML & "<descEvento>Cancelamento Comprovante de Entrega da NF-e</descEvento>"
                byXML = byXML & "<cOrgaoAutor>" & mTblCE.Fields("CodigoIBGE") & "</cOrgaoAutor>"
                byXML = byXML & "<tpAutor>1</tpAutor>"
                byXML = byXML & "<verAplic>1.00</verAplic>"
                byXML = byXML & "<nProtEvento>" & byProtocoloCE & "</nProtEvento>"
                byXML = byXML & "</detEvento>"
                byXML = byXML & "</infEvento>"
                byXML = byXML & "</evento>"

                ' Loaded as an XmlDocument because SignedXml signs a document in place.
                mdocReturno.LoadXml(byXML)

                Try

                    ' Signs the document in place, since it is passed ByRef. Its exceptions, such
                    ' as a certificate without a private key, are reported as a certificate load
                    ' error.
                    geraAssinaturaDigitalXMLID(mdocReturno, byIDCanc, mTblCE)

                Catch ex As Exception
                    iTPEV = "Erro ao carregar certificado da Filial [" & mTblCE.Fields("Filial") & "]: " & ex.Message
                    ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
                    Exit Sub
                End Try

                ' The next lot number is the highest LoteEvento plus one, so 41 gives 42.
                mTblMovimento.Open("SELECT MAX(LoteEvento) AS Lote FROM MovimentoComprovanteEntrega ", dbGeral)
                mLote = fCommander.ValNull(mTblMovimento.Fields("lote"), "**") + 1

                ' The envelope is added after signing, so the signature covers only infEvento and
                ' travels unchanged inside envEvento.
                idLote = "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> <idLote>" & mLote & "</idLote>" & mdocReturno.OuterXml & "</envEvento>"
                mdocReturno.LoadXml(idLote)

                ' Lets ValidationEventHandler attach schema errors to this row's Guid.
                errControleCE = mTblCE.Fields("Guid")
                errCancelarCE = True
                ' A handler is attached, so schema problems arrive as events rather than
                ' exceptions. The event is therefore still sent after the errors have been
                ' recorded.
                validaXML(mdocReturno, fCommander.Caminho & "\Schema\envEventoCancEntregaNFe_v1.00.xsd", mLote)
                errCancelarCE = False

                Dim fNFe As New NFe4RecepcaoEventoAN.NFeRecepcaoEvento4
                fNFe.Url = BuscarURL4("NACIONAL", "RecepcaoEvento", mTblCE.Fields("Versao"), 55, byAmbiente, False, 1)
                fNFe.ClientCertificates.Add(oCertificado)
                ' The certificate serves as the TLS client certificate. fResult holds the
                ' service's XML reply.
                fResult = fNFe.nfeRecepcaoEventoNF(mdocReturno)

            Else

                ' Uses the same Id scheme as the NF-e branch but with a three-digit sequence, so 1
                ' gives "001".
                byIDCanc = fTipoEventoCanc & byChave & Format(bySeqEventoCanc, "000")

                byXML = "<eventoCTe versao=""" & byVersao & """ xmlns=""http://www.portalfiscal.inf.br/cte"">"
                byXML = byXML & "<infEvento Id=""ID" & byIDCanc & """>"
                byXML = byXML & "<cOrgao>" & mTblCE.Fields("CodigoIBGE") & "</cOrgao>"
                ' Unlike the NF-e branch, tpAmb and chCTe come from parameters, not from the row.
                byXML = byXML & "<tpAmb>" & byAmbiente & "</tpAmb>"
                byXML = byXML & "<CNPJ>" & Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(mTblCE.Fields("Documento"), ""), "**")), "00000000000000") & "</CNPJ>"
                byXML = byXML & "<chCTe>" & byChave & "</chCTe>"
                byXML = byXML & "<dhEvento>" & Format(CDate(byDataHoraCancelar), "yyyy-MM-ddTHH:mm:ss") & byTimeZone & "</dhEvento>"
                byXML = byXML & "<tpEvento>" & fTipoEventoCanc & "</tpEvento>"
                byXML = byXML & "<nSeqEvento>" & bySeqEventoCanc & "</nSeqEvento>"
                byXML = byXML & "<detEvento versaoEvento=""" & byVersao & """>"
                byXML = byXML & "<evCancCECTe>"
                byXML = byXML & "<descEvento>Cancelamento do Comprovante de Entrega do CT-e</descEvento>"
                byXML = byXML & "<nProt>" & byProtocoloNFeCTe & "</nProt>"
                byXML = byXML & "<nProtCE>" & byProtocoloCE & "</nProtCE>"
                byXML = byXML & "</evCancCECTe>"
                byXML = byXML & "</detEvento>"
                byXML = byXML & "</infEvento>"
                byXML = byXML & "</eventoCTe>"

                mdocReturno.LoadXml(byXML)

                Try

                    geraAssinaturaDigitalXMLID(mdocReturno, byIDCanc, mTblCE)

                Catch ex As Exception
                    iTPEV = "Erro ao carregar certificado da Filial [" & mTblCE.Fields("Filial") & "]: " & ex.Message
                    ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
                    Exit Sub
                End Try

                errCancelarCE = True
                ' The schema file is chosen by version; for example, "3.00" reads
                ' evCancCECTe_v3.00.xsd.
                validaXML(mdocReturno, fCommander.Caminho & "\Schema\evCancCECTe_v" & byVersao & ".xsd", byVersao)
                errCancelarCE = False

                ' Every version looks up the URL. Only version "3.00" sends the cteCabecMsg header.
                If byVersao = "3.00" Then
                    Dim iURL As String = ""
                    Dim fCTeRecepcaoEvento As New CTeRecepcaoEvento.CteRecepcaoEvento

                    ' When no URL is found, this method returns without recording anything itself.
                    If Not LinkWebService(CTe_TipoLink.CTeRecepcaoEvento, mTblCE.Fields("UF"), byAmbiente, byVersao, iURL, byControle, 1, 0) Then
                        Exit Sub
                    End If
                    fCTeRecepcaoEvento.Url = iURL
                    fCTeRecepcaoEvento.cteCabecMsgValue = fCabecalho
                    fCTeRecepcaoEvento.ClientCertificates.Add(oCertificado)
                    fResult = fCTeRecepcaoEvento.cteRecepcaoEvento(mdocReturno)
                Else
                    Dim iURL As String = ""
                    Dim fCTeRecepcaoEventoV4 As New CTeRecepcaoEventoV4.CTeRecepcaoEventoV4
                    If Not LinkWebService(CTe_TipoLink.CTeRecepcaoEvento, mTblCE.Fields("UF"), byAmbiente, byVersao, iURL, byControle, 1, 0) Then
                        Exit Sub
                    End If
                    fCTeRecepcaoEventoV4.Url = iURL
                    fCTeRecepcaoEventoV4.ClientCertificates.Add(oCertificado)
                    fResult = fCTeRecepcaoEventoV4.cteRecepcaoEvento(mdocReturno)
                End If

            End If

        Catch ex As Exception
            ' Reset here because an exception raised during validation skips the normal reset
            ' after validaXML.
            errCancelarCE = False
            iTPEV = "Erro montando XML: " & ex.Message
            ' Status 0 together with byCancelar True stores StatusCancelar = 2.
            ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
            Exit Sub
        End Try

        Try
            ' Loading the reply into a DataSet turns the infEvento element into a table. A reply
            ' without that table, a row or a cStat column throws and is logged below.
            mdsNfe.ReadXml(System.Xml.XmlReader.Create(New System.IO.StringReader(fResult.OuterXml)))

            ' cStat 135 is handled as success. 573 stores StatusCancelar 4 through byStatusErro,
            ' and any other code leads to StatusCancelar 2.
            If mdsNfe.Tables("infEvento").Rows(0).Item("cStat") = 135 Then 'CANCELAMENTO OK!

                mTblMovimento.Open("SELECT Guid, MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byControle.ToString & "'", dbGeral)

                ' If no row has this Guid, nothing is written or logged for the accepted
                ' cancellation.
                If Not mTblMovimento.EOF Then

                    mTblRetorno.Add("")
                    ' The new code and reason are placed before the existing message history. The
                    ' row also receives StatusCancelar 4, the protocol and the receipt time.
                    mTblRetorno.Add("MensagemErroEvento", mdsNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & mdsNfe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & mTblMovimento.Fields("MensagemErroEvento"), Recordset.TP.Memo)
                    mTblRetorno.Add("StatusCancelar", 4)
                    mTblRetorno.Add("ProtocoloCancelar", mdsNfe.Tables("infEvento").Rows(0).Item("nProt"))
                    mTblRetorno.Add("DataReciboCancelar", mdsNfe.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.DataHora)
                    fCommander.AtribuirDataOperador(mTblRetorno)
                    dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " & mTblRetorno.Update & " WHERE Guid = '" & byControle.ToString & "'")

                    ' A second UPDATE on the same row stores the request and reply combined by
                    ' GerarXMLDistribuicaoComprovanteEntrega.
                    mTblRetorno.Add("")
                    byXML = GerarXMLDistribuicaoComprovanteEntrega(mdocReturno.OuterXml, fResult.OuterXml, "1.00")
                    mTblRetorno.Add("XMLDistribuicaoCancelamento", byXML, Recordset.TP.Memo)
                    fCommander.AtribuirDataOperador(mTblRetorno)
                    dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " & mTblRetorno.Update & " WHERE Guid = '" & byControle.ToString & "'")

                    If fModeloSigla = "NFe" Then
                        iTPEV = " Comprovante de Entrega ref. a " & fModeloSigla & " com Chave : [" & mdsNfe.Tables("infEvento").Rows(0).Item("chNFe") & "] OK. " & mdsNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & mdsNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    Else
                        iTPEV = " Comprovante de Entrega ref. a " & fModeloSigla & " com Chave : [" & mdsNfe.Tables("infEvento").Rows(0).Item("chCTe") & "] OK. " & mdsNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & mdsNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                    End If

                    ' With byGravar False only the log file is written, because the row was
                    ' already updated above.
                    ImprimeComprovanteEntrega(iTPEV, byControle, 0, False, False, True, 0)
                End If

            ElseIf mdsNfe.Tables("infEvento").Rows(0).Item("cStat") = 573 Then

                iTPEV = "Erro cancelando chave: [" & byChave & "]. Erro: " & mdsNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & mdsNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                ' With byCancelar True and byStatusErro 4, StatusCancelar becomes 4, the same
                ' value a 135 reply stores.
                ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 4)
            Else
                iTPEV = "Erro cancelando chave: [" & byChave & "]. Erro: " & mdsNfe.Tables("infEvento").Rows(0).Item("cStat") & " - " & mdsNfe.Tables("infEvento").Rows(0).Item("xMotivo")
                ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
            End If
        Catch ex As Exception

            iTPEV = "Erro ao tentar receber retorno do envio de cancelamento. Chave: [" & byChave & "]. Erro: " & ex.Message
            ImprimeComprovanteEntrega(iTPEV, byControle, 0, True, True, True, 0)
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Every call in this file passes byLote 0, so rows are selected by Guid. If byErro is False,
    ''' no status is written. Otherwise byCancelar chooses StatusCancelar or StatusEvento, which is
    ''' set to byStatusErro, or to 2 when that is 0.
    ''' </summary>
    Private Sub ImprimeComprovanteEntrega(ByRef byMSG As String, byGuid As Guid, byLote As Long, Optional byErro As Boolean = True, Optional byGravar As Boolean = True,
                                          Optional byCancelar As Boolean = False, Optional byStatusErro As Byte = 0)
        Dim mTblMovimento As New Recordset
        Dim mTblAux As New Recordset
        ' Errors while writing the log are ignored, so they cannot block the database update.
        ' FileClose(9) first releases file number 9 in case it was left open.
        On Error Resume Next
        FileClose(9)
        ' Uses one file per day, named with today's date in yyyy-MM-dd form and opened for append.
        FileOpen(9, fCommander.Caminho & "\log\ComprovanteEntrega " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        On Error GoTo 0

        If byGravar Then

            If byLote > 0 Then
                mTblMovimento.Open("SELECT MensagemErroEvento, Guid, ChaveEvento FROM MovimentoComprovanteEntrega WHERE Lote = " & byLote, dbGeral)
            Else
                mTblMovimento.Open("SELECT MensagemErroEvento, Guid, ChaveEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & byGuid.ToString & "'", dbGeral)
            End If

            Do While Not mTblMovimento.EOF

                mTblAux.Add("")
                ' The newest entry goes first: a timestamp, then the message with single quotes
                ' doubled for the SQL text, a blank line and the earlier history.
                mTblAux.Add("MensagemErroEvento", FormatDateTime(Now, DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & mTblMovimento.Fields("MensagemErroEvento"), Recordset.TP.Memo)
                If byErro Then
                    If byCancelar Then
                        If byStatusErro > 0 Then
                            mTblAux.Add("StatusCancelar", byStatusErro)
                        Else
                            mTblAux.Add("StatusCancelar", 2)
                        End If
                    Else
                        If byStatusErro > 0 Then
                            mTblAux.Add("StatusEvento", byStatusErro)
                        Else
                            mTblAux.Add("StatusEvento", 2)
                        End If
                    End If
                End If

                fCommander.AtribuirDataOperador(mTblAux)
                ' Each row is updated by its own Guid, which matters when rows were selected by
                ' Lote.
                dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " & mTblAux.Update & " WHERE Guid = '" & ((mTblMovimento.Fields("Guid").ToString)) & "'")

                mTblMovimento.MoveNext()

            Loop

        End If

    End Sub

    ''' <summary>
    ''' The schema namespace follows fModeloSigla, so the XSD must declare the NF-e or CT-e target
    ''' namespace to match.
    ''' </summary>
    Private Sub validaXML(byXML As XmlDocument, byXSD As String, Optional byLote As Integer = 0)
        Dim oSchema As New Schema.XmlSchemaSet()

        If fModeloSigla = "NFe" Then
            oSchema.Add("http://www.portalfiscal.inf.br/nfe", byXSD)
        Else
            oSchema.Add("http://www.portalfiscal.inf.br/cte", byXSD)
        End If

        Dim oSetting As New XmlReaderSettings

        oSetting.ValidationType = ValidationType.Schema
        oSetting.Schemas = oSchema
        ' Both handlers run for each error or warning. With a handler attached, XmlReader reports
        ' validation problems as events instead of throwing.
        AddHandler oSetting.ValidationEventHandler, New Schema.ValidationEventHandler(AddressOf ValidationEventHandler)

        AddHandler oSetting.ValidationEventHandler, AddressOf ValidationCallBack

        Dim oXMLReader As XmlReader = XmlReader.Create(New StringReader(byXML.InnerXml), oSetting)

        ' The empty loop reads the whole document so that every node is validated.
        Do
        Loop While oXMLReader.Read()

        oXMLReader.Close()

    End Sub

    Private Sub ValidationEventHandler(sender As Object, e As Schema.ValidationEventArgs)

        Dim mTblMovimento As New Recordset
        Dim mTblAux As New Recordset

        ' Line and column refer to the text produced from InnerXml inside validaXML.
        Dim mMsgErro As String = ("Erro na linha: " & e.Exception.LineNumber & ", coluna: " & e.Exception.LinePosition & ", mensagem: " & e.Exception.Message).ToString

        ' Schema errors during a cancellation set StatusCancelar; otherwise they set
        ' StatusEvento.
        ImprimeComprovanteEntrega(mMsgErro, errControleCE, 0, True, True, errCancelarCE, 0)
    End Sub

    ''' <summary>
    ''' Attached alongside ValidationEventHandler; its empty body records nothing.
    ''' </summary>
    Private Sub ValidationCallBack(sender As Object, e As Schema.ValidationEventArgs)
    End Sub

    ''' <summary>
    ''' Returns the Base64 SHA-1 hash of byChave, where 20 hash bytes become a 28-character string.
    ''' ASCIIEncoding.Default is the inherited Encoding.Default, so the bytes come from the system
    ''' default encoding, not strict ASCII.
    ''' </summary>
    Private Function geraAssinaturaDigitalComprovanteEntrega(byTblFilial As Recordset, byChave As String) As String
        Dim _fByte As Byte() = System.Text.ASCIIEncoding.Default.GetBytes(byChave)
        Dim _SHA1 As New SHA1CryptoServiceProvider()

        Return Convert.ToBase64String(_SHA1.ComputeHash(_fByte))
    End Function

    ''' <summary>
    ''' Loads the certificate from byTblFilial and throws if it is missing or lacks a private key.
    ''' It then appends an enveloped XML signature over the element whose Id is "ID" followed by
    ''' byChave.
    ''' </summary>
    Private Sub geraAssinaturaDigitalXMLID(ByRef oDocCTE As XmlDocument, byChave As String, byTblFilial As Recordset)

        Dim oCertificado As X509Certificate2
        Dim oSignedXml As SignedXml
        Dim oReference As Reference
        Dim oKeyInfo As KeyInfo

        oCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

        If oCertificado Is Nothing Then
            Throw New System.Exception("Certificado Digital não encontrado")
        End If

        If Not oCertificado.HasPrivateKey Then
            Throw New System.Exception("Certificado Digital deve possuir chave privada.")
        End If

        oReference = New Reference()
        ' Must equal the Id attribute on infEvento, which callers write as "ID" followed by the
        ' same byChave.
        oReference.Uri = "#ID" + byChave
        ' The enveloped transform keeps the Signature element out of its own digest. C14N
        ' canonicalizes the referenced element before hashing.
        oReference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        oReference.AddTransform(New XmlDsigC14NTransform())

        oSignedXml = New SignedXml(oDocCTE)

        oSignedXml.SigningKey = oCertificado.PrivateKey

        oSignedXml.AddReference(oReference)

        'Informando o certificado na Assinatura

        oSignedXml.ComputeSignature()
        ' KeyInfo lies outside SignedInfo, so setting it after ComputeSignature still puts the
        ' X509 certificate into the element returned by GetXml.
        oKeyInfo = New KeyInfo()
        oKeyInfo.AddClause(New KeyInfoX509Data(oCertificado))
        oSignedXml.KeyInfo = oKeyInfo

        'Adicionando o node assinado ao documento

        Dim xmlDigitalSignature As XmlElement = oSignedXml.GetXml()
        ' The signature becomes the last child of the root (evento or eventoCTe), a sibling of
        ' infEvento. ImportNode copies it into oDocCTE so that AppendChild accepts it.
        oDocCTE.DocumentElement.AppendChild(oDocCTE.ImportNode(xmlDigitalSignature, True))

    End Sub

End Class
