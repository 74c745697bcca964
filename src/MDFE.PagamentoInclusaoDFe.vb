' Sends MDF-e payment events (event type 110116) to the authorizing web service and dispatches
' pending DFe-inclusion events for one branch. PagamentoMDFE selects the branch's movements with
' StatusPagamento = 1 and calls PagamentoWEBMDFEEvento once per row, setting the shared fields
' fProcessandoEvento and fControle before each call. PagamentoWEBMDFEEvento builds the event XML
' by string concatenation from branch fields and the payment, component and installment tables. It
' then signs the XML, validates it against the XSD schemas and sends it with the branch
' certificate. It stores the request and response and, when the service answers 135, marks the
' movement as paid with StatusPagamento 3. InclusaoDFe follows the same loop pattern for inclusion
' events with Status = 1, handing each row to InclusaoDFeEvento.
Option Compare Text

Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports CentralDranolix.Net

Partial Public Class MDFE

#Region "MÉTODO PRINCIPAL"

    ''' <summary>
    ''' Only movements of the branch whose Codigo is passed in are read, and the code is
    ''' concatenated straight into the SQL text.
    ''' </summary>
    Public Sub PagamentoMDFE(ByVal byTblFilial As Recordset)
        Dim TblPagamentoPendente As New Recordset

        TblPagamentoPendente.Open("SELECT Controle, Protocolo" &
                                  ", Chave" &
                                  ", qtdViagens" &
                                  ", nroViagem" &
                                  " FROM MovimentoMDFE" &
                                  " WHERE StatusPagamento = 1" &
                                  " AND FilialMDFE = " & byTblFilial.Fields("Codigo"), dbMDFE, True, 0, 10, 0, "")

        ' With an empty result the loop is skipped and nothing is sent.
        If Not TblPagamentoPendente.EOF Then
            While Not TblPagamentoPendente.EOF
                ' Both shared fields are overwritten on every row, so while a call runs they
                ' describe the movement currently being sent.
                fProcessandoEvento = ProcessandoEvento.Pagamento
                fControle = TblPagamentoPendente.Fields("Controle")
                PagamentoWEBMDFEEvento(byTblFilial, TblPagamentoPendente.Fields("Controle"), TblPagamentoPendente.Fields("Protocolo"), TblPagamentoPendente.Fields("Chave"), TblPagamentoPendente.Fields("qtdViagens"), TblPagamentoPendente.Fields("nroViagem"))
                TblPagamentoPendente.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Failures in signing, certificate loading and sending are reported through ImprimeNovo with
    ''' byControle and end the method early. No success update is made in those cases, so the
    ''' movement keeps StatusPagamento 1 and the next PagamentoMDFE run selects it again.
    ''' </summary>
    Public Sub PagamentoWEBMDFEEvento(ByVal byTblFilial As Recordset, ByVal byControle As Double, ByVal byProtocolo As Double, ByVal byChave As String, ByVal byQtdViagens As Integer, ByVal byNroViagem As Integer)
        Dim byCertificado As X509Certificate2 = New X509Certificate2
        Dim byRetEventoFinal As XmlElement
        Dim byRetDataSet As DataSet = New DataSet
        Dim byXmlEventoDOC As XmlDocument = New XmlDocument
        Dim byRetXmlEventoDOC As XmlDocument = New XmlDocument
        Dim byTblGuia As Recordset = New Recordset
        Dim byTblGuiaChave As Recordset = New Recordset
        Dim byWS As New mdfeRecepcaoEvento.MDFeRecepcaoEvento()
        Dim byCabecalho As New mdfeRecepcaoEvento.mdfeCabecMsg()
        ' The same event code is used in the Id attribute and in tpEvento, so the two always
        ' agree.
        Dim byEvento As String = "110116"
        ' The string "01" is implicitly converted to the Byte 1. Format(1, "00") puts "01" into
        ' the Id, while nSeqEvento concatenates the Byte directly and writes "1".
        Dim byNumSequencia As Byte = "01"
        Dim byStringtpamb, bystrEVENTO As String
        Dim byStrEVENTOInside As String
        Dim byVersao As String = byTblFilial.Fields("VersaoMDFE")

        Dim byDescEvento As String = "Pagamento Operação MDF-e"
        Dim byHorarioVerao As String
        Dim byQuery As String
        Dim bytblMDFE2 As Recordset = New Recordset
        byHorarioVerao = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        ' This is the Id body without the "ID" prefix, and it is also passed to the signing
        ' routine. For a 44-character key it is 6 + 44 + 2 = 52 characters long.
        byStringtpamb = byEvento & byChave & Format(byNumSequencia, "00")
        ' VersaoMDFE drives the eventoMDFe version, the versaoEvento of detEvento, the web-service
        ' header and the names of the schema files.
        bystrEVENTO = "<eventoMDFe versao=" & Chr(34) & byVersao & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/mdfe" & Chr(34) & ">"
        bystrEVENTO = bystrEVENTO & "<infEvento Id=" & Chr(34) & "ID" & byStringtpamb & Chr(34) & ">"
        bystrEVENTO = bystrEVENTO & "<cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>" 'codigo do estado autorizador
        bystrEVENTO = bystrEVENTO & "<tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb>"

        ' TipoDocumento 2 writes a CPF. Any other value writes a CNPJ with every non-alphanumeric
        ' character removed, so "12.345.678/0001-90" becomes "12345678000190".
        If byTblFilial.Fields("TipoDocumento") = 2 Then
            bystrEVENTO = bystrEVENTO & "<CPF>" & fCommander.SoNumeros(byTblFilial.Fields("Documento"), "") & "</CPF>" 'CPF do emitente
        Else
            bystrEVENTO = bystrEVENTO & "<CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ>" 'CNPJ do emitente
        End If

        bystrEVENTO = bystrEVENTO & "<chMDFe>" & byChave & "</chMDFe>"
        ' The local time is formatted without an offset, and the suffix returned by FusoHorario is
        ' appended to it.
        bystrEVENTO = bystrEVENTO & "<dhEvento>" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & byHorarioVerao & "</dhEvento>"
        bystrEVENTO = bystrEVENTO & "<tpEvento>" & byEvento & "</tpEvento>"
        bystrEVENTO = bystrEVENTO & "<nSeqEvento>" & byNumSequencia & "</nSeqEvento>"
        bystrEVENTO = bystrEVENTO & "<detEvento versaoEvento=" & Chr(34) & byVersao & Chr(34) & ">"

        ' The payment detail is kept in its own string so that it can be loaded and validated
        ' separately against its own schema before it is merged into the envelope.
        byStrEVENTOInside = "<evPagtoOperMDFe xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/mdfe" & Chr(34) & ">"
        byStrEVENTOInside = byStrEVENTOInside & "<descEvento>" & byDescEvento & "</descEvento>"
        byStrEVENTOInside = byStrEVENTOInside & "<nProt>" & byProtocolo & "</nProt>"
        byStrEVENTOInside = byStrEVENTOInside & "<infViagens>"
        ' Five-digit zero padding turns 3 into "00003".
        byStrEVENTOInside = byStrEVENTOInside & "<qtdViagens>" & Format(byQtdViagens, "00000") & "</qtdViagens>"
        byStrEVENTOInside = byStrEVENTOInside & "<nroViagem>" & Format(byNroViagem, "00000") & "</nroViagem>"
        byStrEVENTOInside = byStrEVENTOInside & "</infViagens>"

        ' The LEFT JOINs keep payment rows even when the responsible party or the IPEF is missing.
        ' Only rows with FormOrigem = 1 are included.
        byQuery = "SELECT ManifestoMDFEPagamento.Controle, Responsavel.Nome, Responsavel.RazaoSocial, Responsavel.TipoDocumento, Responsavel.Documento, IPEF.Documento AS CNPJIPEF,"
        byQuery = byQuery & " ManifestoMDFEPagamento.vContrato, ManifestoMDFEPagamento.indPag, ManifestoMDFEPagamento.codBanco, ManifestoMDFEPagamento.codAgencia, ManifestoMDFEPagamento.ModoPag"
        byQuery = byQuery & " FROM ManifestoMDFEPagamento"
        byQuery = byQuery & " LEFT JOIN Forcli AS Responsavel ON ManifestoMDFEPagamento.CodigoResponsavelPagamento = Responsavel.Codigo"
        byQuery = byQuery & " LEFT JOIN Forcli AS IPEF ON ManifestoMDFEPagamento.CodigoIPEF = IPEF.Codigo"
        byQuery = byQuery & " WHERE ManifestoMDFEPagamento.ControleMDFE = " & byControle & " AND ManifestoMDFEPagamento.FormOrigem = 1"
        byTblGuia.Open(byQuery, dbMDFE, True, 0, 10, 0, "")

        ' Each payment row becomes one infPag block. When there are no rows, the event carries
        ' only the description, protocol and trip data.
        Do Until byTblGuia.EOF
            byStrEVENTOInside = byStrEVENTOInside & "<infPag>"


            ' TipoDocumento 1 writes the corporate name with a CNPJ padded to 14 digits, so
            ' "1234567000190" becomes "01234567000190". Value 2 writes the name with an 11-digit
            ' CPF, and any other value writes a trimmed foreign id.
            If byTblGuia.Fields("TipoDocumento") = 1 Then
                ' SecurityElement.Escape replaces &, <, >, quotes and apostrophes, so free text
                ' cannot break the XML markup.
                byStrEVENTOInside = byStrEVENTOInside & "<xNome>" & System.Security.SecurityElement.Escape(Trim(byTblGuia.Fields("RazaoSocial"))) & "</xNome>"
                byStrEVENTOInside = byStrEVENTOInside & "<CNPJ>" & System.Text.RegularExpressions.Regex.Replace(byTblGuia.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) & "</CNPJ>"
            Else
                byStrEVENTOInside = byStrEVENTOInside & "<xNome>" & System.Security.SecurityElement.Escape(Trim(byTblGuia.Fields("Nome"))) & "</xNome>"
                If byTblGuia.Fields("TipoDocumento") = 2 Then
                    ' The CPF is reduced to digits and converted to a number, then re-padded.
                    ' "012.345.678-90" becomes 1234567890, which is written back as "01234567890".
                    byStrEVENTOInside = byStrEVENTOInside & "<CPF>" & Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(byTblGuia.Fields("Documento"), ""), "**")), "00000000000") & "</CPF>"
                Else
                    byStrEVENTOInside = byStrEVENTOInside & "<idEstrangeiro>" & Trim(fCommander.ValNull(byTblGuia.Fields("Documento"), "")) & "</idEstrangeiro>"
                End If
            End If

            ' The same recordset object is opened here for the components and again below for the
            ' installments, both keyed by the payment row's Controle.
            byTblGuiaChave.Open("SELECT tpComp, vComp, xComp FROM ManifestoMDFEPagamentoComponentes WHERE ControleMDFEPagamento = " & byTblGuia.Fields("Controle"), dbMDFE, True, 0, 10, 0, "")


            Do Until byTblGuiaChave.EOF
                byStrEVENTOInside = byStrEVENTOInside & "<Comp>"
                ' The component type is padded to two digits, so 1 becomes "01".
                byStrEVENTOInside = byStrEVENTOInside & "<tpComp>" & Format(byTblGuiaChave.Fields("tpComp"), "00") & "</tpComp>"
                ' The value is formatted with two decimal places and passed through CPonto before
                ' it is written.
                byStrEVENTOInside = byStrEVENTOInside & "<vComp>" & CPonto(Format(byTblGuiaChave.Fields("vComp"), "0.00")) & "</vComp>"

                ' Blank descriptions produce no xComp element at all.
                If Trim(byTblGuiaChave.Fields("xComp")) <> "" Then
                    byStrEVENTOInside = byStrEVENTOInside & "<xComp>" & System.Security.SecurityElement.Escape(Trim(byTblGuiaChave.Fields("xComp"))) & "</xComp>"
                End If

                byStrEVENTOInside = byStrEVENTOInside & "</Comp>"

                byTblGuiaChave.MoveNext()
            Loop

            byStrEVENTOInside = byStrEVENTOInside & "<vContrato>" & CPonto(Format(byTblGuia.Fields("vContrato"), "0.00")) & "</vContrato>"
            ' indPag is written exactly as stored, with no formatting.
            byStrEVENTOInside = byStrEVENTOInside & "<indPag>" & byTblGuia.Fields("indPag") & "</indPag>"

            byTblGuiaChave.Open("SELECT nParcela, dVenc, vParcela FROM ManifestoMDFEPagamentoPrazo WHERE ControleMDFEPagamento = " & byTblGuia.Fields("Controle"), dbMDFE, True, 0, 10, 0, "")

            Do Until byTblGuiaChave.EOF
                byStrEVENTOInside = byStrEVENTOInside & "<infPrazo>"
                ' Installment numbers are padded to three digits (1 becomes "001"), and the due
                ' date is converted to a date and written as yyyy-MM-dd.
                byStrEVENTOInside = byStrEVENTOInside & "<nParcela>" & Format(byTblGuiaChave.Fields("nParcela"), "000") & "</nParcela>"
                byStrEVENTOInside = byStrEVENTOInside & "<dVenc>" & Format(CDate(byTblGuiaChave.Fields("dVenc")), "yyyy-MM-dd") & "</dVenc>"
                byStrEVENTOInside = byStrEVENTOInside & "<vParcela>" & CPonto(Format(byTblGuiaChave.Fields("vParcela"), "0.00")) & "</vParcela>"
                byStrEVENTOInside = byStrEVENTOInside & "</infPrazo>"

                byTblGuiaChave.MoveNext()
            Loop

            byStrEVENTOInside = byStrEVENTOInside & "<infBanc>"

            ' ModoPag 0 writes the bank code and agency. Any other value writes the IPEF CNPJ from
            ' the second join, stripped to alphanumerics.
            If byTblGuia.Fields("ModoPag") = 0 Then
                byStrEVENTOInside = byStrEVENTOInside & "<codBanco>" & Trim(byTblGuia.Fields("codBanco")) & "</codBanco>"
                byStrEVENTOInside = byStrEVENTOInside & "<codAgencia>" & Trim(byTblGuia.Fields("codAgencia")) & "</codAgencia>"
            Else
                byStrEVENTOInside = byStrEVENTOInside & "<CNPJIPEF>" & System.Text.RegularExpressions.Regex.Replace(byTblGuia.Fields("CNPJIPEF").ToString, "[^a-zA-Z0-9]", "") & "</CNPJIPEF>"
            End If

            byStrEVENTOInside = byStrEVENTOInside & "</infBanc>"

            byStrEVENTOInside = byStrEVENTOInside & "</infPag>"

            byTblGuia.MoveNext()
        Loop

        ' The closing tags must mirror the opening order, innermost first: evPagtoOperMDFe, then
        ' detEvento, infEvento and eventoMDFe.
        byStrEVENTOInside = byStrEVENTOInside & "</evPagtoOperMDFe>"

        bystrEVENTO = bystrEVENTO & byStrEVENTOInside

        bystrEVENTO = bystrEVENTO & "</detEvento></infEvento></eventoMDFe>"

        ' LoadXml sits outside the Try blocks, so text that is not well-formed raises an exception
        ' to the caller instead of being reported.
        byXmlEventoDOC.LoadXml(bystrEVENTO)
        ' The inner document is loaded on its own and only validated. The document that is signed
        ' and sent is the full envelope.
        byRetXmlEventoDOC.LoadXml(byStrEVENTOInside)

        Try
            ' The signature references infEvento through its Id body. Any exception here is
            ' reported as a certificate-loading error for the branch.
            Call geraAssinaturaDigitalXMLID(byTblFilial, byXmlEventoDOC, byStringtpamb)
        Catch Exception As Exception
            Dim byExceptionMessage As String = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & Exception.Message
            ImprimeNovo(byExceptionMessage, byControle, 0, True, True, 0)
            Exit Sub
        End Try

        ' Schema file names are built from the version, so version "3.00" reads
        ' Schema\evPagtoOperMDFe_v3.00.xsd under fCommander.Caminho.
        validaXML(byRetXmlEventoDOC, fCommander.Caminho & "\Schema\evPagtoOperMDFe_v" & byTblFilial.Fields("VersaoMDFE") & ".xsd")
        validaXML(byXmlEventoDOC, fCommander.Caminho & "\Schema\eventoMDFe_v" & byTblFilial.Fields("VersaoMDFE") & ".xsd")

        Dim byCabUTF8 As String = ""

        ' LinkWebService fills byCabUTF8 with the service URL. A False result leaves the method
        ' without any message.
        If LinkWebService(MDFe_TipoLink.MDFeRecepcaoEvento, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteMDFe"), byTblFilial.Fields("VersaoMDFE"), byCabUTF8, 0) = False Then Exit Sub
        byWS.Url = byCabUTF8 'definir No webservice a Url completa

        Try
            byCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"),
                                                byTblFilial.Fields("Certificado"),
                                                byTblFilial.Fields("CertificadoSenha"),
                                                byTblFilial.Fields("CertificadoA3"),
                                                byTblFilial.Fields("CertificadoA3Senha"))
            ' Expired certificates are reported with their expiry date, and the event is not sent.
            If byCertificado.NotAfter < Now Then
                ImprimeNovo("CERTIFICADO VENCEU EM [" & byCertificado.NotAfter.ToString & "].", byControle, 0, True, True, 0)
                Exit Sub
            End If
        Catch Exception As Exception
            ImprimeNovo("Erro ao ler Certificado. Solicitando Encerramento da nota ref. Chave [" & byChave & "]", byControle, 0, True, True, 0)
            Exit Sub
        End Try

        Try

            '----- preenchimento com informacoes do byCabecalho
            byCabecalho.versaoDados = byTblFilial.Fields("VersaoMDFE")
            ' The message header carries the layout version and the IBGE state code of the branch.
            byCabecalho.cUF = byTblFilial.Fields("CodigoIBGE")
            '-----
            byWS.mdfeCabecMsgValue = byCabecalho
            byWS.ClientCertificates.Add(byCertificado) 'ADICIONANDO CERTIFICADOS AO WEBSERVICE

            ' The signed envelope is sent, and the service's reply element is what the rest of the
            ' method reads.
            byRetEventoFinal = byWS.mdfeRecepcaoEvento(byXmlEventoDOC)

            byRetDataSet.ReadXml(System.Xml.XmlReader.Create(New System.IO.StringReader(byRetEventoFinal.OuterXml)))

            bytblMDFE2.Add("", Nothing, Recordset.TP.Padrao)
            ' The response and the signed request are both stored before cStat is checked, so they
            ' are kept whether or not the event was accepted.
            bytblMDFE2.Add("retPagMDFE", byRetEventoFinal.OuterXml, Recordset.TP.Memo)
            bytblMDFE2.Add("pagMDFE", byXmlEventoDOC.OuterXml, Recordset.TP.Memo)

            fCommander.AtribuirDataOperador(bytblMDFE2)

            ' The stored XML goes to CTE..MDFE, while the payment status is written to
            ' MovimentoMDFE further down.
            dbMDFE.Execute("UPDATE CTE..MDFE " & bytblMDFE2.Update(False) & " WHERE Controle = " & byControle)

            byRetDataSet.ReadXml(System.Xml.XmlReader.Create(New System.IO.StringReader(byRetEventoFinal.OuterXml)))

            'CASO TENHA ENCONTRADO RETORNO COM SUCESSO
            If byRetDataSet.Tables("infEvento").Rows(0)("cStat") = 135 Then

                ' The current MensagemErro is read so that the new status line can be placed above
                ' the previous text instead of replacing it.
                byTblGuia.Open("SELECT Controle, Mensagemerro FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE, True, 0, 10, 0, "")

                If Not byTblGuia.EOF Then

                    bytblMDFE2.Add("", Nothing, Recordset.TP.Padrao)
                    ' The result reads as "cStat - xMotivo", followed by a blank line and then the
                    ' earlier message.
                    bytblMDFE2.Add("MensagemErro", byRetDataSet.Tables("infEvento").Rows(0)("cStat") & " - " & byRetDataSet.Tables("infEvento").Rows(0)("xMotivo") & vbCrLf & vbCrLf & byTblGuia.Fields("MensagemErro"), Recordset.TP.Memo)
                    ' Status 3 removes the movement from the StatusPagamento = 1 query in
                    ' PagamentoMDFE, so the payment is not sent again.
                    bytblMDFE2.Add("StatusPagamento", 3, Recordset.TP.Padrao)
                    bytblMDFE2.Add("ProtocoloPagamento", byRetDataSet.Tables("infEvento").Rows(0)("nProt"), Recordset.TP.Padrao)
                    bytblMDFE2.Add("DataReciboPagamento", byRetDataSet.Tables("infEvento").Rows(0)("dhRegEvento"), Recordset.TP.Data)

                    fCommander.AtribuirDataOperador(bytblMDFE2)

                    dbMDFE.Execute("UPDATE MovimentoMDFE " & bytblMDFE2.Update(False) & " WHERE Controle = '" & byControle & "'")

                    ' The success message passes 0 and False flags, unlike the error calls, which
                    ' pass byControle and True.
                    ImprimeNovo("Pagamento ref. Chave : [" & byRetDataSet.Tables("infEvento").Rows(0)("chMDFe") & "] OK. " & byRetDataSet.Tables("infEvento").Rows(0)("cStat") & " - " & byRetDataSet.Tables("infEvento").Rows(0)("xMotivo"), 0, 0, False, False, 0)
                End If

            Else
                'ENCONTROU ERRO NO ENVIO E VAI CRIAR UMA OCORRENCIA PARA O ERRO 
                ImprimeNovo("Erro pagamento chave: [" & byChave & "]. Erro: " & byRetDataSet.Tables("infEvento").Rows(0)("cStat") & " - " & byRetDataSet.Tables("infEvento").Rows(0)("xMotivo"), byControle, 0, True, True, 0)
            End If

        Catch exception As Exception
            ' Covers header setup, the call, response parsing and the database updates. Missing
            ' response tables or fields also end up here.
            ImprimeNovo("Erro ao tentar receber retorno do envio do pagamento. Chave: [" & byChave & "]. Erro: " & exception.Message, byControle, 0, True, True, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Each inclusion event with Status = 1 is joined through its key table to the movements of
    ''' this branch. The GROUP BY removes duplicate rows produced by that join, while an event
    ''' linked to two different MDF-e still yields two rows.
    ''' </summary>
    Public Sub InclusaoDFe(ByVal byTblFilial As Recordset)
        Dim TblEventoIncluirDFe As New Recordset
        Dim byQuery As String

        byQuery = "SELECT ManifestoMDFEEventoIncluirDFe.Controle, ManifestoMDFEEventoIncluirDFe.Sequencia, MovimentoMDFE.Chave, MovimentoMDFE.Protocolo"
        byQuery = byQuery & " FROM ManifestoMDFEEventoIncluirDFe"
        byQuery = byQuery & " INNER JOIN ManifestoMDFEEventoIncluirDFeChave ON ManifestoMDFEEventoIncluirDFe.Controle = ManifestoMDFEEventoIncluirDFeChave.IncluirDFeControle"
        byQuery = byQuery & " INNER JOIN MovimentoMDFE ON ManifestoMDFEEventoIncluirDFeChave.ControleMDFE = MovimentoMDFE.Controle"
        byQuery = byQuery & " WHERE ManifestoMDFEEventoIncluirDFe.Status = 1"

        byQuery = byQuery & " AND MovimentoMDFE.FilialMDFE  = " & byTblFilial.Fields("Codigo")

        byQuery = byQuery & " GROUP BY ManifestoMDFEEventoIncluirDFe.Controle, ManifestoMDFEEventoIncluirDFe.Sequencia, MovimentoMDFE.Chave, MovimentoMDFE.Protocolo"

        TblEventoIncluirDFe.Open(byQuery, dbMDFE, True, 0, 10, 0, "")

        If Not TblEventoIncluirDFe.EOF Then

            Do Until TblEventoIncluirDFe.EOF

                fProcessandoEvento = ProcessandoEvento.InclusaoDFe
                fControle = TblEventoIncluirDFe.Fields("Controle")
                ' The recordset itself is passed, positioned on the current row, instead of
                ' individual field values.
                InclusaoDFeEvento(byTblFilial, TblEventoIncluirDFe)

                TblEventoIncluirDFe.MoveNext()
            Loop
        End If

    End Sub

#End Region


End Class
