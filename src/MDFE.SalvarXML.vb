' Writes MDF-e records to disk: for one control number it reads the joined MovimentoMDFE/MDFE row,
' writes the authorized distribution XML and its PDF, and writes the cancellation distribution XML
' once cancellation has finished. SalvarMDFE drives the row loop and hands each row to
' SalvarXMLDistribuicao or SalvarXMLDistribuicaoCancelamento. Both wrap stored XML in a new root
' in xmlNameSpace and append the matching protocol element taken from a stored response. The
' DAMDFE column records the outcome: 3 after the PDF is generated and saved, and 2 when that fails
' or no row matches. CarregaXSDeSchema loads a schema into the shared ds and caches its version in
' VersaoMDFE. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text

Imports System.Xml
Imports CentralDranolix.Net
Imports System.Xml.Schema
Imports System.Security.Cryptography.Xml
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class MDFE

    Public Sub SalvarMDFE(byCaminho As String,
                          byControle As Double,
                          Optional bySomentePDF As Boolean = False)
        Dim rs As New Recordset()
        Dim sSQL As String
        Dim rsUpdate As New Recordset()

        ' A trailing backslash is required because every output file name is built by plain
        ' concatenation onto byCaminho.
        If Microsoft.VisualBasic.Right(byCaminho, 1) <> "\" Then
            byCaminho &= "\"
        End If

        ' A failed directory creation is ignored here and only surfaces when a StreamWriter later
        ' opens a path inside it.
        Try
            If Not System.IO.Directory.Exists(byCaminho) Then
                Call System.IO.Directory.CreateDirectory(byCaminho)
            End If
        Catch ex As Exception
        End Try

        sSQL = "SELECT MovimentoMDFE.Controle, Protocolo, Versao, Chave, xml, MensagemErro,retConsReciMDFE, retConsSitMDFE, retCancMDFE, cancMDFE,StatusCancelar, Status, NumeroMDFE, ProtocoloCancelar,"
        sSQL &= " xmlDistribuicaoCancelamento, FilialMDFE, MovimentoMDFE.TpEmissao"
        sSQL &= " FROM MovimentoMDFE"
        sSQL &= " inner JOIN CTE.dbo.MDFE AS MDFE ON MovimentoMDFE.Controle = MDFE.Controle"
        ' Because of the inner join, a movement without a matching MDFE row returns nothing and
        ' falls into the Else branch.
        sSQL &= " WHERE MovimentoMDFE.Controle = " & byControle

        rs.Open(sSQL, dbMDFE, True)

        If Not rs.EOF Then
            While Not rs.EOF
                ' Distribution files are produced when Status is 3 or 4, or when the emission type
                ' read through ValNull equals 2, whatever the Status.
                If rs.Fields("Status") = 3 Or rs.Fields("Status") = 4 Or fCommander.ValNull(rs.Fields("TpEmissao"), 1) = 2 Then
                    Call SalvarXMLDistribuicao(rs, byCaminho, bySomentePDF)
                End If

                If rs.Fields("StatusCancelar") = 3 Or rs.Fields("StatusCancelar") = 4 Then
                    ' With no stored cancellation distribution, it is rebuilt from the request and
                    ' response, e.g. number 12 and protocol 99 with version 3.00 give
                    ' MDFe_12_99_v3.00-procCancMDFe.xml. Build errors are logged and the loop
                    ' continues.
                    If Trim(rs.Fields("xmlDistribuicaoCancelamento")) = "" Then
                        Try
                            Call SalvarXMLDistribuicaoCancelamento(rs.Fields("cancMDFe"), rs.Fields("retCancMDFe"), _
                              rs.Fields("Chave"), byCaminho & "MDFe_" & rs.Fields("NumeroMDFE") & "_" & rs.Fields("ProtocoloCancelar") & "_v" & rs.Fields("Versao") & "-procCancMDFe.xml", rs.Fields("Versao"))

                        Catch ex As Exception
                            ImprimeNovo("Erro Salvando XML Cancelamento MDFe: " & ex.Message, rs.Fields("Controle"), 0, True, True, 0)
                        End Try
                    Else
                        ' The stored text is written verbatim under a -ProcEventoMDFe.xml name,
                        ' overwriting any existing file. The UTF-8 encoding is created without a
                        ' byte-order mark.
                        Dim f As StreamWriter = New StreamWriter(byCaminho & "MDFe_" & rs.Fields("NumeroMDFE") & "_" & rs.Fields("ProtocoloCancelar") & "_v" & rs.Fields("Versao") & "-ProcEventoMDFe.xml", False, New System.Text.UTF8Encoding(False), 512)
                        f.Write(rs.Fields("xmlDistribuicaoCancelamento"))
                        f.Close()

                    End If
                End If

                rs.MoveNext()
            End While
        Else
            ' When no row matched, DAMDFE is set to 2, the same value used when PDF generation
            ' fails.
            rsUpdate.Add("", Nothing, Recordset.TP.Texto)
            rsUpdate.Add("DAMDFE", 2, Recordset.TP.Numero)
            fCommander.AtribuirDataOperador(rsUpdate)
            dbMDFE.Execute("UPDATE MovimentoMDFe " & rsUpdate.Update() & " WHERE Controle = " & byControle)
        End If

    End Sub

    ''' <summary>
    ''' Builds &lt;mdfeProc versao=...&gt; holding the stored MDF-e XML and its matching protMDFe,
    ''' then saves Chave.xml unless bySomentePDF is set. It then always generates Chave.pdf and
    ''' records the result in DAMDFE.
    ''' </summary>
    Public Sub SalvarXMLDistribuicao(byTblMDFE As Recordset,
                                     byCaminho As String,
                                     Optional bySomentePDF As Boolean = False)

        Dim xmlDoc As New XmlDocument()
        Dim xmlElem As XmlElement = xmlDoc.CreateElement("mdfeProc", xmlNameSpace)
        Dim xmlFragment As XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
        Dim xmlDocumentRes As XmlDocument = New XmlDocument()
        Dim MDFeProt As XmlElement = Nothing
        Dim i As Long
        Dim rs As New Recordset()
        Dim sRet As String
        Dim sXML As String
        sXML = byCaminho & byTblMDFE.Fields("Chave")

        ' The receipt response is preferred only when it actually contains a protocol number;
        ' otherwise the status-query response is used.
        If byTblMDFE.Fields("retConsReciMDFE") <> "" And InStr(byTblMDFE.Fields("retConsReciMDFE"), "<nProt>") > 0 Then
            sRet = CStr(byTblMDFE.Fields("retConsReciMDFE"))
        Else
            sRet = CStr(byTblMDFE.Fields("retConsSitMDFE"))
        End If

        xmlDoc.AppendChild(xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        xmlElem.SetAttribute("versao", CStr(byTblMDFE.Fields("Versao")))
        xmlDoc.AppendChild(xmlElem)
        xmlFragment = xmlDoc.CreateDocumentFragment()
        ' The stored XML is parsed as a fragment, so malformed text throws here and the exception
        ' leaves this method uncaught.
        xmlFragment.InnerXml = CStr(byTblMDFE.Fields("xml"))
        xmlElem.AppendChild(xmlFragment)

        If Trim(sRet) <> "" Then
            xmlDocumentRes.LoadXml(sRet)

            ' Stops at the first protMDFe with cStat 100 or 150 for this key. If none matches,
            ' MDFeProt still holds the last element checked. If there are no protMDFe elements, it
            ' stays Nothing.
            For i = 0 To xmlDocumentRes.GetElementsByTagName("protMDFe").Count - 1

                MDFeProt = xmlDocumentRes.GetElementsByTagName("protMDFe").Item(i)

                If (MDFeProt.GetElementsByTagName("cStat").Item(0).InnerText = "100" Or MDFeProt.GetElementsByTagName("cStat").Item(0).InnerText = "150") And MDFeProt.GetElementsByTagName("chMDFe").Item(0).InnerText = byTblMDFE.Fields("Chave") Then
                    Exit For
                End If
            Next

            If Not MDFeProt Is Nothing Then
                xmlFragment = xmlDoc.CreateDocumentFragment()
                ' Re-parsing OuterXml imports the node into xmlDoc, because a node owned by
                ' xmlDocumentRes cannot be appended directly.
                xmlFragment.InnerXml = MDFeProt.OuterXml
                xmlElem.AppendChild(xmlFragment)
            End If
        End If

        ' In PDF-only mode the XML file is skipped, but the PDF and the DAMDFE update still
        ' happen.
        If bySomentePDF = False Then
            Dim f As StreamWriter = New StreamWriter(sXML & ".xml", False, New System.Text.UTF8Encoding(False), 512)
            f.Write(xmlDoc.OuterXml)
            f.Close()
        End If

        Dim oPDFMDFe As PDFMDFe = New PDFMDFe(fCommander, dbMDFE)

        Try

            oPDFMDFe.Processar(sXML & ".pdf",
                            fCommander.Caminho & "\cte",
                            byTblMDFE.Fields("xml"),
                            sRet,
                            fCommander.Caminho & "\CTE\logotipo" & byTblMDFE.Fields("FilialMDFe") & ".jpg",
                            byTblMDFE.Fields("FilialMDFe"),
                            False,
                            byTblMDFE.Fields("StatusCancelar"))

            Call fCommander.SalvaDOCEPDF(byTblMDFE.Fields("Controle"), "MDF-e",
                                         sXML & ".pdf", dbMDFE, fCommander)

            ' DAMDFE becomes 3 only after both the PDF generation and SalvaDOCEPDF returned
            ' without error.
            rs.Add("", Nothing, Recordset.TP.Texto)
            rs.Add("DAMDFE", 3, Recordset.TP.Numero)
            fCommander.AtribuirDataOperador(rs)
            dbMDFE.Execute("UPDATE MovimentoMDFe " & rs.Update() & " WHERE Controle = " & byTblMDFE.Fields("Controle"))

        Catch ex As Exception
            ' On failure the error is logged and not rethrown, so SalvarMDFE continues with the
            ' next row.
            rs.Add("", Nothing, Recordset.TP.Texto)
            rs.Add("DAMDFE", 2, Recordset.TP.Numero)
            fCommander.AtribuirDataOperador(rs)
            dbMDFE.Execute("UPDATE MovimentoMDFe " & rs.Update() & " WHERE Controle = " & byTblMDFE.Fields("Controle"))
            ImprimeNovo("Não foi possível gerar DAMDFE referente chave [" & byTblMDFE.Fields("Chave") & "]. Erro: " & ex.Message, byTblMDFE.Fields("Controle"), 0, False, True, 0)
        End Try

        ' Errors while disposing the PDF generator are swallowed so they cannot mask the result
        ' already recorded.
        Try
            If Not oPDFMDFe Is Nothing Then
                oPDFMDFe.Dispose()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds &lt;procCancMDFe versao=...&gt; from the cancMDFe element of the request, followed by
    ''' the matching retCancMDFe when a response is given. The result is written to byArquivo,
    ''' overwriting any existing file.
    ''' </summary>
    Public Sub SalvarXMLDistribuicaoCancelamento(byXMLcancMDFe As String,
                                                 byXMLretCancMDFe As String,
                                                 byChave As String,
                                                 byArquivo As String,
                                                 byVersao As String)

        Dim xmlDoc As New XmlDocument()
        Dim xmlElem As XmlElement = xmlDoc.CreateElement("procCancMDFe", xmlNameSpace)
        Dim xmlFragment As XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
        Dim xmlDocumentRes As XmlDocument = New XmlDocument()
        Dim MDFeProt As XmlElement = Nothing
        Dim i As Long

        xmlDoc.AppendChild(xmlDoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
        xmlElem.SetAttribute("versao", byVersao)
        xmlDoc.AppendChild(xmlElem)

        xmlDocumentRes.LoadXml(byXMLcancMDFe)
        xmlFragment = xmlDoc.CreateDocumentFragment()
        ' If the request has no cancMDFe element, Item(0) returns Nothing and this line throws.
        ' The caller catches and logs that exception.
        xmlFragment.InnerXml = xmlDocumentRes.GetElementsByTagName("cancMDFe").Item(0).OuterXml
        xmlElem.AppendChild(xmlFragment)

        If Trim(byXMLretCancMDFe) <> "" Then

            ' LoadXml replaces the request document, so xmlDocumentRes is reused for the response.
            xmlDocumentRes.LoadXml(byXMLretCancMDFe)
            For i = 0 To xmlDocumentRes.GetElementsByTagName("retCancMDFe").Count - 1

                MDFeProt = xmlDocumentRes.GetElementsByTagName("retCancMDFe").Item(i)

                ' A match needs cStat 101 or 151 and the same key. Without a match, the last
                ' retCancMDFe element is appended instead.
                If (MDFeProt.GetElementsByTagName("cStat").Item(0).InnerText = "101" Or MDFeProt.GetElementsByTagName("cStat").Item(0).InnerText = "151") And MDFeProt.GetElementsByTagName("chMDFe").Item(0).InnerText = byChave Then
                    Exit For
                End If
            Next

            xmlFragment = xmlDoc.CreateDocumentFragment()
            xmlFragment.InnerXml = MDFeProt.OuterXml
            xmlElem.AppendChild(xmlFragment)


        End If

        Dim f As StreamWriter = New StreamWriter(byArquivo, False, New System.Text.UTF8Encoding(False), 512)
        f.Write(xmlDoc.OuterXml)
        f.Close()

    End Sub

    ''' <summary>
    ''' Loads the MDF-e schema for a version into ds. A path in byCaminho overrides
    ''' fCommander.Caminho.
    ''' </summary>
    Public Sub CarregaXSDeSchema(byVersaoMFDE As String, Optional byCaminho As String = "")

        Dim sCaminho As String = fCommander.Caminho

        If byCaminho <> "" Then sCaminho = byCaminho

        ' A repeated call with the cached version does nothing.
        If VersaoMDFE <> byVersaoMFDE Then

            ' Dir$ returns the file name only when the file exists, so a missing file makes the
            ' comparison fail.
            If UCase(Dir$(sCaminho & "\cte\mdfe_v" & byVersaoMFDE & ".xsd")) <> UCase("mdfe_v" & byVersaoMFDE & ".xsd") Then

                MsgBox("Arquivo [" & sCaminho & "\cte\mdfe_v" & byVersaoMFDE & ".xsd] não encontrado...")
                Exit Sub
            End If

            ' The copy under \Schema is only checked for existence; only the \cte copy is read
            ' into ds.
            If UCase(Dir$(sCaminho & "\Schema\mdfe_v" & byVersaoMFDE & ".xsd")) <> UCase("mdfe_v" & byVersaoMFDE & ".xsd") Then

                MsgBox("Arquivo [" & sCaminho & "\Schema\mdfe_v" & byVersaoMFDE & ".xsd] não encontrado. Schema completo é necessário para validar XML.")
                Exit Sub
            End If

            Try
                ds = Nothing
                ds = New DataSet()
                ds.ReadXmlSchema(sCaminho & "\cte\mdfe_v" & byVersaoMFDE & ".xsd")
            Catch ex As Exception
                MsgBox("Erro ao carregar [" & sCaminho & "\cte\mdfe_v" & byVersaoMFDE & ".xsd]: " & ex.Message)
                Exit Sub
            End Try

            ' The version is cached only after a successful load, so any failure above makes the
            ' next call try again.
            VersaoMDFE = byVersaoMFDE

        End If

    End Sub

End Class
