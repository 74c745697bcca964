' Registers a transport owner and a vehicle with the CIOT web services, and looks up an owner
' there. Each public function follows the same path. It resolves the service URL through
' LinkWebService from the branch recordset's UF, environment and version fields. It loads the
' branch's client certificate and stops if the certificate has expired. It then reads the record
' from dbCIOT, builds the request, and calls Gravar or Obter. Every outcome is reported through
' Imprime, and a function returns True only when the service answers Sucesso as "true". Option
' Compare Text makes the string comparisons case-insensitive, so "True" also counts as success.
Option Compare Text

Imports CentralDranolix.Net
Imports RestSharp
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Partial Public Class CIOT_eFrete

    ''' <summary>
    ''' Returns True only after the service accepts the owner. Each earlier exit leaves the default
    ''' False, and most of them log a message first.
    ''' </summary>
    Public Function TransmiteProprietario(byControleCIOT As Double, byProprietario As Long, byTblFilial As Recordset) As Boolean

        Dim fResCert As New Security.Cryptography.X509Certificates.X509Certificate2

        Dim CIOT As New CIOT_efrete_Proprietario.ProprietariosService
        Dim RespostaWS As CIOT_efrete_Proprietario.GravarResponse
        Dim MensagemWS As New CIOT_efrete_Proprietario.GravarRequest
        Dim Endereco As New CIOT_efrete_Proprietario.Endereco
        Dim Telefones As New CIOT_efrete_Proprietario.Telefones
        Dim CelularTransp As New CIOT_efrete_Proprietario.Telefone
        Dim ComercialTransp As New CIOT_efrete_Proprietario.Telefone
        Dim FaxTransp As New CIOT_efrete_Proprietario.Telefone

        Dim CmdTransp As New CentralDranolix.Net.Recordset
        Dim CmdTelefone As New CentralDranolix.Net.Recordset

        Dim SQL As String
        Dim sEndereco As String = ""

        TransmiteProprietario = False

        ' The owner lookup runs first and its Boolean is discarded, so a failed lookup does not
        ' stop the send, although the lookup may log its own error through Imprime.
        Call ObterProprietario(byControleCIOT, byProprietario, byTblFilial)

        ' sEndereco is passed in empty and then used as the service URL. If LinkWebService returns
        ' False, the function leaves with False and logs nothing here.
        If Not LinkWebService(CIOT_TipoLink.CIOTProprietario, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), sEndereco, 0) Then
            Exit Function
        End If

        CIOT.Url = sEndereco

        Try

            ' Any exception while loading the certificate is caught and logged with the branch
            ' code. The expiry test compares NotAfter with local Now, and an expired certificate
            ' aborts the function before any query or network call.
            fResCert = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"),
                                        byTblFilial.Fields("CertificadoA3Senha"))

            If fResCert.NotAfter < Now Then
                Call Imprime("CERTIFICADO VENCEU EM [" & fResCert.NotAfter.ToString & "].", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End If

        Catch ex As Exception
            Call Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]", byControleCIOT, True, True, False, 0, False, 0, False)
            Exit Function
        End Try

        ' The certificate is added here and again just before Gravar, so the collection holds it
        ' twice when the call is made.
        CIOT.ClientCertificates.Add(fResCert)

        ' The LEFT JOIN keeps an owner that has no matching city; MunicipioIBGE is then null.
        ' byProprietario is a Long, so only digits reach the WHERE clause.
        SQL = "SELECT Transportadora.Codigo, Transportadora.RazaoSocial, Transportadora.Documento, Transportadora.RNTRC, Transportadora.Bairro, Transportadora.CEP, Transportadora.Endereco,"
        SQL = SQL & " Transportadora.NumeroEndereco, Transportadora.EnderecoComplemento, Cidade.CodigoMunicipioFOL AS MunicipioIBGE, Transportadora.RNTRC, Transportadora.Nome"
        SQL = SQL & " FROM Transportadora"
        SQL = SQL & " LEFT JOIN Cidade ON Cidade.Codigo = Transportadora.CodigoCidade"
        SQL = SQL & " WHERE Transportadora.Codigo = " & byProprietario

        Call CmdTransp.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        ' When no owner row exists, the function returns False without logging anything.
        If Not CmdTransp.EOF Then

            MensagemWS.Integrador = fIntegrador
            ' Every character that is not a letter or digit is stripped before CLng. For example,
            ' "12.345.678/0001-90" becomes 12345678000190, and a formatted CPF is reduced the same
            ' way. These conversions sit outside any Try, so a conversion error goes to the
            ' caller.
            MensagemWS.CNPJ = CLng(System.Text.RegularExpressions.Regex.Replace(CmdTransp.Fields("Documento").ToString(), "[^a-zA-Z0-9]", ""))
            MensagemWS.RNTRC = CLng(fCommander.SoNumeros(CmdTransp.Fields("RNTRC"), ""))

            ' The legal name is sent when present; otherwise the trimmed Nome column is used.
            If Trim(CmdTransp.Fields("RazaoSocial")) <> "" Then
                MensagemWS.RazaoSocial = Trim(CmdTransp.Fields("RazaoSocial"))
            Else
                MensagemWS.RazaoSocial = Trim(CmdTransp.Fields("Nome"))
            End If

            ' Owner requests use version 2, while the vehicle request below uses version 1.
            MensagemWS.Versao = 2

            Endereco.Bairro = Trim(CmdTransp.Fields("Bairro"))
            Endereco.CEP = Trim(CmdTransp.Fields("CEP"))
            Endereco.CodigoMunicipio = CmdTransp.Fields("MunicipioIBGE")
            Endereco.Rua = Trim(CmdTransp.Fields("Endereco"))
            Endereco.Numero = Trim(CmdTransp.Fields("NumeroEndereco"))
            Endereco.Complemento = Trim(CmdTransp.Fields("EnderecoComplemento"))

            MensagemWS.Endereco = Endereco

            ' Each phone query takes TOP 1 ordered by DataAlt ascending, so the record with the
            ' oldest DataAlt of that type is used. CmdTelefone is reopened for every query.
            Call CmdTelefone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & CmdTransp.Fields("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")

            If Not CmdTelefone.EOF Then
                CelularTransp.DDD = Trim(CmdTelefone.Fields("DDD"))
                CelularTransp.Numero = fCommander.SoNumeros(CmdTelefone.Fields("Fone"), "")
            End If

            Call CmdTelefone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & CmdTransp.Fields("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")
            If Not CmdTelefone.EOF Then
                FaxTransp.DDD = Trim(CmdTelefone.Fields("DDD"))
                FaxTransp.Numero = fCommander.SoNumeros(CmdTelefone.Fields("Fone"), "")
            End If

            ' Commercial and residential numbers compete for the single Fixo slot; whichever has
            ' the oldest DataAlt wins.
            Call CmdTelefone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & CmdTransp.Fields("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt", dbCIOT, True, 0, 10, 0, "")

            If Not CmdTelefone.EOF Then
                ComercialTransp.DDD = Trim(CmdTelefone.Fields("DDD"))
                ComercialTransp.Numero = fCommander.SoNumeros(CmdTelefone.Fields("Fone"), "")
            End If

            ' Phone objects whose query found no row are still attached, with their fields left
            ' unset.
            Telefones.Celular = CelularTransp
            Telefones.Fax = FaxTransp
            Telefones.Fixo = ComercialTransp

            MensagemWS.Telefones = Telefones

            ' Any exception from the network call is logged with the owner code and leaves the
            ' result False.
            Try

                CIOT.ClientCertificates.Add(fResCert)

                RespostaWS = CIOT.Gravar(MensagemWS)

                If RespostaWS.Sucesso = "true" Then
                    Call Imprime("Proprietário enviado com sucesso.", byControleCIOT, False, True, False, 0, False, 0, False)
                    TransmiteProprietario = True

                Else
                    ' When the service refuses the owner, its own exception message is logged with
                    ' the error flag set.
                    With RespostaWS.Excecao
                        Call Imprime(.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
                    End With
                End If

            Catch ex As Exception
                Call Imprime("Erro ao tentar enviar proprietário [" & CStr(byProprietario) & "]. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Asks the service for the owner identified by CNPJ and RNTRC, using the same endpoint and
    ''' certificate steps as the transmit path. It returns True when the service reports success;
    ''' the response data itself is not read.
    ''' </summary>
    Public Function ObterProprietario(byControleCIOT As Double, byProprietario As Long, byTblFilial As Recordset) As Boolean

        Dim fResCert As New Security.Cryptography.X509Certificates.X509Certificate2

        Dim CIOT As New CIOT_efrete_Proprietario.ProprietariosService
        Dim RespostaWS As CIOT_efrete_Proprietario.ObterResponse
        Dim MensagemWS As New CIOT_efrete_Proprietario.ObterRequest

        Dim CmdProprietario As New CentralDranolix.Net.Recordset

        Dim SQL As String
        Dim sEndereco As String = ""

        ObterProprietario = False

        If Not LinkWebService(CIOT_TipoLink.CIOTProprietario, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), sEndereco, 0) Then
            Exit Function
        End If

        CIOT.Url = sEndereco

        Try

            fResCert = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"),
                                        byTblFilial.Fields("CertificadoA3Senha"))

            If fResCert.NotAfter < Now Then
                Call Imprime("CERTIFICADO VENCEU EM [" & fResCert.NotAfter.ToString & "].", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End If

        Catch ex As Exception
            Call Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]", byControleCIOT, True, True, False, 0, False, 0, False)
            Exit Function
        End Try

        CIOT.ClientCertificates.Add(fResCert)

        ' Only the two identifiers needed for the request are selected.
        SQL = "SELECT Transportadora.Documento, Transportadora.RNTRC"
        SQL = SQL & " FROM Transportadora"
        SQL = SQL & " WHERE Transportadora.Codigo = " & byProprietario

        Call CmdProprietario.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        ' A missing owner row ends the function with False and no message.
        If Not CmdProprietario.EOF Then

            ' Uses the same stripping and conversion as the transmit path, so a given owner
            ' produces identical CNPJ and RNTRC values in both requests.
            MensagemWS.CNPJ = CLng(System.Text.RegularExpressions.Regex.Replace(CmdProprietario.Fields("Documento").ToString(), "[^a-zA-Z0-9]", ""))
            MensagemWS.RNTRC = CLng(fCommander.SoNumeros(CmdProprietario.Fields("RNTRC"), ""))
            MensagemWS.Integrador = fIntegrador
            MensagemWS.Versao = 2

            Try

                ' The certificate is attached a second time here, as in the transmit path.
                CIOT.ClientCertificates.Add(fResCert)

                RespostaWS = CIOT.Obter(MensagemWS)

                ' The comparison is case-insensitive under Option Compare Text.
                If RespostaWS.Sucesso = "true" Then
                    ObterProprietario = True

                Else
                    With RespostaWS.Excecao
                        Call Imprime(.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
                    End With
                End If

            Catch ex As Exception
                Call Imprime("Erro ao tentar obter proprietário [" & CStr(byProprietario) & "]. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Returns True only when the service accepts the vehicle found by plate. Unlike the owner
    ''' path, a missing row is reported to the user.
    ''' </summary>
    Public Function TransmiteVeiculo(byControleCIOT As Double, byPlaca As String, byTblFilial As Recordset) As Boolean

        Dim fResCert As New Security.Cryptography.X509Certificates.X509Certificate2

        Dim CIOT As New CIOT_efrete_Veiculo.VeiculosService
        Dim RespostaWS As CIOT_efrete_Veiculo.GravarResponse
        Dim MensagemWS As New CIOT_efrete_Veiculo.GravarRequest
        Dim MensagemVeiculo As New CIOT_efrete_Veiculo.Veiculo

        Dim Cmd As New CentralDranolix.Net.Recordset

        Dim SQL As String
        Dim sEndereco As String = ""

        TransmiteVeiculo = False

        ' The result of the vehicle lookup is discarded, so the send is attempted either way.
        Call ObterVeiculo(byControleCIOT, byPlaca, byTblFilial)

        If Not LinkWebService(CIOT_TipoLink.CIOTVeiculo, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), sEndereco, 0) Then
            Exit Function
        End If

        CIOT.Url = sEndereco

        Try

            fResCert = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"),
                                        byTblFilial.Fields("CertificadoA3Senha"))

            If fResCert.NotAfter < Now Then
                Call Imprime("CERTIFICADO VENCEU EM [" & fResCert.NotAfter.ToString & "].", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End If

        Catch ex As Exception
            Call Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]", byControleCIOT, True, True, False, 0, False, 0, False)
            Exit Function
        End Try

        CIOT.ClientCertificates.Add(fResCert)

        SQL = "SELECT TransportadoraVeiculo.*, Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
        SQL = SQL & " FROM TransportadoraVeiculo"
        SQL = SQL & " LEFT JOIN Cidade ON Cidade.Codigo = TransportadoraVeiculo.CodigoCidadeLicenciado"
        ' The plate is trimmed and single quotes are doubled so it stays inside the SQL literal.
        ' For example, AB'C1 is written as 'AB''C1'.
        SQL = SQL & " WHERE TransportadoraVeiculo.Placa = '" & Replace(Trim(byPlaca), "'", "''") & "'"

        Call Cmd.Open(SQL, dbCIOT, True, 0, 10, 0, "")

        ' Any conversion error on these columns occurs outside a Try and reaches the caller.
        If Not Cmd.EOF Then

            MensagemWS.Integrador = fIntegrador
            MensagemWS.Versao = 1

            MensagemVeiculo.AnoFabricacao = Cmd.Fields("AnoFab")
            MensagemVeiculo.AnoModelo = Cmd.Fields("AnoMod")
            ' CInt rounds fractional capacities to the nearest integer, for example 12.6 becomes
            ' 13.
            MensagemVeiculo.CapacidadeKg = CInt(Cmd.Fields("CapacidadeKg"))
            MensagemVeiculo.CapacidadeM3 = CInt(Cmd.Fields("CapacidadeM3"))
            MensagemVeiculo.Chassi = Trim(Cmd.Fields("Chassi"))
            ' MunicipioIBGE can be null when the licensing city is not found by the LEFT JOIN; it
            ' passes through fCommander.ValNull before CInt.
            MensagemVeiculo.CodigoMunicipio = CInt(fCommander.ValNull(Cmd.Fields("MunicipioIBGE"), "**"))
            MensagemVeiculo.Cor = Trim(Cmd.Fields("Cor"))
            MensagemVeiculo.Marca = Trim(Cmd.Fields("Marca"))
            MensagemVeiculo.Modelo = Trim(Cmd.Fields("Modelo"))
            MensagemVeiculo.NumeroDeEixos = Cmd.Fields("NumeroDeEixos")
            MensagemVeiculo.Placa = Trim(Cmd.Fields("Placa"))

            ' The RNTRC value is read from the column named RNTC and is sent only when it is
            ' numeric. Otherwise the request property keeps its default.
            If IsNumeric(Cmd.Fields("RNTC")) Then MensagemVeiculo.RNTRC = Trim(Cmd.Fields("RNTC"))
            MensagemVeiculo.Renavam = Trim(Cmd.Fields("Renavam"))
            MensagemVeiculo.Tara = CInt(Trim(Cmd.Fields("Tara")))

            MensagemWS.Veiculo = MensagemVeiculo

        Else
            ' When no row matches, the plate is logged as not found and the function returns
            ' False.
            Call Imprime("Veículo [" & byPlaca & "] não encontrado.", byControleCIOT, True, True, False, 0, False, 0, False)
            Exit Function
        End If

        ' This block runs only when the vehicle row was found.
        Try

            ' The certificate is added again before the call, so it appears twice in the
            ' collection.
            CIOT.ClientCertificates.Add(fResCert)

            RespostaWS = CIOT.Gravar(MensagemWS)

            ' Success is detected by a case-insensitive string match on Sucesso. Any other value
            ' logs the service's exception message.
            If RespostaWS.Sucesso = "true" Then
                Call Imprime("Veículo enviado com sucesso.", byControleCIOT, False, True, False, 0, False, 0, False)
                TransmiteVeiculo = True

            Else
                With RespostaWS.Excecao
                    Call Imprime(.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
                End With
            End If

        Catch ex As Exception
            Call Imprime("Erro ao tentar enviar veículo [" & byPlaca & "]. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
        End Try

    End Function

End Class
