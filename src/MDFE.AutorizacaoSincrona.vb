' Sends an MDF-e XML to the synchronous reception web service and records the reply in the MDFE
' and MovimentoMDFE tables. MDFeAutorizacaoSincrono gets the service URL for
' MDFe_TipoLink.MDFeRecepcaoSinc and attaches the certificate read from byTblFilial. It sends the
' XML gzip-compressed and Base64-encoded, stores the raw reply, then branches on the reply's
' cStat. Each branch fills rsMovimentoMDFE with columns, stamps them through
' fCommander.AtribuirDataOperador and turns them into an UPDATE, sometimes followed by repository
' and averbação helpers. Option Compare Text makes string comparisons in this file
' case-insensitive, including the "110111" and empty-string checks below.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports System.Text
Imports CentralDranolix.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class MDFE

   ''' <summary>
   ''' Values are numbered implicitly from 0, so MDFeRecepcaoSinc is 6; the value is what
   ''' LinkWebService receives when choosing a URL.
   ''' </summary>
   Enum MDFe_TipoLink
      MDFeRecepcao
      MDFeRetRecepcao
      MDFeRecepcaoEvento
      MDFeConsulta
      MDFeStatusServico
      MDFeConsNaoEnc
      MDFeRecepcaoSinc
   End Enum

#Region " Declarações "

   ''' <summary>
   ''' Implicitly numbered from 0, so Status is 4, ConsultaNaoEncerrados 5 and InclusaoDFe 6.
   ''' </summary>
   Enum ProcessandoEvento
      MDFE
      Cancelamento
      Encerramento
      Pagamento
      Status
      ''' <summary>
      ''' Its own value, so that Processa can tell its errors from Status ones; InclusaoDFe follows.
      ''' </summary>
      ConsultaNaoEncerrados
      InclusaoDFe
   End Enum

#End Region

   ''' <summary>
   ''' The parameters are untyped and late-bound, read by column name. byXML is the MDF-e XML text
   ''' to send. If LinkWebService returns False the method does nothing. Errors are reported through
   ''' ImprimeNovo with the record's Controle rather than thrown.
   ''' </summary>
   Private Sub MDFeAutorizacaoSincrono(ByVal byTblFilial, ByVal byTblMDFe, ByVal byXML)

      Dim X509Certificate2 As New System.Security.Cryptography.X509Certificates.X509Certificate2
      Dim xmlnodeRet As XmlElement
      Dim idRet As Integer
      Dim dsRet As New DataSet
      Dim rsMensagemErro As New Recordset
      Dim rsMovimentoMDFE As New Recordset

      Dim byData As Byte()
      Dim jsonString As String

      Dim objNFSinc As New MDFeRecepcaoSinc.MDFeRecepcaoSinc
      Dim cabecalho As New MDFeConsulta.mdfeCabecMsg

      cabecalho.versaoDados = byTblFilial("VersaoMDFE")
      cabecalho.cUF = byTblFilial("CodigoIBGE")

      Dim strUrl As String = ""
      ' strUrl is filled by LinkWebService from the UF, environment and version of the branch row.
      If Me.LinkWebService(MDFe_TipoLink.MDFeRecepcaoSinc, byTblFilial("UF"), byTblFilial("AmbienteMDFe"), byTblFilial("VersaoMDFE"), strUrl, 0) Then

         objNFSinc.Url = strUrl
         Dim strMensagem As String
         Try
            X509Certificate2 = Me.ObterCertificado(byTblFilial("CertificadoBase64"), byTblFilial("Certificado"), byTblFilial("CertificadoSenha"), byTblFilial("CertificadoA3"), byTblFilial("CertificadoA3Senha"))
            ' NotAfter is compared with local Now, so a certificate expiring later today still
            ' passes. Both this check and a load failure exit before any web call is made.
            If X509Certificate2.NotAfter < Now() Then
               strMensagem = "CERTIFICADO VENCEU EM [" & X509Certificate2.NotAfter.ToString & "]."
               ImprimeNovo(strMensagem, byTblMDFe("Controle"), , True, True)
               Exit Sub
            End If
         Catch ex As Exception
            strMensagem = "Erro ao ler Certificado. Verificando Situação da MDFE chave: [" & byTblMDFe("Chave") & "]"
            ImprimeNovo(strMensagem, byTblMDFe("Controle"), , True, True)
            Exit Sub
         End Try


         objNFSinc.ClientCertificates.Add(X509Certificate2)

         Try

            ' The web method takes the XML as UTF-8 bytes, gzip-compressed and then
            ' Base64-encoded.
            byData = System.Text.UTF8Encoding.UTF8.GetBytes(byXML)

            Using outStream As New System.IO.MemoryStream()
               ' leaveOpen is True so that disposing the GZipStream at End Using, which writes the
               ' gzip trailer, leaves outStream readable for ToArray. Reading it earlier would
               ' give an incomplete archive.
               Using zipStream As New System.IO.Compression.GZipStream(outStream, System.IO.Compression.CompressionMode.Compress, True)
                  zipStream.Write(byData, 0, byData.Length)
               End Using
               jsonString = Convert.ToBase64String(outStream.ToArray())
            End Using

            xmlnodeRet = objNFSinc.mdfeRecepcao(jsonString)
            ' The raw reply is saved to MDFE in both return columns before any parsing, so it is
            ' kept even if a branch below fails.
            rsMovimentoMDFE.Add("")
            rsMovimentoMDFE.Add("retConsSitMDFe", xmlnodeRet.OuterXml, 2)
            rsMovimentoMDFE.Add("retConsReciMDFe", xmlnodeRet.OuterXml, 2)

            fCommander.AtribuirDataOperador(rsMovimentoMDFE)

            dbMDFE.Execute("UPDATE CTE..MDFE " & rsMovimentoMDFE.Update & " FROM CTE..MDFE AS MDFE WHERE MDFe.Controle = " & byTblMDFe("Controle"))

            dsRet.ReadXml(XmlReader.Create(New StringReader(xmlnodeRet.OuterXml)))

            ' idRet is still 0 here, so the first retMDFe row decides the branch. CLng makes the
            ' match numeric.
            Select Case CLng(dsRet.Tables("retMDFe").Rows(idRet).Item("cStat"))
               Case 100, 110
                  'MDFe AUTORIZADA
                  rsMensagemErro.Open("SELECT Controle, MensagemErro FROM MovimentoMDFE WHERE Chave = '" & Replace(dsRet.Tables("infProt").Rows(idRet).Item("chMDFe").ToString(), "'", "''") & "'", dbMDFE)

                  ' When no MovimentoMDFE row has the returned key, the authorization is not
                  ' written and nothing is logged.
                  If Not rsMensagemErro.EOF Then

                     rsMovimentoMDFE.Add("")
                     ' The new message is "cStat - xMotivo" followed by a blank line and the
                     ' previous MensagemErro, so the history accumulates newest first.
                     rsMovimentoMDFE.Add("MensagemErro", dsRet.Tables("retMDFe").Rows(idRet).Item("cStat") & " - " & dsRet.Tables("retMDFe").Rows(idRet).Item("xMotivo") & vbNewLine & vbNewLine & rsMensagemErro("MensagemErro"), 2)
                     rsMovimentoMDFE.Add("Status", 3)
                     rsMovimentoMDFE.Add("DAMDFE", 1)
                     rsMovimentoMDFE.Add("Protocolo", dsRet.Tables("infProt").Rows(idRet).Item("nProt"))
                     rsMovimentoMDFE.Add("DataProtocolo", dsRet.Tables("infProt").Rows(0).Item("dhRecbto"), 3)
                     fCommander.AtribuirDataOperador(rsMovimentoMDFE)
                     dbMDFE.Execute("UPDATE MovimentoMDFE " & rsMovimentoMDFE.Update & " WHERE Chave = '" & Replace(dsRet.Tables("infProt").Rows(idRet).Item("chMDFe").ToString(), "'", "''") & "'")
                     Me.GravaMDFERepositorioClienteChave(dsRet.Tables("infProt").Rows(idRet).Item("chMDFe"))
                     Me.GravaAverbacao(byTblFilial, rsMensagemErro("Controle"))
                     ' After the row is marked authorized (Status 3), the key is stored in the
                     ' repository, averbação is recorded for the movement's Controle, and the
                     ' branch is switched back to normal emission.
                     Me.AlterarParaEmissaoNormal(byTblFilial)
                     strMensagem = " Nota ref. Chave : [" & dsRet.Tables("infProt").Rows(idRet).Item("chMDFe") & "] OK. " & dsRet.Tables("retMDFe").Rows(idRet).Item("cStat") & " - " & dsRet.Tables("retMDFe").Rows(idRet).Item("xMotivo")
                     ImprimeNovo(strMensagem, 0, 0, False, False)
                  End If

               Case 101
                  'MDFe CANCELADA
                  Dim nodeProcEvento As XmlNodeList
                  Dim nodeRetEvento As XmlNodeList
                  Dim nodeEvento As XmlNodeList
                  Dim nodeProc As XmlElement
                  Dim dsEventoMDFe As New DataSet
                  Dim dsRetEventoMDFe As New DataSet
                  nodeProcEvento = xmlnodeRet.GetElementsByTagName("procEventoMDFe")

                  ' A cancelled reply can carry several event wrappers. Each one is parsed on its
                  ' own into the two reused DataSets, which Reset clears between iterations.
                  If nodeProcEvento.Count > 0 Then
                     ' idRet is reused as the loop index.
                     For idRet = 0 To nodeProcEvento.Count - 1

                        nodeProc = nodeProcEvento.Item(idRet)
                        nodeEvento = nodeProc.GetElementsByTagName("eventoMDFe")
                        nodeRetEvento = nodeProc.GetElementsByTagName("retEventoMDFe")

                        dsEventoMDFe.Reset()
                        dsEventoMDFe.ReadXml(New StringReader(nodeEvento.Item(0).OuterXml))

                        dsRetEventoMDFe.Reset()
                        dsRetEventoMDFe.ReadXml(New StringReader(nodeRetEvento.Item(0).OuterXml))

                        ' Only an event of this type whose return has cStat 135 is applied. Other
                        ' events in the list are skipped silently.
                        If dsEventoMDFe.Tables("infEvento").Rows(0).Item("tpEvento") = "110111" And dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("cStat") = 135 Then
                           rsMensagemErro.Open("SELECT Controle, MensagemErro FROM MovimentoMDFE WHERE Chave = '" & Replace(dsEventoMDFe.Tables("infEvento").Rows(0).Item("chMDFe").ToString(), "'", "''") & "'", dbMDFE)
                           If Not rsMensagemErro.EOF Then
                              rsMovimentoMDFE.Add("")
                              rsMovimentoMDFE.Add("MensagemErro", dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & rsMensagemErro("MensagemErro"), 2)
                              ' Status 4 with StatusCancelar 3 marks the cancellation. The event
                              ' row is written to MovimentoMDFE, and the whole procEventoMDFe XML
                              ' is then written to MDFE in a second update.
                              rsMovimentoMDFE.Add("Status", 4)
                              rsMovimentoMDFE.Add("StatusCancelar", 3)
                              rsMovimentoMDFE.Add("DAMDFE", 1)
                              rsMovimentoMDFE.Add("ProtocoloCancelar", dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("nProt"))
                              rsMovimentoMDFE.Add("DataReciboCancelar", dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("dhRegEvento"), 3)
                              fCommander.AtribuirDataOperador(rsMovimentoMDFE)
                              dbMDFE.Execute("UPDATE MovimentoMDFE " & rsMovimentoMDFE.Update & " WHERE Controle = '" & byTblMDFe("Controle") & "'")
                              ' The third argument True selects the cancellation form of
                              ' GravaAverbacao.
                              Me.GravaAverbacao(byTblFilial, rsMensagemErro("Controle"), True)
                              rsMovimentoMDFE.Add("")
                              rsMovimentoMDFE.Add("XMLDistribuicaoCancelamento", nodeProc.OuterXml, 2)
                              fCommander.AtribuirDataOperador(rsMovimentoMDFE)
                              dbMDFE.Execute("UPDATE CTE.dbo.MDFE " & rsMovimentoMDFE.Update & " WHERE Controle =" & byTblMDFe("Controle"))
                              Me.GravaMDFERepositorioControle(byTblMDFe("Controle"), byTblFilial("Codigo"))
                              strMensagem = " Nota ref. Chave : [" & dsEventoMDFe.Tables("infEvento").Rows(0).Item("chMDFe") & "] OK. " & dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("xMotivo")
                              ImprimeNovo(strMensagem, 0, 0, False, False)
                           End If
                        End If
                     Next
                  End If

               Case 132
                  'MDFe ENCERRAMENTO
                  rsMensagemErro.Open("SELECT Controle, MensagemErro FROM MovimentoMDFE WHERE Controle = " & byTblMDFe("Controle"), dbMDFE)
                  Dim strProtocolo As String = ""
                  Dim strDataReciboEncerrar As String = ""

                  ' Either value may be missing from evEncMDFe. The empty Catch leaves the string
                  ' empty so that the retEventoMDFe fallback below supplies it.
                  Try
                     strProtocolo = dsRet.Tables("evEncMDFe").Rows(idRet).Item("nProt")
                  Catch ex As Exception

                  End Try

                  Try
                     strDataReciboEncerrar = dsRet.Tables("evEncMDFe").Rows(0).Item("dtEnc")
                  Catch ex As Exception

                  End Try

                  Dim dsRetEventoMDFe As New DataSet
                  dsRetEventoMDFe.Reset()
                  ' If the reply has no retEventoMDFe element, Item(0) is Nothing and the
                  ' resulting exception goes to the outer Catch. No closing is then recorded.
                  dsRetEventoMDFe.ReadXml(XmlReader.Create(New StringReader(xmlnodeRet.GetElementsByTagName("retEventoMDFe").Item(0).OuterXml)))

                  If strProtocolo = "" Then strProtocolo = dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("nProt")
                  If strDataReciboEncerrar = "" Then strDataReciboEncerrar = dsRetEventoMDFe.Tables("infEvento").Rows(0).Item("dhRegEvento")

                  rsMovimentoMDFE.Add("")
                  rsMovimentoMDFE.Add("MensagemErro", dsRet.Tables("retMDFe").Rows(idRet).Item("cStat") & " - " & dsRet.Tables("retMDFe").Rows(idRet).Item("xMotivo") & vbNewLine & vbNewLine & rsMensagemErro("MensagemErro"), 2)
                  rsMovimentoMDFE.Add("Status", 4)
                  ' Status 4 with StatusEncerrar 4 marks the closing. The fourth argument True
                  ' selects the closing form of GravaAverbacao.
                  rsMovimentoMDFE.Add("StatusEncerrar", 4)
                  rsMovimentoMDFE.Add("ProtocoloEncerrar", strProtocolo)
                  rsMovimentoMDFE.Add("DataReciboEncerrar", strDataReciboEncerrar, 3)

                  fCommander.AtribuirDataOperador(rsMovimentoMDFE)
                  dbMDFE.Execute("UPDATE MovimentoMDFE " & rsMovimentoMDFE.Update & " WHERE Controle = " & byTblMDFe("Controle"))
                  Me.GravaAverbacao(byTblFilial, rsMensagemErro("Controle"), , True)


               Case 204
                  'MDFe JÁ AUTORIZADA
                  rsMovimentoMDFE.Clear()
                  rsMovimentoMDFE.Add("STATUS", 5)
                  rsMovimentoMDFE.Add("STATUSCancelar", 0)
                  fCommander.AtribuirDataOperador(rsMovimentoMDFE)
                  dbMDFE.Execute("update MovimentoMDFE " & rsMovimentoMDFE.Update & " WHERE Controle = " & byTblMDFe("Controle"))

               Case Else

                  ' Any other cStat is only logged as an error against the record; no table is
                  ' updated.
                  strMensagem = dsRet.Tables("retMDFe").Rows(0).Item("cStat") & " - " & dsRet.Tables("retMDFe").Rows(0).Item("xMotivo")
                  ImprimeNovo(strMensagem, byTblMDFe("Controle"), , True, True)

            End Select

            ' The parsed reply is saved as <Chave>-sit.xml under CTERepositorioTemp. A failure in
            ' any branch skips this, because execution jumps to the Catch.
            dsRet.WriteXml(fCommander.Caminho & "\CTERepositorioTemp\" & byTblMDFe("Chave") & "-sit.xml")

         Catch ex As Exception

            strMensagem = "Erro ao tentar receber retorno da consulta da MDFE chave: [" & byTblMDFe("Chave") & "]. Erro: " & ex.Message
            Me.ImprimeNovo(strMensagem, byTblMDFe("Controle"), , True, True)
            ' When TpEmissao is 2 (a null counts as 0), DAMDFE is still set to 1 after a failed
            ' call.
            If fCommander.ValNull(byTblMDFe("TpEmissao"), 0) = 2 Then
               rsMovimentoMDFE.Add("")
               rsMovimentoMDFE.Add("DAMDFE", 1)
               fCommander.AtribuirDataOperador(rsMovimentoMDFE)
               dbMDFE.Execute("UPDATE MovimentoMDFE " & rsMovimentoMDFE.Update & " WHERE Controle = " & byTblMDFe("Controle"))
            End If


         End Try

      End If

   End Sub

End Class
