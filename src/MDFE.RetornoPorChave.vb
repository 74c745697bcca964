' Queries the MDF-e status web service for one access key and applies the answer to the local
' records. RetornoWEBMDFEChave builds the consSitMDFe request from the filial row and sends it
' with the filial's certificate. It stores request and response on the CTE..MDFE row, then
' branches on the returned cStat to update MovimentoMDFE, call GravaAverbacao and copy the XML to
' repositories. Repository copies go through GravaMDFERepositorioClienteChave, which turns a key
' into a Controle and filial, into GravaMDFERepositorioControle, which calls SalvarMDFE for each
' target folder. RetornoPendente separately sets Status 5 on every MovimentoMDFE row of a lot, and
' Option Compare Text makes all string comparisons here case-insensitive.
Option Compare Text

Imports System.Xml
Imports System.Text
Imports System.IO
Imports CentralDranolix.Net.Recordset
Imports System.Security.Cryptography.X509Certificates

Partial Public Class MDFE

    '
    ' Variaveis para trabalhar com a MDFE
    '

    '
    ' Dados do certificado em questao
    '

    '
    ' Procedimento que trabalha o retorno da MDFE
    '
    Public Sub RetornoWEBMDFEChave(ByVal byChave As String, ByVal byControle As Double, ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byCancelamento As Boolean)

        ' Never assigned before the Select, so it is 0 there and every Rows(TentaBaixarMDFE) read
        ' means the first row; the cancellation branch later reuses it as its loop counter.
        Dim TentaBaixarMDFE As Integer


        Dim MeuCert As New X509Certificate2
        Dim AuxNodo As XmlElement
        Dim dsMDFE As New System.Data.DataSet
        Dim xmlDoc As New XmlDocument
        ' Both recordsets are reused for every read and update below, and each new batch of update
        ' fields starts with an argument-less Add() call.
        Dim rsMensagemErro As New CentralDranolix.Net.Recordset, rsUpdate As New CentralDranolix.Net.Recordset

        Dim xWS As New VeldaTia.Net.MDFeConsulta.MDFeConsulta, xCab As New VeldaTia.Net.MDFeConsulta.mdfeCabecMsg
        xCab.versaoDados = byTblFilial.Fields("VersaoMDFE")
        xCab.cUF = byTblFilial.Fields("CodigoIBGE")

        ' The request takes versao from VersaoMDFE, tpAmb from AmbienteMDFE and the key as chMDFe;
        ' the filial row must carry all three fields.
        xmlDoc.LoadXml("<?xml version=""1.0"" encoding=""UTF-8""?><consSitMDFe xmlns=""http://www.portalfiscal.inf.br/mdfe"" versao=""" & byTblFilial.Fields("VersaoMDFE") & """><tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb><xServ>CONSULTAR</xServ><chMDFe>" & byChave & "</chMDFe></consSitMDFe>")
        ' The request is written to the temp folder before anything is sent, so it is on disk even
        ' when the URL lookup or the call fails.
        xmlDoc.Save(fCommander.Caminho & "\CTERepositorioTemp\" & byChave & "-ped-sit.xml")

        Dim sUrl As String = ""

        ' Nothing is sent or logged when LinkWebService returns False; the URL assigned next is
        ' the sUrl passed to that call.
        If LinkWebService(MDFe_TipoLink.MDFeConsulta, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteMDFe"), byTblFilial.Fields("VersaoMDFE"), sUrl, 0) = True Then

            xWS.Url = sUrl

            Try

                MeuCert = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

                ' An expired certificate is reported against byControle and the method leaves
                ' before any request is made.
                If MeuCert.NotAfter < Now Then

                    ImprimeNovo("CERTIFICADO VENCEU EM [" & MeuCert.NotAfter.ToString & "].", byControle, 0, True, True, 0)

                    Exit Sub

                End If

            Catch ex As Exception

                ' Any failure to load the certificate also ends the method without contacting the
                ' service.
                ImprimeNovo("Erro ao ler Certificado. Verificando Situação da MDFE chave: [" & byChave & "]", byControle, 0, True, True, 0)

                Exit Sub

            End Try

            xWS.ClientCertificates.Add(MeuCert)

            Try

                '
                ' Colocamos o Cabecalho
                '
                xWS.mdfeCabecMsgValue = xCab

                '
                ' Enviamos para o webservice
                '
                AuxNodo = xWS.mdfeConsultaMDF(xmlDoc)

                '
                ' Grava o XML da consulta e do retorno
                '
                rsUpdate.Add()
                ' Response and request are saved as text before the response is parsed, so they
                ' are kept even if the parsing or the cStat branches below throw.
                rsUpdate.Add("retConsSitMDFe", AuxNodo.OuterXml(), TP_STRINGVALUE)
                rsUpdate.Add("consSitMDFe", xmlDoc.OuterXml(), TP_STRINGVALUE)
                fCommander.AtribuirDataOperador(rsUpdate)
                ' The MDFE row is reached through its MovimentoMDFE row by key; single quotes in
                ' the key are doubled for the SQL literal.
                dbMDFE.Execute("UPDATE CTE..MDFE " & rsUpdate.Update & " FROM CTE..MDFE AS MDFE INNER JOIN GERAL.dbo.MovimentoMDFE AS MovimentoMDFE ON MDFE.Controle = MovimentoMDFE.Controle WHERE MovimentoMDFE.Chave = '" & Replace(byChave, "'", "''") & "'")

                ' ReadXml turns each repeated element of the response into a table named after it,
                ' which is how retConsSitMDFe, infProt and evEncMDFe are looked up below.
                dsMDFE.ReadXml(XmlReader.Create(New IO.StringReader(AuxNodo.OuterXml)))

                Select Case dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("cStat")

                    Case 100, 110, 301

                        rsMensagemErro.Open("SELECT Controle, MensagemErro FROM MovimentoMDFE WHERE Chave = '" & Replace(dsMDFE.Tables("infProt").Rows(TentaBaixarMDFE).Item("chMDFe"), "'", "''") & "'", dbMDFE)

                        ' With no MovimentoMDFE row for the protocol's key, the branch ends here
                        ' and only the -sit.xml file is written afterwards.
                        If rsMensagemErro.EOF Then Exit Select

                        rsUpdate.Add()
                        ' The new status goes in front of the old text, e.g. cStat 100, xMotivo
                        ' "A" and old message "B" give "100 - A", a blank line, then "B".
                        rsUpdate.Add("MensagemErro", dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("cStat") & " - " & dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("xMotivo") & vbCrLf & vbCrLf & rsMensagemErro.Fields("MensagemErro"), TP_STRINGVALUE)
                        rsUpdate.Add("Status", 3, TP_INTEGER)
                        rsUpdate.Add("DAMDFE", 1, TP_INTEGER)
                        rsUpdate.Add("Protocolo", dsMDFE.Tables("infProt").Rows(TentaBaixarMDFE).Item("nProt"), TP_INTEGER)
                        ' The date comes from infProt row 0 explicitly, which here is the same row
                        ' as TentaBaixarMDFE.
                        rsUpdate.Add("DataProtocolo", dsMDFE.Tables("infProt").Rows(0).Item("dhRecbto"), TP_DATE)
                        fCommander.AtribuirDataOperador(rsUpdate)
                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rsUpdate.Update & " WHERE Chave = '" & Replace(dsMDFE.Tables("infProt").Rows(TentaBaixarMDFE).Item("chMDFe"), "'", "''") & "'")

                        '
                        ' Faz o repositorio
                        '
                        GravaMDFERepositorioClienteChave(dsMDFE.Tables("infProt").Rows(TentaBaixarMDFE).Item("chMDFe"))


                        '
                        ' Gravação da Averbação também no WEB
                        '

                        GravaAverbacao(byTblFilial, rsMensagemErro.Fields("Controle"), False, False)

                        '
                        ' Voltamos a filial ao estado original caso houver
                        '
                        AlterarParaEmissaoNormal(byTblFilial)


                        ' Success is logged with controle 0 and both flags False, unlike the error
                        ' calls that pass byControle.
                        ImprimeNovo(" Nota ref. Chave : [" & dsMDFE.Tables("infProt").Rows(TentaBaixarMDFE).Item("chMDFe") & "] OK. " & dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("cStat") & " - " & dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("xMotivo"), 0, 0, False, False, 0)


                    Case 101 ' Início do Case Cancelar

                        Dim dsXMLMDFE As New System.Data.DataSet
                        Dim dsXMLEventoMDFE As New System.Data.DataSet
                        ' GetElementsByTagName searches all descendants, so every procEventoMDFe
                        ' in the response is visited, not only direct children.
                        Dim elemResults As XmlNodeList = AuxNodo.GetElementsByTagName("procEventoMDFe")
                        Dim elemResultsEvento As XmlNodeList
                        Dim elemResultsRetorno As XmlNodeList
                        If elemResults.Count > 0 Then
                            Dim MinhaNFRefCanc As XmlElement
                            For TentaBaixarMDFE = 0 To (elemResults.Count - 1)

                                '
                                ' Pega o evento em elemResults(i)
                                '
                                MinhaNFRefCanc = elemResults.Item(TentaBaixarMDFE)

                                '
                                ' Pega o evento e o seu retorno
                                '
                                elemResultsEvento = MinhaNFRefCanc.GetElementsByTagName("eventoMDFe")
                                ' Only the first eventoMDFe and retEventoMDFe inside each event
                                ' are read.
                                elemResultsRetorno = MinhaNFRefCanc.GetElementsByTagName("retEventoMDFe")

                                ' Reset clears the tables inferred from the previous event so each
                                ' pass reads only the current event's data.
                                dsXMLMDFE.Reset()
                                dsXMLMDFE.ReadXml(New IO.StringReader(elemResultsEvento.Item(0).OuterXml))

                                dsXMLEventoMDFE.Reset()
                                dsXMLEventoMDFE.ReadXml(New IO.StringReader(elemResultsRetorno.Item(0).OuterXml))

                                ' Only events with tpEvento "110111" whose return carries cStat
                                ' 135 change the record; all others are skipped silently.
                                If (dsXMLMDFE.Tables("infEvento").Rows(0).Item("tpEvento") = "110111" And dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("cStat") = 135) Then

                                    ' The existence check uses the key from infProt row 0, while
                                    ' the update below targets byControle.
                                    rsMensagemErro.Open("SELECT Controle, MensagemErro FROM MovimentoMDFE WHERE Chave = '" & Replace(dsMDFE.Tables("infProt").Rows(0).Item("chMDFe"), "'", "''") & "'", dbMDFE)

                                    If rsMensagemErro.EOF = True Then
                                    Else

                                        rsUpdate.Add()
                                        rsUpdate.Add("MensagemErro", dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & rsMensagemErro.Fields("MensagemErro"), TP_STRINGVALUE)
                                        rsUpdate.Add("Status", 4, TP_INTEGER)
                                        rsUpdate.Add("StatusCancelar", 3, TP_INTEGER)
                                        rsUpdate.Add("DAMDFE", 1, TP_INTEGER)
                                        ' Status 4 and StatusCancelar 3 are set together with the
                                        ' event's protocol number and registration time.
                                        rsUpdate.Add("ProtocoloCancelar", dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("nProt"), TP_INTEGER)
                                        rsUpdate.Add("DataReciboCancelar", dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("dhRegEvento"), TP_DATE)
                                        fCommander.AtribuirDataOperador(rsUpdate)
                                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rsUpdate.Update & " WHERE Controle = '" & byControle & "'")


                                        '
                                        ' Gera a modificacao de averbacao
                                        '
                                        GravaAverbacao(byTblFilial, rsMensagemErro.Fields("Controle"), True, False)


                                        '
                                        ' Salvo o Retorno do Cancelamento
                                        '
                                        rsUpdate.Add()
                                        ' The whole procEventoMDFe element, event plus its return,
                                        ' is stored as the cancellation XML.
                                        rsUpdate.Add("XMLDistribuicaoCancelamento", MinhaNFRefCanc.OuterXml(), TP_STRINGVALUE)
                                        fCommander.AtribuirDataOperador(rsUpdate)
                                        dbMDFE.Execute("UPDATE CTE.dbo.MDFE " & rsUpdate.Update & " WHERE Controle =" & byControle)

                                        ' Here the repository copy uses the filial code from
                                        ' byTblFilial rather than the FilialMDFE stored on the
                                        ' row.
                                        GravaMDFERepositorioControle(byControle, byTblFilial.Fields("Codigo"))

                                        ImprimeNovo(" Nota ref. Chave : [" & dsXMLMDFE.Tables("infEvento").Rows(0).Item("chMDFe") & "] OK. " & dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("cStat") & " - " & dsXMLEventoMDFE.Tables("infEvento").Rows(0).Item("xMotivo"), 0, 0, False, False, 0)

                                    End If

                                End If

                            Next
                        End If

                    Case 132 ' Início do Encerramento

                        ' Unlike the other branches, this one looks the row up by byControle, not
                        ' by the returned key.
                        rsMensagemErro.Open("SELECT Controle, MensagemErro FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE)

                        Dim Protocolo As String = ""
                        Dim DataEncerramento As String = ""
                        ' A missing evEncMDFe table or column throws, the empty Catch swallows it
                        ' and the value stays "", which triggers the fallback below.
                        Try : Protocolo = dsMDFE.Tables("evEncMDFe").Rows(TentaBaixarMDFE).Item("nProt") : Catch ex As Exception : End Try
                        Try : DataEncerramento = dsMDFE.Tables("evEncMDFe").Rows(0).Item("dtEnc") : Catch ex As Exception : End Try


                        Dim xRecebimento As New System.Data.DataSet
                        xRecebimento.Reset()
                        ' The fallback reads the first retEventoMDFe of the response; its
                        ' infEvento supplies nProt and dhRegEvento.
                        xRecebimento.ReadXml(XmlReader.Create(New IO.StringReader(AuxNodo.GetElementsByTagName("retEventoMDFe").Item(0).OuterXml)))

                        If Protocolo = "" Then
                            Protocolo = xRecebimento.Tables("infEvento").Rows(0).Item("nProt")
                        End If

                        If DataEncerramento = "" Then
                            DataEncerramento = xRecebimento.Tables("infEvento").Rows(0).Item("dhRegEvento")
                        End If

                        rsUpdate.Add()
                        rsUpdate.Add("MensagemErro", dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("cStat") & " - " & dsMDFE.Tables("retConsSitMDFe").Rows(TentaBaixarMDFE).Item("xMotivo") & vbCrLf & vbCrLf & rsMensagemErro.Fields("MensagemErro"), TP_STRINGVALUE)
                        rsUpdate.Add("Status", 4, TP_INTEGER)
                        rsUpdate.Add("StatusEncerrar", 4, TP_INTEGER)
                        ' ProtocoloEncerrar is added without a type argument, unlike the other
                        ' fields.
                        rsUpdate.Add("ProtocoloEncerrar", Protocolo)
                        rsUpdate.Add("DataReciboEncerrar", DataEncerramento, TP_DATE)
                        fCommander.AtribuirDataOperador(rsUpdate)
                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rsUpdate.Update & " WHERE Controle = " & byControle)

                        GravaAverbacao(byTblFilial, rsMensagemErro.Fields("Controle"), False, True)

                    ' This status is only displayed against byControle; no record is changed.
                    Case 217

                        '
                        ' Apresenta a mensagem de retorno
                        '
                        ImprimeNovo(dsMDFE.Tables("retConsSitMDFe").Rows(0).Item("cStat") & " - " & dsMDFE.Tables("retConsSitMDFe").Rows(0).Item("xMotivo"), byControle, 0, True, True, 0)

                    Case Else

                        '
                        ' Apresenta a mensagem de retorno
                        '
                        If byTblFilial.Fields("UF") = "RS" Then

                            ' Option Compare Text makes this UF test match "rs" as well; only the
                            ' RS message includes the key.
                            ImprimeNovo("Retorno ainda não recebido Conhecimento ref. Chave : [" & byChave & "]. " & dsMDFE.Tables("retConsSitMDFe").Rows(0).Item("cStat") & " - " & dsMDFE.Tables("retConsSitMDFe").Rows(0).Item("xMotivo"), byControle, 0, False, True, 0)

                        Else

                            ImprimeNovo("Retorno ainda não recebido. " & dsMDFE.Tables("retConsSitMDFe").Rows(0).Item("cStat") & " - " & dsMDFE.Tables("retConsSitMDFe").Rows(0).Item("xMotivo"), byControle, 0, False, True, 0)

                        End If

                        '
                        ' Como MDFE nao tem job de download
                        '
                        rsUpdate.Add()
                        ' The value is the SQL text " tentativa + 1" tagged TP_OTHER instead of
                        ' TP_STRINGVALUE, an expression on the column's current count rather than
                        ' a literal.
                        rsUpdate.Add("Tentativa", " tentativa + 1", TP_OTHER)
                        fCommander.AtribuirDataOperador(rsUpdate)
                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rsUpdate.Update & " WHERE Controle = '" & byControle & "'")

                End Select

                '
                ' Grava a consulta caso seja necessario
                '
                dsMDFE.WriteXml(fCommander.Caminho & "\CTERepositorioTemp\" & byChave & "-sit.xml")

            Catch ex As Exception

                ' Any failure from the call onward, including a missing table or element in the
                ' response, is logged here and the -sit.xml file is not written.
                ImprimeNovo("Erro ao tentar receber retorno da consulta da MDFE chave: [" & byChave & "]. Erro: " & ex.Message, byControle, 0, False, True, 0)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Every MovimentoMDFE row of the given lot gets Status 5 in one UPDATE.
    ''' </summary>
    Public Sub RetornoPendente(byLote As Long)
        Dim rs As CentralDranolix.Net.Recordset
        rs = New CentralDranolix.Net.Recordset
        rs.Add()
        rs.Add("Status", 5)
        fCommander.AtribuirDataOperador(rs)
        dbMDFE.Execute("UPDATE MovimentoMDFE " & rs.Update & " WHERE MovimentoMDFE.Lote = " & byLote)
    End Sub
    ''' <summary>
    ''' A key with no MovimentoMDFE row does nothing; otherwise the row's own Controle and
    ''' FilialMDFE drive the copy.
    ''' </summary>
    Public Sub GravaMDFERepositorioClienteChave(byChave As String)
        Dim rs As New CentralDranolix.Net.Recordset
        rs.Open("SELECT Controle, FilialMDFE FROM MovimentoMDFE WHERE Chave = '" & Replace(byChave, "'", "''") & "'", dbMDFE)
        If rs.EOF = False Then
            GravaMDFERepositorioControle(rs.Fields("Controle"), rs.Fields("FilialMDFE"))
        End If
    End Sub
    ''' <summary>
    ''' Errors are logged and not rethrown, so a failed copy never undoes status updates the caller
    ''' already made.
    ''' </summary>
    Public Sub GravaMDFERepositorioControle(byControle As Double, byFilial As Integer)

        Dim rs As New CentralDranolix.Net.Recordset
        Dim rsFilial As New CentralDranolix.Net.Recordset

        Try

            Dim sCaminho As String

            '
            ' Atencao: copiar a MDFE na pasta da cidade da FILIAL.
            '
            Dim SQL As String = "SELECT MovimentoMDFE.DataMDFE, Filial.Documento"
            ' The filial is joined through FilialMDFE, so the folder follows the filial stored on
            ' the MDF-e row, not the byFilial argument.
            SQL = SQL & " FROM MovimentoMDFE"
            SQL = SQL & " INNER JOIN CRP0001..Filial AS Filial ON MovimentoMDFE.FilialMDFE = Filial.Codigo"
            SQL = SQL & " WHERE MovimentoMDFE.Controle = " & byControle
            rsFilial.Open(SQL, dbMDFE)
            If rsFilial.EOF = False Then
                ' Only letters and digits of Documento are kept, e.g. "12.345.678/0001-90" gives
                ' "12345678000190", followed by DataMDFE as yyyy-MM and "MDF-e\".
                sCaminho = fRepositorio & _
                            System.Text.RegularExpressions.Regex.Replace(rsFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "") & "\" & Format(rsFilial.Fields("DataMDFE"), "yyyy-MM") & "\" & "MDF-e\"
                If Trim(sCaminho) <> "" Then
                    SalvarMDFE(sCaminho, byControle, False)
                End If
            End If

            '
            ' Faz o repositorio
            '
            rs.Open("SELECT Caminho FROM CRP0001..FilialRepositorioXML AS FilialRepositorioXML WHERE Modelo = 'CT-e' AND Filial = " & byFilial, dbMDFE)

            ' Every path registered for this filial under the model 'CT-e' also receives a copy.
            While rs.EOF = False

                ' Paths whose directory does not exist are skipped instead of being created.
                If System.IO.Directory.Exists(rs.Fields("Caminho")) = True Then

                    SalvarMDFE(rs.Fields("Caminho"), byControle, False)

                End If

                ' Without this MoveNext the loop would never reach EOF.
                rs.MoveNext()

            End While

        Catch ex As Exception

            ' The log line uses byControle so the failure is tied to the MDF-e being copied.
            ImprimeNovo("Erro ao salvar MDF-e no repositorio - " & ex.Message, byControle, 0, False, True, 0)

        End Try

    End Sub

End Class
