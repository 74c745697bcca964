' Builds, signs and sends the MDF-e closure event (event type 110112) for one manifest, then
' records what the web service answered. The single method assembles the event XML as text from
' the branch recordset and the caller's arguments, signs it, saves the signed request to the temp
' repository and posts it to the event reception service using the branch certificate. Both
' request and response XML are stored on the CTE..MDFE row, and the returned cStat decides which
' MovimentoMDFE columns are written and which averbação call runs. Option Compare Text makes the
' string comparisons here, such as the version check, case-insensitive.
Option Compare Text

Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports MessagingToolkit.Barcode
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.Xml
Imports System.IO
Imports VeldaTia.Net.mdfeRecepcaoEvento
Imports Newtonsoft.Json
Imports RestSharp
Imports VeldaTia.Net.MDFeConsulta
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports MessagingToolkit
Imports System.Web.Services.Protocols
Imports VeldaTia.Net.MDFeDownload
Imports System.Drawing
Imports CentralDranolix.Net
Imports System.Web.Services


Partial Public Class MDFE

#Region "Eventos"

    ''' <summary>
    ''' byControle keys both the CTE..MDFE and MovimentoMDFE rows, byProtocolo goes into nProt, and
    ''' byDataHoraEncerrar must parse as a date. byTblFilial must expose VersaoMDFE, CodigoIBGE,
    ''' AmbienteMDFE, Documento, TipoDocumento, UF, Codigo and the certificate fields read below.
    ''' </summary>
    Public Sub EncerrarWEBMDFEEvento(
                         ByVal byProtocolo As Double,
                         ByVal byChave As String,
                         ByVal byControle As Double,
                         ByVal byCodigoMunicipioEncerrar As String,
                         ByVal byCodigoUFEncerrar As String,
                         ByVal byTblFilial As Recordset,
                         ByVal byHorarioVerao As Byte,
                        ByVal byDataHoraEncerrar As String)

        Dim vCertificado = New X509Certificate2

        Dim vXMLRetorno As XmlElement
        Dim vMensagem As String
        Dim vListaEns As DataSet = New DataSet
        Dim vSerializeXML As XmlDocument = New XmlDocument

        Dim vRecordsetCTe As Recordset = New Recordset
        Dim vConsultaMDFE As mdfeRecepcaoEvento.MDFeRecepcaoEvento = New mdfeRecepcaoEvento.MDFeRecepcaoEvento
        Dim vCabecMsg As mdfeRecepcaoEvento.mdfeCabecMsg = New mdfeRecepcaoEvento.mdfeCabecMsg

        Dim vNovoID As String

        ' The same code is written into the Id attribute and into the tpEvento element, so both
        ' change together.
        Dim vTPEv As String = "110112" 'Var<St>

        ' The string "01" converts to the Byte 1. Format gives "01" inside the Id, but
        ' concatenation writes nSeqEvento as "1". The sequence is fixed, so a repeated closure for
        ' the same key sends the same Id.
        Dim vnSeqEvento As Byte = "01" 'Var<Byte>

        Dim vNovoTXT As String
        ' The same version string feeds the eventoMDFe and detEvento version attributes, the SOAP
        ' header and the web service link lookup.
        Dim vVersaoEvento As String = byTblFilial.Fields("VersaoMDFE")
        Dim vEvento As String = "Encerramento" 'Var<St>
        Dim vDHEV As String
        Dim vRSEnce As Recordset = New Recordset

        ' A null HorarioVerao becomes "**" and a null FusoHorario becomes "". The result is only
        ' appended to dhEvento in the non-1.00 layouts.
        vDHEV = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        ' This check must come before the CDate calls below, which would throw on text that is not
        ' a date.
        If Not IsDate(byDataHoraEncerrar) Then
            vMensagem = "ERRO: DATA DO ENCERRAMENTO NÃO INFORMADO! Atualizar MDFEImpressao.dll"
            ImprimeNovo(vMensagem, byControle, 0, True, True, 0)
            Exit Sub
        End If

        ' For a key K, the ID is "110112" & K & "01". The attribute written below adds the "ID"
        ' prefix, giving "ID110112" & K & "01".
        vNovoID = vTPEv & byChave & Format(vnSeqEvento, "00")

        ' The 1.00 layout writes dhEvento without the timezone suffix and always uses a CNPJ
        ' element.
        If byTblFilial.Fields("VersaoMDFE") = "1.00" Then
            ' Removes every non-alphanumeric character from the document number, so
            ' "11.222.333/0001-44" becomes "11222333000144". dtEnc uses only the date part of the
            ' closure date.
            vNovoTXT = "<eventoMDFe versao=""" & vVersaoEvento & """ xmlns=""http://www.portalfiscal.inf.br/mdfe""><infEvento Id=""ID" & vNovoID & """><cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao><tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb><CNPJ>" & Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ><chMDFe>" & byChave & "</chMDFe><dhEvento>" & Format(CDate(byDataHoraEncerrar), "yyyy-MM-ddTHH:mm:ss") & "</dhEvento><tpEvento>" & vTPEv & "</tpEvento><nSeqEvento>" & vnSeqEvento & "</nSeqEvento><detEvento versaoEvento="""
            vNovoTXT &= vVersaoEvento & """><evEncMDFe><descEvento>" & vEvento & "</descEvento><nProt>" & byProtocolo & "</nProt><dtEnc>" & Format(CDate(byDataHoraEncerrar), "yyyy-MM-dd") & "</dtEnc><cUF>" & byCodigoUFEncerrar & "</cUF><cMun>" & byCodigoMunicipioEncerrar & "</cMun></evEncMDFe></detEvento></infEvento></eventoMDFe>"
        Else
            ' TipoDocumento 2 sends a CPF element with digits only, taken from SoNumeros. Any
            ' other value falls through to the CNPJ branch.
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                vNovoTXT = "<eventoMDFe versao=""" & vVersaoEvento & """ xmlns=""http://www.portalfiscal.inf.br/mdfe""><infEvento Id=""ID" & vNovoID & """><cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao><tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb><CPF>" & fCommander.SoNumeros(byTblFilial.Fields("Documento"), "") & "</CPF><chMDFe>" & byChave & "</chMDFe><dhEvento>" & Format(CDate(byDataHoraEncerrar), "yyyy-MM-ddTHH:mm:ss") & vDHEV & "</dhEvento><tpEvento>" & vTPEv & "</tpEvento><nSeqEvento>" & vnSeqEvento & "</nSeqEvento><detEvento versaoEvento="""
                vNovoTXT &= vVersaoEvento & """><evEncMDFe><descEvento>" & vEvento & "</descEvento><nProt>" & byProtocolo & "</nProt><dtEnc>" & Format(CDate(byDataHoraEncerrar), "yyyy-MM-dd") & "</dtEnc><cUF>" & byCodigoUFEncerrar & "</cUF><cMun>" & byCodigoMunicipioEncerrar & "</cMun></evEncMDFe></detEvento></infEvento></eventoMDFe>"

            Else
                ' ADICIONA REGEX.REPLACE ONDE RETIRA CARACTERES NAO NUMERICOS DA VARIÁVEL DE DOCUMENTO, DESTA FORMA PODEMOS ENVIAR CNPJ PONTUADOS.
                ' OBS: CPF DEVE SER SEMPRE NÚMEROS, E NÃO SERÁ RETIRADO NESTA VARIÁVEL.
                vNovoTXT = "<eventoMDFe versao=""" & vVersaoEvento & """ xmlns=""http://www.portalfiscal.inf.br/mdfe""><infEvento Id=""ID" & vNovoID & """><cOrgao>" & byTblFilial.Fields("CodigoIBGE") & "</cOrgao><tpAmb>" & byTblFilial.Fields("AmbienteMDFE") & "</tpAmb><CNPJ>" & Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ><chMDFe>" & byChave & "</chMDFe><dhEvento>" & Format(CDate(byDataHoraEncerrar), "yyyy-MM-ddTHH:mm:ss") & vDHEV & "</dhEvento><tpEvento>" & vTPEv & "</tpEvento><nSeqEvento>" & vnSeqEvento & "</nSeqEvento><detEvento versaoEvento="""
                vNovoTXT &= vVersaoEvento & """><evEncMDFe><descEvento>" & vEvento & "</descEvento><nProt>" & byProtocolo & "</nProt><dtEnc>" & Format(CDate(byDataHoraEncerrar), "yyyy-MM-dd") & "</dtEnc><cUF>" & byCodigoUFEncerrar & "</cUF><cMun>" & byCodigoMunicipioEncerrar & "</cMun></evEncMDFe></detEvento></infEvento></eventoMDFe>"
            End If
        End If

        ' VALIDA CÓDIGO DO IBGE ( CODIGO DO IBGE DO ESTADO NO QUAL VAI SER ENCERRADO, QUANDO NÃO INFORMADO O CÓDIGO CADASTRADO PODE NÃO SER CORRETO )
        If Val(byCodigoUFEncerrar) = 0 Then
            ' Val returns 0 for blank or non-numeric text, so "" or "SP" stops here, while "35"
            ' continues. Nothing has been parsed, signed or sent yet.
            vMensagem = "Código do IBGE não informado no cadastro do estado de encerramento!"
            ImprimeNovo(vMensagem, byControle, 0, True, True, 0)
            Exit Sub
        End If

        ' The concatenated text becomes the DOM that the signer modifies and that is later sent.
        ' This parse is outside any Try block.
        vSerializeXML.LoadXml(vNovoTXT)

        Try

            ' The signer gets the ID without the "ID" prefix that the infEvento attribute carries.
            geraAssinaturaDigitalXMLID(byTblFilial, vSerializeXML, vNovoID)

        Catch ex As Exception

            vMensagem = "Erro ao carregar certificado da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message

            ImprimeNovo(vMensagem, byControle, 0, True, True, 0)
            Exit Sub

        End Try

        ' Saving after signing means the file holds the signed request. Saving before the send
        ' means the file exists even if the call fails.
        vSerializeXML.Save(fCommander.Caminho & "\CTERepositorioTemp\" & byChave & "-ped-enc.xml")

        Dim sLink As String = ""

        ' LinkWebService fills sLink by reference from UF, environment and version. If it returns
        ' False, this method ends without a message of its own.
        If Not LinkWebService(MDFe_TipoLink.MDFeRecepcaoEvento, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteMDFe"), byTblFilial.Fields("VersaoMDFE"), sLink, 0) Then Exit Sub

        vConsultaMDFE.Url = sLink

        'certificado
        Try

            ' The certificate is used for the client side of the HTTPS call, and its expiry is
            ' compared against local Now. Any exception thrown while loading it leads to the
            ' generic message below, without the exception text.
            vCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            If vCertificado.NotAfter < Now Then

                vMensagem = "CERTIFICADO VENCEU EM [" & vCertificado.NotAfter.ToString & "]."

                ImprimeNovo(vMensagem, byControle, 0, True, True, 0)
                Exit Sub

            End If

        Catch ex As Exception

            vMensagem = "Erro ao ler Certificado. Solicitando Encerramento da nota ref. Chave [" & byChave & "]"
            ImprimeNovo(vMensagem, byControle, 0, True, True, 0)
            Exit Sub

        End Try

        Try
            ' The header uses the branch's CodigoIBGE, the same value as cOrgao, and not the
            ' closing UF passed in byCodigoUFEncerrar.
            vCabecMsg.versaoDados = byTblFilial.Fields("VersaoMDFE")
            vCabecMsg.cUF = byTblFilial.Fields("CodigoIBGE")

            vConsultaMDFE.mdfeCabecMsgValue = vCabecMsg

            vConsultaMDFE.ClientCertificates.Add(vCertificado)

            vXMLRetorno = vConsultaMDFE.mdfeRecepcaoEvento(vSerializeXML)

            ' ReadXml infers tables from element names. If the response has no infEvento element,
            ' the Rows(0) reads below throw and control goes to the outer Catch.
            vListaEns.ReadXml(XmlReader.Create(New StringReader(vXMLRetorno.OuterXml)))

            ' The raw response and the signed request are stored before cStat is examined, so they
            ' are kept whatever status comes back.
            vRSEnce.Add("", Nothing, Recordset.TP.String)
            vRSEnce.Add("retEncMDFe", vXMLRetorno.OuterXml, Recordset.TP.LongText)
            vRSEnce.Add("encMDFe", vSerializeXML.OuterXml, Recordset.TP.LongText)

            fCommander.AtribuirDataOperador(vRSEnce)

            ' Here Controle is concatenated without quotes, while the MovimentoMDFE updates below
            ' quote it.
            dbMDFE.Execute("UPDATE CTE..MDFE " & vRSEnce.Update(False) & " WHERE Controle = " & byControle)

            ' Only the first infEvento row is examined, and each status gets its own mix of row
            ' updates, averbação calls and messages.
            Select Case vListaEns.Tables("infEvento").Rows(0).Item("cStat")

                Case Is = 135 'Evento registrado e vinculado'

                    ' The previous MensagemErro is read so the new status can be prepended to it.
                    ' If no row matches, this case writes nothing and shows no message.
                    vRecordsetCTe.Open("SELECT Controle, Mensagemerro FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE, True, 0, 10, 0, "")

                    If Not vRecordsetCTe.EOF Then

                        vRSEnce.Add("", Nothing, Recordset.TP.String)
                        ' The stored text becomes "cStat - xMotivo", two line breaks, then the
                        ' earlier message.
                        vRSEnce.Add("MensagemErro", vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & vRecordsetCTe.Fields("MensagemErro"), Recordset.TP.LongText)
                        vRSEnce.Add("StatusEncerrar", 4, Recordset.TP.String)

                        vRSEnce.Add("ProtocoloEncerrar", vListaEns.Tables("infEvento").Rows(0).Item("nProt"), Recordset.TP.String)
                        ' dhRegEvento from the response is stored as the closure receipt date, and
                        ' nProt as the closure protocol.
                        vRSEnce.Add("DataReciboEncerrar", vListaEns.Tables("infEvento").Rows(0).Item("dhRegEvento"), Recordset.TP.DateN)

                        fCommander.AtribuirDataOperador(vRSEnce)

                        dbMDFE.Execute("UPDATE MovimentoMDFE " & vRSEnce.Update(False) & " WHERE Controle = '" & byControle & "'")

                        ' Status 135 and 609 call GravaAverbacao with False, True, while 218 uses
                        ' True, False.
                        GravaAverbacao(byTblFilial, vRecordsetCTe.Fields("Controle"), False, True)

                        vMensagem = " Manifesto ref. Chave : [" & vListaEns.Tables("infEvento").Rows(0).Item("chMDFe") & "] OK. " & vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo")

                        ImprimeNovo(vMensagem, 0, 0, False, False, 0)

                    End If

                ' The code handles this status as a cancelled manifest. It sets StatusCancelar 4,
                ' DAMDFE 1 and StatusEncerrar 2, then records the repository control for the
                ' branch code.
                Case Is = 218 'Nota Fiscal já cancelada'

                    vRecordsetCTe.Open("SELECT Controle, Mensagemerro FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE, True, 0, 10, 0, "")

                    If Not vRecordsetCTe.EOF Then

                        vRSEnce.Add("", Nothing, Recordset.TP.String)
                        vRSEnce.Add("MensagemErro", vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & vRecordsetCTe.Fields("MensagemErro"), Recordset.TP.LongText)
                        ' GRAVAR STATUS
                        vRSEnce.Add("StatusCancelar", 4, Recordset.TP.String)
                        vRSEnce.Add("DAMDFE", 1, Recordset.TP.String)
                        vRSEnce.Add("StatusEncerrar", 2, Recordset.TP.String)

                        fCommander.AtribuirDataOperador(vRSEnce)

                        dbMDFE.Execute("UPDATE MovimentoMDFE " & vRSEnce.Update(False) & " WHERE Controle = '" & byControle & "'")

                        GravaAverbacao(byTblFilial, vRecordsetCTe.Fields("Controle"), True, False)
                        GravaMDFERepositorioControle(byControle, byTblFilial.Fields("Codigo"))

                        vMensagem = " Manifesto ref. Chave : [" & byChave & "] OK. " & vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo")
                        ImprimeNovo(vMensagem, 0, 0, False, False, 0)

                    End If

                ' No row is updated for a duplicate event. This is the only call that passes 5 as
                ' the last ImprimeNovo argument.
                Case Is = 573 'Duplicidade de evento.'

                    vMensagem = "Erro encerrando chave: [" & byChave & "]. Erro: " & vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo")
                    ImprimeNovo(vMensagem, byControle, 0, True, True, 5)

                ' Handled like 135, but no protocol or receipt date is recorded.
                Case Is = 609

                    vRecordsetCTe.Open("SELECT Controle, Mensagemerro FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE, True, 0, 10, 0, "")

                    If Not vRecordsetCTe.EOF Then

                        vRSEnce.Add("", Nothing, Recordset.TP.String)
                        vRSEnce.Add("MensagemErro", vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo") & vbCrLf & vbCrLf & vRecordsetCTe.Fields("MensagemErro"), Recordset.TP.LongText)
                        vRSEnce.Add("StatusEncerrar", 4, Recordset.TP.String)

                        fCommander.AtribuirDataOperador(vRSEnce)

                        dbMDFE.Execute("UPDATE MovimentoMDFE " & vRSEnce.Update(False) & " WHERE Controle = '" & byControle & "'")

                        GravaAverbacao(byTblFilial, vRecordsetCTe.Fields("Controle"), False, True)

                        vMensagem = " Manifesto ref. Chave : [" & byChave & "] OK. " & vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo")
                        ImprimeNovo(vMensagem, 0, 0, False, False, 0)

                    End If

                Case Is = 631
                    ' No caso de usuários autorizados somente por NFe mesmo.
                    vMensagem = "Erro encerrando chave: [" & byChave & "]. " & vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo")

                    ' The error is shown first, and then Status is set to 5 without checking that
                    ' the MovimentoMDFE row exists.
                    ImprimeNovo(vMensagem, byControle, 0, True, True, 0)
                    vRSEnce.Add("", Nothing, Recordset.TP.String)
                    vRSEnce.Add("Status", 5, Recordset.TP.String)

                    fCommander.AtribuirDataOperador(vRSEnce)

                    dbMDFE.Execute("UPDATE MovimentoMDFE " & vRSEnce.Update(False) & " WHERE Controle = '" & byControle & "'")

                Case Else

                    ' Any other status only produces a message. The request and response were
                    ' already stored on CTE..MDFE above.
                    vMensagem = "Erro encerrando chave: [" & byChave & "]. Erro: " & vListaEns.Tables("infEvento").Rows(0).Item("cStat") & " - " & vListaEns.Tables("infEvento").Rows(0).Item("xMotivo")
                    ImprimeNovo(vMensagem, byControle, 0, True, True, 0)

            End Select

            ' The file holds the parsed DataSet, not the raw response. It is skipped whenever an
            ' earlier step in this Try throws.
            vListaEns.WriteXml(fCommander.Caminho & "\CTERepositorioTemp\" & byChave & "-retEventoEnc.xml")

        Catch ex As Exception

            ' Catches failures from the web call, the response parsing, the database updates and
            ' the averbação calls alike.
            vMensagem = "Erro ao tentar receber retorno do envio de encerramento. Chave: [" & byChave & "]. Erro: " & ex.Message

            ImprimeNovo(vMensagem, byControle, 0, True, True, 0)

        End Try

    End Sub

#End Region

End Class
