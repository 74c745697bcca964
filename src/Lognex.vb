' Pushes delivery occurrences (OCOREN) and invoice charges (DOCCOB) to a remote EDI endpoint for
' each branch flagged with UsarLognex, then records each outcome in the database. Processa walks
' the branches and, for each one, runs a stored query per document type, clears that stored query,
' and hands the rows to a builder. The builder turns each row into a JSON payload and looks up the
' customer's account credentials. TransmiteRegistro posts the payload and ProcessaRetorno writes
' the result back. With Option Compare Text, every string comparison here ignores case, including
' the response checks and the document-type tests.
Option Compare Text

Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions

Public Class Lognex
    ''' <summary>
    ''' Re-entrancy guard: it is set while Processa runs, so a second call made before the first
    ''' ends returns at once.
    ''' </summary>
    Private fRodando As Boolean
    Private fCommander As CentralDranolix.Net.Commander
    Private dbCTE As CentralDranolix.Net.Connection
    ''' <summary>
    ''' Holds the last stored query read by OCOREN or DOCCOB; each call overwrites it, so its value
    ''' only matters inside the method that just set it.
    ''' </summary>
    Private fComandoExecutado As String = ""

    Public Sub New(ByVal byDB As CentralDranolix.Net.Connection, ByVal byCommander As CentralDranolix.Net.Commander)
        dbCTE = byDB
        fCommander = byCommander
    End Sub

    ''' <summary>
    ''' Entry point for one processing pass over all flagged branches, with OCOREN handled before
    ''' DOCCOB for each branch.
    ''' </summary>
    Public Sub Processa()
        Dim TABLE As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset

        Try
            ' Exit Sub here skips the reset below, which leaves the flag owned by the call that is
            ' already running.
            If fRodando Then Exit Sub
            fRodando = True

            ' ISNULL(UsarLognex, 0) = 1 treats a NULL flag as off, so only branches with the flag
            ' explicitly set to 1 are processed.
            TABLE.Open(dbCTE, "SELECT Codigo, Documento, RazaoSocial, UsarLognex FROM CRP0001..Filial WHERE ISNULL(UsarLognex, 0) = 1")

            ' The Try wraps the whole loop, so an exception in any branch's OCOREN or DOCCOB stops
            ' the remaining branches for this pass and is only logged.
            While Not TABLE.EOF
                OCOREN(TABLE)
                DOCCOB(TABLE)

                TABLE.MoveNext()
            End While
        Catch ex As Exception
            Imprime("Erro Lognex: " & ex.Message)
        End Try

        ' Placed after the Try so the guard is cleared even when the loop ended with an exception.
        fRodando = False
    End Sub

    ''' <summary>
    ''' Reads the per-branch query stored under a key built from the branch Codigo plus "Lognex",
    ''' runs it, and sends the rows to GeraOCOREN.
    ''' </summary>
    Private Sub OCOREN(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim TABLE As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset

        ' The key is built by concatenation; for a branch with Codigo 3 it reads
        ' "OcorrenciaEntregaSQLConsultaRegistros3Lognex". A missing entry becomes "", and then
        ' nothing is run.
        fComandoExecutado = fCommander.ValNull(fCommander.BuscaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & byTblFilial.Fields("Codigo") & "Lognex", dbCTE), "")
        ' The stored text is narrowed so that only occurrences with Status 2 are selected. The
        ' replacement happens only when the query contains exactly that fragment; any other
        ' wording runs unchanged.
        fComandoExecutado = fComandoExecutado.Replace(" AND ISNULL(OE.Status, 1) <> 0", " AND ISNULL(OE.Status, 1) = 2")

        If Not fComandoExecutado = "" Then
            TABLE.Open(dbCTE, fComandoExecutado)
            If Not TABLE.EOF Then
                Imprime("Inicio do processamento de registros OCOREN. Filial: " & byTblFilial.Fields("Codigo"))

                GeraOCOREN(TABLE)

                ' The stored query is cleared after it has been used. The next pass then does
                ' nothing for this branch until the entry is written again.
                fCommander.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & byTblFilial.Fields("Codigo") & "Lognex", "", dbCTE, 0)

                Imprime("Fim do processamento de registros OCOREN. Filial: " & byTblFilial.Fields("Codigo"))
            Else
                ' The entry is also cleared when the query returned no rows, so an empty result is
                ' not retried either.
                fCommander.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & byTblFilial.Fields("Codigo") & "Lognex", "", dbCTE, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one Ocoren object per occurrence row, serializes it to JSON and sends it with the
    ''' credentials of the customer whose Documento matches the chosen CNPJ.
    ''' </summary>
    Private Sub GeraOCOREN(ByVal byTblRegistrosOcorrencia As CentralDranolix.Net.Recordset)
        Dim lsOcorenInicial As Ocoren = New Ocoren
        Dim TABLE As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
        Dim lsJSon As String
        Dim lsCNPJ As String

        While Not byTblRegistrosOcorrencia.EOF
            'Monta classe
            Dim lsOcoren As Ocoren = New Ocoren
            ' Strips punctuation and left-pads to 14 characters, so an empty document becomes
            ' "00000000000000". The check below therefore catches both an empty and an all-zero
            ' value.
            Dim cgcEmpresaEmissoraNotaFiscal As String = Regex.Replace(byTblRegistrosOcorrencia.Fields("FilialEmitenteNFeDocumento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, CType("0", Char))

            ' The issuing branch document is preferred; the row's CNPJ column is used only when
            ' that document carries no non-zero characters.
            If Not cgcEmpresaEmissoraNotaFiscal = "" AndAlso Not cgcEmpresaEmissoraNotaFiscal = "00000000000000" Then
                ' The raw value, punctuation included, is kept here because the Forcli lookup
                ' below compares it as stored.
                lsCNPJ = byTblRegistrosOcorrencia.Fields("FilialEmitenteNFeDocumento")
            Else
                lsCNPJ = fCommander.ValNull(byTblRegistrosOcorrencia.Fields("CNPJ"), "")
            End If

            ' Only the payload gets the stripped form; for example, "12.345.678/0001-90" is sent
            ' as "12345678000190".
            lsOcoren.cgcEmpresaEmissoraNotaFiscal = Regex.Replace(lsCNPJ, "[^a-zA-Z0-9]", "")
            lsOcoren.numeroNotaFiscal = byTblRegistrosOcorrencia.Fields("Numero")
            lsOcoren.serieNotaFiscal = byTblRegistrosOcorrencia.Fields("Serie")
            ' Pads the occurrence code to three digits, so 5 becomes "005".
            lsOcoren.codigoOcorrencia = Format(byTblRegistrosOcorrencia.Fields("OcorrenciaCodigo"), "000")
            ' T is a literal in the pattern and "Z" is appended as text. The local time value is
            ' therefore sent unchanged, marked as UTC.
            lsOcoren.dataHoraOcorrencia = Format(byTblRegistrosOcorrencia.Fields("OcorrenciaData"), "yyyy-MM-ddTHH:mm:ss") & "Z"
            lsOcoren.textoFormatoLivre = ""
            lsOcoren.serieDoConhecimento = byTblRegistrosOcorrencia.Fields("SerieCTE")
            lsOcoren.numeroDoConhecimento = byTblRegistrosOcorrencia.Fields("NumeroCTE")
            lsOcoren.cgcTransportadora = Regex.Replace(byTblRegistrosOcorrencia.Fields("FilialEmitenteCTeDocumento").ToString(), "[^a-zA-Z0-9]", "")

            'Converte para JSON
            lsJSon = JsonConvert.SerializeObject(lsOcoren)

            'Busca cadastro de cliente
            Dim lsSQL As String

            lsSQL = "SELECT Forcli.Codigo, Forcli.Nome, Forcli.LognexAccountId, Forcli.LognexAccountKey, Forcli.LognexCompany"
            lsSQL &= " FROM Forcli"
            ' Single quotes are doubled so that a document containing an apostrophe still forms a
            ' valid literal.
            lsSQL &= " WHERE Documento = '" & If(lsCNPJ, "").Replace("'", "''") & "'"
            TABLE.Open(lsSQL, dbCTE, True, 0, 10, 0, "")

            If Not TABLE.EOF Then
                ' All three credential columns must be non-empty before anything is sent;
                ' otherwise the occurrence is marked as failed instead.
                If fCommander.ValNull(TABLE.Fields("LognexAccountId"), "") <> "" And fCommander.ValNull(TABLE.Fields("LognexAccountKey"), "") <> "" And fCommander.ValNull(TABLE.Fields("LognexCompany"), "") <> "" Then
                    TransmiteRegistro(TABLE.Fields("LognexAccountId"), TABLE.Fields("LognexAccountKey"), TABLE.Fields("LognexCompany"), lsJSon, "OCOREN", byTblRegistrosOcorrencia.Fields("Controle"))
                Else
                    Dim byTblAPIEnvio As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset

                    byTblAPIEnvio.Add("", Nothing, 0)
                    byTblAPIEnvio.Add("Status", 1, 1)
                    byTblAPIEnvio.Add("MensagemErro", "Cliente código " & TABLE.Fields("Codigo") & " não possui configuração para Lognex.", 2)
                    fCommander.AtribuirDataOperador(byTblAPIEnvio)
                    ' Writes the configuration error onto the occurrence row itself, keyed by its
                    ' Controle.
                    dbCTE.Execute("UPDATE OcorrenciaEntrega " & byTblAPIEnvio.Update(False) & " WHERE Controle = " & byTblRegistrosOcorrencia.Fields("Controle"))
                End If
            Else
                ' When no customer is found, the occurrence row is not updated, only logged.
                Imprime("Não encontrado cadastro para o cliente com documento: " & lsCNPJ)
            End If

            byTblRegistrosOcorrencia.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Same flow as OCOREN, using the key suffix "LognexDOCCOB" and leaving the stored query
    ''' unchanged.
    ''' </summary>
    Private Sub DOCCOB(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim TABLE As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset

        fComandoExecutado = fCommander.ValNull(fCommander.BuscaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & byTblFilial.Fields("Codigo") & "LognexDOCCOB", dbCTE), "")

        If Not fComandoExecutado = "" Then
            TABLE.Open(dbCTE, fComandoExecutado)

            If Not TABLE.EOF Then
                Imprime("Inicio do processamento de registros DOCCOB. Filial: " & byTblFilial.Fields("Codigo"))

                GeraDOCCOB(byTblFilial, TABLE)

                ' Clearing the entry after use means each stored DOCCOB query runs at most once
                ' per time it is written.
                fCommander.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & byTblFilial.Fields("Codigo") & "LognexDOCCOB", "", dbCTE, 0)

                Imprime("Fim do processamento de registros DOCCOB. Filial: " & byTblFilial.Fields("Codigo"))
            Else
                fCommander.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & byTblFilial.Fields("Codigo") & "LognexDOCCOB", "", dbCTE, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each row's ControleParcela, loads the installment with its title and customer, then
    ''' builds a Doccob with every linked CTe and its NFes. It sends the result or records a
    ''' configuration error in APIEnvio.
    ''' </summary>
    Private Sub GeraDOCCOB(ByVal byTblFilial As CentralDranolix.Net.Recordset, ByVal byTblRegistrosDoccob As CentralDranolix.Net.Recordset)
        Dim lsDoccob As Doccob = New Doccob
        Dim lsCTe As CTes
        Dim lsNFe As NFes
        Dim lsTransportadora As Transportadora
        Dim TableTitulo As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
        Dim TableNFe As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
        Dim TableCTe As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
        Dim lsSQL As String
        Dim lsJSON As String

        While Not byTblRegistrosDoccob.EOF
            'Le titulo
            lsSQL = "SELECT Titulo.Controle ControleTitulo, TituloParcelas.Controle ControleTituloParcelas, Titulo.Serie SerieFatura, Titulo.Titulo NumeroFatura, TituloParcelas.Data DataEmissao, TituloParcelas.DataVcto, "
            lsSQL &= " TituloParcelas.Valor ValorCobranca, Forcli.Codigo CodigoForcli, Forcli.Documento DocumentoForcli, Forcli.LognexAccountId, Forcli.LognexAccountKey, Forcli.LognexCompany"
            lsSQL &= " FROM CRP0001..Titulo"
            lsSQL &= " INNER JOIN CRP0001..TituloParcelas ON TituloParcelas.ControleTitulo = Titulo.Controle"
            lsSQL &= " INNER JOIN Forcli ON Forcli.Codigo = Titulo.Forcli"
            ' Rows whose installment is not found are skipped without any log or status write.
            lsSQL &= " WHERE TituloParcelas.Controle = " & byTblRegistrosDoccob.Fields("ControleParcela")
            TableTitulo.Open(lsSQL, dbCTE, True, 0, 10, 0, "")

            If Not TableTitulo.EOF Then
                ' A fresh object for each installment keeps the ctes list from carrying entries
                ' over from the previous row.
                lsDoccob = New Doccob

                'Monta classe
                lsDoccob.serieFatura = TableTitulo.Fields("SerieFatura")
                lsDoccob.numeroFatura = TableTitulo.Fields("NumeroFatura")
                ' Only the date part is kept, with a fixed midnight UTC time appended.
                lsDoccob.dataEmissao = Format(TableTitulo.Fields("DataEmissao"), "yyyy-MM-dd") & "T00:00:00.000Z"
                lsDoccob.dataVencimento = Format(TableTitulo.Fields("DataVcto"), "yyyy-MM-dd") & "T00:00:00.000Z"
                lsDoccob.status = "I"
                lsDoccob.valorCobranca = Format(TableTitulo.Fields("ValorCobranca"), "0.00")

                lsSQL = "SELECT ConhecimentoE.Controle, ConhecimentoE.Numero, ConhecimentoE.Serie"
                lsSQL &= " FROM ConhecimentoE"
                lsSQL &= " INNER JOIN MovimentoCTe ON MovimentoCTe.Controle = ConhecimentoE.Controle"
                ' A CTe counts as linked either through its own ControleTitulo or through a title
                ' whose ControleNota points back at it. The LEFT JOIN keeps CTes that only match
                ' the first way.
                lsSQL &= " LEFT JOIN CRP0001..Titulo ON Titulo.ControleNota = ConhecimentoE.Controle"
                lsSQL &= " WHERE (ConhecimentoE.ControleTitulo = " & TableTitulo.Fields("ControleTitulo")
                lsSQL &= " OR Titulo.Controle = " & TableTitulo.Fields("ControleTitulo") & ")"
                TableCTe.Open(lsSQL, dbCTE, True, 0, 10, 0, "")

                While Not TableCTe.EOF
                    lsCTe = New CTes
                    lsCTe.numeroCte = TableCTe.Fields("Numero")
                    lsCTe.serieCte = TableCTe.Fields("Serie")

                    lsSQL = "SELECT ConhecimentoNF.Cnpj, ConhecimentoNF.Numero NumeroNFe, ConhecimentoNF.Serie SerieNFe"
                    lsSQL &= " FROM ConhecimentoNF"
                    lsSQL &= " WHERE ControleCTe = " & TableCTe.Fields("Controle")
                    TableNFe.Open(lsSQL, dbCTE, True, 0, 10, 0, "")

                    ' This is overwritten for each CTe that has NFes, so the value sent comes from
                    ' the first NFe of the last such CTe.
                    If Not TableNFe.EOF Then lsDoccob.cnpjEmissorNfe = Regex.Replace(TableNFe.Fields("Cnpj").ToString(), "[^a-zA-Z0-9]", "")

                    While Not TableNFe.EOF
                        lsNFe = New NFes
                        lsNFe.numeroNfe = TableNFe.Fields("NumeroNFe")
                        lsNFe.serieNfe = TableNFe.Fields("SerieNFe")
                        lsCTe.nfes.Add(lsNFe)

                        TableNFe.MoveNext()
                    End While

                    ' A CTe with no NFes is still added, with an empty nfes list.
                    lsDoccob.ctes.Add(lsCTe)

                    TableCTe.MoveNext()
                End While

                lsTransportadora = New Transportadora
                ' The carrier data comes from the branch row passed in, not from the title or CTe.
                lsTransportadora.cnpj = Regex.Replace(byTblFilial.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "")
                lsTransportadora.razaoSocial = byTblFilial.Fields("RazaoSocial")
                lsDoccob.transportadora = lsTransportadora

                'Converte para JSON
                lsJSon = JsonConvert.SerializeObject(lsDoccob)

                ' Uses the credentials from the customer on the title; the status record is keyed
                ' by the installment's Controle.
                If fCommander.ValNull(TableTitulo.Fields("LognexAccountId"), "") <> "" And fCommander.ValNull(TableTitulo.Fields("LognexAccountKey"), "") <> "" And fCommander.ValNull(TableTitulo.Fields("LognexCompany"), "") <> "" Then
                    TransmiteRegistro(TableTitulo.Fields("LognexAccountId"), TableTitulo.Fields("LognexAccountKey"), TableTitulo.Fields("LognexCompany"), lsJSon, "DOCCOB", TableTitulo.Fields("ControleTituloParcelas"))
                Else
                    Dim byTblAPIEnvio As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
                    Dim byTblAPIEnvioVerifica As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset

                    byTblAPIEnvio.Add("", Nothing, 0)
                    byTblAPIEnvio.Add("Controle", TableTitulo.Fields("ControleTituloParcelas"), 1)
                    byTblAPIEnvio.Add("API", "Lognex", 2)
                    byTblAPIEnvio.Add("TipoDocumento", "DOCCOB", 2)
                    byTblAPIEnvio.Add("Status", 1, 1)
                    byTblAPIEnvio.Add("MensagemErro", "Cliente código " & TableTitulo.Fields("CodigoForcli") & " não possui configuração para Lognex.", 2)
                    fCommander.AtribuirDataOperador(byTblAPIEnvio)

                    ' Upsert on APIEnvio by installment Controle: insert the first time, update
                    ' afterwards. This keeps one status row per installment.
                    byTblAPIEnvioVerifica.Open("SELECT 1 FROM APIEnvio WHERE Controle = " & TableTitulo.Fields("ControleTituloParcelas"), dbCTE, True, 0, 10, 0, "")
                    If byTblAPIEnvioVerifica.EOF Then
                        dbCTE.Execute("INSERT INTO APIEnvio " & byTblAPIEnvio.Insert(False))
                    Else
                        dbCTE.Execute("UPDATE APIEnvio " & byTblAPIEnvio.Update(False) & " WHERE Controle = " & TableTitulo.Fields("ControleTituloParcelas"))
                    End If
                End If
            End If

            byTblRegistrosDoccob.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Posts the JSON with the account headers and passes the raw response body to ProcessaRetorno
    ''' together with the record's Controle.
    ''' </summary>
    Private Sub TransmiteRegistro(ByVal byAccountId As String, ByVal byAccountKey As String, byCompany As String, ByVal byJSon As String, ByVal byTipoArquivo As String, byControleRegistro As Double)
        Dim client As New WebClient
        Dim lsResponse As String
        Dim byReturnContent As Byte()
        Dim myData As Byte()

        Try
            'Tratamento do cabeçalho
            client.Headers("content-type") = "application/json"
            client.Headers("accept") = "application/json"
            client.Headers("accountid") = byAccountId
            client.Headers("accountkey") = byAccountKey
            ' The company header gets the value after fCommander.SoNumeros, not the raw column
            ' value.
            client.Headers("company") = fCommander.SoNumeros(byCompany, "")

            ' The body is encoded in UTF-8, and the response is decoded with the system default
            ' code page.
            myData = System.Text.Encoding.UTF8.GetBytes(byJSon)

            ' Only environment 1 is requested here. WebClient throws on an HTTP error status, so
            ' the catch below runs and no status is written for that record.
            byReturnContent = client.UploadData(GetURL(1, byTipoArquivo), "post", myData)

            lsResponse = System.Text.Encoding.Default.GetString(byReturnContent)

            ProcessaRetorno(byTipoArquivo, lsResponse, byControleRegistro)
        Catch ex As Exception
            ' A failed send is only logged; the occurrence or installment keeps its current
            ' status.
            Imprime("Erro no TransmiteRegistro: " & ex.Message)
        Finally
            client.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Maps the response body to a Status and a MensagemErro, then stores them on OcorrenciaEntrega
    ''' for OCOREN or in APIEnvio for DOCCOB.
    ''' </summary>
    Private Sub ProcessaRetorno(ByVal byTipoArquivo As String, ByVal byResponse As String, byControleRegistro As Double)
        Dim TABLE As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset
        Dim lsAPIRetEnvio As CentralDranolix.Net.Recordset = New CentralDranolix.Net.Recordset

        Try
            Select Case byTipoArquivo
                Case "OCOREN"
                    lsAPIRetEnvio.Add("", Nothing, 0)

                    Try
                        ' An empty body or "null", in any case because of Option Compare Text,
                        ' counts as success and gets Status 0; any other body is stored as the
                        ' error text.
                        If fCommander.ValNull(byResponse, "") = "" Or byResponse = "null" Then
                            lsAPIRetEnvio.Add("Status", 0, 1)
                            lsAPIRetEnvio.Add("MensagemErro", "", 2)
                        Else
                            lsAPIRetEnvio.Add("Status", 1, 1)
                            lsAPIRetEnvio.Add("MensagemErro", "Erro no retorno, contatar suporte da dranolix: " & byResponse, 2)
                        End If
                    Catch ex As Exception
                        lsAPIRetEnvio.Add("Status", 1, 1)
                        lsAPIRetEnvio.Add("MensagemErro", "Erro de sintaxe, contatar suporte da dranolix.", 2)
                    End Try

                    fCommander.AtribuirDataOperador(lsAPIRetEnvio)
                    ' byControleRegistro is the occurrence Controle that GeraOCOREN passed in.
                    dbCTE.Execute("UPDATE OcorrenciaEntrega " & lsAPIRetEnvio.Update(False) & " WHERE Controle = " & byControleRegistro)
                Case "DOCCOB"
                    lsAPIRetEnvio.Add("", Nothing, 0)
                    lsAPIRetEnvio.Add("Controle", byControleRegistro, 1)
                    lsAPIRetEnvio.Add("API", "Lognex", 2)
                    lsAPIRetEnvio.Add("TipoDocumento", byTipoArquivo, 2)

                    Try
                        ' DOCCOB success is a body consisting of exactly two double-quote
                        ' characters, a JSON empty string; an empty body counts as an error here.
                        If byResponse = """""" Then
                            lsAPIRetEnvio.Add("Status", 0, 1)
                            lsAPIRetEnvio.Add("MensagemErro", "", 2)
                        Else
                            lsAPIRetEnvio.Add("Status", 1, 1)
                            lsAPIRetEnvio.Add("MensagemErro", "Erro no retorno, contatar suporte da dranolix: " & byResponse, 2)
                        End If
                    Catch ex As Exception
                        lsAPIRetEnvio.Add("Status", 1, 1)
                        lsAPIRetEnvio.Add("MensagemErro", "Erro de sintaxe, contatar suporte da dranolix.", 2)
                    End Try

                    fCommander.AtribuirDataOperador(lsAPIRetEnvio)

                    ' Same insert-or-update on APIEnvio as in GeraDOCCOB, so a later success
                    ' overwrites an earlier configuration error for the installment.
                    TABLE.Open("SELECT 1 FROM APIEnvio WHERE Controle = " & byControleRegistro, dbCTE, True, 0, 10, 0, "")
                    If TABLE.EOF Then
                        dbCTE.Execute("INSERT INTO APIEnvio " & lsAPIRetEnvio.Insert(False))
                    Else
                        dbCTE.Execute("UPDATE APIEnvio " & lsAPIRetEnvio.Update(False) & " WHERE Controle = " & byControleRegistro)
                    End If
            End Select
        Catch ex As Exception
            Imprime("Erro no ProcessaRetorno: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the endpoint for a document type and environment. Only environment 1 with "OCOREN"
    ''' or "DOCCOB" gives a URL; any other combination returns "".
    ''' </summary>
    Private Function GetURL(ByVal byAmbiente As Int32, ByVal byTipoDocumento As String) As String
        GetURL = ""

        If byTipoDocumento = "OCOREN" Then
            Select Case byAmbiente
                Case 1 'PRODUÇÃO
                    GetURL =
                        "https://tms.lognex.com.br/api/v1/lognex/integrations/edi/ocorens/"
                Case 2 'HOMOLOGAÇÃO
            End Select
        End If

        If byTipoDocumento = "DOCCOB" Then
            Select Case byAmbiente
                Case 1 'PRODUÇÃO
                    GetURL =
                        "https://tms.lognex.com.br/api/v1/lognex/integrations/edi/doccobs/"
                Case 2 'HOMOLOGAÇÃO
            End Select
        End If

        Return GetURL
    End Function

    ''' <summary>
    ''' Appends a time-stamped line to a per-day text file under fCommander.Caminho\log.
    ''' </summary>
    Private Sub Imprime(ByRef byMSG As String)
        ' Errors such as a missing log folder are swallowed, so logging never raises into the
        ' callers' Try blocks.
        On Error Resume Next

        ' Closes file number 9 first in case an earlier call left it open, since FileOpen fails on
        ' a number that is already in use.
        FileClose(9)

        ' The file name includes today's date in yyyy-MM-dd form, so each day gets its own file
        ' and Append adds to it.
        FileOpen(9, fCommander.Caminho & "\log\Lognex " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)

        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)

        FileClose(9)

        On Error GoTo 0
    End Sub
End Class
