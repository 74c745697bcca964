' Polls the database for CIOT movement records of each enabled filial and drives them through a
' freight web service. The carrier, the driver and any optional participants are registered first,
' then the transport operation is registered (Status 0 to 1), declared (1 to 3) and its PDF
' emitted (3 to 4), with separate queues for cancellation, closing and rectification. Each stage
' calls the service with the shared fAuth credentials and writes the returned ids, protocols and
' new status back. Failures go through Imprime, which logs to a daily file and marks that stage's
' status column.
Option Compare Text

Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions

''' <summary>
''' Holds the state of one polling pass. fAuth, fControle and fProcessandoEvento are overwritten as
''' IniciaProcesso moves from filial to filial and from record to record, so the service calls and
''' the error path in Processa depend on that order. Option Compare Text, set above, makes string =
''' comparisons and Select Case on strings case-insensitive in this class, so "remetente" matches
''' "Remetente".
''' </summary>
Public Class CIOT_Target

    'DB
    Private dbCIOT As CentralDranolix.Net.Connection

    'Commander
    Private fCommander As CentralDranolix.Net.Commander

    ''' <summary>
    ''' Re-entry guard for IniciaProcesso: True while a pass is running, so a second call during a
    ''' pass returns without doing anything. It is cleared at the end of a normal pass and in the
    ''' Catch of Processa, so an exception does not block later passes.
    ''' </summary>
    Private fRodando As Boolean
    ''' <summary>
    ''' Controle of the record being worked on, set by each Le* loop before its service call.
    ''' Processa passes it to Imprime when an exception escapes, so the message lands on that
    ''' record. It is reset to 0 at the start of each pass, so an exception raised before any record
    ''' is read is written against Controle 0. In the rectification loop it holds the
    ''' MovimentoCIOTRetificar Controle, not the MovimentoCIOT one.
    ''' </summary>
    Private fControle As Double
    ''' <summary>
    ''' Credentials sent as the first argument of the service calls, except the token request in
    ''' GerarToken. IniciaProcesso replaces Usuario and Senha with the current filial's values. Only
    ''' GerarToken sets Token, and nothing in the loop clears it, so a token stays in place from one
    ''' filial to the next.
    ''' </summary>
    Private fAuth As New CIOT_Target_Service.AutenticacaoRequest

    ''' <summary>
    ''' Stage currently running. The Catch in Processa reads it to decide which status column a
    ''' failure marks: StatusEncerrar for Encerramento, StatusCancelar for Cancelamento, Status on
    ''' MovimentoCIOTRetificar for Retificar, and Status on MovimentoCIOT for CIOT.
    ''' </summary>
    Public Enum ProcessandoEvento
        CIOT
        Cancelamento
        Encerramento
        Retificar
    End Enum
    ''' <summary>
    ''' Set at the start of each Le* method and never cleared, so it names the stage whose loop
    ''' started most recently.
    ''' </summary>
    Dim fProcessandoEvento As ProcessandoEvento

    ''' <summary>
    ''' Root folder for emitted PDFs: the Commander's Caminho plus "\Repositorio\". The trailing
    ''' backslash lets EmitirDocumento append the filial document and month folders directly.
    ''' </summary>
    Dim fRepositorio As String

    ''' <summary>
    ''' Stores the connection and the Commander used by the queries and helpers, then makes sure the
    ''' repository folder exists. A failure to create the folder is swallowed here. EmitirDocumento
    ''' creates the full per-filial path again before writing, and Directory.CreateDirectory builds
    ''' any missing parent folders on that call.
    ''' </summary>
    Public Sub New(ByVal byDB As CentralDranolix.Net.Connection, ByVal byCommander As CentralDranolix.Net.Commander)
        Me.dbCIOT = byDB
        Me.fCommander = byCommander

        fRepositorio = Me.fCommander.Caminho & "\Repositorio\"
        Try
            If Not Directory.Exists(fRepositorio) Then
                Directory.CreateDirectory(fRepositorio)
            End If
        Catch ex As Exception

        End Try

    End Sub

#Region "MovimentoCIOT"
    ''' <summary>
    ''' Entry point for a polling pass. An exception that escapes IniciaProcesso is logged and
    ''' recorded against fControle, with the optional Imprime arguments chosen by
    ''' fProcessandoEvento. The seventh argument (byEncerrar) is used for closing, the fifth
    ''' (byCancelar) for cancellation and the ninth (byRetificar) for rectification. The CIOT stages
    ''' pass none of them, so they get Status 2.
    ''' </summary>
    Public Sub Processa()
        Try
            IniciaProcesso()
        Catch ex As Exception
            Select Case fProcessandoEvento
                Case ProcessandoEvento.Encerramento
                    Imprime("Encerrando CIOT: " & ex.Message, fControle, True, True, , , True)
                Case ProcessandoEvento.Cancelamento
                    Imprime("Cancelando CIOT: " & ex.Message, fControle, True, True, True)
                Case ProcessandoEvento.Retificar
                    Imprime("Retificando CIOT: " & ex.Message, fControle, True, True, , , , , True)
                Case Else
                    Imprime("Processando CIOT: " & ex.Message, fControle, True, True)
            End Select
            ' Clears the guard because the exception skipped the reset at the end of
            ' IniciaProcesso; without this the next call would find fRodando True and do nothing.
            fRodando = False
        End Try
    End Sub
    ''' <summary>
    ''' Runs one pass over the enabled filiais. A direct call, instead of one through Processa,
    ''' leaves any exception to the caller.
    ''' </summary>
    Public Sub IniciaProcesso()

        Dim tblFilial = New CentralDranolix.Net.Recordset
        Dim sSQL As String = ""

        If Not fRodando Then
            fRodando = True
            ' Reset so that an error raised before the first record is read is not written against
            ' the last record of the previous pass.
            fControle = 0

            '***Buscando as Filiais autorizadas a transmitir
            sSQL = "SELECT Codigo, AmbienteCIOT, CodigoIBGE, VersaoCIOT, LayoutCIOT, Documento, UF, HorarioVerao, UsuarioCIOT, SenhaCIOT"
            ' Filial lives in another database (CRP0001), reached through a three-part name. Only
            ' filiais with UsarCIOT = 1 and LayoutCIOT = 0 are processed.
            sSQL += " FROM CRP0001.dbo.Filial AS Filial"
            ' Inner join: a filial whose UF has no row in UFRegiao is left out of the pass even
            ' when UsarCIOT = 1.
            sSQL += " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
            sSQL += " WHERE UsarCIOT = 1 AND LayoutCIOT = 0"
            tblFilial.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

            Do While Not tblFilial.EOF 'Percorrer cada filial que tenha o autorizado a emitir CIOT

                ' The service user and password come from the filial row, so every record in this
                ' iteration is sent with its own filial's credentials.
                fAuth.Usuario = tblFilial.Fields("UsuarioCIOT")
                fAuth.Senha = tblFilial.Fields("SenhaCIOT")

                ' Stage order matters within a pass. A record registered by LeCIOT gets Status 1,
                ' so LeCIOTDeclararOperacaoTransporte can pick it up in the same pass. Once
                ' declared it has Status 3, and LeEmitirDocumento can emit it right after.
                ' Reordering these calls would delay a record by one pass per stage. Cancellation,
                ' closing and rectification run after the issuing stages.
                LeCIOT(tblFilial)
                LeCIOTDeclararOperacaoTransporte(tblFilial)
                LeEmitirDocumento(tblFilial)
                LeCancelarOperacaoTransporte(tblFilial)
                LeEncerrar(tblFilial)
                LeRetificar(tblFilial)

                tblFilial.MoveNext()
            Loop

            fRodando = False

        End If
    End Sub
    ''' <summary>
    ''' Takes at most one pending record (Status 0) of the filial per pass because of TOP 1, so the
    ''' loop body runs once or not at all. A record whose transmission stops without changing its
    ''' status stays at 0 and is selected again on the next pass.
    ''' </summary>
    Public Sub LeCIOT(ByVal byFilial As CentralDranolix.Net.Recordset)
        Dim tblCIOT = New CentralDranolix.Net.Recordset
        Dim sSQL As String

        fProcessandoEvento = ProcessandoEvento.CIOT

        sSQL = "SELECT TOP 1 MovimentoCIOT.Controle"
        sSQL += " FROM MovimentoCIOT"
        sSQL += " WHERE MovimentoCIOT.Status = 0 AND MovimentoCIOT.FilialCIOT = " & byFilial.Fields("Codigo")
        tblCIOT.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblCIOT.EOF Then

            Do While Not tblCIOT.EOF
                ' Set before the transmission so that, if TransmiteCIOT throws, Processa writes
                ' the message on this record.
                fControle = tblCIOT.Fields("Controle")

                TransmiteCIOT(byFilial, tblCIOT) 'Transmitindo 

                tblCIOT.MoveNext()
            Loop

        End If

    End Sub
    ''' <summary>
    ''' Registers everyone the operation refers to before the operation itself, in a fixed chain:
    ''' carrier, driver, then the optional recipient, contracting party, subcontractor and
    ''' consignee. Each step runs only if the previous one returned True. A False stops the chain,
    ''' and the failing helper has already logged the reason if it had one.
    ''' CadastrarAtualizarOperacaoTransporte is called only when every step passes, using the
    ''' service responses collected along the way.
    ''' </summary>
    Public Sub TransmiteCIOT(byTblFilial As CentralDranolix.Net.Recordset, byTblCIOT As CentralDranolix.Net.Recordset)
        Dim tblCIOTMovto = New CentralDranolix.Net.Recordset
        Dim tblVendor = New CentralDranolix.Net.Recordset
        Dim tblForcli = New CentralDranolix.Net.Recordset
        Dim vMotorista As New CIOT_Target_Service.MotoristaResponse
        ' The carrier is registered first because its response supplies CPFCNPJ. The driver
        ' registration and the operation's CPFCNPJContratado both need that value.
        Dim vTransportador As New CIOT_Target_Service.TransportadorResponse
        ' Participant responses start as empty objects. A role code of 0 or less in CIOTMovto
        ' means the role is absent: Not (0 > 0) is True, so OrElse skips the registration and the
        ' response stays empty. A code such as 57 makes the call, and a False result stops the
        ' chain at that role.
        Dim vDestinatario As New CIOT_Target_Service.ParticipanteResponse
        Dim vContratante As New CIOT_Target_Service.ParticipanteResponse
        Dim vSubcontratante As New CIOT_Target_Service.ParticipanteResponse
        Dim vConsignatario As New CIOT_Target_Service.ParticipanteResponse

        'Buscando Contratado e Pessoas envolvidas da viagem
        tblCIOTMovto.Open("SELECT * FROM CIOTMovto WHERE Controle = " & byTblCIOT.Fields("Controle"), dbCIOT, True, 0, 10, 0, "")

        'Cadastrar Transportador
        If CadastrarAtualizarTransportador(byTblCIOT.Fields("Controle"), tblCIOTMovto.Fields("Contratado"), byTblFilial, vTransportador) Then

            'Cadastrar Motorista
            If CadastrarAtualizarMotorista(byTblCIOT.Fields("Controle"), tblCIOTMovto.Fields("Motorista"), byTblFilial, vMotorista, vTransportador.CPFCNPJ) Then

                'Destinatário
                If Not tblCIOTMovto.Fields("Destinatario") > 0 OrElse CadastrarAtualizarParticipante(byTblCIOT.Fields("Controle"), tblCIOTMovto.Fields("Destinatario"), byTblFilial, vDestinatario) Then

                    'Contratante
                    If Not tblCIOTMovto.Fields("Contratante") > 0 OrElse CadastrarAtualizarParticipante(byTblCIOT.Fields("Controle"), tblCIOTMovto.Fields("Contratante"), byTblFilial, vContratante) Then

                        'Subcontratante
                        If Not tblCIOTMovto.Fields("Subcontratante") > 0 OrElse CadastrarAtualizarParticipante(byTblCIOT.Fields("Controle"), tblCIOTMovto.Fields("Subcontratante"), byTblFilial, vSubcontratante) Then

                            'Recebedor
                            If Not tblCIOTMovto.Fields("Consignatario") > 0 OrElse CadastrarAtualizarParticipante(byTblCIOT.Fields("Controle"), tblCIOTMovto.Fields("Consignatario"), byTblFilial, vConsignatario) Then

                                'Cadastrar Operação Transporte
                                CadastrarAtualizarOperacaoTransporte(byTblCIOT, byTblFilial, vMotorista, vDestinatario, vContratante, vSubcontratante, vConsignatario, vTransportador)

                            End If

                        End If

                    End If

                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Requests an access token with the filial's own user and password. On success it stores the
    ''' user, password and token in fAuth for later calls. An empty token counts as failure and the
    ''' service's error text is logged. That case and an exception are both written against Controle
    ''' 0, since no record is involved.
    ''' </summary>
    Public Sub GerarToken(byTblFilial As CentralDranolix.Net.Recordset)

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim auth As New CIOT_Target_Service.AutenticacaoRequest
        Dim RetToken As New CIOT_Target_Service.GeraTokenParaAcessoResponse
        Dim stringHolder As String = String.Empty
        Dim sError As String

        ' LinkWebService fills stringHolder with the endpoint for the filial's environment; the
        ' proxy's Url is set only when it returns True.
        If LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then

            wsFrete.Url = stringHolder

            auth.Usuario = byTblFilial.Fields("UsuarioCIOT")
            auth.Senha = byTblFilial.Fields("SenhaCIOT")

            Try
                RetToken = wsFrete.GerarTokenParaAcesso(auth)
                If Not String.IsNullOrEmpty(RetToken.Token) Then
                    ' fAuth changes only when a token was actually issued, so a failed request
                    ' keeps the previous credentials and token.
                    Me.fAuth.Usuario = auth.Usuario
                    Me.fAuth.Senha = auth.Senha
                    Me.fAuth.Token = RetToken.Token
                Else
                    sError = RetToken.Erro.MensagemErro
                    Imprime(sError, 0, True, True)
                    RetToken.Erro.MensagemErro = sError
                End If
            Catch ex As Exception
                sError = "Erro ao tentar obter token. Erro: " & ex.Message
                Imprime(sError, 0, True, True)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Declaration queue: takes at most one Status 1 record of the filial per pass. Such a record's
    ''' operation is already registered and its IdOperacaoTransporte is stored.
    ''' </summary>
    Public Sub LeCIOTDeclararOperacaoTransporte(ByVal byFilial As CentralDranolix.Net.Recordset)
        Dim tblCIOT = New CentralDranolix.Net.Recordset
        Dim sSQL As String

        fProcessandoEvento = ProcessandoEvento.CIOT

        sSQL = "SELECT TOP 1 MovimentoCIOT.Controle"
        sSQL += " FROM MovimentoCIOT"
        sSQL += " WHERE MovimentoCIOT.Status = 1 AND MovimentoCIOT.FilialCIOT = " & byFilial.Fields("Codigo")
        tblCIOT.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblCIOT.EOF Then

            Do While Not tblCIOT.EOF
                ' fControle is updated before the call so that an escaping exception is attributed
                ' to this record.
                fControle = tblCIOT.Fields("Controle")

                Call DeclararOperacaoTransporte(byFilial, tblCIOT.Fields("Controle"))

                tblCIOT.MoveNext()
            Loop

        End If

    End Sub
    ''' <summary>
    ''' Emission queue: at most one Status 3 (declared) record per filial per pass. EmitirDocumento
    ''' moves it to 4 once the PDF is saved.
    ''' </summary>
    Public Sub LeEmitirDocumento(ByVal byFilial As CentralDranolix.Net.Recordset)
        Dim tblCIOT = New CentralDranolix.Net.Recordset
        Dim sSQL As String

        fProcessandoEvento = ProcessandoEvento.CIOT

        sSQL = "SELECT TOP 1 MovimentoCIOT.Controle"
        sSQL += " FROM MovimentoCIOT"
        sSQL += " WHERE MovimentoCIOT.Status = 3 AND MovimentoCIOT.FilialCIOT = " & byFilial.Fields("Codigo")
        tblCIOT.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblCIOT.EOF Then

            Do While Not tblCIOT.EOF
                fControle = tblCIOT.Fields("Controle")

                Call EmitirDocumento(byFilial, tblCIOT.Fields("Controle"))

                tblCIOT.MoveNext()
            Loop

        End If

    End Sub
#End Region

#Region "Motorista"
    ''' <summary>
    ''' Builds a driver request from the Vendedor row and sends it. Returns True, with RetMotorista
    ''' filled, only when the service reports no Erro. The carrier's CPFCNPJ is needed because the
    ''' driver is looked up and registered under that carrier. A missing Vendedor row returns False
    ''' without a log entry, so Status stays 0 and the chain is retried next pass. A missing birth
    ''' date is logged and sets Status 2.
    ''' </summary>
    Public Function CadastrarAtualizarMotorista(byControleCIOT As Double, byMotorista As Long, byTblFilial As CentralDranolix.Net.Recordset, ByRef RetMotorista As CIOT_Target_Service.MotoristaResponse, byCPFCNPJTransportador As String) As Boolean

        Dim lIdMotorista As Integer
        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim RetWs As New CIOT_Target_Service.MotoristaResponse
        Dim reqMotorista As New CIOT_Target_Service.MotoristaRequest
        Dim instrucao As Integer = 1

        Dim TblMotorista As New CentralDranolix.Net.Recordset
        Dim TblFone As New CentralDranolix.Net.Recordset
        Dim TblConta As New CentralDranolix.Net.Recordset

        Dim sSQL As String
        Dim stringHolder As String = String.Empty
        Dim sErrorOrNome As String = String.Empty
        Dim lTamNome As Integer

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        sSQL = "SELECT Vendedor.Codigo, Vendedor.Nome, Vendedor.RazaoSocial, Vendedor.Documento, Vendedor.RG, Vendedor.RGOrgaoExpedidor, Vendedor.DataNascimento, Vendedor.Sexo,"
        sSQL += " Vendedor.EstadoCivil, Vendedor.Pai, Vendedor.Mae, Vendedor.Email, Vendedor.Endereco, Vendedor.NumeroEndereco, Vendedor.EnderecoComplemento, Vendedor.CEP,"
        sSQL += " Vendedor.Bairro, Vendedor.Cidade, Vendedor.UF, Vendedor.Inativo, Cidade.CodigoMunicipioFOL AS MunicipioIBGE, Vendedor.Nacionalidade"
        sSQL += " FROM Vendedor"
        ' The LEFT JOIN keeps the driver when the city is missing. MunicipioIBGE is then null and
        ' is read through ValNull with "**" as the second argument further down.
        sSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Vendedor.CodigoCidade"
        sSQL += " WHERE Vendedor.Codigo = " & byMotorista
        TblMotorista.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If TblMotorista.EOF Then
            Return False
        End If

        ' Checked before any service call because DataNascimento is converted to a DateTime below.
        ' IsDate rejects a null value as well as text that is not a date.
        If Not IsDate(TblMotorista.Fields("DataNascimento")) Then
            sErrorOrNome = "Erro ao tentar enviar motorista [" & byMotorista & "]. Erro: Data de nascimento não informada."
            Imprime(sErrorOrNome, byControleCIOT, True, True)
            Return False
        End If

        'Verificando instrução Incluir ou Atualizar
        If Not BuscarMotorista(byControleCIOT, byTblFilial, lIdMotorista, byCPFCNPJTransportador, TblMotorista.Fields("Documento").ToString) Then
            instrucao = 2
        End If

        reqMotorista.Instrucao = instrucao
        reqMotorista.InstrucaoSpecified = True
        ' Keeps only letters and digits, so a masked document such as 12.345.678/0001-90 is sent
        ' as 12345678000190.
        reqMotorista.CPFCNPJTransportador = Regex.Replace(byCPFCNPJTransportador.ToString, "[^a-zA-Z0-9]", String.Empty)

        'Atualizando Motorista

        If instrucao = 1 And lIdMotorista > 0 Then
            reqMotorista.IdMotorista = lIdMotorista
            reqMotorista.IdMotoristaSpecified = True
        Else
            reqMotorista.IdMotorista = 0
            reqMotorista.IdMotoristaSpecified = False
        End If

        ' RazaoSocial takes precedence over Nome whenever it is not empty.
        If fCommander.ValNull(TblMotorista.Fields("RazaoSocial"), "") <> "" Then
            sErrorOrNome = Trim(TblMotorista.Fields("RazaoSocial"))
        Else
            sErrorOrNome = Trim(TblMotorista.Fields("Nome"))
        End If
        ' The name is split at the first space. For "AAA BBB CCC", InStr gives 4 and Left(…, 4)
        ' trimmed is "AAA", which becomes Nome; removing it and trimming leaves "BBB CCC". A
        ' single word has no space, so Left returns "" and Replace with an empty search string
        ' returns the whole name: Nome is empty and the word becomes Sobrenome. Replace removes
        ' every occurrence of the first word, so "AB CAB" yields "C".
        lTamNome = InStr(sErrorOrNome, " ")
        reqMotorista.Nome = Trim(Left(sErrorOrNome, lTamNome))
        reqMotorista.Sobrenome = Trim(Replace(sErrorOrNome, Trim(Left(sErrorOrNome, lTamNome)), ""))

        reqMotorista.CPF = fCommander.SoNumeros(TblMotorista.Fields("Documento"), "").ToString
        reqMotorista.NumeroRG = fCommander.SoNumeros(TblMotorista.Fields("RG"), "").ToString

        reqMotorista.OrgaoEmissorRg = fCommander.ValNull(TblMotorista.Fields("RGOrgaoExpedidor"), "")

        ' Formatting to yyyy-MM-dd and converting back drops the time part, so the request carries
        ' the birth date at midnight.
        reqMotorista.DataNascimento = Convert.ToDateTime(Format(fCommander.ValNull(TblMotorista.Fields("DataNascimento"), ""), "yyyy-MM-dd"))
        reqMotorista.DataNascimentoSpecified = True

        If fCommander.ValNull(TblMotorista.Fields("Sexo"), "") <> "" Then
            reqMotorista.Sexo = TblMotorista.Fields("Sexo")
        Else
            reqMotorista.Sexo = "M"
        End If

        Dim lEstadoCivil As Integer = 0

        ' Translates the local marital-status codes, named in the Case comments, into the
        ' service's codes. Local 4 (Separado) and any value outside 0 to 6 both end up as 0.
        Select Case fCommander.ValNull(TblMotorista.Fields("EstadoCivil"), "**")
            Case 0 'Solteiro no FDB
                lEstadoCivil = 1
            Case 1 'Casado no FDB
                lEstadoCivil = 2
            Case 2 'Divorciado no FDB
                lEstadoCivil = 6
            Case 3 'Viúvo no FDB
                lEstadoCivil = 3
            Case 4 'Separado no FDB
                lEstadoCivil = 0
            Case 5 'Junto no FDB
                lEstadoCivil = 4
            Case 6 'Outro no FDB
                lEstadoCivil = 5
        End Select

        ' Sent as text; for example, local 2 becomes "6".
        reqMotorista.EstadoCivil = lEstadoCivil.ToString

        ' NomePai falls back to "Não Informado", while an empty NomeMae is simply not assigned.
        If fCommander.ValNull(TblMotorista.Fields("Pai"), "") <> "" Then
            reqMotorista.NomePai = TblMotorista.Fields("Pai")
        Else
            reqMotorista.NomePai = "Não Informado"
        End If

        If fCommander.ValNull(TblMotorista.Fields("Mae"), "") <> "" Then
            reqMotorista.NomeMae = TblMotorista.Fields("Mae")
        End If

        reqMotorista.Email = fCommander.ValNull(TblMotorista.Fields("Email"), "")

        ' Takes one landline (COMERCIAL or RESIDENCIAL) ordered by DataAlt ascending, so the row
        ' changed earliest wins. The value is the trimmed DDD followed by at most 8 characters of
        ' the SoNumeros result; the cellphone below keeps up to 9.
        TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Vendedor' AND Codigo = " & TblMotorista.Fields("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
        If Not TblFone.EOF Then
            reqMotorista.Telefone = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 8)
        End If

        ' TblFone is reopened for the cellphone; the landline value has already been copied into
        ' the request.
        TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Vendedor' AND Codigo = " & TblMotorista.Fields("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
        If Not TblFone.EOF Then
            reqMotorista.TelefoneCelular = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 9)
        End If

        ' An empty Nacionalidade is sent as BRASILEIRO.
        If fCommander.ValNull(TblMotorista.Fields("Nacionalidade"), "") <> "" Then
            reqMotorista.Nacionalidade = TblMotorista.Fields("Nacionalidade")
        Else
            reqMotorista.Nacionalidade = "BRASILEIRO"
        End If

        reqMotorista.Endereco = fCommander.ValNull(TblMotorista.Fields("Endereco"), "")
        reqMotorista.NumeroEndereco = fCommander.ValNull(TblMotorista.Fields("NumeroEndereco"), "")
        reqMotorista.EnderecoComplemento = fCommander.ValNull(TblMotorista.Fields("EnderecoComplemento"), "")
        reqMotorista.CEP = fCommander.SoNumeros(TblMotorista.Fields("CEP"), "")
        reqMotorista.Bairro = fCommander.ValNull(TblMotorista.Fields("Bairro"), "")
        reqMotorista.CodigoIBGEMunicipio = fCommander.ValNull(TblMotorista.Fields("MunicipioIBGE"), "**")
        reqMotorista.CodigoIBGEMunicipioSpecified = True

        'Conta
        TblConta.Open("SELECT TOP 1 BancoConta.*, Portador.Nome AS NomeBanco FROM BancoConta LEFT JOIN Portador ON BancoConta.Banco = Portador.Codigo WHERE Tabela = 'Vendedor' AND Chave = " & TblMotorista.Fields("Codigo"), dbCIOT, True, 0, 10, 0, "")
        ' Uses the first BancoConta row linked to this Vendedor (Tabela 'Vendedor', Chave =
        ' Codigo). When there is none, no bank fields are set. Only Banco goes through ValNull;
        ' Agencia, AgenciaD, Conta and DConta are assigned as read.
        If Not TblConta.EOF Then
            reqMotorista.CodigoBanco = fCommander.ValNull(TblConta.Fields("Banco"), "")
            reqMotorista.CodigoAgencia = TblConta.Fields("Agencia")
            reqMotorista.DigitoAgencia = TblConta.Fields("AgenciaD")
            reqMotorista.ContaCorrente = TblConta.Fields("Conta")
            reqMotorista.DigitoContaCorrente = TblConta.Fields("DConta")
        End If

        ' The driver's account is declared as a non-savings account regardless of what BancoConta
        ' holds.
        reqMotorista.FlagContaPoupanca = False
        reqMotorista.FlagContaPoupancaSpecified = True

        ' Inativo = 1 is the only value that marks the driver inactive; 0 or any other number
        ' sends Ativo = True.
        If TblMotorista.Fields("Inativo") = 1 Then
            reqMotorista.Ativo = False
        Else
            reqMotorista.Ativo = True
        End If
        reqMotorista.AtivoSpecified = True

        'Todos os dados para o ws
        Try

            RetWs = wsFrete.CadastrarAtualizarMotorista(fAuth, reqMotorista)

            ' A response without Erro counts as success. RetMotorista is replaced only here, so on
            ' failure the caller keeps its empty response and stops the chain.
            If IsNothing(RetWs.Erro) Then
                RetMotorista = RetWs
                Return True
            Else
                sErrorOrNome = RetWs.Erro.MensagemErro
                Imprime(sErrorOrNome, byControleCIOT, True, True)
                RetWs.Erro.MensagemErro = sErrorOrNome
            End If

        Catch ex As Exception
            sErrorOrNome = "Erro ao tentar enviar motorista [" & byMotorista & "]. Erro: " & ex.Message
            Imprime(sErrorOrNome, byControleCIOT, True, True)
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Looks the driver up by CPF under the given carrier, asking for one active item on the first
    ''' page. On success it copies the first item's IdMotorista. If the service answers without Erro
    ''' but returns no items, reading Itens(0) throws; the Catch logs it and returns False, and the
    ''' caller then treats the driver as new.
    ''' </summary>
    Public Function BuscarMotorista(byControleCIOT As Double, byTblFilial As CentralDranolix.Net.Recordset, ByRef RetIdMotorista As Integer, byCPFCNPJTransportador As String, byCPFMotorista As String) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim reqBuscaMT As New CIOT_Target_Service.BuscaMotoristaRequest
        Dim RetWs As New CIOT_Target_Service.ResultadoPaginadoMotoristaResponse

        Dim stringHolder As String = String.Empty

        Dim sError As String = String.Empty

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        reqBuscaMT.QuantidadeItensPorPagina = 1
        reqBuscaMT.NumeroPagina = 1

        ' Passed as received from the carrier response, without the character stripping applied in
        ' CadastrarAtualizarMotorista.
        reqBuscaMT.CPFCNPJTransportador = byCPFCNPJTransportador

        reqBuscaMT.CPF = fCommander.SoNumeros(byCPFMotorista, "")
        reqBuscaMT.Ativo = True

        'Todos os dados para o ws
        Try

            RetWs = wsFrete.BuscarMotorista(fAuth, reqBuscaMT)

            If IsNothing(RetWs.Erro) Then
                RetIdMotorista = RetWs.Itens(0).IdMotorista
                Return True
            Else
                sError = RetWs.Erro.MensagemErro
                ' A service-side error marks the CIOT record with Status 2, even though the caller
                ' goes on to the registration step.
                Imprime(sError, byControleCIOT, True, True)
                RetWs.Erro.MensagemErro = sError
            End If

        Catch ex As Exception
            sError = "Erro ao tentar obter motorista [" & byCPFMotorista & "]. Erro: " & ex.Message
            Imprime(sError, byControleCIOT, True, True)
        End Try

        Return False

    End Function
#End Region

#Region "Pessoas Envolvidas"
    ''' <summary>
    ''' Follows the same flow as the driver registration, for a Forcli row in one of the optional
    ''' roles. The lookup chooses between instruction 1 with IdParticipante and instruction 2
    ''' without it. The row is then turned into a ParticipanteRequest, and RetParticipante is
    ''' replaced only on success. The lookup runs before the endpoint is resolved, and a missing
    ''' Forcli row returns False without a log entry.
    ''' </summary>
    Public Function CadastrarAtualizarParticipante(byControleCIOT As Double, byParticipante As Long, byTblFilial As CentralDranolix.Net.Recordset, ByRef RetParticipante As CIOT_Target_Service.ParticipanteResponse) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim RetWs As New CIOT_Target_Service.ParticipanteResponse
        Dim reqParticipante As New CIOT_Target_Service.ParticipanteRequest
        Dim instrucao As Integer = 1
        Dim IDParticipante As Integer
        Dim TblForcli As New CentralDranolix.Net.Recordset
        Dim TblFone As New CentralDranolix.Net.Recordset
        Dim sSQL As String
        Dim stringHolder As String = String.Empty
        Dim sErrorOrNome As String

        'Verificando instrução Incluir ou Atualizar
        If Not BuscarParticipante(byControleCIOT, byParticipante, byTblFilial, IDParticipante) Then
            instrucao = 2
        End If

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        'Atualizando Participante
        sSQL = "SELECT Forcli.Codigo, Forcli.Nome, Forcli.RazaoSocial, Forcli.Documento, Forcli.Endereco, Forcli.NumeroEndereco, Forcli.EnderecoComplemento,"
        sSQL += " Forcli.Bairro, Forcli.CEP, Cidade.CodigoMunicipioFOL AS MunicipioIBGE, Forcli.Inativo, Forcli.Email"
        sSQL += " FROM Forcli"
        sSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Forcli.CodigoCidade"
        sSQL += " WHERE Forcli.Codigo = " & byParticipante
        TblForcli.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not TblForcli.EOF Then

            reqParticipante.Instrucao = instrucao
            reqParticipante.InstrucaoSpecified = True

            ' sErrorOrNome is reused in turn for the bare document, the composed address and, on
            ' failure, the error text. Here it holds the document with every non-alphanumeric
            ' character removed.
            sErrorOrNome = Regex.Replace(TblForcli.Fields("Documento").ToString, "[^a-zA-Z0-9]", String.Empty)
            If instrucao = 1 And IDParticipante > 0 Then
                reqParticipante.IdParticipante = IDParticipante
                reqParticipante.IdParticipanteSpecified = True
            Else
                reqParticipante.IdParticipante = 0
                reqParticipante.IdParticipanteSpecified = False
            End If

            ' The person type follows the length of the bare document: 11 characters means CPF (1)
            ' and 14 means CNPJ (2). Any other non-empty length still sets IdDmTipoPessoaSpecified
            ' but leaves IdDmTipoPessoa at the request's default.
            If fCommander.ValNull(sErrorOrNome, "") <> "" Then
                reqParticipante.IdDmTipoPessoaSpecified = True
                If Len(sErrorOrNome) = 11 Then  'CPF
                    reqParticipante.IdDmTipoPessoa = 1
                ElseIf Len(sErrorOrNome) = 14 Then  'CNPJ
                    reqParticipante.IdDmTipoPessoa = 2
                End If
            End If

            reqParticipante.Nome = fCommander.ValNull(Trim(TblForcli.Fields("Nome")), "")
            reqParticipante.RazaoSocial = fCommander.ValNull(Trim(TblForcli.Fields("RazaoSocial")), "")
            reqParticipante.CPFCNPJ = sErrorOrNome

            ' Street, number and complement are joined with single spaces, and the number and
            ' complement are added only when a street exists. For example, "Rua A", "10" and
            ' "Fundos" give "Rua A 10 Fundos". An empty street gives an empty Endereco even when
            ' the number is filled.
            sErrorOrNome = Trim(fCommander.ValNull(TblForcli.Fields("Endereco"), ""))
            If sErrorOrNome <> "" And fCommander.ValNull(TblForcli.Fields("NumeroEndereco"), "") <> "" Then
                sErrorOrNome &= " " & Trim(fCommander.ValNull(TblForcli.Fields("NumeroEndereco"), ""))
            End If
            If sErrorOrNome <> "" And fCommander.ValNull(TblForcli.Fields("EnderecoComplemento"), "") <> "" Then
                sErrorOrNome &= " " & Trim(fCommander.ValNull(TblForcli.Fields("EnderecoComplemento"), ""))
            End If
            reqParticipante.Endereco = Trim(sErrorOrNome)

            reqParticipante.Bairro = fCommander.ValNull(TblForcli.Fields("Bairro"), "")
            reqParticipante.CEP = fCommander.SoNumeros(TblForcli.Fields("CEP"), "")
            reqParticipante.MunicipioCodigoIBGE = fCommander.ValNull(TblForcli.Fields("MunicipioIBGE"), "**")
            reqParticipante.MunicipioCodigoIBGESpecified = True

            ' Commas are treated like semicolons and only the first entry is kept. A field holding
            ' two e-mail entries separated by either character therefore sends only the first.
            If Trim(TblForcli.Fields("Email")) <> "" Then
                Dim lEmail() As String
                lEmail = Split(Replace(TblForcli.Fields("Email"), ",", ";"), ";")
                reqParticipante.Email = lEmail(0)
            End If

            ' Phones come from Telefone with TabelaOrigem 'Forcli', using the same
            ' earliest-DataAlt rule and the same 8 and 9 character limits as the driver.
            TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & TblForcli.Fields("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
            If Not TblFone.EOF Then
                reqParticipante.Telefone = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 8)
            End If

            TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & TblForcli.Fields("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
            If Not TblFone.EOF Then
                reqParticipante.TelefoneCelular = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 9)
            End If

            If TblForcli.Fields("Inativo") = 1 Then
                reqParticipante.Ativo = False
            Else
                reqParticipante.Ativo = True
            End If
            reqParticipante.AtivoSpecified = True

            'Todos os dados para o ws
            Try

                RetWs = wsFrete.CadastrarAtualizarParticipante(fAuth, reqParticipante)

                If IsNothing(RetWs.Erro) Then
                    RetParticipante = RetWs
                    Return True
                Else
                    sErrorOrNome = RetWs.Erro.MensagemErro
                    Imprime(sErrorOrNome, byControleCIOT, True, True)
                    RetWs.Erro.MensagemErro = sErrorOrNome
                End If

            Catch ex As Exception
                sErrorOrNome = "Erro ao tentar enviar participante [" & byParticipante & "]. Erro: " & ex.Message
                Imprime(sErrorOrNome, byControleCIOT, True, True)
            End Try


        End If

        Return False

    End Function
    ''' <summary>
    ''' Finds a participant by its bare document (active, one item, first page) and returns its
    ''' IdParticipante. A missing Forcli row returns False silently. An empty result throws on
    ''' Itens(0), is logged and also returns False, which the caller treats as a new participant.
    ''' </summary>
    Public Function BuscarParticipante(byControleCIOT As Double, byParticipante As Long, byTblFilial As CentralDranolix.Net.Recordset, ByRef RetIdParticipante As Integer) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim reqBuscaMT As New CIOT_Target_Service.BuscaParticipanteRequest
        Dim RetWs As New CIOT_Target_Service.ResultadoPaginadoParticipanteResponse
        Dim tblForcli As New CentralDranolix.Net.Recordset
        Dim sSQL As String = ""
        Dim stringHolder As String = String.Empty
        Dim sError As String = String.Empty

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        sSQL = "SELECT Codigo, Documento"
        sSQL += " FROM Forcli"
        sSQL += " WHERE Codigo = " & byParticipante
        tblForcli.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblForcli.EOF Then

            reqBuscaMT.QuantidadeItensPorPagina = 1
            reqBuscaMT.NumeroPagina = 1
            reqBuscaMT.CPFCNPJ = Regex.Replace(tblForcli.Fields("Documento").ToString, "[^a-zA-Z0-9]", String.Empty)
            reqBuscaMT.Ativo = True

            'Todos os dados para o ws
            Try

                RetWs = wsFrete.BuscarParticipante(fAuth, reqBuscaMT)

                If IsNothing(RetWs.Erro) Then
                    RetIdParticipante = RetWs.Itens(0).IdParticipante
                    Return True
                Else
                    sError = RetWs.Erro.MensagemErro
                    Imprime(sError, byControleCIOT, True, True)
                    RetWs.Erro.MensagemErro = sError
                End If

            Catch ex As Exception
                sError = "Erro ao tentar obter participante [" & byParticipante & "]. Erro: " & ex.Message
                Imprime(sError, byControleCIOT, True, True)
            End Try

        End If

        Return False

    End Function
#End Region

#Region "Transportador"
    ''' <summary>
    ''' Registers or updates the carrier from Transportadora. BuscarTransportador only says whether
    ''' the carrier exists, so no id is sent: the instruction stays 1 when found and becomes 2
    ''' otherwise. The fields depend on the document length after TrataMascaraDocumento: 14 fills
    ''' company and contact data, 11 fills personal data, and any other length fills neither block.
    ''' RetTransportador is replaced only on success.
    ''' </summary>
    Public Function CadastrarAtualizarTransportador(byControleCIOT As Double, byTransportador As Long, byTblFilial As CentralDranolix.Net.Recordset, ByRef RetTransportador As CIOT_Target_Service.TransportadorResponse) As Boolean
        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim RetWs As New CIOT_Target_Service.TransportadorResponse
        Dim reqTransportadora As New CIOT_Target_Service.TransportadorRequest
        Dim instrucao As Integer = 1

        Dim TblTransp As New CentralDranolix.Net.Recordset
        Dim TblFone As New CentralDranolix.Net.Recordset
        Dim TblTransContato As New CentralDranolix.Net.Recordset
        Dim TblConta As New CentralDranolix.Net.Recordset

        Dim sSQL As String
        Dim stringHolder As String = String.Empty
        Dim sErrorOrNome As String = String.Empty
        Dim lTamNome As Integer

        'Verificando instrução Incluir ou Atualizar
        If Not BuscarTransportador(byControleCIOT, byTransportador, byTblFilial) Then
            instrucao = 2
        End If

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        'Cadastrar/Atualizar Transportador 
        sSQL = "SELECT T.Codigo, T.Nome, T.RazaoSocial, T.RNTRC, T.Documento, T.IE, T.Endereco, T.NumeroEndereco, T.EnderecoComplemento,"
        sSQL += " T.Bairro, T.CEP, Cidade.CodigoMunicipioFOL AS MunicipioIBGE, T.Email, T.DataNascimento, T.Habilitacao,"
        sSQL += " T.HabilitacaoCategoria, T.HabilitacaoVencimento, T.RG, T.RGOrgaoExpedidor, T.PisPasep, T.CodForcliContato,"
        ' Contact data come from the Forcli row named by CodForcliContato through a LEFT JOIN, so
        ' a carrier without a contact still returns its own row, with null contact columns.
        sSQL += " Forcli.Nome AS NomeContato, Forcli.Documento AS DocumentoContato, Forcli.Email AS EmailContato, Forcli.RG AS RGContato, Forcli.RGOrgaoExpedidor AS RGOrgaoExpedidorContato"
        sSQL += " FROM Transportadora AS T"
        sSQL += " LEFT JOIN Cidade ON T.CodigoCidade = Cidade.Codigo"
        sSQL += " LEFT JOIN Forcli ON T.CodForcliContato = Forcli.Codigo"
        sSQL += " WHERE T.Codigo = " & byTransportador
        TblTransp.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not TblTransp.EOF Then

            reqTransportadora.Instrucao = instrucao
            reqTransportadora.InstrucaoSpecified = True

            reqTransportadora.RNTRC = fCommander.SoNumeros(TblTransp.Fields("RNTRC"), "")
            reqTransportadora.CPFCNPJ = fCommander.TrataMascaraDocumento(TblTransp.Fields("Documento").ToString)

            If Len(reqTransportadora.CPFCNPJ) = 14 Then     'CNPJ

                ' Company names are trimmed and cut to 45 characters for RazaoSocial and 20 for
                ' NomeFantasia; a 30-character trade name loses its last 10 characters.
                reqTransportadora.RazaoSocial = Left(Trim(fCommander.ValNull(TblTransp.Fields("RazaoSocial"), "")), 45)
                reqTransportadora.NomeFantasia = Left(Trim(fCommander.ValNull(TblTransp.Fields("Nome"), "")), 20)

                reqTransportadora.NomeContato = fCommander.ValNull(TblTransp.Fields("NomeContato"), "")
                reqTransportadora.CargoContato = "Não Informado"
                reqTransportadora.CPFCNPJContato = fCommander.TrataMascaraDocumento(TblTransp.Fields("DocumentoContato").ToString)
                reqTransportadora.EmailContato = fCommander.ValNull(TblTransp.Fields("EmailContato"), "")
                reqTransportadora.RGContato = fCommander.ValNull(TblTransp.Fields("RGContato"), "")
                reqTransportadora.OrgaoEmissorRgContato = fCommander.ValNull(TblTransp.Fields("RGOrgaoExpedidorContato"), "")

                ' Contact phones are looked up under the contact's Forcli code, not under the
                ' carrier's own code used further down.
                TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & TblTransp.Fields("CodForcliContato") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
                If Not TblFone.EOF Then
                    reqTransportadora.TelefoneFixoContato = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 8)
                    reqTransportadora.TelefoneFixoContatoSpecified = True
                End If

                TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & TblTransp.Fields("CodForcliContato") & " AND Tipo = 'CELULAR' ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
                If Not TblFone.EOF Then
                    reqTransportadora.TelefoneCelularContato = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 9)
                    reqTransportadora.TelefoneCelularContatoSpecified = True
                End If

                reqTransportadora.EmailContato = fCommander.ValNull(TblTransp.Fields("Email"), "")

                ' The contact's birth date is sent only when the column is not empty; otherwise
                ' the Specified flag stays False and the field is omitted.
                If CStr(fCommander.ValNull(TblTransp.Fields("DataNascimento"), "")) <> "" Then
                    reqTransportadora.DataNascimentoContato = fCommander.ValNull(TblTransp.Fields("DataNascimento"), "")
                    reqTransportadora.DataNascimentoContatoSpecified = True
                End If

            ElseIf Len(reqTransportadora.CPFCNPJ) = 11 Then 'CPF

                If fCommander.ValNull(TblTransp.Fields("RazaoSocial"), "") <> "" Then
                    sErrorOrNome = Trim(TblTransp.Fields("RazaoSocial"))
                Else
                    sErrorOrNome = Trim(TblTransp.Fields("Nome"))
                End If
                ' Uses the same first-space split as the driver: the first word becomes Nome and
                ' the remainder becomes Sobrenome.
                lTamNome = InStr(sErrorOrNome, " ")
                reqTransportadora.Nome = Trim(Left(sErrorOrNome, lTamNome))
                reqTransportadora.Sobrenome = Trim(Replace(sErrorOrNome, Trim(Left(sErrorOrNome, lTamNome)), ""))

                If CStr(fCommander.ValNull(TblTransp.Fields("DataNascimento"), "")) <> "" Then
                    reqTransportadora.DataNascimento = Format(fCommander.ValNull(TblTransp.Fields("DataNascimento"), ""), "yyyy-MM-dd")
                    reqTransportadora.DataNascimentoSpecified = True
                End If

                reqTransportadora.RG = fCommander.SoNumeros(TblTransp.Fields("RG"), "")
                reqTransportadora.OrgaoEmissorRg = Trim(fCommander.ValNull(TblTransp.Fields("RGOrgaoExpedidor"), ""))
                reqTransportadora.CNH = fCommander.SoNumeros(fCommander.ValNull(TblTransp.Fields("Habilitacao"), ""), "")
                reqTransportadora.TipoCNH = Trim(fCommander.ValNull(TblTransp.Fields("HabilitacaoCategoria"), ""))

                ' The CNH expiry is formatted as yyyy-MM-dd and marked as specified only when the
                ' column has a value.
                If CStr(fCommander.ValNull(TblTransp.Fields("HabilitacaoVencimento"), "")) <> "" Then
                    reqTransportadora.DataValidadeCNH = Format(fCommander.ValNull(TblTransp.Fields("HabilitacaoVencimento"), ""), "yyyy-MM-dd")
                    reqTransportadora.DataValidadeCNHSpecified = True
                End If

                reqTransportadora.Sexo = "S"
            End If

            reqTransportadora.InscricaoEstadual = Trim(fCommander.ValNull(TblTransp.Fields("IE"), ""))
            ' DataInscricao is not read from the database; each carrier request carries the fixed
            ' value shown.
            reqTransportadora.DataInscricao = "1900-01-01"
            reqTransportadora.DataInscricaoSpecified = True

            reqTransportadora.Endereco = fCommander.ValNull(TblTransp.Fields("Endereco"), "")
            reqTransportadora.NumeroEndereco = fCommander.ValNull(TblTransp.Fields("NumeroEndereco"), "")
            reqTransportadora.EnderecoComplemento = fCommander.ValNull(TblTransp.Fields("EnderecoComplemento"), "")

            reqTransportadora.Bairro = fCommander.ValNull(TblTransp.Fields("Bairro"), "")
            reqTransportadora.CEP = fCommander.SoNumeros(TblTransp.Fields("CEP"), "")
            ' MunicipioIBGE comes from the LEFT JOIN with Cidade, so a carrier with no matching
            ' city passes null to ValNull with "**" as the second argument.
            reqTransportadora.CodigoIBGEMunicipio = fCommander.ValNull(TblTransp.Fields("MunicipioIBGE"), "**")
            reqTransportadora.CodigoIBGEMunicipioSpecified = True
            reqTransportadora.IdentificadorEndereco = "N/A"

            'Telefones
            TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & TblTransp.Fields("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
            ' The carrier's own phones use TabelaOrigem 'Transportadora' and the carrier's Codigo,
            ' with the same earliest-DataAlt choice and the same 8 and 9 character limits.
            If Not TblFone.EOF Then
                reqTransportadora.TelefoneFixo = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 8)
                reqTransportadora.TelefoneFixoSpecified = True
            End If

            TblFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & TblTransp.Fields("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
            If Not TblFone.EOF Then
                reqTransportadora.TelefoneCelular = Trim(TblFone.Fields("DDD")) & Left(fCommander.SoNumeros(TblFone.Fields("Fone"), ""), 9)
                reqTransportadora.TelefoneCelularSpecified = True
            End If

            ' EstadoCivil is sent as 0 for every carrier, whatever its document type.
            reqTransportadora.EstadoCivil = 0

            reqTransportadora.EstadoCivilSpecified = True
            reqTransportadora.Email = fCommander.ValNull(TblTransp.Fields("Email"), "")

            'Conta
            TblConta.Open("SELECT TOP 1 BancoConta.*, Portador.Nome AS NomeBanco FROM BancoConta LEFT JOIN Portador ON BancoConta.Banco = Portador.Codigo WHERE Tabela = 'Transportadora' AND Chave = " & TblTransp.Fields("Codigo"), dbCIOT, True, 0, 10, 0, "")
            ' Uses the first BancoConta row with Tabela 'Transportadora' for this carrier; the
            ' bank fields stay unset when there is none.
            If Not TblConta.EOF Then
                reqTransportadora.CodigoBanco = fCommander.ValNull(TblConta.Fields("Banco"), "")
                reqTransportadora.CodigoAgencia = TblConta.Fields("Agencia")
                reqTransportadora.DigitoAgencia = TblConta.Fields("AgenciaD")
                reqTransportadora.ContaCorrente = TblConta.Fields("Conta")
                reqTransportadora.DigitoContaCorrente = TblConta.Fields("DConta")
            End If

            'Todos os dados para o ws
            Try

                RetWs = wsFrete.CadastrarAtualizarTransportador(fAuth, reqTransportadora)

                ' RetTransportador is replaced only here. TransmiteCIOT needs its CPFCNPJ for
                ' every step that follows.
                If IsNothing(RetWs.Erro) Then
                    RetTransportador = RetWs
                    Return True
                Else
                    sErrorOrNome = RetWs.Erro.MensagemErro
                    Imprime(sErrorOrNome, byControleCIOT, True, True)
                    RetWs.Erro.MensagemErro = sErrorOrNome
                End If

            Catch ex As Exception
                sErrorOrNome = "Erro ao tentar enviar transportador [" & byTransportador & "]. Erro: " & ex.Message
                Imprime(sErrorOrNome, byControleCIOT, True, True)
            End Try

        End If

        Return False

    End Function
    ''' <summary>
    ''' Reports whether the service knows the carrier's document. Any response without Erro counts
    ''' as success, and its contents are not read, so the result only chooses the instruction in
    ''' CadastrarAtualizarTransportador. A missing Transportadora row or a failure returns False,
    ''' and a failure is logged with Status 2 on the record.
    ''' </summary>
    Public Function BuscarTransportador(byControleCIOT As Double, byTransportador As Long, byTblFilial As CentralDranolix.Net.Recordset) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim reqBuscaTransp As New CIOT_Target_Service.BuscaTransportadorRequest
        Dim RetWs As New CIOT_Target_Service.TransportadorResponse
        Dim tblTransp As New CentralDranolix.Net.Recordset
        Dim sSQL As String = ""
        Dim stringHolder As String = String.Empty
        Dim sError As String = String.Empty

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        sSQL = "SELECT Codigo, Documento"
        sSQL += " FROM Transportadora"
        sSQL += " WHERE Codigo = " & byTransportador
        tblTransp.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblTransp.EOF Then

            reqBuscaTransp.QuantidadeItensPorPagina = 1
            reqBuscaTransp.NumeroPagina = 1
            reqBuscaTransp.CPFCNPJ = fCommander.TrataMascaraDocumento(tblTransp.Fields("Documento").ToString)


            'Todos os dados para o ws
            Try

                RetWs = wsFrete.BuscarTransportador(fAuth, reqBuscaTransp)

                If IsNothing(RetWs.Erro) Then
                    Return True
                Else
                    sError = RetWs.Erro.MensagemErro
                    Imprime(sError, byControleCIOT, True, True)
                    RetWs.Erro.MensagemErro = sError
                End If

            Catch ex As Exception
                sError = "Erro ao tentar obter transportador [" & byTransportador & "]. Erro: " & ex.Message
                Imprime(sError, byControleCIOT, True, True)
            End Try

        End If

        Return False

    End Function
#End Region

#Region "Operação Transporte"
    ''' <summary>
    ''' Builds the transport operation from CIOTMovto and the service responses gathered by
    ''' TransmiteCIOT, then sends it with instruction 1. On success, the service's
    ''' IdOperacaoTransporte and Status 1 are written to MovimentoCIOT, which puts the record in the
    ''' declaration queue. A service error or exception is logged and sets Status 2. Participant
    ''' documents are included only for roles whose code is non-zero.
    ''' </summary>
    Public Function CadastrarAtualizarOperacaoTransporte(byTblCIOT As CentralDranolix.Net.Recordset, byTblFilial As CentralDranolix.Net.Recordset, byMotorista As CIOT_Target_Service.MotoristaResponse,
                                                         byDestinatario As CIOT_Target_Service.ParticipanteResponse, byContratante As CIOT_Target_Service.ParticipanteResponse,
                                                         bySubContratante As CIOT_Target_Service.ParticipanteResponse, byConsignatario As CIOT_Target_Service.ParticipanteResponse,
                                                         byTransportador As CIOT_Target_Service.TransportadorResponse) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim RetWs As New CIOT_Target_Service.OperacaoTransporteResponse
        Dim reqOperacao As New CIOT_Target_Service.OperacaoTransporteRequest
        Dim ListaParcelas As New List(Of CIOT_Target_Service.OperacaoTransporteParcelaRequest)
        Dim ListaVeiculos As New List(Of CIOT_Target_Service.OperacaoTransporteVeiculoRequest)
        Dim instrucao As Integer = 1

        Dim TblCIOTMovto As New CentralDranolix.Net.Recordset
        Dim TblPagto As New CentralDranolix.Net.Recordset
        Dim sSQL As String
        Dim stringHolder As String = String.Empty
        Dim lTipoOperacao As Integer = 0
        Dim tblControleIDIntegrador As New CentralDranolix.Net.Recordset

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        ' Origin and destination city codes are resolved through two aliased LEFT JOINs on Cidade,
        ' so a missing city leaves its IBGE column null instead of dropping the row.
        sSQL = "SELECT CIOTMovto.*,"
        sSQL += " MunicipioOrigem.CodigoMunicipioFOL AS MunicipioOrigemIBGE, MunicipioDestino.CodigoMunicipioFOL AS MunicipioDestinoIBGE"
        sSQL += " FROM CIOTMovto"
        sSQL += " LEFT JOIN Cidade AS MunicipioOrigem ON MunicipioOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
        sSQL += " LEFT JOIN Cidade AS MunicipioDestino ON MunicipioDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"
        sSQL += " WHERE CIOTMovto.Controle = " & byTblCIOT.Fields("Controle")
        TblCIOTMovto.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not TblCIOTMovto.EOF Then

            reqOperacao.Instrucao = instrucao
            reqOperacao.InstrucaoSpecified = True

            reqOperacao.NCM = TblCIOTMovto.Fields("CodigoNCMNaturezaCarga")

            ' Only "Remetente" (1) and "Destinatário" (2) are recognized, compared without regard
            ' to case. Any other value leaves ProprietarioCarga at the request's default while
            ' still marking it as specified.
            If fCommander.ValNull(TblCIOTMovto.Fields("ProprietarioCarga"), "") = "Remetente" Then
                reqOperacao.ProprietarioCarga = 1
            ElseIf fCommander.ValNull(TblCIOTMovto.Fields("ProprietarioCarga"), "") = "Destinatário" Then
                reqOperacao.ProprietarioCarga = 2
            End If
            reqOperacao.ProprietarioCargaSpecified = True

            ' Format with "###,##0.00" uses the current culture's separators. Under a pt-BR
            ' culture, 12500.5 becomes "12.500,50" before it is assigned to the request property.
            reqOperacao.PesoCarga = Format(fCommander.ValNull(TblCIOTMovto.Fields("PesoCarga"), "**"), "###,##0.00")
            reqOperacao.PesoCargaSpecified = True

            ' Defaults to 1. "Padrão" keeps 1, "TAC Agregado" gives 3, and any other TipoViagem
            ' text stays at 1.
            lTipoOperacao = 1
            Select Case fCommander.ValNull(TblCIOTMovto.Fields("TipoViagem"), "")
                Case "Padrão"
                    lTipoOperacao = 1
                Case "TAC Agregado"
                    lTipoOperacao = 3
            End Select
            reqOperacao.TipoOperacao = lTipoOperacao
            reqOperacao.TipoOperacaoSpecified = True

            reqOperacao.MunicipioOrigemCodigoIBGE = fCommander.ValNull(TblCIOTMovto.Fields("MunicipioOrigemIBGE"), "**")
            reqOperacao.MunicipioOrigemCodigoIBGESpecified = True

            reqOperacao.MunicipioDestinoCodigoIBGE = fCommander.ValNull(TblCIOTMovto.Fields("MunicipioDestinoIBGE"), "**")
            reqOperacao.MunicipioDestinoCodigoIBGESpecified = True

            ' The start and end times are sent only when the value parses as a date; otherwise the
            ' Specified flag stays False and the field is omitted.
            If IsDate(fCommander.ValNull(TblCIOTMovto.Fields("DataInicioViagem"), "")) Then
                reqOperacao.DataHoraInicio = fCommander.ValNull(TblCIOTMovto.Fields("DataInicioViagem"), "")
                reqOperacao.DataHoraInicioSpecified = True
            End If

            If IsDate(fCommander.ValNull(TblCIOTMovto.Fields("DataFimViagem"), "")) Then
                reqOperacao.DataHoraTermino = fCommander.ValNull(TblCIOTMovto.Fields("DataFimViagem"), "")
                reqOperacao.DataHoraTerminoSpecified = True
            End If

            ' The contractor is identified by the CPFCNPJ returned from the carrier registration,
            ' not by the local document column.
            reqOperacao.CPFCNPJContratado = byTransportador.CPFCNPJ

            ' The monetary amounts below use the same culture-dependent "###,##0.00" formatting as
            ' PesoCarga.
            reqOperacao.ValorFrete = Format(fCommander.ValNull(TblCIOTMovto.Fields("ValorFrete"), "**"), "###,##0.00")
            reqOperacao.ValorFreteSpecified = True

            reqOperacao.ValorCombustivel = Format(fCommander.ValNull(TblCIOTMovto.Fields("Combustivel"), "**"), "###,##0.00")
            reqOperacao.ValorCombustivelSpecified = True

            reqOperacao.ValorPedagio = Format(fCommander.ValNull(TblCIOTMovto.Fields("Pedagio"), "**"), "###,##0.00")
            reqOperacao.ValorPedagioSpecified = True

            reqOperacao.ValorDespesas = Format(fCommander.ValNull(TblCIOTMovto.Fields("Despesas"), "**"), "###,##0.00")
            reqOperacao.ValorDespesasSpecified = True

            reqOperacao.ValorImpostoSestSenat = Format(fCommander.ValNull(TblCIOTMovto.Fields("SestSenat"), "**"), "###,##0.00")
            reqOperacao.ValorImpostoSestSenatSpecified = True

            reqOperacao.ValorImpostoIRRF = Format(fCommander.ValNull(TblCIOTMovto.Fields("IRRF"), "**"), "###,##0.00")
            reqOperacao.ValorImpostoIRRFSpecified = True

            reqOperacao.ValorImpostoINSS = Format(fCommander.ValNull(TblCIOTMovto.Fields("INSS"), "**"), "###,##0.00")
            reqOperacao.ValorImpostoINSSSpecified = True

            reqOperacao.ValorImpostoIcmsIssqn = Format(fCommander.ValNull(TblCIOTMovto.Fields("ISSQN"), "**"), "###,##0.00")
            reqOperacao.ValorImpostoIcmsIssqnSpecified = True

            '*************************************************************************************
            '* Parcela Única? S/N:                                                               *
            '*                                                                                   *
            '* Indique se esta viagem terá apenas um pagamento ao motorista. Padrão é "Sim".      *
            '*                                                                                   *
            '*************************************************************************************

            reqOperacao.ParcelaUnica = True

            ' Counts this record's payment rows: 0 or 1 keeps ParcelaUnica True, and 2 or more
            ' makes it False. The parcels themselves are loaded later by BuscaRetornaParcelas from
            ' the same table and key.
            TblPagto.Open("SELECT COUNT(*) AS Cont FROM CIOTPagamentos WHERE ControleCIOT = " & byTblCIOT.Fields("Controle"), dbCIOT, True, 0, 10, 0, "")

            If Not TblPagto.EOF Then
                If fCommander.ValNull(TblPagto.Fields("Cont"), "**") > 1 Then reqOperacao.ParcelaUnica = False
            End If

            reqOperacao.ParcelaUnicaSpecified = True

            '******************************************
            '* Modo compra Vale pedágio (1 ou 2):     *
            '*                                        *
            '* 1 – OBU (processo automático)          *
            '* 2 – Cartão                             *
            '*                                        *
            '******************************************

            reqOperacao.ModoCompraValePedagio = TblCIOTMovto.Fields("ModoCompraValePedagio")
            reqOperacao.ModoCompraValePedagioSpecified = True

            '*********************************************************************************
            '* Categoria do veículo do CIOT:                                                 *
            '* Valores possíveis:                                                            *
            '*                                                                               *
            '* * 0 – Não classificado                                                        *
            '* * 1 – Caminhão trator                                                         *
            '* * 2 – Caminhão trucado                                                        *
            '* * 3 – Carreta                                                                 *
            '* * 4 – Carreta 3º eixo                                                         *
            '* * 5 – 3/4                                                                     *
            '* * 6 – Toco                                                                    *
            '*                                                                               *
            '*********************************************************************************

            reqOperacao.CategoriaVeiculo = TblCIOTMovto.Fields("CategoriaVeiculo")
            reqOperacao.CategoriaVeiculoSpecified = True

            ' The driver's name and CPF come from the driver registration response, not from
            ' Vendedor.
            reqOperacao.NomeMotorista = fCommander.ValNull(byMotorista.Nome, "")
            reqOperacao.CPFMotorista = fCommander.ValNull(byMotorista.CPF, "")

            'Buscar parcelas
            reqOperacao.Parcelas = BuscaRetornaParcelas(TblCIOTMovto.Fields("Controle"), "CIOTPagamentos", "ControleCIOT")

            'Veiculos
            Dim stringHolder2 As String = ""

            ' Builds a quoted, comma-separated plate list for an SQL IN clause, doubling any
            ' apostrophe inside a plate. With Placa1 "ABC1D23", Placa2 empty and Placa3 "XYZ9876",
            ' the list becomes 'ABC1D23','XYZ9876'. A comma is added only when the list already
            ' has an entry.
            If Trim(TblCIOTMovto.Fields("Placa1")) <> "" Then
                If Trim(stringHolder2) <> "" Then stringHolder2 &= ","
                stringHolder2 &= "'" & Replace(CStr(TblCIOTMovto.Fields("Placa1")), "'", "''") & "'"
            End If

            If Trim(TblCIOTMovto.Fields("Placa2")) <> "" Then
                If Trim(stringHolder2) <> "" Then stringHolder2 &= ","
                stringHolder2 &= "'" & Replace(CStr(TblCIOTMovto.Fields("Placa2")), "'", "''") & "'"
            End If

            If Trim(TblCIOTMovto.Fields("Placa3")) <> "" Then
                If Trim(stringHolder2) <> "" Then stringHolder2 &= ","
                stringHolder2 &= "'" & Replace(CStr(TblCIOTMovto.Fields("Placa3")), "'", "''") & "'"
            End If

            If Trim(TblCIOTMovto.Fields("Placa4")) <> "" Then
                If Trim(stringHolder2) <> "" Then stringHolder2 &= ","
                stringHolder2 &= "'" & Replace(CStr(TblCIOTMovto.Fields("Placa4")), "'", "''") & "'"
            End If

            If Trim(TblCIOTMovto.Fields("Placa5")) <> "" Then
                If Trim(stringHolder2) <> "" Then stringHolder2 &= ","
                stringHolder2 &= "'" & Replace(CStr(TblCIOTMovto.Fields("Placa5")), "'", "''") & "'"
            End If

            ' Only vehicles of the contractor (CIOTMovto.Contratado) whose plates are in the list
            ' are sent; a plate not registered under that carrier in TransportadoraVeiculo is
            ' dropped.
            reqOperacao.Veiculos = BuscaRetornaVeiculo(TblCIOTMovto.Fields("Contratado"), stringHolder2)

            ' Any non-zero DeduzirImpostos counts as True.
            If TblCIOTMovto.Fields("DeduzirImpostos") = 0 Then
                reqOperacao.DeduzirImpostos = False
            Else
                reqOperacao.DeduzirImpostos = True
            End If
            reqOperacao.DeduzirImpostosSpecified = True

            reqOperacao.TarifasBancarias = CDec(TblCIOTMovto.Fields("TarifasBancarias"))
            reqOperacao.TarifasBancariasSpecified = True

            reqOperacao.QuantidadeTarifasBancarias = TblCIOTMovto.Fields("QuantidadeTarifasBancarias")
            reqOperacao.QuantidadeTarifasBancariasSpecified = True

            ' CIOTMovto.Codigo is passed as the integrator's own identifier for the operation.
            reqOperacao.IdIntegrador = TblCIOTMovto.Fields("Codigo")

            ' Compared as numbers. A Destinatario of 0 omits the recipient's document, matching
            ' TransmiteCIOT, which skipped registering it; byDestinatario then stays the empty
            ' response it was created as.
            If fCommander.ValNull(TblCIOTMovto.Fields("Destinatario"), "**") <> 0 Then
                reqOperacao.CPFCNPJParticipanteDestinatario = byDestinatario.CPFCNPJ
            End If

            If fCommander.ValNull(TblCIOTMovto.Fields("Contratante"), "**") <> 0 Then
                reqOperacao.CPFCNPJParticipanteContratante = byContratante.CPFCNPJ
            End If

            If fCommander.ValNull(TblCIOTMovto.Fields("Subcontratante"), "**") <> 0 Then
                reqOperacao.CPFCNPJParticipanteSubcontratante = bySubContratante.CPFCNPJ
            End If

            If fCommander.ValNull(TblCIOTMovto.Fields("Consignatario"), "**") <> 0 Then
                reqOperacao.CPFCNPJParticipanteConsignatario = byConsignatario.CPFCNPJ
            End If

            reqOperacao.NumeroLacreTransporteCombustivel = TblCIOTMovto.Fields("NumeroLacreTransporteCombustivel")
            reqOperacao.NumeroCartaoValePedagio = TblCIOTMovto.Fields("NumeroCartaoValePedagio")
            reqOperacao.DocumentoValePedagio = TblCIOTMovto.Fields("DocumentoValePedagio")

            reqOperacao.ValorImpostoISS = TblCIOTMovto.Fields("ISS")
            reqOperacao.ValorImpostoISSSpecified = True

            ' No payment form is sent at operation level; FormaPagamento travels with each parcel
            ' instead.
            reqOperacao.TipoFormaPagamentoSpecified = False

            reqOperacao.CepOrigem = fCommander.SoNumeros(TblCIOTMovto.Fields("CepOrigem"), "")
            reqOperacao.CepDestino = fCommander.SoNumeros(TblCIOTMovto.Fields("CepDestino"), "")

            'Codigo da TccNaturezaCarga
            reqOperacao.TipoCarga = TblCIOTMovto.Fields("TipoCargaANTT")
            reqOperacao.TipoCargaSpecified = True

            reqOperacao.DistanciaPercorrrida = TblCIOTMovto.Fields("DistanciaPercorrida")
            reqOperacao.DistanciaPercorrridaSpecified = True

            If TblCIOTMovto.Fields("AltoDesempenho") = 0 Then
                reqOperacao.AltoDesempenho = False
            Else
                reqOperacao.AltoDesempenho = True
            End If
            reqOperacao.AltoDesempenhoSpecified = True

            If TblCIOTMovto.Fields("DestinacaoComercial") = 0 Then
                reqOperacao.DestinacaoComercial = False
            Else
                reqOperacao.DestinacaoComercial = True
            End If
            reqOperacao.DestinacaoComercialSpecified = True

            ' Return-trip data are attached only when FreteRetorno is exactly 1; any other value
            ' sends no FreteRetorno object.
            If TblCIOTMovto.Fields("FreteRetorno") = 1 Then

                Dim FreteRetorno As New CIOT_Target_Service.DadosFreteRetornoRequest
                FreteRetorno.CepRetorno = fCommander.SoNumeros(TblCIOTMovto.Fields("CEPRetorno"), "")
                FreteRetorno.DistanciaRetorno = TblCIOTMovto.Fields("DistanciaRetorno")
                FreteRetorno.DistanciaRetornoSpecified = True

                reqOperacao.FreteRetorno = FreteRetorno

            End If

            Dim sError As String

            'Todos os dados para o ws
            Try

                RetWs = wsFrete.CadastrarAtualizarOperacaoTransporte(fAuth, reqOperacao)

                If IsNothing(RetWs.Erro) Then

                    ' Success is logged with byErro False, so the message is prepended to
                    ' MensagemErro without touching Status; the status change comes from the
                    ' update just after.
                    sError = "Operação Transporte enviada com sucesso."
                    Imprime(sError, byTblCIOT.Fields("Controle"), False)

                    ' The statement is "UPDATE MovimentoCIOT " followed by what Update(False)
                    ' returns for the columns added here, plus the WHERE on Controle. Status 1 is
                    ' what moves the record from the registration queue to the declaration queue.
                    tblControleIDIntegrador.Clear()
                    tblControleIDIntegrador.Add("IdOperacaoTransporte", RetWs.IdOperacaoTransporte, CentralDranolix.Net.Recordset.TP.Text)
                    tblControleIDIntegrador.Add("Status", 1, CentralDranolix.Net.Recordset.TP.Integer)
                    fCommander.AtribuirDataOperador(tblControleIDIntegrador)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleIDIntegrador.Update(False) & " WHERE Controle = " & byTblCIOT.Fields("Controle"))

                    Return True

                Else
                    sError = RetWs.Erro.MensagemErro
                    ' With byGravar at its default of True and byErro True, Imprime records the
                    ' message and sets Status 2, which takes the record out of the Status 0 queue.
                    Imprime(sError, byTblCIOT.Fields("Controle"), True)
                    RetWs.Erro.MensagemErro = sError
                End If

            Catch ex As Exception
                sError = "Erro ao tentar enviar Operação Transporte. Erro: " & ex.Message
                Imprime(sError, byTblCIOT.Fields("Controle"), True)
            End Try
        End If

        Return False

    End Function
    ''' <summary>
    ''' Loads payment parcels from a table and key column chosen by the caller. The same code serves
    ''' CIOTPagamentos keyed by ControleCIOT and MovimentoCIOTRetificarPagamentos keyed by
    ''' ControleRetificar. Both names are pasted into the SQL text, and the shown callers pass
    ''' literals. Returns Nothing when there are no rows.
    ''' </summary>
    Public Function BuscaRetornaParcelas(ByVal byControle As Long, byTabelaOrigemNome As String, byCampoOrigemNome As String) As CIOT_Target_Service.OperacaoTransporteParcelaRequest()
        Dim RetornoVetor() As CIOT_Target_Service.OperacaoTransporteParcelaRequest = Nothing
        Dim tblMovimento As New CentralDranolix.Net.Recordset
        Dim sSQL As String

        sSQL = "SELECT Controle, DataDeLiberacao, Valor, Categoria, InstituicaoBancaria, Agencia, Conta, DConta, CartaoPagamento, TipoPagamento, ContaPoupanca, VariacaoContaPoupanca,"
        sSQL += " InformacaoAdicional"
        sSQL += " FROM " & byTabelaOrigemNome
        sSQL += " WHERE " & byCampoOrigemNome & " = " & byControle
        tblMovimento.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblMovimento.EOF Then

            ' Sizes the array to RecordCount - 1, so three rows give indexes 0 to 2. Each row is
            ' written into the slot given by the recordset's AbsolutePosition.
            ReDim RetornoVetor(tblMovimento.RecordCount - 1)

            Do While Not tblMovimento.EOF
                RetornoVetor(tblMovimento.AbsolutePosition) = New CIOT_Target_Service.OperacaoTransporteParcelaRequest

                ' InformacaoAdicional becomes the parcel description when it is filled; otherwise
                ' the Categoria text is used.
                If Trim(fCommander.ValNull(tblMovimento.Fields("InformacaoAdicional"), "")) <> "" Then
                    RetornoVetor(tblMovimento.AbsolutePosition).DescricaoParcela = Trim(tblMovimento.Fields("InformacaoAdicional"))
                Else
                    RetornoVetor(tblMovimento.AbsolutePosition).DescricaoParcela = tblMovimento.Fields("Categoria")
                End If

                RetornoVetor(tblMovimento.AbsolutePosition).Valor = tblMovimento.Fields("Valor")
                RetornoVetor(tblMovimento.AbsolutePosition).ValorSpecified = True

                ' NumeroParcela is sent as 0 for every parcel and marked as specified.
                RetornoVetor(tblMovimento.AbsolutePosition).NumeroParcela = 0
                RetornoVetor(tblMovimento.AbsolutePosition).NumeroParcelaSpecified = True

                RetornoVetor(tblMovimento.AbsolutePosition).DataVencimento = Format(tblMovimento.Fields("DataDeLiberacao"), "yyyy-MM-dd")
                RetornoVetor(tblMovimento.AbsolutePosition).DataVencimentoSpecified = True

                ' TipoDaParcela and FormaPagamento are the first character of Categoria and
                ' TipoPagamento respectively, so a TipoPagamento of "2 - Depósito" sends "2".
                RetornoVetor(tblMovimento.AbsolutePosition).TipoDaParcela = Left(Trim(tblMovimento.Fields("Categoria")), 1)
                RetornoVetor(tblMovimento.AbsolutePosition).TipoDaParcelaSpecified = True

                RetornoVetor(tblMovimento.AbsolutePosition).FormaPagamento = Left(Trim(tblMovimento.Fields("TipoPagamento")), 1)
                RetornoVetor(tblMovimento.AbsolutePosition).FormaPagamentoSpecified = True

                ' The leading character picks the payment details. "1" copies the card number, and
                ' "2" copies the bank, branch, account and check digit. Any other code sends
                ' neither.
                If Left(Trim(tblMovimento.Fields("TipoPagamento")), 1) = 1 Then
                    RetornoVetor(tblMovimento.AbsolutePosition).CartaoPagamento = tblMovimento.Fields("CartaoPagamento")
                ElseIf Left(Trim(tblMovimento.Fields("TipoPagamento")), 1) = 2 Then
                    RetornoVetor(tblMovimento.AbsolutePosition).CodigoBanco = tblMovimento.Fields("InstituicaoBancaria")
                    RetornoVetor(tblMovimento.AbsolutePosition).AgenciaDeposito = tblMovimento.Fields("Agencia")
                    RetornoVetor(tblMovimento.AbsolutePosition).ContaDeposito = tblMovimento.Fields("Conta")
                    RetornoVetor(tblMovimento.AbsolutePosition).DigitoContaDeposito = tblMovimento.Fields("DConta")
                End If

                ' ContaPoupanca = 1 marks a savings account and carries its variation; any other
                ' value sends False.
                If tblMovimento.Fields("ContaPoupanca") = 1 Then
                    RetornoVetor(tblMovimento.AbsolutePosition).FlagContaPoupanca = True
                    RetornoVetor(tblMovimento.AbsolutePosition).VariacaoContaPoupanca = tblMovimento.Fields("VariacaoContaPoupanca")
                Else
                    RetornoVetor(tblMovimento.AbsolutePosition).FlagContaPoupanca = False
                End If
                RetornoVetor(tblMovimento.AbsolutePosition).FlagContaPoupancaSpecified = True

                RetornoVetor(tblMovimento.AbsolutePosition).FlagContaDePagamento = False
                RetornoVetor(tblMovimento.AbsolutePosition).FlagContaDePagamentoSpecified = True

                tblMovimento.MoveNext()
            Loop

        End If

        Return RetornoVetor

    End Function
    ''' <summary>
    ''' Returns the vehicles of carrier byTransp whose plate is in byPlacas, which is an already
    ''' quoted comma list built by the callers. The RNTC column is mapped to RNTRC. Returns Nothing
    ''' when nothing matches; the array is filled by AbsolutePosition, as in BuscaRetornaParcelas.
    ''' </summary>
    Public Function BuscaRetornaVeiculo(byTransp As Integer, byPlacas As String) As CIOT_Target_Service.OperacaoTransporteVeiculoRequest()
        Dim RetornoVetor() As CIOT_Target_Service.OperacaoTransporteVeiculoRequest = Nothing
        Dim tblMovimento As New CentralDranolix.Net.Recordset

        tblMovimento.Open("SELECT Placa, RNTC FROM TransportadoraVeiculo WHERE Placa IN (" & byPlacas & ") AND CodigoTransportadora = " & byTransp, dbCIOT, True, 0, 10, 0, "")

        If Not tblMovimento.EOF Then

            ReDim RetornoVetor(tblMovimento.RecordCount - 1)

            Do While Not tblMovimento.EOF

                RetornoVetor(tblMovimento.AbsolutePosition) = New CIOT_Target_Service.OperacaoTransporteVeiculoRequest
                RetornoVetor(tblMovimento.AbsolutePosition).Placa = tblMovimento.Fields("Placa")
                RetornoVetor(tblMovimento.AbsolutePosition).RNTRC = tblMovimento.Fields("RNTC")

                tblMovimento.MoveNext()
            Loop

        End If

        Return RetornoVetor

    End Function
    ''' <summary>
    ''' Fetches one operation by its id and writes the returned IdOperacaoTransporte to
    ''' MovimentoCIOT without changing any status. An answer without Erro but with no items throws
    ''' on Itens(0) and is logged with Status 2.
    ''' </summary>
    Public Function BuscarOperacaoTransporte(byTblFilial As CentralDranolix.Net.Recordset, byControleCIOT As Double, byIdOperacaoTransporte As Integer) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim reqBuscaOperacao As New CIOT_Target_Service.BuscaOperacaoTransporteRequest
        Dim RetWs As New CIOT_Target_Service.ResultadoPaginadoOperacaoTransporteResponse
        Dim tblBuscaOperacao As New CentralDranolix.Net.Recordset
        Dim stringHolder As String = String.Empty

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        reqBuscaOperacao.QuantidadeItensPorPagina = 1
        reqBuscaOperacao.NumeroPagina = 1
        reqBuscaOperacao.IdOperacao = byIdOperacaoTransporte
        reqBuscaOperacao.IdOperacaoSpecified = True

        'Todos os dados para o ws
        Try

            RetWs = wsFrete.BuscarOperacaoTransporte(fAuth, reqBuscaOperacao)

            If IsNothing(RetWs.Erro) Then

                tblBuscaOperacao.Clear()
                tblBuscaOperacao.Add("IdOperacaoTransporte", RetWs.Itens(0).IdOperacaoTransporte, CentralDranolix.Net.Recordset.TP.Text)
                fCommander.AtribuirDataOperador(tblBuscaOperacao)

                dbCIOT.Execute("UPDATE MovimentoCIOT " & tblBuscaOperacao.Update(False) & " WHERE Controle = " & byControleCIOT)
                Return True
            Else
                Dim sError As String = RetWs.Erro.MensagemErro
                Imprime(sError, byControleCIOT, True, True)
                RetWs.Erro.MensagemErro = sError
            End If

        Catch ex As Exception
            Dim sError As String = "Erro ao tentar obter operação de transporte [" & byIdOperacaoTransporte & "]. Erro: " & ex.Message
            Imprime(sError, byControleCIOT, True, True)
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Declares a registered operation. The id is read from MovimentoCIOT, so
    ''' CadastrarAtualizarOperacaoTransporte must have stored it first. On success it saves the
    ''' protocol, its timestamp, the CIOT number, DispensadoPelaANTT (1 for True, 0 for False), the
    ''' observations and Status 3, which queues the record for EmitirDocumento. A failure sets
    ''' Status 2.
    ''' </summary>
    Public Function DeclararOperacaoTransporte(byTblFilial As CentralDranolix.Net.Recordset, byControleCIOT As Double) As Boolean

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim ReqDeclaracao As New CIOT_Target_Service.DeclaracaoOperacaoTransporteRequest
        Dim RetWs As New CIOT_Target_Service.DeclaracaoOperacaoTransporteResponse
        Dim tblControleIDIntegrador As New CentralDranolix.Net.Recordset
        Dim stringHolder As String = String.Empty
        Dim TblCIOTCodIntegrador As New CentralDranolix.Net.Recordset
        Dim sError As String

        ' A missing MovimentoCIOT row is logged before the endpoint is resolved, and nothing is
        ' sent for it.
        TblCIOTCodIntegrador.Open("SELECT IdOperacaoTransporte FROM MovimentoCIOT WHERE Controle = " & byControleCIOT, dbCIOT, True, 0, 10, 0, "")
        If TblCIOTCodIntegrador.EOF Then
            sError = "MovimentoCIOT não encontrado [" & byControleCIOT & "]."
            Imprime(sError, byControleCIOT, True, True)
            Return False
        End If

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        'Dados da operação de transporte a serem declarados
        ReqDeclaracao.IdOperacaoTransporte = TblCIOTCodIntegrador.Fields("IdOperacaoTransporte")
        ReqDeclaracao.IdOperacaoTransporteSpecified = True

        'Todos os dados para o ws
        Try

            RetWs = wsFrete.DeclararOperacaoTransporte(fAuth, ReqDeclaracao)

            If IsNothing(RetWs.Erro) Then

                'Gravando dados retornados da declaração na tabela MovimentoCIOT
                tblControleIDIntegrador.Clear()
                tblControleIDIntegrador.Add("Protocolo", RetWs.ProtocoloCIOT, CentralDranolix.Net.Recordset.TP.Text)
                tblControleIDIntegrador.Add("DataProtocolo", RetWs.DataHoraRegistro, CentralDranolix.Net.Recordset.TP.DateTime)
                tblControleIDIntegrador.Add("CIOT", RetWs.NumeroCIOT, CentralDranolix.Net.Recordset.TP.Text)

                If RetWs.DispensadoPelaANTT Then
                    tblControleIDIntegrador.Add("DispensadoPelaANTT", 1, CentralDranolix.Net.Recordset.TP.Integer)
                Else
                    tblControleIDIntegrador.Add("DispensadoPelaANTT", 0, CentralDranolix.Net.Recordset.TP.Integer)
                End If

                tblControleIDIntegrador.Add("ObservacoesANTT", RetWs.ObservacoesANTT, CentralDranolix.Net.Recordset.TP.Text)
                tblControleIDIntegrador.Add("Status", 3, CentralDranolix.Net.Recordset.TP.Integer)
                fCommander.AtribuirDataOperador(tblControleIDIntegrador)

                dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleIDIntegrador.Update(False) & " WHERE Controle = " & byControleCIOT)

                Return True

            Else
                sError = RetWs.Erro.MensagemErro
                Imprime(sError, byControleCIOT, True, True)
                RetWs.Erro.MensagemErro = sError
            End If

        Catch ex As Exception
            sError = "Erro ao tentar declarar operação de transporte [" & TblCIOTCodIntegrador.Fields("IdOperacaoTransporte") & "]. Erro: " & ex.Message
            Imprime(sError, byControleCIOT, True, True)
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Asks the service for the document of a declared operation (Tipo 1, with the entity set to
    ''' IdOperacaoTransporte). It saves the returned bytes as a PDF, records the path through
    ''' SalvaDOCEPDF and sets Status 4. A failure in the call or while writing the file is caught,
    ''' logged and sets Status 2.
    ''' </summary>
    Public Function EmitirDocumento(byTblFilial As CentralDranolix.Net.Recordset, byControleCIOT As Double) As Boolean

        Dim WsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim reqEmitirDoc As New CIOT_Target_Service.EmissaoDocumentoRequest
        Dim RetWs As New CIOT_Target_Service.EmissaoDocumentoResponse
        Dim tblMovimentoCIOT As New CentralDranolix.Net.Recordset
        Dim tblControleIDIntegrador As New CentralDranolix.Net.Recordset
        Dim stringHolder As String = String.Empty
        Dim sError As String
        Dim sPathArquivoPDF As String

        tblMovimentoCIOT.Open("SELECT IdOperacaoTransporte, CodigoCIOT, DataCIOT, CIOT FROM MovimentoCIOT WHERE Controle = " & byControleCIOT, dbCIOT, True, 0, 10, 0, "")
        If tblMovimentoCIOT.EOF Then
            sError = "MovimentoCIOT não encontrado [" & byControleCIOT & "]."
            Imprime(sError, byControleCIOT, True, True)
            Return False
        End If

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        WsFrete.Url = stringHolder

        'Dados da operação de transporte a serem declarados
        reqEmitirDoc.Tipo = 1
        reqEmitirDoc.TipoSpecified = True
        reqEmitirDoc.IdEntidade = tblMovimentoCIOT.Fields("IdOperacaoTransporte")
        reqEmitirDoc.IdEntidadeSpecified = True

        'Todos os dados para o ws
        Try

            RetWs = WsFrete.EmitirDocumento(fAuth, reqEmitirDoc)

            If IsNothing(RetWs.Erro) Then

                ' The folder is the repository, then the filial document reduced to letters and
                ' digits, then DataCIOT as yyyy-MM, then CIOT. For example, filial document
                ' 12.345.678/0001-90 gives Repositorio\12345678000190\<yyyy-MM of DataCIOT>\CIOT\.
                sPathArquivoPDF = fRepositorio & Regex.Replace(byTblFilial.Fields("Documento").ToString, "[^a-zA-Z0-9]", String.Empty) & "\" & Format(tblMovimentoCIOT.Fields("DataCIOT"), "yyyy-MM") & "\CIOT\"

                If Not Directory.Exists(sPathArquivoPDF) Then
                    Directory.CreateDirectory(sPathArquivoPDF)
                End If

                'Gerar Arquivo
                sPathArquivoPDF &= byTblFilial.Fields("Codigo") & "_" & tblMovimentoCIOT.Fields("CodigoCIOT") & "_" & fCommander.SoNumeros(tblMovimentoCIOT.Fields("CIOT"), "") & ".pdf"

                ' The file name joins the filial Codigo, CodigoCIOT and the SoNumeros form of CIOT
                ' with underscores, as in 3_150_<number>.pdf. The bytes are Base64-encoded only so
                ' that SalvarPDF can decode them again, so the file holds exactly
                ' DocumentoBinario.
                SalvarPDF(sPathArquivoPDF, Convert.ToBase64String(RetWs.DocumentoBinario))

                'Salvando PDF no MovimentoCIOT.CaminhoArquivo
                fCommander.SalvaDOCEPDF(byControleCIOT, "CIOT", sPathArquivoPDF, dbCIOT, fCommander)

                'Atualizando Status Movimento para 4 (Impresso)
                tblControleIDIntegrador.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                ' Status 4 ends the issuing flow: none of the issuing queries selects it, so the
                ' record is not picked up again by LeCIOT, LeCIOTDeclararOperacaoTransporte or
                ' LeEmitirDocumento.
                tblControleIDIntegrador.Add("Status", 4, CentralDranolix.Net.Recordset.TP.Auto)
                fCommander.AtribuirDataOperador(tblControleIDIntegrador)

                dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleIDIntegrador.Update(False) & " WHERE Controle = " & byControleCIOT)

                Return True

            Else
                sError = RetWs.Erro.MensagemErro
                Imprime(sError, byControleCIOT, True, True)
                RetWs.Erro.MensagemErro = sError
            End If

        Catch ex As Exception
            sError = "Erro ao tentar emitir documento [" & tblMovimentoCIOT.Fields("IdOperacaoTransporte") & "]. Erro: " & ex.Message
            Imprime(sError, byControleCIOT, True, True)
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Writes the decoded Base64 content to the given path. Any old file is deleted first with
    ''' errors ignored, because FileMode.CreateNew throws when the file exists; this lets a document
    ''' be emitted again over an earlier copy. The result is always True, and decoding or write
    ''' errors propagate to the caller's Catch.
    ''' </summary>
    Shared Function SalvarPDF(byCaminhoNomeArquivo As String, byBase64String As String) As Boolean

        On Error Resume Next
        System.IO.File.Delete(byCaminhoNomeArquivo)
        On Error GoTo 0

        Dim bBytes() As Byte = System.Convert.FromBase64String(byBase64String)
        Dim sStream As New System.IO.FileStream(byCaminhoNomeArquivo, IO.FileMode.CreateNew)
        Dim bWriter As New System.IO.BinaryWriter(sStream)

        ' Closing the writer also closes the underlying FileStream, which releases the file.
        bWriter.Write(bBytes, 0, bBytes.Length)
        bWriter.Close()

        bWriter.ToString()

        Return True

    End Function
#End Region

#Region "Cancelamento de Operação de Transporte"
    ''' <summary>
    ''' Cancellation queue. Unlike the issuing stages there is no TOP 1, so every record of the
    ''' filial with StatusCancelar = 1 is processed in one pass.
    ''' </summary>
    Public Sub LeCancelarOperacaoTransporte(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim rs = New CentralDranolix.Net.Recordset

        fProcessandoEvento = ProcessandoEvento.Cancelamento

        rs.Open("SELECT MovimentoCIOT.Controle FROM MovimentoCIOT WHERE StatusCancelar = 1 AND FilialCIOT = " & byTblFilial.Fields("Codigo"), dbCIOT, True, 0, 10, 0, "")

        If Not rs.EOF Then
            Do While Not rs.EOF
                fControle = rs.Fields("Controle")

                CancelarOperacaoTransporte(rs.Fields("Controle"), byTblFilial)

                rs.MoveNext()
            Loop
        End If

    End Sub
    ''' <summary>
    ''' Cancels the registered operation, using the reason stored in MotivoCancelar. On success it
    ''' logs the message without a status change, then sets StatusCancelar to 4 and stores the
    ''' cancellation protocol, date and id, which takes the record out of the queue. The request
    ''' fields are filled only when the MovimentoCIOT row exists.
    ''' </summary>
    Public Function CancelarOperacaoTransporte(ByVal byControleCIOT As Double, byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim ReqCancelar As New CIOT_Target_Service.CancelamentoOperacaoRequest
        Dim RetWs As New CIOT_Target_Service.CancelamentoOperacaoResponse
        Dim tblMovimentoCIOT As New CentralDranolix.Net.Recordset
        Dim tblControleIDCancel As New CentralDranolix.Net.Recordset
        Dim stringHolder As String = String.Empty

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        '************************************************
        '* Resgatando dados                             *
        '************************************************

        tblMovimentoCIOT.Open("SELECT IdOperacaoTransporte, MotivoCancelar FROM MovimentoCIOT WHERE Controle = " & byControleCIOT, dbCIOT, True, 0, 10, 0, "")

        If Not tblMovimentoCIOT.EOF Then

            ReqCancelar.MotivoCancelamento = tblMovimentoCIOT.Fields("MotivoCancelar")
            ReqCancelar.IdOperacao = tblMovimentoCIOT.Fields("IdOperacaoTransporte")
            ReqCancelar.IdOperacaoSpecified = True

        End If

        'Todos os dados para o ws
        Try

            RetWs = wsFrete.CancelarOperacaoTransporte(fAuth, ReqCancelar)

            If IsNothing(RetWs.Erro) Then

                ' byErro False: the message is prepended but no status column changes; the update
                ' below sets StatusCancelar.
                Imprime("Cancelado com sucesso.", byControleCIOT, False)

                'Atualizando Status Movimento para 4 (Cancelado)
                tblControleIDCancel.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                tblControleIDCancel.Add("StatusCancelar", 4, CentralDranolix.Net.Recordset.TP.Auto)
                tblControleIDCancel.Add("ProtocoloCancelar", RetWs.ProtocoloCancelamento, CentralDranolix.Net.Recordset.TP.Text)
                tblControleIDCancel.Add("DataHoraCancelar", RetWs.DataCancelamento, CentralDranolix.Net.Recordset.TP.DateTime)
                tblControleIDCancel.Add("IdCancelamentoOperacaoTransporte", RetWs.IdCancelamentoOperacaoTransporte, CentralDranolix.Net.Recordset.TP.Auto)
                fCommander.AtribuirDataOperador(tblControleIDCancel)

                dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleIDCancel.Update(False) & " WHERE Controle = " & byControleCIOT)

                Return True

            Else
                Dim sError As String = RetWs.Erro.MensagemErro
                ' A service error sets StatusCancelar to 2, as an exception (below) does.
                Imprime(sError, byControleCIOT, True, True, True)
                RetWs.Erro.MensagemErro = sError
            End If

        Catch ex As Exception
            Dim sError As String = "Erro ao tentar cancelar CIOT. Erro: " & ex.Message
            Imprime(sError, byControleCIOT, True, True, True)
        End Try

        Return False

    End Function
#End Region

#Region "Encerramento de Operação Transporte"
    ''' <summary>
    ''' Closing queue: every record of the filial with StatusEncerrar = 1, with no TOP limit.
    ''' </summary>
    Public Sub LeEncerrar(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim rs = New CentralDranolix.Net.Recordset

        fProcessandoEvento = ProcessandoEvento.Encerramento

        rs.Open("SELECT MovimentoCIOT.Controle FROM MovimentoCIOT WHERE StatusEncerrar = 1 AND FilialCIOT = " & byTblFilial.Fields("Codigo"), dbCIOT, True, 0, 10, 0, "")

        If Not rs.EOF Then
            Do While Not rs.EOF
                fControle = rs.Fields("Controle")

                EncerrarCIOT(rs.Fields("Controle"), byTblFilial)

                rs.MoveNext()
            Loop
        End If

    End Sub
    ''' <summary>
    ''' Closes a registered operation. With no As clause the function returns Object; its result is
    ''' set through the function name, starting as False and becoming True only after the success
    ''' update. On success, Status 3 and StatusEncerrar 4 are written with the closing protocol, id
    ''' and date. A service error or exception goes to Imprime with byEncerrar, which sets
    ''' StatusEncerrar to 2 and leaves Status alone.
    ''' </summary>
    Public Function EncerrarCIOT(ByVal byControleCIOT As Double, byTblFilial As CentralDranolix.Net.Recordset)
        Dim sError As String

        Dim wsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim ReqEncerrar As New CIOT_Target_Service.EncerramentoOperacaoTransporteRequest
        Dim ReqViagem As New CIOT_Target_Service.OperacaoTransporteViagemRequest
        Dim ReqRetificacao As New CIOT_Target_Service.RetificacaoEncerramentoOperacaoTransporteRequest
        Dim RetWs As New CIOT_Target_Service.EncerramentoOperacaoTransporteResponse
        Dim tblMovimentoCIOT As New CentralDranolix.Net.Recordset
        Dim tblControleUpdate As New CentralDranolix.Net.Recordset
        Dim stringHolder As String = String.Empty


        EncerrarCIOT = False

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), stringHolder) Then
            Return False
        End If

        wsFrete.Url = stringHolder

        '************************************************
        '* Resgatando Código de Operação de Transporte *
        '************************************************

        Dim sSQL As String = "SELECT MovimentoCIOT.IdOperacaoTransporte, CIOTMovto.PesoCarga, CIOTMovto.QuantidadeSaques, CIOTMovto.QuantidadeTransferencias"
        sSQL += " FROM MovimentoCIOT"
        ' Because of the inner join with CIOTMovto, a MovimentoCIOT row without a matching
        ' CIOTMovto row gives no result, and CodigoOperacao is then left unspecified in the
        ' request.
        sSQL += " INNER JOIN CIOTMovto ON CIOTMovto.Controle = MovimentoCIOT.Controle"
        sSQL += " WHERE MovimentoCIOT.Controle = " & byControleCIOT
        tblMovimentoCIOT.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblMovimentoCIOT.EOF Then
            ReqEncerrar.CodigoOperacao = tblMovimentoCIOT.Fields("IdOperacaoTransporte")
            ReqEncerrar.CodigoOperacaoSpecified = True
        End If

        'Todos os dados para o ws
        Try

            RetWs = wsFrete.EncerrarOperacaoTransporte(fAuth, ReqEncerrar)

            If IsNothing(RetWs.Erro) Then

                sError = "Encerrado com sucesso."
                Imprime(sError, byControleCIOT, False)

                'Atualizando Status Movimento para 3 (Encerrado)
                tblControleUpdate.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                tblControleUpdate.Add("Status", 3, CentralDranolix.Net.Recordset.TP.Auto)
                tblControleUpdate.Add("StatusEncerrar", 4, CentralDranolix.Net.Recordset.TP.Auto)
                tblControleUpdate.Add("ProtocoloEncerrar", RetWs.ProtocoloEncerramento, CentralDranolix.Net.Recordset.TP.Text)
                tblControleUpdate.Add("IdEncerramentoOperacaoTransporte", RetWs.IdEncerramentoOperacaoTransporte, CentralDranolix.Net.Recordset.TP.Integer)
                tblControleUpdate.Add("DataEncerramento", RetWs.DataEncerramento, CentralDranolix.Net.Recordset.TP.DateTime)
                fCommander.AtribuirDataOperador(tblControleUpdate)

                dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleUpdate.Update(False) & " WHERE Controle = " & byControleCIOT)

                EncerrarCIOT = True

            Else
                sError = RetWs.Erro.MensagemErro
                ' By position, True goes to byErro and the seventh argument goes to byEncerrar;
                ' byGravar keeps its default of True.
                Imprime(sError, byControleCIOT, True, , , , True)
                RetWs.Erro.MensagemErro = sError
            End If

        Catch ex As Exception
            sError = "Erro ao tentar encerrar CIOT. Erro: " & ex.Message
            Imprime(sError, byControleCIOT, True, , , , True)
        End Try

    End Function
    Public Function OperacaoTransporteViagem(ByVal byControleCIOT As Double) As CIOT_Target_Service.OperacaoTransporteViagemRequest()
        Dim RetornoVetor() As CIOT_Target_Service.OperacaoTransporteViagemRequest = Nothing

        Return RetornoVetor

    End Function
#End Region

#Region "Retificação de Operação"
    ''' <summary>
    ''' Rectification queue: every MovimentoCIOTRetificar row with Status 1 whose CIOT belongs to
    ''' this filial, found through the join on ControleCIOT. fControle then holds the rectification
    ''' Controle. The Retificar branch in Processa needs that key, because Imprime with byRetificar
    ''' updates MovimentoCIOTRetificar by it.
    ''' </summary>
    Public Sub LeRetificar(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim rs = New CentralDranolix.Net.Recordset

        fProcessandoEvento = ProcessandoEvento.Retificar

        rs.Open("SELECT MovimentoCIOTRetificar.Controle FROM MovimentoCIOTRetificar INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = MovimentoCIOTRetificar.ControleCIOT WHERE MovimentoCIOTRetificar.Status = 1 AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo"), dbCIOT, True, 0, 10, 0, "")

        If Not rs.EOF Then
            Do While Not rs.EOF
                fControle = rs.Fields("Controle")
                Retificar(rs.Fields("Controle"), byTblFilial)
                rs.MoveNext()
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Sends a rectification of an operation that is already registered. The new values come from
    ''' the MovimentoCIOTRetificar row, joined to MovimentoCIOT for IdOperacaoTransporte and to
    ''' CIOTMovto for the contractor whose vehicles are listed. Success sets Status 3 on both the
    ''' rectification row and the CIOT record. A failure goes to Imprime with byRetificar, which
    ''' sets Status 2 on the rectification row only.
    ''' </summary>
    Public Function Retificar(ByVal byControleRetificar As Double, byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim WsFrete As New CIOT_Target_Service.BasicHttpBinding_FreteTMSService
        Dim reqOperacao As New CIOT_Target_Service.RetificacaoOperacaoTransporteRequest
        Dim RetWs As New CIOT_Target_Service.RetificacaoOperacaoTransporteResponse
        Dim tblMovimentoCIOT As New CentralDranolix.Net.Recordset
        Dim tblMovimentoCIOTRetificar As New CentralDranolix.Net.Recordset
        Dim tblControleIDIntegrador As New CentralDranolix.Net.Recordset
        Dim LInk As String = String.Empty

        If Not LinkWebService(byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), LInk) Then
            Return False
        End If

        WsFrete.Url = LInk

        'Informações da operação que será retificar
        Dim sSQL As String = "SELECT MovimentoCIOT.IdOperacaoTransporte, MovimentoCIOTRetificar.ControleCIOT,"
        sSQL += " MovimentoCIOTRetificar.DataInicioViagem, MovimentoCIOTRetificar.DataFimViagem, MovimentoCIOTRetificar.Placa1, MovimentoCIOTRetificar.Placa2, MovimentoCIOTRetificar.Placa3,"
        sSQL += " MovimentoCIOTRetificar.Placa4, MovimentoCIOTRetificar.Placa5, MovimentoCIOTRetificar.CodigoNCMNaturezaCarga, MovimentoCIOTRetificar.CodigoMunicipioOrigem,"
        sSQL += " MovimentoCIOTRetificar.CodigoMunicipioDestino, MovimentoCIOTRetificar.PesoCarga,"
        sSQL += " MunicipioOrigem.CodigoMunicipioFOL AS MunicipioOrigemIBGE, MunicipioDestino.CodigoMunicipioFOL AS MunicipioDestinoIBGE, CIOTMovto.Contratado"
        sSQL += " FROM MovimentoCIOTRetificar"
        sSQL += " INNER JOIN MovimentoCIOT ON MovimentoCIOTRetificar.ControleCIOT = MovimentoCIOT.Controle"
        sSQL += " INNER JOIN CIOTMovto ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        sSQL += " LEFT JOIN Cidade AS MunicipioOrigem ON MunicipioOrigem.Codigo = MovimentoCIOTRetificar.CodigoMunicipioOrigem"
        sSQL += " LEFT JOIN Cidade AS MunicipioDestino ON MunicipioDestino.Codigo = MovimentoCIOTRetificar.CodigoMunicipioDestino"
        sSQL += " WHERE MovimentoCIOTRetificar.Controle = " & byControleRetificar
        tblMovimentoCIOT.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        ' Both inner joins must match. A rectification row whose CIOT has no MovimentoCIOT or
        ' CIOTMovto row reaches Return False without a log entry.
        If Not tblMovimentoCIOT.EOF Then

            '************************************************
            '* Resgatando Informações (caso precise) para  *
            '* serem tratadas                               *
            '************************************************

            tblMovimentoCIOTRetificar.Open("SELECT TOP 1 DataInicioViagem, DataFimViagem, Placa1, Placa2, Placa3, Placa4, Placa5, CodigoNCMNaturezaCarga, CodigoMunicipioOrigem, CodigoMunicipioDestino, PesoCarga FROM MovimentoCIOTRetificar WHERE ControleCIOT = " & tblMovimentoCIOT.Fields("ControleCIOT") & " AND Controle <> " & byControleRetificar & " AND Sequencia < (SELECT Sequencia FROM MovimentoCIOTRetificar WHERE Controle = " & byControleRetificar & ") ORDER BY Sequencia DESC", dbCIOT, True, 0, 10, 0, "")
            ' Loads the version that precedes this rectification: the rectification of the same
            ' CIOT with the highest Sequencia below this one or, when there is none, the original
            ' values from CIOTMovto. With rectifications at Sequencia 1, 2 and 3, processing 3
            ' reads 2, and processing 1 reads CIOTMovto.
            If tblMovimentoCIOTRetificar.EOF Then
                tblMovimentoCIOTRetificar.Open("SELECT DataInicioViagem, DataFimViagem, Placa1, Placa2, Placa3, Placa4, Placa5, CodigoNCMNaturezaCarga, CodigoMunicipioOrigem, CodigoMunicipioDestino, PesoCarga FROM CIOTMovto WHERE Controle = " & tblMovimentoCIOT.Fields("ControleCIOT"), dbCIOT, True, 0, 10, 0, "")
            End If

            '*************************************************************
            '* Carregando operação de transporte que será retificada   *
            '*************************************************************

            reqOperacao.IdOperacaoTransporte = tblMovimentoCIOT.Fields("IdOperacaoTransporte")

            ' The NCM, weight, cities and dates are taken from the rectification row itself. The
            ' IBGE codes come from the LEFT JOINs on Cidade and can be null.
            reqOperacao.NCM = tblMovimentoCIOT.Fields("CodigoNCMNaturezaCarga")

            reqOperacao.PesoCarga = Format(fCommander.ValNull(tblMovimentoCIOT.Fields("PesoCarga"), "**"), "###,##0.00")

            reqOperacao.MunicipioOrigemCodigoIBGE = tblMovimentoCIOT.Fields("MunicipioOrigemIBGE")
            reqOperacao.MunicipioDestinoCodigoIBGE = tblMovimentoCIOT.Fields("MunicipioDestinoIBGE")

            ' Trip times are sent as text with both date and time (yyyy-MM-dd HH:mm:ss), whereas
            ' the issuing flow passes the raw value.
            reqOperacao.DataHoraInicio = Format(tblMovimentoCIOT.Fields("DataInicioViagem"), "yyyy-MM-dd HH:mm:ss")
            reqOperacao.DataHoraTermino = Format(tblMovimentoCIOT.Fields("DataFimViagem"), "yyyy-MM-dd HH:mm:ss")

            ' The amounts and new parcels are read by the rectification's Controle from
            ' MovimentoCIOTRetificar and MovimentoCIOTRetificarPagamentos.
            reqOperacao.Valores = BuscaRetornaRetificacaoValores(byControleRetificar)

            Dim stringHolder As String = ""

            ' Builds the same quoted plate list as the operation registration, this time from the
            ' rectification's plates.
            If Trim(tblMovimentoCIOT.Fields("Placa1")) <> "" Then
                If Trim(stringHolder) <> "" Then stringHolder &= ","
                stringHolder &= "'" & Replace(CStr(tblMovimentoCIOT.Fields("Placa1")), "'", "''") & "'"
            End If

            If Trim(tblMovimentoCIOT.Fields("Placa2")) <> "" Then
                If Trim(stringHolder) <> "" Then stringHolder &= ","
                stringHolder &= "'" & Replace(CStr(tblMovimentoCIOT.Fields("Placa2")), "'", "''") & "'"
            End If

            If Trim(tblMovimentoCIOT.Fields("Placa3")) <> "" Then
                If Trim(stringHolder) <> "" Then stringHolder &= ","
                stringHolder &= "'" & Replace(CStr(tblMovimentoCIOT.Fields("Placa3")), "'", "''") & "'"
            End If

            If Trim(tblMovimentoCIOT.Fields("Placa4")) <> "" Then
                If Trim(stringHolder) <> "" Then stringHolder &= ","
                stringHolder &= "'" & Replace(CStr(tblMovimentoCIOT.Fields("Placa4")), "'", "''") & "'"
            End If

            If Trim(tblMovimentoCIOT.Fields("Placa5")) <> "" Then
                If Trim(stringHolder) <> "" Then stringHolder &= ","
                stringHolder &= "'" & Replace(CStr(tblMovimentoCIOT.Fields("Placa5")), "'", "''") & "'"
            End If

            'Veiculos
            reqOperacao.Veiculos = BuscaRetornaVeiculo(tblMovimentoCIOT.Fields("Contratado"), stringHolder)

            'Todos os dados para o ws
            Dim sError As String
            Try

                RetWs = WsFrete.RetificarOperacaoTransporte(fAuth, reqOperacao)

                If IsNothing(RetWs.Erro) Then

                    sError = "Retificado com sucesso."
                    ' Logged against the rectification Controle with byRetificar, so the message
                    ' goes to MovimentoCIOTRetificar.Mensagem. byErro False leaves its Status for
                    ' the update below.
                    Imprime(sError, byControleRetificar, False, , , , , , True)

                    'Gerando Retorno e Atualizando Status Movimento de 1 - Para Retificar para 3 - Retificado
                    tblControleIDIntegrador.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                    tblControleIDIntegrador.Add("Status", 3, CentralDranolix.Net.Recordset.TP.Auto)
                    tblControleIDIntegrador.Add("DataRetificacao", RetWs.DataHoraRetificacao, CentralDranolix.Net.Recordset.TP.DateTime)
                    tblControleIDIntegrador.Add("IdRetificacaoOperacaoTransporte", RetWs.IdRetificacaoOperacaoTransporte, CentralDranolix.Net.Recordset.TP.Auto)
                    fCommander.AtribuirDataOperador(tblControleIDIntegrador)

                    ' The first update targets the rectification row (Status 3 plus the service's
                    ' date and id). The second sets Status 3 on the MovimentoCIOT record named by
                    ' ControleCIOT.
                    dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & tblControleIDIntegrador.Update(False) & " WHERE Controle = " & byControleRetificar)

                    tblControleIDIntegrador.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                    tblControleIDIntegrador.Add("Status", 3, CentralDranolix.Net.Recordset.TP.Auto)
                    fCommander.AtribuirDataOperador(tblControleIDIntegrador)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleIDIntegrador.Update(False) & " WHERE Controle = " & tblMovimentoCIOT.Fields("ControleCIOT"))

                    Return True

                Else
                    sError = RetWs.Erro.MensagemErro
                    Imprime(sError, byControleRetificar, True, , , , , , True)
                    RetWs.Erro.MensagemErro = sError
                End If

            Catch ex As Exception
                sError = "Erro ao tentar retificar CIOT. Erro: " & ex.Message
                Imprime(sError, byControleRetificar, True, , , , , , True)
            End Try

        End If

        Return False

    End Function
    ''' <summary>
    ''' Collects the rectified amounts, the tax flag, the bank fees and the parcels for one
    ''' MovimentoCIOTRetificar row. Values are assigned as read, without the "###,##0.00" formatting
    ''' used in the issuing flow. When the row is missing, the returned object has no fields set and
    ''' no Specified flags marked, and Parcelas stays unset.
    ''' </summary>
    Public Function BuscaRetornaRetificacaoValores(ByVal byControleRetificacao As Long) As CIOT_Target_Service.RetificacaoValoresRequest

        Dim RetornoObjeto As New CIOT_Target_Service.RetificacaoValoresRequest
        Dim tblMovimento As New CentralDranolix.Net.Recordset
        Dim sSQL As String

        sSQL = "SELECT ValorFrete, Combustivel, Pedagio, Despesas, SestSenat, IRRF, INSS, ISSQN, AjusteCombustivel, AjusteServicos, AjusteManutencao, AjusteOutros, DeduzirImpostos,"
        sSQL += " TarifasBancarias, QuantidadeTarifasBancarias"
        sSQL += " FROM MovimentoCIOTRetificar"
        sSQL += " WHERE Controle = " & byControleRetificacao
        tblMovimento.Open(sSQL, dbCIOT, True, 0, 10, 0, "")

        If Not tblMovimento.EOF Then

            RetornoObjeto.ValorFrete = tblMovimento.Fields("ValorFrete")
            RetornoObjeto.ValorFreteSpecified = True

            RetornoObjeto.ValorCombustivel = tblMovimento.Fields("Combustivel")
            RetornoObjeto.ValorCombustivelSpecified = True

            RetornoObjeto.ValorPedagio = tblMovimento.Fields("Pedagio")
            RetornoObjeto.ValorPedagioSpecified = True

            RetornoObjeto.ValorDespesas = tblMovimento.Fields("Despesas")
            RetornoObjeto.ValorDespesasSpecified = True

            RetornoObjeto.ValorImpostoSestSenat = tblMovimento.Fields("SestSenat")
            RetornoObjeto.ValorImpostoSestSenatSpecified = True

            RetornoObjeto.ValorImpostoIRRF = tblMovimento.Fields("IRRF")
            RetornoObjeto.ValorImpostoIRRFSpecified = True

            RetornoObjeto.ValorImpostoINSS = tblMovimento.Fields("INSS")
            RetornoObjeto.ValorImpostoINSSSpecified = True

            RetornoObjeto.ValorImpostoIcmsIssqn = tblMovimento.Fields("ISSQN")
            RetornoObjeto.ValorImpostoIcmsIssqnSpecified = True

            RetornoObjeto.ValorAjusteCombustivel = tblMovimento.Fields("AjusteCombustivel")
            RetornoObjeto.ValorAjusteCombustivelSpecified = True

            RetornoObjeto.ValorAjusteServicos = tblMovimento.Fields("AjusteServicos")
            RetornoObjeto.ValorAjusteServicosSpecified = True

            RetornoObjeto.ValorAjusteManutencao = tblMovimento.Fields("AjusteManutencao")
            RetornoObjeto.ValorAjusteManutencaoSpecified = True

            RetornoObjeto.ValorAjusteOutros = tblMovimento.Fields("AjusteOutros")
            RetornoObjeto.ValorAjusteOutrosSpecified = True

            ' Any non-zero DeduzirImpostos means True.
            If tblMovimento.Fields("DeduzirImpostos") = 0 Then
                RetornoObjeto.DeduzirImpostos = False
            Else
                RetornoObjeto.DeduzirImpostos = True
            End If
            RetornoObjeto.DeduzirImpostosSpecified = True

            RetornoObjeto.TarifasBancarias = tblMovimento.Fields("TarifasBancarias")
            RetornoObjeto.TarifasBancariasSpecified = True

            RetornoObjeto.QuantidadeTarifasBancarias = tblMovimento.Fields("QuantidadeTarifasBancarias")
            RetornoObjeto.QuantidadeTarifasBancariasSpecified = True

            ' The parcels of a rectification are keyed by ControleRetificar in their own table and
            ' read through the same loader as the original parcels.
            RetornoObjeto.Parcelas = BuscaRetornaParcelas(byControleRetificacao, "MovimentoCIOTRetificarPagamentos", "ControleRetificar")

        End If

        Return RetornoObjeto

    End Function
#End Region

#Region "Funções Genéricas"
    ''' <summary>
    ''' Central log and status writer. The message is first appended, with the time of day, to
    ''' &lt;Caminho&gt;\log\CIOT_Target &lt;yyyy-MM-dd&gt;.txt, and file errors there are ignored.
    ''' With byGravar, the message is prepended to the record's text column and, when byErro is set,
    ''' a status column becomes 2 or the given non-zero code. byRetificar targets
    ''' MovimentoCIOTRetificar; otherwise MovimentoCIOT is updated.
    ''' </summary>
    Public Sub Imprime(ByRef byMSG As String, ByVal byControle As Double, Optional byErro As Boolean = True, Optional byGravar As Boolean = True, Optional byCancelar As Boolean = False, Optional byStatusErro As Byte = 0, Optional byEncerrar As Boolean = False, Optional byStatusEncerrar As Byte = 0, Optional byRetificar As Boolean = False)

        Dim RecMovimento As New CentralDranolix.Net.Recordset
        Dim tblControleUpdate As New CentralDranolix.Net.Recordset

        On Error Resume Next
        ' File number 9 is closed first in case an earlier write left it open, since FileOpen
        ' fails on a number that is already in use.
        FileClose(9)
        FileOpen(9, fCommander.Caminho & "\log\CIOT_Target " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        ' Error trapping is switched off again so that database errors below reach the caller
        ' instead of being skipped.
        On Error GoTo 0

        If byGravar Then
            If byRetificar Then
                ' The loop runs once per row with that Controle. No row means no update; this
                ' happens, for example, with Controle 0 from Processa before any record was read.
                RecMovimento.Open("SELECT Mensagem FROM MovimentoCIOTRetificar WHERE Controle = " & byControle, dbCIOT, True, 0, 10, 0, "")

                Do While Not RecMovimento.EOF
                    tblControleUpdate.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                    ' New text goes on top: a timestamp, a line break, the message with
                    ' apostrophes doubled as in SQL string literals, a blank line, then the
                    ' previous contents. The newest entry is therefore read first.
                    tblControleUpdate.Add("Mensagem", FormatDateTime(Now) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & RecMovimento.Fields("Mensagem"), CentralDranolix.Net.Recordset.TP.Text)
                    If byErro Then
                        ' byStatusErro lets a caller choose the error status; its default of 0
                        ' means 2.
                        If byStatusErro > 0 Then
                            tblControleUpdate.Add("Status", byStatusErro, CentralDranolix.Net.Recordset.TP.Auto)
                        Else
                            tblControleUpdate.Add("Status", 2, CentralDranolix.Net.Recordset.TP.Auto)
                        End If
                    End If
                    fCommander.AtribuirDataOperador(tblControleUpdate)

                    dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & tblControleUpdate.Update(False) & " WHERE Controle = " & byControle)

                    RecMovimento.MoveNext()
                Loop
            Else
                RecMovimento.Open("SELECT MensagemErro, Controle FROM MovimentoCIOT WHERE Controle = " & byControle, dbCIOT, True, 0, 10, 0, "")

                Do While Not RecMovimento.EOF
                    tblControleUpdate.Add("", Nothing, CentralDranolix.Net.Recordset.TP.Auto)
                    tblControleUpdate.Add("MensagemErro", FormatDateTime(Now) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & RecMovimento.Fields("MensagemErro"), CentralDranolix.Net.Recordset.TP.Text)
                    If byErro Then
                        ' Precedence is byEncerrar, then byCancelar, then the main Status, so
                        ' passing both flags updates only StatusEncerrar. byStatusEncerrar applies
                        ' to the first branch, and byStatusErro to the other two.
                        If byEncerrar Then
                            If byStatusEncerrar > 0 Then
                                tblControleUpdate.Add("StatusEncerrar", byStatusEncerrar, CentralDranolix.Net.Recordset.TP.Auto)
                            Else
                                tblControleUpdate.Add("StatusEncerrar", 2, CentralDranolix.Net.Recordset.TP.Auto)
                            End If
                        ElseIf byCancelar Then
                            If byStatusErro > 0 Then
                                tblControleUpdate.Add("StatusCancelar", byStatusErro, CentralDranolix.Net.Recordset.TP.Auto)
                            Else
                                tblControleUpdate.Add("StatusCancelar", 2, CentralDranolix.Net.Recordset.TP.Auto)
                            End If
                        Else
                            If byStatusErro > 0 Then
                                tblControleUpdate.Add("Status", byStatusErro, CentralDranolix.Net.Recordset.TP.Auto)
                            Else
                                tblControleUpdate.Add("Status", 2, CentralDranolix.Net.Recordset.TP.Auto)
                            End If
                        End If
                    End If
                    fCommander.AtribuirDataOperador(tblControleUpdate)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & tblControleUpdate.Update(False) & " WHERE Controle = " & byControle)

                    RecMovimento.MoveNext()
                Loop
            End If
        End If

    End Sub
    ''' <summary>
    ''' Loads a signing certificate. A non-blank byCertificadoA3 is looked up by subject in the
    ''' user's store; otherwise byCertificado is treated as PFX content and opened with bySenha.
    ''' Either way the expiry (NotAfter) is stored through GravaEntradaPadrao. When neither is
    ''' given, a message is logged with byErro False and Nothing is returned.
    ''' </summary>
    Public Function ObterCertificado(byCertificado As String, bySenha As String, byCertificadoA3 As String, byCertificadoA3Senha As String) As X509Certificate2

        Dim objCertificado64 As New X509Certificate2
        Dim bytesCertificate As Byte() = System.Text.Encoding.Default.GetBytes(byCertificado)

        If Trim(byCertificadoA3) <> "" Then

            objCertificado64 = obterCertificadoRepositorio(byCertificadoA3)

            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", objCertificado64.NotAfter.ToString, dbCIOT, 0)

            Return objCertificado64

        ElseIf byCertificado <> "" Then

            objCertificado64 = New X509Certificate2(bytesCertificate, bySenha)

            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", objCertificado64.NotAfter.ToString, dbCIOT, 0)

            Return objCertificado64

        Else

            ' Nothing as a Double is 0, so with byGravar at its default the message is written to
            ' MovimentoCIOT rows with Controle 0. byErro False means no status column changes.
            Imprime("Nenhum certificado carregado!", Nothing, False, , True)
            Return Nothing

        End If

    End Function
    ''' <summary>
    ''' Scans the current user's personal ("My") store for the first certificate whose Subject
    ''' equals the given text, compared case-insensitively under Option Compare Text. The full
    ''' distinguished name must match, not a fragment. Returns Nothing when none matches.
    ''' OpenExistingOnly avoids creating the store, and the Finally closes it even on the early
    ''' Return.
    ''' </summary>
    Public Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As X509Certificate2
        Dim certificado As X509Certificate2 = Nothing
        Dim store As X509Store
        store = New X509Store("My", StoreLocation.CurrentUser)
        Try
            store.Open(OpenFlags.OpenExistingOnly)
            Dim certificates As X509Certificate2Enumerator
            certificates = store.Certificates.GetEnumerator
            While certificates.MoveNext
                Dim certificadoAtual As X509Certificate2 = certificates.Current
                If certificadoAtual.Subject = sCertificadoSubject Then
                    Return certificadoAtual
                End If
            End While
        Finally
            store.Close()
        End Try

        Return certificado

    End Function
    ''' <summary>
    ''' Resolves the service endpoint. byAmbiente 2 keeps the development host; any other value,
    ''' such as 1, swaps in the production host with a case-insensitive Replace. The function always
    ''' returns True, so the Not LinkWebService checks in the callers do not exit early.
    ''' </summary>
    Private Function LinkWebService(byAmbiente As Byte, byVersao As String, ByRef RetornoLink As String) As Boolean
        LinkWebService = False

        RetornoLink = "https://dev.transportesbra.com.br/frete/TMS/FreteService.svc?singleWsdl"
        If byAmbiente <> 2 Then
            RetornoLink = Replace(RetornoLink, "https://dev.transportesbra.com.br", "https://transportesbra.com.br", , , vbTextCompare)
        End If

        LinkWebService = True

    End Function
#End Region

End Class
