' Polls the database for the transport-operation (CIOT) records of each enabled branch. It drives
' them through declaration, status query, cancellation, closing, amendment and a periodic summary
' against a REST API, with one token cached per instance. Work is chosen by numeric status columns
' on MovimentoCIOT and MovimentoCIOTRetificar: a send method moves a record to a waiting value and
' stores the returned guid, and a matching query method later reads that guid and sets the final
' value. Request and response JSON are kept in the CTE..CIOT row of the same Controle. Imprime
' collects log lines, messages and error statuses. Option Compare Text makes string = comparisons,
' Select Case and the Strings.Replace calls ignore case.
Option Compare Text

Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports RestSharp
Imports System.Security.Cryptography.X509Certificates
Imports CentralDranolix.Net
Imports System.Web.Services
Imports Newtonsoft.Json

''' <summary>
''' Holds the connection, the Commander helper and the token cache for one polling loop. The send
''' and query methods take their branch settings (credentials, environment, document) from the
''' Filial row passed to them, so one instance serves every branch in turn.
''' </summary>
Public Class CIOT_NDD
    Private dbCIOT As Connection
    Private fCommander As Commander
    ''' <summary>
    ''' Re-entrancy flag: while it is True, IniciaProcesso skips its whole pass. It is cleared at
    ''' the end of a normal pass. Processa clears it when a pass throws, so one failure does not
    ''' block every later pass.
    ''' </summary>
    Private fRodando As Boolean
    ''' <summary>
    ''' Folder under Commander.Caminho where GerarCIOT writes UltimoCIOTGerado.txt with the last
    ''' declaration body. The trailing backslash lets the file name be appended directly.
    ''' </summary>
    Private fRepositorio As String
    ''' <summary>
    ''' One token is cached for the whole instance and reused until fTokenValidade passes, while
    ''' the branch's UsuarioCIOT equals fTokenUsuario, the client that obtained it.
    ''' </summary>
    Private fToken As String
    ''' <summary>
    ''' Client id (UsuarioCIOT) that obtained fToken. Under Option Compare Text the match in
    ''' GerarToken ignores case, so ids that differ only in case share the cached token.
    ''' </summary>
    Private fTokenUsuario As String
    ''' <summary>
    ''' Expiry instant of fToken, computed from expires_in. The default Date value lies far in the
    ''' past, so the first GerarToken call on a new instance always requests a token.
    ''' </summary>
    Private fTokenValidade As Date
    ''' <summary>
    ''' Sent as the User-Agent of every RestClient this class creates, token requests included.
    ''' </summary>
    Private fUserAgent As String = "Dranolix"

    ''' <summary>
    ''' Caminho is read once here to build fRepositorio. Imprime reads Caminho again on each call to
    ''' build its log path.
    ''' </summary>
    Public Sub New(byDB As Connection, byCommander As Commander)
        dbCIOT = byDB
        fCommander = byCommander
        fRepositorio = fCommander.Caminho & "\Repositorio\"
    End Sub

    ''' <summary>
    ''' Entry point for one pass. It turns any exception that escapes IniciaProcesso into a log line
    ''' instead of letting it reach the caller.
    ''' </summary>
    Public Sub Processa()
        Try
            IniciaProcesso()
        Catch ex As Exception
            ' byGravar is False, so this only appends to the daily log file, and no MovimentoCIOT
            ' row is updated because no record key is known at this level. fRodando is reset so
            ' the next call can start a fresh pass.
            Imprime("Erro processando CIOT NDD: " & ex.Message, 0, True, False, False, 0, True)
            fRodando = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs one pass over every branch with UsarCIOT = 1 and LayoutCIOT = 2, calling the five
    ''' readers in a fixed order per branch. Each reader first sends pending requests and then
    ''' queries records awaiting a result, so a record sent early in a pass is queried in the same
    ''' pass. When ConsultaCIOT gets HTTP 202, the record is left for a later pass.
    ''' </summary>
    Public Sub IniciaProcesso()
        Dim tblFilial As New Recordset
        Dim fSql As String = ""

        ' A call made while a pass is still running returns at once without doing anything.
        If Not fRodando Then
            fRodando = True
            ' Each branch row carries the CIOT credentials, environment (AmbienteCIOT) and
            ' document number that every later step reads. The INNER JOIN on UFRegiao drops
            ' branches whose UF has no matching region row.
            fSql = "SELECT Codigo, AmbienteCIOT, CodigoIBGE, VersaoCIOT, LayoutCIOT, Documento, UF, HorarioVerao, UsuarioCIOT, SenhaCIOT, "
            fSql &= " Filial.CertificadoBase64, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha"
            fSql &= " FROM CRP0001.dbo.Filial AS Filial"
            fSql &= " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
            fSql &= " WHERE UsarCIOT = 1"
            fSql &= " AND LayoutCIOT = 2"
            tblFilial.Open(fSql, dbCIOT, True, 0, 10)
            ' The order per branch is declarations, cancellation, closing, amendment, then the
            ' throttled summary. Send and query methods catch their own exceptions per record. An
            ' exception from a reader's own query ends the whole pass and reaches Processa.
            While Not tblFilial.EOF
                LeCIOT(tblFilial)
                LeCancelarCIOT(tblFilial)
                LeEncerrar(tblFilial)
                LeAlterar(tblFilial)
                LeResumoCIOT(tblFilial)

                tblFilial.MoveNext()
            End While

            ' Only reached when no exception escaped the loop; otherwise Processa resets the flag.
            fRodando = False
        End If

    End Sub

    ''' <summary>
    ''' Returns True when fToken may be used for this branch: either the cached token is still valid
    ''' for the same client id, or a client_credentials POST has just produced a new one. Every send
    ''' and query method calls it after building its link and returns early when it yields False, so
    ''' no request is made without a token.
    ''' </summary>
    Public Function GerarToken(byTblFilial As Recordset, byControle As Double) As Boolean
        Dim retorno As Boolean = False
        Dim fSql As String = ""
        Dim fEtapa As String = ""
        Dim fLinkWebService As String = ""
        Dim responseToken As New NDD_ResponseToken
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String


        Try
            fEtapa = "Verificando se Token está válido"
            ' Cache test: the token is reused only while the current time is before fTokenValidade
            ' and the branch client id matches. A different UsuarioCIOT forces a new request and
            ' overwrites the cache, so branches with different ids alternating in one pass each
            ' fetch their own token.
            If Date.Now < fTokenValidade And fTokenUsuario = byTblFilial.Fields("UsuarioCIOT") Then
                retorno = True
            Else
                fEtapa = "Obtendo link"
                ' The token path has no {enterpriseId} placeholder, so the branch document passed
                ' here leaves the URL unchanged.
                LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.GerarToken, byTblFilial.Fields("Documento"))
                fEtapa = "Envio/Retorno"
                Dim oClientAPI As New RestClient(fLinkWebService)
                oClientAPI.UserAgent = fUserAgent
                request = New RestSharp.RestRequest(Method.POST)
                response = New RestSharp.RestResponse

                ' Form-encoded client_credentials grant: client_id and client_secret come from the
                ' branch row and the scope is fixed.
                request.AddHeader("Content-Type", "application/x-www-form-urlencoded")
                request.AddParameter("client_id", byTblFilial.Fields("UsuarioCIOT"))
                request.AddParameter("client_secret", byTblFilial.Fields("SenhaCIOT"))
                request.AddParameter("scope", "ndd-cargo-operacoes-integration")
                request.AddParameter("grant_type", "client_credentials")


                response = oClientAPI.Execute(request)

                ' The body is deserialized before the status code is checked. A body that is not
                ' JSON makes this line throw, which ends in the Catch below.
                responseToken = JsonConvert.DeserializeObject(Of NDD_ResponseToken)(response.Content)
                If response.StatusCode = System.Net.HttpStatusCode.OK Then
                    If responseToken.access_token <> "" Then
                        fToken = responseToken.access_token
                        fTokenUsuario = byTblFilial.Fields("UsuarioCIOT")
                        ' expires_in is a count of seconds from now: a value of 3600 received at
                        ' 10:00:00 makes the token valid until 11:00:00. An OK response with an
                        ' empty access_token leaves the cache untouched and returns False with no
                        ' message.
                        fTokenValidade = DateAdd(DateInterval.Second, CInt(responseToken.expires_in), Date.Now)
                        retorno = True
                    End If
                Else
                    ' Imprime with default flags appends this text and sets MovimentoCIOT.Status =
                    ' 2 on the calling record, whichever operation asked for the token. An amendment
                    ' passes 0, as its Controle is no MovimentoCIOT key, so only the file gets it.
                    fMSG = "Erro gerando Token: " & response.Content
                    Imprime(fMSG, byControle)
                End If

            End If
        Catch ex As Exception
            ' With Controle 0 the message goes to the log and to the MovimentoCIOT row with
            ' Controle 0, if one exists. The caller's record keeps its current status.
            fMSG = "Erro GerarToken - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, 0)
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Declaration reader for one branch. Records with Status 0 are built and sent by GerarCIOT.
    ''' Records with Status 1, which hold a Protocolo guid from a successful send, are then queried
    ''' by ConsultaCIOT. The second query runs after the first loop, so records sent in this pass
    ''' are queried at once.
    ''' </summary>
    Public Sub LeCIOT(byTblFilial As Recordset)
        Dim tblCIOTMovto As New Recordset
        Dim fSQL As String

        ' Layout = 2 and FilialCIOT limit the work to this branch's records for this layout.
        fSQL = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.IdOperacaoTransporte"
        fSQL &= " FROM CIOTMovto"
        fSQL &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fSQL &= " WHERE MovimentoCIOT.Status = 0"
        fSQL &= " AND CIOTMovto.Layout = 2"
        fSQL &= " AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fSQL, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            GerarCIOT(byTblFilial, tblCIOTMovto.Fields("Controle"))
            tblCIOTMovto.MoveNext()
        End While

        ' Reopening the same Recordset replaces the first result set, so the first loop must
        ' finish before this runs.
        fSQL = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.Protocolo"
        fSQL &= " FROM CIOTMovto"
        fSQL &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fSQL &= " WHERE Status = 1"
        fSQL &= " AND CIOTMovto.Layout = 2"
        fSQL &= " AND FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fSQL, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOTMovto.Fields("Controle")
            byCIOT.Protocolo = tblCIOTMovto.Fields("Protocolo")

            ' ConsultaCIOT moves the record to 4, 5 or 2 on a definitive answer. On HTTP 202 it
            ' leaves the record at 1, so it is polled again on the next pass.
            ConsultaCIOT(byCIOT, byTblFilial)

            tblCIOTMovto.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Builds the declaration JSON for one MovimentoCIOT record from CIOTMovto and its joined
    ''' parties, vehicles, payments and route. It stores the JSON in a fresh CTE..CIOT row and hands
    ''' it to TransmiteCIOT. fEtapa names the section being built, so an exception message shows
    ''' where it failed, and any exception sets Status 2 through Imprime. A Controle with no
    ''' CIOTMovto row does nothing and stays at Status 0.
    ''' </summary>
    Public Sub GerarCIOT(byTblFilial As Recordset, byControleCIOT As Double)
        Dim fSql As String = ""
        Dim fEtapa As String = ""
        Dim tblCIOTMovto As New Recordset
        Dim fLinkWebService As String = ""
        Dim tblCIOTPagamentos As New Recordset
        Dim tblCIOTRemetentes As New Recordset
        Dim tblVeiculos As New Recordset
        Dim fVeicEixos As Integer = 0
        Dim fVeicTipo As Integer = 0
        Dim fVeicTracao As Integer = 0
        Dim fVeicEmbarcador As String = ""
        Dim fMSG As String
        Dim oEndereco As NDD_Endereco
        Dim oCadastro As New NDD_Cadastro
        Dim oPF As New NDD_DadosPF
        Dim oPJ As New NDD_DadosPJ
        Dim oVeicCadastro As New NDD_CadastroVeiculo
        Dim oJSONEnviar As New NDD_RequestGerarCIOT
        Dim oIde As New NDD_Ide
        Dim oCarga As New NDD_Carga
        Dim oremetente As New NDD_Remetente
        Dim oDestinatario As New NDD_Destinatario
        Dim oTransp As New NDD_Transp
        Dim oCondutores As New NDD_Condutores
        Dim oVeic As New NDD_Veiculos
        Dim oValores As New NDD_Valores
        Dim oRota As New NDD_Rota
        Dim fEnderecoCompleto As String


        Try

            fEtapa = "SELECT CIOT"
            ' The LEFT JOINs keep the record even when a party, city or driver row is missing.
            fSql = "SELECT CIOTMovto.Controle, CIOTMovto.Codigo, MovimentoCIOT.IdOperacaoTransporte, CIOTMovto.TipoViagem,"
            fSql &= " Contratante.Documento ContratanteDocumento, Contratante.Nome ContratanteNome, Contratante.UF ContratanteUF, MunicipioContratante.CodigoMunicipioFOL ContratanteCidade, Contratante.Bairro ContratanteBairro,"
            fSql &= " Contratante.Endereco ContratanteEndereco, Contratante.NumeroEndereco ContratanteNumeroEndereco, Contratante.CEP ContratanteCEP, Contratante.EnderecoComplemento ContratanteEnderecoComplemento,"
            fSql &= " Contratado.Codigo ContratadoCodigo, Contratado.Nome ContratadoNome, Contratado.Documento ContratadoDocumento, Contratado.RNTRC ContratadoRNTRC, Contratado.TipoTransportadora ContratadoTipoTransportadora,"
            fSql &= " Contratado.Fone ContratadoFone, Contratado.IE ContratadoIE, Contratado.UF ContratadoUF, Contratado.Bairro ContratadoBairro, MunicipioContratado.CodigoMunicipioFOL ContratadoCidade, Contratado.Endereco ContratadoEndereco, "
            fSql &= " Contratado.NumeroEndereco ContratadoNumeroEndereco, Contratado.CEP ContratadoCEP, Contratado.EnderecoComplemento ContratadoEnderecoComplemento,"
            fSql &= " Destinatario.Nome DestinatarioNome, Destinatario.Documento DestinatarioDocumento, Destinatario.UF DestinatarioUF, MunicipioDestinatario.CodigoMunicipioFOL DestinatarioCidade, Destinatario.Bairro DestinatarioBairro,"
            fSql &= " Destinatario.Endereco DestinatarioEndereco, Destinatario.NumeroEndereco DestinatarioNumeroEndereco, Destinatario.CEP DestinatarioCEP, Destinatario.EnderecoComplemento DestinatarioEnderecoComplemento,"
            fSql &= " CIOTMovto.ValorFrete, MovimentoCIOT.DataCIOT, CIOTMovto.DataInicioViagem, CIOTMovto.DataFimViagem, CIOTMovto.LatitudeOrigem, CIOTMovto.LongitudeOrigem, CIOTMovto.LatitudeDestino, CIOTMovto.LongitudeDestino, "
            fSql &= " CIOTMovto.Placa1, CIOTMovto.Placa2, CIOTMovto.Placa3, CIOTMovto.Placa4, CIOTMovto.Placa5, "
            fSql &= " MunicipioOrigem.CodigoMunicipioFOL CodigoMunicipioOrigem, CIOTMovto.CEPOrigem, MunicipioDestino.CodigoMunicipioFOL CodigoMunicipioDestino, CIOTMovto.CEPDestino,"
            fSql &= " CIOTMovto.DistanciaPercorrida, CIOTMovto.CodigoNCMNaturezaCarga, CIOTMovto.PesoCarga, CIOTMovto.TipoCargaANTT,"
            fSql &= " CIOTMovto.TipoPagamento, CIOTMovto.AltoDesempenho, CIOTMovto.RetornaVazio,"
            fSql &= " Motorista.Nome MotoristaNome, Motorista.Documento MotoristaDocumento"
            fSql &= " FROM CIOTMovto"
            fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
            fSql &= " LEFT JOIN Transportadora Contratado ON Contratado.Codigo = CIOTMovto.Contratado"
            fSql &= " LEFT JOIN Forcli Contratante ON Contratante.Codigo = CIOTMovto.Contratante"
            fSql &= " LEFT JOIN Forcli Destinatario ON Destinatario.Codigo = CIOTMovto.Destinatario"
            fSql &= " LEFT JOIN Cidade MunicipioOrigem ON MunicipioOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
            fSql &= " LEFT JOIN Cidade MunicipioDestino ON MunicipioDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"
            fSql &= " LEFT JOIN Cidade MunicipioContratante ON MunicipioContratante.Codigo = Contratante.CodigoCidade"
            fSql &= " LEFT JOIN Cidade MunicipioDestinatario ON MunicipioDestinatario.Codigo = Destinatario.CodigoCidade"
            fSql &= " LEFT JOIN Cidade MunicipioContratado ON MunicipioContratado.Codigo = Contratado.CodigoCidade"
            fSql &= " LEFT JOIN Vendedor Motorista ON Motorista.Codigo = CIOTMovto.Motorista"
            fSql &= " WHERE CIOTMovto.Controle = " & byControleCIOT
            tblCIOTMovto.Open(fSql, dbCIOT, True, , 10)

            If Not tblCIOTMovto.EOF Then
                fEtapa = "Dados IDE"
                oIde.cnpj = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))
                ' TipoViagem selects the operation type sent in ide.tipoOperacao: Carga Lotação
                ' gives 1, Carga Fracionada 2, TAC Agregado 3. The type is reused below to decide
                ' which sections exist. The text is trimmed and compared ignoring case. Any other
                ' value leaves 0, which is sent as is and skips the carga block.
                Select Case Trim(tblCIOTMovto.Fields("TipoViagem"))
                    Case "Carga Lotação"
                        fVeicTipo = 1
                    Case "Carga Fracionada"
                        fVeicTipo = 2
                    Case "TAC Agregado"
                        fVeicTipo = 3
                End Select
                oIde.tipoOperacao = fVeicTipo
                oIde.numero = tblCIOTMovto.Fields("Codigo")
                oIde.serie = "1"
                oIde.ptEmissor = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))
                ' Only type 3 omits the start date. Dates are sent as yyyy-MM-dd.
                If fVeicTipo <> 3 Then oIde.dtInicio = Format(tblCIOTMovto.Fields("DataInicioViagem"), "yyyy-MM-dd")
                oIde.dtFim = Format(tblCIOTMovto.Fields("DataFimViagem"), "yyyy-MM-dd")

                If tblCIOTMovto.Fields("AltoDesempenho") = 1 Then
                    oIde.altoDesempenho = True
                Else
                    oIde.altoDesempenho = False
                End If
                If tblCIOTMovto.Fields("RetornaVazio") = 1 Then
                    oIde.retornoVazio = True
                Else
                    oIde.retornoVazio = False
                End If


                oJSONEnviar.ide = oIde


                ' Cargo data is sent for types 1 and 2. PesoCarga goes through Format "00.00", so
                ' it has at least two integer digits: 7.5 becomes 07.50, with the current
                ' culture's decimal separator.
                If fVeicTipo = 1 Or fVeicTipo = 2 Then
                    fEtapa = "Dados Carga"
                    oCarga.codigoSH = tblCIOTMovto.Fields("CodigoNCMNaturezaCarga")
                    oCarga.quantidade = Format(tblCIOTMovto.Fields("PesoCarga"), "00.00")
                    oCarga.CodigoTipoCarga = tblCIOTMovto.Fields("TipoCargaANTT")

                    'remetentes
                    fEtapa = "Dados remetentes"
                    fSql = "SELECT Documento"
                    fSql &= " FROM CIOTRemetentes"
                    fSql &= " WHERE CIOTRemetentes.ControleCIOT = " & byControleCIOT
                    tblCIOTRemetentes.Open(fSql, dbCIOT, True, , 10)
                    ' Extra sender documents are listed only for type 2. For type 1 the query
                    ' still runs, but its rows are ignored.
                    If Not tblCIOTRemetentes.EOF And fVeicTipo = 2 Then
                        While Not tblCIOTRemetentes.EOF
                            oCarga.ContratantesCargaFrac.Add(fCommander.TrataMascaraDocumento(tblCIOTRemetentes.Fields("Documento")))
                            tblCIOTRemetentes.MoveNext()
                        End While
                    End If


                    oCarga.distanciaPercorrida = tblCIOTMovto.Fields("DistanciaPercorrida")
                    oJSONEnviar.carga = oCarga

                End If

                ' The contractor is always filled and attached to oCarga. oCarga only reaches the
                ' request when the type is 1 or 2 or a destinatario exists, so for type 3 without
                ' a destinatario this block does not change the JSON. CEPs lose their hyphen:
                ' 12345-678 becomes 12345678.
                fEtapa = "Dados Remetente/Contratante"
                oremetente.cpfCnpj = fCommander.TrataMascaraDocumento(tblCIOTMovto.Fields("ContratanteDocumento"))
                oremetente.nome = tblCIOTMovto.Fields("ContratanteNome")
                oEndereco = New NDD_Endereco
                oEndereco.UF = tblCIOTMovto.Fields("ContratanteUF")
                oEndereco.codigoMunicipio = tblCIOTMovto.Fields("ContratanteCidade")
                oEndereco.bairro = tblCIOTMovto.Fields("ContratanteBairro")
                oEndereco.logradouro = tblCIOTMovto.Fields("ContratanteEndereco")
                oEndereco.numero = tblCIOTMovto.Fields("ContratanteNumeroEndereco")
                oEndereco.CEP = Replace(tblCIOTMovto.Fields("ContratanteCEP"), "-", "")
                If tblCIOTMovto.Fields("ContratanteEnderecoComplemento") <> "" Then
                    oEndereco.complemento = tblCIOTMovto.Fields("ContratanteEnderecoComplemento")
                End If
                oremetente.endereco = oEndereco
                oCarga.remetente = oremetente

                'destinatario
                If fCommander.ValNull(tblCIOTMovto.Fields("DestinatarioDocumento"), "") <> "" Then
                    fEtapa = "Dados Destinatario"
                    oDestinatario.cpfCnpj = fCommander.TrataMascaraDocumento(tblCIOTMovto.Fields("DestinatarioDocumento"))
                    oDestinatario.nome = tblCIOTMovto.Fields("DestinatarioNome")
                    oEndereco = New NDD_Endereco
                    oEndereco.UF = tblCIOTMovto.Fields("DestinatarioUF")
                    oEndereco.codigoMunicipio = tblCIOTMovto.Fields("DestinatarioCidade")
                    oEndereco.bairro = tblCIOTMovto.Fields("DestinatarioBairro")
                    oEndereco.logradouro = tblCIOTMovto.Fields("DestinatarioEndereco")
                    oEndereco.numero = tblCIOTMovto.Fields("DestinatarioNumeroEndereco")
                    oEndereco.CEP = Replace(tblCIOTMovto.Fields("DestinatarioCEP"), "-", "")
                    If tblCIOTMovto.Fields("DestinatarioEnderecoComplemento") <> "" Then
                        oEndereco.complemento = tblCIOTMovto.Fields("DestinatarioEnderecoComplemento")
                    End If
                    oDestinatario.endereco = oEndereco

                    oCarga.destinatario = oDestinatario

                    oJSONEnviar.carga = oCarga
                End If

                fEtapa = "Dados Transportadora"
                ' RNTRC is left-padded with zeros to nine characters: 12345 becomes 000012345. A
                ' longer value is kept as is, since PadLeft never shortens.
                oTransp.rntrc = tblCIOTMovto.Fields("ContratadoRNTRC").ToString.PadLeft(9, "0")
                oTransp.cpfCnpj = fCommander.TrataMascaraDocumento(tblCIOTMovto.Fields("ContratadoDocumento"))
                oCadastro = New NDD_Cadastro
                oCadastro.nomeRazao = Left(tblCIOTMovto.Fields("ContratadoNome"), 150)
                ' An empty phone is sent as a fixed ten-digit string, so the field is never blank
                ' in the request.
                If tblCIOTMovto.Fields("ContratadoFone") <> "" Then
                    oCadastro.telefone = tblCIOTMovto.Fields("ContratadoFone")
                Else
                    oCadastro.telefone = "9999999999"
                End If
                ' Maps TipoTransportadora to cadastro.tipo: 0 or 1 give 2, 2 gives 1, 3 gives 3,
                ' and anything else leaves 0. Tipo 1 gets dadosPF below. Tipos 2 and 3 get
                ' constant constitution data and one dadosPJ entry. Tipo 0 gets neither.
                Select Case tblCIOTMovto.Fields("ContratadoTipoTransportadora")
                    Case 0, 1

                        fVeicTracao = 2
                    Case 2
                        fVeicTracao = 1
                    Case 3
                        fVeicTracao = 3
                End Select
                oCadastro.tipo = fVeicTracao
                oCadastro.inscEstadual = Replace(tblCIOTMovto.Fields("ContratadoIE"), "/", "")

                If fVeicTracao = 2 Or fVeicTracao = 3 Then
                    oCadastro.atividadePrincipal = "99"
                    oCadastro.formaConstituicao = "101-5"
                    oCadastro.dataConstituicao = "2008-01-01"
                End If

                oEndereco = New NDD_Endereco
                oEndereco.UF = tblCIOTMovto.Fields("ContratadoUF")
                oEndereco.cidade = tblCIOTMovto.Fields("ContratadoCidade")
                oEndereco.bairro = tblCIOTMovto.Fields("ContratadoBairro")
                oEndereco.logradouro = tblCIOTMovto.Fields("ContratadoEndereco")
                oEndereco.numero = tblCIOTMovto.Fields("ContratadoNumeroEndereco")
                oEndereco.CEP = Replace(tblCIOTMovto.Fields("ContratadoCEP"), "-", "")
                If tblCIOTMovto.Fields("ContratadoEnderecoComplemento") <> "" Then
                    oEndereco.complemento = tblCIOTMovto.Fields("ContratadoEnderecoComplemento")
                End If
                oCadastro.endereco = oEndereco

                ' These personal-data values are literals, not read from the database, and are
                ' identical for every contracted party of tipo 1.
                If fVeicTracao = 1 Then
                    oPF = New NDD_DadosPF
                    oPF.identidade = "111"
                    oPF.nomeMae = "Dranolix"
                    oPF.dataNascimento = "2008-01-01"

                    oCadastro.dadosPF = oPF

                End If

                ' For tipos 2 and 3, one dadosPJ entry built entirely from literals is added. No
                ' database column feeds it.
                If fVeicTracao = 2 Or fVeicTracao = 3 Then
                    oPJ = New NDD_DadosPJ
                    oPJ.cpf = "59181223030"
                    oPJ.identidade = "111"
                    oPJ.nomeCompleto = "Dranolix"
                    oPJ.nomeMae = "Dranolix"
                    oPJ.dataNascimento = "2008-01-01"
                    oPJ.telefone = "9999999999"
                    oEndereco = New NDD_Endereco
                    oEndereco.UF = "RS"
                    oEndereco.cidade = "Dranolix"
                    oEndereco.bairro = "Dranolix"
                    oEndereco.logradouro = "Dranolix"
                    oEndereco.numero = "1"
                    oEndereco.CEP = "95800000"
                    oEndereco.complemento = "Dranolix"
                    oPJ.endereco = oEndereco
                    oCadastro.dadosPJ.Add(oPJ)
                End If

                oTransp.cadastro = oCadastro

                oJSONEnviar.transp = oTransp


                fEtapa = "Dados Veiculos"
                ' Looks up the registered vehicles for up to five plates of the record. Null
                ' plates become comparisons with '', and single quotes in plates are doubled
                ' before being placed in the SQL text. GROUP BY collapses identical rows, so each
                ' vehicle is sent once.
                fSql = "Select Veiculo.Placa, Transportadora.RNTRC, Veiculo.NumeroDeEixos, Veiculo.Modelo, Veiculo.TipoTracao"
                fSql &= " FROM Transportadora"
                fSql &= " LEFT JOIN TransportadoraVeiculo Veiculo ON Veiculo.CodigoTransportadora = Transportadora.Codigo"
                fSql = fSql & " WHERE (Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa1"), ""), "'", "''") & "' 
                                      OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa2"), ""), "'", "''") & "' 
                                      OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa3"), ""), "'", "''") & "' 
                                      OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa4"), ""), "'", "''") & "' 
                                      OR Veiculo.Placa = '" & Replace(fCommander.ValNull(tblCIOTMovto.Fields("Placa5"), ""), "'", "''") & "')"
                fSql &= " GROUP BY Veiculo.Placa, Transportadora.RNTRC, Veiculo.NumeroDeEixos, Veiculo.Modelo, Veiculo.TipoTracao"
                tblVeiculos.Open(fSql, dbCIOT, True, , 10)

                ' More than one matched vehicle marks the operation as a vehicle composition: two
                ' matched plates give True, one or none give False. A plate with no
                ' TransportadoraVeiculo row adds no vehicle.
                If tblVeiculos.RecordCount > 1 Then
                    oJSONEnviar.ide.composicaoVeicular = True
                Else
                    oJSONEnviar.ide.composicaoVeicular = False
                End If

                While Not tblVeiculos.EOF
                    oVeic = New NDD_Veiculos

                    oVeic.placa = tblVeiculos.Fields("Placa")
                    ' A carrier with an empty RNTRC is sent as nine 9s. Otherwise the value is
                    ' zero-padded to nine characters, as for the contracted party.
                    If tblVeiculos.Fields("RNTRC") <> "" Then
                        oVeic.RNTRCTransportador = tblVeiculos.Fields("RNTRC").ToString.PadLeft(9, "0")
                    Else
                        oVeic.RNTRCTransportador = "999999999"
                    End If
                    oVeic.eixos = fCommander.ValNull(tblVeiculos.Fields("NumeroDeEixos"), 0)

                    oVeicCadastro = New NDD_CadastroVeiculo

                    oVeicCadastro.modelo = Replace(tblVeiculos.Fields("Modelo"), "/", "")

                    ' TipoTracao 0 maps to cadastro tipo 1 and 1 maps to 2. A null counts as 0,
                    ' and any other value leaves tipo unset.
                    Select Case fCommander.ValNull(tblVeiculos.Fields("TipoTracao"), 0)
                        Case 0
                            oVeicCadastro.tipo = 1
                        Case 1
                            oVeicCadastro.tipo = 2
                    End Select

                    oVeic.cadastro = oVeicCadastro

                    oJSONEnviar.veiculos.Add(oVeic)

                    tblVeiculos.MoveNext()
                End While

                fEtapa = "Dados Pagamento"
                ' Only the first payment row is read, and only its Valor is sent, as vlrFrete with
                ' tipoRateio 4. The other selected columns and any further rows do not reach the
                ' request. Without payment rows the valores section is left out.
                fSql = "SELECT CIOTPagamentos.TipoPagamento, CIOTPagamentos.InstituicaoBancaria, CIOTPagamentos.Agencia, CIOTPagamentos.Conta, CIOTPagamentos.CartaoPagamento ChavePIX, "
                fSql &= " RecebedorPagamento.Documento CIOTPagamentosRecebedorPagamentoDocumento, 1 Parcelas, CIOTPagamentos.DataDeLiberacao DataVcto, CIOTPagamentos.Valor, CIOTPagamentos.ContaPoupanca, "
                fSql &= " CIOTPagamentos.InformacaoAdicional IdentificadorPIX"
                fSql &= " FROM CIOTPagamentos"
                fSql = fSql & " LEFT JOIN ForCli RecebedorPagamento ON RecebedorPagamento.Codigo = CIOTPagamentos.RecebedorPagamento"
                fSql = fSql & " WHERE CIOTPagamentos.ControleCIOT = " & byControleCIOT
                tblCIOTPagamentos.Open(fSql, dbCIOT, True, , 10)

                If Not tblCIOTPagamentos.EOF Then

                    ' Format "0.00" rounds to two decimals using the current culture's separator,
                    ' e.g. 1500.456 becomes 1500.46.
                    oValores.vlrFrete = Format(tblCIOTPagamentos.Fields("Valor"), "0.00")
                    oValores.tipoRateio = 4

                    oJSONEnviar.valores = oValores
                End If

                fEtapa = "Dados Rota"

                ' The route is sent in the first form whose endpoints differ: municipality codes
                ' first, then CEPs with hyphens removed, then latitude/longitude when both
                ' latitudes are filled. Example: origin and destination in the same municipality
                ' with CEPs 12345-000 and 12345-999 produce a ceps list of 12345000 and 12345999.
                ' With equal codes, equal CEPs and an empty latitude, no rota is sent.
                If tblCIOTMovto.Fields("CodigoMunicipioOrigem") <> tblCIOTMovto.Fields("CodigoMunicipioDestino") Then
                    oRota.municipios = New List(Of NDD_Municipios)

                    Dim oMunicipios As New NDD_Municipios
                    oMunicipios.codigoIbge = tblCIOTMovto.Fields("CodigoMunicipioOrigem")
                    oRota.municipios.Add(oMunicipios)
                    oMunicipios = New NDD_Municipios
                    oMunicipios.codigoIbge = tblCIOTMovto.Fields("CodigoMunicipioDestino")
                    oRota.municipios.Add(oMunicipios)

                    oJSONEnviar.rota = New NDD_Rota

                    oJSONEnviar.rota = oRota

                ElseIf tblCIOTMovto.Fields("CEPOrigem") <> tblCIOTMovto.Fields("CEPDestino") Then
                    oRota.ceps = New List(Of NDD_Ceps)

                    Dim oCeps As New NDD_Ceps
                    oCeps.cep = tblCIOTMovto.Fields("CEPOrigem").ToString.Replace("-", "")
                    oRota.ceps.Add(oCeps)
                    oCeps = New NDD_Ceps
                    oCeps.cep = tblCIOTMovto.Fields("CEPDestino").ToString.Replace("-", "")
                    oRota.ceps.Add(oCeps)

                    oJSONEnviar.rota = New NDD_Rota

                    oJSONEnviar.rota = oRota

                ElseIf tblCIOTMovto.Fields("LatitudeOrigem") <> "" And tblCIOTMovto.Fields("LatitudeDestino") <> "" Then
                    oRota.latLong = New List(Of NDD_LatLong)

                    Dim oLatLong As New NDD_LatLong
                    oLatLong.latitude = tblCIOTMovto.Fields("LatitudeOrigem")
                    oLatLong.longitude = tblCIOTMovto.Fields("LongitudeOrigem")
                    oRota.latLong.Add(oLatLong)
                    oLatLong = New NDD_LatLong
                    oLatLong.latitude = tblCIOTMovto.Fields("LatitudeDestino")
                    oLatLong.longitude = tblCIOTMovto.Fields("LongitudeDestino")
                    oRota.latLong.Add(oLatLong)

                    oJSONEnviar.rota = New NDD_Rota

                    oJSONEnviar.rota = oRota
                End If

                fEtapa = "Gravando JSON envio."
                ' The JSON is serialized once, and this same text is stored, written to file and
                ' transmitted, so all three match.
                Dim JSONEnviar As String = JsonConvert.SerializeObject(oJSONEnviar)

                ' Deletes any earlier CIOT row for this Controle before the insert, so a record
                ' rebuilt after an error does not gain a second row. The later UPDATEs of retJSON,
                ' cancJSON, enceJSON and the amendment columns all find this row by Controle.
                fCommander.Exclusao("CIOT", " WHERE Controle = " & byControleCIOT, dbCIOT, "CTE")

                Dim tblCIOT = New Recordset
                With tblCIOT
                    .Add("", Nothing, 0)
                    .Add("Controle", byControleCIOT, 0)
                    .Add("JSON", JSONEnviar, 2)
                    fCommander.AtribuirDataOperador(tblCIOT)
                    dbCIOT.Execute("INSERT INTO CTE..CIOT " & .Insert)
                End With
                Try
                    ' A failure to write the copy of the last request is ignored, so it never
                    ' blocks transmission.
                    File.WriteAllText(fRepositorio & "UltimoCIOTGerado.txt", JSONEnviar)
                Catch ex As Exception

                End Try


                ' Called only after the CTE..CIOT row exists, because TransmiteCIOT writes retJSON
                ' into that row on success.
                TransmiteCIOT(byTblFilial, byControleCIOT, JSONEnviar)

            End If
        Catch ex As Exception
            fMSG = "Erro GerarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byControleCIOT)
        End Try

    End Sub

    ''' <summary>
    ''' Posts a declaration body with the bearer token and records the outcome. Success moves the
    ''' record to Status 1 with the returned guid as Protocolo, which LeCIOT's second query then
    ''' picks up. A rejection or an HTTP error sets Status 2 through Imprime. A rejection whose
    ''' codigo contains 219 changes nothing, so the record stays at Status 0 and is rebuilt and
    ''' resent on the next pass.
    ''' </summary>
    Public Sub TransmiteCIOT(byTblFilial As Recordset, byControleCIOT As Double, byJson As String)
        Dim fMSG As String
        Dim fEtapa As String = ""
        Dim tblCIOTPagamentos As New Recordset
        Dim tblCIOTMovto As New Recordset
        Dim tblCIOTRemetentes As New Recordset
        Dim fSql As String = ""
        Dim fLinkWebService As String = ""
        Dim ResponseGerarCIOT As New NDD_ResponseGerarCIOT
        Dim fRetorno As List(Of String) = New List(Of String)
        Dim xmlResposta As XmlDocument = New XmlDocument
        Dim ds As New System.Data.DataSet
        Dim tblResultado As New Recordset
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fTipoCIOT As String

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.DeclaracaoOperacaoTransporte, byTblFilial.Fields("Documento"))

            fEtapa = "Gerando Token"
            ' Checked after the link is built and before any request is made.
            If GerarToken(byTblFilial, byControleCIOT) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.POST)
            response = New RestSharp.RestResponse

            ' The body goes out as raw JSON with an explicit charset. LinkWebService has already
            ' replaced {enterpriseId} in the link with the branch document.
            request.AddParameter("application/json; charset=utf-8", byJson, ParameterType.RequestBody)
            request.AddHeader("Authorization", "Bearer " & fToken)
            request.RequestFormat = RestSharp.DataFormat.Json

            response = oClientAPI.Execute(request)

            ResponseGerarCIOT = JsonConvert.DeserializeObject(Of NDD_ResponseGerarCIOT)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byControleCIOT)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                ' sucesso is examined only for HTTP 200. Three writes follow: the status with
                ' Protocolo and DataProtocolo, then an informational message with byErro False so
                ' the status stays 1, then the raw response in retJSON.
                If ResponseGerarCIOT.sucesso Then
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("Status", 1)
                        .Add("Protocolo", ResponseGerarCIOT.guid, 2)
                        .Add("DataProtocolo", Now, 3)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byControleCIOT)
                    End With
                    If Not IsNothing(ResponseGerarCIOT.mensagem) Then
                        Imprime(ResponseGerarCIOT.mensagem, byControleCIOT, False)
                    End If
                    fEtapa = "Gravando JSON retorno"
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byControleCIOT)
                    End With
                Else
                    ' InStr with CompareMethod.Text finds 219 anywhere in codigo, so a codigo of
                    ' 2190 also matches.
                    If InStr(ResponseGerarCIOT.codigo, "219", CompareMethod.Text) > 0 Then
                        'Transmitido anteriormente
                    Else
                        fMSG = ResponseGerarCIOT.mensagem
                        Imprime(fMSG, byControleCIOT)
                    End If
                End If
            Else
                ' For HTTP 400 the erros field of the body becomes the message. Other codes report
                ' StatusDescription and ErrorMessage, which RestSharp fills for transport failures
                ' such as timeouts.
                If response.StatusCode = System.Net.HttpStatusCode.BadRequest Then
                    fMSG = ResponseGerarCIOT.erros
                    Imprime(fMSG, byControleCIOT)
                Else
                    fMSG = "Problema com envio do JSON:  " & response.StatusDescription & " " & response.ErrorMessage
                    Imprime(fMSG, byControleCIOT)
                End If

            End If

        Catch ex As Exception
            fMSG = "Erro TransmiteCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byControleCIOT)
        End Try

    End Sub

    ''' <summary>
    ''' Queries the batch result of a sent declaration by putting its Protocolo into {guid}. HTTP
    ''' 200 with concluido walks retornoLoteOT: a successful item gives Status 4 and stores
    ''' ciotCodVerificador as IdOperacaoTransporte, or Status 5 when the verifier is XXXX, and a
    ''' failed item gives Status 2. HTTP 202 leaves Status 1 for the next pass.
    ''' </summary>
    Public Sub ConsultaCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim fMSG As String
        Dim ResponseConsultaCIOT As New NDD_ResponseConsultaCIOT
        Dim tblResultado As New Recordset
        Dim fLinkWebService As String = ""
        Dim tblResultadoCancel As New Recordset
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.ConsultaOperacaoTransporte, byTblFilial.Fields("Documento"))
            ' String.Replace is case-sensitive, unlike the Strings.Replace used for the enterprise
            ' id. The path templates spell {guid} in lower case, so this replacement matches.
            fLinkWebService = fLinkWebService.Replace("{guid}", byCIOT.Protocolo)

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, byCIOT.Controle) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.GET)
            response = New RestSharp.RestResponse

            request.AddHeader("Authorization", "Bearer " & fToken)

            response = oClientAPI.Execute(request)

            ResponseConsultaCIOT = JsonConvert.DeserializeObject(Of NDD_ResponseConsultaCIOT)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then

                ' With several items in retornoLoteOT, each item rewrites the same MovimentoCIOT
                ' row, so the last item decides the final Status.
                If ResponseConsultaCIOT.concluido = True Then
                    For Each item As NDD_LoteOT In ResponseConsultaCIOT.retornoLoteOT
                        If item.sucesso = True Then
                            With tblResultado
                                .Add("", Nothing, 0)
                                .Add("CIOT", item.ciot)
                                ' The XXXX comparison ignores case under Option Compare Text.
                                ' Status 5 records are later handled by LeResumoCIOT, whose
                                ' summary response with status 0 stores the verifier and sets
                                ' Status 4.
                                If item.ciotCodVerificador <> "XXXX" Then
                                    .Add("Status", 4)
                                    .Add("IdOperacaoTransporte", item.ciotCodVerificador)
                                Else
                                    .Add("Status", 5)
                                End If
                                fCommander.AtribuirDataOperador(tblResultado)
                                dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                            End With
                            ' item.erros is logged and stored with byErro False, so the Status
                            ' just written is not overwritten.
                            fMSG = item.erros
                            Imprime(fMSG, byCIOT.Controle, False)

                            'grava retorno no banco de dados

                            fEtapa = "Gravando JSON retorno"
                            With tblResultado
                                .Add("", Nothing, 0)
                                .Add("retJSON", response.Content, 2)
                                fCommander.AtribuirDataOperador(tblResultado)
                                dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                            End With
                        Else
                            ' Status 2 is written here and written again by the Imprime call
                            ' below, which uses default flags.
                            With tblResultado
                                .Add("", Nothing, 0)
                                .Add("Status", 2)
                                fCommander.AtribuirDataOperador(tblResultado)
                                dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                            End With

                            fMSG = item.erros
                            Imprime(fMSG, byCIOT.Controle)
                        End If
                    Next
                Else
                    'Não Concluido
                    fMSG = "Erro ao consultar CIOT"
                    Imprime(fMSG, byCIOT.Controle)
                End If
            ElseIf response.StatusCode = System.Net.HttpStatusCode.Accepted Then
                'Não Processado e não gerou erro
            Else
                fMSG = "Erro no retorno da consulta CIOT"
                Imprime(fMSG, byCIOT.Controle)
            End If

        Catch ex As Exception
            fMSG = "Erro ConsultaCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle)
        End Try

    End Sub

    ''' <summary>
    ''' Cancellation reader. StatusCancelar 1 records are sent by CancelarCIOT, which moves them to
    ''' 3 on success. StatusCancelar 3 records are then queried in the same pass by
    ''' ConsultaCancelarCIOT, using the Protocolo guid stored by the send.
    ''' </summary>
    Public Sub LeCancelarCIOT(byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim tblCIOT As New Recordset
        Dim fSql As String

        fSql = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.CIOT, MovimentoCIOT.IdOperacaoTransporte, MovimentoCIOT.MotivoCancelar"
        fSql &= " FROM CIOTMovto"
        fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fSql &= " WHERE MovimentoCIOT.StatusCancelar = 1"
        fSql &= " AND CIOTMovto.Layout = 2"
        fSql &= " AND FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOT.Open(fSql, dbCIOT, True, 0, 10)

        While Not tblCIOT.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOT.Fields("Controle")
            byCIOT.CIOT = tblCIOT.Fields("CIOT")
            byCIOT.CodigoVerificador = tblCIOT.Fields("IdOperacaoTransporte")
            byCIOT.MotivoCancelar = tblCIOT.Fields("MotivoCancelar")

            CancelarCIOT(byCIOT, byTblFilial)

            tblCIOT.MoveNext()
        End While

        fSql = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.Protocolo"
        fSql &= " FROM CIOTMovto"
        fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fSql &= " WHERE MovimentoCIOT.StatusCancelar = 3"
        fSql &= " AND CIOTMovto.Layout = 2"
        fSql &= " AND FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOT.Open(fSql, dbCIOT, True, 0, 10)

        While Not tblCIOT.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOT.Fields("Controle")
            byCIOT.Protocolo = tblCIOT.Fields("Protocolo")

            ConsultaCancelarCIOT(byCIOT, byTblFilial)

            tblCIOT.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Sends a cancellation for an issued CIOT using its number, verifier and reason. The request
    ''' JSON is stored in cancJSON before the token is fetched, so it is kept even when the token
    ''' step or the call fails. Outcomes on StatusCancelar: success gives 3 (waiting for the query),
    ''' codigo 222 gives 4, and other rejections, HTTP errors and exceptions give 2.
    ''' </summary>
    Public Sub CancelarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim requestCancelamentoCIOT As New NDD_RequestCancelamentoCIOT
        Dim responseCancelamentoCIOT As New NDD_ResponseCancelamentoCIOT
        Dim tblResultado As New Recordset
        Dim fLinkWebService As String = ""
        Dim JSON As String = ""
        Dim fResponseJSON As String = ""
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.CancelarOperacaoTransporte, byTblFilial.Fields("Documento"))

            fEtapa = "Criando JSON"
            ' The branch document is sent without its mask, the same form LinkWebService puts in
            ' the URL.
            requestCancelamentoCIOT.Cnpj = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))
            requestCancelamentoCIOT.codigoVerificador = byCIOT.CodigoVerificador
            requestCancelamentoCIOT.Ciot = byCIOT.CIOT
            requestCancelamentoCIOT.motivo = byCIOT.MotivoCancelar
            JSON = JsonConvert.SerializeObject(requestCancelamentoCIOT)

            'grava json requisição
            fEtapa = "Gravando JSON envio cancelamento"
            With tblResultado
                .Add("", Nothing, 0)
                .Add("cancJSON", JSON, 2)
                fCommander.AtribuirDataOperador(tblResultado)
                dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
            End With

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, byCIOT.Controle) = False Then
                Exit Sub

            End If

            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.POST)
            response = New RestSharp.RestResponse

            request.AddParameter("application/json; charset=utf-8", JSON, ParameterType.RequestBody)
            request.AddHeader("Authorization", "Bearer " & fToken)
            request.RequestFormat = RestSharp.DataFormat.Json

            response = oClientAPI.Execute(request)

            responseCancelamentoCIOT = JsonConvert.DeserializeObject(Of NDD_ResponseCancelamentoCIOT)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                If responseCancelamentoCIOT.sucesso = True Then
                    fMSG = responseCancelamentoCIOT.mensagem
                    ' byErro True is what writes StatusCancelar here: byCancelar routes the status
                    ' to that column, and byStatusErro 3 replaces the default 2.
                    Imprime(fMSG, byCIOT.Controle, True, True, True, 3)
                    ' The cancel/close query reads MovimentoCIOT.Protocolo: it gets the guid this request returned.
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("Protocolo", responseCancelamentoCIOT.guid, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                    'grava json retorno cancelamento
                    fEtapa = "Gravando JSON retorno cancelamento"
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retCancJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                Else
                    ' codigo 222 is treated as final: StatusCancelar 4 is written directly and the
                    ' query step is skipped.
                    If responseCancelamentoCIOT.codigo = "222" Then
                        fMSG = responseCancelamentoCIOT.mensagem
                        Imprime(fMSG, byCIOT.Controle, True, True, True, 4)
                    Else
                        fMSG = responseCancelamentoCIOT.mensagem
                        Imprime(fMSG, byCIOT.Controle, True, True, True)
                    End If

                End If
            Else
                ' byStatusErro 0 means the default 2 is written to StatusCancelar.
                fMSG = "Erro no retorno de cancelamento do CIOT"
                Imprime(fMSG, byCIOT.Controle, True, True, True, 0)
            End If


        Catch ex As Exception
            fMSG = "Erro CancelarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle, True, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the cancellation batch identified by the Protocolo guid. Success sets StatusCancelar
    ''' 4 and stores the body in retCancJSON. A negative answer, any code other than 200 or an
    ''' exception sets StatusCancelar 2 through Imprime with byCancelar True. Unlike in
    ''' ConsultaCIOT, HTTP 202 takes the same path as any other code other than 200.
    ''' </summary>
    Public Sub ConsultaCancelarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim ResponseConsultas As New NDD_ResponseConsultas
        Dim tblResultado As New Recordset
        Dim fLinkWebService As String = ""
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.ConsultarCancelarOperacaoTransporte, byTblFilial.Fields("Documento"))
            fLinkWebService = fLinkWebService.Replace("{guid}", byCIOT.Protocolo)

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, byCIOT.Controle) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.GET)
            response = New RestSharp.RestResponse

            request.AddHeader("Authorization", "Bearer " & fToken)

            response = oClientAPI.Execute(request)

            ResponseConsultas = JsonConvert.DeserializeObject(Of NDD_ResponseConsultas)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                ' The erros text of a successful answer is still stored, but with byErro False, so
                ' the status is left alone.
                If ResponseConsultas.sucesso Then
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("StatusCancelar", 4)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                    fMSG = ResponseConsultas.erros
                    Imprime(fMSG, byCIOT.Controle, False)

                    'grava retorno no banco de dados

                    fEtapa = "Gravando JSON retorno"
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retCancJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With
                Else
                    fMSG = ResponseConsultas.erros
                    Imprime(fMSG, byCIOT.Controle, True, True, True)
                End If
            Else
                fMSG = "Erro ao consutar CIOT"
                Imprime(fMSG, byCIOT.Controle, True, True, True)
            End If

        Catch ex As Exception
            fMSG = "Erro ConsultaCancelarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle, True, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' Closing reader with the same two-step shape as the cancellation reader. StatusEncerrar 1
    ''' records are sent by EncerrarCIOT and reach 3 on success. StatusEncerrar 3 records are then
    ''' queried by ConsultaEncerrarCIOT with the stored Protocolo.
    ''' </summary>
    Public Sub LeEncerrar(byTblFilial As Recordset)
        Dim tblCIOTMovto As New Recordset
        Dim fSql As String

        fSql = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.CIOT, MovimentoCIOT.IdOperacaoTransporte"
        fSql &= " FROM CIOTMovto"
        fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fSql &= " WHERE MovimentoCIOT.StatusEncerrar = 1"
        fSql &= " AND CIOTMovto.Layout = 2"
        fSql &= " AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fSql, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOTMovto.Fields("Controle")
            byCIOT.CIOT = tblCIOTMovto.Fields("CIOT")
            byCIOT.CodigoVerificador = tblCIOTMovto.Fields("IdOperacaoTransporte")

            EncerrarCIOT(byCIOT, byTblFilial)

            tblCIOTMovto.MoveNext()
        End While

        fSql = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.Protocolo"
        fSql &= " FROM CIOTMovto"
        fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fSql &= " WHERE MovimentoCIOT.StatusEncerrar = 3"
        fSql &= " AND CIOTMovto.Layout = 2"
        fSql &= " AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fSql, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOTMovto.Fields("Controle")
            byCIOT.Protocolo = tblCIOTMovto.Fields("Protocolo")

            ConsultaEncerrarCIOT(byCIOT, byTblFilial)

            tblCIOTMovto.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Sends the closing request for an issued CIOT. Besides the CIOT number and verifier, the
    ''' request gets the trip type and, for type 1 only, the total cargo weight. The request JSON is
    ''' saved in enceJSON before the token step. StatusEncerrar becomes 3 on success and 2 on
    ''' rejection, HTTP error or exception.
    ''' </summary>
    Public Sub EncerrarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim tblResultado As New Recordset
        Dim fSql As String = ""
        Dim fLinkWebService As String = ""
        Dim fTipoViagem As String
        Dim fTipoCIOT As Integer
        Dim oJSONEnviar As New NDD_RequestEncerramentoCIOT
        Dim ResponseConsultaEncerramentoCIOT As New NDD_ResponseConsultaEncerramentoCIOT
        Dim tblViagens As New Recordset
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fViagensTotal As Long
        Dim fMSG As String

        Try
            fEtapa = "Select"
            fSql = "SELECT MovimentoCIOT.Protocolo, CIOTMovto.TipoViagem, CidadeOrigem.CodigoMunicipioFOL CidadeOrigem, CIOTMovto.CEPOrigem, CidadeDestino.CodigoMunicipioFOL CidadeDestino, CIOTMovto.CEPDestino, CIOTMovto.PesoCarga,"
            fSql &= " CIOTMovto.DistanciaPercorrida, CIOTMovto.QtdViagens"
            fSql &= " FROM CIOTMovto"
            fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
            fSql &= " LEFT JOIN Cidade CidadeOrigem ON CidadeOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
            fSql &= " LEFT JOIN Cidade CidadeDestino ON CidadeDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"
            fSql &= " WHERE MovimentoCIOT.Controle = " & byCIOT.Controle
            tblViagens.Open(fSql, dbCIOT, True, 0, 10)
            ' Without a trip row the request cannot be built. Imprime is called with default flags
            ' here, so the message and status 2 go to the main Status column.
            If tblViagens.EOF Then
                fMSG = "Não foram encontrado dados suficientes para encerrar CIOT."
                Imprime(fMSG, byCIOT.Controle)
                Exit Sub
            End If

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.EncerrarOperacaoTransporte, byTblFilial.Fields("Documento"))

            fEtapa = "Criando JSON"
            oJSONEnviar.Cnpj = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))
            oJSONEnviar.Ciot = byCIOT.CIOT
            oJSONEnviar.CiotCodVerificador = byCIOT.CodigoVerificador


            ' Same TipoViagem mapping as in GerarCIOT. An unknown value leaves fTipoCIOT at 0.
            fTipoViagem = Trim(tblViagens.Fields("TipoViagem"))
            Select Case fTipoViagem
                Case "Carga Lotação"
                    fTipoCIOT = 1
                Case "Carga Fracionada"
                    fTipoCIOT = 2
                Case "TAC Agregado"
                    fTipoCIOT = 3
            End Select

            oJSONEnviar.tipoCiot = fTipoCIOT

            ' Format uses the culture's decimal separator, and CPonto swaps a comma for a dot:
            ' 1234.5 formats as 1234,50 on a comma culture and is sent as 1234.50.
            If fTipoCIOT = 1 Then
                oJSONEnviar.DadosCarga.PesoTotalCarga = CPonto(Format(tblViagens.Fields("PesoCarga"), "0.00"))
            End If

            Dim JSON As String = JsonConvert.SerializeObject(oJSONEnviar)

            fEtapa = "Gravando JSON envio encerramento"
            With tblResultado
                .Add("", Nothing, 0)
                .Add("enceJSON", JSON, 2)
                fCommander.AtribuirDataOperador(tblResultado)
                dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
            End With

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, byCIOT.Controle) = False Then
                Exit Sub
            End If


            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.POST)
            response = New RestSharp.RestResponse

            request.AddParameter("application/json; charset=utf-8", JSON, ParameterType.RequestBody)
            request.AddHeader("Authorization", "Bearer " & fToken)
            request.RequestFormat = RestSharp.DataFormat.Json

            response = oClientAPI.Execute(request)

            ResponseConsultaEncerramentoCIOT = JsonConvert.DeserializeObject(Of NDD_ResponseConsultaEncerramentoCIOT)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                If ResponseConsultaEncerramentoCIOT.sucesso = True Then
                    fMSG = ResponseConsultaEncerramentoCIOT.mensagem
                    ' byErro True with byEncerrar and byStatusEncerrar 3 writes StatusEncerrar 3.
                    ' byCancelar False keeps StatusCancelar out of it.
                    Imprime(fMSG, byCIOT.Controle, True, True, False, 0, True, 3)
                    ' The cancel/close query reads MovimentoCIOT.Protocolo: it gets the guid this request returned.
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("Protocolo", ResponseConsultaEncerramentoCIOT.guid, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                    'grava json retorno encerramento
                    fEtapa = "Gravando JSON retorno encerramento"
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retEnceJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                Else
                    fMSG = ResponseConsultaEncerramentoCIOT.mensagem
                    Imprime(fMSG, byCIOT.Controle, True, True, False, 0, True)
                End If
            Else
                fMSG = "Erro ao encerrar CIOT"
                ' The 2 is passed as byStatusErro, which the encerrar branch of Imprime does not
                ' read. StatusEncerrar still becomes 2 through that branch's own default.
                Imprime(fMSG, byCIOT.Controle, True, True, False, 2, True)
            End If

        Catch ex As Exception
            fMSG = "Erro EncerrarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle, True, True, False, 0, True)

        End Try
    End Sub

    ''' <summary>
    ''' Checks the closing batch by its Protocolo guid. Success sets StatusEncerrar 4 and stores
    ''' retEnceJSON. Other outcomes set StatusEncerrar 2 through Imprime with byEncerrar True and
    ''' byStatusEncerrar 2.
    ''' </summary>
    Public Sub ConsultaEncerrarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim tblResultado As New Recordset
        Dim fLinkWebService As String = ""
        Dim ResponseConsultas As New NDD_ResponseConsultas
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.ConsultaEncerrarOperacaoTransporte, byTblFilial.Fields("Documento"))
            fLinkWebService = fLinkWebService.Replace("{guid}", byCIOT.Protocolo)

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, byCIOT.Controle) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"

            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.GET)
            response = New RestSharp.RestResponse

            request.AddHeader("Authorization", "Bearer " & fToken)

            response = oClientAPI.Execute(request)

            ResponseConsultas = JsonConvert.DeserializeObject(Of NDD_ResponseConsultas)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                If ResponseConsultas.sucesso Then
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("StatusEncerrar", 4)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                    fMSG = ResponseConsultas.erros
                    Imprime(fMSG, byCIOT.Controle, False)

                    'grava retorno no banco de dados

                    fEtapa = "Gravando JSON retorno"

                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retEnceJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With
                Else
                    fMSG = ResponseConsultas.erros
                    Imprime(fMSG, byCIOT.Controle, True, True, False, 0, True, 2)
                End If
            Else
                fMSG = "Erro na consulta de encerrar CIOT"
                Imprime(fMSG, byCIOT.Controle, True, True, False, 0, True, 2)
            End If


        Catch ex As Exception
            fMSG = "Erro ConsultaEncerrarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle, True, True, False, 0, True, 2)
        End Try

    End Sub

    ''' <summary>
    ''' Amendment reader. Unlike the other readers it filters on CIOTMovto.Filial, and it works on
    ''' MovimentoCIOTRetificar rows: Status 0 or 1 are sent by AlterarCIOT, and Status 5 are queried
    ''' by ConsultaAlterarCIOT. byCIOT.Controle here is the amendment's own key, and ControleCIOT is
    ''' the MovimentoCIOT key being amended.
    ''' </summary>
    Public Sub LeAlterar(byTblFilial As Recordset)
        Dim tblCIOTMovto As New Recordset
        Dim fSql As String

        fSql = "SELECT MovimentoCIOTRetificar.Controle"
        fSql &= " FROM CIOTMovto"
        fSql &= " INNER JOIN MovimentoCIOTRetificar ON MovimentoCIOTRetificar.ControleCIOT = CIOTMovto.Controle"
        fSql &= " WHERE (MovimentoCIOTRetificar.Status = 0 OR MovimentoCIOTRetificar.Status = 1)"
        fSql &= " AND CIOTMovto.Layout = 2"
        fSql &= " AND CIOTMovto.Filial = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fSql, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOTMovto.Fields("Controle")

            AlterarCIOT(byCIOT, byTblFilial)

            tblCIOTMovto.MoveNext()
        End While

        fSql = "SELECT MovimentoCIOTRetificar.Controle, MovimentoCIOTRetificar.ProtocoloRetificacao, MovimentoCIOTRetificar.ControleCIOT"
        fSql &= " FROM CIOTMovto"
        fSql &= " INNER JOIN MovimentoCIOTRetificar ON MovimentoCIOTRetificar.ControleCIOT = CIOTMovto.Controle"
        fSql &= " WHERE MovimentoCIOTRetificar.Status = 5"
        fSql &= " AND CIOTMovto.Layout = 2"
        fSql &= " AND CIOTMovto.Filial = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fSql, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOTMovto.Fields("Controle")
            byCIOT.Protocolo = tblCIOTMovto.Fields("ProtocoloRetificacao")
            byCIOT.ControleCIOT = tblCIOTMovto.Fields("ControleCIOT")

            ConsultaAlterarCIOT(byCIOT, byTblFilial)

            tblCIOTMovto.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Sends an amendment built from the MovimentoCIOTRetificar row: the freight value and cargo
    ''' data, plus the end date and origin/destination for TAC Agregado. Two keys are in play.
    ''' byCIOT.Controle addresses the amendment row for status and messages (byRetificar True). The
    ''' MovimentoCIOT Controle read below addresses the CTE..CIOT row that holds the JSON. Success
    ''' sets amendment Status 5 with ProtocoloRetificacao, and any failure sets Status 2.
    ''' </summary>
    Public Sub AlterarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim JSON As String = ""
        Dim requestRetificarCIOT As New NDD_RequestAlterarCIOT
        Dim ResponseGerarCIOT As New NDD_ResponseGerarCIOT
        Dim tblResultado As New Recordset
        Dim tblCIOT As New Recordset
        Dim fSql As String = ""
        Dim fLinkWebService As String = ""
        Dim fResponseJSON As String = ""
        Dim OrigemDestino As New NDD_OrigemDestino
        Dim oOrigem As New NDD_Origem
        Dim oDestino As New NDD_Destino
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String

        Try

            fEtapa = "Select"
            ' MovimentoCIOTRetificar supplies the new values. MovimentoCIOT supplies the CIOT
            ' number and verifier being amended.
            fSql = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.CIOT, MovimentoCIOT.Protocolo, CIOTMovto.TipoViagem, MovimentoCIOT.IdOperacaoTransporte, MovimentoCIOTRetificar.ValorFrete, MovimentoCIOTRetificar.DataFimViagem, CidadeOrigem.CodigoMunicipioFOL CidadeOrigem,"
            fSql &= " MovimentoCIOTRetificar.CEPOrigem, CidadeDestino.CodigoMunicipioFOL CidadeDestino, MovimentoCIOTRetificar.CEPDestino, MovimentoCIOTRetificar.CodigoNCMNaturezaCarga, MovimentoCIOTRetificar.PesoCarga,"
            fSql &= " MovimentoCIOTRetificar.TipoCargaANTT "
            fSql &= " FROM CIOTMovto"
            fSql &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
            fSql &= " INNER JOIN MovimentoCIOTRetificar ON MovimentoCIOTRetificar.ControleCIOT = MovimentoCIOT.Controle"
            fSql = fSql & " LEFT JOIN Cidade CidadeOrigem ON CidadeOrigem.Codigo = MovimentoCIOTRetificar.CodigoMunicipioOrigem"
            fSql = fSql & " LEFT JOIN Cidade CidadeDestino ON CidadeDestino.Codigo = MovimentoCIOTRetificar.CodigoMunicipioDestino"
            fSql &= " WHERE MovimentoCIOTRetificar.Controle = " & byCIOT.Controle
            tblCIOT.Open(fSql, dbCIOT, True, 0, 10)

            ' byStatusErro 2 and byRetificar True put the message on the amendment row and set its
            ' Status to 2.
            If tblCIOT.EOF Then
                fMSG = "Não foram encontrado dados suficientes para retificar CIOT."
                Imprime(fMSG, byCIOT.Controle, True, True, False, 2, False, 0, True)
                Exit Sub
            End If

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.RetificarOperacaoTransporte, byTblFilial.Fields("Documento"))

            fEtapa = "Montando JSON"
            'envia json
            requestRetificarCIOT.cnpj = fCommander.TrataMascaraDocumento(byTblFilial.Fields("Documento"))

            'campos obrigatórios
            requestRetificarCIOT.numeroCiot = tblCIOT.Fields("CIOT")
            ' The verifier is zero-padded to four characters: 12 becomes 0012.
            requestRetificarCIOT.codigoVerificadorCiot = tblCIOT.Fields("IdOperacaoTransporte").ToString.PadLeft(4, "0")
            requestRetificarCIOT.motivo = "CORRECAO DE DADOS"
            requestRetificarCIOT.ValorFrete = CPonto(Format(tblCIOT.Fields("ValorFrete"), "0.00"))

            ' A plain = comparison that ignores case but not surrounding spaces, unlike the
            ' trimmed Select Case in GerarCIOT and EncerrarCIOT.
            If tblCIOT.Fields("TipoViagem") = "TAC Agregado" Then
                requestRetificarCIOT.DataFimViagem = tblCIOT.Fields("DataFimViagem")
                oOrigem = New NDD_Origem
                oOrigem.CodigoMunicipioOrigem = tblCIOT.Fields("CidadeOrigem")
                oOrigem.CepOrigem = tblCIOT.Fields("CEPOrigem")
                OrigemDestino.Origem = oOrigem
                oDestino = New NDD_Destino
                oDestino.CodigoMunicipioDestino = tblCIOT.Fields("CidadeDestino")
                oDestino.CepDestino = tblCIOT.Fields("CEPDestino")
                OrigemDestino.Destino = oDestino
                requestRetificarCIOT.OrigemDestino.Add(OrigemDestino)
            End If

            requestRetificarCIOT.DadosCarga.codigoSH = tblCIOT.Fields("CodigoNCMNaturezaCarga")
            requestRetificarCIOT.DadosCarga.PesoCarga = CPonto(Format(tblCIOT.Fields("PesoCarga"), "0.00"))
            requestRetificarCIOT.DadosCarga.CodigoTipoCarga = tblCIOT.Fields("TipoCargaANTT")

            JSON = JsonConvert.SerializeObject(requestRetificarCIOT)

            fEtapa = "Gravando JSON envio retificar"
            'grava json requisição
            With tblResultado
                .Add("", Nothing, 0)
                .Add("retificJSON", JSON, 2)
                fCommander.AtribuirDataOperador(tblResultado)
                ' Uses the MovimentoCIOT Controle, so it updates the same CTE..CIOT row that
                ' GerarCIOT created.
                dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & tblCIOT.Fields("Controle"))
            End With

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, 0) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.POST)
            response = New RestSharp.RestResponse

            request.AddParameter("application/json; charset=utf-8", JSON, ParameterType.RequestBody)
            request.AddHeader("Authorization", "Bearer " & fToken)
            request.RequestFormat = RestSharp.DataFormat.Json

            response = oClientAPI.Execute(request)

            ResponseGerarCIOT = JsonConvert.DeserializeObject(Of NDD_ResponseGerarCIOT)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle, True, True, False, 2, False, 0, True)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                ' Status 5 is the value LeAlterar's second query selects, so the amendment is
                ' queried later in the same pass.
                If ResponseGerarCIOT.sucesso Then
                    'atualiza status
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("Status", 5)
                        .Add("ProtocoloRetificacao", ResponseGerarCIOT.guid, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                    If Not IsNothing(ResponseGerarCIOT.mensagem) Then
                        fMSG = "Retificar: " & ResponseGerarCIOT.mensagem
                        ' byErro False stores the message on the amendment row without overwriting
                        ' the Status 5 just set.
                        Imprime(fMSG, byCIOT.Controle, False, True, False, 0, False, 0, True)
                    End If

                    'grava retorno no banco de dados
                    fEtapa = "Gravando JSON retorno retificar"
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retRetificJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & tblCIOT.Fields("Controle"))
                    End With
                Else
                    fMSG = ResponseGerarCIOT.erros
                    Imprime(fMSG, byCIOT.Controle, True, True, False, 2, False, 0, True)
                End If
            Else
                fMSG = "Erro ao retificar CIOT: " & ResponseGerarCIOT.mensagem
                Imprime(fMSG, byCIOT.Controle, True, True, False, 2, False, 0, True)

            End If

        Catch ex As Exception
            fMSG = "Erro EncerrarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle, True, True, False, 2, False, 0, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks an amendment by its ProtocoloRetificacao. On success the amendment row gets Status 3
    ''' and its verifier, the amended MovimentoCIOT row gets the returned CIOT number, and the
    ''' response goes into retRetificJSON of that record's CTE..CIOT row. A negative answer, an HTTP
    ''' error or an exception sets the amendment Status to 2.
    ''' </summary>
    Public Sub ConsultaAlterarCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim tblResultado As New Recordset
        Dim fLinkWebService As String = ""
        Dim ResponseConsultas As New NDD_ResponseConsultas
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.ConsultaRetificarOperacaoTransporte, byTblFilial.Fields("Documento"))
            fLinkWebService = fLinkWebService.Replace("{guid}", byCIOT.Protocolo)

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, 0) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"

            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.GET)
            response = New RestSharp.RestResponse

            request.AddHeader("Authorization", "Bearer " & fToken)

            response = oClientAPI.Execute(request)

            ResponseConsultas = JsonConvert.DeserializeObject(Of NDD_ResponseConsultas)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                ' Two different rows are written: MovimentoCIOTRetificar by byCIOT.Controle, and
                ' MovimentoCIOT and CTE..CIOT by byCIOT.ControleCIOT. Swapping the two keys would
                ' update unrelated records.
                If ResponseConsultas.sucesso Then

                    'atualiza status
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("Status", 3)
                        .Add("IdRetificacaoOperacaoTransporte", ResponseConsultas.ciotCodVerificador)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & .Update & " WHERE Controle = " & byCIOT.Controle)
                    End With

                    'atualiza numero do CIOT
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("CIOT", ResponseConsultas.numero)

                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.ControleCIOT)
                    End With

                    fMSG = "Retificação aprovada"
                    Imprime(fMSG, byCIOT.Controle, False, True, False, 0, False, 0, True)

                    'grava retorno no banco de dados
                    fEtapa = "Gravando JSON retorno"
                    With tblResultado
                        .Add("", Nothing, 0)
                        .Add("retRetificJSON", response.Content, 2)
                        fCommander.AtribuirDataOperador(tblResultado)
                        dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.ControleCIOT)
                    End With
                Else
                    fMSG = ResponseConsultas.erros
                    Imprime(fMSG, byCIOT.Controle, True, True, False, 0, False, 0, True)
                End If
            Else
                fMSG = "Erro ao alterar CIOT"
                Imprime(fMSG, byCIOT.Controle, True, True, False, 0, False, 0, True)
            End If

        Catch ex As Exception
            fMSG = "Erro ConsultaAlterarCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle, True, True, False, 0, False, 2, True)
        End Try
    End Sub

    ''' <summary>
    ''' Throttled summary step. A counter per branch Codigo lets the body run only on every 15th
    ''' pass for that branch: passes 1 to 14 return at once, and pass 15 runs and resets the
    ''' counter. It picks records left at 5 in Status, StatusCancelar or StatusEncerrar and hands
    ''' them to ResumoCIOT.
    ''' </summary>
    Public Sub LeResumoCIOT(byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim tblCIOTMovto As New Recordset

        ' Static in an instance method keeps one array per CIOT_NDD instance, surviving across
        ' calls. It is indexed directly by branch Codigo, so valid codes run from 0 to 10000.
        Static fProcessado(10000) As Long

        fProcessado(byTblFilial.Fields("Codigo")) = fProcessado(byTblFilial.Fields("Codigo")) + 1
        If fProcessado(byTblFilial.Fields("Codigo")) <> 15 Then
            Exit Sub
        End If
        fProcessado(byTblFilial.Fields("Codigo")) = 0

        fEtapa = "SELECT MovimentoCIOT.Controle, MovimentoCIOT.CodigoCIOT, MovimentoCIOT.CIOT, MovimentoCIOT.Tentativa"
        fEtapa &= " FROM CIOTMovto"
        fEtapa &= " INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        fEtapa &= " WHERE (MovimentoCIOT.Status = 5 OR MovimentoCIOT.StatusCancelar = 5 OR MovimentoCIOT.StatusEncerrar = 5)"
        fEtapa &= " AND CIOTMovto.Layout = 2"
        fEtapa &= " AND FilialCIOT = " & byTblFilial.Fields("Codigo")
        tblCIOTMovto.Open(fEtapa, dbCIOT, True, 0, 10)

        While Not tblCIOTMovto.EOF
            Dim byCIOT As New CIOT
            byCIOT.Controle = tblCIOTMovto.Fields("Controle")
            byCIOT.CIOT = tblCIOTMovto.Fields("CIOT")
            byCIOT.Tentativa = tblCIOTMovto.Fields("Tentativa")
            byCIOT.CodigoCIOT = tblCIOTMovto.Fields("CodigoCIOT")
            ResumoCIOT(byCIOT, byTblFilial)

            tblCIOTMovto.MoveNext()
        End While


    End Sub

    ''' <summary>
    ''' Asks for the current summary of one CIOT: by number when CIOT is filled, otherwise by
    ''' CodigoCIOT with serie 1. The returned status picks the update: 0 sets Status 4 with number
    ''' and verifier, 1 sets StatusEncerrar 4, 2 sets StatusCancelar 4, and 7 increments Tentativa.
    ''' Any other status changes nothing, so the record is asked again 15 passes later.
    ''' </summary>
    Public Sub ResumoCIOT(byCIOT As CIOT, byTblFilial As Recordset)
        Dim fEtapa As String = ""
        Dim requestResumoCIOT As New NDD_RequestResumoCIOT
        Dim ResponseResumoCIOT As New NDD_ResponseResumoCIOT
        Dim tblResultado As New Recordset
        Dim fLinkWebService As String = ""
        Dim tblCIOT As New Recordset
        Dim fJSON As String = ""
        Dim request As RestSharp.RestRequest
        Dim response As RestSharp.RestResponse
        Dim fMSG As String
        Dim fStatus As String

        Try

            fEtapa = "Obtendo link"
            LinkWebService(byTblFilial.Fields("AmbienteCIOT"), fLinkWebService, TipoOperacao.ResumoOperacaoTransporte, byTblFilial.Fields("Documento"))

            fEtapa = "Montando JSON"
            ' An empty CIOT selects the numero/serie form of the request.
            If byCIOT.CIOT <> "" Then
                requestResumoCIOT.ciot = byCIOT.CIOT
            Else
                requestResumoCIOT.numero = byCIOT.CodigoCIOT
                requestResumoCIOT.serie = "1"
            End If

            fJSON = JsonConvert.SerializeObject(requestResumoCIOT)

            fEtapa = "Gerando Token"
            If GerarToken(byTblFilial, byCIOT.Controle) = False Then
                Exit Sub
            End If

            fEtapa = "Envio/Retorno"
            Dim oClientAPI As New RestClient(fLinkWebService)
            oClientAPI.UserAgent = fUserAgent
            request = New RestSharp.RestRequest(Method.POST)
            response = New RestSharp.RestResponse

            request.AddParameter("application/json; charset=utf-8", fJSON, ParameterType.RequestBody)
            request.AddHeader("Authorization", "Bearer " & fToken)

            response = oClientAPI.Execute(request)

            ResponseResumoCIOT = JsonConvert.DeserializeObject(Of NDD_ResponseResumoCIOT)(response.Content)

            If IsNothing(response) Then
                fMSG = "Problema ao conectar com servidor NDD. Retorno esta vazio."
                Imprime(fMSG, byCIOT.Controle)
            ElseIf response.StatusCode = System.Net.HttpStatusCode.OK Then
                ' The response status, not the column that held 5, selects which column is
                ' written.
                Select Case ResponseResumoCIOT.status
                    Case 0 'Autorizado uso
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("Status", 4)
                            .Add("CIOT", ResponseResumoCIOT.ciot, 1)
                            .Add("IdOperacaoTransporte", ResponseResumoCIOT.codigoVerificadorCiot, 1)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With
                        fMSG = "CIOT Aprovado"
                        Imprime(fMSG, byCIOT.Controle, False)

                        'grava retorno no banco de dados
                        fEtapa = "Gravando JSON retorno aprovado"
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("retJSON", response.Content, 2)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With

                    Case 1  'encerramento
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("StatusEncerrar", 4)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With
                        fMSG = "CIOT Encerrado"
                        Imprime(fMSG, byCIOT.Controle, False)

                        'grava retorno no banco de dados
                        fEtapa = "Gravando JSON retorno encerramento"
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("retEnceJSON", response.Content, 2)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With


                    Case 2 'cancelamento
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("StatusCancelar", 4)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With

                        fMSG = "CIOT Cancelado"
                        Imprime(fMSG, byCIOT.Controle, False)
                        'grava retorno no banco de dados
                        fEtapa = "Gravando JSON retorno cancelamento"
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("retCancJSON", response.Content, 2)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE CTE..CIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With


                    ' Tentativa is a string that VB converts for the addition, so "3" is stored as
                    ' 4. The record keeps its value 5 and is summarized again on a later 15th
                    ' pass.
                    Case 7  'contingencia
                        With tblResultado
                            .Add("", Nothing, 0)
                            .Add("Tentativa", byCIOT.Tentativa + 1)
                            fCommander.AtribuirDataOperador(tblResultado)
                            dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byCIOT.Controle)
                        End With

                        fMSG = "CIOT em contingência, será consultado novamente."
                        Imprime(fMSG, byCIOT.Controle, False)

                End Select
            Else
                fMSG = "Erro ao receber resumo do CIOT"
                Imprime(fMSG, byCIOT.Controle)
            End If

        Catch ex As Exception
            fMSG = "Erro ResumoCIOT - " & fEtapa & ": " & ex.Message
            Imprime(fMSG, byCIOT.Controle)
        End Try

    End Sub

    ''' <summary>
    ''' Collects every message: it appends a timestamped line to the daily log file, then, when
    ''' byGravar is True, prepends the message to the record's stored text and may set a status.
    ''' With byRetificar the target is MovimentoCIOTRetificar's Mensagem and Status. Otherwise it is
    ''' MovimentoCIOT.MensagemErro, and when byErro is True one status column is chosen:
    ''' StatusEncerrar, StatusCancelar or Status, in that priority.
    ''' </summary>
    Public Sub Imprime(ByRef byMSG As String, byControle As Double, Optional byErro As Boolean = True, Optional byGravar As Boolean = True, Optional byCancelar As Boolean = False, Optional byStatusErro As Byte = 0, Optional byEncerrar As Boolean = False, Optional byStatusEncerrar As Byte = 0, Optional byRetificar As Boolean = False)
        Dim tblMovimento As New Recordset
        Dim tblSomaMensagem As New Recordset

        ' File errors are swallowed, so a locked or missing log folder does not stop the database
        ' update below. File number 9 is closed first in case an earlier call left it open.
        On Error Resume Next
        FileClose(9)
        FileOpen(9, fCommander.Caminho & "\log\CIOT_NDD " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        On Error GoTo 0

        ' Each stored entry is the timestamp, the new text and a blank line, placed before the
        ' earlier text, so the newest message comes first. Only the new text has its single quotes
        ' doubled.
        If byGravar Then
            If byRetificar Then
                tblMovimento.Open("SELECT Mensagem FROM MovimentoCIOTRetificar WHERE Controle = " & byControle, dbCIOT, True, 0, 10)
                While Not tblMovimento.EOF
                    With tblSomaMensagem
                        .Add("", Nothing, 0)
                        .Add("Mensagem", FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & tblMovimento.Fields("Mensagem"), 2)
                        If byErro Then
                            ' byStatusErro 0 means Status 2. AlterarCIOT passes 2 and
                            ' ConsultaAlterarCIOT passes 0, and both end at Status 2.
                            If byStatusErro > 0 Then
                                .Add("Status", byStatusErro, 0)
                            Else
                                .Add("Status", 2, 0)
                            End If
                        End If
                        fCommander.AtribuirDataOperador(tblSomaMensagem)
                        dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & .Update & " WHERE Controle = " & byControle)
                    End With
                    tblMovimento.MoveNext()
                End While


            Else
                tblMovimento.Open("SELECT MensagemErro, Controle FROM MovimentoCIOT WHERE Controle = " & byControle, dbCIOT, True, 0, 10)
                While Not tblMovimento.EOF
                    With tblSomaMensagem
                        .Add("", Nothing, 0)
                        .Add("MensagemErro", FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & tblMovimento.Fields("MensagemErro"), 2)

                        ' Worked examples: Imprime(msg, c, True, True, False, 0, True, 3) writes
                        ' StatusEncerrar 3; Imprime(msg, c, True, True, True) writes
                        ' StatusCancelar 2; Imprime(msg, c, False) writes only the message.
                        ' byEncerrar wins over byCancelar when both are True.
                        If byErro Then
                            If byEncerrar Then
                                If byStatusEncerrar > 0 Then
                                    .Add("StatusEncerrar", byStatusEncerrar, 0)
                                Else
                                    .Add("StatusEncerrar", 2, 0)
                                End If
                            ElseIf byCancelar Then
                                If byStatusErro > 0 Then
                                    .Add("StatusCancelar", byStatusErro, 0)
                                Else
                                    .Add("StatusCancelar", 2, 0)
                                End If
                            Else
                                If byStatusErro > 0 Then
                                    .Add("Status", byStatusErro, 0)
                                Else
                                    .Add("Status", 2, 0)
                                End If
                            End If
                        End If

                        fCommander.AtribuirDataOperador(tblSomaMensagem)
                        dbCIOT.Execute("UPDATE MovimentoCIOT " & .Update & " WHERE Controle = " & byControle)
                    End With
                    tblMovimento.MoveNext()
                End While
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds the endpoint URL in three steps. AmbienteCIOT chooses the base host: 1 picks the
    ''' first, any other value the second. A path is appended per operation. The branch document,
    ''' with its mask removed, then replaces {enterpriseId}. The {guid} placeholder of the query
    ''' paths is left for the caller to fill.
    ''' </summary>
    Private Sub LinkWebService(byAmbiente As Integer, ByRef RetornoLink As String, byTipoOperacao As TipoOperacao, byFilialDocumento As String)
        If byAmbiente = 1 Then
            RetornoLink = "https://integra-api.nddcargo.com.br"
        Else
            RetornoLink = "https://integra-api-hmg.nddcargo.com.br"
        End If

        Select Case byTipoOperacao
            Case TipoOperacao.GerarToken
                RetornoLink += "/auth/token"
            Case TipoOperacao.DeclaracaoOperacaoTransporte '	::	VERBO POST				(EMISSÃO DO CIOT)
                RetornoLink += "/frete/lote/operacaoTransporte/{enterpriseID}"
            Case TipoOperacao.ConsultaOperacaoTransporte '	::	VERBO GET
                RetornoLink += "/frete/lote/operacaoTransporte/{enterpriseId}/{guid}"
            Case TipoOperacao.CancelarOperacaoTransporte '	::	VERBO POST
                RetornoLink += "/frete/lote/operacaoTransporte/cancelar/{enterpriseID}"
            Case TipoOperacao.ConsultarCancelarOperacaoTransporte '	::	VERBO GET
                RetornoLink += "/frete/lote/operacaoTransporte/cancelar/{enterpriseID}/{guid}"
            Case TipoOperacao.EncerrarOperacaoTransporte '	::	VERBO POST
                RetornoLink += "/frete/lote/operacaoTransporte/encerrar/{enterpriseID}"
            Case TipoOperacao.ConsultaEncerrarOperacaoTransporte '	::	VERBO GET
                RetornoLink += "/frete/lote/operacaoTransporte/encerrar/{enterpriseID}/{guid}"
            Case TipoOperacao.RetificarOperacaoTransporte '	::	VERBO POST
                RetornoLink += "/frete/lote/operacaoTransporte/alterar/{enterpriseID}"
            Case TipoOperacao.ConsultaRetificarOperacaoTransporte '	::	VERBO GET
                RetornoLink += "/frete/lote/operacaoTransporte/alterar/{enterpriseID}/{guid}"
            Case TipoOperacao.ResumoOperacaoTransporte '	::	VERBO POST
                RetornoLink += "/frete/lote/operacaoTransporte/resumo/{enterpriseID}"
        End Select

        ' Strings.Replace follows Option Compare Text here, so it also replaces the {enterpriseID}
        ' spelling used by most paths. Under binary compare, those paths would keep the
        ' placeholder.
        RetornoLink = Replace(RetornoLink, "{enterpriseId}", fCommander.TrataMascaraDocumento(byFilialDocumento))
    End Sub

    ''' <summary>
    ''' Turns a comma decimal separator into a dot: 12,50 becomes 12.50. A value already using a dot
    ''' passes unchanged.
    ''' </summary>
    Public Function CPonto(byValor As String) As String
        Return Replace(byValor, ",", ".")
    End Function

    ''' <summary>
    ''' Selects the path LinkWebService appends. The values are only compared there and are never
    ''' stored or sent.
    ''' </summary>
    Private Enum TipoOperacao
        GerarToken = 0
        DeclaracaoOperacaoTransporte = 1
        ConsultaOperacaoTransporte = 2
        CancelarOperacaoTransporte = 3
        ConsultarCancelarOperacaoTransporte = 4
        EncerrarOperacaoTransporte = 5
        ConsultaEncerrarOperacaoTransporte = 6
        RetificarOperacaoTransporte = 7
        ConsultaRetificarOperacaoTransporte = 8
        ResumoOperacaoTransporte = 9
    End Enum

    ''' <summary>
    ''' Carries one record's keys from a reader to its send or query method. Controle is the
    ''' MovimentoCIOT key, except in the amendment path, where it is the MovimentoCIOTRetificar key
    ''' and ControleCIOT holds the MovimentoCIOT key. Each reader fills only the properties its
    ''' method uses.
    ''' </summary>
    Public Class CIOT
        Public Property Controle As Long
        Public Property ControleCIOT As Long
        Public Property Protocolo As String
        Public Property MotivoCancelar As String
        Public Property CIOT As String
        Public Property CodigoVerificador As String
        ''' <summary>
        ''' Kept as a string; ResumoCIOT relies on VB conversion when it adds 1.
        ''' </summary>
        Public Property Tentativa As String
        Public Property CodigoCIOT As String
    End Class
End Class
