' Builds, signs, validates and sends an MDF-e event that includes DF-e keys in a manifest, then
' stores the request and the reply. It also hands pending rows of a branch to the query for
' manifests that are not closed. InclusaoDFeEvento reads the keys and municipalities for one event
' row and assembles the eventoMDFe XML as a string. It then signs it by its Id, checks it against
' XSD files in the Schema folder, and posts it with the branch certificate to the URL from
' LinkWebService. Exceptions caught here are logged through ImprimeNovo and end the call without
' rethrowing. ConsultarMDFeNaoEncerrados sets the shared fields fProcessandoEvento and fControle
' before each call to TransmiteConsultarMDFeNaoEncerrados.
Option Compare Text

Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports VeldaTia.Net.cteWSComunicacao
Imports System.Data.SqlClient

Partial Public Class MDFE


    ''' <summary>
    ''' byTblFilial supplies the branch settings: version, environment, IBGE code, document and
    ''' certificate fields. byTblManifestoMDFEEventoIncluirDFe is the event row, supplying Controle,
    ''' Sequencia, Chave and Protocolo.
    ''' </summary>
    Public Sub InclusaoDFeEvento(byTblFilial As CentralDranolix.Net.Recordset, byTblManifestoMDFEEventoIncluirDFe As CentralDranolix.Net.Recordset)
        Dim bxCertificado As New X509Certificate2
        Dim bxMDFeRecepcaoEventoResult As Xml.XmlElement
        Dim bxDs As New DataSet
        Dim bxXmlDoc As New Xml.XmlDocument
        Dim bxXmlDocConsultarMDFeNaoEncerrados As New Xml.XmlDocument
        Dim bxMDFeEvento As New CentralDranolix.Net.Recordset
        Dim bxMDFe As New CentralDranolix.Net.Recordset
        Dim bxSQL As String
        Dim bxMDFeRecepcaoEvento As New VeldaTia.Net.mdfeRecepcaoEvento.MDFeRecepcaoEvento
        Dim bxMDFeEventoCabec As New VeldaTia.Net.mdfeRecepcaoEvento.mdfeCabecMsg
        ' The event type goes into both the Id and the tpEvento element, so they always match.
        Dim tpEvento = "110115"
        Dim id As String
        Dim nseq As String
        Dim xml As String
        Dim detEvento As String
        Dim versao As String = byTblFilial!VersaoMDFE
        Dim descEvento = "Inclusão DF-e"
        Dim dhEvento As String

        Dim bxRs As New CentralDranolix.Net.Recordset

        ' Returns one row per key to include, with the IBGE code and name of its loading and
        ' unloading cities. Because of the inner joins, a key whose city code has no Cidade row
        ' drops out.
        bxSQL = "SELECT CidadeCarga.CodigoMunicipioFOL AS CidadeCargaIBGE, CidadeCarga.Nome AS CidadeCargaNome,"
        bxSQL = bxSQL & " CidadeDescarga.CodigoMunicipioFOL AS CidadeDescargaIBGE, CidadeDescarga.Nome AS CidadeDescargaNome,"
        bxSQL = bxSQL & " ManifestoMDFEEventoIncluirDFeChave.Chave"
        bxSQL = bxSQL & " FROM ManifestoMDFEEventoIncluirDFeChave"
        bxSQL = bxSQL & " INNER JOIN ManifestoMDFEEventoIncluirDFe ON ManifestoMDFEEventoIncluirDFe.Controle = ManifestoMDFEEventoIncluirDFeChave.IncluirDFeControle"

        bxSQL = bxSQL & " INNER JOIN Cidade AS CidadeCarga ON ManifestoMDFEEventoIncluirDFeChave.MunicipioCarga = CidadeCarga.Codigo"
        bxSQL = bxSQL & " INNER JOIN Cidade AS CidadeDescarga ON ManifestoMDFEEventoIncluirDFeChave.MunicipioDescarga = CidadeDescarga.Codigo"

        bxSQL = bxSQL & " WHERE ManifestoMDFEEventoIncluirDFeChave.IncluirDFeControle = " & byTblManifestoMDFEEventoIncluirDFe!Controle
        bxSQL = bxSQL & " AND ManifestoMDFEEventoIncluirDFe.Sequencia = " & byTblManifestoMDFEEventoIncluirDFe!Sequencia

        bxRs.Open(bxSQL, dbMDFE, True, 0, 10, 0, "")

        ' With no key rows, nothing is built or sent and the method returns without logging
        ' anything.
        If bxRs.EOF = False Then
            nseq = Format(byTblManifestoMDFEEventoIncluirDFe!Sequencia, "00")

            id = tpEvento & byTblManifestoMDFEEventoIncluirDFe!Chave & nseq
            Dim bxFusoHorario As String = FusoHorario(fCommander.ValNull(byTblFilial!HorarioVerao, "**"), fCommander.ValNull(byTblFilial!FusoHorario, ""))

            xml = "<eventoMDFe versao=""" & versao & """ xmlns=""http://www.portalfiscal.inf.br/mdfe"">"
            xml = xml & "<infEvento Id=""ID" & id & """>"

            xml = xml & "<cOrgao>" & byTblFilial!CodigoIBGE & "</cOrgao>"
            xml = xml & "<tpAmb>" & byTblFilial!AmbienteMDFE & "</tpAmb>"

            ' TipoDocumento 2 sends the document as CPF with SoNumeros. Otherwise it is sent as
            ' CNPJ with every non-alphanumeric character removed, so "12.345.678/0001-90" becomes
            ' "12345678000190".
            If byTblFilial!TipoDocumento = 2 Then
                xml = xml & "<CPF>" & fCommander.SoNumeros(byTblFilial!Documento, "") & "</CPF>"
            Else
                xml = xml & "<CNPJ>" & Regex.Replace(byTblFilial!Documento.ToString, "[^a-zA-Z0-9]", "") & "</CNPJ>"
            End If

            xml = xml & "<chMDFe>" & byTblManifestoMDFEEventoIncluirDFe!Chave & "</chMDFe>"
            dhEvento = Format(Now, "yyyy-MM-ddTHH:mm:ss") & bxFusoHorario
            xml = xml & "<dhEvento>" & dhEvento & "</dhEvento>"
            xml = xml & "<tpEvento>" & tpEvento & "</tpEvento>"
            xml = xml & "<nSeqEvento>" & byTblManifestoMDFEEventoIncluirDFe!Sequencia & "</nSeqEvento>"

            xml = xml & "<detEvento versaoEvento=""" & versao & """>"

            detEvento = "<evIncDFeMDFe>"
            detEvento = detEvento & "<descEvento>" & descEvento & "</descEvento>"
            detEvento = detEvento & "<nProt>" & byTblManifestoMDFEEventoIncluirDFe!Protocolo & "</nProt>"
            ' The loading municipality is read from the first row only, before the loop starts.
            detEvento = detEvento & "<cMunCarrega>" & bxRs!CidadeCargaIBGE & "</cMunCarrega>"
            detEvento = detEvento & "<xMunCarrega>" & bxRs!CidadeCargaNome & "</xMunCarrega>"
            ' The loop starts at that same first row, so every returned key, the first included,
            ' yields one infDoc with its own unloading city.
            While bxRs.EOF = False
                detEvento = detEvento & "<infDoc>"
                detEvento = detEvento & "<cMunDescarga>" & bxRs!CidadeDescargaIBGE & "</cMunDescarga>"
                detEvento = detEvento & "<xMunDescarga>" & bxRs!CidadeDescargaNome & "</xMunDescarga>"
                detEvento = detEvento & "<chNFe>" & bxRs!Chave & "</chNFe>"
                detEvento = detEvento & "</infDoc>"
                bxRs.MoveNext
            End While
            detEvento = detEvento & "</evIncDFeMDFe>"


            xml = xml & detEvento
            xml = xml & "</detEvento>"

            xml = xml & "</infEvento></eventoMDFe>"

            bxXmlDoc.LoadXml(xml)
            bxXmlDocConsultarMDFeNaoEncerrados.LoadXml(detEvento)

            ' Signing comes before any validation or sending. If it throws, the error is logged
            ' against Controle and the method returns.
            Try
                geraAssinaturaDigitalXMLID(byTblFilial, bxXmlDoc, id)

            Catch ex As Exception
                ImprimeNovo("Erro ao carregar certificado da Filial [" & byTblFilial!Codigo & "]: " & ex.Message,
                            byTblManifestoMDFEEventoIncluirDFe!Controle, 0, True, True, 0)
                Exit Sub
            End Try

            validaXML(bxXmlDocConsultarMDFeNaoEncerrados, fCommander.Caminho & "\Schema\evInclusaoDFeMDFe_v" & byTblFilial!VersaoMDFE & ".xsd")
            validaXML(bxXmlDoc, fCommander.Caminho & "\Schema\eventoMDFe_v" & byTblFilial!VersaoMDFE & ".xsd")

            Dim bxLinkWebService As String = ""

            ' When LinkWebService returns False, no certificate is read and nothing is sent or
            ' logged.
            If LinkWebService(MDFe_TipoLink.MDFeRecepcaoEvento, byTblFilial!UF, byTblFilial!AmbienteMDFe, byTblFilial!VersaoMDFE, bxLinkWebService, 0) = True Then

                bxMDFeRecepcaoEvento.Url = bxLinkWebService

                Try
                    bxCertificado = ObterCertificado(byTblFilial!CertificadoBase64, byTblFilial!Certificado, byTblFilial!CertificadoSenha, byTblFilial!CertificadoA3, byTblFilial!CertificadoA3Senha)
                    ' An expired certificate stops the call here, before any request is made.
                    If bxCertificado.NotAfter < Now Then
                        ImprimeNovo("CERTIFICADO VENCEU EM [" & bxCertificado.NotAfter.ToString & "].", byTblManifestoMDFEEventoIncluirDFe!Controle, 0, True, True, 0)
                        Exit Sub
                    End If

                Catch Ex As Exception
                    ImprimeNovo("Erro ao ler Certificado. Solicitando Inclusão DF-e da nota ref. Chave [" & byTblManifestoMDFEEventoIncluirDFe!Chave & "]", byTblManifestoMDFEEventoIncluirDFe!Controle, 0, True, True, 0)
                    Exit Sub
                End Try

                Try
                    ' The SOAP header carries the branch's MDF-e version and IBGE code.
                    bxMDFeEventoCabec.versaoDados = byTblFilial!VersaoMDFE
                    bxMDFeEventoCabec.cUF = byTblFilial!CodigoIBGE
                    bxMDFeRecepcaoEvento.mdfeCabecMsgValue = bxMDFeEventoCabec
                    bxMDFeRecepcaoEvento.ClientCertificates.Add(bxCertificado)
                    bxMDFeRecepcaoEventoResult = bxMDFeRecepcaoEvento.mdfeRecepcaoEvento(bxXmlDoc)

                    ' The reply XML is loaded into a DataSet, so each element group becomes a
                    ' table. The reply is read through the infEvento table.
                    bxDs.ReadXml(System.Xml.XmlReader.Create(New StringReader(bxMDFeRecepcaoEventoResult.OuterXml)))

                    bxMDFeEvento.Open("SELECT Controle FROM CTE..MDFE WHERE Controle = " & byTblManifestoMDFEEventoIncluirDFe!Controle, dbMDFE, True, 0, 10, 0, "")

                    bxMDFe.Add("", Nothing, 0)
                    ' Both the signed request and the raw reply are stored, whatever status the
                    ' reply carries.
                    bxMDFe.Add("XML", bxXmlDoc.OuterXml, 2)
                    bxMDFe.Add("retEnviMDFE", bxMDFeRecepcaoEventoResult.OuterXml, 2)
                    fCommander.AtribuirDataOperador(bxMDFe)

                    ' When no row exists, Controle is added to the columns and a new row is
                    ' inserted. Otherwise the existing row is updated in place.
                    If bxMDFeEvento.EOF = True Then
                        bxMDFe.Add("Controle", byTblManifestoMDFEEventoIncluirDFe!Controle, 0)
                        dbMDFE.Execute("INSERT INTO CTE..MDFE " & bxMDFe.Insert(False))
                    Else
                        dbMDFE.Execute("UPDATE CTE..MDFE " & bxMDFe.Update(False) & " WHERE Controle = " & byTblManifestoMDFEEventoIncluirDFe!Controle)
                    End If


                    bxDs.ReadXml(System.Xml.XmlReader.Create(New StringReader(bxMDFeRecepcaoEventoResult.OuterXml)))

                    ' Only cStat 135 in the first infEvento row updates the event row. Any other
                    ' value is logged as an error against Controle.
                    If bxDs.Tables("infEvento").Rows(0).Item("cStat") = 135 Then

                        ' bxRs is reopened on the event table so the previous MensagemErro can be
                        ' read.
                        bxRs.Open("SELECT Controle, Mensagemerro FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & byTblManifestoMDFEEventoIncluirDFe!Controle, dbMDFE, True, 0, 10, 0, "")

                        If bxRs.EOF = False Then
                            bxMDFe.Add("", Nothing, 0)
                            ' The new status text goes before the previous message, separated by a
                            ' blank line, so earlier messages are kept.
                            bxMDFe.Add("MensagemErro", bxDs.Tables("infEvento").Rows(0).Item("cStat") & " - " & bxDs.Tables("infEvento").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & bxRs!MensagemErro, 2)
                            ' A successful reply sets Status to 3 and stores the returned protocol
                            ' and registration time.
                            bxMDFe.Add("Status", 3, 0)
                            bxMDFe.Add("nProt", bxDs.Tables("infEvento").Rows(0).Item("nProt"), 0)
                            bxMDFe.Add("dhRegEvento", bxDs.Tables("infEvento").Rows(0).Item("dhRegEvento"), 3)
                            fCommander.AtribuirDataOperador(bxMDFe)
                            dbMDFE.Execute("UPDATE ManifestoMDFEEventoIncluirDFe " & bxMDFe.Update(False) & " WHERE Controle = '" & byTblManifestoMDFEEventoIncluirDFe!Controle & "'")
                            ImprimeNovo("Inclusão de DF-e ref. Chave : [" & bxDs.Tables("infEvento").Rows(0).Item("chMDFe") & "] OK. " & bxDs.Tables("infEvento").Rows(0).Item("cStat") & " - " & bxDs.Tables("infEvento").Rows(0).Item("xMotivo"), 0, 0, False, False, 0)
                        End If

                    Else
                        ImprimeNovo("Erro inclusão de DF-e chave: [" & byTblManifestoMDFEEventoIncluirDFe!Chave & "]. Erro: " & bxDs.Tables("infEvento").Rows(0).Item("cStat") & " - " & bxDs.Tables("infEvento").Rows(0).Item("xMotivo"), byTblManifestoMDFEEventoIncluirDFe!Controle, 0, True, True, 0)
                    End If
                Catch ex As Exception
                    ImprimeNovo("Erro ao tentar receber retorno do envio de inclusão de DF-e. Chave: [" & byTblManifestoMDFEEventoIncluirDFe!Chave & "]. Erro: " & ex.Message, byTblManifestoMDFEEventoIncluirDFe!Controle, 0, True, True, 0)
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends every row of ManifestoMDFENaoEncerrados for this branch whose Status is 0, in the
    ''' order the query returns them.
    ''' </summary>
    Public Sub ConsultarMDFeNaoEncerrados(byTblFilial As CentralDranolix.Net.Recordset)
        Dim bxMDFeNaoEncerrados As New CentralDranolix.Net.Recordset

        bxMDFeNaoEncerrados.Open("SELECT * FROM ManifestoMDFENaoEncerrados WHERE Filial = " & byTblFilial!Codigo & " AND Status = 0", dbMDFE, True, 0, 10, 0, "")
        While bxMDFeNaoEncerrados.EOF = False
            ' fProcessandoEvento and fControle are set before each transmission, so they always
            ' describe the row being sent.
            fProcessandoEvento = ProcessandoEvento.ConsultaNaoEncerrados
            fControle = bxMDFeNaoEncerrados!Controle
            TransmiteConsultarMDFeNaoEncerrados(byTblFilial, bxMDFeNaoEncerrados)
            bxMDFeNaoEncerrados.MoveNext()
        End While
    End Sub

End Class
