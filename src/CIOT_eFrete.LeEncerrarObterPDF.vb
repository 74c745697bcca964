Option Compare Text

Imports System.Security.Cryptography.X509Certificates

Partial Public Class CIOT_eFrete

    ''' <summary>
    ''' Closes every operation of the branch marked StatusEncerrar = 1, one EncerrarCIOT each.
    ''' </summary>
    Public Sub LeEncerrar(ByVal byTblFilial As CentralDranolix.Net.Recordset)
        Dim xTbl As New Recordset

        ' The shared event state is set to closing before the first EncerrarCIOT call and is left
        ' set after the loop ends.
        fProcessandoEvento = ProcessandoEvento.Encerramento

        ' The branch code is bound through the @Filial parameter, so only this branch's operations
        ' waiting to be closed are selected; an empty selection does nothing.
        xTbl.Open("SELECT MovimentoCIOT.Controle FROM MovimentoCIOT WHERE MovimentoCIOT.StatusEncerrar = 1 AND MovimentoCIOT.FilialCIOT = @Filial", dbCIOT,
                  parametros:=New Dictionary(Of String, Object) From {{"Filial", byTblFilial.Fields("Codigo")}})

        Do While Not xTbl.EOF
            fControle = xTbl.Fields("Controle")

            EncerrarCIOT(xTbl.Fields("Controle"), byTblFilial)

            xTbl.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Fetches the operation's PDF and keeps it as CIOT_Target's EmitirDocumento does: the file
    ''' under Repositorio\&lt;branch document&gt;\&lt;yyyy-MM&gt;\CIOT\, its path recorded through
    ''' SalvaDOCEPDF and Status 4. A refusal or error is logged and sets Status 2.
    ''' </summary>
    Public Function ObterPDF(ByVal byControleCIOT As Double, ByVal byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim xCertificado As New X509Certificate2
        Dim xPEF As New CIOT_efrete_PEF.PefService
        Dim xResponse As CIOT_efrete_PEF.ObterOperacaoTransportePdfResponse
        Dim xRequest As New CIOT_efrete_PEF.ObterOperacaoTransportePdfRequest
        Dim xTbl As New Recordset
        Dim xTblAtualizar As New Recordset
        Dim xParametros As New Dictionary(Of String, Object) From {{"Controle", byControleCIOT}}
        Dim xLink As String = ""
        Dim xArquivo As String

        ' False is the result on every early exit below; only the full success path sets True.
        ObterPDF = False

        ' The PEF endpoint uses the dev host only when AmbienteCIOT is 2; the shown LinkWebService
        ' always returns True, so this exit is not taken.
        If Not LinkWebService(CIOT_TipoLink.CIOTPEF, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), xLink, 0) Then Exit Function
        xPEF.Url = xLink

        Try
            ' When the branch has no certificate, ObterCertificado returns Nothing, and reading
            ' NotAfter then throws into the Catch, which logs it as a read error.
            xCertificado = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If xCertificado.NotAfter < Now Then
                ' Logged with byErro True and no cancel or close flag, so the plain Status becomes
                ' 2.
                Imprime("CERTIFICADO VENCEU EM [" & xCertificado.NotAfter.ToString & "].", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End If
        Catch ex As Exception
            Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]", byControleCIOT, True, True, False, 0, False, 0, False)
            Exit Function
        End Try
        xPEF.ClientCertificates.Add(xCertificado)

        ' Because of the inner join, an operation with no CIOTMovto row yields nothing, and the
        ' method returns False without logging.
        xTbl.Open("SELECT MovimentoCIOT.CIOT, CIOTMovto.Codigo FROM MovimentoCIOT INNER JOIN CIOTMovto ON CIOTMovto.Controle = MovimentoCIOT.Controle WHERE MovimentoCIOT.Controle = @Controle", dbCIOT, parametros:=xParametros)
        If xTbl.EOF Then Exit Function

        xRequest.CodigoIdentificacaoOperacao = xTbl.Fields("CIOT")
        xRequest.Integrador = fIntegrador
        xRequest.Versao = 1

        Try
            xResponse = xPEF.ObterOperacaoTransportePdf(xRequest)

            If xResponse.Sucesso = True Then
                ' The folder is grouped by the month of today's date, not the operation's date,
                ' and is created on first use.
                xArquivo = fRepositorio & fCommander.SoNumeros(byTblFilial.Fields("Documento")) & "\" & Format(Today, "yyyy-MM") & "\CIOT\"
                If Not System.IO.Directory.Exists(xArquivo) Then System.IO.Directory.CreateDirectory(xArquivo)
                ' The name joins the branch code, the CIOTMovto code and the CIOT with
                ' underscores; WriteAllBytes overwrites an existing file of that name.
                xArquivo &= byTblFilial.Fields("Codigo") & "_" & xTbl.Fields("Codigo") & "_" & fCommander.SoNumeros(xTbl.Fields("CIOT")) & ".pdf"
                System.IO.File.WriteAllBytes(xArquivo, xResponse.Pdf)

                fCommander.SalvaDOCEPDF(byControleCIOT, "CIOT", xArquivo, dbCIOT, fCommander)
                ' byErro False appends the message without touching the status, which the update
                ' below then sets to 4.
                Imprime("PDF do CIOT salvo.", byControleCIOT, False, True, False, 0, False, 0, False)

                xTblAtualizar.Add("Status", 4, Recordset.TP.tpN)
                fCommander.AtribuirDataOperador(xTblAtualizar)
                ' The same parameter dictionary supplies @Controle here as in the earlier query.
                dbCIOT.Execute("UPDATE MovimentoCIOT " & xTblAtualizar.Update(False) & " WHERE Controle = @Controle", xParametros)

                ObterPDF = True
            Else
                Imprime(xResponse.Excecao.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
            End If
        Catch ex As Exception
            ' Any failure in the request, folder, file write or update lands here; a failure after
            ' the write leaves the PDF on disk while the status becomes 2.
            Imprime("Erro ao tentar obter PDF do CIOT. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
        End Try
    End Function

End Class
