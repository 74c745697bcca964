' Queries the MDF-e receipt-consultation web service for one submitted lot and writes the answer
' back to the database. RetornoWEBMDFE builds a consReciMDFe request from the branch record and
' saves a copy to a temp folder. It then resolves the endpoint URL and attaches the branch
' certificate to the call. The raw request and response are stored on the MDFE rows of the lot.
' The response is loaded into a DataSet whose tables decide the outcome: a processed lot updates
' each document by its access key, an in-process lot is only logged, and any other status is
' logged and passed to RetornoPendente. Option Compare Text makes plain string comparisons in this
' file case-insensitive.
Option Compare Text

Imports System
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports System.Object
Imports System.Web
Imports System.Web.Security
Imports System.Xml.Serialization
Imports MessagingToolkit.Barcode
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports VeldaTia.Net.mdfeRetRecepcao
Imports VeldaTia.Net.mdfeRetRecepcao.MDFeRetRecepcao
Imports VeldaTia.Net.InutilizaNFe
Imports VeldaTia.Net.InutilizaNFe.CTeStatusServico
Imports VeldaTia.Net.mdfeEvento
Imports VeldaTia.Net.DistribuicaoDFeConsulta
Imports CentralDranolix.Net
Imports CentralDranolix
Imports CentralDranolix.Net.Recordset

Partial Public Class MDFE

    ''' <summary>
    ''' byRecibo is the receipt number sent as nRec, byLote selects the lot's rows and tags log
    ''' messages, and byTblFilial supplies version, IBGE code, UF, environment and certificate
    ''' fields. Exceptions raised inside the two Try blocks are reported through ImprimeNovo rather
    ''' than rethrown.
    ''' </summary>
    Public Sub RetornoWEBMDFE(ByVal byRecibo As Double, ByVal byLote As Long, ByVal byTblFilial As Recordset)
        Dim vCertificado As New X509Certificate2
        Dim xeAux As XmlElement
        Dim ds As New DataSet()
        Dim xmlMDFe As New XmlDocument()

        Dim x As Integer
        Dim rsMovimentoMDFe As New Recordset()
        Dim rsMovimentoMDFeRet As New Recordset()

        Dim ativoRecep As New mdfeRetRecepcao.MDFeRetRecepcao
        Dim ttam As New mdfeRetRecepcao.mdfeCabecMsg

        ' The SOAP header carries the layout version and the state's IBGE code; it is attached to
        ' the client just before the call.
        ttam.versaoDados = byTblFilial.Fields("VersaoMDFE")
        ttam.cUF = byTblFilial.Fields("CodigoIBGE")
        ' The request is built by string concatenation, so the version and environment values are
        ' inserted exactly as stored in the branch record.
        xmlMDFe.LoadXml("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & "<consReciMDFe xmlns=" & Chr(34) & "http://www.portalfiscal.inf.br/mdfe" & Chr(34) & " versao=" & Chr(34) & byTblFilial.Fields("VersaoMDFE") & Chr(34) & ">" & "<tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb>" & "<nRec>" & byRecibo & "</nRec>" & "</consReciMDFe>")

        ' Saved as "<recibo>-ped-rec.xml"; the matching response file is written at the end as
        ' "<nRec>-pro-rec.xml".
        xmlMDFe.Save(fCommander.Caminho & "\CTERepositorioTemp\" & byRecibo & "-ped-rec.xml")

        Dim sURLMDFe As String = ""
        ' Only a True result lets the call proceed with the URL placed in sURLMDFe; on False the
        ' method returns without logging anything.
        If LinkWebService(MDFe_TipoLink.MDFeRetRecepcao, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteMDFe"), byTblFilial.Fields("VersaoMDFE"), sURLMDFe, 0) = True Then

        Else
            Exit Sub
        End If
        ativoRecep.Url = sURLMDFe

        Dim sMensagem As String
        Try
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            ' An expired certificate stops the method before any web service call, and the log
            ' entry is tied to the lot.
            If vCertificado.NotAfter < Now Then
                sMensagem = "CERTIFICADO VENCEU EM" & " [" & vCertificado.NotAfter.ToString & "]."
                ImprimeNovo(sMensagem, 0, byLote, True, True, 0)
                Exit Sub
            End If
        Catch ex As Exception
            sMensagem = "Erro ao ler Certificado. Verificando Retorno do Lote: [" & byLote & "]"
            ImprimeNovo(sMensagem, 0, byLote, True, True, 0)
            Exit Sub
        End Try

        ativoRecep.ClientCertificates.Add(vCertificado)

        Try
            ativoRecep.mdfeCabecMsgValue = ttam

            xeAux = ativoRecep.mdfeRetRecepcao(xmlMDFe)

            rsMovimentoMDFeRet.Add("", Nothing)
            ' The raw response and request XML are stored together so they can be inspected later,
            ' whatever status the response carries.
            rsMovimentoMDFeRet.Add("retConsReciMDFe", xeAux.OuterXml, Recordset.TP.tpMemo)
            rsMovimentoMDFeRet.Add("consReciMDFe", xmlMDFe.OuterXml, Recordset.TP.tpMemo)
            fCommander.AtribuirDataOperador(rsMovimentoMDFeRet)
            ' Updates every MDFE row whose Controle belongs to a MovimentoMDFE row in this lot,
            ' not just a single document.
            dbMDFE.Execute("UPDATE CTE..MDFE " & rsMovimentoMDFeRet.Update(False) & " FROM CTE..MDFE AS MDFE INNER JOIN GERAL.dbo.MovimentoMDFE AS MovimentoMDFE ON MDFE.Controle = MovimentoMDFE.Controle WHERE MovimentoMDFE.Lote = " & byLote)

            ' DataSet inference turns the root element into table retConsReciMDFe and each nested
            ' element that has children into its own table, which is what the later table lookups
            ' rely on.
            ds.ReadXml(XmlReader.Create(New StringReader(xeAux.OuterXml)))

            ' 104 means the lot was processed, so individual protocols follow; 105 (below) means
            ' it is still being processed.
            If ds.Tables("retConsReciMDFe").Rows(0)("cStat") = 104 Then 'stat "104 - Lote Processado" 100 - CTe cadastrada
                Dim xML_Nota As String = ""
                ' infProt is preferred because it holds the cStat, chMDFe, nProt and dhRecbto
                ' fields; protMDFe is used only when infProt is absent.
                If InStr(xeAux.OuterXml, "infProt", CompareMethod.Text) > 0 Then
                    xML_Nota = "infProt"
                End If
                If InStr(xeAux.OuterXml, "protMDFe", CompareMethod.Text) > 0 And xML_Nota = "" Then
                    xML_Nota = "protMDFe"
                End If

                For x = 0 To ds.Tables(xML_Nota).Rows.Count - 1
                    ' Per-document status: 100 is authorised, 204 takes the status-5 branch, and
                    ' any other value is reported as an error.
                    If ds.Tables(xML_Nota).Rows(x)("cStat") = 100 Then
                        rsMovimentoMDFe.Open("SELECT Controle, MensagemErro, Versao FROM MovimentoMDFE WHERE Chave = '" & ds.Tables(xML_Nota).Rows(x)("chMDFe").ToString().Replace("'", "''") & "'", dbMDFE, True, 0, 10, 0, "")
                        If rsMovimentoMDFe.EOF = False Then
                            rsMovimentoMDFeRet.Add("", Nothing)
                            ' The new status text is placed before the previous MensagemErro with
                            ' a blank line between them, so the history accumulates newest first.
                            rsMovimentoMDFeRet.Add("MensagemErro", ds.Tables(xML_Nota).Rows(x)("cStat") & " - " & ds.Tables(xML_Nota).Rows(x)("xMotivo") & vbNewLine & vbNewLine & rsMovimentoMDFe.Fields("MensagemErro"), Recordset.TP.tpMemo)
                            rsMovimentoMDFeRet.Add("Status", 3)
                            rsMovimentoMDFeRet.Add("DAMDFE", 1)
                            rsMovimentoMDFeRet.Add("Protocolo", ds.Tables(xML_Nota).Rows(x)("nProt"))

                            ' Because of Option Compare Text this match is case-insensitive.
                            ' Version 1.00 rows keep the receipt time as text, and all other
                            ' versions store it as a date-time.
                            If rsMovimentoMDFe.Fields("Versao") = "1.00" Then
                                rsMovimentoMDFeRet.Add("DataProtocolo", ds.Tables(xML_Nota).Rows(x)("dhRecbto"), Recordset.TP.tpMemo)
                            Else
                                rsMovimentoMDFeRet.Add("DataProtocolo", ds.Tables(xML_Nota).Rows(x)("dhRecbto"), Recordset.TP.tpDateTime)
                            End If

                            fCommander.AtribuirDataOperador(rsMovimentoMDFeRet)
                            dbMDFE.Execute("UPDATE MovimentoMDFE " & rsMovimentoMDFeRet.Update(False) & " WHERE Chave = '" & ds.Tables(xML_Nota).Rows(x)("chMDFe").ToString().Replace("'", "''") & "'")

                            ' These follow-up routines run only for an authorised document found
                            ' in MovimentoMDFE, and they run after its row has been updated.
                            GravaMDFERepositorioClienteChave(ds.Tables(xML_Nota).Rows(x)("chMDFe"))

                            GravaAverbacao(byTblFilial, rsMovimentoMDFe.Fields("Controle"), False, False)

                            AlterarParaEmissaoNormal(byTblFilial)

                            GravaOcorrencaAutomatico(ds.Tables(xML_Nota).Rows(x)("chMDFe"))

                            sMensagem = " Nota ref. Chave : [" & ds.Tables(xML_Nota).Rows(x)("chMDFe") & "] OK. " & ds.Tables(xML_Nota).Rows(x)("cStat") & " - " & ds.Tables(xML_Nota).Rows(x)("xMotivo")
                            ImprimeNovo(sMensagem, 0, 0, False, False, 0)
                            'RETORNO COM PROBLEMA'

                        End If
                    ElseIf ds.Tables(xML_Nota).Rows(x)("cStat") = 204 Then
                        rsMovimentoMDFeRet.Clear()
                        rsMovimentoMDFeRet.Add("STATUS", 5)
                        rsMovimentoMDFeRet.Add("STATUSCancelar", 0)
                        fCommander.AtribuirDataOperador(rsMovimentoMDFeRet)
                        dbMDFE.Execute("update MovimentoMDFE " & rsMovimentoMDFeRet.Update(False) & " where Chave = '" & ds.Tables(xML_Nota).Rows(x)("chMDFe").ToString().Replace("'", "''") & "'")
                    Else
                        ' The document is looked up by access key first; if no row is found, the
                        ' lookup falls back to the lot's receipt number.
                        If InStr(xeAux.OuterXml, "<chMDFe>", CompareMethod.Text) > 0 Then
                            rsMovimentoMDFe.Open("SELECT Controle FROM MovimentoMDFE WHERE Chave = '" & ds.Tables(xML_Nota).Rows(x)("chMDFe").ToString().Replace("'", "''") & "'", dbMDFE, True, 0, 10, 0, "")
                        End If

                        If InStr(xeAux.OuterXml, "<nRec>", CompareMethod.Text) > 0 And rsMovimentoMDFe.EOF Then
                            rsMovimentoMDFe.Open("SELECT Controle FROM MovimentoMDFE WHERE Recibo = '" & ds.Tables("retConsReciMDFe").Rows(0)("nRec").ToString().Replace("'", "''") & "'", dbMDFE, True, 0, 10, 0, "")
                        End If

                        If Not rsMovimentoMDFe.EOF Then
                            sMensagem = "Erro. " & ds.Tables(xML_Nota).Rows(x)("cStat") & " - " & ds.Tables(xML_Nota).Rows(x)("xMotivo")
                            ImprimeNovo(sMensagem, rsMovimentoMDFe.Fields("controle"), 0, True, True, 0)
                        Else
                            sMensagem = "Erro. Problema com o retorno da MDFe, verificar com Administrador."
                            ImprimeNovo(sMensagem, rsMovimentoMDFe.Fields("controle"), 0, True, True, 0)
                        End If
                    End If
                Next
            ElseIf ds.Tables("retConsReciMDFe").Rows(0)("cStat") = 105 Then
                sMensagem = "Lote: [" & byLote & "]. " & ds.Tables("retConsReciMDFe").Rows(0)("cStat") & " - " & ds.Tables("retConsReciMDFe").Rows(0)("xMotivo")
                ImprimeNovo(sMensagem, 0, byLote, False, True, 0)
            Else 'retorno com lote com erro, rejeição...
                sMensagem = "Erro Lote: [" & byLote & "]. Erro: " & ds.Tables("retConsReciMDFe").Rows(0)("cStat") & " - " & ds.Tables("retConsReciMDFe").Rows(0)("xMotivo")
                ImprimeNovo(sMensagem, 0, byLote, False, True, 0)
                ' Rejected or unexpected lot statuses are handed to RetornoPendente after logging;
                ' status 105 is only logged.
                RetornoPendente(byLote)
            End If

            ' Written only when no exception occurred, and named after the nRec returned by the
            ' service rather than byRecibo.
            ds.WriteXml(fCommander.Caminho & "\CTERepositorioTemp\" & ds.Tables("retConsReciMDFe").Rows(0)("nRec") & "-pro-rec.xml")
        Catch xErr As Exception
            sMensagem = "Erro ao tentar receber retorno do lote. Lote: [" & byLote & "]. Erro: " & xErr.Message
            ImprimeNovo(sMensagem, 0, byLote, False, True, 0)
        End Try
    End Sub


End Class
