' Sends a delivery-receipt event for an NF-e or CT-e to the tax web service and records the
' outcome, and separately processes receipts flagged for cancellation. The shared field
' fModeloSigla picks the document model ("NFe" or "CTe") for both the endpoint and the SQL
' filters, and CancelarComprovanteEntrega sets it before its loop. Results and errors go to the
' user through ImprimeComprovanteEntrega, keyed by the receipt Guid, while status changes are
' written straight to MovimentoComprovanteEntrega through dbGeral. Option Compare Text makes
' comparisons such as fModeloSigla = "NFe" or byVersaoEvento = "3.00" case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports CentralDranolix.Net.Recordset
Imports VeldaTia.Net.cteDistDocumentos
Imports VeldaTia.Net.CTeRecepcaoEventoV4
Imports VeldaTia.Net.DistribuicaoDF_e
Imports VeldaTia.Net.NFe4RecepcaoEventoAN

Partial Public Class ComprovanteEntregaAnt

    ''' <summary>
    ''' Signs and transmits one event XML, then parses the response. byTblFilial must be positioned
    ''' on a row that holds the certificate columns, CodigoIBGE, UF and Versao. Each failure stage
    ''' reports through ImprimeComprovanteEntrega and returns early instead of throwing.
    ''' </summary>
    Private Sub TransmiteComprovanteEntrega(ByVal byXML As XmlDocument, ByVal byChave As String, ByVal byGuid As Guid, ByVal bySequencia As Long, ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byVersaoEvento As String, ByVal byAmbiente As Byte, ByVal byControleNFeCTe As Long)

        Dim LCertificado As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim xmlResposta As Xml.XmlElement
        Dim Dt_Retorno As New DataSet
        Dim rsStatus As New CentralDranolix.Net.Recordset
        Dim cabecMsg As New cteRecepcaoEvento.cteCabecMsg()
        Dim xmlDistribuicao As String
        Dim tblMovimento As New CentralDranolix.Net.Recordset

        Dim lMsg As String
        Try


            ' The certificate is built from the filial's stored fields. Any exception here,
            ' including a bad password or missing data, is reported by Guid and ends the send.
            LCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"),
                                            byTblFilial.Fields("Certificado"),
                                            byTblFilial.Fields("CertificadoSenha"),
                                            byTblFilial.Fields("CertificadoA3"),
                                            byTblFilial.Fields("CertificadoA3Senha"))
            ' An expired certificate is caught before any network call, and the message shows its
            ' NotAfter date.
            If LCertificado.NotAfter < Now Then

                lMsg = "CERTIFICADO VENCEU EM [" + LCertificado.NotAfter.ToString + "]."
                ImprimeComprovanteEntrega(lMsg, byGuid, 0, True, True, False, 0)

                Exit Sub
            End If

        Catch ex As Exception

            lMsg = "Erro ao ler Certificado. Correção Chave:  [" + byGuid.ToString() + "]"
            ImprimeComprovanteEntrega(lMsg, byGuid, 0, True, True, False, 0)

            Exit Sub
        End Try

        ' The header carries the event version and the state IBGE code, but only the CTe 3.00
        ' client below uses it.
        cabecMsg.versaoDados = byVersaoEvento
        cabecMsg.cUF = byTblFilial.Fields("CodigoIBGE")

        Try
            Dim LURL As String
            LURL = ""

            ' NF-e events go to the national endpoint, resolved by BuscarURL4 for model 55 and the
            ' given ambiente. CT-e events resolve a per-state URL instead.
            If fModeloSigla = "NFe" Then
                Dim lServicoNFe As New NFeRecepcaoEvento4 With {
                    .Url = BuscarURL4("NACIONAL", "RecepcaoEvento", byTblFilial.Fields("Versao"), 55, byAmbiente, False, 1)
                }
                lServicoNFe.ClientCertificates.Add(LCertificado)
                xmlResposta = lServicoNFe.nfeRecepcaoEventoNF(byXML)
            Else
                ' LinkWebService fills LURL by reference. When it returns False, the method exits
                ' without a message of its own here.
                If (Not (LinkWebService(CTe_TipoLink.CTeRecepcaoEvento, byTblFilial.Fields("UF"), byAmbiente, byTblFilial.Fields("Versao"), LURL, byGuid, 1, 0))) Then
                    Exit Sub
                End If
                ' The version string chooses the client: exactly "3.00" uses the header-based
                ' client, and any other value uses the V4 client, which takes no header.
                If byVersaoEvento = "3.00" Then
                    Dim lServicoCTe3 As New cteRecepcaoEvento.CteRecepcaoEvento
                    lServicoCTe3.ClientCertificates.Add(LCertificado)
                    lServicoCTe3.Url = LURL
                    lServicoCTe3.cteCabecMsgValue = cabecMsg
                    xmlResposta = lServicoCTe3.cteRecepcaoEvento(byXML)
                Else
                    Dim lServicoCTe4 As New CTeRecepcaoEventoV4.CTeRecepcaoEventoV4 With {
                        .Url = LURL
                    }
                    lServicoCTe4.ClientCertificates.Add(LCertificado)
                    xmlResposta = lServicoCTe4.cteRecepcaoEvento(byXML)
                End If
            End If

        Catch ex As Exception

            ' Transport or SOAP errors are reported with the exception text only, with no key
            ' attached.
            lMsg = "Erro. " & ex.Message
            ImprimeComprovanteEntrega(lMsg, byGuid, 0, True, True, False, 0)
            Exit Sub

        End Try

        Try

            ' ReadXml infers tables from element names, so the response must contain an infEvento
            ' element. Only its first row is read, and a missing table or row throws into the
            ' Catch below.
            Dt_Retorno.ReadXml(System.Xml.XmlReader.Create(New IO.StringReader(xmlResposta.OuterXml)))

            ' cStat 135 or 136 counts as success. The receipt row is then updated only if it
            ' exists for this chave, sequence and origin. If it does not, nothing is stored and no
            ' message is shown.
            If Dt_Retorno.Tables("infEvento").Rows(0)("cStat") = 135 Or Dt_Retorno.Tables("infEvento").Rows(0)("cStat") = 136 Then 'SUCESSO
                ' Single quotes in the key are doubled so the literal stays valid. The same WHERE
                ' clause is reused for the UPDATE below.
                rsStatus.Open("SELECT MensagemErroEvento FROM MovimentoComprovanteEntrega WHERE ChaveEvento = " & "'" & Replace(byChave, "'", "''") & "'" & " AND SequenciaEvento = " & bySequencia & " AND Origem = '" & fModeloSigla & "'", dbGeral, True)
                If (Not rsStatus.EOF) Then

                    tblMovimento.Add()
                    ' The new status line is put before the previous message with a blank line
                    ' between them, so the history builds up. For example, a prior message "X"
                    ' becomes "135 - <xMotivo>", a blank line, then "X".
                    tblMovimento.Add("MensagemErroEvento", Dt_Retorno.Tables("infEvento").Rows(0)("cStat") & " - " & Dt_Retorno.Tables("infEvento").Rows(0)("xMotivo") & vbCrLf & vbCrLf & rsStatus.Fields("MensagemErroEvento"), CentralDranolix.Net.Recordset.TP.LargeText)
                    tblMovimento.Add("StatusEvento", 3) 'AUTORIZADA
                    tblMovimento.Add("ProtocoloEvento", Dt_Retorno.Tables("infEvento").Rows(0)("nProt"))
                    tblMovimento.Add("DataProtocoloEvento", Dt_Retorno.Tables("infEvento").Rows(0)("dhRegEvento"), CentralDranolix.Net.Recordset.TP.DateTime)
                    tblMovimento.Add("XMLResposta", xmlResposta.OuterXml, CentralDranolix.Net.Recordset.TP.LargeText)
                    ' The distribution XML is built from both the event as sent and the service
                    ' response, and stored next to the raw response.
                    xmlDistribuicao = GerarXMLDistribuicaoComprovanteEntrega(byXML.OuterXml, xmlResposta.OuterXml, byVersaoEvento)
                    tblMovimento.Add("XMLDistribuicao", xmlDistribuicao, CentralDranolix.Net.Recordset.TP.LargeText)
                    ' Adds the operator and date columns before the field set is turned into an
                    ' UPDATE clause.
                    fCommander.AtribuirDataOperador(tblMovimento)
                    dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " + tblMovimento.Update + " WHERE ChaveEvento = " & "'" & Replace(byChave, "'", "''") & "'" & " AND SequenciaEvento = " & bySequencia & " AND Origem = '" & fModeloSigla & "'")

                    If fModeloSigla = "NFe" Then

                        ' The key echoed back sits in chNFe or chCTe depending on the model, so
                        ' each branch reads its own column.
                        lMsg = "Conhecimento ref. Chave : [" & Dt_Retorno.Tables("infEvento").Rows(0)("chNFe") & "] OK. " & Dt_Retorno.Tables("infEvento").Rows(0)("cStat") & " - " & Dt_Retorno.Tables("infEvento").Rows(0)("xMotivo")
                        ImprimeComprovanteEntrega(lMsg, byGuid, 0, False, False, False, 0)

                    Else 'CTE

                        lMsg = "Conhecimento ref. Chave : [" & Dt_Retorno.Tables("infEvento").Rows(0)("chCTe") & "] OK. " & Dt_Retorno.Tables("infEvento").Rows(0)("cStat") & " - " & Dt_Retorno.Tables("infEvento").Rows(0)("xMotivo")
                        ImprimeComprovanteEntrega(lMsg, byGuid, 0, False, False, False, 0)

                    End If

                    If fModeloSigla = "NFe" Then 'Em revisão. Baixa depende de um parâmetro (Alterar o Status para Enviado Cliente em uma NF)
                        ' rsStatus is reopened on a config query. If the key exists, its Dado
                        ' value becomes the NF-e's new StatusPedido and a history entry is
                        ' written. Without the key, the NF-e status is left unchanged.
                        rsStatus.Open("SELECT Dado FROM ConfigRelatorio WHERE Chave = 'CEImpressaoStatusNFeAlterarAposCE'", dbGeral, True)
                        If Not rsStatus.EOF Then
                            dbGeral.Execute("UPDATE Movimento SET StatusPedido = " & rsStatus.Fields("Dado") & " WHERE Controle = " & byControleNFeCTe)
                            dbGeral.Execute("EXEC GravaHistoricoPedido " & fCommander.Operador & "/*Operador*/, " & fCommander.IDTerminal & "/*Terminal*/, " & byControleNFeCTe & "/*ControleNota*/, " & rsStatus.Fields("Dado") & "/*NovoStatus*/, 1/*Alterar de forma automatica*/, 'Status alterado por Comprovante de Entrega'/*OBS*/, 0")
                        End If
                    Else
                        rsStatus.Open("SELECT Dado FROM ConfigRelatorio WHERE Chave = 'CEImpressaoStatusCTeAlterarAposCE'", dbGeral, True)
                        If Not rsStatus.EOF Then
                            dbGeral.Execute("UPDATE ConhecimentoE SET StatusConhecimento = " & rsStatus.Fields("Dado") & " WHERE Controle = " & byControleNFeCTe)
                            ' Same as the NF-e branch, but it updates ConhecimentoE, and here the
                            ' control number is passed to the procedure as a quoted string.
                            dbGeral.Execute("EXEC GravaHistoricoPedido " & fCommander.Operador & "/*Operador*/, " & fCommander.IDTerminal & "/*Terminal*/, " & "'" & byControleNFeCTe & "'" & "/*ControleNota*/, " & rsStatus.Fields("Dado") & "/*NovoStatus*/, 1/*Alterar de forma automatica*/, 'Status alterado por Comprovante de Entrega'/*OBS*/, 0")
                        End If

                    End If

                End If

            ElseIf Dt_Retorno.Tables("infEvento").Rows(0)("cStat") = 573 Or Dt_Retorno.Tables("infEvento").Rows(0)("cStat") = 631 Then ' DUPLICIDADE DE EVENTO

                ' A duplicate-event response is reported with 3 as the last argument, where the
                ' other failure paths pass 0. Nothing is written to the database in this case.
                lMsg = "Comprovante de Entrega: [" & byChave & "]. validado devido Erro: " & Dt_Retorno.Tables("infEvento").Rows(0)("cStat") & " - " & Dt_Retorno.Tables("infEvento").Rows(0)("xMotivo")
                ImprimeComprovanteEntrega(lMsg, byGuid, 0, True, True, False, 3)

            Else

                lMsg = "Erro. " & Dt_Retorno.Tables("infEvento").Rows(0)("cStat") & " - " & Dt_Retorno.Tables("infEvento").Rows(0)("xMotivo")
                ImprimeComprovanteEntrega(lMsg, byGuid, 0, True, True, False, 0)

            End If

        Catch Ex As Exception
            ' Covers parsing failures and errors while writing the database on success, so part of
            ' the updates may already be applied when this message appears.
            lMsg = "Erro ao tentar receber retorno do Comprovante de Entrega. Chave: [" & byChave & "]. Erro: " & Ex.Message
            ImprimeComprovanteEntrega(lMsg, byGuid, 0, True, True, False, 0)

        End Try

    End Sub

    ''' <summary>
    ''' Processes every receipt of the chosen model flagged StatusCancelar = 1, then moves
    ''' StatusCancelar 3 rows of one filial to 4. byModelo 55 means NF-e, and any other value is
    ''' treated as CT-e.
    ''' </summary>
    Private Sub CancelarComprovanteEntrega(ByVal byModelo As Integer)

        Dim tblMovimento As New CentralDranolix.Net.Recordset
        Dim tblStatus As New CentralDranolix.Net.Recordset

        Dim lMsg As String
        Dim lSQL As String
        Dim lFilial As Object = Nothing

        If byModelo = 55 Then
            ' Sets the class fields for the event type and model. fModeloSigla also drives the
            ' Origem filters in this method and in TransmiteComprovanteEntrega.
            fTipoEventoCanc = 110131

            fModeloSigla = "NFe"

            lSQL = " SELECT MovimentoComprovanteEntrega.*, MovimentoNFE.Ambiente, MovimentoNFE.Controle, MovimentoNFe.Chave, MovimentoNFe.Protocolo, Filial.FusoHorario,"
            lSQL += " Filial.HorarioVerao, VersaoNFE AS Versao, Filial.UF, Filial.Documento, Filial.CertificadoBase64, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha, UFRegiao.CodigoIBGE"
            lSQL += " FROM MovimentoComprovanteEntrega "
            ' LEFT JOINs keep receipts whose document or filial row is missing. Their joined
            ' columns come back null and are still passed on below.
            lSQL += " LEFT JOIN MovimentoNFE ON MovimentoNFE.Chave = MovimentoComprovanteEntrega.ChaveEvento"
            ' Filial is read from the CRP0001 database, not the current one.
            lSQL += " LEFT JOIN CRP0001..Filial AS Filial ON Filial.Codigo = MovimentoNFe.FilialNFE"
            lSQL += " LEFT JOIN UfRegiao ON UfRegiao.Estado = Filial.UF"
            lSQL += " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1 "
            lSQL += " AND Origem = 'NFe'"

            tblMovimento.Open(lSQL, dbGeral, True)

        Else
            fTipoEventoCanc = 110181

            fModeloSigla = "CTe"

            lSQL = " SELECT MovimentoComprovanteEntrega.*, MovimentoCTE.Ambiente, MovimentoCTE.Controle, MovimentoCTe.Chave, MovimentoCTE.Protocolo, Filial.FusoHorario,"
            lSQL += " Filial.HorarioVerao, VersaoCTE AS Versao, Filial.UF, Filial.Documento, Filial.CertificadoBase64, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha, UFRegiao.CodigoIBGE"
            lSQL += " FROM MovimentoComprovanteEntrega"
            lSQL += " LEFT JOIN MovimentoCTE ON MovimentoComprovanteEntrega.ChaveEvento = MovimentoCTE.Chave"
            lSQL += " LEFT JOIN CRP0001..Filial AS Filial ON MovimentoCTE.FilialCTE = Filial.Codigo"
            lSQL += " LEFT JOIN UfRegiao ON UfRegiao.Estado = Filial.UF"
            lSQL += " WHERE MovimentoComprovanteEntrega.StatusCancelar = 1"
            lSQL += " AND Origem = 'CTe'"

            tblMovimento.Open(lSQL, dbGeral, True)
        End If

        If Not tblMovimento.EOF Then

            While Not tblMovimento.EOF

                ' The recordset itself is passed as the filial table because each row carries the
                ' certificate and region columns. The cancel time is taken at this moment.
                CancelarWEBComprovanteEntregaEvento(tblMovimento.Fields("ProtocoloEvento"),
                                                    tblMovimento.Fields("Protocolo"),
                                                    tblMovimento.Fields("Ambiente"),
                                                    tblMovimento.Fields("ChaveEvento"),
                                                    tblMovimento.Fields("Guid"),
                                                    tblMovimento,
                                                    tblMovimento.Fields("HorarioVerao"),
                                                    Now,
                                                    tblMovimento.Fields("Versao"),
                                                    tblMovimento.Fields("SequenciaEvento"))

                ' Keeps the Filial of the last row processed. It stays Nothing when no rows were
                ' pending, which skips the sweep below.
                lFilial = tblMovimento.Fields("Filial")
                tblMovimento.MoveNext()
            End While

        End If

        If lFilial IsNot Nothing Then

            ' tblMovimento is reused for a second query, limited to the last row's filial and the
            ' current model.
            tblMovimento.Open("SELECT MovimentoComprovanteEntrega.Guid, MovimentoComprovanteEntrega.OperadorAlt FROM MovimentoComprovanteEntrega WHERE StatusCancelar = 3 AND MovimentoComprovanteEntrega.Filial = " & lFilial & " AND Origem = '" & fModeloSigla & "'", dbGeral, True)

            While Not tblMovimento.EOF
                ' Each row has its own Try, so one failed update is reported by its Guid and the
                ' loop goes on to the next row.
                Try
                    tblStatus.Add()
                    tblStatus.Add("StatusCancelar", 4, CentralDranolix.Net.Recordset.TP.Integer)
                    fCommander.AtribuirDataOperador(tblStatus)
                    ' Each matching row is updated by its Guid, setting StatusCancelar to 4 and
                    ' stamping the operator and date.
                    dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " + tblStatus.Update() + " WHERE Guid = '" & tblMovimento.Fields("Guid") & "'")
                Catch ex As Exception
                    lMsg = "Erro processando cancelamento no sistema. Erro: " & ex.Message
                    ImprimeComprovanteEntrega(lMsg, tblMovimento.Fields("Guid"), 0, True, True, True, 0)
                End Try

                tblMovimento.MoveNext()
            End While

        End If


    End Sub


End Class
