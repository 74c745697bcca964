' Records CIOT messages in a daily log file and in the database, loads the signing certificate,
' and picks the service address for each kind of request. Imprime first appends the message to a
' text log. It then stacks a timestamped copy onto the message column of MovimentoCIOTRetificar or
' MovimentoCIOT for the given Controle, optionally setting a status column. ObterCertificado looks
' the certificate up by subject in the user store or builds it from raw content and a password. It
' saves the expiry date, and if no certificate is given it reports this through Imprime.
' LinkWebService returns its address through a ByRef argument.
Option Compare Text

Imports System.Data
Imports Newtonsoft.Json
Imports CentralDranolix.Net
Imports VeldaTia.Net.eFrete


Partial Public Class CIOT_eFrete

    ''' <summary>
    ''' Selects which service address LinkWebService writes into RetornoLink.
    ''' </summary>
    Enum CIOT_TipoLink
        CIOTLogon
        CIOTMotorista
        CIOTProprietario
        CIOTVeiculo
        CIOTPEF
        CIOTFaturamentoTransportadora
    End Enum

    Enum ProcessandoEvento
        CIOT
        Cancelamento
        Encerramento
        Retificar
    End Enum


    ''' <summary>
    ''' byErro decides whether any status column is written at all. A byStatusErro or
    ''' byStatusEncerrar of 0 means the default status 2 is used.
    ''' </summary>
    Public Sub Imprime(ByRef byMSG As String, ByVal byControle As Double, Optional ByVal byErro As Boolean = True, Optional ByVal byGravar As Boolean = True, Optional ByVal byCancelar As Boolean = False, Optional ByVal byStatusErro As Byte = 0, Optional ByVal byEncerrar As Boolean = False, Optional ByVal byStatusEncerrar As Byte = 0, Optional ByVal byRetificar As Boolean = False)
        Dim rsCIOT As New Recordset
        Dim rsAux As New Recordset

        ' Errors are ignored while logging, so a missing folder or a locked file cannot stop the
        ' database update below. Closing file number 9 first releases a handle that an earlier
        ' failure may have left open.
        On Error Resume Next
        FileClose(9)
        FileOpen(9, fCommander.Caminho & "\log\" & "CIOT_eFrete " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(9)
        On Error GoTo 0

        If byGravar = True Then
            If byRetificar = True Then
                rsCIOT.Open("SELECT Mensagem FROM MovimentoCIOTRetificar WHERE Controle = " & byControle, dbCIOT)
                Do Until rsCIOT.EOF
                    rsAux.Add("")

                    ' Each new entry goes on top: the current date and time, the message, a blank
                    ' line, and then the previous text, so the history reads newest first. Single
                    ' quotes are doubled before the text reaches the UPDATE statement.
                    rsAux.Add("Mensagem", FormatDateTime(Now, DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & rsCIOT("Mensagem"))
                    ' For example, byStatusErro = 0 writes Status 2, while byStatusErro = 5 writes
                    ' Status 5.
                    If byErro = True Then
                        If byStatusErro > 0 Then
                            rsAux.Add("Status", byStatusErro)
                        Else
                            rsAux.Add("Status", 2)
                        End If
                    End If

                    fCommander.AtribuirDataOperador(rsAux)

                    dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & rsAux.Update(False) & " WHERE Controle = " & byControle)
                    rsCIOT.MoveNext()
                Loop

            Else

                ' If no row has this Controle, the loop body never runs and only the log file
                ' receives the message. ObterCertificado's call passes Controle 0.
                rsCIOT.Open("SELECT MensagemErro, Controle FROM MovimentoCIOT WHERE Controle = " & byControle, dbCIOT)
                Do Until rsCIOT.EOF
                    rsAux.Add("")
                    rsAux.Add("MensagemErro", FormatDateTime(Now, DateFormat.GeneralDate) & vbNewLine & Replace(byMSG, "'", "''") & vbNewLine & vbNewLine & rsCIOT("MensagemErro"))

                    If byErro = True Then
                        ' Only one status column is written, in the order Encerrar, then Cancelar,
                        ' then Status. With byCancelar and byEncerrar both True, only
                        ' StatusEncerrar is set, taken from byStatusEncerrar rather than
                        ' byStatusErro.
                        If byEncerrar = True Then
                            If byStatusEncerrar > 0 Then
                                rsAux.Add("StatusEncerrar", byStatusEncerrar)
                            Else
                                rsAux.Add("StatusEncerrar", 2)
                            End If
                        ElseIf byCancelar = True Then
                            If byStatusErro > 0 Then
                                rsAux.Add("StatusCancelar", byStatusErro)
                            Else
                                rsAux.Add("StatusCancelar", 2)
                            End If
                        Else
                            If byStatusErro > 0 Then
                                rsAux.Add("Status", byStatusErro)
                            Else
                                rsAux.Add("Status", 2)
                            End If
                        End If
                    End If

                    fCommander.AtribuirDataOperador(rsAux)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & rsAux.Update(False) & " WHERE Controle = " & byControle)
                    rsCIOT.MoveNext()
                Loop

            End If

        End If

    End Sub


    ''' <summary>
    ''' A non-blank byCertificadoA3 takes priority over the raw content. The expiry date is stored
    ''' only when a certificate was actually obtained.
    ''' </summary>
    Public Function ObterCertificado(ByVal byCertificado As String, ByVal bySenha As String, ByVal byCertificadoA3 As String, ByVal byCertificadoA3Senha As String) As Security.Cryptography.X509Certificates.X509Certificate2
        Dim mCertificado As New Security.Cryptography.X509Certificates.X509Certificate2
        Dim Buffer() As Byte

        'Converter para byte o certificado:
        Buffer = System.Text.Encoding.Default.GetBytes(byCertificado)

        ' Trim makes a subject of only spaces count as empty. If the store search finds nothing,
        ' Nothing is returned and no date is recorded.
        If Not Trim(byCertificadoA3) = "" Then
            mCertificado = obterCertificadoRepositorio(byCertificadoA3)
            If Not mCertificado Is Nothing Then
                fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", mCertificado.NotAfter.ToString, dbCIOT)
            End If
            Return mCertificado
        ElseIf Not byCertificado = "" Then
            ' Buffer holds byCertificado converted with the system default encoding, so the text
            ' must round-trip to the original bytes for this constructor to accept it.
            mCertificado = New Security.Cryptography.X509Certificates.X509Certificate2(Buffer, bySenha)
            fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", mCertificado.NotAfter.ToString, dbCIOT)
            Return mCertificado
        Else
            Dim Msg As String

            Msg = "Nenhum certificado carregado!"
            ' Because byErro is False, no status column changes; the message is only logged and
            ' stacked onto rows with Controle 0.
            Call Imprime(Msg, 0, False, True, True)

            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Searches the current user's personal store and returns the first certificate whose full
    ''' Subject string equals the argument, or Nothing. Under Option Compare Text that comparison
    ''' ignores case. OpenExistingOnly makes Open throw if the store does not exist; Finally still
    ''' closes it.
    ''' </summary>
    Public Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim Certificado As Security.Cryptography.X509Certificates.X509Certificate2
        Dim store As Security.Cryptography.X509Certificates.X509Store

        Certificado = Nothing
        store = New Security.Cryptography.X509Certificates.X509Store("My", Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)

        Try
            store.Open(Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)

            For Each cert As Security.Cryptography.X509Certificates.X509Certificate2 In store.Certificates
                If cert.Subject = sCertificadoSubject Then
                    Certificado = cert
                    Exit For
                End If
            Next
        Finally
            store.Close()
        End Try

        Return Certificado
    End Function

    ''' <summary>
    ''' Always returns True. An enum value outside the six listed leaves RetornoLink as the caller
    ''' passed it.
    ''' </summary>
    Private Function LinkWebService(ByVal byTipoLink As CIOT_TipoLink, ByVal byUF As String, ByVal byAmbiente As Byte, ByVal byVersao As String, ByRef RetornoLink As String, ByVal byControleMDFE As Double) As Boolean
        Dim Retorno As Boolean = False

        If byTipoLink = CIOT_TipoLink.CIOTLogon Then RetornoLink = "https://dev.efrete.com/Services/LogonService.asmx"
        If byTipoLink = CIOT_TipoLink.CIOTMotorista Then RetornoLink = "https://dev.efrete.com/Services/MotoristasService.asmx"
        If byTipoLink = CIOT_TipoLink.CIOTProprietario Then RetornoLink = "https://dev.efrete.com/Services/ProprietariosService.asmx"
        If byTipoLink = CIOT_TipoLink.CIOTVeiculo Then RetornoLink = "https://dev.efrete.com/Services/VeiculosService.asmx"
        If byTipoLink = CIOT_TipoLink.CIOTPEF Then RetornoLink = "https://dev.efrete.com/Services/PefService.asmx"
        If byTipoLink = CIOT_TipoLink.CIOTFaturamentoTransportadora Then RetornoLink = "https://dev.efrete.com/Services/FaturamentoTransportadoraService.asmx"

        ' Ambiente 2 keeps the first host. Any other value, for example 1, swaps only the host
        ' part and keeps the service path.
        If byAmbiente <> 2 Then
            RetornoLink = Replace(RetornoLink, "https://dev.efrete.com", "https://sistema.efrete.com")
        End If

        Retorno = True

        Return Retorno
    End Function

End Class
