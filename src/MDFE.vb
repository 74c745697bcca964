' Finds the branches that have pending MDF-e work and runs a fixed pipeline of steps for each one.
' The steps are status reads, receipt and key queries, generating and sending new manifests,
' cancelling, closing, querying unclosed manifests, saving PDFs, payments and DF-e inclusion. New
' manifests are generated for layout 1.00 or 3.00 and tagged with a batch number. They are then
' either authorized synchronously or wrapped in an enviMDFe batch and posted to the reception web
' service using the branch's client certificate. The Status column of MovimentoMDFE tracks
' progress: rows start at 0, TransmiteMDFE sets them to 5 before sending and to 1 when the lot is
' received. The shared fields fControle and fProcessandoEvento record the row and event currently
' being handled, so Processa's error handler can report against them, and fRodando keeps runs from
' overlapping.
Option Compare Text

Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Xml.Serialization
Imports System.IO
Imports VeldaTia.Net.mdfeRecepcaoLote
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports VeldaTia.Net.mdfeEnviEvento
Imports VeldaTia.Net.mdfeStatusServico


Partial Public Class MDFE

    ''' <summary>
    ''' Namespace given to every element that LeMDFE builds for the enviMDFe batch envelope.
    ''' </summary>
    Private xmlNameSpace As String = "http://www.portalfiscal.inf.br/mdfe"
    Private VersaoMDFE As String = ""
    Private ds As New DataSet
    Private fErrControle As Double
    ''' <summary>
    ''' Injected by the constructor and used for every query and update in this class.
    ''' </summary>
    Private dbMDFE As CentralDranolix.Net.Connection
    ''' <summary>
    ''' Supplies the base folder (Caminho), null handling and the date/operator stamping that is
    ''' added to each update.
    ''' </summary>
    Private fCommander As CentralDranolix.Net.Commander
    ''' <summary>
    ''' Set while IniciaProcesso runs, so a call made during a run does nothing; reset at the end of
    ''' the run or by Processa's error handler.
    ''' </summary>
    Private fRodando As Boolean
    ''' <summary>
    ''' Controle of the MovimentoMDFE row currently being processed; reset to 0 at the start of each
    ''' run, so an error raised before any row is picked is reported against 0.
    ''' </summary>
    Private fControle As Double
    ''' <summary>
    ''' Built in the constructor as Caminho plus "\Repositorio\", with the trailing backslash, so
    ''' file names can be appended to it directly.
    ''' </summary>
    Private fRepositorio As String
    ''' <summary>
    ''' Kind of work in progress, set by each step before it touches a row; Processa uses it to
    ''' choose which report an error goes to.
    ''' </summary>
    Private fProcessandoEvento As MDFE.ProcessandoEvento


    ''' <summary>
    ''' Needs an already usable connection, because the cleanup update below runs immediately.
    ''' </summary>
    Sub New(ByVal byDB As CentralDranolix.Net.Connection, ByVal byCommander As CentralDranolix.Net.Commander)

        dbMDFE = byDB
        fCommander = byCommander

        ' The outer join plus "ManifestoMDFE.controle is null" selects movements that have no
        ' manifest row. Moving them from 0, 1 or 5 to 2 takes them out of the Status filters that
        ' LeMDFE and RetornoMDFE poll, so they are not retried forever.
        dbMDFE.Execute(" update MovimentoMDFE set Status = 2, MensagemErro = 'SEM REGISTRO NA TABELA ManifestoMDFE' " +
                       "from MovimentoMDFE  full outer join ManifestoMDFE on MovimentoMDFE.controle = ManifestoMDFE.controle " +
                       " where ManifestoMDFE.controle is null and MovimentoMDFE.FilialMDFE > 0 " +
                       "and (MovimentoMDFE.status = 0 or MovimentoMDFE.status = 5 or MovimentoMDFE.status = 1) ")

        fRepositorio = fCommander.Caminho + "\Repositorio\"

        fCommander.GravaEntradaPadrao("CTEXMLRepositorio1", fRepositorio, dbMDFE, 0)

        ' A failure to create the folder is swallowed, so construction still succeeds and later
        ' file writes are where it would surface.
        Try
            If Not Directory.Exists(fRepositorio) Then
                Directory.CreateDirectory(fRepositorio)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Preferred entry point: any exception from IniciaProcesso is reported here instead of
    ''' propagating to the caller.
    ''' </summary>
    Public Sub Processa()

        Try
            IniciaProcesso()
        Catch ex As Exception
            ' Errors during a status check or an unclosed-manifest query go to their own reports;
            ' all other event kinds are logged through ImprimeNovo with the same text.
            Select Case fProcessandoEvento
                Case ProcessandoEvento.MDFE : ImprimeNovo("Processando MDF-e: " + ex.Message, fControle, 0, True, True, 0)
                Case ProcessandoEvento.Cancelamento : ImprimeNovo("Processando MDF-e: " + ex.Message, fControle, 0, True, True, 0)
                Case ProcessandoEvento.Encerramento : ImprimeNovo("Processando MDF-e: " + ex.Message, fControle, 0, True, True, 0)
                Case ProcessandoEvento.Pagamento : ImprimeNovo("Processando MDF-e: " + ex.Message, fControle, 0, True, True, 0)
                Case ProcessandoEvento.Status : ImprimeStatusServico(fControle, "Processando MDF-e: " + ex.Message, 2)
                Case ProcessandoEvento.ConsultaNaoEncerrados : ImprimeMDFeConsultaNaoEncerrados("Processando MDF-e: " + ex.Message, fControle, True, True, 0)
                Case ProcessandoEvento.InclusaoDFe : ImprimeNovo("Processando MDF-e: " + ex.Message, fControle, 0, True, True, 0)

            End Select
            ' Without this reset, a run that threw would leave fRodando True and block every later
            ' run.
            fRodando = False

        End Try

    End Sub

    Public Sub IniciaProcesso()

        Dim rst As New CentralDranolix.Net.Recordset
        Dim rstFilial As New CentralDranolix.Net.Recordset
        Dim fSql As String = ""

        ' Acts as a reentrancy guard; a second call made while a run is in progress returns
        ' without doing anything.
        If Not fRodando Then
            fRodando = True

            fControle = 0

            ' Each UNION ALL branch lists branches with one kind of pending work: a status
            ' request, an unclosed-manifest query, a DAMDFE flag, a movement in a pending state,
            ' or a DF-e inclusion with Status 1. Duplicates are kept, so a branch with both a
            ' status request and a Status 0 movement appears twice, and the whole pipeline runs
            ' for it twice in one run.
            fSql = "SELECT distinct Filial " +
                    " FROM MDFeStatusServico WHERE Status = 0 " + vbCrLf +
                    "                    union all" + vbCrLf +
                    "                    SELECT distinct Filial FROM ManifestoMDFENaoEncerrados WHERE Status = 0" + vbCrLf +
                    "                    union all" + vbCrLf +
                    "                    SELECT Distinct FilialMDFE as Filial FROM MovimentoMDFE WHERE DAMDFE = 1" + vbCrLf +
                    "                    union all" + vbCrLf +
                    "                     select Distinct FilialMDFE as Filial from  MovimentoMDFE " + vbCrLf +
                    "                     WHERE MovimentoMDFE.Status = 0 --LeMDFE" + vbCrLf +
                    "                     or  ( MovimentoMDFE.Status = 1 or MovimentoMDFE.Status = 5 or MovimentoMDFE.StatusCancelar = 5) --RetornoMDFE" + vbCrLf +
                    "                     or  ( MovimentoMDFE.StatusCancelar = 1) --CancelarMDFE" + vbCrLf +
                    "                     or  ( MovimentoMDFE.StatusEncerrar = 1) --EncerrarMDFE" + vbCrLf +
                    "                     or  ( MovimentoMDFE.StatusPagamento = 1) --PagamentoMDFE" + vbCrLf +
                    "" + vbCrLf +
                    "                    union all" + vbCrLf +
                    "                    SELECT ManifestoMDFE.Filial FROM ManifestoMDFEEventoIncluirDFe INNER JOIN ManifestoMDFEEventoIncluirDFeChave ON ManifestoMDFEEventoIncluirDFe.Controle = ManifestoMDFEEventoIncluirDFeChave.IncluirDFeControle INNER JOIN ManifestoMDFE ON ManifestoMDFEEventoIncluirDFeChave.ControleMDFE = ManifestoMDFE.Controle WHERE ManifestoMDFEEventoIncluirDFe.Status = 1" + vbCrLf +
                    "                    "

            rstFilial.Open(fSql, Me.dbMDFE, True, 0, 10, 0, "")

            While Not rstFilial.EOF

                ' Loads the branch's environment, layout version, certificate data and options;
                ' every step below reads its settings from this row.
                fSql = "SELECT Codigo, FusoHorario, AmbienteMDFE, SerieMDFE, UF, CodigoIBGE, VersaoMDFE, Documento, Certificado,CertificadoBase64, CertificadoSenha, CertificadoA3, CertificadoA3Senha, HorarioVerao, UsarAverbacao, TipoDocumento,"

                ' AverbacaoAverbaMDFe is 1 when the branch's own flag is 1 or any FilialAverbacao
                ' row for the branch has the flag; otherwise it is 0.
                fSql = fSql &
                " CASE WHEN ISNULL(Filial.AverbacaoAverbaMDFe, 0) = 1" &
                " OR EXISTS (SELECT 1" &
                " FROM CRP0001..FilialAverbacao FA" &
                " WHERE FA.Filial = Filial.Codigo" &
                " AND ISNULL(FA.AverbacaoAverbaMDFe, 0) = 1)" &
                " THEN 1 ELSE 0 END AS AverbacaoAverbaMDFe,"

                fSql = fSql & " TpEmissaoMDFe " &
                   " FROM CRP0001.dbo.Filial AS Filial" &
                   " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
                fSql = fSql & " WHERE Filial.Codigo = " & rstFilial.Fields("Filial")

                rst.Open(fSql, Me.dbMDFE, True, 0, 10, 0, "")
                ' The steps run in this fixed order on the same branch row. Because RetornoMDFE
                ' runs before LeMDFE, a lot sent in this pass is only checked for its receipt on a
                ' later pass.
                While Not rst.EOF

                    LerStatus(rst)
                    RetornoMDFE(rst)
                    LeMDFE(rst)
                    CancelarMDFE(rst)
                    EncerrarMDFE(rst)
                    ConsultarMDFeNaoEncerrados(rst)
                    SalvarPDF(rst)
                    PagamentoMDFE(rst)
                    InclusaoDFe(rst)

                    rst.MoveNext()

                End While

                ' Closing is needed so that rst can be reopened for the next branch.
                If rst.State = CentralDranolix.Net.Recordset.RecordsetState.Open Then
                    rst.Close()
                End If
                rstFilial.MoveNext()
            End While
            ' Only reached when no step threw; otherwise Processa clears the flag.
            fRodando = False
        End If

    End Sub

#Region "LerMDFe"

    ''' <summary>
    ''' Handles at most one Status 0 movement per call (TOP 1) for the branch; any remaining ones
    ''' are picked up on later calls.
    ''' </summary>
    Sub LeMDFE(ByVal byFilial As CentralDranolix.Net.Recordset)

        Dim rstAux As New CentralDranolix.Net.Recordset
        Dim fSql As String
        Dim rstMaxLote As New CentralDranolix.Net.Recordset
        Dim fLote As Long

        Dim fDocumentoXML As New XmlDocument
        Dim fEnviMDFe As XmlElement = fDocumentoXML.CreateElement("enviMDFe", xmlNameSpace)
        Dim fIdLote As XmlElement = fDocumentoXML.CreateElement("idLote", xmlNameSpace)
        Dim fMDFe As XmlDocumentFragment = fDocumentoXML.CreateDocumentFragment
        Dim rst As New CentralDranolix.Net.Recordset

        fSql = "SELECT TOP 1 MovimentoMDFE.Controle, MovimentoMDFE.Chave, TpEmissao"
        fSql = fSql & " FROM MovimentoMDFE"
        fSql = fSql & " INNER JOIN ManifestoMDFE ON ManifestoMDFE.Controle = MovimentoMDFE.Controle"
        fSql = fSql & " WHERE MovimentoMDFE.Status = 0 AND ManifestoMDFE.Filial = " & byFilial.Fields("Codigo")

        rstAux.Open(fSql, dbMDFE, True, 0, 10, 0, "")

        If Not rstAux.EOF Then

            fProcessandoEvento = ProcessandoEvento.MDFE

            fControle = rstAux.Fields("Controle")

            rstMaxLote.Open("SELECT MAX(Lote) AS Lote FROM MovimentoMDFE", dbMDFE, True, 0, 10, 0, "")
            ' The new batch number is one more than the largest Lote across the whole table, not
            ' just this branch; for example, if the current maximum is 41, this manifest gets lot
            ' 42.
            fLote = fCommander.ValNull(rstMaxLote.Fields("Lote"), "**") + 1

            ' The schema for the branch's layout version is loaded before the XML is generated.
            CarregaXSDeSchema(byFilial.Fields("VersaoMDFE"), "")

            ' Versions other than "1.00" and "3.00" generate nothing, so the lot lookup below
            ' finds no rows for fLote.
            Select Case byFilial.Fields("VersaoMDFE")

                Case "1.00"

                    ' When generation fails, the movement's Lote is set to 0, so the lookups
                    ' below, which match Lote = fLote, skip it. This update does not change
                    ' Status.
                    If GerarMDFE(byFilial, rstAux, fLote) Then

                    Else

                        rst.Add("", Nothing, 0)
                        rst.Add("Lote", 0, 1)
                        fCommander.AtribuirDataOperador(rst)
                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rst.Update(False) & " WHERE Controle = " & rstAux.Fields("Controle"))

                    End If

                Case "3.00"

                    If GerarMDFE_3(byFilial, rstAux, fLote, False) Then

                    Else

                        rst.Add("", Nothing, 0)
                        rst.Add("Lote", 0, 1)
                        fCommander.AtribuirDataOperador(rst)
                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rst.Update(False) & " WHERE Controle = " & rstAux.Fields("Controle"))

                    End If

            End Select


            ' rstAux stays on its row: MDFeAutorizacaoSincrono reads its Controle, Chave and TpEmissao.

            rstMaxLote.Open("" &
                    "SELECT XML " &
                    "FROM MovimentoMDFE " &
                    "INNER JOIN CTE.dbo.MDFE AS MDFE ON MDFE.Controle = MovimentoMDFE.Controle " &
                    "WHERE Status = 0 AND Lote = " & fLote, dbMDFE, True, 0, 10, 0, "")

            ' When the lot has XML stored, authorization goes through the synchronous service
            ' using the movement row that rstAux is still positioned on.
            If Not rstMaxLote.EOF Then

                MDFeAutorizacaoSincrono(byFilial, rstAux, rstMaxLote.Fields("XML"))

            Else

                rstMaxLote.Open("" &
                    "SELECT XML " &
                    "FROM MovimentoMDFE " &
                    "INNER JOIN CTE.dbo.MDFE AS MDFE ON MDFE.Controle = MovimentoMDFE.Controle " &
                    "WHERE Status = 0 AND Lote = " & fLote, dbMDFE, True, 0, 10, 0, "")

                If Not rstMaxLote.EOF Then

                    ' The envelope is enviMDFe with a versao attribute equal to the branch's
                    ' layout version, followed by idLote and then each stored MDF-e XML.
                    fDocumentoXML.AppendChild(fDocumentoXML.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
                    fEnviMDFe.SetAttribute("versao", byFilial.Fields("VersaoMDFE"))
                    fDocumentoXML.AppendChild(fEnviMDFe)

                    ' The lot number is padded to 15 digits; lot 42 becomes "000000000000042".
                    fIdLote.InnerText = Format(fLote, "000000000000000")
                    fEnviMDFe.AppendChild(fIdLote)

                    While Not rstMaxLote.EOF

                        ' A new fragment is created for each row, because appending a fragment
                        ' moves its children into the envelope and leaves the fragment empty.
                        fMDFe = fDocumentoXML.CreateDocumentFragment
                        fMDFe.InnerXml = rstMaxLote.Fields("xml")

                        fEnviMDFe.AppendChild(fMDFe)

                        rstMaxLote.MoveNext()
                    End While

                    ' The exact envelope being sent is saved as <lot>-env-lot.xml in
                    ' CTERepositorioTemp before transmission.
                    fDocumentoXML.Save(fCommander.Caminho + "\CTERepositorioTemp\" + Format(fLote, "000000000000000") + "-env-lot.xml")

                    TransmiteMDFE(fDocumentoXML, fLote, byFilial)


                End If
            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Posts a batch envelope to the MDF-e reception service and records the outcome on every
    ''' MovimentoMDFE row that has this Lote.
    ''' </summary>
    Sub TransmiteMDFE(ByVal docXML As XmlDocument, ByVal byLote As Long, ByVal byTblFilial As CentralDranolix.Net.Recordset)

        Dim fCertificado As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim fRetorno As System.Xml.XmlElement
        Dim fRetornoDs As New DataSet
        Dim rstMovimento As New CentralDranolix.Net.Recordset
        Dim fWS As New mdfeRecepcaoLote.MDFeRecepcao
        Dim fCabec As New mdfeRecepcaoLote.mdfeCabecMsg
        Dim rst As New CentralDranolix.Net.Recordset

        fCabec.versaoDados = byTblFilial.Fields("VersaoMDFE")
        fCabec.cUF = byTblFilial.Fields("CodigoIBGE")

        Dim fPath As String = ""

        ' The endpoint URL is chosen from the branch's UF, environment and version; if no link is
        ' found, nothing is sent and the rows are left unchanged.
        If LinkWebService(MDFe_TipoLink.MDFeRecepcao, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteMDFe"), byTblFilial.Fields("VersaoMDFE"), fPath, 0) Then

            fWS.Url = fPath

            Try
                fCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
                ' An expired certificate stops the send before any status change, so the rows stay
                ' at Status 0 and are considered again on later passes.
                If fCertificado.NotAfter < Now Then
                    ImprimeNovo("CERTIFICADO VENCEU EM [" + fCertificado.NotAfter.ToString + "].", 0, byLote, True, True, 0)
                    Exit Sub
                End If

            Catch ex As Exception
                ImprimeNovo("Erro ao ler Certificado. Lote: [" & byLote & "]", 0, byLote, True, True, 0)
                Exit Sub
            End Try

            fWS.ClientCertificates.Add(fCertificado)

            Try

                ' Marking the whole lot as 5 before the call means that if the call fails, the
                ' rows leave LeMDFE's Status 0 queue. RetornoMDFE then checks them by key instead
                ' of their being sent again.
                rst.Add("", Nothing, 0)
                rst.Add("Status", 5, 0)
                fCommander.AtribuirDataOperador(rst)
                dbMDFE.Execute("UPDATE MovimentoMDFE " & rst.Update(False) & " WHERE MovimentoMDFE.Lote = " & byLote)

                fWS.mdfeCabecMsgValue = fCabec
                fRetorno = fWS.mdfeRecepcaoLote(docXML)

                rst.Add("", Nothing, 0)
                ' The raw reply is stored on the MDF-e XML rows of every movement in the lot,
                ' before the reply is interpreted.
                rst.Add("retEnviMDFe", fRetorno.OuterXml, 2)
                fCommander.AtribuirDataOperador(rst)
                dbMDFE.Execute("UPDATE CTE..MDFE " &
                                rst.Update(False) &
                                " FROM CTE..MDFE AS MDFE INNER JOIN GERAL.dbo.MovimentoMDFE AS MovimentoMDFE ON MDFE.Controle = MovimentoMDFE.Controle" &
                                " WHERE MovimentoMDFE.lote = " & byLote)

                ' Loading the reply into a DataSet gives one table per element, so retEnviMDFe
                ' holds cStat and xMotivo, and infRec holds nRec and dhRecbto.
                fRetornoDs.ReadXml(XmlReader.Create(New StringReader(fRetorno.OuterXml)))

                ' cStat 103 is the reception code for a lot accepted for processing; any other
                ' code leaves the rows at Status 5.
                If fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("cStat") = 103 Then
                    rstMovimento.Open("SELECT Controle, MensagemErro, Versao FROM MovimentoMDFE WHERE Lote = " & byLote, dbMDFE, True, 0, 10, 0, "")

                    While Not rstMovimento.EOF
                        rst.Add("", Nothing, 0)

                        ' The new line is placed in front of the existing message, as "date
                        ' cStat - xMotivo", followed by a blank line and then the previous text,
                        ' so the history reads newest first.
                        rst.Add("MensagemErro", FormatDateTime(fRetornoDs.Tables("infRec").Rows(0).Item("dhRecbto"), DateFormat.GeneralDate) & "    " & fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("cStat") & " - " & fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("xMotivo") & vbNewLine & vbNewLine & rstMovimento.Fields("MensagemErro"), 2)
                        rst.Add("Recibo", fRetornoDs.Tables("infRec").Rows(0).Item("nRec"), 0)

                        ' Under Option Compare Text this comparison ignores case.
                        If rstMovimento.Fields("Versao") = "1.00" Then
                            rst.Add("DataRecibo", fRetornoDs.Tables("infRec").Rows(0).Item("dhRecbto"), 2)
                        Else
                            rst.Add("DataRecibo", fRetornoDs.Tables("infRec").Rows(0).Item("dhRecbto"), 3)
                        End If
                        ' Status 1 moves the row into RetornoMDFE's receipt-based query.
                        rst.Add("Status", 1, 0)

                        fCommander.AtribuirDataOperador(rst)
                        dbMDFE.Execute("UPDATE MovimentoMDFE " & rst.Update(False) & " WHERE Controle = " & rstMovimento.Fields("Controle"))


                        fPath = " Lote: [" & byLote & "] OK. " & FormatDateTime(fRetornoDs.Tables("infRec").Rows(0).Item("dhRecbto"), DateFormat.GeneralDate) & " - " & fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("cStat") & " - " & fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("xMotivo")

                        ImprimeNovo(fPath, 0, 0, False, False, 0)

                        rstMovimento.MoveNext()
                    End While

                    ' The parsed reply is saved as <nRec>-rec.xml, named after the receipt number.
                    fRetornoDs.WriteXml(fCommander.Caminho & "\CTERepositorioTemp\" & fRetornoDs.Tables("infRec").Rows(0).Item("nRec") & "-rec.xml")
                Else

                    fPath = "Erro Lote: [" & byLote & "]. Erro: " & fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("cStat") & " - " & fRetornoDs.Tables("retEnviMDFe").Rows(0).Item("xMotivo")
                    ImprimeNovo(fPath, 0, byLote, True, True, 0)


                End If

            Catch ex As Exception

                ' A failure in the call or while parsing the reply is logged with the lot, and the
                ' rows stay at Status 5.
                fPath = "Erro ao tentar receber retorno do envio do lote. Lote: [" & byLote & "]. Erro: " & ex.Message
                ImprimeNovo(fPath, 0, byLote, True, True, 5)

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Checks on results for rows that were already sent: by access key every 15th call for the
    ''' branch, and by receipt on every call.
    ''' </summary>
    Sub RetornoMDFE(ByVal byTblFilial As CentralDranolix.Net.Recordset)

        Dim rst As New CentralDranolix.Net.Recordset
        Dim fCancelar As Boolean

        ' The counters are indexed by branch code, so the array is sized for codes 0 through
        ' 10000; Static keeps them between calls on the same instance.
        Static fControleFilial(10000) As Long
        Dim fLocalControleFilial As Integer = byTblFilial.Fields("Codigo")

        fCancelar = False

        fControleFilial(fLocalControleFilial) += 1
        ' The branch's counter goes 1, 2, ... 14 with no key query; on the 15th call it is reset
        ' to 0 and the key query runs.
        If fControleFilial(fLocalControleFilial) = 15 Then

            fControleFilial(fLocalControleFilial) = 0

            'Cancelar
            rst.Open("SELECT Chave, MovimentoMDFE.Controle, MovimentoMDFE.Status, MovimentoMDFE.StatusCancelar " +
                     "FROM MovimentoMDFE " +
                     "INNER JOIN ManifestoMDFE ON ManifestoMDFE.Controle = MovimentoMDFE.Controle " +
                     "WHERE (Status = 5 OR StatusCancelar = 5) AND Tentativa <= 100 AND ManifestoMDFE.Filial = " & byTblFilial.Fields("Codigo"),
                     dbMDFE, True, 0, 10, 0, "")

            If Not rst.EOF Then

                Do While Not rst.EOF

                    fCancelar = False

                    fProcessandoEvento = ProcessandoEvento.MDFE
                    fControle = rst.Fields("Controle")

                    ' A StatusCancelar of 5 means a cancellation is waiting for its result, so the
                    ' key query is told to handle the row as a cancellation.
                    If rst.Fields("StatusCancelar") = 5 Then fCancelar = True

                    'RetornoMDFE
                    RetornoWEBMDFEChave(rst.Fields("Chave"), rst.Fields("Controle"), byTblFilial, fCancelar)

                    rst.MoveNext()
                Loop

            End If

        End If

        'RetornoMDFE por Recibo
        rst.Open("SELECT DISTINCT Recibo, Lote, MovimentoMDFE.Controle FROM MovimentoMDFE " +
                 "INNER JOIN ManifestoMDFE ON ManifestoMDFE.Controle = MovimentoMDFE.Controle " +
                 "WHERE Status = 1 AND ManifestoMDFE.Filial = " & byTblFilial.Fields("Codigo"),
                 dbMDFE, True, 0, 10, 0, "")

        ' The receipt query runs on every call for Status 1 rows. Because Controle is part of the
        ' DISTINCT, every row of a lot is queried separately, each with the same receipt number.
        If Not rst.EOF Then

            Do While Not rst.EOF

                fProcessandoEvento = ProcessandoEvento.MDFE
                fControle = rst.Fields("Controle")

                RetornoWEBMDFE(rst.Fields("Recibo"), rst.Fields("Lote"), byTblFilial)

                rst.MoveNext()
            Loop

        End If


    End Sub

End Class
