Option Compare Text

Imports System.Xml
Imports CentralDranolix.Net

''' <summary>
''' Holds its own connection, the service client and the run state shared by all methods; one
''' Processa call runs one pass, and fRodando stops a second pass from starting while one is
''' running.
''' </summary>
Public Class AverbaATeM
    ''' <summary>
    ''' Connection for every query and update here; the constructor replaces the one passed in with
    ''' a new connection opened from the same credentials.
    ''' </summary>
    Private dbATeM As CentralDranolix.Net.Connection

    ''' <summary>
    ''' Supplies the log folder, ValNull, default settings, operator stamping, SoNumeros and the
    ''' terminal id used when rows are written.
    ''' </summary>
    Private fCommander As Commander

    ''' <summary>
    ''' One client instance is reused for every service call of every pass.
    ''' </summary>
    Private fWebService As New VeldaTia.Net.AverbacaoATeM.ATMWebSvr
    ''' <summary>
    ''' Selects how far Imprime goes: Log only writes the file; LogMensagem also prepends the text
    ''' to MensagemErro; each of the three status modes also sets Status, StatusCancelar or
    ''' StatusEncerrar to the error code, 2 unless another is given.
    ''' </summary>
    Public Enum Imprime_Modo
        Log
        LogMensagem
        LogMensagemStatus
        LogMensagemStatusCancelar
        LogMensagemStatusEncerrar
    End Enum

    ''' <summary>
    ''' True while IniciaProcesso runs, so a call during a pass returns at once; cleared at the end
    ''' of the pass or by Processa's handler.
    ''' </summary>
    Private fRodando As Boolean = False
    ''' <summary>
    ''' Controle of the TransportadoraAverbacao row being processed. Each Ler* loop sets it before
    ''' calling Averba* and resets it to 0 afterwards; Imprime calls without a row at hand and
    ''' Processa's handler use it. With 0, Imprime's lookup finds a row only if one has Controle 0,
    ''' so usually only the file is written.
    ''' </summary>
    Private fControle As Double

    ''' <summary>
    ''' Error mode of the action being sent. Averba* sets it before building XML, so failures
    ''' reported from helper functions, from the service call or from Processa mark the column of
    ''' that action.
    ''' </summary>
    Private fImprimeErroModo As Imprime_Modo

    ''' <summary>
    ''' Keeps the commander and opens a separate connection with the server, database and
    ''' credentials of byDB, so statements here run on this class's own connection object.
    ''' </summary>
    Public Sub New(ByVal byCommander As Commander, ByVal byDB As CentralDranolix.Net.Connection)
        dbATeM = byDB
        fCommander = byCommander

        dbATeM = New CentralDranolix.Net.Connection
        dbATeM.uid = byDB.uid
        dbATeM.Server = byDB.Server
        dbATeM.pwd = byDB.pwd
        dbATeM.Database = byDB.Database
        ' Opened once here; every method below uses this connection.
        dbATeM.Open()
    End Sub

    '************************************************************************************
    '*                           F U N C T I O N   P r o c e s s a                      *
    '* -------------------------------------------------------------------! INPUT! ----- *
    '*  SubRoutina que faz o loop do aplicativo                                          *
    '*                                                                                    *
    Public Sub Processa()
        ' Entry point of one pass. Any exception that leaves IniciaProcesso ends the whole pass,
        ' for example a parse error in a distribution helper, which Averba* calls before its Try
        ' block. The handler logs it against fControle with the mode last set, so the row being
        ' worked gets the message and status, and clears fRodando so the next Processa can start.
        Try
            ' Default mode for a failure that happens before any Averba* sets its own.
            fImprimeErroModo = Imprime_Modo.LogMensagemStatus
            IniciaProcesso()
        Catch ex As Exception
            ' The message carries only the exception text; which row it concerns comes from
            ' fControle.
            Imprime("Processando Averbação AT&M: " & ex.Message, fControle, fImprimeErroModo)
            fRodando = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs one pass over every branch with UsarAverbacao = 1. Per branch the order is CT-e, MDF-e,
    ''' NF-e, then collection order; because NF-e comes after MDF-e, NF-e rows that AverbaMDFE
    ''' queues for this branch are sent in the same pass.
    ''' </summary>
    Public Sub IniciaProcesso()
        Dim tblFilial As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        ' Reentry guard: a call while a pass is running does nothing.
        If fRodando = True Then Exit Sub
        fRodando = True

        ' The MDF-e flag is computed: 1 when the branch flag is set or any FilialAverbacao row of
        ' the branch has its own MDF-e flag, so a branch whose MDF-e use only FilialAverbacao
        ' credentials is still visited. CRP0001.. reads the table from that database on the same
        ' server.
        lsSQL =
            "SELECT Filial.Codigo," &
            " Filial.AverbacaoUsuario," &
            " Filial.AverbacaoSenha," &
            " Filial.AverbacaoCodigo," &
            " Filial.AverbacaoAverbaCTe," &
            " CASE WHEN ISNULL(Filial.AverbacaoAverbaMDFe, 0) = 1" &
            " OR EXISTS (SELECT 1" &
            " FROM CRP0001..FilialAverbacao FA" &
            " WHERE FA.Filial = Filial.Codigo" &
            " AND ISNULL(FA.AverbacaoAverbaMDFe, 0) = 1)" &
            " THEN 1 ELSE 0 END AS AverbacaoAverbaMDFe," &
            " Filial.AverbacaoAverbaOrdemColeta," &
            " Filial.AverbacaoAverbaNFeCargaPropria" &
            " FROM CRP0001..Filial AS Filial" &
            " WHERE UsarAverbacao = 1"

        tblFilial.Open(lsSQL, dbATeM)

        ' Each reader checks its own flag column and returns at once when it is off, so all four
        ' can be called for every branch.
        While Not tblFilial.EOF
            Call LerAverbacaoCTE(tblFilial)
            Call LerAverbacaoMDFE(tblFilial)
            Call LerAverbacaoNFE(tblFilial)
            Call LerAverbacaoOrdemColeta(tblFilial)
            tblFilial.MoveNext()
        End While

        ' Reached only when no exception escaped; otherwise Processa's handler clears the flag.
        fRodando = False
    End Sub


    '************************************************************************************
    '*                           F U N C T I O N   I m p r i m e                        *
    '* -------------------------------------------------------------------! INPUT! ----- *
    '* STRING byMSG  : Descricao do log                                                 *
    '*                                                                                    *
    Public Sub Imprime(ByRef byMSG As String, byControle As Double, byModo As Imprime_Modo, Optional byStatusErro As Byte = 0)
        ' Reports a message for one TransportadoraAverbacao row. The file step is attempted on
        ' every call and its errors are ignored; Log mode stops there, the other modes load the
        ' row by byControle, prepend the text to MensagemErro and, for the status modes, set the
        ' matching column. byStatusErro overrides the default code 2: LogMensagemStatusCancelar
        ' with 0 writes StatusCancelar = 2, with 5 writes 5.
        Dim tblTransportadoraAverbacao As New CentralDranolix.Net.Recordset
        Dim tblLog As New CentralDranolix.Net.Recordset

        ' Salva o erro em um arquivo
        On Error Resume Next
        ' Channel 9 is closed first in case an earlier call left it open; Resume Next keeps a
        ' missing folder or locked file from stopping the database part.
        FileClose(9)
        ' One file per day under the log folder of fCommander.Caminho, opened for append so
        ' entries from all calls of that day accumulate.
        FileOpen(9, fCommander.Caminho & "\log\AverbacaoAT&M " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay() & ") " & byMSG)
        FileClose(9)
        ' Error trapping back to normal: failures in the database steps below propagate to the
        ' caller.
        On Error GoTo 0

        If byModo = Imprime_Modo.Log Then Exit Sub

        ' byControle is concatenated into the SQL, so it must be the numeric Controle of a row.
        tblTransportadoraAverbacao.Open("SELECT Controle, MensagemErro FROM TransportadoraAverbacao WHERE Controle = " & byControle, dbATeM)
        ' No row with that Controle (for instance fControle = 0 between loops): only the file
        ' entry is made.
        If tblTransportadoraAverbacao.EOF Then Exit Sub

        tblLog.Clear()
        ' Newest message first: current date and time, line break, the new text with its single
        ' quotes doubled, a blank line, then the previous MensagemErro. With old text A and new
        ' text B the column becomes the timestamp, B, a blank line, A.
        tblLog.Add("MensagemErro", FormatDateTime(Now, DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & tblTransportadoraAverbacao.Fields("MensagemErro"), Recordset.TP.Text)
        ' LogMensagem touches only MensagemErro; each status mode sets exactly one status column.
        If byModo <> Imprime_Modo.LogMensagem Then
            If byModo = Imprime_Modo.LogMensagemStatus Then
                If byStatusErro > 0 Then
                    tblLog.Add("Status", byStatusErro)
                Else
                    tblLog.Add("Status", 2)
                End If
            End If
            If byModo = Imprime_Modo.LogMensagemStatusCancelar Then
                If byStatusErro > 0 Then
                    tblLog.Add("StatusCancelar", byStatusErro)
                Else
                    tblLog.Add("StatusCancelar", 2)
                End If
            End If
            If byModo = Imprime_Modo.LogMensagemStatusEncerrar Then
                If byStatusErro > 0 Then
                    tblLog.Add("StatusEncerrar", byStatusErro)
                Else
                    tblLog.Add("StatusEncerrar", 2)
                End If
            End If
        End If
        ' Adds the operator and date fields the commander stamps on writes before the UPDATE text
        ' is built.
        fCommander.AtribuirDataOperador(tblLog)

        ' Update() yields the text placed between the table name and the WHERE clause; the row is
        ' matched by the Controle read back above.
        dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblLog.Update() & " WHERE Controle = " & tblTransportadoraAverbacao.Fields("Controle"))

    End Sub

    '************************************************************************************
    '*                           F U N C T I O N   L e r A v e r b a c a o C T E                                 *
    '* -------------------------------------------------------------------! INPUT! ----- *
    '*                                                                                    *
    Public Sub LerAverbacaoCTE(byTblFilial As CentralDranolix.Net.Recordset)
        ' Sends every pending CT-e row of the branch: rows with Status = 1 (register) or
        ' StatusCancelar = 1 (cancel). A branch whose CT-e flag reads as 0 is skipped.
        Dim tblTransportadoraAverbacao As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        If fCommander.ValNull(byTblFilial.Fields("AverbacaoAverbaCTe"), "**") = 0 Then Exit Sub

        lsSQL = "SELECT Controle, ControleOrigem, Chave, Status, StatusCancelar" &
                " FROM TransportadoraAverbacao" &
                " WHERE DocumentoTipo = 'CT-e'" &
                " AND (Status = 1 OR StatusCancelar = 1)" &
                " AND Filial = " & byTblFilial.Fields("Codigo")
        tblTransportadoraAverbacao.Open(lsSQL, dbATeM)

        While Not tblTransportadoraAverbacao.EOF

            ' Published for Imprime calls made without a row id and for Processa's handler.
            fControle = tblTransportadoraAverbacao.Fields("Controle")
            Call AverbaCTE(byTblFilial, tblTransportadoraAverbacao)

            tblTransportadoraAverbacao.MoveNext()
        End While
        ' Cleared so that later messages are not tied to this branch's last row.
        fControle = 0
    End Sub

    ''' <summary>
    ''' Registers or cancels one CT-e. Loads the stored CT-e XML and its authorization return,
    ''' builds the distribution document, sends it with the branch credentials and on success writes
    ''' status 3 with protocol and date and replaces the insurance rows; on a service error or
    ''' exception the row gets the messages and status 2 in the action's column. Status = 1 is
    ''' tested first, so a row pending both actions registers in this pass and cancels in a later
    ''' one.
    ''' </summary>
    Public Sub AverbaCTE(byTblFilial As CentralDranolix.Net.Recordset, byTblTransportadoraAverbacao As CentralDranolix.Net.Recordset)
        Dim tblMovimentoCTE As New CentralDranolix.Net.Recordset
        Dim retAverbaCTE As VeldaTia.Net.AverbacaoATeM.Retorno
        Dim lsXmlDistribuicao As String = ""
        Dim tblTransportadoraAverbacaoDadosSeguro As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        ' ControleOrigem points to the CT-e; the INNER JOIN needs a MovimentoCTE row with the same
        ' Controle, otherwise the row counts as not found.
        lsSQL = "SELECT CTE.XML, CTE.retConsSitCTe, CTE.retConsReciCTe, MovimentoCTE.Versao, CTE.xmlDistribuicaoCancelamento "
        lsSQL &= " FROM CTE..CTE AS CTE"
        lsSQL &= " INNER JOIN GERAL..MovimentoCTE AS MovimentoCTE ON CTE.Controle = MovimentoCTE.Controle"
        lsSQL &= " WHERE CTE.Controle = " & byTblTransportadoraAverbacao.Fields("ControleOrigem")
        tblMovimentoCTE.Open(lsSQL, dbATeM)
        If tblMovimentoCTE.EOF Then
            ' Marks Status directly, even for a pending cancellation, because fImprimeErroModo is
            ' not yet set for this row.
            Imprime("XML do CT-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagemStatus)
            Exit Sub
        End If

        If byTblTransportadoraAverbacao.Fields("Status") = 1 Then 'Avergar CTe
            fImprimeErroModo = Imprime_Modo.LogMensagemStatus

            ' XML normal
            If tblMovimentoCTE.Fields("retConsSitCTe") <> "" Then
                ' The situation-query return is preferred; the receipt return is used only when
                ' that column is empty. The chosen return must hold a protCTe for this key for the
                ' protocol to be included.
                lsXmlDistribuicao = RetornaXMLDistribuicao(tblMovimentoCTE.Fields("xml"), tblMovimentoCTE.Fields("retConsSitCTe"), byTblTransportadoraAverbacao.Fields("Chave"), tblMovimentoCTE.Fields("Versao"))
            Else
                lsXmlDistribuicao = RetornaXMLDistribuicao(tblMovimentoCTE.Fields("xml"), tblMovimentoCTE.Fields("retConsReciCTe"), byTblTransportadoraAverbacao.Fields("Chave"), tblMovimentoCTE.Fields("Versao"))
            End If

            If lsXmlDistribuicao = "" Then
                Imprime("XML do CT-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
            fImprimeErroModo = Imprime_Modo.LogMensagemStatusCancelar

            ' Pegando XML de cancelamento de distribuição
            lsXmlDistribuicao = tblMovimentoCTE.Fields("xmlDistribuicaoCancelamento")

            ' A cancellation sends the distribution XML already stored with the CT-e; nothing is
            ' rebuilt, so an empty column stops it with an error on StatusCancelar.
            If lsXmlDistribuicao = "" Then
                Imprime("XML do cancelamento do CT-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        End If


        Try
            ' Credentials are the branch's user, password and code; the same service call is used
            ' for both actions, only the XML differs.
            retAverbaCTE = fWebService.averbaCTe(byTblFilial.Fields("AverbacaoUsuario"), byTblFilial.Fields("AverbacaoSenha"), byTblFilial.Fields("AverbacaoCodigo"), lsXmlDistribuicao)

            ' Success is signalled by Erros being Nothing; any Erros array means the service
            ' refused the document.
            If retAverbaCTE.Erros Is Nothing Then
                tblTransportadoraAverbacaoDadosSeguro.Clear()

                ' 3 marks the action done, which also takes the row out of the reader's Status = 1
                ' / StatusCancelar = 1 filter.
                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("Status", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocolo", retAverbaCTE.Averbado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoData", retAverbaCTE.Averbado.dhAverbacao, Recordset.TP.DateTime)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("StatusCancelar", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocoloCancelar", retAverbaCTE.Averbado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoDataCancelar", retAverbaCTE.Averbado.dhAverbacao, Recordset.TP.DateTime)
                End If
                fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                ' Status and protocol are written before the insurance rows below.
                dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblTransportadoraAverbacaoDadosSeguro.Update() & " WHERE Controle = " & byTblTransportadoraAverbacao.Fields("Controle"))

                ' Insurance data is replaced, not merged: old rows of this averbação are deleted
                ' and one row is written per returned element, with only its non-null fields. When
                ' the service returns no DadosSeguro the existing rows stay. This also runs after
                ' a successful cancellation.
                If Not retAverbaCTE.Averbado.DadosSeguro Is Nothing Then
                    dbATeM.Execute("DELETE FROM TransportadoraAverbacaoDadosSeguro WHERE ControleAverbacao = " & byTblTransportadoraAverbacao.Fields("Controle"))

                    For lnIndice As Integer = 0 To retAverbaCTE.Averbado.DadosSeguro.Length - 1
                        tblTransportadoraAverbacaoDadosSeguro.Clear()
                        tblTransportadoraAverbacaoDadosSeguro.Add("ControleAverbacao", byTblTransportadoraAverbacao.Fields("Controle"))
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).NumeroAverbacao IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNumeroAverbacao", retAverbaCTE.Averbado.DadosSeguro(lnIndice).NumeroAverbacao, Recordset.TP.Text)
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).CNPJSeguradora IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroCNPJ", retAverbaCTE.Averbado.DadosSeguro(lnIndice).CNPJSeguradora, Recordset.TP.Text)
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).NomeSeguradora IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNome", retAverbaCTE.Averbado.DadosSeguro(lnIndice).NomeSeguradora, Recordset.TP.Text)
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).NumApolice IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNumeroApolice", retAverbaCTE.Averbado.DadosSeguro(lnIndice).NumApolice, Recordset.TP.Text)
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).TpMov IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroTpMov", fCommander.ValNull(retAverbaCTE.Averbado.DadosSeguro(lnIndice).TpMov, "**"), Recordset.TP.Int)
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).TpDDR IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroTpDDR", fCommander.ValNull(retAverbaCTE.Averbado.DadosSeguro(lnIndice).TpDDR, "**"), Recordset.TP.Int)
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).ValorAverbado IsNot Nothing Then
                            ' ValorAverbado arrives with a decimal point and is stored with a
                            ' comma, e.g. 1500.75 becomes 1500,75; no field type is passed to Add
                            ' for it.
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroValorAverbado", Replace(retAverbaCTE.Averbado.DadosSeguro(lnIndice).ValorAverbado, ".", ","))
                        End If
                        If retAverbaCTE.Averbado.DadosSeguro(lnIndice).RamoAverbado IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroRamoAverbado", fCommander.ValNull(retAverbaCTE.Averbado.DadosSeguro(lnIndice).RamoAverbado, "**"), Recordset.TP.Int)
                        End If
                        fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                        ' The three-argument Execute stores the built fields in the named table,
                        ' passing the terminal id.
                        dbATeM.Execute("TransportadoraAverbacaoDadosSeguro", tblTransportadoraAverbacaoDadosSeguro, fCommander.IDTerminal)
                    Next

                End If

                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    ' Success messages use LogMensagem, so only MensagemErro is extended and the
                    ' status 3 just written stays.
                    Imprime("Averbado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    Imprime("Cancelado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                End If
            Else
                ' The prefix names the action that was sent, the first pending one.
                Dim lsMensagem As String = ""
                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    lsMensagem = "Erro ao averbar CT-e: "
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    lsMensagem = "Erro ao cancelar averbação do CT-e: "
                End If

                ' Errors are joined one per line as code - description after the prefix; two
                ' errors give the prefix with the first on one line and the second on the next.
                For i = 0 To retAverbaCTE.Erros.Length - 1
                    If i <> 0 Then lsMensagem &= vbNewLine
                    lsMensagem &= retAverbaCTE.Erros(i).Codigo & " - " & retAverbaCTE.Erros(i).Descricao
                Next
                Imprime(lsMensagem, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
            End If


        Catch ex As Exception
            ' Transport failures and exceptions in the success path end here and are logged with
            ' the action's mode; the fixed text is the same for every document type.
            Imprime("Erro no envio do comando da consulta status serviço: " & ex.Message, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
        End Try
    End Sub

    '************************************************************************************
    '*                           F U N C T I O N   L e r A v e r b a c a o M D F E                                 *
    '* -------------------------------------------------------------------! INPUT! ----- *
    '*                                                                                    *
    Public Sub LerAverbacaoMDFE(byTblFilial As CentralDranolix.Net.Recordset)
        ' Same loop as the CT-e reader for MDF-e rows, with a third pending action, StatusEncerrar
        ' = 1, and per-row credentials from FilialAverbacao.
        Dim tblMDFEAverbacao As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        If fCommander.ValNull(byTblFilial.Fields("AverbacaoAverbaMDFe"), "**") = 0 Then Exit Sub

        lsSQL = "SELECT Controle,"
        lsSQL &= " ControleOrigem,"
        lsSQL &= " Chave,"
        lsSQL &= " Status,"
        lsSQL &= " StatusCancelar,"
        lsSQL &= " StatusEncerrar,"
        ' A missing GUIDFilialAverbacao comes back as Guid.Empty so AverbaMDFE can test it with
        ' one comparison; through the LEFT JOIN the credential columns of such rows are NULL.
        lsSQL &= String.Format(" ISNULL(GUIDFilialAverbacao,'{0}') AS GUIDFilialAverbacao,", Guid.Empty)
        lsSQL &= " FilialAverbacao.AverbacaoUsuario,"
        lsSQL &= " FilialAverbacao.AverbacaoSenha,"
        lsSQL &= " FilialAverbacao.AverbacaoCodigo"
        lsSQL &= " FROM TransportadoraAverbacao"
        lsSQL &= " LEFT JOIN CRP0001..FilialAverbacao AS FilialAverbacao ON TransportadoraAverbacao.GUIDFilialAverbacao = FilialAverbacao.GUID"
        lsSQL &= " WHERE DocumentoTipo = 'MDF-e'"
        lsSQL &= " AND (Status = 1 OR StatusCancelar = 1 OR StatusEncerrar = 1)"
        ' Filial is qualified because the joined FilialAverbacao table has a column of the same
        ' name.
        lsSQL &= " AND TransportadoraAverbacao.Filial = " & byTblFilial.Fields("Codigo")
        tblMDFEAverbacao.Open(lsSQL, dbATeM)

        While Not tblMDFEAverbacao.EOF

            fControle = tblMDFEAverbacao.Fields("Controle")
            Call AverbaMDFE(byTblFilial, tblMDFEAverbacao)

            tblMDFEAverbacao.MoveNext()
        End While
        fControle = 0
    End Sub

    ''' <summary>
    ''' Declares, cancels or closes one MDF-e, tested in that order, through declaraMDFe. The
    ''' closing XML is assembled from the stored event and its return. Credentials come from the
    ''' row's FilialAverbacao when it has one, else from the branch. No insurance rows are written
    ''' for MDF-e. After the call, whatever its result, own-cargo NF-e of the manifest may be queued
    ''' for registration.
    ''' </summary>
    Public Sub AverbaMDFE(byTblFilial As CentralDranolix.Net.Recordset, byTblTransportadoraAverbacao As CentralDranolix.Net.Recordset)
        Dim tblMovimentoMDFE As New CentralDranolix.Net.Recordset
        Dim tblManifestoMDFE As New CentralDranolix.Net.Recordset
        Dim retAverbaMDFE As VeldaTia.Net.AverbacaoATeM.RetornoMDFe
        Dim lsXmlDistribuicao As String = ""
        Dim tblTransportadoraAverbacaoDadosSeguro As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        ' The join to ManifestoMDFE supplies TipoEmitente for the own-cargo step; an MDF-e without
        ' a ManifestoMDFE row counts as not found.
        lsSQL = "SELECT MDFE.XML, MDFE.retConsSitMDFe, MDFE.retConsReciMDFe, MovimentoMDFE.Versao, MDFE.xmlDistribuicaoCancelamento, MDFE.encMDFe, MDFE.retEncMDFe, ManifestoMDFE.TipoEmitente "
        lsSQL &= " FROM CTE..MDFE AS MDFE"
        lsSQL &= " INNER JOIN GERAL..MovimentoMDFE AS MovimentoMDFE ON MDFE.Controle = MovimentoMDFE.Controle"
        lsSQL &= " INNER JOIN GERAL..ManifestoMDFE AS ManifestoMDFE ON MDFE.Controle = ManifestoMDFE.Controle"
        lsSQL &= " WHERE MDFE.Controle = " & byTblTransportadoraAverbacao.Fields("ControleOrigem")
        tblMovimentoMDFE.Open(lsSQL, dbATeM)
        If tblMovimentoMDFE.EOF Then
            Imprime("XML do MDF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagemStatus)
            Exit Sub
        End If

        ' Same precedence as for CT-e: a pending declaration wins over cancel, and cancel over
        ' closing.
        If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
            fImprimeErroModo = Imprime_Modo.LogMensagemStatus

            ' XML normal
            If tblMovimentoMDFE.Fields("retConsSitMDFe") <> "" Then
                lsXmlDistribuicao = RetornaXMLDistribuicaoMDFE(tblMovimentoMDFE.Fields("xml"), tblMovimentoMDFE.Fields("retConsSitMDFe"), byTblTransportadoraAverbacao.Fields("Chave"), tblMovimentoMDFE.Fields("Versao"))
            Else
                lsXmlDistribuicao = RetornaXMLDistribuicaoMDFE(tblMovimentoMDFE.Fields("xml"), tblMovimentoMDFE.Fields("retConsReciMDFe"), byTblTransportadoraAverbacao.Fields("Chave"), tblMovimentoMDFE.Fields("Versao"))
            End If

            If lsXmlDistribuicao = "" Then
                Imprime("XML do MDF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
            fImprimeErroModo = Imprime_Modo.LogMensagemStatusCancelar

            ' Pegando XML de cancelamento de distribuição
            lsXmlDistribuicao = tblMovimentoMDFE.Fields("xmlDistribuicaoCancelamento")

            If lsXmlDistribuicao = "" Then
                Imprime("XML do cancelamento do MDF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        ElseIf byTblTransportadoraAverbacao.Fields("StatusEncerrar") = 1 Then
            fImprimeErroModo = Imprime_Modo.LogMensagemStatusEncerrar

            ' Closing uses the encMDFe event and its retEncMDFe return, not the authorization
            ' return.
            lsXmlDistribuicao = GerarXMLDistribuicaoEventoMDFe(tblMovimentoMDFE.Fields("encMDFe"), tblMovimentoMDFE.Fields("retEncMDFe"), tblMovimentoMDFE.Fields("Versao"))

            If lsXmlDistribuicao = "" Then
                Imprime("XML do encerramento do MDF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        End If


        Try
            ' Guid.Empty means no FilialAverbacao link, so branch credentials are sent; otherwise
            ' the credentials joined in LerAverbacaoMDFE are used.
            If CType(byTblTransportadoraAverbacao.Fields("GUIDFilialAverbacao"), Guid) = Guid.Empty Then
                retAverbaMDFE = fWebService.declaraMDFe(byTblFilial.Fields("AverbacaoUsuario"), byTblFilial.Fields("AverbacaoSenha"), byTblFilial.Fields("AverbacaoCodigo"), lsXmlDistribuicao)
            Else
                retAverbaMDFE = fWebService.declaraMDFe(byTblTransportadoraAverbacao.Fields("AverbacaoUsuario"), byTblTransportadoraAverbacao.Fields("AverbacaoSenha"), byTblTransportadoraAverbacao.Fields("AverbacaoCodigo"), lsXmlDistribuicao)
            End If

            If retAverbaMDFE.Erros Is Nothing Then
                tblTransportadoraAverbacaoDadosSeguro.Clear()

                ' Only the action that was sent, the first pending one, is set to 3.
                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("Status", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocolo", retAverbaMDFE.Declarado.Protocolo, Recordset.TP.Text)
                    ' The date comes from Declarado.dhChancela, where the CT-e path reads
                    ' Averbado.dhAverbacao.
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoData", retAverbaMDFE.Declarado.dhChancela, Recordset.TP.DateTime)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("StatusCancelar", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocoloCancelar", retAverbaMDFE.Declarado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoDataCancelar", retAverbaMDFE.Declarado.dhChancela, Recordset.TP.DateTime)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusEncerrar") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("StatusEncerrar", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocoloEncerrar", retAverbaMDFE.Declarado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoDataEncerrar", retAverbaMDFE.Declarado.dhChancela, Recordset.TP.DateTime)
                End If
                fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblTransportadoraAverbacaoDadosSeguro.Update() & " WHERE Controle = " & byTblTransportadoraAverbacao.Fields("Controle"))

                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    Imprime("Declarado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    Imprime("Cancelado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusEncerrar") = 1 Then
                    Imprime("Encerrado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                End If
            Else
                ' The prefix follows the same precedence as above, so it names the action that was
                ' sent.
                Dim lsMensagem As String = ""
                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    lsMensagem = "Erro ao declarar MDF-e: "
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    lsMensagem = "Erro ao cancelar declaração do MDF-e: "
                ElseIf byTblTransportadoraAverbacao.Fields("StatusEncerrar") = 1 Then
                    lsMensagem = "Erro ao encerrar declaração do MDF-e: "
                End If

                For i = 0 To retAverbaMDFE.Erros.Length - 1
                    If i <> 0 Then lsMensagem &= vbNewLine
                    lsMensagem &= retAverbaMDFE.Erros(i).Codigo & " - " & retAverbaMDFE.Erros(i).Descricao
                Next
                Imprime(lsMensagem, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
            End If

            ' Runs after both the success and the error branch. NF-e are queued only when the
            ' branch enables own-cargo NF-e and the manifest's TipoEmitente is 2.
            If fCommander.ValNull(byTblFilial.Fields("AverbacaoAverbaNFeCargaPropria"), "**") = 1 And fCommander.ValNull(tblMovimentoMDFE.Fields("TipoEmitente"), "**") = 2 Then
                ' Lists the NF-e referenced by the manifest, matched by key, limited to
                ' MovimentoNFE rows with Status > 0 that also exist in the NFE table; unqualified
                ' names resolve in the connection's current database.
                lsSQL = "SELECT MovimentoNFE.Controle, MovimentoNFE.FilialNFE, MovimentoNFE.DataNFE, MovimentoNFE.SerieNFE, MovimentoNFE.NotaNFE, MovimentoNFE.Chave"
                lsSQL &= " FROM ManifestoMDFEDocumentos"
                lsSQL &= " INNER JOIN MovimentoNFE ON ManifestoMDFEDocumentos.Chave = MovimentoNFE.Chave AND Status > 0"
                lsSQL &= " INNER JOIN NFE..NFE AS NFE ON MovimentoNFE.Controle = NFE.Controle"
                lsSQL &= " WHERE ManifestoMDFEDocumentos.ControleMDFE = " & byTblTransportadoraAverbacao.Fields("ControleOrigem")
                tblManifestoMDFE.Open(lsSQL, dbATeM)
                If Not tblManifestoMDFE.EOF Then
                    ' Called with byCancelar False: each NF-e gets a pending registration row or
                    ' has its existing row set back to pending.
                    Call GravaAverbacaoNFe(byTblFilial, tblManifestoMDFE, False)
                End If
            End If

        Catch ex As Exception
            Imprime("Erro no envio do comando da consulta status serviço: " & ex.Message, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
        End Try
    End Sub

    ''' <summary>
    ''' Queues NF-e for registration or cancellation. For each movement it looks for an NF-e
    ''' averbação by ControleOrigem: if found, Status (or StatusCancelar) is set to 1 unless it
    ''' already is 1 or 3, so a row left at 2 by an error is retried; if not found, a new row with
    ''' Status = 1 is written with branch, date, series, number and key from the movement. In cancel
    ''' mode a movement with no row stops the walk, leaving later movements unvisited.
    ''' </summary>
    Private Sub GravaAverbacaoNFe(byTblFilial As CentralDranolix.Net.Recordset, byTblMovimentoNFE As CentralDranolix.Net.Recordset, Optional byCancelar As Boolean = False)
        Dim tblTransportadoraAverbacao As New CentralDranolix.Net.Recordset
        Dim tblAux As New CentralDranolix.Net.Recordset

        While Not byTblMovimentoNFE.EOF
            ' Reopened for each movement; only whether a row exists is used.
            tblTransportadoraAverbacao.Open("SELECT Controle FROM TransportadoraAverbacao WHERE ControleOrigem = " & byTblMovimentoNFE.Fields("Controle") & " AND DocumentoTipo = 'NF-e'", dbATeM)
            If Not tblTransportadoraAverbacao.EOF Then
                If byCancelar Then
                    tblAux.Add("", Nothing)
                    tblAux.Add("StatusCancelar", 1, Recordset.TP.Int)
                    fCommander.AtribuirDataOperador(tblAux)
                    ' The WHERE repeats the lookup, so every matching row is updated, not only the
                    ' first one found.
                    dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblAux.Update(False) & " WHERE ControleOrigem = " & byTblMovimentoNFE.Fields("Controle") & " AND DocumentoTipo = 'NF-e' AND StatusCancelar NOT IN (1,3)")
                Else
                    tblAux.Add("", Nothing)
                    tblAux.Add("Status", 1, Recordset.TP.Int)
                    fCommander.AtribuirDataOperador(tblAux)
                    dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblAux.Update(False) & " WHERE ControleOrigem = " & byTblMovimentoNFE.Fields("Controle") & " AND DocumentoTipo = 'NF-e' AND Status NOT IN (1,3)")
                End If
            Else
                If byCancelar Then
                    Exit While
                End If

                tblAux.Add("", Nothing)
                tblAux.Add("ControleOrigem", byTblMovimentoNFE.Fields("Controle"))
                tblAux.Add("DocumentoTipo", "NF-e", Recordset.TP.Text)
                tblAux.Add("Status", 1, Recordset.TP.Int)
                ' Filial is the NF-e's own branch, which may differ from the branch being
                ' processed; the row is sent when LerAverbacaoNFE runs for that branch.
                tblAux.Add("Filial", byTblMovimentoNFE.Fields("FilialNFE"), Recordset.TP.Int)
                tblAux.Add("Data", byTblMovimentoNFE.Fields("DataNFE"), Recordset.TP.DateTime)
                tblAux.Add("Serie", byTblMovimentoNFE.Fields("SerieNFE"), Recordset.TP.Text)
                tblAux.Add("Numero", byTblMovimentoNFE.Fields("NotaNFE"), Recordset.TP.Int)
                tblAux.Add("Chave", byTblMovimentoNFE.Fields("Chave"), Recordset.TP.Text)
                fCommander.AtribuirDataOperador(tblAux)
                dbATeM.Execute("TransportadoraAverbacao", tblAux, fCommander.IDTerminal)

            End If

            byTblMovimentoNFE.MoveNext()
        End While
    End Sub

    '************************************************************************************
    '*                           F U N C T I O N   L e r A v e r b a c a o N F E                                 *
    '* -------------------------------------------------------------------! INPUT! ----- *
    '*                                                                                    *
    Public Sub LerAverbacaoNFE(byTblFilial As CentralDranolix.Net.Recordset)
        ' Reads pending NF-e rows (Status = 1 or StatusCancelar = 1) of the branch when its
        ' own-cargo NF-e flag is on, including rows that GravaAverbacaoNFe queued earlier in the
        ' same pass.
        Dim tblTransportadoraAverbacao As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        If fCommander.ValNull(byTblFilial.Fields("AverbacaoAverbaNFeCargaPropria"), "**") = 0 Then Exit Sub

        lsSQL = "SELECT Controle, ControleOrigem, Chave, Status, StatusCancelar" &
                " FROM TransportadoraAverbacao" &
                " WHERE DocumentoTipo = 'NF-e'" &
                " AND (Status = 1 OR StatusCancelar = 1)" &
                " AND Filial = " & byTblFilial.Fields("Codigo")
        tblTransportadoraAverbacao.Open(lsSQL, dbATeM)

        While Not tblTransportadoraAverbacao.EOF

            fControle = tblTransportadoraAverbacao.Fields("Controle")
            Call AverbaNFE(byTblFilial, tblTransportadoraAverbacao)

            tblTransportadoraAverbacao.MoveNext()
        End While
        fControle = 0
    End Sub

    ''' <summary>
    ''' Same flow as AverbaCTE for an NF-e: stored XML from the NFE database, distribution built by
    ''' RetornaXMLDistribuicaoNFe, sent through averbaNFe, then status 3 with protocol, date and
    ''' replaced insurance rows on success, or the error status in the action's column.
    ''' </summary>
    Public Sub AverbaNFE(byTblFilial As CentralDranolix.Net.Recordset, byTblTransportadoraAverbacao As CentralDranolix.Net.Recordset)
        Dim tblMovimentoNFE As New CentralDranolix.Net.Recordset
        Dim retAverbaNFE As VeldaTia.Net.AverbacaoATeM.Retorno
        Dim lsXmlDistribuicao As String = ""
        Dim tblTransportadoraAverbacaoDadosSeguro As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        lsSQL = "SELECT NFE.XML, NFE.retConsSitNFe, NFE.retConsReciNFe, MovimentoNFE.Versao, NFE.xmlDistribuicaoCancelamento "
        lsSQL &= " FROM NFE..NFE AS NFE"
        lsSQL &= " INNER JOIN GERAL..MovimentoNFE AS MovimentoNFE ON NFE.Controle = MovimentoNFE.Controle"
        lsSQL &= " WHERE NFE.Controle = " & byTblTransportadoraAverbacao.Fields("ControleOrigem")
        tblMovimentoNFE.Open(lsSQL, dbATeM)
        If tblMovimentoNFE.EOF Then
            Imprime("XML da NF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagemStatus)
            Exit Sub
        End If

        If byTblTransportadoraAverbacao.Fields("Status") = 1 Then 'Avergar NFe
            fImprimeErroModo = Imprime_Modo.LogMensagemStatus

            ' XML normal
            If tblMovimentoNFE.Fields("retConsSitNFe") <> "" Then
                ' As for CT-e, the situation return wins over the receipt return when both exist.
                lsXmlDistribuicao = RetornaXMLDistribuicaoNFe(tblMovimentoNFE.Fields("xml"), tblMovimentoNFE.Fields("retConsSitNFe"), byTblTransportadoraAverbacao.Fields("Chave"), tblMovimentoNFE.Fields("Versao"))
            Else
                lsXmlDistribuicao = RetornaXMLDistribuicaoNFe(tblMovimentoNFE.Fields("xml"), tblMovimentoNFE.Fields("retConsReciNFe"), byTblTransportadoraAverbacao.Fields("Chave"), tblMovimentoNFE.Fields("Versao"))
            End If

            If lsXmlDistribuicao = "" Then
                Imprime("XML do NF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
            ' The cancellation sends the stored distribution XML unchanged.
            fImprimeErroModo = Imprime_Modo.LogMensagemStatusCancelar

            ' Pegando XML de cancelamento de distribuição
            lsXmlDistribuicao = tblMovimentoNFE.Fields("xmlDistribuicaoCancelamento")

            If lsXmlDistribuicao = "" Then
                Imprime("XML do cancelamento do NF-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        End If


        Try
            ' Branch credentials are used, as for CT-e; there is no per-row credential lookup for
            ' NF-e.
            retAverbaNFE = fWebService.averbaNFe(byTblFilial.Fields("AverbacaoUsuario"), byTblFilial.Fields("AverbacaoSenha"), byTblFilial.Fields("AverbacaoCodigo"), lsXmlDistribuicao)

            If retAverbaNFE.Erros Is Nothing Then
                tblTransportadoraAverbacaoDadosSeguro.Clear()

                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("Status", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocolo", retAverbaNFE.Averbado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoData", retAverbaNFE.Averbado.dhAverbacao, Recordset.TP.DateTime)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("StatusCancelar", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocoloCancelar", retAverbaNFE.Averbado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoDataCancelar", retAverbaNFE.Averbado.dhAverbacao, Recordset.TP.DateTime)
                End If
                fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblTransportadoraAverbacaoDadosSeguro.Update() & " WHERE Controle = " & byTblTransportadoraAverbacao.Fields("Controle"))

                ' Same replace-not-merge rule for insurance rows as in AverbaCTE.
                If Not retAverbaNFE.Averbado.DadosSeguro Is Nothing Then
                    dbATeM.Execute("DELETE FROM TransportadoraAverbacaoDadosSeguro WHERE ControleAverbacao = " & byTblTransportadoraAverbacao.Fields("Controle"))

                    For lnIndice As Integer = 0 To retAverbaNFE.Averbado.DadosSeguro.Length - 1
                        tblTransportadoraAverbacaoDadosSeguro.Clear()
                        tblTransportadoraAverbacaoDadosSeguro.Add("ControleAverbacao", byTblTransportadoraAverbacao.Fields("Controle"))
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).NumeroAverbacao IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNumeroAverbacao", retAverbaNFE.Averbado.DadosSeguro(lnIndice).NumeroAverbacao, Recordset.TP.Text)
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).CNPJSeguradora IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroCNPJ", retAverbaNFE.Averbado.DadosSeguro(lnIndice).CNPJSeguradora, Recordset.TP.Text)
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).NomeSeguradora IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNome", retAverbaNFE.Averbado.DadosSeguro(lnIndice).NomeSeguradora, Recordset.TP.Text)
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).NumApolice IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNumeroApolice", retAverbaNFE.Averbado.DadosSeguro(lnIndice).NumApolice, Recordset.TP.Text)
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).TpMov IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroTpMov", fCommander.ValNull(retAverbaNFE.Averbado.DadosSeguro(lnIndice).TpMov, "**"), Recordset.TP.Int)
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).TpDDR IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroTpDDR", fCommander.ValNull(retAverbaNFE.Averbado.DadosSeguro(lnIndice).TpDDR, "**"), Recordset.TP.Int)
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).ValorAverbado IsNot Nothing Then
                            ' Decimal point turned into a comma before storing, as in AverbaCTE.
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroValorAverbado", Replace(retAverbaNFE.Averbado.DadosSeguro(lnIndice).ValorAverbado, ".", ","))
                        End If
                        If retAverbaNFE.Averbado.DadosSeguro(lnIndice).RamoAverbado IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroRamoAverbado", fCommander.ValNull(retAverbaNFE.Averbado.DadosSeguro(lnIndice).RamoAverbado, "**"), Recordset.TP.Int)
                        End If
                        fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                        dbATeM.Execute("TransportadoraAverbacaoDadosSeguro", tblTransportadoraAverbacaoDadosSeguro, fCommander.IDTerminal)
                    Next

                End If

                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    Imprime("Averbado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    Imprime("Cancelado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                End If
            Else
                Dim lsMensagem As String = ""
                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    lsMensagem = "Erro ao averbar NF-e: "
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    lsMensagem = "Erro ao cancelar averbação da NF-e: "
                End If

                For i = 0 To retAverbaNFE.Erros.Length - 1
                    If i <> 0 Then lsMensagem &= vbNewLine
                    lsMensagem &= retAverbaNFE.Erros(i).Codigo & " - " & retAverbaNFE.Erros(i).Descricao
                Next
                Imprime(lsMensagem, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
            End If

        Catch ex As Exception
            Imprime("Erro no envio do comando da consulta status serviço: " & ex.Message, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
        End Try
    End Sub

    '************************************************************************************
    '*                           F U N C T I O N   L e r A v e r b a c a o O c r d e m C                                 *
    '* -------------------------------------------------------------------! INPUT! ----- *
    '*                                                                                    *
    Public Sub LerAverbacaoOrdemColeta(byTblFilial As CentralDranolix.Net.Recordset)
        ' Reads pending collection-order rows (DocumentoTipo OC); for these ControleOrigem is the
        ' TransportadoraColeta Controle, not a stored electronic document.
        Dim tblTransportadoraAverbacao As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        If fCommander.ValNull(byTblFilial.Fields("AverbacaoAverbaOrdemColeta"), "**") = 0 Then Exit Sub

        lsSQL = "SELECT Controle, ControleOrigem, Chave, Status, StatusCancelar" &
                " FROM TransportadoraAverbacao" &
                " WHERE DocumentoTipo = 'OC'" &
                " AND (Status = 1 OR StatusCancelar = 1)" &
                " AND Filial = " & byTblFilial.Fields("Codigo")
        tblTransportadoraAverbacao.Open(lsSQL, dbATeM)

        While Not tblTransportadoraAverbacao.EOF

            fControle = tblTransportadoraAverbacao.Fields("Controle")
            Call AverbaOrdemColeta(byTblFilial, tblTransportadoraAverbacao)

            tblTransportadoraAverbacao.MoveNext()
        End While
        fControle = 0
    End Sub

    ''' <summary>
    ''' Collection orders have no stored XML, so both documents are generated from the database: a
    ''' CT-e-shaped document for registration and a cancellation return for cancellation. They go
    ''' through the CT-e service call and the result is recorded as for a CT-e. fImprimeErroModo is
    ''' set before the generators run, because they report their own failures through Imprime with
    ''' fControle and that mode.
    ''' </summary>
    Public Sub AverbaOrdemColeta(byTblFilial As CentralDranolix.Net.Recordset, byTblTransportadoraAverbacao As CentralDranolix.Net.Recordset)
        Dim retAverbaOC As VeldaTia.Net.AverbacaoATeM.Retorno
        Dim lsXmlDistribuicao As String = ""
        Dim tblTransportadoraAverbacaoDadosSeguro As New CentralDranolix.Net.Recordset

        If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
            fImprimeErroModo = Imprime_Modo.LogMensagemStatus

            ' XML normal
            lsXmlDistribuicao = RetornaXMLOrdemColeta(byTblTransportadoraAverbacao.Fields("ControleOrigem"))

            ' An empty result means the generator already logged the specific cause; this adds a
            ' second entry to the same row.
            If lsXmlDistribuicao = "" Then
                Imprime("XML do CT-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
            fImprimeErroModo = Imprime_Modo.LogMensagemStatusCancelar

            ' Pegando XML de cancelamento de distribuição
            lsXmlDistribuicao = RetornaXMLOrdemColetaCancelamento(byTblTransportadoraAverbacao.Fields("ControleOrigem"))

            If lsXmlDistribuicao = "" Then
                Imprime("XML do cancelamento do CT-e não encontrado.", byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
                Exit Sub
            End If
        End If


        Try
            ' averbaCTe is used for the order as well; the generated document is shaped as a
            ' cteProc.
            retAverbaOC = fWebService.averbaCTe(byTblFilial.Fields("AverbacaoUsuario"), byTblFilial.Fields("AverbacaoSenha"), byTblFilial.Fields("AverbacaoCodigo"), lsXmlDistribuicao)

            If retAverbaOC.Erros Is Nothing Then
                tblTransportadoraAverbacaoDadosSeguro.Clear()

                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("Status", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocolo", retAverbaOC.Averbado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoData", retAverbaOC.Averbado.dhAverbacao, Recordset.TP.DateTime)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    tblTransportadoraAverbacaoDadosSeguro.Add("StatusCancelar", 3)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoProtocoloCancelar", retAverbaOC.Averbado.Protocolo, Recordset.TP.Text)
                    tblTransportadoraAverbacaoDadosSeguro.Add("AverbacaoDataCancelar", retAverbaOC.Averbado.dhAverbacao, Recordset.TP.DateTime)
                End If
                fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                dbATeM.Execute("UPDATE TransportadoraAverbacao " & tblTransportadoraAverbacaoDadosSeguro.Update() & " WHERE Controle = " & byTblTransportadoraAverbacao.Fields("Controle"))

                ' Same replace-not-merge rule for insurance rows as in AverbaCTE.
                If Not retAverbaOC.Averbado.DadosSeguro Is Nothing Then
                    dbATeM.Execute("DELETE FROM TransportadoraAverbacaoDadosSeguro WHERE ControleAverbacao = " & byTblTransportadoraAverbacao.Fields("Controle"))

                    For lnIndice As Integer = 0 To retAverbaOC.Averbado.DadosSeguro.Length - 1
                        tblTransportadoraAverbacaoDadosSeguro.Clear()
                        tblTransportadoraAverbacaoDadosSeguro.Add("ControleAverbacao", byTblTransportadoraAverbacao.Fields("Controle"))
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).NumeroAverbacao IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNumeroAverbacao", retAverbaOC.Averbado.DadosSeguro(lnIndice).NumeroAverbacao, Recordset.TP.Text)
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).CNPJSeguradora IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroCNPJ", retAverbaOC.Averbado.DadosSeguro(lnIndice).CNPJSeguradora, Recordset.TP.Text)
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).NomeSeguradora IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNome", retAverbaOC.Averbado.DadosSeguro(lnIndice).NomeSeguradora, Recordset.TP.Text)
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).NumApolice IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroNumeroApolice", retAverbaOC.Averbado.DadosSeguro(lnIndice).NumApolice, Recordset.TP.Text)
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).TpMov IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroTpMov", fCommander.ValNull(retAverbaOC.Averbado.DadosSeguro(lnIndice).TpMov, "**"), Recordset.TP.Int)
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).TpDDR IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroTpDDR", fCommander.ValNull(retAverbaOC.Averbado.DadosSeguro(lnIndice).TpDDR, "**"), Recordset.TP.Int)
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).ValorAverbado IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroValorAverbado", Replace(retAverbaOC.Averbado.DadosSeguro(lnIndice).ValorAverbado, ".", ","))
                        End If
                        If retAverbaOC.Averbado.DadosSeguro(lnIndice).RamoAverbado IsNot Nothing Then
                            tblTransportadoraAverbacaoDadosSeguro.Add("SeguroRamoAverbado", fCommander.ValNull(retAverbaOC.Averbado.DadosSeguro(lnIndice).RamoAverbado, "**"), Recordset.TP.Int)
                        End If
                        fCommander.AtribuirDataOperador(tblTransportadoraAverbacaoDadosSeguro)

                        dbATeM.Execute("TransportadoraAverbacaoDadosSeguro", tblTransportadoraAverbacaoDadosSeguro, fCommander.IDTerminal)
                    Next

                End If

                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    Imprime("Averbado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    Imprime("Cancelado com sucesso!", byTblTransportadoraAverbacao.Fields("Controle"), Imprime_Modo.LogMensagem)
                End If
            Else
                Dim lsMensagem As String = ""
                If byTblTransportadoraAverbacao.Fields("Status") = 1 Then
                    lsMensagem = "Erro ao averbar Coleta: "
                ElseIf byTblTransportadoraAverbacao.Fields("StatusCancelar") = 1 Then
                    lsMensagem = "Erro ao cancelar averbação do Coleta: "
                End If

                For i = 0 To retAverbaOC.Erros.Length - 1
                    If i <> 0 Then lsMensagem &= vbNewLine
                    lsMensagem &= retAverbaOC.Erros(i).Codigo & " - " & retAverbaOC.Erros(i).Descricao
                Next
                Imprime(lsMensagem, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
            End If


        Catch ex As Exception
            Imprime("Erro no envio do comando da consulta status serviço: " & ex.Message, byTblTransportadoraAverbacao.Fields("Controle"), fImprimeErroModo)
        End Try
    End Sub

    ''' <summary>
    ''' Builds, by string concatenation, a cteProc-shaped document for a collection order from
    ''' TransportadoraColeta and its joins: fixed mod 97, series 1 and type, modal and service
    ''' codes, the order number as nCT, the parties with municipality codes and UF, and the amount
    ''' to receive as cargo value. Returns an empty string after logging when the order or its other
    ''' payer is not found. Only xNome and xFant are escaped; other values are inserted as read.
    ''' </summary>
    Public Function RetornaXMLOrdemColeta(byControleColeta As Double)
        Dim lsXml As String = ""
        Dim lsXMLObs As String = ""
        Dim lsXMLObsContribuinte As String = ""
        Dim tblMovimentoCTE As New CentralDranolix.Net.Recordset
        Dim tblFornecedor As New CentralDranolix.Net.Recordset
        Dim lsSQL As String

        ' Default result, so each Exit Function below returns an empty string.
        RetornaXMLOrdemColeta = ""

        lsSQL = "SELECT Emitente.Documento AS DocEmitente, Emitente.UF AS UFEmitente, CidadeEmitente.CodigoMunicipioFOL AS EmitenteIBGE, Emitente.AmbienteCTE,"
        lsSQL &= " Destinatario.Documento AS DocDestinatario, Destinatario.UF AS UFDestinatario, CidadeDestinatario.CodigoMunicipioFOL AS DestinatarioIBGE, Destinatario.CodPais AS CodPaisDestinatario,"
        lsSQL &= " Remetente.Documento AS DocRemetente, Remetente.UF AS UFRemetente, CidadeRemetente.CodigoMunicipioFOL AS RemetenteIBGE, Remetente.CodPais AS CodPaisRemetente,"
        lsSQL &= " TransportadoraColeta.Numero, TransportadoraColeta.DataColeta, TransportadoraColeta.Placa, TransportadoraColeta.Motorista, TransportadoraColeta.TomadorOutros, TransportadoraColeta.HoraColetaI, TransportadoraColeta.TotalAReceber, TransportadoraColeta.Tomador, TransportadoraColeta.Observacao, Origem.CodigoMunicipioFOL AS OrigemIBGE, Origem.UF AS UFOrigem, Destino.CodigoMunicipioFOL AS DestinoIBGE, Destino.UF AS UFDestino"
        lsSQL &= " FROM TransportadoraColeta"
        lsSQL &= " INNER JOIN CRP0001..Filial AS Emitente ON Emitente.Codigo = TransportadoraColeta.Filial"
        lsSQL &= " INNER JOIN Cidade AS CidadeEmitente ON CidadeEmitente.Codigo = Emitente.CodigoCidade"
        lsSQL &= " INNER JOIN Forcli AS Destinatario ON Destinatario.Codigo = TransportadoraColeta.Destinatario"
        lsSQL &= " INNER JOIN Cidade AS CidadeDestinatario ON CidadeDestinatario.Codigo = Destinatario.CodigoCidade"
        lsSQL &= " INNER JOIN ForCli AS Remetente ON Remetente.Codigo = TransportadoraColeta.Remetente"
        lsSQL &= " INNER JOIN Cidade AS CidadeRemetente ON CidadeRemetente.Codigo = Remetente.CodigoCidade"
        lsSQL &= " INNER JOIN Cidade AS Origem ON TransportadoraColeta.OrigemPrestacao = Origem.Codigo"
        lsSQL &= " INNER JOIN Cidade AS Destino ON TransportadoraColeta.DestinoPrestacao = Destino.Codigo"
        ' Every join is INNER: a missing branch, party, city or origin or destination city makes
        ' the order count as not found.
        lsSQL &= " WHERE Controle = " & byControleColeta
        tblMovimentoCTE.Open(lsSQL, dbATeM)
        If Not tblMovimentoCTE.EOF Then

            lsXml = "<?xml version=""1.0""?>"
            lsXml = lsXml & "<cteProc>"
            lsXml = lsXml & "<CTe>"
            lsXml = lsXml & "<infCte>"
            lsXml = lsXml & "<ide>"
            lsXml = lsXml & "<mod>97</mod>"
            lsXml = lsXml & "<serie>1</serie>"
            lsXml = lsXml & "<nCT>" & tblMovimentoCTE.Fields("Numero") & "</nCT>"
            ' Date from DataColeta and time from HoraColetaI, with a fixed -03:00 offset appended
            ' whatever the server's time zone; a collection at 08:30 gives the date,
            ' T08:30:00-03:00.
            lsXml = lsXml & "<dhEmi>" & Format(tblMovimentoCTE.Fields("DataColeta"), "yyyy-MM-dd") & "T" & Format(tblMovimentoCTE.Fields("HoraColetaI"), "HH:mm:ss") & "-03:00" & "</dhEmi>"
            ' AmbienteCTE 1 gives tpAmb 1; any other value gives 2.
            If tblMovimentoCTE.Fields("AmbienteCTE") = 1 Then
                lsXml = lsXml & "<tpAmb>1</tpAmb>"
            Else
                lsXml = lsXml & "<tpAmb>2</tpAmb>"
            End If
            lsXml = lsXml & "<tpCTe>0</tpCTe>"
            lsXml = lsXml & "<modal>1</modal>"
            lsXml = lsXml & "<tpServ>0</tpServ>"
            lsXml = lsXml & "<cMunIni>" & tblMovimentoCTE.Fields("OrigemIBGE") & "</cMunIni>"
            lsXml = lsXml & "<UFIni>" & tblMovimentoCTE.Fields("UFOrigem") & "</UFIni>"
            lsXml = lsXml & "<cMunFim>" & tblMovimentoCTE.Fields("DestinoIBGE") & "</cMunFim>"
            lsXml = lsXml & "<UFFim>" & tblMovimentoCTE.Fields("UFDestino") & "</UFFim>"

            ' Tomador 4 means the payer is the ForCli record in TomadorOutros, written in full
            ' under toma04; any other value is written as the code alone under toma03.
            If tblMovimentoCTE.Fields("Tomador") <> 4 Then
                ' Outro tomador
                lsXml = lsXml & "<toma03>"
                lsXml = lsXml & "<toma>" & tblMovimentoCTE.Fields("Tomador") & "</toma>"
                lsXml = lsXml & "</toma03>"
            Else
                'Busca fornecedor do tomador outros
                lsSQL = "SELECT *, Cidade.Nome AS NomeCidade, LivPaises.Nome AS NomePais"
                lsSQL &= " FROM ForCli"
                lsSQL &= " INNER JOIN Cidade ON Cidade.Codigo = Forcli.CodigoCidade"
                lsSQL &= " INNER JOIN LivPaises ON LivPaises.Codigo = Forcli.CodPais"
                lsSQL &= " WHERE ForCli.Codigo = " & tblMovimentoCTE.Fields("TomadorOutros")
                tblFornecedor.Open(lsSQL, dbATeM)
                If Not tblFornecedor.EOF Then
                    lsXml = lsXml & "<toma04>"
                    lsXml = lsXml & "<toma>4</toma>"
                    ' An 18-character document is sent as CNPJ with all non-alphanumerics removed;
                    ' any other length goes out as CPF through SoNumeros, so a 14-character
                    ' formatted CPF takes the CPF branch.
                    If Len(tblFornecedor.Fields("Documento")) = 18 Then
                        lsXml = lsXml & "<CNPJ>" & System.Text.RegularExpressions.Regex.Replace(tblFornecedor.Fields("Documento").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ>"
                    Else
                        lsXml = lsXml & "<CPF>" & fCommander.SoNumeros(tblFornecedor.Fields("Documento")) & "</CPF>"
                    End If
                    lsXml = lsXml & "<IE>" & tblFornecedor.Fields("IE") & "</IE>"
                    ' Appending an empty string turns the field into a string for Escape, which
                    ' replaces XML special characters such as ampersand and less-than.
                    lsXml = lsXml & "<xNome>" & System.Security.SecurityElement.Escape(tblFornecedor.Fields("Nome") & "") & "</xNome>"
                    lsXml = lsXml & "<xFant>" & System.Security.SecurityElement.Escape(tblFornecedor.Fields("RazaoSocial") & "") & "</xFant>"
                    lsXml = lsXml & "<enderToma>"
                    lsXml = lsXml & "<xLgr>" & tblFornecedor.Fields("Endereco") & "</xLgr>"
                    lsXml = lsXml & "<nro>" & tblFornecedor.Fields("NumeroEndereco") & "</nro>"
                    lsXml = lsXml & "<xBairro>" & tblFornecedor.Fields("Bairro") & "</xBairro>"
                    lsXml = lsXml & "<cMun>" & tblFornecedor.Fields("CodigoMunicipioFOL") & "</cMun>"
                    lsXml = lsXml & "<xMun>" & tblFornecedor.Fields("NomeCidade") & "</xMun>"
                    lsXml = lsXml & "<CEP>" & fCommander.SoNumeros(tblFornecedor.Fields("CEP")) & "</CEP>"
                    lsXml = lsXml & "<UF>" & tblFornecedor.Fields("UF") & "</UF>"
                    lsXml = lsXml & "<cPais>" & tblFornecedor.Fields("CodPais") & "</cPais>"
                    lsXml = lsXml & "<xPais>" & tblFornecedor.Fields("NomePais") & "</xPais>"
                    lsXml = lsXml & "</enderToma>"
                    lsXml = lsXml & "</toma04>"
                Else
                    ' Logged on the current row with the action's mode; the empty return then
                    ' makes AverbaOrdemColeta log once more.
                    Imprime("Tomador não encontrado.", fControle, fImprimeErroModo)
                    Exit Function
                End If
            End If

            lsXml = lsXml & "</ide>"

            If fCommander.ValNull(tblMovimentoCTE.Fields("Observacao"), "") <> "" Then
                ' The observation is cut to its first 2000 characters.
                lsXMLObs = "<xObs>" & Left(tblMovimentoCTE.Fields("Observacao"), 2000) & "</xObs>"
            End If

            ' Both default settings must be non-empty for the custom ObsCont; they are read again
            ' to fill the element.
            If fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEMovtoObservacaoContribuinteCampo", dbATeM), "") <> "" And
               fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEMovtoObservacaoContribuinteTexto", dbATeM), "") <> "" Then
                lsXMLObsContribuinte = lsXMLObsContribuinte & "<ObsCont>"
                lsXMLObsContribuinte = lsXMLObsContribuinte & "<xCampo>" & fCommander.BuscaEntradaPadrao("CTEMovtoObservacaoContribuinteCampo", dbATeM) & "</xCampo>"
                lsXMLObsContribuinte = lsXMLObsContribuinte & "<xTexto>" & fCommander.BuscaEntradaPadrao("CTEMovtoObservacaoContribuinteTexto", dbATeM) & "</xTexto>"
                lsXMLObsContribuinte = lsXMLObsContribuinte & "</ObsCont>"
            End If

            ' PLACA with the order's plate is added only when the default setting
            ' CTEMovtoObsContribuintePlaca is 1.
            If fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEMovtoObsContribuintePlaca", dbATeM), 0) = 1 Then
                lsXMLObsContribuinte = lsXMLObsContribuinte & "<ObsCont>"
                lsXMLObsContribuinte = lsXMLObsContribuinte & "<xCampo>PLACA</xCampo>"
                lsXMLObsContribuinte = lsXMLObsContribuinte & "<xTexto>" & tblMovimentoCTE.Fields("Placa") & "</xTexto>"
                lsXMLObsContribuinte = lsXMLObsContribuinte & "</ObsCont>"
            End If

            ' tblFornecedor is reused to read the driver's document from Vendedor; with no driver
            ' row the CPFMOTORISTA entry is simply omitted.
            tblFornecedor.Open("SELECT Documento FROM Vendedor WHERE Codigo = " & tblMovimentoCTE.Fields("Motorista"), dbATeM)
            If Not tblFornecedor.EOF Then
                If fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEMovtoObsContribuinteCPFMotorista", dbATeM), 0) = 1 Then
                    lsXMLObsContribuinte = lsXMLObsContribuinte & "<ObsCont>"
                    lsXMLObsContribuinte = lsXMLObsContribuinte & "<xCampo>CPFMOTORISTA</xCampo>"
                    lsXMLObsContribuinte = lsXMLObsContribuinte & "<xTexto>" & fCommander.SoNumeros(tblFornecedor.Fields("Documento")) & "</xTexto>"
                    lsXMLObsContribuinte = lsXMLObsContribuinte & "</ObsCont>"
                End If
            End If

            ' compl is written only when at least one observation exists.
            If lsXMLObs <> "" Or lsXMLObsContribuinte <> "" Then
                lsXml = lsXml & "<compl>"
                lsXml = lsXml & lsXMLObs
                lsXml = lsXml & lsXMLObsContribuinte
                lsXml = lsXml & "</compl>"
            End If

            lsXml = lsXml & "<emit>"
            ' Emitter, sender and recipient are all written as CNPJ with non-alphanumerics
            ' stripped, whatever the document's length.
            lsXml = lsXml & "<CNPJ>" & System.Text.RegularExpressions.Regex.Replace(tblMovimentoCTE.Fields("DocEmitente").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ>"
            lsXml = lsXml & "<enderEmit>"
            lsXml = lsXml & "<cMun>" & tblMovimentoCTE.Fields("EmitenteIBGE") & "</cMun>"
            lsXml = lsXml & "<UF>" & tblMovimentoCTE.Fields("UFEmitente") & "</UF>"
            lsXml = lsXml & "</enderEmit>"
            lsXml = lsXml & "</emit>"
            lsXml = lsXml & "<rem>"
            lsXml = lsXml & "<CNPJ>" & System.Text.RegularExpressions.Regex.Replace(tblMovimentoCTE.Fields("DocRemetente").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ>"
            lsXml = lsXml & "<enderReme>"
            lsXml = lsXml & "<cMun>" & tblMovimentoCTE.Fields("RemetenteIBGE") & "</cMun>"
            lsXml = lsXml & "<UF>" & tblMovimentoCTE.Fields("UFRemetente") & "</UF>"
            lsXml = lsXml & "<cPais>" & tblMovimentoCTE.Fields("CodPaisRemetente") & "</cPais>"
            lsXml = lsXml & "</enderReme>"
            lsXml = lsXml & "</rem>"
            lsXml = lsXml & "<dest>"
            lsXml = lsXml & "<CNPJ>" & System.Text.RegularExpressions.Regex.Replace(tblMovimentoCTE.Fields("DocDestinatario").ToString, "[^a-zA-Z0-9]", "") & "</CNPJ>"
            lsXml = lsXml & "<enderDest>"
            lsXml = lsXml & "<cMun>" & tblMovimentoCTE.Fields("DestinatarioIBGE") & "</cMun>"
            lsXml = lsXml & "<UF>" & tblMovimentoCTE.Fields("UFDestinatario") & "</UF>"
            lsXml = lsXml & "<cPais>" & tblMovimentoCTE.Fields("CodPaisDestinatario") & "</cPais>"
            lsXml = lsXml & "</enderDest>"
            lsXml = lsXml & "</dest>"
            lsXml = lsXml & "<infCTeNorm>"
            lsXml = lsXml & "<infCarga>"
            ' Format with 00.00 gives two decimals and at least two integer digits; the comma is
            ' then swapped for a point so the value reads the same under a comma-decimal culture.
            ' 5 becomes 05,00 then 05.00; 1234.5 becomes 1234.50.
            lsXml = lsXml & "<vCarga>" & Replace(Format(tblMovimentoCTE.Fields("TotalAReceber"), "00.00"), ",", ".") & "</vCarga>"
            lsXml = lsXml & "</infCarga>"
            lsXml = lsXml & "</infCTeNorm>"

            lsXml = lsXml & "</infCte>"
            lsXml = lsXml & "</CTe>"
            lsXml = lsXml & "</cteProc>"

        Else
            Imprime("Problema com a busca das informações da coleta.", fControle, fImprimeErroModo)
            Exit Function
        End If

        RetornaXMLOrdemColeta = lsXml

    End Function
    ''' <summary>
    ''' Builds a retCancCTe-shaped cancellation return for a collection order from its own OC
    ''' averbação row: the registration protocol fills both chCTe and nProt, DataTransmissao fills
    ''' both timestamps, and status 101 and its motive are fixed. The protocol is
    ''' AverbacaoProtocolo, which AverbaOrdemColeta fills on a successful registration; with several
    ''' OC rows for the order, the first one returned is used.
    ''' </summary>
    Public Function RetornaXMLOrdemColetaCancelamento(byControleColeta As Double) As String
        Dim lsXml As String
        Dim lsSQL As String
        Dim tblTransportadoraAverbacao As New CentralDranolix.Net.Recordset

        ' Default result, so the not-found exit returns an empty string.
        RetornaXMLOrdemColetaCancelamento = ""

        lsSQL = "SELECT AverbacaoProtocolo, Filial.AmbienteCTE, Filial.UF, TransportadoraAverbacao.DataTransmissao"
        lsSQL &= " FROM TransportadoraAverbacao "
        lsSQL &= " INNER JOIN CRP0001..Filial AS Filial ON Filial.Codigo = TransportadoraAverbacao.Filial"
        lsSQL &= " WHERE ControleOrigem = " & byControleColeta & " AND DocumentoTipo = 'OC'"
        tblTransportadoraAverbacao.Open(lsSQL, dbATeM)
        If Not tblTransportadoraAverbacao.EOF Then
            lsXml = "<retCancCTe xmlns=""http://www.portalfiscal.inf.br/cte"" versao=""1.04"">"
            lsXml = lsXml & "<infCanc>"
            If tblTransportadoraAverbacao.Fields("AmbienteCTE") = 1 Then
                lsXml = lsXml & "<tpAmb>1</tpAmb>"
            Else
                lsXml = lsXml & "<tpAmb>2</tpAmb>"
            End If
            ' cUF takes the branch's UF column as stored.
            lsXml = lsXml & "<cUF>" & tblTransportadoraAverbacao.Fields("UF") & "</cUF>"
            lsXml = lsXml & "<verAplic>99</verAplic>"
            lsXml = lsXml & "<cStat>101</cStat>"
            lsXml = lsXml & "<xMotivo>Cancelamento de CT-e homologado</xMotivo>"
            lsXml = lsXml & "<chCTe>" & tblTransportadoraAverbacao.Fields("AverbacaoProtocolo") & "</chCTe>"
            ' In the format string T is not a specifier and appears literally between date and
            ' time.
            lsXml = lsXml & "<dhRecbto>" & Format(tblTransportadoraAverbacao.Fields("DataTransmissao"), "yyyy-MM-ddTHH:mm:ss") & "</dhRecbto>"
            lsXml = lsXml & "<dhEmi>" & Format(tblTransportadoraAverbacao.Fields("DataTransmissao"), "yyyy-MM-ddTHH:mm:ss") & "</dhEmi>"
            lsXml = lsXml & "<nProt>" & tblTransportadoraAverbacao.Fields("AverbacaoProtocolo") & "</nProt>"
            lsXml = lsXml & "</infCanc>"
            lsXml = lsXml & "</retCancCTe>"
        Else
            Imprime("Problema com a busca das informações da coleta para cancelamento.", fControle, fImprimeErroModo)
            Exit Function
        End If

        RetornaXMLOrdemColetaCancelamento = lsXml
    End Function
    ''' <summary>
    ''' Wraps a stored CT-e in a cteProc root carrying the given versao and, when a return document
    ''' is given, appends the protCTe of this key after it. The CT-e text is parsed as a fragment,
    ''' so it must be well-formed XML.
    ''' </summary>
    Public Function RetornaXMLDistribuicao(byXML As String, byXMLProt As String, byChave As String, byVersao As String) As String
        Dim lsRetXML As String
        Dim lsXML As New XmlDocument
        Dim lsRetProt As New XmlDocument
        Dim lsXMLProt As XmlDocumentFragment
        Dim lsElementXMLDis As XmlElement
        Dim lsElementProtocolo As XmlElement = Nothing
        Dim lnIndice As Long


        ' Gera documentos de distribuição
        lsElementXMLDis = lsXML.CreateElement("cteProc", "http://www.portalfiscal.inf.br/cte")
        lsXMLProt = lsXML.CreateDocumentFragment

        ' Carrega o retorno
        lsRetXML = byXML
        ' The declaration is added as a processing instruction before the root element.
        lsXML.AppendChild(lsXML.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))

        lsElementXMLDis.SetAttribute("versao", byVersao)
        lsXML.AppendChild(lsElementXMLDis)

        lsXMLProt = lsXML.CreateDocumentFragment
        ' Setting InnerXml parses the stored text in this document's context, and the nodes become
        ' children of cteProc.
        lsXMLProt.InnerXml = lsRetXML
        lsElementXMLDis.AppendChild(lsXMLProt)

        ' With no return XML the document is returned with no protocol.
        If Trim(byXMLProt) = "" Then

            Return lsXML.OuterXml

        Else
            ' A malformed return throws here; the Averba* callers run this before their Try block,
            ' so the exception reaches Processa.
            lsRetProt.LoadXml(byXMLProt)
            ' Pega as nota
            For lnIndice = 0 To lsRetProt.GetElementsByTagName("protCTe").Count - 1
                lsElementProtocolo = lsRetProt.GetElementsByTagName("protCTe").Item(lnIndice)
                ' A protCTe matches when its cStat is 100 and its chCTe equals byChave; under
                ' Option Compare Text both comparisons ignore case. The loop stops at the first
                ' match.
                If lsElementProtocolo.GetElementsByTagName("cStat").Item(0).InnerText = "100" And lsElementProtocolo.GetElementsByTagName("chCTe").Item(0).InnerText = byChave Then
                    Exit For
                End If
            Next

        End If

        ' After the loop the element held is the match or, with none, the last protCTe inspected;
        ' the test below checks only its key.
        lsXMLProt = lsXML.CreateDocumentFragment
        ' Only a protocol of this key is appended. Without one, the result has no protocol.
        If Not IsNothing(lsElementProtocolo) AndAlso lsElementProtocolo.GetElementsByTagName("chCTe").Item(0).InnerText = byChave Then
            lsXMLProt.InnerXml = lsElementProtocolo.OuterXml
        End If
        lsElementXMLDis.AppendChild(lsXMLProt)

        Return lsXML.OuterXml

    End Function

    ''' <summary>
    ''' Same construction as RetornaXMLDistribuicao for an NF-e: nfeProc root, protNFe matched by
    ''' cStat 100 and chNFe. Here the declaration's attributes use double quotes, where the CT-e and
    ''' MDF-e versions use single quotes.
    ''' </summary>
    Public Function RetornaXMLDistribuicaoNFe(byXML As String, byXMLProt As String, byChave As String, byVersao As String) As String
        Dim lsRetXML As String
        Dim lsXML As New XmlDocument
        Dim lsRetProt As New XmlDocument
        Dim lsXMLProt As XmlDocumentFragment
        Dim lsElementXMLDis As XmlElement
        Dim lsElementProtocolo As XmlElement = Nothing
        Dim lnIndice As Long


        ' Gera documentos de distribuição
        lsElementXMLDis = lsXML.CreateElement("nfeProc", "http://www.portalfiscal.inf.br/nfe")
        lsXMLProt = lsXML.CreateDocumentFragment

        ' Carrega o retorno
        lsRetXML = byXML
        lsXML.AppendChild(lsXML.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""UTF-8"""))

        lsElementXMLDis.SetAttribute("versao", byVersao)

        lsXML.AppendChild(lsElementXMLDis)

        lsXMLProt = lsXML.CreateDocumentFragment
        lsXMLProt.InnerXml = lsRetXML
        lsElementXMLDis.AppendChild(lsXMLProt)

        If Trim(byXMLProt) = "" Then

            Return lsXML.OuterXml

        Else
            ' A malformed return throws here and, as for CT-e, reaches Processa.
            lsRetProt.LoadXml(byXMLProt)
            ' Pega as nota
            For lnIndice = 0 To lsRetProt.GetElementsByTagName("protNFe").Count - 1
                lsElementProtocolo = lsRetProt.GetElementsByTagName("protNFe").Item(lnIndice)
                ' Option Compare Text makes both comparisons case-insensitive; the first match
                ' ends the loop.
                If lsElementProtocolo.GetElementsByTagName("cStat").Item(0).InnerText = "100" And lsElementProtocolo.GetElementsByTagName("chNFe").Item(0).InnerText = byChave Then
                    Exit For
                End If
            Next

        End If

        lsXMLProt = lsXML.CreateDocumentFragment
        ' With no protNFe of this key, an empty fragment is appended, so the result has no protocol.
        If Not IsNothing(lsElementProtocolo) AndAlso lsElementProtocolo.GetElementsByTagName("chNFe").Item(0).InnerText = byChave Then
            lsXMLProt.InnerXml = lsElementProtocolo.OuterXml
        End If
        lsElementXMLDis.AppendChild(lsXMLProt)

        Return lsXML.OuterXml

    End Function

    ''' <summary>
    ''' Same construction for an MDF-e: mdfeProc root, protMDFe matched by cStat 100 and chMDFe.
    ''' </summary>
    Public Function RetornaXMLDistribuicaoMDFE(byXML As String, byXMLProt As String, byChave As String, byVersao As String) As String
        Dim lsRetXML As String
        Dim lsXML As New XmlDocument
        Dim lsRetProt As New XmlDocument
        Dim lsXMLProt As XmlDocumentFragment
        Dim lsElementXMLDis As XmlElement
        Dim lsElementProtocolo As XmlElement = Nothing
        Dim lnIndice As Long


        ' Gera documentos de distribuição
        lsElementXMLDis = lsXML.CreateElement("mdfeProc", "http://www.portalfiscal.inf.br/mdfe")
        lsXMLProt = lsXML.CreateDocumentFragment

        ' Carrega o retorno
        lsRetXML = byXML
        lsXML.AppendChild(lsXML.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))

        lsElementXMLDis.SetAttribute("versao", byVersao)
        lsXML.AppendChild(lsElementXMLDis)

        lsXMLProt = lsXML.CreateDocumentFragment
        lsXMLProt.InnerXml = lsRetXML
        lsElementXMLDis.AppendChild(lsXMLProt)

        If Trim(byXMLProt) = "" Then

            Return lsXML.OuterXml

        Else
            lsRetProt.LoadXml(byXMLProt)
            ' Pega as nota
            For lnIndice = 0 To lsRetProt.GetElementsByTagName("protMDFe").Count - 1
                lsElementProtocolo = lsRetProt.GetElementsByTagName("protMDFe").Item(lnIndice)
                ' Option Compare Text makes both comparisons case-insensitive; the first match
                ' ends the loop.
                If lsElementProtocolo.GetElementsByTagName("cStat").Item(0).InnerText = "100" And lsElementProtocolo.GetElementsByTagName("chMDFe").Item(0).InnerText = byChave Then
                    Exit For
                End If
            Next

        End If

        lsXMLProt = lsXML.CreateDocumentFragment
        ' Only a protocol of this key is appended. Without one, the result has no protocol.
        If Not IsNothing(lsElementProtocolo) AndAlso lsElementProtocolo.GetElementsByTagName("chMDFe").Item(0).InnerText = byChave Then
            lsXMLProt.InnerXml = lsElementProtocolo.OuterXml
        End If
        lsElementXMLDis.AppendChild(lsXMLProt)

        Return lsXML.OuterXml

    End Function

    ''' <summary>
    ''' Wraps an MDF-e event, here the closing event, in a ProcEventoMDFe root with the given versao
    ''' and, when a return is given, appends the first retEventoMDFe found in it; neither status nor
    ''' key is checked.
    ''' </summary>
    Public Function GerarXMLDistribuicaoEventoMDFe(byXML As String, byXMLProt As String, byVersao As String) As String
        Dim lsRetXML As String
        Dim lsXML As New XmlDocument
        Dim lsRetProt As New XmlDocument
        Dim lsXMLProt As XmlDocumentFragment
        Dim lsElementXMLDis As XmlElement
        Dim lsElementProtocolo As XmlElement = Nothing
        Dim lnIndice As Long


        ' Gera documentos de distribuição
        lsElementXMLDis = lsXML.CreateElement("ProcEventoMDFe", "http://www.portalfiscal.inf.br/mdfe")
        lsXMLProt = lsXML.CreateDocumentFragment

        ' Carrega o retorno
        lsRetXML = byXML
        lsXML.AppendChild(lsXML.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))

        lsElementXMLDis.SetAttribute("versao", byVersao)
        lsXML.AppendChild(lsElementXMLDis)

        lsXMLProt = lsXML.CreateDocumentFragment
        lsXMLProt.InnerXml = lsRetXML
        lsElementXMLDis.AppendChild(lsXMLProt)

        If Trim(byXMLProt) <> "" Then

            lsRetProt.LoadXml(byXMLProt)
            ' Pega as nota
            For lnIndice = 0 To lsRetProt.GetElementsByTagName("retEventoMDFe").Count - 1
                lsElementProtocolo = lsRetProt.GetElementsByTagName("retEventoMDFe").Item(lnIndice)
                ' Exit For on the first pass keeps only the first retEventoMDFe.
                Exit For
            Next

            lsXMLProt = lsXML.CreateDocumentFragment
            ' The event return goes after the event itself, mirroring the order used for the
            ' authorization documents.
            lsXMLProt.InnerXml = lsElementProtocolo.OuterXml
            lsElementXMLDis.AppendChild(lsXMLProt)

        End If

        Return lsXML.OuterXml

    End Function

End Class
