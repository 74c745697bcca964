' Builds one trip record for a CIOT operation from the database and sends it to the e-Frete PEF
' web service, then marks the operation as sent. TransmiteViagem first gets the service URL
' through LinkWebService and loads and checks the branch certificate. It then reads the operation
' row, its invoice rows from CIOTNotasFiscais and its payment rows from CIOTPagamentos, and maps
' their text columns onto the service's enum values. Any text that has no mapping stops the send,
' reports a message through Imprime and leaves the result False. Option Compare Text makes every
' Select Case string match in this file case-insensitive. getImpostos separately turns an
' operation's tax columns into an Impostos object.
Option Compare Text

Imports CentralDranolix.Net
Imports VeldaTia.Net.CIOT_efrete_PEF

Partial Public Class CIOT_eFrete

    ''' <summary>
    ''' Returns Nothing when no CIOTMovto row matches the control number. Otherwise it copies the
    ''' four fixed tax columns. The other-taxes amount and its trimmed description are filled only
    ''' when OutrosImpostos is above zero, so a zero amount leaves both at their defaults. The
    ''' control number is joined straight into the SQL text.
    ''' </summary>
    Private Function getImpostos(byControleCIOT) As VeldaTia.Net.CIOT_efrete_PEF.Impostos
        Dim tblCIOT As New CentralDranolix.Net.Recordset
        Dim lImpostos As VeldaTia.Net.CIOT_efrete_PEF.Impostos

        ' Starting from Nothing means an empty query result reaches the caller as Nothing rather
        ' than as an empty Impostos object.
        getImpostos = Nothing

        tblCIOT.Open("SELECT IRRF, SestSenat, INSS, ISSQN, OutrosImpostos, DescricaoOutrosImpostos FROM CIOTMovto" & _
                       " WHERE Controle = " & byControleCIOT, dbCIOT, True, 0, 10, 0, "")
        If Not tblCIOT.EOF Then
            lImpostos = New VeldaTia.Net.CIOT_efrete_PEF.Impostos
            lImpostos.IRRF = tblCIOT.Fields("IRRF")
            lImpostos.SestSenat = tblCIOT.Fields("SestSenat")
            lImpostos.INSS = tblCIOT.Fields("INSS")
            lImpostos.ISSQN = tblCIOT.Fields("ISSQN")
            If tblCIOT.Fields("OutrosImpostos") > 0 Then
                lImpostos.OutrosImpostos = tblCIOT.Fields("OutrosImpostos")
                lImpostos.DescricaoOutrosImpostos = Trim(tblCIOT.Fields("DescricaoOutrosImpostos"))
            End If
            getImpostos = lImpostos
        End If
    End Function

    ''' <summary>
    ''' Returns True only after the service reports success and the MovimentoCIOT status update has
    ''' run; every other exit leaves it False. byTblFilial must be on the branch row, because UF,
    ''' AmbienteCIOT, VersaoCIOT, the certificate columns and Codigo are all read from it.
    ''' </summary>
    Public Function TransmiteViagem(ByVal byControleCIOT As Double, byTblFilial As CentralDranolix.Net.Recordset) As Boolean
        Dim lCert = New System.Security.Cryptography.X509Certificates.X509Certificate2
        Dim lIapi As New VeldaTia.Net.CIOT_efrete_PEF.PefService
        Dim lRet As VeldaTia.Net.CIOT_efrete_PEF.AdicionarViagemResponse
        Dim lAdd As New VeldaTia.Net.CIOT_efrete_PEF.AdicionarViagemRequest
        Dim lDadosViagem As New VeldaTia.Net.CIOT_efrete_PEF.InformacoesBancarias
        Dim lViagens(0) As VeldaTia.Net.CIOT_efrete_PEF.Viagem2
        Dim lValores As New VeldaTia.Net.CIOT_efrete_PEF.ViagemValores
        Dim lNotasFiscais() As VeldaTia.Net.CIOT_efrete_PEF.NotaFiscal2
        Dim lPagamentos() As VeldaTia.Net.CIOT_efrete_PEF.Pagamento2
        Dim lToleranciaDePerdaDeMercadoria As New VeldaTia.Net.CIOT_efrete_PEF.ToleranciaDePerdaDeMercadoria1
        Dim tblMovtoCIOTPagto As New CentralDranolix.Net.Recordset
        Dim tblMovtoCIOT As New CentralDranolix.Net.Recordset
        Dim tblNFs As New CentralDranolix.Net.Recordset
        Dim tblRetorno As New CentralDranolix.Net.Recordset
        Dim lURL = ""
        Dim lSql = ""
        Dim lRes As String

        TransmiteViagem = False

        ' When no link can be resolved the function returns False without a message. Otherwise the
        ' URL held in lURL after this call becomes the endpoint of the service proxy.
        If Not LinkWebService(CIOT_TipoLink.CIOTPEF, byTblFilial.Fields("UF"), byTblFilial.Fields("AmbienteCIOT"), byTblFilial.Fields("VersaoCIOT"), lURL, 0) Then Exit Function
        lIapi.Url = lURL

        Try
            ' Any exception while loading the certificate is caught and reported with the branch
            ' code. A certificate whose NotAfter is earlier than the current local time is
            ' reported with its expiry date. Both cases stop before any trip data is queried.
            lCert = ObterCertificado(byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
            If lCert.NotAfter < Now Then
                lRes = "CERTIFICADO VENCEU EM [" & lCert.NotAfter.ToString & "]."
                Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                Exit Function
            End If
        Catch lEx As Exception
            lRes = "Erro ao ler Certificado. Filial: [" & byTblFilial.Fields("Codigo") & "]"
            Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
            Exit Function
        End Try
        ' Attaches the branch certificate as the client certificate that the proxy presents on its
        ' HTTPS calls.
        lIapi.ClientCertificates.Add(lCert)

        ' Joins MovimentoCIOT to CIOTMovto on Controle and looks up the CodigoMunicipioFOL code
        ' for the origin and destination cities. Because these are LEFT JOINs, a missing city
        ' gives a null code instead of dropping the row.
        lSql = "SELECT CIOTMovto.*, MovimentoCIOT.CIOT,"
        lSql &= " MunicipioOrigem.CodigoMunicipioFOL AS MunicipioOrigemIBGE, MunicipioDestino.CodigoMunicipioFOL AS MunicipioDestinoIBGE"

        lSql &= " FROM MovimentoCIOT"
        lSql &= " INNER JOIN CIOTMovto ON MovimentoCIOT.Controle = CIOTMovto.Controle"
        lSql &= " LEFT JOIN Cidade AS MunicipioOrigem ON MunicipioOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
        lSql &= " LEFT JOIN Cidade AS MunicipioDestino ON MunicipioDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"

        lSql &= " WHERE MovimentoCIOT.Controle = " & byControleCIOT

        tblMovtoCIOT.Open(lSql, dbCIOT, True, 0, 10, 0, "")
        ' When no joined row exists the function ends here, still False, and Imprime reports
        ' nothing.
        If Not tblMovtoCIOT.EOF Then
            ' Each request carries exactly one trip, which is why lViagens is declared with a
            ' single slot.
            lViagens(0) = New VeldaTia.Net.CIOT_efrete_PEF.Viagem2
            lViagens(0).DocumentoViagem = tblMovtoCIOT.Fields("DocumentoViagem")
            lViagens(0).CodigoMunicipioOrigem = tblMovtoCIOT.Fields("MunicipioOrigemIBGE")
            lViagens(0).CodigoMunicipioDestino = tblMovtoCIOT.Fields("MunicipioDestinoIBGE")

            lValores.TotalOperacao = tblMovtoCIOT.Fields("TotalOperacao")
            lValores.TotalViagem = tblMovtoCIOT.Fields("TotalViagem")
            lValores.TotalDeAdiantamento = tblMovtoCIOT.Fields("TotalDeAdiantamento")
            lValores.TotalDeQuitacao = tblMovtoCIOT.Fields("TotalDeQuitacao")
            lValores.Combustivel = tblMovtoCIOT.Fields("Combustivel")
            lValores.Pedagio = tblMovtoCIOT.Fields("Pedagio")
            lValores.OutrosCreditos = tblMovtoCIOT.Fields("OutrosCreditos")
            ' The justification text is sent only when the amount is positive; OutrosDebitos
            ' follows the same rule below.
            If tblMovtoCIOT.Fields("OutrosCreditos") > 0 Then
                lValores.JustificativaOutrosCreditos = Trim(tblMovtoCIOT.Fields("JustificativaOutrosCreditos"))
            End If
            lValores.Seguro = tblMovtoCIOT.Fields("Seguro")
            lValores.OutrosDebitos = tblMovtoCIOT.Fields("OutrosDebitos")
            If tblMovtoCIOT.Fields("OutrosDebitos") > 0 Then
                lValores.JustificativaOutrosDebitos = Trim(tblMovtoCIOT.Fields("JustificativaOutrosDebitos"))
            End If
            lViagens(0).Valores = lValores

            ' The text must match a case label apart from letter case. For example "efrete" maps
            ' to eFRETE, but "Transferencia Bancaria" without the accent falls to Case Else and
            ' aborts the send.
            Select Case tblMovtoCIOT.Fields("TipoPagamento")
                Case "eFRETE"
                    lViagens(0).TipoPagamento = VeldaTia.Net.CIOT_efrete_PEF.TipoPagamento.eFRETE
                Case "Transferência Bancária"
                    lViagens(0).TipoPagamento = VeldaTia.Net.CIOT_efrete_PEF.TipoPagamento.TransferenciaBancaria
                Case Else
                    lRes = "Tipo Pagamento [" & tblMovtoCIOT.Fields("TipoPagamento") & "] não encontrado..."
                    Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                    Exit Function
            End Select

            ' Invoices are selected by the Controle of the joined row, which equals byControleCIOT
            ' through the join. When none exist, NotasFiscais is never assigned on the trip.
            tblNFs.Open("SELECT * FROM CIOTNotasFiscais WHERE ControleCIOT = " & tblMovtoCIOT.Fields("Controle"), dbCIOT, True, 0, 10, 0, "")
            If Not tblNFs.EOF Then
                ' The array is sized from RecordCount and each element is addressed by
                ' AbsolutePosition. The loop therefore relies on AbsolutePosition running from 0
                ' to RecordCount - 1 as it steps through the rows.
                ReDim lNotasFiscais(tblNFs.RecordCount - 1)

                While Not tblNFs.EOF
                    lNotasFiscais(tblNFs.AbsolutePosition) = New VeldaTia.Net.CIOT_efrete_PEF.NotaFiscal2
                    lNotasFiscais(tblNFs.AbsolutePosition).Numero = tblNFs.Fields("Numero")
                    lNotasFiscais(tblNFs.AbsolutePosition).Serie = tblNFs.Fields("Serie")
                    ' The invoice date is set only when the field parses as a date; otherwise it
                    ' keeps its default value.
                    If IsDate(tblNFs.Fields("Data")) Then lNotasFiscais(tblNFs.AbsolutePosition).Data = tblNFs.Fields("Data")
                    lNotasFiscais(tblNFs.AbsolutePosition).ValorTotal = tblNFs.Fields("ValorTotal")
                    lNotasFiscais(tblNFs.AbsolutePosition).ValorDaMercadoriaPorUnidade = tblNFs.Fields("ValorDaMercadoriaPorUnidade")
                    ' Only the first four characters of the NCM code are sent, converted by CInt.
                    ' For example, "10059010" becomes 1005. A non-numeric prefix makes CInt throw,
                    ' and because this line sits outside any Try block the exception reaches the
                    ' caller.
                    lNotasFiscais(tblNFs.AbsolutePosition).CodigoNCMNaturezaCarga = CInt(Left(tblNFs.Fields("CodigoNCMNaturezaCarga"), 4))
                    ' The description is sent only when it is not blank after trimming.
                    If Trim(tblNFs.Fields("DescricaoDaMercadoria")) <> "" Then lNotasFiscais(tblNFs.AbsolutePosition).DescricaoDaMercadoria = tblNFs.Fields("DescricaoDaMercadoria")

                    ' Only "Kg" and "Tonelada" map to a unit; any other value stops the whole
                    ' send, even if earlier invoices were valid.
                    Select Case tblNFs.Fields("UnidadeDeMedidaDaMercadoria")
                        Case "Kg"
                            lNotasFiscais(tblNFs.AbsolutePosition).UnidadeDeMedidaDaMercadoria = VeldaTia.Net.CIOT_efrete_PEF.UnidadeDeMedidaDaMercadoria1.Kg
                        Case "Tonelada"
                            lNotasFiscais(tblNFs.AbsolutePosition).UnidadeDeMedidaDaMercadoria = VeldaTia.Net.CIOT_efrete_PEF.UnidadeDeMedidaDaMercadoria1.Tonelada
                        Case Else
                            lRes = "Unidade de Medida NF [" & tblNFs.Fields("UnidadeDeMedidaDaMercadoria") & "] não encontrado..."
                            Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                            Exit Function
                    End Select

                    ' Each of the three calculation types maps to the service enum value of the
                    ' same name; unknown text aborts the send.
                    Select Case tblNFs.Fields("TipoDeCalculo")
                        Case "Sem Quebra"
                            lNotasFiscais(tblNFs.AbsolutePosition).TipoDeCalculo = VeldaTia.Net.CIOT_efrete_PEF.ViagemTipoDeCalculo1.SemQuebra
                        Case "Quebra Somente Ultrapassado"
                            lNotasFiscais(tblNFs.AbsolutePosition).TipoDeCalculo = VeldaTia.Net.CIOT_efrete_PEF.ViagemTipoDeCalculo1.QuebraSomenteUltrapassado
                        Case "Quebra Integral"
                            lNotasFiscais(tblNFs.AbsolutePosition).TipoDeCalculo = VeldaTia.Net.CIOT_efrete_PEF.ViagemTipoDeCalculo1.QuebraIntegral
                        Case Else
                            lRes = "Tipo calculo NF [" & tblNFs.Fields("TipoDeCalculo") & "] não encontrado..."
                            Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                            Exit Function
                    End Select

                    ' The freight value per unit is sent only when it is positive. The embarked
                    ' quantity on the next line is always sent.
                    If tblNFs.Fields("ValorDoFretePorUnidadeDeMercadoria") > 0 Then lNotasFiscais(tblNFs.AbsolutePosition).ValorDoFretePorUnidadeDeMercadoria = tblNFs.Fields("ValorDoFretePorUnidadeDeMercadoria")
                    lNotasFiscais(tblNFs.AbsolutePosition).QuantidadeDaMercadoriaNoEmbarque = tblNFs.Fields("QuantidadeDaMercadoriaNoEmbarque")

                    ' Creating a new object for each invoice keeps each invoice's tolerance type
                    ' and value separate from the others.
                    lToleranciaDePerdaDeMercadoria = New VeldaTia.Net.CIOT_efrete_PEF.ToleranciaDePerdaDeMercadoria1
                    Select Case tblNFs.Fields("ToleranciaDePerdaDeMercadoriaTipo")
                        Case "Nenhum"
                            lToleranciaDePerdaDeMercadoria.Tipo = VeldaTia.Net.CIOT_efrete_PEF.TipoToleranciaDePerdaDeMercadoria1.Nenhum
                        Case "Porcentagem"
                            lToleranciaDePerdaDeMercadoria.Tipo = VeldaTia.Net.CIOT_efrete_PEF.TipoToleranciaDePerdaDeMercadoria1.Porcentagem
                        Case "Valor Absoluto"
                            lToleranciaDePerdaDeMercadoria.Tipo = VeldaTia.Net.CIOT_efrete_PEF.TipoToleranciaDePerdaDeMercadoria1.ValorAbsoluto
                        Case Else
                            lRes = "Tolerância Perda NF [" & tblNFs.Fields("ToleranciaDePerdaDeMercadoriaTipo") & "] não encontrado..."
                            Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                            Exit Function
                    End Select
                    lToleranciaDePerdaDeMercadoria.Valor = tblNFs.Fields("ToleranciaDePerdaDeMercadoriaValor")

                    lNotasFiscais(tblNFs.AbsolutePosition).ToleranciaDePerdaDeMercadoria = lToleranciaDePerdaDeMercadoria

                    tblNFs.MoveNext()
                End While

                lViagens(0).NotasFiscais = lNotasFiscais
            End If

            ' Payments are selected by byControleCIOT directly. With no rows, RecordCount is 0, so
            ' the ReDim below makes a zero-length array and an empty payment list is sent.
            tblMovtoCIOTPagto.Open("SELECT * FROM CIOTPagamentos WHERE ControleCIOT = " & byControleCIOT, dbCIOT, True, 0, 10, 0, "")
            ReDim lPagamentos(tblMovtoCIOTPagto.RecordCount - 1)
            While Not tblMovtoCIOTPagto.EOF
                lPagamentos(tblMovtoCIOTPagto.AbsolutePosition) = New VeldaTia.Net.CIOT_efrete_PEF.Pagamento2
                lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).IdPagamentoCliente = tblMovtoCIOTPagto.Fields("Codigo")
                ' Formatting the date to text and parsing it back with CDate drops any fractional
                ' seconds. For example, 10:15:30.750 is sent as 10:15:30.
                lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).DataDeLiberacao = CDate(Format(tblMovtoCIOTPagto.Fields("DataDeLiberacao"), "yyyy-MM-dd HH:mm:ss"))
                lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Valor = tblMovtoCIOTPagto.Fields("Valor")
                ' Each payment has its own payment type, checked separately from the trip's type
                ' above; unknown text aborts the send.
                Select Case tblMovtoCIOTPagto.Fields("TipoPagamento")
                    Case "Transferência Bancária"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).TipoPagamento = VeldaTia.Net.CIOT_efrete_PEF.TipoPagamento.TransferenciaBancaria
                    Case "eFRETE"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).TipoPagamento = VeldaTia.Net.CIOT_efrete_PEF.TipoPagamento.eFRETE
                    Case Else
                        lRes = "Tipo Pagamento [" & tblMovtoCIOTPagto.Fields("TipoPagamento") & "] não encontrado..."
                        Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                        Exit Function
                End Select

                ' Five category texts are accepted; any other value stops the send.
                Select Case tblMovtoCIOTPagto.Fields("Categoria")
                    Case "Adiantamento"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Categoria = VeldaTia.Net.CIOT_efrete_PEF.CategoriaPagamento.Adiantamento
                    Case "Estadia"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Categoria = VeldaTia.Net.CIOT_efrete_PEF.CategoriaPagamento.Estadia
                    Case "Quitação"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Categoria = VeldaTia.Net.CIOT_efrete_PEF.CategoriaPagamento.Quitacao
                    Case "Sem Categoria"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Categoria = VeldaTia.Net.CIOT_efrete_PEF.CategoriaPagamento.SemCategoria
                    Case "Frota"
                        lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Categoria = VeldaTia.Net.CIOT_efrete_PEF.CategoriaPagamento.Frota
                    Case Else
                        lRes = "Categoria Pagamento [" & tblMovtoCIOTPagto.Fields("Categoria") & "] não encontrado..."
                        Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                        Exit Function
                End Select

                lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).Documento = tblMovtoCIOTPagto.Fields("Documento")

                ' Bank details are attached only to bank-transfer payments. A new
                ' InformacoesBancarias is created for each payment, so no two payments share one.
                If tblMovtoCIOTPagto.Fields("TipoPagamento") = "Transferência Bancária" Then
                    lDadosViagem = New VeldaTia.Net.CIOT_efrete_PEF.InformacoesBancarias
                    lDadosViagem.InstituicaoBancaria = tblMovtoCIOTPagto.Fields("InstituicaoBancaria")
                    lDadosViagem.Agencia = tblMovtoCIOTPagto.Fields("Agencia")
                    lDadosViagem.Conta = tblMovtoCIOTPagto.Fields("Conta")
                    lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).InformacoesBancarias = lDadosViagem
                End If

                ' The additional information is sent only when it is not blank after trimming.
                If Trim(tblMovtoCIOTPagto.Fields("InformacaoAdicional")) <> "" Then lPagamentos(tblMovtoCIOTPagto.AbsolutePosition).InformacaoAdicional = tblMovtoCIOTPagto.Fields("InformacaoAdicional")
                tblMovtoCIOTPagto.MoveNext()
            End While

            ' The request carries the CIOT code read from MovimentoCIOT, the integrator value held
            ' in fIntegrador, the single trip and all payments, with Versao set to 2.
            lAdd.NaoAdicionarParcialmente = "true"
            lAdd.CodigoIdentificacaoOperacao = tblMovtoCIOT.Fields("CIOT")
            lAdd.Integrador = fIntegrador
            lAdd.Viagens = lViagens
            lAdd.Pagamentos = lPagamentos
            lAdd.Versao = 2

            Try
                lIapi.ClientCertificates.Add(lCert)
                ' An exception from this call or from the status update below is caught, reported
                ' with its message, and leaves the result False.
                lRet = lIapi.AdicionarViagem(lAdd)

                'Formata Retorno
                If lRet.Sucesso = True Then
                    lRes = "Dados viagem adicionado com sucesso."
                    Imprime(lRes, byControleCIOT, False, True, False, 0, False, 0, False)

                    ' tblRetorno is used as a list of column assignments: Status 3, plus whatever
                    ' AtribuirDataOperador adds. Update(False) turns that list into the text
                    ' placed between the table name and the WHERE clause of the UPDATE statement.
                    tblRetorno.Clear()
                    tblRetorno.Add("Status", 3, Recordset.TP.cInteger)
                    fCommander.AtribuirDataOperador(tblRetorno)

                    dbCIOT.Execute("UPDATE MovimentoCIOT " & tblRetorno.Update(False) & " WHERE Controle = " & byControleCIOT)

                    ' The result becomes True only after the status update has executed without
                    ' throwing.
                    TransmiteViagem = True
                Else
                    ' When the service returns Sucesso False, the message in Excecao is reported
                    ' through Imprime and the function returns False.
                    With lRet.Excecao
                        lRes = .Mensagem
                        Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
                        .Mensagem = lRes
                    End With
                End If
            Catch ex As Exception
                lRes = "Erro ao tentar adicionar viagem. Erro: " & ex.Message
                Imprime(lRes, byControleCIOT, True, True, False, 0, False, 0, False)
            End Try
        End If
    End Function

End Class
