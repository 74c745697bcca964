' Sends delivery occurrence records to an external tracking REST API, one batch per branch, and
' writes each record's outcome back to OcorrenciaEntrega. Processa walks the flagged branches,
' reads a per-branch SQL text from configuration and runs it into the shared
' fTblRegistrosOcorrencia. It then calls ConsultaRegistrosOcorrencia, which turns every row into
' one entry of a single JSON payload. TransmiteRegistro posts the payload, and ProcessaRetorno
' matches the reply entries to the rows by position. Both steps depend on fTblFilial staying on
' the current branch for its credentials and environment. Option Compare Text makes the InStr and
' string comparisons here case-insensitive.
Option Compare Text

Imports System.Net
Imports System.Text
Imports CentralDranolix.Net
Imports Newtonsoft.Json

Public Class SimFrete
    ''' <summary>
    ''' Reopened on every Processa run; its current row supplies the login, password and environment
    ''' for the batch being built and sent.
    ''' </summary>
    Dim fTblFilial As Recordset = New Recordset()
    ''' <summary>
    ''' Stops a second Processa call from entering while one is running; it is cleared after the
    ''' Try, so a caught error never leaves it set.
    ''' </summary>
    Dim fRodando As Boolean
    Dim fCommander As Commander
    Dim dbCTE As Connection
    Dim fComandoExecutado As String = ""

    ''' <summary>
    ''' Rows of the current branch's batch: opened by Processa, read to EOF by
    ''' ConsultaRegistrosOcorrencia, then rewound by TransmiteRegistro or ProcessaRetorno to write
    ''' results row by row.
    ''' </summary>
    Dim fTblRegistrosOcorrencia As Recordset = New Recordset

    Sub New(ByVal byDB As Connection, ByVal byCommander As Commander)
        Me.dbCTE = byDB
        Me.fCommander = byCommander
    End Sub

    Public Sub Processa()
        Dim mMSG As String

        Try
            If Me.fRodando Then
                Exit Sub
            End If

            Me.fRodando = True

            Me.fTblFilial.Open(Me.dbCTE, "SELECT Codigo, SimFreteUsuario, SimFreteSenha, SimFreteAmbiente FROM CRP0001..Filial WHERE ISNULL(UsarSimFrete, 0) = 1")

            Do While Not Me.fTblFilial.EOF
                ' The SQL comes from a configuration entry whose key embeds the branch Codigo; a
                ' missing value becomes an empty string, and the branch is skipped below.
                Me.fComandoExecutado = Me.fCommander.ValNull(Me.fCommander.BuscaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & Me.fTblFilial.Fields("Codigo") & "SimFrete", Me.dbCTE), "")

                ' String.Replace is an exact, case-sensitive match regardless of Option Compare.
                ' The filter is narrowed to Status = 2 only when the stored SQL contains this text
                ' verbatim, leading space included.
                Me.fComandoExecutado = Me.fComandoExecutado.Replace(" AND ISNULL(OE.Status, 1) <> 0", " AND ISNULL(OE.Status, 1) = 2")

                If Me.fComandoExecutado <> "" Then
                    Me.fTblRegistrosOcorrencia.Open(Me.dbCTE, Me.fComandoExecutado)

                    If Not Me.fTblRegistrosOcorrencia.EOF Then
                        mMSG = "Inicio do processamento de registros. Filial: " & Me.fTblFilial.Fields("Codigo")
                        Imprime(mMSG)

                        Me.ConsultaRegistrosOcorrencia()

                        mMSG = "Fim do processamento de registros. Filial: " & Me.fTblFilial.Fields("Codigo")
                        Imprime(mMSG)
                    Else
                        ' With no pending rows, an empty string is written under the same key the
                        ' SQL was read from.
                        Me.fCommander.GravaEntradaPadrao("OcorrenciaEntregaSQLConsultaRegistros" & Me.fTblFilial.Fields("Codigo") & "SimFrete", "", Me.dbCTE, 0)
                    End If
                End If

                Me.fTblFilial.MoveNext()
            Loop
        Catch ex As Exception
            mMSG = "Erro SimFrete: " & ex.Message
            Imprime(mMSG)
        End Try

        Me.fRodando = False
    End Sub

    Private Sub ConsultaRegistrosOcorrencia()
        Dim mAutenticacao As Autenticacao = New Autenticacao()
        Dim mNota As NotaFiscal
        Dim mDoc As DocumentoTransporte
        Dim mOcorrencia As Ocorrencia = New Ocorrencia()

        Dim mJSon As String

        ' Each row becomes one nota carrying exactly one transport document and one occurrence,
        ' all appended to a single Autenticacao, so the whole batch goes out in one request.
        Do While Not Me.fTblRegistrosOcorrencia.EOF
            mNota = New NotaFiscal()
            mDoc = New DocumentoTransporte()
            mOcorrencia = New Ocorrencia()

            mOcorrencia.ocorrenciaCodigo = Me.fTblRegistrosOcorrencia.Fields("OcorrenciaCodigo")

            mOcorrencia.ocorrenciaDescricao = Me.fTblRegistrosOcorrencia.Fields("Nome")
            mOcorrencia.docTranspChave = Me.fTblRegistrosOcorrencia.Fields("ChaveCTe")
            ' Both the occurrence date and the typing date come from OcorrenciaData in
            ' yyyy-MM-ddTHH:mm:ss form.
            mOcorrencia.ocorrenciaData = Format(Me.fTblRegistrosOcorrencia.Fields("OcorrenciaData"), "yyyy-MM-ddTHH:mm:ss")
            mOcorrencia.ocorrenciaDataDigitacao = Format(Me.fTblRegistrosOcorrencia.Fields("OcorrenciaData"), "yyyy-MM-ddTHH:mm:ss")

            ' Strips every character that is not a letter or digit, so 12.345.678/0001-90 becomes
            ' 12345678000190.
            mDoc.docTranspEmitenteCnpj = Text.RegularExpressions.Regex.Replace(Me.fTblRegistrosOcorrencia.Fields("FilialEmitenteCTeDocumento").ToString, "[^a-zA-Z0-9]", "")
            mDoc.docTranspChave = Me.fTblRegistrosOcorrencia.Fields("ChaveCTe")
            mDoc.docTranspNumero = Me.fTblRegistrosOcorrencia.Fields("NumeroCTE")
            mDoc.docTranspSerie = Me.fTblRegistrosOcorrencia.Fields("SerieCTE")
            mDoc.docTranspEmissao = Format(Me.fTblRegistrosOcorrencia.Fields("DataCTe"), "yyyy-MM-ddTHH:mm:ss")

            Dim mCnpjEmit As String = Text.RegularExpressions.Regex.Replace(Me.fTblRegistrosOcorrencia.Fields("FilialEmitenteNFeDocumento").ToString, "[^a-zA-Z0-9]", "")

            ' Falls back to the CNPJ column when the NFe emitter document is empty after cleaning.
            If mCnpjEmit <> "" Then
                mNota.cnpjEmitente = mCnpjEmit
            Else
                mNota.cnpjEmitente = Text.RegularExpressions.Regex.Replace(Me.fTblRegistrosOcorrencia.Fields("CNPJ").ToString, "[^a-zA-Z0-9]", "")
            End If

            ' Any failure reading or cleaning the payer document leaves cnpjPagador unset, and the
            ' row is still sent.
            Try
                mNota.cnpjPagador = Text.RegularExpressions.Regex.Replace(Me.fTblRegistrosOcorrencia.Fields("TomadorDocumento").ToString, "[^a-zA-Z0-9]", "")
            Catch ex As Exception

            End Try

            mNota.nfNum = Me.fTblRegistrosOcorrencia.Fields("Numero")
            mNota.nfChave = Me.fTblRegistrosOcorrencia.Fields("Chave")
            mNota.nfSerie = Me.fTblRegistrosOcorrencia.Fields("Serie")
            mNota.nfEntrega = Format(Me.fTblRegistrosOcorrencia.Fields("OcorrenciaData"), "yyyy-MM-ddTHH:mm:ss")

            mNota.nfDataAgendamento = ""

            ' When a delivery image exists, the expected delivery date becomes DataHoraEntrega and
            ' the image is attached as a data URI; otherwise OcorrenciaData is used and no proof
            ' is attached.
            If Me.fCommander.ValNull(Me.fTblRegistrosOcorrencia.Fields("ImagemBase64"), "") <> "" Then
                mNota.nfPrevEntrega = Format(Me.fTblRegistrosOcorrencia.Fields("DataHoraEntrega"), "yyyy-MM-ddTHH:mm:ss")

                mNota.comprovanteEntrega = "data:image/jpeg;base64;charset=utf-8," & Me.fTblRegistrosOcorrencia.Fields("ImagemBase64")
            Else
                mNota.nfPrevEntrega = Format(Me.fTblRegistrosOcorrencia.Fields("OcorrenciaData"), "yyyy-MM-ddTHH:mm:ss")
            End If

            mNota.docsTransporte.Add(mDoc)
            mNota.ocorrencias.Add(mOcorrencia)
            mAutenticacao.notas.Add(mNota)

            Me.fTblRegistrosOcorrencia.MoveNext()
        Loop

        ' Credentials come from the branch row still current in fTblFilial; Processa does not
        ' advance that row until this batch has been sent.
        mAutenticacao.login = Me.fTblFilial.Fields("SimFreteUsuario")
        mAutenticacao.senha = Me.fTblFilial.Fields("SimFreteSenha")

        mJSon = JsonConvert.SerializeObject(mAutenticacao)

        Me.TransmiteRegistro(mJSon)

        mAutenticacao = New Autenticacao()
    End Sub

    Private Sub TransmiteRegistro(ByVal byJSon As String)
        Dim client As WebClient = New WebClient
        Dim mQueryResponse As Recordset = New Recordset()

        Dim mResponse As Byte()
        Dim mResponseSTR As String

        Try
            client.Headers("content-type") = "application/json"

            Dim mStringData As Byte() = Encoding.UTF8.GetBytes(byJSon)
            ' GetURL picks the endpoint from the environment code; the body is sent as UTF-8, but
            ' the reply is decoded with the system default encoding.
            mResponse = client.UploadData(GetURL(Me.fTblFilial.Fields("SimFreteAmbiente")), "post", mStringData)
            mResponseSTR = Encoding.Default.GetString(mResponse)

            ProcessaRetorno(mResponseSTR)
        Catch ex As Exception
            ' On any failure in the upload, every row of the batch is marked Status 1 with the
            ' exception message.
            mQueryResponse.Add("", Nothing, 0)
            mQueryResponse.Add("Status", 1, Recordset.TP.db_int)
            mQueryResponse.Add("MensagemErro", ex.Message, Recordset.TP.db_varchar)

            Me.fCommander.AtribuirDataOperador(mQueryResponse)

            ' The rewind is needed because ConsultaRegistrosOcorrencia left the recordset at EOF.
            Me.fTblRegistrosOcorrencia.MoveFirst()

            Do While Not Me.fTblRegistrosOcorrencia.EOF
                Me.dbCTE.Execute("UPDATE OcorrenciaEntrega " & mQueryResponse.Update(False) & " WHERE Controle = " & Me.fTblRegistrosOcorrencia.Fields("Controle"))

                Me.fTblRegistrosOcorrencia.MoveNext()
            Loop

            Imprime(ex.Message)
        Finally
            client.Dispose()
        End Try
    End Sub

    Private Sub ProcessaRetorno(ByVal byResponse As String)
        Dim mRetorno As Retorno
        Dim mQueryResponse As Recordset = New Recordset()
        Dim mJSonNotasProcessadas As String
        Dim mIndiceRetorno As Integer = 0

        ' Rows must be walked in the order they were added to the payload, since the k-th row is
        ' matched to the k-th reply entry.
        Me.fTblRegistrosOcorrencia.MoveFirst()

        Try
            mRetorno = JsonConvert.DeserializeObject(Of Retorno)(byResponse)

            ' The processed-notes list is flattened to JSON text so that a plain substring search
            ' can test each entry.
            mJSonNotasProcessadas = JsonConvert.SerializeObject(mRetorno.notasProcessadas)

            Do While Not Me.fTblRegistrosOcorrencia.EOF
                mQueryResponse.Add("", Nothing, 0)

                ' Positions in the reply text are 1-based. For the third row mIndiceRetorno is 2,
                ' so the search is for Nota[3]: importada com sucesso!, because + binds before &.
                If InStr(mJSonNotasProcessadas, "Nota[" & mIndiceRetorno + 1 & "]: importada com sucesso!") = 0 Then
                    ' Not found: the reply's overall status is stored with that entry's text.
                    ' Found: status 0 marks the row as accepted.
                    mQueryResponse.Add("Status", mRetorno.status, Recordset.TP.db_int)
                    mQueryResponse.Add("MensagemErro", mRetorno.notasProcessadas(mIndiceRetorno), Recordset.TP.db_varchar)
                Else
                    mQueryResponse.Add("Status", 0, Recordset.TP.db_int)
                    mQueryResponse.Add("MensagemErro", mRetorno.notasProcessadas(mIndiceRetorno), Recordset.TP.db_varchar)
                End If

                mIndiceRetorno = mIndiceRetorno + 1

                Me.fCommander.AtribuirDataOperador(mQueryResponse)

                Me.dbCTE.Execute("UPDATE OcorrenciaEntrega " & mQueryResponse.Update(False) & " WHERE Controle = " & Me.fTblRegistrosOcorrencia.Fields("Controle"))

                Me.fTblRegistrosOcorrencia.MoveNext()
            Loop
        Catch ex As Exception
            ' A malformed reply, or fewer reply entries than rows, stops the write-back at that
            ' row; earlier rows keep their updates, and the error is only logged.
            Imprime(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Codes 1 and 2 select between the two tracking endpoints; any other code returns an empty
    ''' string.
    ''' </summary>
    Private Function GetURL(ByVal byAmbiente As Integer) As String
        GetURL = ""

        Select Case byAmbiente
            Case 1
                GetURL = "https://portalws.simfrete.com/Api/Tracking/"
            Case 2
                GetURL = "https://portaltest.simfrete.com/Api/Tracking/"
        End Select

        GetURL = GetURL
    End Function

    Private Sub Imprime(ByRef byMSG As String)

        ' Logging failures are ignored so that they cannot interrupt processing.
        On Error Resume Next

        ' File number 9 is closed first in case an earlier call left it open, then reopened for
        ' append on a per-day file under the log folder of fCommander.Caminho.
        FileClose(9)
        FileOpen(9, Me.fCommander.Caminho & "\log\SimFrete " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)

        On Error GoTo 0
    End Sub

End Class
