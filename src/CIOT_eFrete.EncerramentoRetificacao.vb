' Closes and corrects registered transport operations (CIOT) through the PEF web service, then
' writes the outcome back to the CIOT database. EncerrarCIOT closes one MovimentoCIOT row, while
' LeRetificar walks a branch's pending rows in MovimentoCIOTRetificar and calls Retificar for
' each. Retificar sends only the fields that differ from the previous state. Both service calls
' share the same preamble: resolve the service URL with LinkWebService, load the branch
' certificate and stop if it has expired, then attach it to the client. On success they set Status
' to 3 and store the service's protocol or rectification date; on rejection or error they pass the
' message to Imprime.
Option Compare Text
Option Explicit On

Imports System.Security.Cryptography.X509Certificates

Imports CentralDranolix.Net

Partial Public Class CIOT_eFrete

#Region "Retornos Webservice Dranolix"
    ''' <summary>
    ''' Returns True only after the service accepts the closing and MovimentoCIOT has been updated.
    ''' Every early exit and every failure path leaves the result at False.
    ''' </summary>
    Public Function EncerrarCIOT(byControleCIOT As Double,
                                 byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim xCertificado As X509Certificate2 = New X509Certificate2
        Dim xPEF As CIOT_efrete_PEF.PefService = New CIOT_efrete_PEF.PefService

        Dim xResponse As CIOT_efrete_PEF.EncerrarOperacaoTransporteResponse
        Dim xRequest As CIOT_efrete_PEF.EncerrarOperacaoTransporteRequest = New CIOT_efrete_PEF.EncerrarOperacaoTransporteRequest()

        Dim xTbl As New Recordset
        Dim xTblAtualizar As New Recordset

        Dim xSQL As String
        Dim xLink As String = ""
        Dim xMsg As String

        ' Set first, so that the Exit Function calls below return False without assigning it
        ' again.
        EncerrarCIOT = False

        ' The branch's UF, environment and version select the PEF endpoint written into xLink.
        ' When no link is found, nothing is sent and the function returns False.
        If LinkWebService(CIOT_TipoLink.CIOTPEF, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), xLink, 0) Then
            xPEF.Url = xLink
            Try
                xCertificado = ObterCertificado(byTblFilial.Fields("Certificado"),
                                                byTblFilial.Fields("CertificadoSenha"),
                                                byTblFilial.Fields("CertificadoA3"),
                                                byTblFilial.Fields("CertificadoA3Senha"))

                ' The expiry date is compared with the local clock. An expired certificate is
                ' reported against this CIOT, and the request is never built.
                If xCertificado.NotAfter < Now Then
                    xMsg = "CERTIFICADO VENCEU EM [" & xCertificado.NotAfter.ToString & "]."

                    Imprime(xMsg, byControleCIOT, True, True, False, 0, True, 0, False)
                    Exit Function
                End If
            Catch ex As Exception
                xMsg = "Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]"

                Imprime(xMsg, byControleCIOT, True, True, False, 0, True, 0, False)
                Exit Function
            End Try

            xPEF.ClientCertificates.Add(xCertificado)

            ' Combines the operation's CIOT number from MovimentoCIOT with load and payment counts
            ' from CIOTMovto. Both rows are matched by the same Controle value.
            xSQL = "SELECT MovimentoCIOT.CIOT, CIOTMovto.PesoCarga, CIOTMovto.QuantidadeSaques, CIOTMovto.QuantidadeTransferencias"
            xSQL = xSQL & " FROM MovimentoCIOT"
            xSQL = xSQL & " INNER JOIN CIOTMovto ON CIOTMovto.Controle = MovimentoCIOT.Controle"
            xSQL = xSQL & " WHERE MovimentoCIOT.Controle = " & byControleCIOT

            xTbl.Open(xSQL, dbCIOT, True, 0, 10, 0, "")

            If Not xTbl.EOF Then
                xRequest.CodigoIdentificacaoOperacao = xTbl.Fields("CIOT")
                xRequest.PesoCarga = xTbl.Fields("PesoCarga")

                ' The taxes are taken from getImpostos for the same control number rather than
                ' from this query.
                xRequest.Impostos = getImpostos(byControleCIOT)
                xRequest.Integrador = fIntegrador
                xRequest.Versao = 1

                xRequest.QuantidadeSaques = xTbl.Fields("QuantidadeSaques")

                xRequest.QuantidadeTransferencias = xTbl.Fields("QuantidadeTransferencias")
            End If

            Try
                xPEF.ClientCertificates.Add(xCertificado)
                xResponse = xPEF.EncerrarOperacaoTransporte(xRequest)

                ' The flag is compared as a string. Because Option Compare Text is in effect,
                ' "True" and "TRUE" also count as success.
                If xResponse.Sucesso = "true" Then
                    xMsg = "Encerrado com sucesso."

                    Imprime(xMsg, byControleCIOT, False, True, False, 0, False, 0, False)

                    ' Builds the column list for the UPDATE: status 3, closing status 4 and the
                    ' protocol returned by the service. The operator and date columns are added by
                    ' AtribuirDataOperador.
                    xTblAtualizar.Add("", Nothing, CentralDranolix.Net.Recordset.TP.tpN)
                    xTblAtualizar.Add("Status", 3, CentralDranolix.Net.Recordset.TP.tpN)
                    xTblAtualizar.Add("StatusEncerrar", 4, CentralDranolix.Net.Recordset.TP.tpN)
                    xTblAtualizar.Add("ProtocoloEncerrar", xResponse.Protocolo, CentralDranolix.Net.Recordset.TP.tpS)
                    fCommander.AtribuirDataOperador(xTblAtualizar)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & xTblAtualizar.Update(False) & " WHERE Controle = " & byControleCIOT)

                    EncerrarCIOT = True
                Else
                    ' The service's own error message is what gets reported, so the operator sees
                    ' the rejection reason as the service returned it.
                    With xResponse.Excecao
                        xMsg = .Mensagem

                        Imprime(xMsg, byControleCIOT, True, True, False, 0, True, 0, False)

                        .Mensagem = xMsg
                    End With
                End If
            Catch ex As Exception
                xMsg = "Erro ao tentar encerrar CIOT. Erro: " & ex.Message

                Imprime(xMsg, byControleCIOT, True, True, False, 0, True, 0, False)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Processes one branch's rectifications with Status 1, in the order the query returns them.
    ''' The result of each Retificar call is ignored, so one failure does not stop the rest.
    ''' </summary>
    Public Sub LeRetificar(byTblFilial As CentralDranolix.Net.Recordset)
        Dim xTbl As New Recordset
        Dim xSQL As String

        ' Marks the class as processing a rectification before any call to Retificar.
        fProcessandoEvento = ProcessandoEvento.Retificar

        ' The branch filter comes from the parent MovimentoCIOT, because rectification rows are
        ' linked to their operation only through ControleCIOT.
        xSQL = "SELECT MovimentoCIOTRetificar.Controle FROM MovimentoCIOTRetificar INNER JOIN MovimentoCIOT ON MovimentoCIOT.Controle = MovimentoCIOTRetificar.ControleCIOT WHERE MovimentoCIOTRetificar.Status = 1 AND MovimentoCIOT.FilialCIOT = " & byTblFilial.Fields("Codigo")

        xTbl.Open(xSQL, dbCIOT, True, 0, 10, 0, "")

        If Not xTbl.EOF Then
            Do While Not xTbl.EOF
                ' fControle is updated before each Retificar call, so it always holds the
                ' rectification currently being sent.
                fControle = xTbl.Fields("Controle")

                Retificar(xTbl.Fields("Controle"), byTblFilial)

                xTbl.MoveNext()
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Sends one rectification identified by its MovimentoCIOTRetificar control number. Returns
    ''' True only when the service accepts it and both the rectification row and its parent
    ''' operation have been updated.
    ''' </summary>
    Public Function Retificar(byControleRetificar As Double,
                              byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim xCertificado As X509Certificate2 = New X509Certificate2
        Dim xPEF As CIOT_efrete_PEF.PefService = New CIOT_efrete_PEF.PefService

        Dim xResponse As CIOT_efrete_PEF.RetificarOperacaoTransporteResponse
        Dim xRequest As CIOT_efrete_PEF.RetificarOperacaoTransporteRequest = New CIOT_efrete_PEF.RetificarOperacaoTransporteRequest
        Dim xVeiculos(0) As CIOT_efrete_PEF.Veiculo1

        Dim xTbl As New Recordset
        Dim xTblRet1 As New Recordset

        Dim xTblAtualizar As New Recordset
        Dim xSQL As String
        Dim xLink As String = ""
        Dim xMsg As String

        Retificar = False

        If LinkWebService(CIOT_TipoLink.CIOTPEF, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), xLink, 0) Then
            xPEF.Url = xLink
            Try
                xCertificado = ObterCertificado(byTblFilial.Fields("Certificado"),
                                                byTblFilial.Fields("CertificadoSenha"),
                                                byTblFilial.Fields("CertificadoA3"),
                                                byTblFilial.Fields("CertificadoA3Senha"))

                If xCertificado.NotAfter < Now Then
                    xMsg = "CERTIFICADO VENCEU EM [" & xCertificado.NotAfter.ToString & "]."

                    Imprime(xMsg, byControleRetificar, True, True, False, 0, False, 0, True)
                    Exit Function
                End If
            Catch ex As Exception
                xMsg = "Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]"

                Imprime(xMsg, byControleRetificar, True, True, False, 0, False, 0, True)
                Exit Function
            End Try

            xPEF.ClientCertificates.Add(xCertificado)

            xSQL = "SELECT MovimentoCIOT.CIOT, MovimentoCIOTRetificar.ControleCIOT,"
            xSQL = xSQL + " MovimentoCIOTRetificar.DataInicioViagem, MovimentoCIOTRetificar.DataFimViagem, MovimentoCIOTRetificar.Placa1, MovimentoCIOTRetificar.Placa2, MovimentoCIOTRetificar.Placa3,"
            xSQL = xSQL + " MovimentoCIOTRetificar.Placa4, MovimentoCIOTRetificar.Placa5, MovimentoCIOTRetificar.CodigoNCMNaturezaCarga, MovimentoCIOTRetificar.CodigoMunicipioOrigem,"
            xSQL = xSQL + " MovimentoCIOTRetificar.CodigoMunicipioDestino, MovimentoCIOTRetificar.PesoCarga,"
            ' The origin and destination sent to the service are the CodigoMunicipioFOL values
            ' from Cidade. The internal city codes are used only to detect changes.
            xSQL = xSQL + " MunicipioOrigem.CodigoMunicipioFOL AS MunicipioOrigemIBGE, MunicipioDestino.CodigoMunicipioFOL AS MunicipioDestinoIBGE"
            xSQL = xSQL + " FROM MovimentoCIOTRetificar"
            xSQL = xSQL + " INNER JOIN MovimentoCIOT ON MovimentoCIOTRetificar.ControleCIOT = MovimentoCIOT.Controle"
            xSQL = xSQL + " LEFT JOIN Cidade AS MunicipioOrigem ON MunicipioOrigem.Codigo = MovimentoCIOTRetificar.CodigoMunicipioOrigem"
            xSQL = xSQL + " LEFT JOIN Cidade AS MunicipioDestino ON MunicipioDestino.Codigo = MovimentoCIOTRetificar.CodigoMunicipioDestino"
            xSQL = xSQL & " WHERE MovimentoCIOTRetificar.Controle = " & byControleRetificar

            xTbl.Open(xSQL, dbCIOT, True, 0, 10, 0, "")

            If Not xTbl.EOF Then
                ' The previous state is the other retification of this operation with the highest
                ' Sequencia below the current row's. For example, when rows with Sequencia 1
                ' and 2 exist and the row with Sequencia 3 is processed, fields are compared
                ' against row 2.
                xTblRet1.Open("SELECT TOP 1 DataInicioViagem, DataFimViagem, Placa1, Placa2, Placa3, Placa4, Placa5, CodigoNCMNaturezaCarga, CodigoMunicipioOrigem, CodigoMunicipioDestino, PesoCarga FROM MovimentoCIOTRetificar WHERE ControleCIOT = " & xTbl.Fields("ControleCIOT") & " AND Controle <> " & byControleRetificar & " AND Sequencia < (SELECT Sequencia FROM MovimentoCIOTRetificar WHERE Controle = " & byControleRetificar & ") ORDER BY Sequencia DESC", dbCIOT, True, 0, 10, 0, "")

                ' With no earlier rectification, the comparison baseline is the original operation
                ' in CIOTMovto. For example, the row with Sequencia 1 is compared against
                ' CIOTMovto, and the row with Sequencia 2 against the row with Sequencia 1.
                If xTblRet1.EOF Then
                    xTblRet1.Open("SELECT DataInicioViagem, DataFimViagem, Placa1, Placa2, Placa3, Placa4, Placa5, CodigoNCMNaturezaCarga, CodigoMunicipioOrigem, CodigoMunicipioDestino, PesoCarga FROM CIOTMovto WHERE Controle = " & xTbl.Fields("ControleCIOT"), dbCIOT, True, 0, 10, 0, "")
                End If

                ' Only the CIOT number, integrator and version are always filled. Every other
                ' field is set only when it differs from the baseline, so unchanged fields are
                ' left out of the request.
                xRequest.CodigoIdentificacaoOperacao = xTbl.Fields("CIOT")

                If xTbl.Fields("CodigoMunicipioDestino") <> xTblRet1.Fields("CodigoMunicipioDestino") Then
                    xRequest.CodigoMunicipioDestino = xTbl.Fields("MunicipioDestinoIBGE")
                End If

                If xTbl.Fields("CodigoMunicipioOrigem") <> xTblRet1.Fields("CodigoMunicipioOrigem") Then
                    xRequest.CodigoMunicipioOrigem = xTbl.Fields("MunicipioOrigemIBGE")
                End If

                If xTbl.Fields("CodigoNCMNaturezaCarga") <> xTblRet1.Fields("CodigoNCMNaturezaCarga") Then
                    xRequest.CodigoNCMNaturezaCarga = xTbl.Fields("CodigoNCMNaturezaCarga")
                End If

                ' Null dates on either side become 01/01/1900 before comparing. Two nulls
                ' therefore count as equal, and a null replaced by a real date counts as a change.
                If CDate(fCommander.ValNull(xTbl.Fields("DataFimViagem"), "01/01/1900 00:00:00")) <> CDate(fCommander.ValNull(xTblRet1.Fields("DataFimViagem"), "01/01/1900 00:00:00")) Then
                    ' The service receives the date as text in the form yyyy-MM-dd HH:mm:ss, for
                    ' example 2000-03-05 14:30:00.
                    xRequest.DataFimViagem = Format(xTbl.Fields("DataFimViagem"), "yyyy-MM-dd HH:mm:ss")
                End If

                If CDate(fCommander.ValNull(xTbl.Fields("DataInicioViagem"), "01/01/1900 00:00:00")) <> CDate(fCommander.ValNull(xTblRet1.Fields("DataInicioViagem"), "01/01/1900 00:00:00")) Then
                    xRequest.DataInicioViagem = Format(xTbl.Fields("DataInicioViagem"), "yyyy-MM-dd HH:mm:ss")
                End If

                xRequest.Integrador = fIntegrador

                If xTbl.Fields("PesoCarga") <> xTblRet1.Fields("PesoCarga") Then
                    xRequest.PesoCarga = xTbl.Fields("PesoCarga")
                End If

                ' Any difference in any of the five plates resends the whole vehicle list, not
                ' only the changed plate. With Option Compare Text, plates that differ only in
                ' letter case count as equal.
                If xTbl.Fields("Placa1") <> xTblRet1.Fields("Placa1") Or xTbl.Fields("Placa2") <> xTblRet1.Fields("Placa2") Or xTbl.Fields("Placa3") <> xTblRet1.Fields("Placa3") Or xTbl.Fields("Placa4") <> xTblRet1.Fields("Placa4") Or xTbl.Fields("Placa5") <> xTblRet1.Fields("Placa5") Then
                    ' Each filled plate goes to a fixed index, one less than its column number,
                    ' and the array grows to that index. For example, if only Placa1 and Placa2
                    ' are filled, the array holds two vehicles.
                    If Trim(xTbl.Fields("Placa1")) <> "" Then
                        ReDim Preserve xVeiculos(0)

                        xVeiculos(0) = New CIOT_efrete_PEF.Veiculo1
                        xVeiculos(0).Placa = Trim(xTbl.Fields("Placa1"))
                    End If

                    If Trim(xTbl.Fields("Placa2")) <> "" Then
                        ReDim Preserve xVeiculos(1)

                        xVeiculos(1) = New CIOT_efrete_PEF.Veiculo1
                        xVeiculos(1).Placa = Trim(xTbl.Fields("Placa2"))
                    End If

                    If Trim(xTbl.Fields("Placa3")) <> "" Then
                        ReDim Preserve xVeiculos(2)

                        xVeiculos(2) = New CIOT_efrete_PEF.Veiculo1
                        xVeiculos(2).Placa = Trim(xTbl.Fields("Placa3"))
                    End If

                    If Trim(xTbl.Fields("Placa4")) <> "" Then
                        ReDim Preserve xVeiculos(3)

                        xVeiculos(3) = New CIOT_efrete_PEF.Veiculo1
                        xVeiculos(3).Placa = Trim(xTbl.Fields("Placa4"))
                    End If

                    If Trim(xTbl.Fields("Placa5")) <> "" Then
                        ReDim Preserve xVeiculos(4)

                        xVeiculos(4) = New CIOT_efrete_PEF.Veiculo1
                        xVeiculos(4).Placa = Trim(xTbl.Fields("Placa5"))
                    End If

                    xRequest.Veiculos = xVeiculos
                End If

                xRequest.Versao = 1
            End If

            Try
                ' The certificate is added to the client again right before the call.
                xPEF.ClientCertificates.Add(xCertificado)
                xResponse = xPEF.RetificarOperacaoTransporte(xRequest)

                ' As in EncerrarCIOT, the success flag is compared as text, ignoring letter case.
                If xResponse.Sucesso = "true" Then
                    xMsg = "Retificado com sucesso."

                    Imprime(xMsg, byControleRetificar, False, True, False, 0, False, 0, True)

                    xTblAtualizar.Add("", Nothing, CentralDranolix.Net.Recordset.TP.tpN)
                    xTblAtualizar.Add("Status", 3, CentralDranolix.Net.Recordset.TP.tpN)
                    ' The rectification date stored is the one returned by the service, not the
                    ' local clock.
                    xTblAtualizar.Add("DataRetificacao", xResponse.DataRetificacao, CentralDranolix.Net.Recordset.TP.tpD)
                    fCommander.AtribuirDataOperador(xTblAtualizar)

                    dbCIOT.Execute("UPDATE MovimentoCIOTRetificar " & xTblAtualizar.Update(False) & " WHERE Controle = " & byControleRetificar)

                    ' The same column builder is filled again to mark the parent operation with
                    ' status 3 as well.
                    xTblAtualizar.Add("", Nothing, CentralDranolix.Net.Recordset.TP.tpN)
                    xTblAtualizar.Add("Status", 3, CentralDranolix.Net.Recordset.TP.tpN)
                    fCommander.AtribuirDataOperador(xTblAtualizar)

                    ' The parent row is found through ControleCIOT from the first query, not
                    ' through the rectification's own control number.
                    dbCIOT.Execute("UPDATE MovimentoCIOT " & xTblAtualizar.Update(False) & " WHERE Controle = " & xTbl.Fields("ControleCIOT"))

                    Retificar = True
                Else
                    With xResponse.Excecao
                        xMsg = .Mensagem

                        ' A rejected rectification is reported with the service's message and
                        ' leaves both rows unchanged. Because the rectification row keeps Status
                        ' 1, LeRetificar picks it up again on its next pass.
                        Imprime(xMsg, byControleRetificar, True, True, False, 0, False, 0, True)

                        .Mensagem = xMsg
                    End With
                End If
            Catch ex As Exception
                xMsg = "Erro ao tentar retificar CIOT. Erro: " & ex.Message

                Imprime(xMsg, byControleRetificar, True, True, False, 0, False, 0, True)
            End Try
        End If
    End Function

#End Region
End Class
