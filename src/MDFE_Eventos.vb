' Queries the MDF-e web services and records the answers in the MDF-e database. Each request is
' built as XML text. The endpoint comes from LinkWebService and the certificate from
' ObterCertificado. The request is then sent through a generated SOAP proxy, and the returned
' element is re-read into a DataSet whose tables are written back with dbMDFE.
' TransmiteConsultarMDFeNaoEncerrados sends all of its error and success messages to
' ImprimeMDFeConsultaNaoEncerrados, which writes a daily log file and keeps a message history on
' the consultation row. LerStatus sets the shared fProcessandoEvento and fControle before it runs
' VerificaStatusServico for each pending status row. Option Compare Text makes string comparisons
' here case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports CentralDranolix.Net

Partial Public Class MDFE

    ''' <summary>
    ''' Asks which manifests of one taxpayer are still open and stores the answer under the
    ''' consultation's Controle. byTblFilial supplies the version, UF, IBGE code and certificate
    ''' fields. byTblConsulta supplies Versao, tpAmb, xServ, CNPJ and Controle.
    ''' </summary>
    Public Sub TransmiteConsultarMDFeNaoEncerrados(byTblFilial As Recordset, byTblConsulta As Recordset)
        Dim CertificadoLeiaute As X509Certificate2 = New X509Certificate2
        Dim XmlNode As XmlElement
        Dim DsRetorno As DataSet = New DataSet
        Dim Documento As XmlDocument = New XmlDocument
        Dim DadosConsulta As Recordset = New Recordset
        Dim Transmissor As mdfeConsNaoEnc.MDFeConsNaoEnc = New mdfeConsNaoEnc.MDFeConsNaoEnc
        Dim Cabecalho As mdfeConsNaoEnc.mdfeCabecMsg = New mdfeConsNaoEnc.mdfeCabecMsg
        Dim VersaoConsulta As String = CStr(byTblFilial.Fields("VersaoMDFE"))
        Dim sConsCadastro As String
        Dim tbManifestoMDFENaoEncerrados As Recordset = New Recordset
        ' The consMDFeNaoEnc root element is left open here so that the taxpayer identifier can be
        ' appended before it is closed.
        sConsCadastro = "<consMDFeNaoEnc versao=""" & byTblConsulta.Fields("Versao") & """ xmlns=""http://www.portalfiscal.inf.br/mdfe""><tpAmb>" & byTblConsulta.Fields("tpAmb") & "</tpAmb><xServ>" & byTblConsulta.Fields("xServ") & "</xServ>"
        Dim numLote As String
        ' Everything except letters and digits is removed. "12.345.678/0001-90" becomes 14
        ' characters and goes out as CNPJ. "123.456.789-01" becomes 11 characters and goes out as
        ' CPF, as does any shorter result.
        numLote = Regex.Replace(byTblConsulta.Fields("CNPJ").ToString, "[^a-zA-Z0-9]", "")
        If numLote.Length <= 11 Then
            sConsCadastro = sConsCadastro + "<CPF>" + numLote + "</CPF>"
        Else
            sConsCadastro = sConsCadastro + "<CNPJ>" + numLote + "</CNPJ>"
        End If
        sConsCadastro = sConsCadastro + "</consMDFeNaoEnc>"
        ' Parsing happens outside any Try, so malformed field values raise to the caller before
        ' anything is logged or recorded.
        Documento.LoadXml(sConsCadastro)

        Dim ok As Boolean
        Dim URL_Final As String = ""
        ' The endpoint is read from URL_Final after this call. When no link is found the method
        ' returns silently, with no log entry and no row update.
        ok = LinkWebService(MDFe_TipoLink.MDFeConsNaoEnc, CStr(byTblFilial.Fields("UF")), CByte(byTblConsulta.Fields("tpAmb")), CStr(byTblConsulta.Fields("Versao")), URL_Final, 0)
        If Not ok Then Exit Sub
        Transmissor.Url = URL_Final

        Dim MsgErro As String
        Try
            CertificadoLeiaute = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), CStr(byTblFilial.Fields("Certificado")), CStr(byTblFilial.Fields("CertificadoSenha")), CStr(byTblFilial.Fields("CertificadoA3")), CStr(byTblFilial.Fields("CertificadoA3Senha")))
            ' An expired certificate is logged and recorded on the row, which gets Status 2
            ' through the default arguments. The service is never contacted.
            If CertificadoLeiaute.NotAfter < Now Then
                MsgErro = "CERTIFICADO VENCEU EM [" + CertificadoLeiaute.NotAfter.ToString + "]."
                ImprimeMDFeConsultaNaoEncerrados(MsgErro, CDbl(byTblConsulta.Fields("Controle")))
                Exit Sub
            End If
        Catch ex As Exception
            ' Any failure while loading the certificate is treated like expiry: it is logged,
            ' Status 2 is set, and the method exits.
            MsgErro = "Erro ao ler Certificado. Solicitando Consulta MDFe não encerrados."
            ImprimeMDFeConsultaNaoEncerrados(MsgErro, CDbl(byTblConsulta.Fields("Controle")))
            Exit Sub
        End Try

        Try
            Cabecalho.versaoDados = CStr(byTblFilial.Fields("VersaoMDFE"))
            Cabecalho.cUF = CStr(byTblFilial.Fields("CodigoIBGE"))
            Transmissor.mdfeCabecMsgValue = Cabecalho
            Transmissor.ClientCertificates.Add(CertificadoLeiaute)
            ' ReadXml turns the returned element into one table per element kind, so the root
            ' becomes retConsMDFeNaoEnc and each listed manifest becomes a row of infMDFe.
            XmlNode = Transmissor.mdfeConsNaoEnc(Documento)
            DsRetorno.ReadXml(XmlReader.Create(New StringReader(XmlNode.OuterXml)))
            ' The row is read only to confirm that the consultation exists and to keep its
            ' previous MensagemErro. If no row matches, nothing is stored and nothing is logged.
            DadosConsulta.Open("SELECT Controle, Mensagemerro FROM ManifestoMDFENaoEncerrados WHERE Controle = " & byTblConsulta.Fields("Controle"), dbMDFE, True, 0, 10)
            If Not DadosConsulta.EOF Then
                ' cStat 111 stores the returned manifests and 112 (none found) stores none; both mark
                ' the consultation Status 3. Every other code is recorded as Status 2 with the
                ' service's reason.
                If DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat") = 111 Or DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat") = 112 Then
                    ' With no infMDFe table, as when nothing is open, the upper bound is -1 and
                    ' the loop does not run.
                    For i As Integer = 0 To If(DsRetorno.Tables.Contains("infMDFe"), DsRetorno.Tables("infMDFe").Rows.Count, 0) - 1 Step 1
                        ' Each manifest gets a fresh field set and is inserted through the
                        ' ManifestoMDFENaoEncerradosRetorno command, linked by ControleConsulta.
                        tbManifestoMDFENaoEncerrados.Clear()
                        tbManifestoMDFENaoEncerrados.Add("ControleConsulta", byTblConsulta.Fields("Controle"), Recordset.TP.adInteger)
                        tbManifestoMDFENaoEncerrados.Add("Chave", DsRetorno.Tables("infMDFe").Rows(i).Item("chMDFe"), Recordset.TP.adVarChar)
                        tbManifestoMDFENaoEncerrados.Add("Protocolo", DsRetorno.Tables("infMDFe").Rows(i).Item("nProt"), Recordset.TP.adChar)
                        ' Mid is 1-based on the access key. Characters 26 to 34 give the manifest
                        ' number and characters 23 to 25 give the series.
                        tbManifestoMDFENaoEncerrados.Add("NumeroMDFE", Mid(DsRetorno.Tables("infMDFe").Rows(i).Item("chMDFe"), 26, 9), Recordset.TP.adChar)
                        tbManifestoMDFENaoEncerrados.Add("SerieMDFE", Mid(DsRetorno.Tables("infMDFe").Rows(i).Item("chMDFe"), 23, 3), Recordset.TP.adChar)
                        fCommander.AtribuirDataOperador(tbManifestoMDFENaoEncerrados)
                        Me.dbMDFE.Execute("ManifestoMDFENaoEncerradosRetorno", tbManifestoMDFENaoEncerrados, fCommander.IDTerminal, "", True)
                    Next
                    ' The reset keeps the last inserted manifest's Chave, Protocolo and other
                    ' fields out of the UPDATE built below.
                    tbManifestoMDFENaoEncerrados.Add("", Nothing, Recordset.TP.adInteger) ' LIMPA
                    tbManifestoMDFENaoEncerrados.Add("RetornoConsulta", XmlNode.OuterXml, Recordset.TP.adVarChar)
                    tbManifestoMDFENaoEncerrados.Add("Status", 3, Recordset.TP.adInteger)
                    tbManifestoMDFENaoEncerrados.Add("cStat", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat"), Recordset.TP.adInteger)
                    tbManifestoMDFENaoEncerrados.Add("xMotivo", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("xMotivo"), Recordset.TP.adVarChar)
                    tbManifestoMDFENaoEncerrados.Add("cUF", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cUF"), Recordset.TP.adVarChar)
                    ' The new cStat and xMotivo are placed first, then a blank line, then the
                    ' earlier history, so the newest entry reads first.
                    tbManifestoMDFENaoEncerrados.Add("MensagemErro", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat") & " - " & DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & DadosConsulta.Fields("MensagemErro"), Recordset.TP.adVarChar)
                    fCommander.AtribuirDataOperador(tbManifestoMDFENaoEncerrados)
                    ' The consultation row receives Status 3, the raw response XML and the result
                    ' fields.
                    dbMDFE.Execute("UPDATE ManifestoMDFENaoEncerrados " & tbManifestoMDFENaoEncerrados.Update(False) & " WHERE Controle = '" & byTblConsulta.Fields("Controle") & "'")
                    MsgErro = "Consulta Manifesto OK. " & DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat") & " - " & DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("xMotivo")
                    ' With Controle 0, byErro False and byGravar False, this only writes the log
                    ' file and leaves the Status 3 row untouched.
                    ImprimeMDFeConsultaNaoEncerrados(MsgErro, 0, False, False)
                Else
                    tbManifestoMDFENaoEncerrados.Add("", Nothing, Recordset.TP.adInteger) ' LIMPA
                    tbManifestoMDFENaoEncerrados.Add("RetornoConsulta", XmlNode.OuterXml, Recordset.TP.adVarChar)
                    tbManifestoMDFENaoEncerrados.Add("Status", 2, Recordset.TP.adInteger)
                    tbManifestoMDFENaoEncerrados.Add("cStat", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat"), Recordset.TP.adInteger)
                    tbManifestoMDFENaoEncerrados.Add("xMotivo", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("xMotivo"), Recordset.TP.adVarChar)
                    tbManifestoMDFENaoEncerrados.Add("cUF", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cUF"), Recordset.TP.adVarChar)
                    tbManifestoMDFENaoEncerrados.Add("MensagemErro", DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat") & " - " & DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & DadosConsulta.Fields("MensagemErro"), Recordset.TP.adVarChar)
                    fCommander.AtribuirDataOperador(tbManifestoMDFENaoEncerrados)
                    dbMDFE.Execute("UPDATE ManifestoMDFENaoEncerrados " & tbManifestoMDFENaoEncerrados.Update(False) & " WHERE Controle = '" & byTblConsulta.Fields("Controle") & "'")
                    ' Any cStat other than 111 or 112 ends here. The row has just been set to
                    ' Status 2 with the response.
                    MsgErro = "Erro consultando MDF-e não encerrados. Erro: " & DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("cStat") & " - " & DsRetorno.Tables("retConsMDFeNaoEnc").Rows(0).Item("xMotivo")
                    ' The default arguments add a second, timestamped copy of the failure text to
                    ' MensagemErro and set Status 2 again.
                    ImprimeMDFeConsultaNaoEncerrados(MsgErro, CDbl(byTblConsulta.Fields("Controle")))
                End If
            End If
        Catch ex As Exception
            ' This catches failures in transmission and in parsing, such as a response without a
            ' retConsMDFeNaoEnc table. The exception text is recorded against the row with Status
            ' 2.
            MsgErro = "Erro ao tentar receber retorno do envio da consulta de MDF-e não encerrados. Controle: [" & byTblConsulta.Fields("Controle") & "]. Erro: " & ex.Message
            ImprimeMDFeConsultaNaoEncerrados(MsgErro, CDbl(byTblConsulta.Fields("Controle")))
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Logs byMSG and, unless byGravar is False, adds it to the consultation row's MensagemErro.
    ''' With byErro the row's Status is set to byStatusErro, or to 2 when byStatusErro is 0.
    ''' </summary>
    Public Sub ImprimeMDFeConsultaNaoEncerrados(ByRef byMSG As String, ByVal byControle As Double, Optional ByVal byErro As Boolean = True, Optional ByVal byGravar As Boolean = True, Optional byStatusErro As Byte = 0)

        Dim tbFatura As Recordset = New Recordset
        Dim tbAtualiza As Recordset = New Recordset
        Dim mHandle As Integer
        mHandle = FreeFile()
        Try
            FileClose(mHandle)
            ' One log file per day, named by the current date in yyyy-MM-dd form, is opened in
            ' append mode under Caminho\log, and each line is prefixed with the time of day.
            FileOpen(mHandle, fCommander.Caminho & "\log\MDF-e " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append, OpenAccess.ReadWrite, OpenShare.Shared)
            PrintLine(mHandle, "(" & TimeOfDay & ") " & byMSG)
            FileClose(mHandle)
        Catch Exce As Exception
            ' Errors while logging are swallowed, so the database update below still runs.
            FileClose(mHandle)
        End Try

        If byGravar Then
            tbFatura.Open("SELECT MensagemErro FROM ManifestoMDFENaoEncerrados WHERE Controle = " & byControle, dbMDFE, True, 0, 10)
            Do While Not tbFatura.EOF
                tbAtualiza.Clear()
                ' When the history is over 2000 characters it is dropped and only the new entry is
                ' kept. An existing 2500-character text becomes just the timestamp, the message
                ' and two line breaks. Shorter histories get the new entry added in front.
                If Len(tbFatura.Fields("MensagemErro")) > 2000 Then
                    ' Single quotes in the message are doubled, as they must be inside an SQL
                    ' string literal.
                    tbAtualiza.Add("MensagemErro", FormatDateTime(Now, DateFormat.GeneralDate) + vbNewLine + Replace(byMSG, "'", "''", , , CompareMethod.Text) + vbNewLine + vbNewLine, Recordset.TP.adVarChar)
                Else
                    tbAtualiza.Add("MensagemErro", FormatDateTime(Now, DateFormat.GeneralDate) + vbNewLine + Replace(byMSG, "'", "''", , , CompareMethod.Text) + vbNewLine + vbNewLine & tbFatura.Fields("MensagemErro"), Recordset.TP.adVarChar)
                End If
                If byErro Then
                    If byStatusErro > 0 Then
                        tbAtualiza.Add("Status", byStatusErro, Recordset.TP.adInteger)
                    Else
                        tbAtualiza.Add("Status", 2, Recordset.TP.adInteger)
                    End If
                End If
                fCommander.AtribuirDataOperador(tbAtualiza)
                ' Every row with this Controle is updated on each pass, so the text is computed
                ' from whichever row is current at the time.
                dbMDFE.Execute("UPDATE ManifestoMDFENaoEncerrados " & tbAtualiza.Update(False) & " WHERE Controle = " & byControle)
                tbFatura.MoveNext()
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Processes every MDFeStatusServico row of this branch that is still at Status 0. Before each
    ''' check it records the event kind and Controle in the shared fields.
    ''' </summary>
    Public Sub LerStatus(byTblFilial As Recordset)
        Dim tbStatus As Recordset = New Recordset
        tbStatus.Open("SELECT Controle FROM MDFeStatusServico WHERE Status = 0 AND Filial = " & byTblFilial.Fields("Codigo"), dbMDFE, True, 0, 10)
        Do While Not tbStatus.EOF
            fProcessandoEvento = ProcessandoEvento.Status
            fControle = CDbl(tbStatus.Fields("Controle"))
            VerificaStatusServico(byTblFilial, CLng(tbStatus.Fields("Controle")))
            tbStatus.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Checks the service status for the branch's UF and environment and stores the result on the
    ''' MDFeStatusServico row byControle. For some responses it also updates the branch's
    ''' HorarioVerao flag.
    ''' </summary>
    Public Sub VerificaStatusServico(byTblFilial As Recordset, ByVal byControle As Long)
        Dim Documento As XmlDocument = New XmlDocument
        Dim CertificadoLeiaute As X509Certificate2 = New X509Certificate2
        Dim XmlNode As XmlElement
        Dim DsRetorno As DataSet = New DataSet
        Dim DadosConsulta As Recordset = New Recordset
        Dim Transmissor As mdfeStatusServicoMDF.MDFeStatusServico = New mdfeStatusServicoMDF.MDFeStatusServico
        Dim Cabecalho As mdfeStatusServicoMDF.mdfeCabecMsg = New mdfeStatusServicoMDF.mdfeCabecMsg
        ' tpAmb comes from the branch's AmbienteMDFE, and the same value selects the endpoint
        ' below.
        Documento.LoadXml("<?xml version=""1.0"" encoding=""UTF-8""?>" & "<consStatServMDFe xmlns=""http://www.portalfiscal.inf.br/mdfe"" versao=""" & byTblFilial.Fields("VersaoMDFE") & """><tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb><xServ>STATUS</xServ></consStatServMDFe>")

        Dim ok As Boolean
        Dim URL_Final As String = ""
        ok = LinkWebService(MDFe_TipoLink.MDFeStatusServico, CStr(byTblFilial.Fields("UF")), CByte(byTblFilial.Fields("AmbienteMDFE")), CStr(byTblFilial.Fields("VersaoMDFE")), URL_Final, 0)
        If Not ok Then Exit Sub
        Transmissor.Url = URL_Final

        Try
            CertificadoLeiaute = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), CStr(byTblFilial.Fields("Certificado")), CStr(byTblFilial.Fields("Certificadosenha")), CStr(byTblFilial.Fields("CertificadoA3")), CStr(byTblFilial.Fields("CertificadoA3Senha")))
        Catch ex As Exception
            ' A certificate that cannot be loaded is reported through ImprimeStatusServico, and
            ' the service is never called.
            ImprimeStatusServico(byControle, "Erro ao carregar certificado: " + ex.Message, 2)
            Exit Sub
        End Try

        If IsDate(CertificadoLeiaute.NotAfter) Then
            ' Expiry is checked against the local clock, and an expired certificate stops the
            ' check before any request is sent.
            If CertificadoLeiaute.NotAfter < Now Then
                ImprimeStatusServico(byControle, "Certificado já venceu no dia " + CertificadoLeiaute.NotAfter.ToString + ". Favor substituir por outro CERTIFICADO A1. Dranolix recomenda certificado A1.", 2)
                Exit Sub
            End If
        End If

        Try
            Cabecalho.versaoDados = CStr(byTblFilial.Fields("VersaoMDFE"))
            Cabecalho.cUF = CStr(byTblFilial.Fields("CodigoIBGE"))
            Transmissor.mdfeCabecMsgValue = Cabecalho
            Transmissor.ClientCertificates.Add(CertificadoLeiaute)
            XmlNode = Transmissor.mdfeStatusServicoMDF(Documento)
            DsRetorno.ReadXml(XmlReader.Create(New StringReader(XmlNode.OuterXml)))
            DadosConsulta.Clear()
            ' Status 3 is written for any parsed response, whatever its cStat. The Mensagem field
            ' repeats xMotivo.
            DadosConsulta.Add("Status", 3, Recordset.TP.adInteger)
            DadosConsulta.Add("Mensagem", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("xMotivo"), Recordset.TP.adVarChar)
            DadosConsulta.Add("cStat", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("cStat"), Recordset.TP.adInteger)
            DadosConsulta.Add("xMotivo", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("xMotivo"), Recordset.TP.adVarChar)
            DadosConsulta.Add("tpAmb", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("tpAmb"), Recordset.TP.adInteger)
            DadosConsulta.Add("verAplic", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("verAplic"), Recordset.TP.adVarChar)
            DadosConsulta.Add("cUF", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("cUF"), Recordset.TP.adInteger)
            DadosConsulta.Add("dhRecbto", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("dhRecbto"), Recordset.TP.adVarChar)
            Try
                ' If the response has no tMed column, Item throws here and the field is simply
                ' left out, so the rest of the update still goes through.
                DadosConsulta.Add("tMed", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("tMed"), Recordset.TP.adInteger)
            Catch ex As Exception
            End Try
            DadosConsulta.Add("versao", DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("versao"), Recordset.TP.adVarChar)

            ' The certificate's expiry, subject and issuer are stored with each check, so the row
            ' shows which certificate was used.
            DadosConsulta.Add("CertificadoNotAfter", CertificadoLeiaute.NotAfter, Recordset.TP.adDBTimeStamp)
            DadosConsulta.Add("CertificadoSubject", CertificadoLeiaute.Subject, Recordset.TP.adVarChar)
            DadosConsulta.Add("CertificadoIssuer", CertificadoLeiaute.Issuer, Recordset.TP.adVarChar)
            fCommander.AtribuirDataOperador(DadosConsulta)
            dbMDFE.Execute("UPDATE MDFeStatusServico " & DadosConsulta.Update(False) & " WHERE Controle = " & byControle)

            If DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("cStat") = 107 Then
                ' Horário de verão
                DadosConsulta.Clear()
                ' dhRecbto ends in a UTC offset. "-03:00" sets HorarioVerao 0 and "-02:00" sets it
                ' 1. Any other offset adds no HorarioVerao field, so the FILIAL update carries
                ' only what AtribuirDataOperador adds.
                If Right(DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("dhRecbto").ToString, 6) = "-03:00" Then
                    DadosConsulta.Add("HorarioVerao", 0, Recordset.TP.adInteger)
                ElseIf Right(DsRetorno.Tables("retConsStatServMDFe").Rows(0).Item("dhRecbto").ToString, 6) = "-02:00" Then
                    DadosConsulta.Add("HorarioVerao", 1, Recordset.TP.adInteger)
                End If
                fCommander.AtribuirDataOperador(DadosConsulta)
                ' The flag goes to the FILIAL table in the CRP0001 database, on the row whose
                ' Codigo matches the branch.
                dbMDFE.Execute("UPDATE CRP0001..FILIAL " & DadosConsulta.Update(False) & " WHERE Codigo = " & byTblFilial.Fields("Codigo"))
            End If

        Catch ex As Exception
            ' A failure raised by the FILIAL update arrives here after the status row has already
            ' been written with Status 3.
            ImprimeStatusServico(byControle, "Erro no envio do comando da consulta status serviço: " + ex.Message, 2)
        End Try
    End Sub

End Class
