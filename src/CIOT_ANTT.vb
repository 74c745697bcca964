' Sends road-freight operation declarations (CIOT) to the ANTT REST services and keeps the local
' tables in step with each reply. Processa starts IniciaProcesso, which takes each enabled branch
' and runs five readers in a fixed order: new declarations, cancellations, consultations, closings
' and rectifications. Each reader selects rows by a status column and hands each row to a method
' that builds a JSON request, posts it with the branch's client certificate and writes the result
' back. Imprime handles outcomes for every one of them: it appends to a daily log file and, when
' asked, prepends the message to the row and sets a status that takes the row out of its reader's
' query. Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text
Option Explicit On
Imports CentralDranolix.Net
Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp

Public Class CIOT_ANTT

    ''' <summary>
    ''' Connection used by every Recordset.Open and Execute in the class. The same connection
    ''' reaches the branch table in CRP0001, the movement tables and the CTE..CIOT table that holds
    ''' the sent and returned JSON.
    ''' </summary>
    Private dbCIOT As Connection
    ''' <summary>
    ''' Supplies the base path, document mask removal, null defaults, the stamping done before each
    ''' write and the delete helper used by GerarCIOT.
    ''' </summary>
    Private fCommander As Commander 'Para acessar funções encapsuladas...
    ''' <summary>
    ''' Re-entry guard: IniciaProcesso returns at once while this is True. It goes back to False at
    ''' the end of a full pass or, after an exception, in Processa.
    ''' </summary>
    Private fRodando As Boolean
    ''' <summary>
    ''' Folder under the Commander path, ending in a backslash, where GerarCIOT writes the last
    ''' generated declaration JSON.
    ''' </summary>
    Private fRepositorio As String

    ''' <summary>
    ''' Stores the shared connection and helper and builds the repository path once, so
    ''' Commander.Caminho must already hold the base folder when this runs.
    ''' </summary>
    Public Sub New(byDB As Connection, byCommander As Commander)
        dbCIOT = byDB
        fCommander = byCommander
        fRepositorio = fCommander.Caminho & "\Repositorio\"
    End Sub

    ''' <summary>
    ''' Entry point that wraps IniciaProcesso so an unhandled error cannot leave the running flag
    ''' set and block every later pass.
    ''' </summary>
    Public Sub Processa()
        Try
            IniciaProcesso()
        Catch ex As Exception
            ' Control 0 with byGravar False means only the log file gets this message; no movement
            ' row is touched.
            Imprime("Erro processando CIOT ANTT: " & ex.Message, 0, True, False, False, 0, True)
            fRodando = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs one full pass over every branch that uses CIOT with layout 1. Called directly instead
    ''' of through Processa, an exception here leaves fRodando True and every later call then exits
    ''' at once.
    ''' </summary>
    Public Sub IniciaProcesso()
        Dim tblFilial As New Recordset, SQL As String = ""

        ' A pass already in progress makes this call a no-op, so the same pending rows are not
        ' sent twice at the same time.
        If fRodando = True Then Exit Sub

        fRodando = True

        ' The branch row carries everything the action methods read: AmbienteCIOT (1 means
        ' production), the document used for id generation and the certificate columns passed to
        ' ObterCertificado. The inner join on UFRegiao keeps only branches whose state has a
        ' region row.
        SQL = "SELECT Codigo, AmbienteCIOT, CodigoIBGE, VersaoCIOT, LayoutCIOT, Documento, UF, HorarioVerao, UsuarioCIOT, SenhaCIOT, "
        SQL = SQL & " Filial.CertificadoBase64, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha"
        SQL = SQL & " FROM CRP0001.dbo.Filial AS Filial"
        SQL = SQL & " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
        SQL = SQL & " WHERE UsarCIOT = 1"
        SQL = SQL & " AND LayoutCIOT = 1"

        tblFilial.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        ' Within a branch, declarations run first so rows whose id was just generated can be
        ' declared, then cancellation, consultation, closing and rectification. The readers have
        ' no handler of their own; the action methods catch their own errors, so one bad row does
        ' not stop the loop.
        Do While tblFilial.EOF = False
            LeCIOT(tblFilial)
            LeCancelarCIOT(tblFilial)
            LeConsultaCIOT(tblFilial)
            LeEncerrar(tblFilial)
            LeRetificar(tblFilial)

            tblFilial.MoveNext()
        Loop

        fRodando = False
    End Sub

    ''' <summary>
    ''' Selects pending declarations (MovimentoCIOT.Status 0, layout 1) for the branch and splits
    ''' them into two passes by whether an operation id exists. The second query runs only after the
    ''' first loop ends, so a row that received its id in the first loop is declared in the same
    ''' run.
    ''' </summary>
    Public Sub LeCIOT(ByVal byTblFilial As Recordset)
        Dim tblMovtoCIOT As New Recordset, SQL As String = ""

        SQL = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.IdOperacaoTransporte"
        SQL = SQL & " FROM CIOTMovto"
        SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        SQL = SQL & " WHERE MovimentoCIOT.Status = 0"
        SQL = SQL & " AND CIOTMovto.Layout = 1"
        SQL = SQL & " AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo")

        ' First pass: rows whose id is null or zero need one before they can be declared.
        tblMovtoCIOT.Open(SQL & "AND ISNULL(MovimentoCIOT.IdOperacaoTransporte, 0) = 0", dbCIOT, True, 0, 10, 0, "")

        Do While tblMovtoCIOT.EOF = False

            ' AmbienteCIOT 1 takes the production generator with a bearer token; any other value
            ' takes the ANTT Gerar service with the branch certificate.
            If byTblFilial.Fields("AmbienteCIOT") = 1 Then
                GerarId_Producao(byTblFilial, tblMovtoCIOT.Fields("Controle"))
            Else
                GerarId_Homologacao(byTblFilial, tblMovtoCIOT.Fields("Controle"))
            End If

            tblMovtoCIOT.MoveNext()
        Loop

        ' Second pass: rows that already hold an id go to GerarCIOT, which builds, stores and
        ' transmits the declaration.
        tblMovtoCIOT.Open(SQL & "AND ISNULL(MovimentoCIOT.IdOperacaoTransporte, 0) <> 0", dbCIOT, True, 0, 10, 0, "")

        Do While tblMovtoCIOT.EOF = False
            GerarCIOT(byTblFilial, tblMovtoCIOT.Fields("Controle"))
            tblMovtoCIOT.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Gets an operation id for production with two posts: an empty JSON object to the token
    ''' endpoint, then the branch's CPF/CNPJ with that token as a bearer header. The id read from
    ''' dados.ciot is written to MovimentoCIOT.IdOperacaoTransporte, which moves the row into
    ''' LeCIOT's second pass. No client certificate is attached here; both certificate collections
    ''' are left empty.
    ''' </summary>
    Public Sub GerarId_Producao(byTblFilial As Recordset, byControleCIOT As Double)
        Dim vEtapa As String = "", vLinkAPI As String = "", vClienteToken As String = "", vId As String = ""

        Try
            'Obtem token de acesso
            vLinkAPI = "https://gerador-ciot.example/api-ciot-prd/GeradorCIOT/token" 'obter token
            ' The token request carries only the fixed key header and an empty JSON object as its
            ' body.
            Dim VRJson As String = "{}"

            Dim VRClient As New RestSharp.RestClient(vLinkAPI)
            Dim VRRequest As New RestSharp.RestRequest(RestSharp.Method.POST)

            VRClient.ClientCertificates = New X509CertificateCollection

            VRRequest.AddHeader("chave", "CHAVE_API_PLACEHOLDER")
            VRRequest.AddHeader("Content-Type", "application/json")
            VRRequest.AddHeader("Accept", "application/json")
            VRRequest.AddParameter("application/json; charset=utf-8", VRJson, RestSharp.ParameterType.RequestBody)
            VRRequest.RequestFormat = RestSharp.DataFormat.Json

            Dim VRResponse As RestSharp.RestResponse = VRClient.Execute(VRRequest)

            ' JObject.Parse throws when the body is not JSON; the Catch below then logs the error
            ' and sets Status 2 on the row.
            Dim vJsonData As JObject = JObject.Parse(VRResponse.Content)

            vClienteToken = If(vJsonData("token") IsNot Nothing, vJsonData("token").ToString(), "")

            ' Without a token the method returns silently: nothing is logged and the row keeps
            ' Status 0, so it is selected again on the next pass.
            If String.IsNullOrEmpty(vClienteToken) Then
                Exit Sub
            End If

            'Informa o Cnpj e/ou CPF que será feita a consulta

            vLinkAPI = "https://gerador-ciot.example/api-ciot-prd/GeradorCIOT/gerar"

            ' The branch document without its mask is what goes as cpfCnpj; the JSON is built by
            ' concatenation, so the value is placed between quotes as is.
            Dim vLimpoDocumento As String = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))

            Dim vJson As String = "{""cpfCnpj"":""" & vLimpoDocumento & """}"

            VRClient = New RestSharp.RestClient(vLinkAPI)
            VRRequest = New RestSharp.RestRequest(RestSharp.Method.POST)

            VRClient.ClientCertificates = New X509CertificateCollection

            ' The token from the first call authorises this second request; no key header is sent
            ' this time.
            VRRequest.AddHeader("Authorization", "Bearer " & vClienteToken)
            VRRequest.AddHeader("Accept", "application/json")
            VRRequest.AddParameter("application/json; charset=utf-8", vJson, RestSharp.ParameterType.RequestBody)
            VRRequest.RequestFormat = RestSharp.DataFormat.Json

            VRResponse = VRClient.Execute(VRRequest)

            'Pega o código do Id
            vJsonData = JObject.Parse(VRResponse.Content)
            ' A reply without a dados object leaves vId as an empty string, and that is what the
            ' update below writes.
            If vJsonData("dados") IsNot Nothing Then
                vId = vJsonData("dados")("ciot").ToString()
            End If

            Dim tblMovtoCIOT As New Recordset

            ' Every field list in this class starts with an Add of an empty name before the real
            ' columns; the text from Update(False) is placed between the table name and the WHERE
            ' clause.
            tblMovtoCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
            tblMovtoCIOT.Add("IdOperacaoTransporte", vId, Recordset.TP.VARCHAR)

            ' Called on every field list before each write in this class, so each update also
            ' carries the Commander's stamping columns.
            fCommander.AtribuirDataOperador(tblMovtoCIOT)

            dbCIOT.Execute("UPDATE MovimentoCIOT " & tblMovtoCIOT.Update(False) & String.Format(" WHERE Controle = {0}", byControleCIOT))

        Catch ex As Exception
            Imprime("Erro GerarId - " & vEtapa & ": " & ex.Message, byControleCIOT, True, True, False, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Gets an operation id outside production by posting CpfCnpj to the ANTT Gerar endpoint with
    ''' the branch certificate. HTTP 200 with Sucesso true stores the returned CIOT as
    ''' IdOperacaoTransporte; 200 with Sucesso false logs Mensagem; any other status joins the Erros
    ''' list into the message. Each failure, including an exception, sets Status 2 through Imprime.
    ''' </summary>
    Public Sub GerarId_Homologacao(byTblFilial As Recordset, byControleCIOT As Double)
        Dim vEtapa As String = "", Retorno As String = "", vMsg As String = ""

        Dim vLinkAPI As String = ""
        Dim vClientCertificado As New X509Certificate2
        Dim vDocXML As New XmlDocument
        Dim vRequest As GerarIdRequests = New GerarIdRequests
        Dim vJSONEnvio As String = ""
        Dim vResponse As GerarIdResponse = New GerarIdResponse
        Dim tblMovtoCIOT As New Recordset

        Try
            vRequest.CpfCnpj = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))

            vEtapa = "Obtendo link"
            ' Operation type 0 selects the Gerar path; AmbienteCIOT picks the production or
            ' homologation base.
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), vLinkAPI, 0)

            vEtapa = "Obtendo certificado"
            vClientCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            ' An expired certificate stops the work before any request; Status 2 takes the row out
            ' of the pending query until it is reset.
            If vClientCertificado.NotAfter < Now Then
                vMsg = "CERTIFICADO VENCEU EM [" & vClientCertificado.NotAfter.ToString() & "]."
                Imprime(vMsg, byControleCIOT, True, True, False, 2)
                Exit Sub
            End If

            vEtapa = "Criando JSON"
            ' The request holds only CpfCnpj; the JSON names come from the GerarIdRequests class.
            vJSONEnvio = JsonConvert.SerializeObject(vRequest)

            vEtapa = "Envio/Retorno"
            Dim vClient As RestClient = New RestClient(vLinkAPI)
            Dim vRequestRest As RestRequest = New RestRequest(RestSharp.Method.POST)
            Dim vResponseRest As RestResponse = New RestResponse

            vClient.ClientCertificates = New X509CertificateCollection
            ' The branch certificate goes out as the TLS client certificate of this request.
            vClient.ClientCertificates.Add(vClientCertificado)
            vRequestRest.AddParameter("application/json; charset=utf-8", vJSONEnvio, RestSharp.ParameterType.RequestBody)
            vRequestRest.RequestFormat = RestSharp.DataFormat.Json
            vResponseRest = vClient.Execute(vRequestRest)

            vResponse = JsonConvert.DeserializeObject(Of GerarIdResponse)(vResponseRest.Content)

            If IsNothing(vResponseRest) = True Then
                vMsg = "Problema ao conectar com servidor ANTT. Retorno esta vazio."
                Imprime(vMsg, byControleCIOT, True, True, False, 2)
                Exit Sub
            Else
                If vResponseRest.StatusCode = System.Net.HttpStatusCode.OK Then
                    ' Sucesso is compared as text; under Option Compare Text both True and true
                    ' match.
                    If vResponse.Sucesso = "True" Then
                        With tblMovtoCIOT
                            .Add("", Nothing, Recordset.TP.NUMERIC)
                            .Add("IdOperacaoTransporte", vResponse.Dados.CIOT, Recordset.TP.VARCHAR)
                        End With

                        fCommander.AtribuirDataOperador(tblMovtoCIOT)

                        dbCIOT.Execute("UPDATE MovimentoCIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byControleCIOT)
                    Else
                        vMsg = "Erro processamento GerarId: " & vResponse.Mensagem
                        Imprime(vMsg, byControleCIOT, True, True, False, 2)
                        Exit Sub
                    End If
                Else
                    Retorno = ""

                    ' Error lines are joined with CRLF and no trailing break: entries a and b give
                    ' a, CRLF, b.
                    For Each item As String In vResponse.Erros
                        If Retorno <> "" Then
                            Retorno = Retorno & vbCrLf
                        End If

                        Retorno = Retorno & item
                    Next

                    vMsg = "Erro montagem JSON GerarId: " & Retorno
                    Imprime(vMsg, byControleCIOT, True, True, False, 2)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            vMsg = "Erro GerarId - " & vEtapa & ": " & ex.Message
            Imprime(vMsg, byControleCIOT, True, True, False, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the declaration for one control number from CIOTMovto and related tables, saves its
    ''' JSON to CTE..CIOT and to the repository file, then transmits it. vEtapa names the stage
    ''' reached, so the logged error text shows where an exception happened. An empty first query
    ''' returns without logging or status change.
    ''' </summary>
    Public Sub GerarCIOT(byTblFilial As Recordset, byControleCIOT As Double)
        Dim vEtapa As String = "", tblCIOT As New Recordset, SQL As String = "", tblCIOTMovto As New Recordset, tblRemetentes As Recordset = New Recordset
        Dim tblPagamento As Recordset = New Recordset, tblVeiculos As Recordset = New Recordset, nLoop As Integer
        Dim vTemPosicaoCarga As Boolean = False, vTipo As Integer = 0, vCIOTJson As String = ""
        Dim vCIOTEnvio As New DeclaracaoOperacaoTransporteRequests, vOrigemDestino As New OrigemDestinoItem, vVeiculo As New Veiculo, vPagamento As New InfPagamento

        'Tipos de operação
        '1 = Carga Lotação
        '2 = Carga Fracionada
        '3 = TAC Agregado

        Try
            vEtapa = "SELECT CIOT"

            ' Left joins keep the movement even when the contracted or contracting party,
            ' recipient or a municipality is missing; the recipient document falls back to an
            ' empty string. Municipality codes come from Cidade.CodigoMunicipioFOL, not from the
            ' local city code.
            SQL = "SELECT CIOTMovto.Controle, CIOTMovto.Codigo, MovimentoCIOT.IdOperacaoTransporte, CIOTMovto.TipoViagem,"
            SQL = SQL & " Contratado.Codigo ContratadoCodigo, Contratado.Documento ContratadoDocumento, Contratado.RNTRC ContratadoRNTRC, "
            SQL = SQL & " Contratante.Documento ContratanteDocumento, "
            SQL = SQL & " ISNULL(Destinatario.Documento,'') AS DestinatarioDocumento, "
            SQL = SQL & " CIOTMovto.ValorFrete, MovimentoCIOT.DataCIOT, CIOTMovto.DataInicioViagem, CIOTMovto.DataFimViagem, "
            SQL = SQL & " CIOTMovto.Placa1, CIOTMovto.Placa2, CIOTMovto.Placa3, CIOTMovto.Placa4, CIOTMovto.Placa5, "
            SQL = SQL & " MunicipioOrigem.CodigoMunicipioFOL CodigoMunicipioOrigem, CIOTMovto.CEPOrigem, MunicipioDestino.CodigoMunicipioFOL CodigoMunicipioDestino, CIOTMovto.CEPDestino,"
            SQL = SQL & " CIOTMovto.DistanciaPercorrida, CIOTMovto.CodigoNCMNaturezaCarga, CIOTMovto.PesoCarga, CIOTMovto.TipoCargaANTT, "
            SQL = SQL & " CIOTMovto.TipoPagamento, CIOTMovto.AltoDesempenho, CIOTMovto.RetornaVazio, CIOTMovto.LatitudeOrigem, CIOTMovto.LongitudeOrigem, CIOTMovto.LatitudeDestino, CIOTMovto.LongitudeDestino"
            SQL = SQL & " FROM CIOTMovto"
            SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
            SQL = SQL & " LEFT JOIN Transportadora Contratado ON Contratado.Codigo = CIOTMovto.Contratado"
            SQL = SQL & " LEFT JOIN Forcli Contratante ON Contratante.Codigo = CIOTMovto.Contratante"
            SQL = SQL & " LEFT JOIN Forcli Destinatario ON Destinatario.Codigo = CIOTMovto.Destinatario"
            SQL = SQL & " LEFT JOIN Cidade MunicipioOrigem ON MunicipioOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
            SQL = SQL & " LEFT JOIN Cidade MunicipioDestino ON MunicipioDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"
            SQL = SQL & " WHERE CIOTMovto.Controle = " & byControleCIOT

            tblCIOTMovto.Open(SQL, dbCIOT, True, 0, 10, 0, "")

            If tblCIOTMovto.EOF = True Then
                Exit Sub
            Else
                'Dados CIOT
                vEtapa = "Dados CIOT"
                ' The id stored by GerarId_Producao or GerarId_Homologacao identifies this
                ' declaration.
                vCIOTEnvio.IdOperacaoTransporte = tblCIOTMovto.Fields("IdOperacaoTransporte")

                ' Known trip types map to 1, 2 or 3 as listed above; any other text leaves vTipo
                ' at 0, which is then sent. Trim and Option Compare Text make the match ignore
                ' surrounding spaces and case.
                Select Case (Trim(tblCIOTMovto.Fields("TipoViagem")))
                    Case "Carga Lotação" : vTipo = 1
                    Case "Carga Fracionada" : vTipo = 2
                    Case "TAC Agregado" : vTipo = 3
                End Select

                vCIOTEnvio.TipoOperacao = vTipo
                vCIOTEnvio.CpfCnpjContratado = fCommander.TrataMascaraDocumento(tblCIOTMovto.Fields("ContratadoDocumento"))
                ' Val reads the leading number and Format pads it to nine digits: RNTRC 12345
                ' becomes 000012345.
                vCIOTEnvio.RNTRCContratado = Format(Val(tblCIOTMovto.Fields("ContratadoRNTRC")), "000000000")
                vCIOTEnvio.CpfCnpjContratante = fCommander.TrataMascaraDocumento(tblCIOTMovto.Fields("ContratanteDocumento"))
                vCIOTEnvio.CpfCnpjDestinatario = fCommander.TrataMascaraDocumento(tblCIOTMovto.Fields("DestinatarioDocumento"))
                ' Format with "0.00" uses the current culture's decimal separator. 1500.5 gives
                ' "1500.50", or "1500,50" under a comma culture. CPonto turns the comma into a
                ' dot before it is sent.
                vCIOTEnvio.ValorFrete = CPonto(Format(tblCIOTMovto.Fields("ValorFrete"), "0.00"))
                ' The declaration date keeps its time of day, while the trip start and end dates
                ' go as date only.
                vCIOTEnvio.DataDeclaracao = Format(tblCIOTMovto.Fields("DataCIOT"), "yyyy-MM-ddTHH:mm:ss")
                ' Contingency is declared as false for every declaration, as a string.
                vCIOTEnvio.IndContingencia = "false"
                vCIOTEnvio.DataInicioViagem = Format(tblCIOTMovto.Fields("DataInicioViagem"), "yyyy-MM-dd")
                vCIOTEnvio.DataFimViagem = Format(tblCIOTMovto.Fields("DataFimViagem"), "yyyy-MM-dd")

                'Dados veiculos
                vEtapa = "Dados Veiculos"
                ' Vehicles are the contracted carrier's registered vehicles whose plate matches
                ' any of the five movement plates; an empty plate is compared against an empty
                ' string. A vehicle without its own RNTC takes the carrier's RNTRC through the
                ' CASE.
                SQL = "Select Veiculo.Placa, CASE WHEN ISNULL(Veiculo.RNTC,'') <> '' THEN Veiculo.RNTC ELSE Transportadora.RNTRC END AS RNTRC, Veiculo.NumeroDeEixos"
                SQL = SQL & " FROM Transportadora"
                SQL = SQL & " LEFT JOIN TransportadoraVeiculo Veiculo ON Veiculo.CodigoTransportadora = Transportadora.Codigo"
                SQL = SQL & " WHERE Transportadora.Codigo = " & tblCIOTMovto.Fields("ContratadoCodigo")
                SQL = SQL & " And (Veiculo.Placa = '" & Replace(tblCIOTMovto.Fields("Placa1") & "", "'", "''") & "' 
                                    OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa2"), ""), "'", "''") & "' 
                                    OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa3"), ""), "'", "''") & "' 
                                    OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa4"), ""), "'", "''") & "' 
                                    OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa5"), ""), "'", "''") & "')"

                tblVeiculos.Open(SQL, dbCIOT, True, 0, 10, 0, "")

                ' More than one matching vehicle marks the declaration as a vehicle combination,
                ' sent later as ComposicaoVeicular.
                If tblVeiculos.RecordCount > 1 Then
                    vTemPosicaoCarga = True
                End If

                Do While tblVeiculos.EOF = False
                    'Dados veiculos
                    vVeiculo = New Veiculo
                    vVeiculo.Placa = tblVeiculos.Fields("Placa")
                    vVeiculo.RNTRC = Format(Val(tblVeiculos.Fields("RNTRC")), "000000000")
                    ' A null axle count is sent as 0.
                    vVeiculo.NumeroEixos = fCommander.ValNull(tblVeiculos.Fields("NumeroDeEixos"), CStr(0))

                    vCIOTEnvio.Veiculos.Add(vVeiculo)

                    tblVeiculos.MoveNext()
                Loop

                vEtapa = "Dados Origem"
                vOrigemDestino.Origem = New Origem
                vOrigemDestino.Origem.CodigoMunicipioOrigem = tblCIOTMovto.Fields("CodigoMunicipioOrigem")
                ' The empty mask pattern means no CEP was typed, so the field stays unset; the
                ' destination follows the same rule.
                If tblCIOTMovto.Fields("CEPOrigem") <> "_____-___" Then
                    vOrigemDestino.Origem.CepOrigem = tblCIOTMovto.Fields("CEPOrigem")
                End If
                ' Coordinates are set only when present: ValNull turns a null into an empty
                ' string, which skips the assignment.
                If fCommander.ValNull(tblCIOTMovto.Fields("LatitudeOrigem"), "") <> "" Then
                    vOrigemDestino.Origem.LatitudeOrigem = tblCIOTMovto.Fields("LatitudeOrigem")
                End If
                If fCommander.ValNull(tblCIOTMovto.Fields("LongitudeOrigem"), "") <> "" Then
                    vOrigemDestino.Origem.LongitudeOrigem = tblCIOTMovto.Fields("LongitudeOrigem")
                End If

                vEtapa = "Dados Destino"
                vOrigemDestino.Destino = New Destino
                vOrigemDestino.Destino.CodigoMunicipioDestino = tblCIOTMovto.Fields("CodigoMunicipioDestino")
                If tblCIOTMovto.Fields("CEPDestino") <> "_____-___" Then
                    vOrigemDestino.Destino.CepDestino = tblCIOTMovto.Fields("CEPDestino")
                End If
                If fCommander.ValNull(tblCIOTMovto.Fields("LatitudeDestino"), "") <> "" Then
                    vOrigemDestino.Destino.LatitudeDestino = tblCIOTMovto.Fields("LatitudeDestino")
                End If
                If fCommander.ValNull(tblCIOTMovto.Fields("LongitudeDestino"), "") <> "" Then
                    vOrigemDestino.Destino.LongitudeDestino = tblCIOTMovto.Fields("LongitudeDestino")
                End If
                vOrigemDestino.DistanciaPercorrida = tblCIOTMovto.Fields("DistanciaPercorrida")

                ' Each declaration carries exactly one origin/destination pair.
                vCIOTEnvio.OrigemDestino.Add(vOrigemDestino)

                vEtapa = "Dados Carga"
                vCIOTEnvio.DadosCarga = New DadosCarga
                vCIOTEnvio.DadosCarga.CodigoNaturezaCarga = tblCIOTMovto.Fields("CodigoNCMNaturezaCarga")
                ' Weight uses the same two-decimal, dot-separated formatting as the freight value.
                vCIOTEnvio.DadosCarga.PesoCarga = CPonto(Format(tblCIOTMovto.Fields("PesoCarga"), "0.00"))
                vCIOTEnvio.DadosCarga.CodigoTipoCarga = tblCIOTMovto.Fields("TipoCargaANTT")

                vEtapa = "Dados remetentes"
                SQL = "SELECT Documento"
                SQL = SQL & " FROM CIOTRemetentes"
                SQL = SQL & " WHERE CIOTRemetentes.ControleCIOT = " & byControleCIOT

                ' The shipper query always runs, but its rows are used only for split cargo.
                tblRemetentes.Open(SQL, dbCIOT, True, 0, 10, 0, "")

                'Remetentes frac
                If tblRemetentes.EOF = False And vTipo = 2 Then 'Carga fracionada...
                    Do While tblRemetentes.EOF = False
                        vCIOTEnvio.DadosCarga.ContratantesCargFrac.Add(fCommander.TrataMascaraDocumento(tblRemetentes.Fields("Documento")))
                        tblRemetentes.MoveNext()
                    Loop
                End If

                vEtapa = "Dados Pagamento"
                ' The query selects the constant 1 as Parcelas and aliases CartaoPagamento as
                ' ChavePIX and InformacaoAdicional as IdentificadorPIX. Only the first payment row
                ' is used below.
                SQL = "SELECT CIOTPagamentos.TipoPagamento, CIOTPagamentos.InstituicaoBancaria, CIOTPagamentos.Agencia, CIOTPagamentos.Conta, CIOTPagamentos.CartaoPagamento ChavePIX, "
                SQL = SQL & " RecebedorPagamento.Documento CIOTPagamentosRecebedorPagamentoDocumento, 1 Parcelas, CIOTPagamentos.DataDeLiberacao DataVcto, CIOTPagamentos.Valor, CIOTPagamentos.ContaPoupanca, "
                SQL = SQL & " CIOTPagamentos.InformacaoAdicional IdentificadorPIX"
                SQL = SQL & " FROM CIOTPagamentos"
                SQL = SQL & " LEFT JOIN ForCli RecebedorPagamento ON RecebedorPagamento.Codigo = CIOTPagamentos.RecebedorPagamento"
                SQL = SQL & " WHERE CIOTPagamentos.ControleCIOT = " & byControleCIOT

                tblPagamento.Open(SQL, dbCIOT, True, 0, 10, 0, "")

                If tblPagamento.EOF = False Then
                    ' From here vTipo holds the payment type instead of the trip type. The first
                    ' two characters of TipoPagamento are trimmed and matched as numbers: a value
                    ' starting with 2 gives 2 (current account) when ContaPoupanca is 0 and 3
                    ' (savings) otherwise; 1 and any unlisted code give 5 (PIX).
                    Select Case Trim(Left(tblPagamento.Fields("TipoPagamento"), 2))
                        Case 1 : vTipo = 5 'Pix
                        Case 2
                            If tblPagamento.Fields("ContaPoupanca") = 0 Then
                                vTipo = 2 'Conta Corrente
                            Else
                                vTipo = 3 'Conta Poupnaça
                            End If
                        Case 4 : vTipo = 4 'Cartao Pagto
                        Case 6 : vTipo = 6 'Correspondente bancario
                        Case Else : vTipo = 5 'PIX
                    End Select

                    vPagamento.TipoPagamento = vTipo

                    ' These checks test whether the list text contains vTipo as a digit: bank and
                    ' account are filled for 2, 3 and 4, and so is the agency, while 5 and 6 get
                    ' none of them.
                    If "1, 2, 3, 4".Contains(vTipo) Then vPagamento.CodigoInstituicaoFinanceira = tblPagamento.Fields("InstituicaoBancaria") 'Banco
                    If "2, 3, 4".Contains(vTipo) Then vPagamento.NumeroAgencia = tblPagamento.Fields("Agencia") 'Agencia
                    If "1, 2, 3, 4".Contains(vTipo) Then vPagamento.NumeroConta = tblPagamento.Fields("Conta") 'Conta
                    ' Types 5 (PIX) and 6 carry ChavePix and IdentificadorPix.
                    If vTipo = 5 Or vTipo = 6 Then vPagamento.ChavePix = tblPagamento.Fields("ChavePIX") 'ChavePIX
                    ' The credited document is sent for every payment type; a null recipient
                    ' becomes an empty string before the mask is removed.
                    vPagamento.CpfCnpjCreditado = fCommander.TrataMascaraDocumento(fCommander.ValNull(tblPagamento.Fields("CIOTPagamentosRecebedorPagamentoDocumento"), ""))
                    If vTipo = 5 Or vTipo = 6 Then vPagamento.IdentificadorPix = fCommander.ValNull(tblPagamento.Fields("IdentificadorPIX"), Nothing)

                    ' With Parcelas fixed at 1 by the query, IndPagamento comes out as 0.
                    If tblPagamento.Fields("Parcelas") = 1 Then
                        vPagamento.IndPagamento = CStr(0)
                    Else
                        vPagamento.IndPagamento = CStr(1)
                    End If

                    ' Installment number, due date and value are filled only when the payment type
                    ' is 1.
                    If vTipo = 1 Then
                        vPagamento.NumeroParcela = tblPagamento.Fields("Parcelas")
                        vPagamento.DataVencimento = tblPagamento.Fields("DataVcto")
                        vPagamento.ValorParcela = tblPagamento.Fields("ValorParcela")
                    End If

                    ' Without a payment row nothing is added to InfPagamento.
                    vCIOTEnvio.InfPagamento.Add(vPagamento)
                End If

                vEtapa = "Dados Operacioanis"
                vCIOTEnvio.InfIndicadoresOperacionais = New InfIndicadoresOperacionais

                ' AltoDesempenho 1 sends the text true and any other value false. RetornaVazio
                ' goes as stored, and ComposicaoVeicular is the Boolean as text, True or False.
                If tblCIOTMovto.Fields("AltoDesempenho") = 1 Then
                    vCIOTEnvio.InfIndicadoresOperacionais.IndAltoDesempenho = "true"
                Else
                    vCIOTEnvio.InfIndicadoresOperacionais.IndAltoDesempenho = "false"
                End If

                vCIOTEnvio.InfIndicadoresOperacionais.IndRetornoVazio = tblCIOTMovto.Fields("RetornaVazio")
                vCIOTEnvio.InfIndicadoresOperacionais.ComposicaoVeicular = CStr(vTemPosicaoCarga)

                vEtapa = "Gravando JSON envio."
                vCIOTJson = JsonConvert.SerializeObject(vCIOTEnvio)

                'Síntese de todos os itens
                fCommander.Exclusao("CIOT", " WHERE Controle = " & byControleCIOT, dbCIOT, "CTE")

                tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                tblCIOT.Add("Controle", byControleCIOT, Recordset.TP.NUMERIC)
                tblCIOT.Add("JSON", vCIOTJson, Recordset.TP.MEMO)

                fCommander.AtribuirDataOperador(tblCIOT)

                ' The text from Insert(False) holds the column list and values placed after the
                ' table name.
                dbCIOT.Execute("INSERT INTO CTE..CIOT " & tblCIOT.Insert(False))

                Try
                    File.WriteAllText(fRepositorio & "UltimoCIOTGerado.txt", vCIOTJson)
                Catch ex As Exception
                    'Não deixa de por causa disso...
                End Try

                ' TransmiteCIOT serializes the same request object again, so the body it sends
                ' matches the JSON just stored.
                TransmiteCIOT(byTblFilial, byControleCIOT, vCIOTEnvio)

            End If
        Catch ex As Exception
            Imprime("Erro GerarCIOT - " & vEtapa & ": " & ex.Message, byControleCIOT, True, True, False, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Posts the declaration to the DeclaracaoOperacaoTransporte endpoint with the branch
    ''' certificate and acts on the reply code. 110 sets MovimentoCIOT Status 4 with the protocol
    ''' and verification code and stores the raw reply as retJSON; a code containing 219 leaves the
    ''' row unchanged; other codes and non-200 replies log the message and set Status 2.
    ''' </summary>
    Public Sub TransmiteCIOT(byTblFilial As Recordset, byControleCIOT As Double, byCIOTEnvio As DeclaracaoOperacaoTransporteRequests)
        Dim vEtapa As String = ""
        Dim tblCIOT As New Recordset
        Dim vLinkAPI As String = ""
        Dim vCIOTJSon As String = ""
        Dim tblMovtoCIOT As Recordset = New Recordset, SQL As String = "", tblMensagem As New Recordset
        Dim vCIOTResponse As DeclaracaoOperacaoTransporteResponse = New DeclaracaoOperacaoTransporteResponse, vLista As New List(Of String), Msg As String = ""
        Dim vMsgRet As String = "", vClientCertificado As New X509Certificate2, vDocXML As New XmlDocument, dtsRetornoWS As New DataSet
        Dim vClient As RestClient, vRequest As RestRequest, vResponse As RestResponse

        Try
            vEtapa = "Obtendo link"
            ' Operation type 1 selects the declaration path.
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), vLinkAPI, 1)

            vEtapa = "Obtendo certificado"
            vClientCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))

            If vClientCertificado.NotAfter < Now Then
                Msg = "CERTIFICADO VENCEU EM [" & vClientCertificado.NotAfter.ToString() & "]."
                Imprime(Msg, byControleCIOT, True, True, False, 2)
                Exit Sub
            End If

            vEtapa = "Criando JSON"
            vCIOTJSon = JsonConvert.SerializeObject(byCIOTEnvio)

            vEtapa = "Envio/Retorno"
            vClient = New RestClient(vLinkAPI)
            vRequest = New RestRequest(RestSharp.Method.POST)
            vResponse = New RestResponse

            vClient.ClientCertificates = New X509CertificateCollection
            vClient.ClientCertificates.Add(vClientCertificado)
            vRequest.AddParameter("application/json; charset=utf-8", vCIOTJSon, RestSharp.ParameterType.RequestBody)
            vRequest.RequestFormat = RestSharp.DataFormat.Json
            vResponse = vClient.Execute(vRequest)

            vCIOTResponse = JsonConvert.DeserializeObject(Of DeclaracaoOperacaoTransporteResponse)(vResponse.Content)

            If IsNothing(vResponse) = True Then
                Msg = "Problema ao conectar com servidor ANTT. Retorno esta vazio."
                Imprime(Msg, byControleCIOT, True, True, False, 2)
                Exit Sub
            Else
                If vResponse.StatusCode = System.Net.HttpStatusCode.OK Then
                    ' 110 is the success code; the CIOT column receives CodigoVerificador.
                    If vCIOTResponse.Codigo = "110" 'Transmitido com sucesso...
                        With tblMovtoCIOT
                            .Add("", Nothing, Recordset.TP.NUMERIC)
                            .Add("Status", 4, Recordset.TP.VARCHAR)
                            .Add("Protocolo", vCIOTResponse.Protocolo, Recordset.TP.VARCHAR)
                            .Add("CIOT", vCIOTResponse.CodigoVerificador, Recordset.TP.MEMO)
                        End With

                        fCommander.AtribuirDataOperador(tblMovtoCIOT)

                        ' The control number keys the row both in MovimentoCIOT and in CTE..CIOT.
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byControleCIOT)

                        ' Imprime puts the reply text in front of the stored MensagemErro.
                        If IsNothing(vCIOTResponse.Mensagem) = False Then
                            vMsgRet = vMsgRet & vbCrLf & vCIOTResponse.Mensagem
                        End If

                        If IsNothing(vCIOTResponse.AvisoTransportador) = False Then
                            vMsgRet = vMsgRet & vbCrLf & "Aviso Transportadora: " & vCIOTResponse.AvisoTransportador
                        End If

                        ' byErro False writes the notes without touching Status; with neither note
                        ' present an empty, time-stamped entry is still added.
                        Imprime(vMsgRet, byControleCIOT, False)

                        vEtapa = "Gravando JSON retorno"
                        ' The return JSON goes to the CTE..CIOT row inserted by GerarCIOT; the
                        ' field list starts again with the empty-name Add.
                        tblMovtoCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                        tblMovtoCIOT.Add("retJSON", vResponse.Content, Recordset.TP.MEMO)

                        fCommander.AtribuirDataOperador(tblMovtoCIOT)

                        dbCIOT.Execute("UPDATE CTE..CIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byControleCIOT)
                    Else
                        ' For 219 nothing is written, so the row keeps Status 0 and its id and is
                        ' declared again on the next pass.
                        If InStr(vCIOTResponse.Codigo, "219", CompareMethod.Text) > 0 Then
                            'Alteração codido IdOperaçãoTransporte
                        Else
                            Imprime(vCIOTResponse.Mensagem, byControleCIOT, True, True, False, 2)
                        End If
                    End If
                Else
                    ' On a non-200 reply the text comes from the lowercase message member of the
                    ' response object.
                    Msg = "Erro na montegem JONS do CIOT: " & vCIOTResponse.message
                    Imprime(Msg, byControleCIOT, True, True, False, 2)
                End If
            End If

        Catch ex As Exception
            Imprime("Erro TransmiteCIOT - " & vEtapa & ": " & ex.Message, byControleCIOT, True, True, False, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Collects rows flagged for cancellation (StatusCancelar 1, layout 1) for the branch and
    ''' passes control, protocol and reason to CancelarCIOT. The protocol is the one TransmiteCIOT
    ''' stored on success.
    ''' </summary>
    Public Sub LeCancelarCIOT(ByVal byTblFilial As Recordset)
        Dim tblCIOT As New Recordset, SQL As String = ""

        SQL = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.Protocolo, MovimentoCIOT.MotivoCancelar"
        SQL = SQL & " FROM CIOTMovto"
        SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        SQL = SQL & " WHERE MovimentoCIOT.StatusCancelar = 1"
        SQL = SQL & " AND CIOTMovto.Layout = 1"
        SQL = SQL & " AND FilialCIOT = " & byTblFilial.Fields("Codigo")

        tblCIOT.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        Do While tblCIOT.EOF = False
            Dim vCIOT As New CIOT

            vCIOT.Controle = tblCIOT.Fields("Controle")
            vCIOT.Protocolo = tblCIOT.Fields("Protocolo")
            vCIOT.MotivoCancelar = tblCIOT.Fields("MotivoCancelar")

            CancelarCIOT(vCIOT, byTblFilial)

            tblCIOT.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Cancels a declared operation: stores the request as cancJSON in CTE..CIOT, then posts it.
    ''' Reply 110 sets StatusCancelar 4 with the cancellation protocol, time and id and stores
    ''' retCancJSON; 222 records the message with StatusCancelar 4; other codes, non-200 replies, an
    ''' expired certificate and exceptions set StatusCancelar 2. The empty-reply case passes
    ''' byCancelar False and sets the main Status to 2 instead.
    ''' </summary>
    Public Sub CancelarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim vEtapa As String = ""
        Dim vRequest As CancelamentoOperacaoTransporteRequests = New CancelamentoOperacaoTransporteRequests
        Dim vResponse As CancelamentoOperacaoTransporteResponse = New CancelamentoOperacaoTransporteResponse
        Dim tblMovtoCIOT As Recordset = New Recordset, vLinkAPI As String = "", vClientCertificado As New X509Certificate2, vRequestJSonEnvio As String = ""

        Try
            vEtapa = "Obtendo link"
            ' Operation type 2 selects the cancellation path.
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), vLinkAPI, 2)

            vEtapa = "Obtendo certificado"
            vClientCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If vClientCertificado.NotAfter < Now Then
                Dim vMsg As String = "CERTIFICADO VENCEU EM [" & vClientCertificado.NotAfter.ToString() & "]."
                Imprime(vMsg, byCIOT.Controle, True, True, True, 2)
                Exit Sub
            End If

            vEtapa = "Criando JSON"
            ' The operation is identified by the protocol stored when the declaration succeeded,
            ' not by the generated id.
            vRequest.CodigoIdentificacaoOperacao = byCIOT.Protocolo
            vRequest.MotivoCancelamento = byCIOT.MotivoCancelar
            vRequestJSonEnvio = JsonConvert.SerializeObject(vRequest)

            ' The request is recorded before it is sent, so it is kept even when the post fails.
            vEtapa = "Gravando JSON envio cancelamento"
            tblMovtoCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
            tblMovtoCIOT.Add("cancJSON", vRequestJSonEnvio, Recordset.TP.MEMO)

            fCommander.AtribuirDataOperador(tblMovtoCIOT)

            dbCIOT.Execute("UPDATE CTE..CIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)

            vEtapa = "Envio/Retorno"
            Dim vClient As RestClient = New RestClient(vLinkAPI)
            Dim vRequestRest As RestRequest = New RestRequest(RestSharp.Method.POST)
            Dim vResponseRest As RestResponse = New RestResponse

            vClient.ClientCertificates = New X509CertificateCollection
            vClient.ClientCertificates.Add(vClientCertificado)
            vRequestRest.AddParameter("application/json; charset=utf-8", vRequestJSonEnvio, RestSharp.ParameterType.RequestBody)
            vRequestRest.RequestFormat = RestSharp.DataFormat.Json
            vResponseRest = vClient.Execute(vRequestRest)

            vResponse = JsonConvert.DeserializeObject(Of CancelamentoOperacaoTransporteResponse)(vResponseRest.Content)

            If IsNothing(vResponseRest) = True Then
                Dim vMsg As String = "Problema ao conectar com servidor ANTT. Retorno esta vazio."
                Imprime(vMsg, byCIOT.Controle, True, True, False, 2)
                Exit Sub
            Else
                If vResponseRest.StatusCode = System.Net.HttpStatusCode.OK Then
                    If vResponse.Codigo = "110" Then
                        Dim vMsg As String = "Cancelado com sucesso."
                        Imprime(vMsg, byCIOT.Controle, False)

                        With tblMovtoCIOT
                            .Add("", Nothing, Recordset.TP.NUMERIC)
                            .Add("StatusCancelar", 4, Recordset.TP.NUMERIC)
                            .Add("ProtocoloCancelar", vResponse.Protocolo, Recordset.TP.MEMO)
                            ' The cancellation time and id come straight from the reply.
                            .Add("DataHoraCancelar", vResponse.DataCancelamento, Recordset.TP.DATETIME)
                            .Add("IdCancelamentoOperacaoTransporte", vResponse.CodigoIdentificacaoOperacao, Recordset.TP.MEMO)
                        End With

                        fCommander.AtribuirDataOperador(tblMovtoCIOT)

                        dbCIOT.Execute("UPDATE MovimentoCIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)

                        vEtapa = "Gravando JSON retorno cancelamento"
                        tblMovtoCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                        tblMovtoCIOT.Add("retCancJSON", vResponseRest.Content, Recordset.TP.MEMO)

                        fCommander.AtribuirDataOperador(tblMovtoCIOT)

                        dbCIOT.Execute("UPDATE CTE..CIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)
                    Else
                        ' Code 222 is treated as final: StatusCancelar 4 is set as on success, but
                        ' no cancellation protocol or return JSON is saved.
                        If vResponse.Codigo = "222" Then
                            Imprime(vResponse.Mensagem, byCIOT.Controle, True, True, True, 4)
                        Else
                            Imprime(vResponse.Mensagem, byCIOT.Controle, True, True, True, 2)
                        End If
                    End If
                Else
                    Dim vMsg As String = "Erro no retorno de cancelamento do CIOT"
                    ' This sets StatusCancelar to 2, so the row leaves the LeCancelarCIOT query.
                    Imprime(vMsg, byCIOT.Controle, True, True, True, 2)
                End If
            End If
        Catch ex As Exception
            Imprime("Erro CancelarCIOT - " & vEtapa & ": " & ex.Message, byCIOT.Controle, True, True, True, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Collects rows in Status 5 for the branch and passes control, operation id and declaration
    ''' date to ConsultaCIOT.
    ''' </summary>
    Public Sub LeConsultaCIOT(ByVal byTblFilial As Recordset)
        Dim tblCIOT As New Recordset, SQL As String = ""

        SQL = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.IdOperacaoTransporte, MovimentoCIOT.DataCIOT"
        SQL = SQL & " FROM CIOTMovto"
        SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        SQL = SQL & " WHERE Status = 5"
        SQL = SQL & " AND CIOTMovto.Layout = 1"
        SQL = SQL & " AND FilialCIOT = " & byTblFilial.Fields("Codigo")

        tblCIOT.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        Do While tblCIOT.EOF = False
            Dim vCIOT As New CIOT

            vCIOT.Controle = tblCIOT.Fields("Controle")
            vCIOT.IdOperacaoTransporte = tblCIOT.Fields("IdOperacaoTransporte")
            vCIOT.DataCIOT = tblCIOT.Fields("DataCIOT")

            ConsultaCIOT(vCIOT, byTblFilial)

            tblCIOT.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Posts the operation id and the year of DataCIOT to ConsultarCIOTGerado. Reply 111 sets
    ''' Status 4 and stores the returned operation id; any other code is logged with Imprime's
    ''' defaults, which set Status 2.
    ''' </summary>
    Public Sub ConsultaCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim vRequest As ConsultarCIOTGeradoRequest = New ConsultarCIOTGeradoRequest
        Dim vResponse As ConsultaCIOTGeradoResponse = New ConsultaCIOTGeradoResponse
        Dim tblMovtoCIOT As Recordset = New Recordset, vLinkAPI As String = "", vClientCertificado As New X509Certificate2, vRequestJson As String = ""

        ' Any exception in this method is logged and sets Status 2.
        Try
            ' Operation type 3 selects the consultation path.
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), vLinkAPI, 3)

            vClientCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If vClientCertificado.NotAfter < Now Then
                Dim vMsg As String = "CERTIFICADO VENCEU EM [" & vClientCertificado.NotAfter.ToString() & "]."
                Imprime(vMsg, byCIOT.Controle, True, True, False, 2)
                Exit Sub
            End If

            vRequest.CodigoIdentificacaoOperacao = byCIOT.IdOperacaoTransporte
            ' The yyyy pattern yields the declaration year as four digits.
            vRequest.AnoDeclaracao = Format(byCIOT.DataCIOT, "yyyy")
            vRequestJson = JsonConvert.SerializeObject(vRequest)

            Dim vClient As RestClient = New RestClient(vLinkAPI)
            Dim vRequestRest As RestRequest = New RestRequest(RestSharp.Method.POST)
            Dim vResponseRest As RestResponse = New RestResponse

            vClient.ClientCertificates = New X509CertificateCollection
            vClient.ClientCertificates.Add(vClientCertificado)
            vRequestRest.AddParameter("application/json; charset=utf-8", vRequestJson, RestSharp.ParameterType.RequestBody)
            vRequestRest.RequestFormat = RestSharp.DataFormat.Json
            vResponseRest = vClient.Execute(vRequestRest)

            vResponse = JsonConvert.DeserializeObject(Of ConsultaCIOTGeradoResponse)(vResponseRest.Content)

            If IsNothing(vResponseRest) = True Then
                Dim vMsg As String = "Problema ao conectar com servidor ANTT. Retorno esta vazio."
                Imprime(vMsg, byCIOT.Controle, True, True, False, 2)
                Exit Sub
            Else
                ' Only the reply code decides here; the HTTP status is not checked.
                If vResponse.Codigo = "111" Then
                    With tblMovtoCIOT
                        .Add("", Nothing, Recordset.TP.NUMERIC)
                        .Add("Status", 4, Recordset.TP.VARCHAR)
                        .Add("IdOperacaoTransporte", vResponse.CodigoIdentificacaoOperacao, Recordset.TP.VARCHAR)
                    End With

                    fCommander.AtribuirDataOperador(tblMovtoCIOT)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & tblMovtoCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)
                Else
                    Imprime(vResponse.Mensagem, byCIOT.Controle)
                End If

            End If

        Catch ex As Exception
            Imprime("Erro ConsultaCIOT: " & ex.Message, byCIOT.Controle, True, True, False, 2)
        End Try
    End Sub

    ''' <summary>
    ''' Collects rows flagged for closing (StatusEncerrar 1, layout 1) for the branch; only the
    ''' control number is passed, and EncerrarCIOT reads the rest itself.
    ''' </summary>
    Public Sub LeEncerrar(ByVal byTblFilial As Recordset)
        Dim tblMovtoCIOT As New Recordset, SQL As String = ""

        SQL = "SELECT MovimentoCIOT.Controle"
        SQL = SQL & " FROM CIOTMovto"
        SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        SQL = SQL & " WHERE MovimentoCIOT.StatusEncerrar = 1"
        SQL = SQL & " AND CIOTMovto.Layout = 1"
        SQL = SQL & " AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo")

        tblMovtoCIOT.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        Do While tblMovtoCIOT.EOF = False
            Dim vCIOT As New CIOT

            vCIOT.Controle = tblMovtoCIOT.Fields("Controle")
            EncerrarCIOT(vCIOT, byTblFilial)

            tblMovtoCIOT.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Closes a declared operation: reads protocol and cargo data, stores the request as enceJSON,
    ''' posts it and maps codes 110 and 251 to StatusEncerrar 4 with protocol, id, the closing time
    ''' when present, and retEnceJSON. An expired certificate, a rejected code and exceptions pass
    ''' byEncerrar True and set StatusEncerrar 2; missing data and an empty reply set the main
    ''' Status to 2 instead.
    ''' </summary>
    Public Sub EncerrarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim vEtapa As String = "", tblCIOT As New Recordset, vLinkAPI As String = "", vJson As String = "", vClientCertificado As New X509Certificate2
        Dim vEncerramento As EncerramentoOperacaoTransporteRequest = New EncerramentoOperacaoTransporteRequest, vResponse As New EncerramentoOperacaoTransporteResponse
        Dim vOrigemDestino As New OrigemDestinoItem, tblEncerramentoRetificacao As New Recordset, SQL As String = ""

        Try
            vEtapa = "Select"
            SQL = "SELECT MovimentoCIOT.Protocolo, CIOTMovto.TipoViagem, CidadeOrigem.CodigoMunicipioFOL CidadeOrigem, CIOTMovto.CEPOrigem, CidadeDestino.CodigoMunicipioFOL CidadeDestino, CIOTMovto.CEPDestino, CIOTMovto.PesoCarga,"
            SQL = SQL & " CIOTMovto.DistanciaPercorrida, CIOTMovto.QtdViagens"
            SQL = SQL & " FROM CIOTMovto"
            SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
            SQL = SQL & " LEFT JOIN Cidade CidadeOrigem ON CidadeOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
            SQL = SQL & " LEFT JOIN Cidade CidadeDestino ON CidadeDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"
            SQL = SQL & " WHERE MovimentoCIOT.Controle = " & byCIOT.Controle

            tblEncerramentoRetificacao.Open(SQL, dbCIOT, True, 0, 10, 0, "")

            If tblEncerramentoRetificacao.EOF = True Then
                Dim vMsg As String = "Não foram encontrado dados suficientes para encerrar CIOT."
                Imprime(vMsg, byCIOT.Controle, True, True, False, 2)
                Exit Sub
            Else
                vEtapa = "Obtendo link"
                ' The closing path, operation type 4, is resolved only after the movement data has
                ' been found.
                LinkWebService(byTblFilial.Fields("AmbienteCIOT"), vLinkAPI, 4)

                vEtapa = "Obtendo certificado"
                vClientCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
                If vClientCertificado.NotAfter < Now Then
                    Dim vMsg As String = "CERTIFICADO VENCEU EM [" & vClientCertificado.NotAfter.ToString() & "]."
                    Imprime(vMsg, byCIOT.Controle, True, True, False, 0, True)
                    Exit Sub
                End If

                vEtapa = "Criando JSON"
                vEncerramento.CodigoIdentificacaoOperacao = tblEncerramentoRetificacao.Fields("Protocolo")
                ' Total weight goes only for full-load trips, with two decimals and a dot
                ' separator.
                If tblEncerramentoRetificacao.Fields("TipoViagem") = "Carga Lotação" Then
                    vEncerramento.DadosCarga.PesoTotalCarga = CPonto(Format(tblEncerramentoRetificacao.Fields("PesoCarga"), "0.00"))
                End If

                vJson = JsonConvert.SerializeObject(vEncerramento)

                vEtapa = "Gravando JSON envio encerramento"
                tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                tblCIOT.Add("enceJSON", vJson, Recordset.TP.MEMO)

                fCommander.AtribuirDataOperador(tblCIOT)

                ' The request is recorded before the post, so it is kept even when sending fails.
                dbCIOT.Execute("UPDATE CTE..CIOT " & tblCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)

                vEtapa = "Envio/Retorno"
                Dim vClient As RestClient = New RestClient(vLinkAPI)
                Dim vRequestRest As RestRequest = New RestRequest(RestSharp.Method.POST)
                Dim vResponseRest As RestResponse = New RestResponse

                vClient.ClientCertificates = New X509CertificateCollection
                vClient.ClientCertificates.Add(vClientCertificado)
                vRequestRest.AddParameter("application/json; charset=utf-8", vJson, RestSharp.ParameterType.RequestBody)
                vRequestRest.RequestFormat = RestSharp.DataFormat.Json
                vResponseRest = vClient.Execute(vRequestRest)

                vResponse = JsonConvert.DeserializeObject(Of EncerramentoOperacaoTransporteResponse)(vResponseRest.Content)

                If IsNothing(vResponseRest) = True Then
                    Dim vMsg As String = "Problema ao conectar com servidor ANTT. Retorno esta vazio."
                    Imprime(vMsg, byCIOT.Controle, True, True, False, 2)
                    Exit Sub
                Else
                    ' Codes 110 and 251 both count as a completed closing.
                    If vResponse.Codigo = 110 Or vResponse.Codigo = 251 Then 'Atualizar o movimento cioT para 4 - Efetivado e inserir elementos da resposta
                        Dim vMsg As String = "Encerrado com sucesso."
                        Imprime(vMsg, byCIOT.Controle, False)

                        tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                        tblCIOT.Add("StatusEncerrar", 4, Recordset.TP.NUMERIC)
                        tblCIOT.Add("ProtocoloEncerrar", vResponse.Protocolo, Recordset.TP.MEMO)
                        tblCIOT.Add("IdEncerramentoOperacaoTransporte", vResponse.CodigoIdentificacaoOperacao, Recordset.TP.VARCHAR)
                        ' DataEncerramento is added only when the reply carries one, so the column
                        ' is not overwritten with an empty value.
                        If IsNothing(vResponse.DataEncerramento) = False Then
                            tblCIOT.Add("DataEncerramento", vResponse.DataEncerramento, Recordset.TP.DATETIME)
                        End If

                        fCommander.AtribuirDataOperador(tblCIOT)

                        dbCIOT.Execute("UPDATE MovimentoCIOT " & tblCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)

                        vEtapa = "Gravando JSON retorno encerramento"

                        tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                        tblCIOT.Add("retEnceJSON", vResponseRest.Content, Recordset.TP.MEMO)

                        fCommander.AtribuirDataOperador(tblCIOT)

                        dbCIOT.Execute("UPDATE CTE..CIOT " & tblCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)
                    Else
                        Imprime(vResponse.Mensagem, byCIOT.Controle, True, True, False, 0, True)
                    End If
                End If
            End If
        Catch ex As Exception
            Imprime("Erro EncerrarCIOT - " & vEtapa & ": " & ex.Message, byCIOT.Controle, True, True, False, 0, True)
        End Try
    End Sub

    ''' <summary>
    ''' Collects pending rectifications (MovimentoCIOTRetificar.Status 1) joined to layout 1
    ''' movements, filtering by CIOTMovto.Filial. The control passed on is the rectification row's
    ''' own, not the movement's.
    ''' </summary>
    Public Sub LeRetificar(ByVal byTblFilial As Recordset)
        Dim tblMovtoCIOT As New Recordset, SQL As String = ""

        SQL = "SELECT MovimentoCIOTRetificar.Controle"
        SQL = SQL & " FROM CIOTMovto"
        SQL = SQL & " INNER JOIN MovimentoCIOTRetificar ON MovimentoCIOTRetificar.ControleCIOT = CIOTMovto.Controle"
        SQL = SQL & " WHERE MovimentoCIOTRetificar.Status = 1"
        SQL = SQL & " AND CIOTMovto.Layout = 1"
        SQL = SQL & " AND CIOTMovto.Filial = " & byTblFilial.Fields("Codigo")

        tblMovtoCIOT.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        Do While tblMovtoCIOT.EOF = False
            Dim vCIOT As New CIOT

            vCIOT.Controle = tblMovtoCIOT.Fields("Controle")
            RetificarCIOT(vCIOT, byTblFilial)

            tblMovtoCIOT.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Sends a rectification built from MovimentoCIOTRetificar values. Two controls are in play:
    ''' byCIOT.Controle names the rectification row, which gets status and messages, while the
    ''' Controle read by the query is the movement's and reaches the CTE..CIOT row. Reply 110 sets
    ''' the rectification row to Status 3 with date, id, protocol and stores retRetificJSON; every
    ''' Imprime call passes byRetificar True, so failures set Status 2 on the rectification row.
    ''' </summary>
    Public Sub RetificarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim vEtapa As String = "", vRetificacao As RetificarOperacaoTransporteRequest = New RetificarOperacaoTransporteRequest, vResponse As New RetificarOperacaoTransporteResponse
        Dim tblEncerramentoRetificacao As New Recordset, SQL As String = "", tblCIOT As New Recordset, vJson As String = "", vLinkAPI As String = ""
        Dim vClientCertificado As New X509Certificate2, vDocXML As New XmlDocument, vOrigemDestino As New OrigemDestinoItem

        Try
            vEtapa = "Select"
            SQL = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.Protocolo, CIOTMovto.TipoViagem, MovimentoCIOTRetificar.ValorFrete, MovimentoCIOTRetificar.DataFimViagem, CidadeOrigem.CodigoMunicipioFOL CidadeOrigem, MovimentoCIOTRetificar.CEPOrigem,"
            SQL = SQL & " CidadeDestino.CodigoMunicipioFOL CidadeDestino, MovimentoCIOTRetificar.CEPDestino, MovimentoCIOTRetificar.CodigoNCMNaturezaCarga, MovimentoCIOTRetificar.PesoCarga,"
            SQL = SQL & " MovimentoCIOTRetificar.TipoCargaANTT "
            SQL = SQL & " FROM CIOTMovto"
            SQL = SQL & " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
            SQL = SQL & " INNER JOIN MovimentoCIOTRetificar ON MovimentoCIOTRetificar.ControleCIOT = MovimentoCIOT.Controle"
            SQL = SQL & " LEFT JOIN Cidade CidadeOrigem ON CidadeOrigem.Codigo = MovimentoCIOTRetificar.CodigoMunicipioOrigem"
            SQL = SQL & " LEFT JOIN Cidade CidadeDestino ON CidadeDestino.Codigo = MovimentoCIOTRetificar.CodigoMunicipioDestino"
            SQL = SQL & " WHERE MovimentoCIOTRetificar.Controle = " & byCIOT.Controle

            tblEncerramentoRetificacao.Open(SQL, dbCIOT, True, 0, 10, 0, "")

            If tblEncerramentoRetificacao.EOF = True Then
                Dim vMsg As String = "Não foram encontrado dados suficientes para retificar CIOT."
                Imprime(vMsg, byCIOT.Controle, True, True, False, 2, False, 0, True)
                Exit Sub
            Else
                vEtapa = "Obtendo link"
                ' Operation type 5 selects the rectification path.
                LinkWebService(byTblFilial.Fields("AmbienteCIOT"), vLinkAPI, 5)

                vEtapa = "Obtendo certificado"
                vClientCertificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
                If vClientCertificado.NotAfter < Now Then
                    Dim vMsg As String = "CERTIFICADO VENCEU EM [" & vClientCertificado.NotAfter.ToString() & "]."
                    Imprime(vMsg, byCIOT.Controle, True, True, False, 2, False, 0, True)
                    Exit Sub
                End If

                vEtapa = "Montando JSON"
                'Monta o JSON
                vRetificacao.CodigoIdentificacaoOperacao = tblEncerramentoRetificacao.Fields("Protocolo")
                ' Freight goes with two decimals and a dot separator, as in the declaration.
                vRetificacao.ValorFrete = CPonto(Format(tblEncerramentoRetificacao.Fields("ValorFrete"), "0.00"))

                ' The end date goes only for types other than full and split cargo, such as TAC
                ' Agregado.
                If tblEncerramentoRetificacao.Fields("TipoViagem") <> "Carga Lotação" And tblEncerramentoRetificacao.Fields("TipoViagem") <> "Carga Fracionada" Then
                    vRetificacao.DataFimViagem = Format(tblEncerramentoRetificacao.Fields("DataFimViagem"), "yyyy-MM-dd")
                End If

                ' Origin and destination go for every type except full cargo; CEPs are copied
                ' without the empty-mask check used in GerarCIOT.
                If tblEncerramentoRetificacao.Fields("TipoViagem") <> "Carga Lotação" Then
                    vOrigemDestino.Origem = New Origem
                    vOrigemDestino.Origem.CodigoMunicipioOrigem = tblEncerramentoRetificacao.Fields("CidadeOrigem")
                    vOrigemDestino.Origem.CepOrigem = tblEncerramentoRetificacao.Fields("CEPOrigem")
                    vOrigemDestino.Destino = New Destino
                    vOrigemDestino.Destino.CodigoMunicipioDestino = tblEncerramentoRetificacao.Fields("CidadeDestino")
                    vOrigemDestino.Destino.CepDestino = tblEncerramentoRetificacao.Fields("CEPDestino")

                    vRetificacao.OrigemDestino = New List(Of OrigemDestinoItem)
                    vRetificacao.OrigemDestino.Add(vOrigemDestino)
                End If

                vRetificacao.DadosCarga = New DadosCarga
                vRetificacao.DadosCarga.CodigoNaturezaCarga = tblEncerramentoRetificacao.Fields("CodigoNCMNaturezaCarga")
                vRetificacao.DadosCarga.PesoCarga = CPonto(Format(tblEncerramentoRetificacao.Fields("PesoCarga"), "0.00"))
                vRetificacao.DadosCarga.CodigoTipoCarga = tblEncerramentoRetificacao.Fields("TipoCargaANTT")

                vJson = JsonConvert.SerializeObject(vRetificacao)

                vEtapa = "Gravando JSON envio retificar"
                tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                tblCIOT.Add("retificJSON", vJson, Recordset.TP.MEMO)

                fCommander.AtribuirDataOperador(tblCIOT)

                ' This update uses the movement's control from the query, since the CTE..CIOT row
                ' is keyed by the movement.
                dbCIOT.Execute("UPDATE CTE..CIOT " & tblCIOT.Update(False) & " WHERE Controle = " & tblEncerramentoRetificacao.Fields("Controle"))

                vEtapa = "Envio/Retorno"
                Dim vClient As RestClient = New RestClient(vLinkAPI)
                Dim vRequestRest As RestRequest = New RestRequest(RestSharp.Method.POST)
                Dim vResponseRest As RestResponse = New RestResponse

                vClient.ClientCertificates = New X509CertificateCollection
                vClient.ClientCertificates.Add(vClientCertificado)

                vRequestRest.AddParameter("application/json; charset=utf-8", vJson, RestSharp.ParameterType.RequestBody)
                vRequestRest.RequestFormat = RestSharp.DataFormat.Json
                vResponseRest = vClient.Execute(vRequestRest)

                vResponse = JsonConvert.DeserializeObject(Of RetificarOperacaoTransporteResponse)(vResponseRest.Content)

                If IsNothing(vResponseRest) = True Then
                    Dim vMsg As String = "Problema ao conectar com servidor ANTT. Retorno esta vazio."
                    Imprime(vMsg, byCIOT.Controle, True, True, False, 2, False, 0, True)
                    Exit Sub
                Else
                    If vResponse.Codigo = 110 Then 'Atualizar o movimento cioT para 4 - Efetivado e inserir elementos da resposta
                        Dim vMsg As String = "Retificado com sucesso."
                        ' The success message goes to the rectification row without a status
                        ' change; the status columns are set just below.
                        Imprime(vMsg, byCIOT.Controle, False, True, False, 0, False, 0, True)

                        tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                        tblCIOT.Add("Status", 3, Recordset.TP.VARCHAR)

                        tblCIOT.Add("DataRetificacao", vResponse.DataRetificacao, Recordset.TP.DATETIME)
                        tblCIOT.Add("IdRetificacaoOperacaoTransporte", vResponse.CodigoIdentificacaoOperacao, Recordset.TP.VARCHAR)
                        tblCIOT.Add("ProtocoloRetificacao", vResponse.Protocolo, Recordset.TP.MEMO)

                        fCommander.AtribuirDataOperador(tblCIOT)

                        ' Status 3 marks the rectification done and takes it out of LeRetificar's
                        ' Status 1 query.
                        dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & tblCIOT.Update(False) & " WHERE Controle = " & byCIOT.Controle)

                        vEtapa = "Gravando JSON retorno retificar"
                        tblCIOT.Add("", Nothing, Recordset.TP.NUMERIC)
                        tblCIOT.Add("retRetificJSON", vResponseRest.Content, Recordset.TP.MEMO)

                        fCommander.AtribuirDataOperador(tblCIOT)

                        dbCIOT.Execute("UPDATE CTE..CIOT " & tblCIOT.Update(False) & " WHERE Controle = " & tblEncerramentoRetificacao.Fields("Controle"))
                    Else
                        Imprime(vResponse.Mensagem, byCIOT.Controle, True, True, False, 2, False, 0, True)
                    End If
                End If
            End If
        Catch ex As Exception
            Imprime("Erro EncerrarCIOT - " & vEtapa & ": " & ex.Message, byCIOT.Controle, True, True, False, 2, False, 0, True)
        End Try
    End Sub

    ''' <summary>
    ''' Records an outcome for one control number. It appends a time-stamped line to the day's log
    ''' under Commander.Caminho\log; with byGravar it also prepends the message to the row.
    ''' byRetificar targets MovimentoCIOTRetificar.Mensagem and Status; otherwise
    ''' MovimentoCIOT.MensagemErro and, when byErro, one status column chosen in the order
    ''' byEncerrar, byCancelar, else Status. A status of 0 means 2, e.g. byStatusErro 4 with
    ''' byCancelar sets StatusCancelar 4.
    ''' </summary>
    Public Sub Imprime(ByRef byMSG As String, byControle As Double, Optional byErro As Boolean = True, Optional byGravar As Boolean = True, Optional byCancelar As Boolean = False, Optional byStatusErro As Byte = 0, Optional byEncerrar As Boolean = False, Optional byStatusEncerrar As Byte = 0, Optional byRetificar As Boolean = False)
        Dim tblMensagem As New Recordset, tblCIOT As New Recordset

        On Error Resume Next

        ' File errors are ignored so logging cannot stop the caller; channel 9 is closed first in
        ' case an earlier write left it open.
        FileClose(9)
        ' One file per day: the name ends with the date in yyyy-MM-dd, and each line starts with
        ' the time of day in parentheses.
        FileOpen(9, fCommander.Caminho & "\log\CIOT_ANTT " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append, OpenAccess.Default, OpenShare.Default)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        'Respostas para JSON de DACTE por parte do ANTT podem ter caracteres invalidos UTF16...
        On Error GoTo 0

        If byGravar = True Then
            If byRetificar Then
                ' The loop runs once for an existing row and not at all for an unknown control, so
                ' then only the log file is written.
                tblMensagem.Open("SELECT Mensagem FROM MovimentoCIOTRetificar WHERE Controle = " & byControle, dbCIOT, True, 0, 10, 0, "")
                Do While tblMensagem.EOF = False
                    With tblCIOT
                        .Add("", Nothing, Recordset.TP.NUMERIC)
                        ' Single quotes in the message are doubled, as in SQL literals, before the
                        ' text is stored.
                        .Add("Mensagem", FormatDateTime(Now) & vbCrLf & Replace(byMSG, "'", "''") & vbCrLf & vbCrLf & tblMensagem.Fields("Mensagem"), Recordset.TP.MEMO)
                        If byErro = True Then
                            If byStatusErro > 0 Then
                                .Add("Status", byStatusErro, Recordset.TP.NUMERIC)
                            Else
                                .Add("Status", 2, Recordset.TP.NUMERIC)
                            End If
                        End If

                        fCommander.AtribuirDataOperador(tblCIOT)

                        dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & .Update(False) & " WHERE Controle = " & byControle)
                    End With
                    tblMensagem.MoveNext()

                Loop
            Else
                ' The row's current MensagemErro is read first so it can be kept under the new
                ' entry.
                tblMensagem.Open("SELECT MensagemErro, Controle FROM MovimentoCIOT WHERE Controle = " & byControle, dbCIOT, True, 0, 10, 0, "")
                Do While tblMensagem.EOF = False
                    With tblCIOT
                        .Add("", Nothing, Recordset.TP.NUMERIC)
                        .Add("MensagemErro", FormatDateTime(Now) & vbCrLf & Replace(byMSG, "'", "''") & vbCrLf & vbCrLf & tblMensagem.Fields("MensagemErro"), Recordset.TP.MEMO)
                        If byErro = True Then
                            If byEncerrar = True Then
                                If byStatusEncerrar > 0 Then
                                    .Add("StatusEncerrar", byStatusEncerrar, Recordset.TP.NUMERIC)
                                Else
                                    .Add("StatusEncerrar", 2, Recordset.TP.NUMERIC)
                                End If
                            ElseIf byCancelar = True Then
                                If byStatusErro > 0 Then
                                    .Add("StatusCancelar", byStatusErro, Recordset.TP.NUMERIC)
                                Else
                                    .Add("StatusCancelar", 2, Recordset.TP.NUMERIC)
                                End If
                            Else
                                If byStatusErro > 0 Then
                                    .Add("Status", byStatusErro, Recordset.TP.NUMERIC)
                                Else
                                    .Add("Status", 2, Recordset.TP.NUMERIC)
                                End If
                            End If
                        End If

                        fCommander.AtribuirDataOperador(tblCIOT)

                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update(False) & " WHERE Controle = " & byControle)
                    End With
                    tblMensagem.MoveNext()
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the branch certificate. A non-blank A3 value is taken as a subject name and looked
    ''' up in the current user's store; otherwise an A1 certificate is opened from bytes with the
    ''' password. Both paths record the expiry date through GravaEntradaPadrao. Empty bytes raise an
    ''' exception that the calling method logs with its current stage.
    ''' </summary>
    Public Function ObterCertificado(ByVal byCertificadoBase64 As Object, ByVal byCertificado As String, ByVal bySenha As String, ByVal byCertificadoA3 As String, ByVal byCertificadoA3Senha As String) As X509Certificate2
        ' The bytes start as the Certificado text read with the system default encoding, and stay
        ' so when the Base64 column is DBNull.
        Dim vCertificadoTipoA1 As X509Certificate2 = New X509Certificate2, vBytesCert As Byte() = System.Text.Encoding.Default.GetBytes(byCertificado)

        'Se o certificado foi configura de forma digital, abre a central para selecionar o cerificado
        If Trim(byCertificadoA3) <> "" Then
            vCertificadoTipoA1 = obterCertificadoRepositorio(byCertificadoA3)
            'Cria registro de log com data de vencimento do certificado 
            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", vCertificadoTipoA1.NotAfter.ToString(), dbCIOT, 0)

            Return vCertificadoTipoA1
        Else
            '
            ' Obtem o certificado A1 de um byte()
            '
            If IsDBNull(byCertificadoBase64) = False Then 'Se pego pelo binario...
                ' A non-empty Base64 column is decoded; an empty one falls back to the Certificado
                ' text.
                If byCertificadoBase64 <> "" Then 'Se tem certificada A1
                    vBytesCert = Convert.FromBase64String(byCertificadoBase64)

                Else
                    vBytesCert = System.Text.Encoding.Default.GetBytes(byCertificado)
                End If
            End If

            'Se não tem certificado A1 sai da rotina
            If IsNothing(vBytesCert) Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
            End If

            If vBytesCert.Length = 0 Then
                Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
            End If

            'Transfere o certificado A1 em bytes() para X509Certificate
            vCertificadoTipoA1 = New System.Security.Cryptography.X509Certificates.X509Certificate2(vBytesCert, bySenha, X509KeyStorageFlags.Exportable Or X509KeyStorageFlags.MachineKeySet)
            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", vCertificadoTipoA1.NotAfter.ToString(), dbCIOT, 0)

            Return vCertificadoTipoA1
        End If
    End Function

    ''' <summary>
    ''' Returns the first certificate in the current user's My store whose Subject equals the given
    ''' text; under Option Compare Text that match ignores case. With no match it returns Nothing,
    ''' and reading NotAfter on it in ObterCertificado raises an exception that the calling method
    ''' catches and logs.
    ''' </summary>
    Public Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As X509Certificate2
        Dim oCertificate2 As X509Certificate2 = Nothing
        Dim store As New X509Store("My", StoreLocation.CurrentUser)
        Try
            ' OpenExistingOnly keeps a missing store from being created; Finally closes the store
            ' even if the loop throws.
            store.Open(OpenFlags.OpenExistingOnly)
            For Each cert2 As X509Certificate2 In store.Certificates
                If cert2.Subject = sCertificadoSubject Then
                    oCertificate2 = cert2
                    Exit For
                End If
            Next
        Finally
            store.Close()
        End Try
        Return oCertificate2
    End Function

    ''' <summary>
    ''' Builds the endpoint through the ByRef parameter: AmbienteCIOT 1 gives the production base,
    ''' any other value the homologation base, and the operation type appends a path, leaving the
    ''' bare base for an unknown type. For example, environment 2 with type 3 gives the homologation
    ''' base plus /api/ConsultarCIOTGerado.
    ''' </summary>
    Private Sub LinkWebService(ByVal byAmbiente As Integer, ByRef RetornoLink As String, ByVal byTipoOperacao As Integer)
        '
        ' Tipos de operação
        '
        ' 0 = Gerar Id
        ' 1 = Declaração do contrato
        ' 2 = Cancelar contrato
        ' 3 = Consulta Contrato
        ' 4 = Encerrar contrato
        ' 5 = Retificar contrato
        '
        '
        ' Obtem o webservice de acordo com o ambiente (Homologação/Produçao) e tipo de operação
        '
        '
        If byAmbiente = 1 Then 'Produção
            RetornoLink = "https://appservices.antt.gov.br/pefServices"
        Else 'Homologação.
            RetornoLink = "https://appservices-hml.antt.gov.br/pefServices"
        End If

        Select Case byTipoOperacao
            Case TipoOperacao.GerarId
                RetornoLink = RetornoLink & "/Gerar"
            Case TipoOperacao.DeclaracaoOperacaoTransporte
                RetornoLink = RetornoLink & "/api/DeclaracaoOperacaoTransporte"
            Case TipoOperacao.CancelarOperacaoTransporte
                RetornoLink = RetornoLink & "/api/CancelamentoOperacaoTransporte"
            Case TipoOperacao.ConsultaOperacaoTransporte
                RetornoLink = RetornoLink & "/api/ConsultarCIOTGerado"
            Case TipoOperacao.EncerrarOperacaoTransporte
                RetornoLink = RetornoLink & "/api/EncerramentoOperacaoTransporte"
            Case TipoOperacao.RetificarOperacaoTransporte
                RetornoLink = RetornoLink & "/api/RetificacaoOperacaoTransporte"
        End Select
    End Sub

    ''' <summary>
    ''' Carries the few movement values each reader hands to its action method; only the fields that
    ''' method needs are filled.
    ''' </summary>
    Public Class CIOT
        ''' <summary>
        ''' Control number used in every WHERE clause; it comes from MovimentoCIOT, or from
        ''' MovimentoCIOTRetificar for rectifications.
        ''' </summary>
        Public Property Controle As Long
        Public Property Protocolo As String
        Public Property MotivoCancelar As String
        Public Property IdOperacaoTransporte As Double
        Public Property DataCIOT As Date
    End Class

    ''' <summary>
    ''' Replaces every comma, not only a decimal one, so it fits text from Format with "0.00", which
    ''' has no group separators.
    ''' </summary>
    Public Function CPonto(ByVal byValor As String) As String
        Return Replace(byValor, ",", ".")
    End Function

    ''' <summary>
    ''' The values match the integer literals callers pass to LinkWebService, which compares them
    ''' against these members.
    ''' </summary>
    Private Enum TipoOperacao 'Tipos Gerador ID...
        GerarId = 0
        DeclaracaoOperacaoTransporte = 1
        CancelarOperacaoTransporte = 2
        ConsultaOperacaoTransporte = 3
        EncerrarOperacaoTransporte = 4
        RetificarOperacaoTransporte = 5
    End Enum

End Class
