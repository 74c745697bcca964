' Confirms that a vehicle plate exists in the local TransportadoraVeiculo table and then queries
' the e-Frete vehicle web service for it, returning True only when the service reports success.
' The endpoint comes from LinkWebService using the branch's UF, environment and version, and the
' client certificate comes from ObterCertificado. Each failure path reports through Imprime
' against byControleCIOT and returns False.
Imports System.Xml.Serialization

Partial Public Class CIOT_eFrete

    Function ObterVeiculo(byControleCIOT As Double, byPlaca As String, byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim certificado As New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim eFrete As New CIOT_efrete_Veiculo.VeiculosService
        Dim eFreteRet As CIOT_efrete_Veiculo.ObterPorPlacaResponse
        Dim eFreteInput As New CIOT_efrete_Veiculo.ObterPorPlacaRequest()
        Dim tblTransportadoraVeiculo As New CentralDranolix.Net.Recordset
        Dim msSQL As String, msRetorno As String
        Dim msWebService As String = ""

        ' Set first so that every Exit Function and every failed branch below returns False.
        ObterVeiculo = False

        If LinkWebService(CIOT_TipoLink.CIOTVeiculo, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), msWebService, 0) Then
            eFrete.Url = msWebService
            Try
                certificado = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
                ' An expired certificate stops the call before any request is sent, and the expiry
                ' date is reported.
                If certificado.NotAfter < Now Then
                    msRetorno = "CERTIFICADO VENCEU EM [" & certificado.NotAfter.ToString & "]."
                    Imprime(msRetorno, byControleCIOT, True, True, False, 0, False, 0, False)
                    Exit Function
                End If
            Catch ex As Exception
                msRetorno = "Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]"
                Imprime(msRetorno, byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End Try
            eFrete.ClientCertificates.Add(certificado)

            msSQL = "SELECT TransportadoraVeiculo.*, Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
            msSQL = msSQL & " FROM TransportadoraVeiculo"
            msSQL = msSQL & " LEFT JOIN Cidade ON Cidade.Codigo = TransportadoraVeiculo.CodigoCidadeLicenciado"
            ' Single quotes in the plate are doubled so the value stays inside the SQL string
            ' literal, for example O'X becomes O''X.
            msSQL = msSQL & " WHERE TransportadoraVeiculo.Placa = '" & Replace(Trim(byPlaca), "'", "''") & "'"
            tblTransportadoraVeiculo.Open(msSQL, dbCIOT, True, 0, 10, 0, "")
            If Not tblTransportadoraVeiculo.EOF Then

                eFreteInput.Integrador = fIntegrador
                eFreteInput.Placa = Trim(tblTransportadoraVeiculo.Fields("Placa"))
                ' RNTRC is sent only when the stored RNTC value is numeric; otherwise the request
                ' field is left unset.
                If IsNumeric(tblTransportadoraVeiculo.Fields("RNTC")) Then eFreteInput.RNTRC = Trim(tblTransportadoraVeiculo.Fields("RNTC"))
                eFreteInput.Versao = 1
            Else
                Imprime("Veículo [" & byPlaca & "] não encontrado no cadastro.", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End If
            Try
                eFrete.ClientCertificates.Add(certificado)
                eFreteRet = eFrete.ObterPorPlaca(eFreteInput)
                ' CBool("true") evaluates to True, so this is simply a test of whether Sucesso is
                ' True.
                If eFreteRet.Sucesso = CBool("true") Then
                    ObterVeiculo = True
                Else
                    ' On a reported failure, the message from the service's Excecao object is
                    ' logged.
                    Imprime(eFreteRet.Excecao.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
                End If
            Catch ex As Exception
                ' Transport errors and SOAP errors are caught here and logged with the plate, so
                ' the function still returns False.
                Imprime("Erro ao tentar obter veículo [" & byPlaca & "]. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
            End Try

        End If

    End Function

End Class
