' Sends MDF-e cancellation events to the event reception web service, and runs pending closures
' (encerramento) for one branch. CancelarWEBMDFEEvento builds the event XML from the branch record
' and signs it. It saves a copy, resolves the endpoint, loads and checks the certificate, then
' sends. It stores the request and response on the MDFE row, and on status 135 it updates
' MovimentoMDFE, averbação, the distribution XML and the repository. Errors go to ImprimeNovo and
' end the method without throwing; only LoadXml can throw to the caller. EncerrarMDFE loops over
' flagged rows, setting the class fields fProcessandoEvento and fControle before each
' EncerrarWEBMDFEEvento call.
Option Compare Text

Imports System.Xml
Imports System.Xml.Schema
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.X509Certificates
Imports CentralDranolix.Net.Recordset
Imports CentralDranolix.Net
Imports System.Data.SqlClient
Imports VeldaTia.Net.cteConsultaProtocolo4
Imports VeldaTia.Net.cteDistribuicaoDFe
Imports VeldaTia.Net.cteStatusServico4
Imports System.Data
Imports System.Windows.Forms

Partial Public Class MDFE

#Region "EVENTOS"
    ''' <summary>
    ''' Builds, signs, sends and records one cancellation event for a manifest; byDataHoraCancelar
    ''' must parse as a date, and byProtocolo and byMotivo go into nProt and xJust.
    ''' </summary>
    Public Sub CancelarWEBMDFEEvento(byProtocolo As Double, byChave As String, byControle As Double, byMotivo As String, byTblFilial As Recordset, byHorarioVerao As Byte, byDataHoraCancelar As String)
        Dim Certificado As System.Security.Cryptography.X509Certificates.X509Certificate2 = New System.Security.Cryptography.X509Certificates.X509Certificate2()
        Dim retCancMDFe As Xml.XmlElement
        Dim dsRetorno As New DataSet
        Dim XMLCancelamento As New System.Xml.XmlDocument
        Dim tblMovimento As New Recordset
        Dim SERVICEEvento As New mdfeRecepcaoEvento.MDFeRecepcaoEvento()
        Dim mdfeCabecMsg As New mdfeRecepcaoEvento.mdfeCabecMsg
        ' Event type code used twice, as the prefix of the Id and as the tpEvento element, paired
        ' with descEvento "Cancelamento".
        Dim tpEvento As String = "110111"
        ' The sequence is fixed at 1, so Format(nSeqEvento, "00") yields "01" in the Id while the
        ' nSeqEvento element receives the plain "1".
        Dim nSeqEvento As Byte = CByte("01")
        Dim Id As String
        Dim cXML As String
        Dim versaoEvento As String = byTblFilial.Fields("VersaoMDFE")
        Dim descEvento As String = "Cancelamento"
        Dim dhEvento As String
        Dim XMLDistribuicaoMDFe As String = ""
        Dim tblRetorno As New Recordset
        ' Time zone offset suffix from the branch's HorarioVerao and FusoHorario fields, with "**"
        ' and "" used when those are null; only the non-1.00 layouts append it to dhEvento.
        dhEvento = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))
        Dim cMensageErro As String

        ' Guard runs before any XML is built, so an unparseable date reports against byControle
        ' and nothing is signed, saved or sent.
        If Not IsDate(byDataHoraCancelar) Then
            cMensageErro = "ERRO: DATA DO CANCELAMENTO NÃO INFORMADO! Atualizar MDFEImpressao.dll"
            ImprimeNovo(cMensageErro, byControle, 0, True, True, 0)
            Exit Sub
        End If

        ' For a key K the Id is "110111" & K & "01"; the infEvento attribute prefixes it with
        ' "ID", and the same Id is passed to the signing call.
        Id = tpEvento & byChave & Format(nSeqEvento, "00")
        ' Escaping turns characters such as < and & into entities so free-text justification
        ' cannot break LoadXml.
        byMotivo = System.Security.SecurityElement.Escape(byMotivo)

        ' Three layouts: version 1.00 sends CNPJ and a dhEvento without offset; otherwise
        ' TipoDocumento 2 sends a CPF element, and anything else sends CNPJ, both with the offset.
        ' Option Compare Text makes the "1.00" comparison textual and case-insensitive.
        If byTblFilial.Fields("VersaoMDFE") = "1.00" Then 'se a versão o arquivo XML muda
            ' Values are concatenated directly; only the justification is escaped beforehand.
            ' LoadXml is outside any Try, so malformed XML propagates to the caller.
            cXML = "<eventoMDFe versao=" & Chr(34) & versaoEvento & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/mdfe" & Chr(34) & "><infEvento Id=" & Chr(34) & "ID" & Id & Chr(34) & "><cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>" &
                                         "<tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb>" &
                                         "<CNPJ>" & Regex.Replace(byTblFilial.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "") & "</CNPJ>" &
                                         "<chMDFe>" & byChave & "</chMDFe>" &
                                         "<dhEvento>" & Format(CType(byDataHoraCancelar, Date), "yyyy-MM-ddTHH:mm:ss") & "</dhEvento>" &
                                         "<tpEvento>" & tpEvento & "</tpEvento>" &
                                         "<nSeqEvento>" & nSeqEvento & "</nSeqEvento>" &
                                         "<detEvento versaoEvento=" & Chr(34) & versaoEvento & Chr(34) & ">" &
                                         "<evCancMDFe>" &
                                         "<descEvento>" & descEvento & "</descEvento>" &
                                         "<nProt>" & byProtocolo & "</nProt>" &
                                         "<xJust>" & byMotivo & "</xJust>" &
                                         "</evCancMDFe>" &
                                         "</detEvento>" &
                                         "</infEvento></eventoMDFe>"
        ElseIf byTblFilial.Fields("TipoDocumento") = 2 Then
            ' CPF layout; digits come from fCommander.SoNumeros rather than the regex used for
            ' CNPJ.
            cXML = "<eventoMDFe versao=" & Chr(34) & versaoEvento & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/mdfe" & Chr(34) & "><infEvento Id=" & Chr(34) & "ID" & Id & Chr(34) & "><cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>" &
                                         "<tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb>" &
                                         "<CPF>" & fCommander.SoNumeros(byTblFilial.Fields("Documento"), "") & "</CPF>" &
                                         "<chMDFe>" & byChave & "</chMDFe>" &
                                         "<dhEvento>" & Format(CType(byDataHoraCancelar, Date), "yyyy-MM-ddTHH:mm:ss") & dhEvento & "</dhEvento>" &
                                         "<tpEvento>" & tpEvento & "</tpEvento>" &
                                         "<nSeqEvento>" & nSeqEvento & "</nSeqEvento>" &
                                         "<detEvento versaoEvento=" & Chr(34) & versaoEvento & Chr(34) & ">" &
                                         "<evCancMDFe>" &
                                         "<descEvento>" & descEvento & "</descEvento>" &
                                         "<nProt>" & byProtocolo & "</nProt>" &
                                         "<xJust>" & byMotivo & "</xJust>" &
                                         "</evCancMDFe>" &
                                         "</detEvento>" &
                                         "</infEvento></eventoMDFe>"
        Else
            ' Default CNPJ layout; the regex strips every non-alphanumeric character, e.g.
            ' "12.345.678/0001-90" becomes "12345678000190".
            cXML = "<eventoMDFe versao=" & Chr(34) & versaoEvento & Chr(34) & " xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/mdfe" & Chr(34) & "><infEvento Id=" & Chr(34) & "ID" & Id & Chr(34) & "><cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao>" &
                                         "<tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb>" &
                                         "<CNPJ>" & Regex.Replace(byTblFilial.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "") & "</CNPJ>" &
                                         "<chMDFe>" & byChave & "</chMDFe>" &
                                         "<dhEvento>" & Format(CType(byDataHoraCancelar, Date), "yyyy-MM-ddTHH:mm:ss") & dhEvento & "</dhEvento>" &
                                         "<tpEvento>" & tpEvento & "</tpEvento>" &
                                         "<nSeqEvento>" & nSeqEvento & "</nSeqEvento>" &
                                         "<detEvento versaoEvento=" & Chr(34) & versaoEvento & Chr(34) & ">" &
                                         "<evCancMDFe>" &
                                         "<descEvento>" & descEvento & "</descEvento>" &
                                         "<nProt>" & byProtocolo & "</nProt>" &
                                         "<xJust>" & byMotivo & "</xJust>" &
                                         "</evCancMDFe>" &
                                         "</detEvento>" &
                                         "</infEvento></eventoMDFe>"
        End If

        'Passando a string com o XML para o documento:
        XMLCancelamento.LoadXml(cXML)
        ' Any signing exception is reported as a certificate load failure for the branch code, and
        ' the method exits before the request file is written.
        Try
            geraAssinaturaDigitalXMLID(byTblFilial, XMLCancelamento, Id)
        Catch ex As Exception
            cMensageErro = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message
            ImprimeNovo(cMensageErro, byControle, 0, True, True, 0)
            Exit Sub
        End Try

        'Salvando o arquivo:
        XMLCancelamento.Save(fCommander.Caminho & "\CTERepositorioTemp\" & byChave & "-ped-can.xml")

        ' The signed request was saved as "<key>-ped-can.xml" before this lookup, so it stays on
        ' disk even if the endpoint or certificate steps fail. LinkWebService is expected to set
        ' urlWebService; on False the method exits with no message of its own.
        Dim urlWebService As String = ""

        If Not LinkWebService(MDFe_TipoLink.MDFeRecepcaoEvento, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteMDFe"), byTblFilial.Fields("VersaoMDFE"), urlWebService, 0) Then
            Exit Sub
        Else
            SERVICEEvento.Url = urlWebService
        End If

        Try
            Certificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            ' Expiry is compared with the local clock; an expired certificate stops the send and
            ' reports the NotAfter date.
            If Certificado.NotAfter < Now Then
                cMensageErro = "CERTIFICADO VENCEU EM [" & Certificado.NotAfter.ToString & "]."
                ImprimeNovo(cMensageErro, byControle, 0, True, True, 0)
                Exit Sub
            End If
        Catch ex As Exception
            ' Any exception while obtaining the certificate ends here with a fixed message naming
            ' the key; the exception text is not included.
            cMensageErro = "Erro ao ler Certificado. Solicitando Cancelamento da nota ref. Chave [" & byChave & "]"
            ImprimeNovo(cMensageErro, byControle, 0, True, True, 0)
            Exit Sub
        End Try

        Try
            ' Header carries the layout version and the UF IBGE code, and the certificate is
            ' attached to the client so the request goes out with it.
            mdfeCabecMsg.versaoDados = byTblFilial.Fields("VersaoMDFE")
            mdfeCabecMsg.cUF = byTblFilial.Fields("CodigoIBGE")
            SERVICEEvento.mdfeCabecMsgValue = mdfeCabecMsg
            SERVICEEvento.ClientCertificates.Add(Certificado)
            retCancMDFe = SERVICEEvento.mdfeRecepcaoEvento(XMLCancelamento)

            ' The response element is parsed into a DataSet so its infEvento table can be read by
            ' column name in the status checks below.
            dsRetorno.ReadXml(XmlReader.Create(New System.IO.StringReader(retCancMDFe.OuterXml)))
            ' Each batch of fields starts with an Add of an empty name and Nothing, a pattern
            ' repeated before every later UPDATE.
            tblMovimento.Add("", Nothing, Recordset.TP.Numero)
            tblMovimento.Add("retCancMDFe", retCancMDFe.OuterXml, Recordset.TP.Texto)
            tblMovimento.Add("cancMDFe", XMLCancelamento.OuterXml, Recordset.TP.Texto)
            fCommander.AtribuirDataOperador(tblMovimento)

            ' Request and response XML are written to CTE..MDFE for every returned status, before
            ' cStat is examined.
            dbMDFE.Execute("UPDATE CTE..MDFE " & tblMovimento.Update(False) & " WHERE Controle = " & byControle)

            ' Only status 135 leads to the movement updates; rows are read from the first
            ' infEvento row.
            If dsRetorno.Tables("infEvento").Rows(0).Item("cStat") = 135 Then
                ' The existing MensagemErro is reread so the new status line is placed ahead of
                ' it, separated by a blank line.
                tblRetorno.Open("SELECT Controle, Mensagemerro FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE, True, 0, 10, 0, "")
                If Not tblRetorno.EOF Then

                    tblMovimento.Add("", Nothing, Recordset.TP.Numero)
                    tblMovimento.Add("MensagemErro", dsRetorno.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsRetorno.Tables("infEvento").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & tblRetorno.Fields("MensagemErro"), Recordset.TP.Texto)
                    ' StatusCancelar and DAMDFE are set alongside the returned nProt and
                    ' dhRegEvento from the response.
                    tblMovimento.Add("StatusCancelar", 4, Recordset.TP.Numero)
                    tblMovimento.Add("DAMDFE", 1, Recordset.TP.Numero)
                    tblMovimento.Add("ProtocoloCancelar", dsRetorno.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.Numero)
                    tblMovimento.Add("DataReciboCancelar", dsRetorno.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.Data)
                    fCommander.AtribuirDataOperador(tblMovimento)
                    dbMDFE.Execute("UPDATE MovimentoMDFE " & tblMovimento.Update(False) & " WHERE Controle = '" & byControle & "'")

                    ' Averbação uses the Controle read back from MovimentoMDFE rather than
                    ' byControle.
                    GravaAverbacao(byTblFilial, CDbl(tblRetorno.Fields("Controle")), True, False)

                    tblMovimento.Add("", Nothing, Recordset.TP.Numero)
                    ' Distribution XML combines the signed request and the response and is stored
                    ' in XMLDistribuicaoCancelamento on the MDFE row.
                    XMLDistribuicaoMDFe = GerarXMLDistribuicaoCCE(XMLCancelamento.OuterXml, retCancMDFe.OuterXml, versaoEvento)

                    tblMovimento.Add("XMLDistribuicaoCancelamento", XMLDistribuicaoMDFe, Recordset.TP.Texto)
                    fCommander.AtribuirDataOperador(tblMovimento)
                    dbMDFE.Execute("UPDATE CTE.dbo.MDFE " & tblMovimento.Update(False) & " WHERE Controle =" & byControle)

                    GravaMDFERepositorioControle(byControle, byTblFilial.Fields("Codigo"))

                    ' Success message uses the key echoed in the response, not byChave.
                    cMensageErro = " Manifesto ref. Chave : [" & dsRetorno.Tables("infEvento").Rows(0).Item("chMDFe") & "] OK. " & dsRetorno.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsRetorno.Tables("infEvento").Rows(0).Item("xMotivo")

                    ' Passes 0 and False flags, unlike the error reports, which pass byControle
                    ' and True.
                    ImprimeNovo(cMensageErro, 0, 0, False, False, 0)

                End If
            ElseIf dsRetorno.Tables("infEvento").Rows(0).Item("cStat") = 573 Then
                ' Status 573 is reported like other rejections but with 5 as the last ImprimeNovo
                ' argument instead of 0.
                cMensageErro = "Erro cancelando chave: [" & byChave & "]. Erro: " & dsRetorno.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsRetorno.Tables("infEvento").Rows(0).Item("xMotivo")
                ImprimeNovo(cMensageErro, byControle, 0, True, True, 5)
            Else
                cMensageErro = "Erro cancelando chave: [" & byChave & "]. Erro: " & dsRetorno.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsRetorno.Tables("infEvento").Rows(0).Item("xMotivo")
                ImprimeNovo(cMensageErro, byControle, 0, True, True, 0)
            End If
            ' Response DataSet is written to disk for every status that reaches this point; an
            ' exception earlier in the block skips it.
            dsRetorno.WriteXml(fCommander.Caminho & "\CTERepositorioTemp\" & byChave & "-retEventoCanc.xml")
        Catch ex As Exception
            ' Catches failures from sending, parsing, the UPDATEs and downstream calls; for
            ' example, a response without an infEvento table lands here.
            cMensageErro = "Erro ao tentar receber retorno do envio de cancelamento. Chave: [" & byChave & "]. Erro: " & ex.Message
            ImprimeNovo(cMensageErro, byControle, 0, True, True, 0)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Processes every movement row of this branch whose StatusEncerrar is 1, one web service event
    ''' per row.
    ''' </summary>
    Public Sub EncerrarMDFE(byTblFilial As Recordset)
        Dim tblRetorno As New Recordset

        ' Joins Cidade and UFRegiao so each row carries the closing municipality code and the IBGE
        ' code of its state.
        tblRetorno.Open("SELECT MovimentoMDFE.Controle, Chave, Protocolo, StatusEncerrar, DataHoraEncerrar, HorarioVeraoEncerrar, " &
                                "CodigoMunicipioFol AS CodigoMunicipio, UFRegiao.CodigoIBGE AS CodigoUF " &
                                "FROM MovimentoMDFE " &
                                "INNER JOIN Cidade ON MovimentoMDFE.MunicipioEncerrar = Cidade.Codigo " &
                                "INNER JOIN UFRegiao ON Cidade.UF = UFRegiao.Estado " &
                                "WHERE StatusEncerrar = 1 AND MovimentoMDFE.FilialMDFE = " & byTblFilial.Fields("Codigo"), dbMDFE, True, 0, 10, 0, "")

        If Not tblRetorno.EOF Then
            Do Until tblRetorno.EOF
                ' Class-wide state is set per row, before the call, so the current event kind and
                ' record are available while EncerrarWEBMDFEEvento runs.
                fProcessandoEvento = ProcessandoEvento.Encerramento
                fControle = tblRetorno.Fields("Controle")
                ' A null DataHoraEncerrar is passed as an empty string, while HorarioVeraoEncerrar
                ' is passed as read.
                EncerrarWEBMDFEEvento(tblRetorno.Fields("Protocolo"), tblRetorno.Fields("Chave"), tblRetorno.Fields("Controle"), tblRetorno.Fields("CodigoMunicipio"), tblRetorno.Fields("CodigoUF"), byTblFilial, tblRetorno.Fields("HorarioVeraoEncerrar"), fCommander.ValNull(tblRetorno.Fields("DataHoraEncerrar"), ""))
                tblRetorno.MoveNext()
            Loop
        End If

    End Sub
#End Region

End Class
