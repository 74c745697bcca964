' Polls the database for pending CIOT work of every branch set to layout 3 and sends it to the
' freight web services, registering drivers there when asked. Processa wraps IniciaProcesso, which
' walks the branch rows and, for each one, calls the readers for movements in status 0, 1 and 3
' and then the closing and correction handlers. Each reader sets fControle and fProcessandoEvento
' before it works, so an exception reaching Processa is reported against the last movement read
' and the current event kind. Option Compare Text makes the string tests here case-insensitive, so
' "3.8" and "true" comparisons ignore case.
Option Compare Text

Imports System.IO
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports RestSharp

Partial Public Class CIOT_eFrete

    ''' <summary>
    ''' Every query in this class runs on dbCIOT, while fCommander supplies the base path and the
    ''' helper functions used to clean field values.
    ''' </summary>
    Private dbCIOT As CentralDranolix.Net.Connection
    Private fCommander As CentralDranolix.Net.Commander

    ''' <summary>
    ''' True while a pass is running. IniciaProcesso clears it at the end of a normal pass, and
    ''' Processa clears it when a pass throws, so an error never blocks later passes.
    ''' </summary>
    Private fRodando As Boolean
    ''' <summary>
    ''' Controle of the movement now being handled, reset to 0 at the start of each pass. Processa
    ''' hands it to Imprime, so an error raised before any movement is read is logged against 0.
    ''' </summary>
    Private fControle As Double
    ''' <summary>
    ''' Sent as Integrador on every driver request below.
    ''' </summary>
    Private fIntegrador As Object = "<INTEGRADOR-ID>"
    ''' <summary>
    ''' Chooses the message prefix and the flag pattern that Processa's catch passes to Imprime.
    ''' </summary>
    Private fProcessandoEvento As ProcessandoEvento
    Private fRepositorio As String

    Sub New(ByVal byDB As CentralDranolix.Net.Connection, ByVal byCommander As CentralDranolix.Net.Commander)
        dbCIOT = byDB
        fCommander = byCommander
        ' The folder name ends in a backslash so that file names can be appended straight to it.
        fRepositorio = fCommander.Caminho & "\CIOTRepositorio\"
        ' A failure to create the folder is swallowed, so construction still succeeds and the
        ' folder may not exist.
        Try
            If System.IO.Directory.Exists(fRepositorio) = False Then
                System.IO.Directory.CreateDirectory(fRepositorio)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Entry point for one polling cycle. Its catch is the last stop for exceptions that the
    ''' readers do not handle themselves.
    ''' </summary>
    Public Sub Processa()
        Try
            IniciaProcesso()
        Catch ex As Exception
            Select Case fProcessandoEvento
                ' The four branches differ only in prefix and in which later Boolean argument is
                ' True: the seventh for closing, the fifth for cancelling, the ninth for
                ' correcting.
                Case ProcessandoEvento.Encerramento : Imprime("Encerrando CIOT: " & ex.Message, fControle, True, True, False, 0, True, 0, False)
                Case ProcessandoEvento.Cancelamento : Imprime("Cancelando CIOT: " & ex.Message, fControle, True, True, True, 0, False, 0, False)
                Case ProcessandoEvento.Retificar : Imprime("Retificando CIOT: " & ex.Message, fControle, True, True, False, 0, False, 0, True)
                Case Else : Imprime("Processando CIOT: " & ex.Message, fControle, True, True, False, 0, False, 0, False)
            End Select
            ' Without this reset a failed pass would leave fRodando True and every later
            ' IniciaProcesso call would return at once.
            fRodando = False
        End Try
    End Sub

    ''' <summary>
    ''' A call made while a pass is already running does nothing.
    ''' </summary>
    Public Sub IniciaProcesso()
        Dim tblQuery As New CentralDranolix.Net.Recordset
        Dim nmQuery As String = ""

        ' One pass at a time: the branches that use this layout (LayoutCIOT 3), each job in turn.
        If Not fRodando Then
            fRodando = True
            fControle = 0

            ' The inner join on UFRegiao drops any branch whose UF has no row there. Filial is
            ' read from the CRP0001 database by its qualified name.
            nmQuery = "SELECT Filial.Codigo, Filial.UF, Filial.AmbienteCIOT, Filial.VersaoCIOT, Filial.Documento, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha"
            nmQuery &= " FROM CRP0001.dbo.Filial AS Filial"
            nmQuery &= " INNER JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
            nmQuery &= " WHERE UsarCIOT = 1 AND LayoutCIOT = 3"
            tblQuery.Open(nmQuery, dbCIOT, True, 0, 10, 0, "")

            ' Per branch the order is fixed: new CIOTs, trips, PDFs, closing, correction. An
            ' exception in any step aborts the rest of the pass for all remaining branches.
            Do While Not tblQuery.EOF
                LeCIOT(tblQuery)
                LeCIOTViagem(tblQuery)
                LePDF(tblQuery)
                LeEncerrar(tblQuery)
                LeRetificar(tblQuery)
                tblQuery.MoveNext()
            Loop

            ' Reached only when no step threw; otherwise Processa resets the flag.
            fRodando = False
        End If
    End Sub

#Region "CIOT"

    ''' <summary>
    ''' Because of TOP 1, at most one status-0 movement per branch is handled per pass, so the While
    ''' runs at most once. When VersaoCIOT is not "3.8", fControle is still set but nothing is sent,
    ''' and nothing here changes the row's status.
    ''' </summary>
    Public Sub LeCIOT(ByVal byFilial As CentralDranolix.Net.Recordset)

        Dim tblQuery As New CentralDranolix.Net.Recordset
        Dim nmQuery As String = ""
        fProcessandoEvento = ProcessandoEvento.CIOT

        nmQuery = "SELECT TOP 1 MovimentoCIOT.Controle"
        nmQuery &= " FROM MovimentoCIOT"
        ' The branch code is concatenated straight into the SQL text.
        nmQuery &= " WHERE MovimentoCIOT.Status = 0 AND MovimentoCIOT.FilialCIOT = " & byFilial.Fields("Codigo")

        tblQuery.Open(nmQuery, dbCIOT)

        If Not tblQuery.EOF Then
            While Not tblQuery.EOF
                fControle = tblQuery.Fields("Controle")
                If byFilial.Fields("VersaoCIOT") = "3.8" Then
                    TransmiteCIOT(byFilial, tblQuery)
                End If
                tblQuery.MoveNext()
            End While
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as LeCIOT for status 1, passing only the movement's Controle and the branch row
    ''' to TransmiteViagem.
    ''' </summary>
    Public Sub LeCIOTViagem(ByVal byFilial As CentralDranolix.Net.Recordset)

        Dim tblQuery As New CentralDranolix.Net.Recordset
        Dim nmQuery As String = ""
        fProcessandoEvento = ProcessandoEvento.CIOT

        nmQuery = "SELECT TOP 1 MovimentoCIOT.Controle"
        nmQuery &= " FROM MovimentoCIOT"
        nmQuery &= " WHERE MovimentoCIOT.Status = 1 AND MovimentoCIOT.FilialCIOT = " & byFilial.Fields("Codigo")

        tblQuery.Open(nmQuery, dbCIOT)

        If Not tblQuery.EOF Then
            While Not tblQuery.EOF
                fControle = tblQuery.Fields("Controle")
                If byFilial.Fields("VersaoCIOT") = "3.8" Then
                    TransmiteViagem(tblQuery.Fields("Controle"), byFilial)
                End If
                tblQuery.MoveNext()
            End While
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for status 3, handing the movement to ObterPDF.
    ''' </summary>
    Public Sub LePDF(ByVal byFilial As CentralDranolix.Net.Recordset)

        Dim tblQuery As New CentralDranolix.Net.Recordset
        Dim nmQuery As String = ""
        fProcessandoEvento = ProcessandoEvento.CIOT

        nmQuery = "SELECT TOP 1 MovimentoCIOT.Controle"
        nmQuery &= " FROM MovimentoCIOT"
        nmQuery &= " WHERE MovimentoCIOT.Status = 3 AND MovimentoCIOT.FilialCIOT = " & byFilial.Fields("Codigo")

        tblQuery.Open(nmQuery, dbCIOT)

        If Not tblQuery.EOF Then
            While Not tblQuery.EOF
                fControle = tblQuery.Fields("Controle")
                If byFilial.Fields("VersaoCIOT") = "3.8" Then
                    ObterPDF(tblQuery.Fields("Controle"), byFilial)
                End If
                tblQuery.MoveNext()
            End While
        End If

    End Sub


#End Region

#Region "CIOT: Motorista"

    ''' <summary>
    ''' Returns True only when the Gravar call reports Sucesso "true". Every early exit, whether for
    ''' link, certificate, missing driver or missing birth date, leaves the implicit result False,
    ''' and each cause except the link and the missing driver is logged through Imprime.
    ''' </summary>
    Public Function TransmiteMotorista(ByVal byControleCIOT As Double,
                                       ByVal byMotorista As Long,
                                       ByVal byTblFilial As CentralDranolix.Net.Recordset) As Boolean

        Dim ObjCertificado As New X509Certificate2

        Dim svc As New CIOT_efrete_Motorista.MotoristasService
        Dim ResultadoSvc As CIOT_efrete_Motorista.GravarResponse
        Dim Requisicao As New CIOT_efrete_Motorista.GravarRequest
        Dim Endereco As New CIOT_efrete_Motorista.Endereco
        Dim Telefones As New CIOT_efrete_Motorista.Telefones
        Dim FoneCel As New CIOT_efrete_Motorista.Telefone
        Dim FoneFixo As New CIOT_efrete_Motorista.Telefone
        Dim FoneFax As New CIOT_efrete_Motorista.Telefone
        Dim tblQuery As New CentralDranolix.Net.Recordset
        Dim tblQueryFone As New CentralDranolix.Net.Recordset
        Dim nmQuery As String
        Dim nm_Link As String = ""
        Dim retorno As Boolean = False

        ' Runs the lookup first. Its Boolean result does not gate the send below, so a failed
        ' lookup is logged and Gravar is still attempted.
        ObterMotorista(byControleCIOT, byMotorista, byTblFilial)

        ' When LinkWebService returns False, the function returns False without a message.
        If LinkWebService(CIOT_TipoLink.CIOTMotorista, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), nm_Link, 0) Then

            svc.Url = nm_Link

            ' An expired certificate is logged with its expiry date; a load error is logged with
            ' the branch code. Both return False.
            Try : ObjCertificado = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
                If ObjCertificado.NotAfter < Now Then
                    Imprime("CERTIFICADO VENCEU EM [" & ObjCertificado.NotAfter.ToString() & "].", byControleCIOT, True, True, False, 0, False, 0, False)
                    Exit Function
                End If
            Catch ex As Exception
                Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End Try
            svc.ClientCertificates.Add(ObjCertificado)

            nmQuery = "SELECT Vendedor.Codigo, Vendedor.Nome, Vendedor.Documento, Vendedor.Habilitacao, Vendedor.DataNascimento, Vendedor.Bairro, Vendedor.CEP, Vendedor.Endereco, Vendedor.NumeroEndereco,"
            nmQuery &= " Vendedor.EnderecoComplemento, Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
            nmQuery &= " FROM Vendedor"
            nmQuery &= " LEFT JOIN Cidade ON Cidade.Codigo = Vendedor.CodigoCidade"
            nmQuery &= " WHERE Vendedor.Codigo = " & byMotorista

            tblQuery.Open(nmQuery, dbCIOT)

            ' An unknown driver code returns False with no message.
            If Not tblQuery.EOF Then
                ' The birth date is checked before Format runs, so an empty or invalid value stops
                ' the send instead of being formatted.
                If Not IsDate(tblQuery.Fields("DataNascimento")) Then
                    Imprime("Erro ao tentar enviar motorista [" & byMotorista & "]. Erro: Data de nascimento não informada.", byControleCIOT, True, True, False, 0, False, 0, False)
                    Exit Function
                End If

                Requisicao.Integrador = fIntegrador
                Requisicao.Versao = 2
                Requisicao.CNH = tblQuery.Fields("Habilitacao")
                Requisicao.CPF = fCommander.SoNumeros(tblQuery.Fields("Documento"))
                ' For example, a birth date of 3 May 1980 is sent as "1980-05-03 00:00:00".
                Requisicao.DataNascimento = Format(fCommander.ValNull(tblQuery.Fields("DataNascimento"), ""), "yyyy-MM-dd HH:mm:ss")
                Requisicao.Nome = Trim(tblQuery.Fields("Nome"))

                Endereco.Bairro = Trim(tblQuery.Fields("Bairro"))
                Endereco.CEP = Trim(tblQuery.Fields("CEP"))
                Endereco.CodigoMunicipio = tblQuery.Fields("MunicipioIBGE")
                Endereco.Rua = Trim(tblQuery.Fields("Endereco"))
                Endereco.Numero = Trim(tblQuery.Fields("NumeroEndereco"))
                Endereco.Complemento = Trim(tblQuery.Fields("EnderecoComplemento"))
                Requisicao.Endereco = Endereco

                ' Each lookup takes TOP 1 ordered by DataAlt ascending, so the row with the
                ' earliest DataAlt wins. When no row matches, that Telefone is still attached with
                ' its fields unset.
                tblQueryFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Vendedor' AND Codigo = " & tblQuery.Fields("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt", dbCIOT)

                If Not tblQueryFone.EOF Then
                    FoneCel.DDD = Trim(tblQueryFone.Fields("DDD"))
                    FoneCel.Numero = fCommander.SoNumeros(tblQueryFone.Fields("Fone"))
                End If

                tblQueryFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Vendedor' AND Codigo = " & tblQuery.Fields("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt", dbCIOT)

                If Not tblQueryFone.EOF Then
                    FoneFax.DDD = Trim(tblQueryFone.Fields("DDD"))
                    FoneFax.Numero = fCommander.SoNumeros(tblQueryFone.Fields("Fone"))
                End If

                ' The fixed phone takes a COMERCIAL or RESIDENCIAL row, whichever has the earlier
                ' DataAlt.
                tblQueryFone.Open("SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Vendedor' AND Codigo = " & tblQuery.Fields("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt", dbCIOT)

                If Not tblQueryFone.EOF Then
                    FoneFixo.DDD = Trim(tblQueryFone.Fields("DDD"))
                    FoneFixo.Numero = fCommander.SoNumeros(tblQueryFone.Fields("Fone"))
                End If

                Telefones.Celular = FoneCel
                Telefones.Fax = FoneFax
                Telefones.Fixo = FoneFixo
                Requisicao.Telefones = Telefones
                Try
                    svc.ClientCertificates.Add(ObjCertificado)
                    ' Exceptions from the service call are caught below, so they are logged here
                    ' and never reach Processa.
                    ResultadoSvc = svc.Gravar(Requisicao)

                    If ResultadoSvc.Sucesso = "true" Then
                        Imprime("Motorista enviado com sucesso.", byControleCIOT, False, True, False, 0, False, 0, False)
                        retorno = True
                    Else
                        ' A rejected request is logged with the service's own message.
                        Imprime(ResultadoSvc.Excecao.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
                    End If
                Catch ex As Exception
                    Imprime("Erro ao tentar enviar motorista [" & byMotorista & "]. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
                End Try
            End If
        End If

        Return retorno
    End Function

    ''' <summary>
    ''' Uses the same link and certificate steps as TransmiteMotorista but sends only CNH, CPF,
    ''' Integrador and version 2. It returns True when Sucesso is "true" and reads nothing else from
    ''' the response.
    ''' </summary>
    Public Function ObterMotorista(ByVal byControleCIOT As Double,
                                   ByVal byMotorista As Long,
                                   ByVal byTblFilial As CentralDranolix.Net.Recordset) As Boolean

        Dim ObjCertificado As New X509Certificate2

        Dim svc As New CIOT_efrete_Motorista.MotoristasService
        Dim ResultadoSvc As CIOT_efrete_Motorista.ObterResponse
        Dim Requisicao As New CIOT_efrete_Motorista.ObterRequest
        Dim tblQuery As New CentralDranolix.Net.Recordset
        Dim nmQuery As String
        Dim nm_Link As String = ""
        Dim retorno As Boolean = False

        If LinkWebService(CIOT_TipoLink.CIOTMotorista, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), nm_Link, 0) Then

            svc.Url = nm_Link

            Try : ObjCertificado = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
                If ObjCertificado.NotAfter < Now Then
                    Imprime("CERTIFICADO VENCEU EM [" & ObjCertificado.NotAfter.ToString() & "].", byControleCIOT, True, True, False, 0, False, 0, False)
                    Exit Function
                End If
            Catch ex As Exception
                Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]", byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End Try
            svc.ClientCertificates.Add(ObjCertificado)

            nmQuery = "SELECT Vendedor.Documento, Vendedor.Habilitacao"
            nmQuery &= " FROM Vendedor"
            nmQuery &= " WHERE Vendedor.Codigo = " & byMotorista

            tblQuery.Open(nmQuery, dbCIOT)

            ' A driver code with no Vendedor row returns False silently.
            If Not tblQuery.EOF Then
                Requisicao.CNH = tblQuery.Fields("Habilitacao")
                Requisicao.CPF = fCommander.SoNumeros(tblQuery.Fields("Documento"))
                Requisicao.Integrador = fIntegrador
                Requisicao.Versao = 2
                Try
                    svc.ClientCertificates.Add(ObjCertificado)
                    ResultadoSvc = svc.Obter(Requisicao)

                    If ResultadoSvc.Sucesso = "true" Then
                        retorno = True
                    Else
                        Imprime(ResultadoSvc.Excecao.Mensagem, byControleCIOT, True, True, False, 0, False, 0, False)
                    End If
                Catch ex As Exception
                    Imprime("Erro ao tentar obter motorista [" & byMotorista & "]. Erro: " & ex.Message, byControleCIOT, True, True, False, 0, False, 0, False)
                End Try
            End If
        End If

        Return retorno
    End Function

#End Region

End Class
