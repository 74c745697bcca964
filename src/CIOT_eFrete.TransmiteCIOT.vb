' Builds one freight-transport operation request from the database, sends it to the CIOT web
' service, and records the identifier the service returns. TransmiteCIOT first resolves the
' service URL and loads the branch's client certificate. It then calls TransmiteMotorista,
' TransmiteProprietario and TransmiteVeiculo, and only after those succeed does it assemble an
' AdicionarOperacaoTransporteRequest from CIOTMovto and the related invoice, payment, party, phone
' and plate rows. The trip type stored on the operation decides which sections are filled: trips
' and invoices only for Padrão, taxes for every type but Frota, and payments for every type but
' TAC Agregado. On success the returned code and protocol are written to MovimentoCIOT; rejections
' and caught errors are reported through Imprime and the method returns False. Option Compare Text
' makes every string Select Case and equality test below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports CentralDranolix.Net.Recordset
Imports VeldaTia.Net.CIOT_efrete_PEF
Imports RestSharp
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

Partial Public Class CIOT_eFrete

    ''' <summary>
    ''' Returns True only when the service answers Sucesso and the MovimentoCIOT update has run;
    ''' every Exit Function before that point keeps the False assigned at the start. byTblFilial
    ''' supplies the branch settings (UF, environment, version, certificate data, Documento,
    ''' Codigo), and byTblCIOT supplies the Controle key used for the first query and for most log
    ''' lines.
    ''' </summary>
    Public Function TransmiteCIOT(byTblFilial As CentralDranolix.Net.Recordset, byTblCIOT As CentralDranolix.Net.Recordset) As Boolean
        Dim tbCIOT As New CentralDranolix.Net.Recordset
        Dim tbRepres As New CentralDranolix.Net.Recordset
        Dim tbTransp As New CentralDranolix.Net.Recordset
        Dim tbDestinatario As New CentralDranolix.Net.Recordset
        Dim strSQL As String
        Dim tb As New CentralDranolix.Net.Recordset

        ' _link is handed to LinkWebService and afterwards used as the service URL, so it must
        ' hold the endpoint once that call returns True.
        Dim _link As String = ""
        Dim cert As New X509Certificate2
        Dim FuncionalidadeCIOT As New PefService
        Dim RetornoFuncionalidadeCIOT As AdicionarOperacaoTransporteResponse
        ' A single request object, filled section by section through the rest of the method; any
        ' section that a branch below skips stays unset in what is sent.
        Dim ParamAdicionarOperacaoTransporte As New AdicionarOperacaoTransporteRequest

        ' Declared with one slot; only the Padrão branch creates slot 0 and attaches the array to
        ' the request.
        Dim Viagens(0) As Viagem
        Dim ValoresOperacaoPrincipal As New ViagemValores
        Dim NotaFiscalDaOperacaoPrincipal() As CIOT_efrete_PEF.NotaFiscal
        Dim Pagamentos_OperacaoPrincipal() As Pagamento
        Dim Tolerancia As New ToleranciaDePerdaDeMercadoria
        Dim DiferencaDeFrete As New DiferencaDeFrete
        Dim Tolerancia_DiferencaDeFrete As New DiferencaFreteTolerancia
        Dim MargemGanho_DiferencaDeFrete As New DiferencaFreteMargem
        Dim MargemPerda_DiferencaDeFrete As New DiferencaFreteMargem
        Dim Informacoes_Bancarias As New InformacoesBancarias
        Dim tbPagamentos As New CentralDranolix.Net.Recordset
        ' One-element array used first for the transporter observations, then reallocated for the
        ' accredited-network observations, so the two properties end up holding different arrays.
        Dim Observacoes(0) As String

        Dim Contratado As New Contratado
        Dim Motorista As New Motorista
        Dim Destinatario As New Destinatario
        Dim Endereco_Destinatario As New Endereco
        Dim Contratante As New Contratante
        Dim Endereco_Contratante As New Endereco
        Dim Subcontratante As New Subcontratante
        Dim Endereco_Subcontratante As New Endereco
        Dim Consignatario As New Consignatario
        Dim Endereco_Consignatario As New Endereco
        Dim TomadorServico As New TomadorServico
        Dim Endereco_TomadorServico As New Endereco

        ' Starts with one slot and is grown with ReDim Preserve as plates 1 to 5 are read near the
        ' end.
        Dim Veiculos(0) As CIOT_efrete_PEF.Veiculo
        Dim Telefone As New Telefone
        Dim Telefones As New Telefones

        ' Assigning the function name sets the value that any later Exit Function returns, so each
        ' early exit below reports failure without repeating this assignment.
        TransmiteCIOT = False

        ' When the endpoint cannot be resolved for the branch UF, environment and version, nothing
        ' is sent and the method ends with False, without a log line from this method.
        If LinkWebService(CIOT_TipoLink.CIOTPEF, byTblFilial("UF"), byTblFilial("AmbienteCIOT"), byTblFilial("VersaoCIOT"), _link, 0) = True Then

            FuncionalidadeCIOT.Url = _link

            Try
                ' Certificate loading runs in its own Try so that any exception while reading it
                ' is reported against the branch code instead of escaping the method.
                cert = ObterCertificado(byTblFilial("Certificado"), byTblFilial("CertificadoSenha"), byTblFilial("CertificadoA3"), byTblFilial("CertificadoA3Senha"))

                ' NotAfter is compared with the local clock; a certificate whose validity ended
                ' before now stops the transmission, and the expiry moment is written to the log.
                If cert.NotAfter < Now Then
                    Imprime("CERTIFICADO VENCEU EM [" + cert.NotAfter.ToString + "].", byTblCIOT("Controle"), True, True, False, 0, False, 0, False)
                    Return False
                End If
            Catch ex As Exception
                Imprime("Erro ao ler Certificado. Filial: [" & byTblFilial("Codigo") & "]", byTblCIOT("Controle"), True, True, False, 0, False, 0, False)
                Return False
            End Try

            ' Attaches the branch certificate to the service client used for the final
            ' AdicionarOperacaoTransporte call.
            FuncionalidadeCIOT.ClientCertificates.Add(cert)

            ' Reads the operation row and, through two LEFT JOINs on Cidade, the
            ' CodigoMunicipioFOL of origin and destination as MunicipioOrigemIBGE and
            ' MunicipioDestinoIBGE; an unmatched city still returns the row, with that column
            ' empty.
            strSQL = "SELECT CIOTMovto.*,"
            strSQL += " MunicipioOrigem.CodigoMunicipioFOL AS MunicipioOrigemIBGE, MunicipioDestino.CodigoMunicipioFOL AS MunicipioDestinoIBGE"
            strSQL += " FROM CIOTMovto"
            strSQL += " LEFT JOIN Cidade AS MunicipioOrigem ON MunicipioOrigem.Codigo = CIOTMovto.CodigoMunicipioOrigem"
            strSQL += " LEFT JOIN Cidade AS MunicipioDestino ON MunicipioDestino.Codigo = CIOTMovto.CodigoMunicipioDestino"
            strSQL += " WHERE CIOTMovto.Controle = " & byTblCIOT("Controle")
            tbCIOT.Open(strSQL, dbCIOT)

            ' All request assembly below depends on the operation row existing.
            If tbCIOT.EOF = False Then

                ' Driver, owner and vehicle are registered first and in this order; a False from
                ' any of them ends the method with False before the operation request is built.
                If TransmiteMotorista(byTblCIOT("Controle"), tbCIOT("Motorista"), byTblFilial) = False Then Exit Function
                If TransmiteProprietario(byTblCIOT("Controle"), tbCIOT("Contratado"), byTblFilial) = False Then Exit Function
                If TransmiteVeiculo(byTblCIOT("Controle"), tbCIOT("Placa1"), byTblFilial) = False Then Exit Function

                '----------------------------------------------------------------------------------------
                '--- Adicionar Operação de Transporte
                '----------------------------------------------------------------------------------------

                Select Case tbCIOT("TipoViagem")
                    ' Under Option Compare Text these labels match in any letter case, e.g.
                    ' "padrão" selects Padrao; any other text becomes Indefinido instead of
                    ' stopping the send.
                    Case "Frota" : ParamAdicionarOperacaoTransporte.TipoViagem = TipoViagem.Frota
                    Case "Padrão" : ParamAdicionarOperacaoTransporte.TipoViagem = TipoViagem.Padrao
                    Case "TAC Agregado" : ParamAdicionarOperacaoTransporte.TipoViagem = TipoViagem.TAC_Agregado
                    Case Else : ParamAdicionarOperacaoTransporte.TipoViagem = TipoViagem.Indefinido
                End Select

                ParamAdicionarOperacaoTransporte.Integrador = fIntegrador
                ' The layout version is fixed at 4 for every request built here.
                ParamAdicionarOperacaoTransporte.Versao = 4

                ' The stored yes/no text is upper-cased and mapped to the literal strings
                ' "true"/"false": "Sim" becomes "SIM" and then "true", "Não" becomes "NÃO" and
                ' then "false"; any other value passes through upper-cased.
                ParamAdicionarOperacaoTransporte.EmissaoGratuita = Replace(Replace(UCase(tbCIOT("EmissaoGratuita")), "SIM", "true"), "NÃO", "false")
                ' BloquearNaoEquiparado is forced to "false" for every trip type except Frota,
                ' which keeps the request's default value.
                Select Case UCase(tbCIOT("TipoViagem"))
                    Case "FROTA"
                    Case Else : ParamAdicionarOperacaoTransporte.BloquearNaoEquiparado = "false"
                End Select

                ' Keeps only the letters and digits of the branch document, e.g.
                ' "12.345.678/0001-95" becomes "12345678000195"; the same stripping is applied to
                ' every party document below.
                ParamAdicionarOperacaoTransporte.MatrizCNPJ = Regex.Replace(byTblFilial("Documento").ToString, "[^a-zA-Z0-9]", "")
                ' The local operation code is sent as the client-side identifier of the operation.
                ParamAdicionarOperacaoTransporte.IdOperacaoCliente = tbCIOT("Codigo")
                ' Start and end dates are sent only when the stored value is a valid date,
                ' formatted as "yyyy-MM-dd HH:mm:ss"; an empty or invalid value leaves the field
                ' unset. The start date also passes through ValNull before formatting.
                If IsDate(tbCIOT("DataInicioViagem")) = True Then ParamAdicionarOperacaoTransporte.DataInicioViagem = Format(ValNull(tbCIOT("DataInicioViagem"), ""), "yyyy-MM-dd HH:mm:ss")
                If IsDate(tbCIOT("DataFimViagem")) Then ParamAdicionarOperacaoTransporte.DataFimViagem = Format(tbCIOT("DataFimViagem"), "yyyy-MM-dd HH:mm:ss")

                Select Case UCase(tbCIOT("TipoViagem"))
                    Case "PADRÃO"
                        ' Only Padrão trips send the operation-level cargo NCM, cut to its first
                        ' four characters, e.g. "87654321" becomes "8765".
                        ParamAdicionarOperacaoTransporte.CodigoNCMNaturezaCarga = Left(tbCIOT("CodigoNCMNaturezaCarga"), 4)
                End Select

                ' Weight is sent only when positive; zero leaves PesoCarga at its default.
                If tbCIOT("PesoCarga") > 0 Then ParamAdicionarOperacaoTransporte.PesoCarga = tbCIOT("PesoCarga")

                Select Case UCase(tbCIOT("TipoViagem"))
                    Case "PADRÃO"
                        ' Padrão trips carry exactly one Viagem holding the travel document, the
                        ' IBGE origin and destination codes, the values, the payment type and the
                        ' invoices; other trip types send no Viagens at all.
                        Viagens(0) = New Viagem
                        Viagens(0).DocumentoViagem = tbCIOT("DocumentoViagem")
                        Viagens(0).CodigoMunicipioOrigem = tbCIOT("MunicipioOrigemIBGE")
                        Viagens(0).CodigoMunicipioDestino = tbCIOT("MunicipioDestinoIBGE")

                        ' Totals are copied field by field from the operation row without
                        ' recalculation, so they are only as consistent as the stored figures.
                        ValoresOperacaoPrincipal.TotalOperacao = tbCIOT("TotalOperacao")
                        ValoresOperacaoPrincipal.TotalViagem = tbCIOT("TotalViagem")
                        ValoresOperacaoPrincipal.TotalDeAdiantamento = tbCIOT("TotalDeAdiantamento")
                        ValoresOperacaoPrincipal.TotalDeQuitacao = tbCIOT("TotalDeQuitacao")
                        ValoresOperacaoPrincipal.Combustivel = tbCIOT("Combustivel")
                        ValoresOperacaoPrincipal.Pedagio = tbCIOT("Pedagio")
                        ValoresOperacaoPrincipal.OutrosCreditos = tbCIOT("OutrosCreditos")
                        ' The justification text is sent only when the amount is positive; the
                        ' same rule applies to OutrosDebitos below.
                        If tbCIOT("OutrosCreditos") > 0 Then ValoresOperacaoPrincipal.JustificativaOutrosCreditos = Trim(tbCIOT("JustificativaOutrosCreditos"))
                        ValoresOperacaoPrincipal.Seguro = tbCIOT("Seguro")
                        ValoresOperacaoPrincipal.OutrosDebitos = tbCIOT("OutrosDebitos")
                        If tbCIOT("OutrosDebitos") > 0 Then ValoresOperacaoPrincipal.JustificativaOutrosDebitos = Trim(tbCIOT("JustificativaOutrosDebitos"))

                        Viagens(0).Valores = ValoresOperacaoPrincipal

                        ' A trip accepts only "eFRETE" or "Transferência Bancária"; any other
                        ' value is logged and the method returns False before anything is sent.
                        Select Case tbCIOT("TipoPagamento")
                            Case "eFRETE"
                                Viagens(0).TipoPagamento = TipoPagamento.eFRETE

                            Case "Transferência Bancária"
                                Viagens(0).TipoPagamento = TipoPagamento.TransferenciaBancaria

                            Case Else
                                Imprime("Tipo Pagamento [" & tbCIOT("TipoPagamento") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                Exit Function
                        End Select

                        ' Loads the invoice rows of the operation; tbRepres is just a cursor
                        ' reused for this lookup.
                        strSQL = "SELECT * FROM CIOTNotasFiscais WHERE ControleCIOT = " & tbCIOT("Controle")
                        tbRepres.Open(strSQL, dbCIOT)

                        If tbRepres.EOF = False Then
                            ' The array is sized from RecordCount and each invoice is written at
                            ' AbsolutePosition, so the code relies on that position running from 0
                            ' to RecordCount-1 as MoveNext advances.
                            ReDim NotaFiscalDaOperacaoPrincipal(0 To tbRepres.RecordCount - 1)

                            While tbRepres.EOF = False
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition) = New CIOT_efrete_PEF.NotaFiscal
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).Numero = tbRepres("Numero")
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).Serie = tbRepres("Serie")
                                ' An invalid or empty invoice date leaves Data unset instead of
                                ' failing the assignment.
                                If IsDate(tbRepres("Data")) = True Then
                                    NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).Data = tbRepres("Data")
                                End If
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).ValorTotal = tbRepres("ValorTotal")
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).ValorDaMercadoriaPorUnidade = tbRepres("ValorDaMercadoriaPorUnidade")
                                ' Invoice-level NCM is cut to four characters, the same way as the
                                ' operation-level NCM above.
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).CodigoNCMNaturezaCarga = Left(tbRepres("CodigoNCMNaturezaCarga"), 4)
                                ' A blank description is not sent at all.
                                If Trim(tbRepres("DescricaoDaMercadoria")) <> "" Then
                                    NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).DescricaoDaMercadoria = tbRepres("DescricaoDaMercadoria")
                                End If

                                ' Each enumerated column must hold one of the listed labels; an
                                ' unknown label logs the stored value and exits with False,
                                ' discarding the invoices built so far.
                                Select Case tbRepres("UnidadeDeMedidaDaMercadoria")
                                    Case "Kg" : NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).UnidadeDeMedidaDaMercadoria = UnidadeDeMedidaDaMercadoria.Kg
                                    Case "Tonelada" : NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).UnidadeDeMedidaDaMercadoria = UnidadeDeMedidaDaMercadoria.Tonelada
                                    Case Else
                                        Imprime("Unidade de Medida NF [" & tbRepres("UnidadeDeMedidaDaMercadoria") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                        Exit Function
                                End Select

                                ' The three loss-calculation labels map one-to-one onto
                                ' ViagemTipoDeCalculo values.
                                Select Case tbRepres("TipoDeCalculo")
                                    Case "Sem Quebra" : NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).TipoDeCalculo = ViagemTipoDeCalculo.SemQuebra
                                    Case "Quebra Somente Ultrapassado" : NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).TipoDeCalculo = ViagemTipoDeCalculo.QuebraSomenteUltrapassado
                                    Case "Quebra Integral" : NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).TipoDeCalculo = ViagemTipoDeCalculo.QuebraIntegral
                                    Case Else
                                        Imprime("Tipo calculo NF [" & tbRepres("TipoDeCalculo") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                        Exit Function
                                End Select

                                ' Freight per unit is sent only when positive.
                                If tbRepres("ValorDoFretePorUnidadeDeMercadoria") > 0 Then NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).ValorDoFretePorUnidadeDeMercadoria = tbRepres("ValorDoFretePorUnidadeDeMercadoria")

                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).QuantidadeDaMercadoriaNoEmbarque = tbRepres("QuantidadeDaMercadoriaNoEmbarque")
                                ' A new tolerance object for each invoice keeps the invoices
                                ' independent; reusing one instance would leave every invoice
                                ' pointing at the values of the last row.
                                Tolerancia = New ToleranciaDePerdaDeMercadoria
                                Select Case tbRepres("ToleranciaDePerdaDeMercadoriaTipo")
                                    Case "Nenhum" : Tolerancia.Tipo = TipoToleranciaDePerdaDeMercadoria.Nenhum
                                    Case "Porcentagem" : Tolerancia.Tipo = TipoToleranciaDePerdaDeMercadoria.Porcentagem
                                    Case "Valor Absoluto" : Tolerancia.Tipo = TipoToleranciaDePerdaDeMercadoria.ValorAbsoluto
                                    Case Else
                                        Imprime("Tolerância Perda NF [" & tbRepres("ToleranciaDePerdaDeMercadoriaTipo") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                        Exit Function
                                End Select
                                ' Valor is copied whatever the Tipo, including Nenhum.
                                Tolerancia.Valor = tbRepres("ToleranciaDePerdaDeMercadoriaValor")
                                NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).ToleranciaDePerdaDeMercadoria = Tolerancia

                                ' The freight-difference block is optional: it is built only when
                                ' DiferencaDeFreteTipo is not blank, and then all five of its
                                ' enumerated columns must hold known labels or the method exits.
                                If Trim(tbRepres("DiferencaDeFreteTipo")) <> "" Then
                                    ' Fresh objects are created for each invoice for the same
                                    ' reason as the tolerance above; tolerance, gain margin and
                                    ' loss margin are separate instances, so setting one does not
                                    ' change another.
                                    DiferencaDeFrete = New DiferencaDeFrete : Tolerancia_DiferencaDeFrete = New DiferencaFreteTolerancia
                                    MargemGanho_DiferencaDeFrete = New DiferencaFreteMargem : MargemPerda_DiferencaDeFrete = New DiferencaFreteMargem
                                    Select Case tbRepres("DiferencaDeFreteTipo")
                                        Case "Sem Diferença" : DiferencaDeFrete.Tipo = DiferencaFreteTipo.SemDiferenca
                                        Case "Somente Ultrapassado" : DiferencaDeFrete.Tipo = DiferencaFreteTipo.SomenteUltrapassado
                                        Case "Integral" : DiferencaDeFrete.Tipo = DiferencaFreteTipo.Integral
                                        Case Else
                                            Imprime("Diferença de Frete Tipo NF [" & tbRepres("DiferencaDeFreteTipo") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                            Exit Function
                                    End Select
                                    ' The recalculation base accepts only "Quantidade Desembarque"
                                    ' or "Quantidade Menor".
                                    Select Case tbRepres("DiferencaDeFreteBase")
                                        Case "Quantidade Desembarque" : DiferencaDeFrete.Base = DiferencaFreteBaseCalculo.QuantidadeDesembarque
                                        Case "Quantidade Menor" : DiferencaDeFrete.Base = DiferencaFreteBaseCalculo.QuantidadeMenor
                                        Case Else
                                            Imprime("Diferença de Frete Base Recalculo NF [" & tbRepres("DiferencaDeFreteBase") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                            Exit Function
                                    End Select
                                    ' Tolerance, gain margin and loss margin share the
                                    ' TipoProporcao labels Nenhum, Porcentagem and Absoluto; here
                                    ' the label is "Absoluto", while the loss-of-goods tolerance
                                    ' above expects "Valor Absoluto".
                                    Select Case tbRepres("DiferencaDeFreteToleranciaTipo")
                                        Case "Nenhum" : Tolerancia_DiferencaDeFrete.Tipo = TipoProporcao.Nenhum
                                        Case "Porcentagem" : Tolerancia_DiferencaDeFrete.Tipo = TipoProporcao.Porcentagem
                                        Case "Absoluto" : Tolerancia_DiferencaDeFrete.Tipo = TipoProporcao.Absoluto
                                        Case Else
                                            Imprime("Diferença de Frete Tolerância NF [" & tbRepres("DiferencaDeFreteToleranciaTipo") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                            Exit Function
                                    End Select
                                    Tolerancia_DiferencaDeFrete.Valor = tbRepres("DiferencaDeFreteToleranciaValor")
                                    DiferencaDeFrete.Tolerancia = Tolerancia_DiferencaDeFrete
                                    Select Case tbRepres("DiferencaDeFreteMargemGanhoTipo")
                                        Case "Nenhum" : MargemGanho_DiferencaDeFrete.Tipo = TipoProporcao.Nenhum
                                        Case "Porcentagem" : MargemGanho_DiferencaDeFrete.Tipo = TipoProporcao.Porcentagem
                                        Case "Absoluto" : MargemGanho_DiferencaDeFrete.Tipo = TipoProporcao.Absoluto
                                        Case Else
                                            Imprime("Diferença de Frete Margem Ganho NF [" & tbRepres("DiferencaDeFreteMargemGanhoTipo") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                            Exit Function
                                    End Select
                                    MargemGanho_DiferencaDeFrete.Valor = tbRepres("DiferencaDeFreteMargemGanhoValor")
                                    DiferencaDeFrete.MargemGanho = MargemGanho_DiferencaDeFrete
                                    Select Case tbRepres("DiferencaDeFreteMargemPerdaTipo")
                                        Case "Nenhum" : MargemPerda_DiferencaDeFrete.Tipo = TipoProporcao.Nenhum
                                        Case "Porcentagem" : MargemPerda_DiferencaDeFrete.Tipo = TipoProporcao.Porcentagem
                                        Case "Absoluto" : MargemPerda_DiferencaDeFrete.Tipo = TipoProporcao.Absoluto
                                        Case Else
                                            Imprime("Diferença de Frete Margem Perda NF [" & tbRepres("DiferencaDeFreteMargemPerdaTipo") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                                            Exit Function
                                    End Select
                                    MargemPerda_DiferencaDeFrete.Valor = tbRepres("DiferencaDeFreteMargemPerdaValor")
                                    DiferencaDeFrete.MargemPerda = MargemPerda_DiferencaDeFrete
                                    NotaFiscalDaOperacaoPrincipal(tbRepres.AbsolutePosition).DiferencaDeFrete = DiferencaDeFrete
                                End If

                                ' MoveNext stays at the end of the loop body, after every use of
                                ' AbsolutePosition for the current row.
                                tbRepres.MoveNext()
                            End While
                            ' Invoices are attached only when at least one row was found; with
                            ' none, NotasFiscais is left unset.
                            Viagens(0).NotasFiscais = NotaFiscalDaOperacaoPrincipal
                        End If

                        ' The one-trip array reaches the request only inside the Padrão branch.
                        ParamAdicionarOperacaoTransporte.Viagens = Viagens
                End Select

                Select Case UCase(tbCIOT("TipoViagem"))
                    Case "FROTA"
                    Case Else
                        ' Taxes are built by getImpostos from the operation's Controle for every
                        ' trip type except Frota.
                        ParamAdicionarOperacaoTransporte.Impostos = getImpostos(tbCIOT("Controle"))
                End Select

                Select Case UCase(tbCIOT("TipoViagem"))
                    Case "TAC AGREGADO"
                    Case Else

                        ' The array is reset here; payments are rebuilt and sent for every trip
                        ' type except TAC Agregado.
                        Pagamentos_OperacaoPrincipal = Nothing

                        strSQL = "SELECT * FROM CIOTPagamentos WHERE ControleCIOT = " & tbCIOT("Controle")
                        tbPagamentos.Open(strSQL, dbCIOT)

                        ' Sized from the payment row count and filled by AbsolutePosition, with
                        ' the same indexing rule as the invoice loop.
                        ReDim Pagamentos_OperacaoPrincipal(0 To tbPagamentos.RecordCount - 1)

                        While tbPagamentos.EOF = False

                            Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition) = New Pagamento
                            Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).IdPagamentoCliente = tbPagamentos("Codigo")
                            ' Unlike the trip dates, the release date is formatted without an
                            ' IsDate check.
                            Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).DataDeLiberacao = Format(tbPagamentos("DataDeLiberacao"), "yyyy-MM-dd HH:mm:ss")
                            Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Valor = tbPagamentos("Valor")

                            Select Case tbPagamentos("TipoPagamento")
                                Case "Transferência Bancária"
                                    Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).TipoPagamento = TipoPagamento.TransferenciaBancaria

                                Case "eFRETE"
                                    Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).TipoPagamento = TipoPagamento.eFRETE

                                Case Else
                                    ' Logged against tbCIOT("Controle"), which equals
                                    ' byTblCIOT("Controle") because the operation row was selected
                                    ' by that key.
                                    Imprime("Tipo Pagamento [" & tbPagamentos("TipoPagamento") & "] não encontrado...", tbCIOT("Controle"), True, True, False, 0, False, 0, False)
                                    Exit Function
                            End Select

                            ' Category labels map onto five CategoriaPagamento values; "Quitação"
                            ' must be stored with its accent to match.
                            Select Case tbPagamentos("Categoria")
                                Case "Adiantamento" : Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Categoria = CategoriaPagamento.Adiantamento
                                Case "Estadia" : Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Categoria = CategoriaPagamento.Estadia
                                Case "Quitação" : Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Categoria = CategoriaPagamento.Quitacao
                                Case "Sem Categoria" : Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Categoria = CategoriaPagamento.SemCategoria
                                Case "Frota" : Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Categoria = CategoriaPagamento.Frota
                                Case Else
                                    Imprime("Categoria Pagamento [" & tbPagamentos("Categoria") & "] não encontrado...", tbCIOT("Controle"), True, True, False, 0, False, 0, False)
                                    Exit Function
                            End Select

                            Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).Documento = tbPagamentos("Documento")

                            ' Bank details are attached only to bank-transfer payments, and each
                            ' payment gets its own InformacoesBancarias instance, so earlier
                            ' payments keep their own account.
                            If tbPagamentos("TipoPagamento") = "Transferência Bancária" Then

                                Informacoes_Bancarias = New InformacoesBancarias
                                Informacoes_Bancarias.InstituicaoBancaria = tbPagamentos("InstituicaoBancaria")
                                Informacoes_Bancarias.Agencia = tbPagamentos("Agencia")
                                Informacoes_Bancarias.Conta = tbPagamentos("Conta")

                                Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).InformacoesBancarias = Informacoes_Bancarias
                            End If

                            ' Additional information is sent only when it is not blank.
                            If Trim(tbPagamentos("InformacaoAdicional")) <> "" Then Pagamentos_OperacaoPrincipal(tbPagamentos.AbsolutePosition).InformacaoAdicional = tbPagamentos("InformacaoAdicional")

                            tbPagamentos.MoveNext()
                        End While

                        ParamAdicionarOperacaoTransporte.Pagamentos = Pagamentos_OperacaoPrincipal
                End Select

                'Contratado
                strSQL = "SELECT RNTRC, Documento FROM Transportadora WHERE Codigo = " & tbCIOT("Contratado")
                ' tbTransp is reopened for each party lookup, and each Open replaces the previous
                ' result. When no Transportadora row matches Contratado, the request simply
                ' carries no Contratado.
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    Contratado.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")
                    Contratado.RNTRC = tbTransp("RNTRC")
                    ParamAdicionarOperacaoTransporte.Contratado = Contratado
                End If

                'Motorista
                strSQL = "SELECT Codigo, Documento, Habilitacao FROM Vendedor WHERE Codigo = " & tbCIOT("Motorista")
                ' The driver is read from Vendedor, and CNH comes from its Habilitacao column.
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    Motorista.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")
                    Motorista.CNH = tbTransp("Habilitacao")
                    ' TOP 1 with ORDER BY DataAlt, ascending by default, takes the CELULAR phone
                    ' with the earliest DataAlt for this Vendedor code; the same choice rule is
                    ' used for every phone lookup below.
                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Vendedor' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        ' CInt turns the SoNumeros result into an Integer; if that result is
                        ' empty, non-numeric or beyond the Integer range, CInt throws, and because
                        ' this part lies outside any Try the exception leaves TransmiteCIOT.
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Motorista.Celular = Telefone
                    End If
                    ParamAdicionarOperacaoTransporte.Motorista = Motorista
                End If

                'Destinatário
                strSQL = "SELECT Forcli.Codigo, Forcli.RazaoSocial, Forcli.Nome, Forcli.Documento, Forcli.Bairro, Forcli.Endereco, Forcli.NumeroEndereco, Forcli.EnderecoComplemento AS Complemento, Forcli.CEP, "
                strSQL += " Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
                strSQL += " FROM Forcli"
                strSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Forcli.CodigoCidade"
                strSQL += " WHERE Forcli.Codigo = " & tbCIOT("Destinatario")
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    ' A blank RazaoSocial falls back to Nome; every party below makes the same
                    ' choice.
                    If Trim(tbTransp("RazaoSocial")) <> "" Then
                        Destinatario.NomeOuRazaoSocial = tbTransp("RazaoSocial")
                    Else
                        Destinatario.NomeOuRazaoSocial = tbTransp("Nome")
                    End If
                    Destinatario.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")

                    ' Address fields are copied as stored; MunicipioIBGE comes from the LEFT JOIN
                    ' and is empty when the city is not matched.
                    Endereco_Destinatario.Bairro = tbTransp("Bairro")
                    Endereco_Destinatario.Rua = tbTransp("Endereco")
                    Endereco_Destinatario.Numero = tbTransp("NumeroEndereco")
                    Endereco_Destinatario.Complemento = tbTransp("Complemento")
                    Endereco_Destinatario.CEP = tbTransp("CEP")
                    Endereco_Destinatario.CodigoMunicipio = tbTransp("MunicipioIBGE")
                    Destinatario.Endereco = Endereco_Destinatario

                    ' A new Telefones object for each party keeps phones found for an earlier
                    ' party out of this one; each of the three lookups below fills its slot only
                    ' when a row exists.
                    Telefones = New Telefones

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Celular = Telefone
                    End If

                    ' The fixed line is the earliest COMERCIAL or RESIDENCIAL entry, whichever of
                    ' the two types it has.
                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fixo = Telefone
                    End If

                    ' The fax slot is filled only from a FAX entry.
                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fax = Telefone
                    End If

                    Destinatario.Telefones = Telefones

                    ' At most one party gets "true": the one whose label equals
                    ' ResponsavelPagamento ("Destinatário", "Contratante", "Subcontratante",
                    ' "Consignatário" or "Tomador"). Every other party found gets "false", and a
                    ' party that is not found is not sent at all.
                    If tbCIOT("ResponsavelPagamento") = "Destinatário" Then
                        Destinatario.ResponsavelPeloPagamento = "true"
                    Else
                        Destinatario.ResponsavelPeloPagamento = "false"
                    End If

                    ParamAdicionarOperacaoTransporte.Destinatario = Destinatario
                End If

                'Contratante
                strSQL = "SELECT Transportadora.Codigo, Transportadora.RazaoSocial, Transportadora.Nome, Transportadora.Documento, Transportadora.Bairro, Transportadora.Endereco,"
                strSQL += " Transportadora.NumeroEndereco, Transportadora.EnderecoComplemento AS Complemento, Transportadora.CEP, Transportadora.RNTRC, Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
                strSQL += " FROM Transportadora"
                strSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Transportadora.CodigoCidade"
                strSQL += " WHERE Transportadora.Codigo = " & tbCIOT("Contratante")
                ' Contratante is read from Transportadora by the Contratante column and, unlike
                ' the Forcli parties, also sends an RNTRC.
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    Contratante.RNTRC = tbTransp("RNTRC")
                    If Trim(tbTransp("RazaoSocial")) <> "" Then
                        Contratante.NomeOuRazaoSocial = tbTransp("RazaoSocial")
                    Else
                        Contratante.NomeOuRazaoSocial = tbTransp("Nome")
                    End If
                    Contratante.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")

                    Endereco_Contratante.Bairro = tbTransp("Bairro")
                    Endereco_Contratante.Rua = tbTransp("Endereco")
                    Endereco_Contratante.Numero = tbTransp("NumeroEndereco")
                    Endereco_Contratante.Complemento = tbTransp("Complemento")
                    Endereco_Contratante.CEP = tbTransp("CEP")
                    Endereco_Contratante.CodigoMunicipio = tbTransp("MunicipioIBGE")
                    Contratante.Endereco = Endereco_Contratante

                    ' Again a fresh Telefones object, filled from Telefone rows whose TabelaOrigem
                    ' is 'Transportadora'.
                    Telefones = New Telefones

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Celular = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & tbTransp("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fixo = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fax = Telefone
                    End If

                    Contratante.Telefones = Telefones

                    If tbCIOT("ResponsavelPagamento") = "Contratante" Then
                        Contratante.ResponsavelPeloPagamento = "true"
                    Else
                        Contratante.ResponsavelPeloPagamento = "false"
                    End If

                    ParamAdicionarOperacaoTransporte.Contratante = Contratante
                End If

                'Subcontratante
                strSQL = "SELECT Transportadora.Codigo, Transportadora.RazaoSocial, Transportadora.Nome, Transportadora.Documento, Transportadora.Bairro, Transportadora.Endereco,"
                strSQL += " Transportadora.NumeroEndereco, Transportadora.EnderecoComplemento AS Complemento, Transportadora.CEP, Transportadora.RNTRC, Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
                strSQL += " FROM Transportadora"
                strSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Transportadora.CodigoCidade"
                ' This is the same Transportadora query as for the contratante, keyed by the
                ' Subcontratante column.
                strSQL += " WHERE Transportadora.Codigo = " & tbCIOT("Subcontratante")
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    If Trim(tbTransp("RazaoSocial")) <> "" Then
                        Subcontratante.NomeOuRazaoSocial = tbTransp("RazaoSocial")
                    Else
                        Subcontratante.NomeOuRazaoSocial = tbTransp("Nome")
                    End If
                    Subcontratante.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")

                    Endereco_Subcontratante.Bairro = tbTransp("Bairro")
                    Endereco_Subcontratante.Rua = tbTransp("Endereco")
                    Endereco_Subcontratante.Numero = tbTransp("NumeroEndereco")
                    Endereco_Subcontratante.Complemento = tbTransp("Complemento")
                    Endereco_Subcontratante.CEP = tbTransp("CEP")
                    Endereco_Subcontratante.CodigoMunicipio = tbTransp("MunicipioIBGE")
                    Subcontratante.Endereco = Endereco_Subcontratante

                    Telefones = New Telefones

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Celular = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & tbTransp("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fixo = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Transportadora' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fax = Telefone
                    End If

                    Subcontratante.Telefones = Telefones

                    If tbCIOT("ResponsavelPagamento") = "Subcontratante" Then
                        Subcontratante.ResponsavelPeloPagamento = "true"
                    Else
                        Subcontratante.ResponsavelPeloPagamento = "false"
                    End If

                    ParamAdicionarOperacaoTransporte.Subcontratante = Subcontratante
                End If

                'Consignatario
                strSQL = "SELECT Forcli.Codigo, Forcli.RazaoSocial, Forcli.Nome, Forcli.Documento, Forcli.Bairro, Forcli.Endereco, Forcli.NumeroEndereco, Forcli.EnderecoComplemento AS Complemento, Forcli.CEP, "
                strSQL += " Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
                strSQL += " FROM Forcli"
                strSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Forcli.CodigoCidade"
                ' The consignee uses the Forcli query, keyed by the Consignatario column.
                strSQL += " WHERE Forcli.Codigo = " & tbCIOT("Consignatario")
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    If Trim(tbTransp("RazaoSocial")) <> "" Then
                        Consignatario.NomeOuRazaoSocial = tbTransp("RazaoSocial")
                    Else
                        Consignatario.NomeOuRazaoSocial = tbTransp("Nome")
                    End If
                    Consignatario.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")

                    Endereco_Consignatario.Bairro = tbTransp("Bairro")
                    Endereco_Consignatario.Rua = tbTransp("Endereco")
                    Endereco_Consignatario.Numero = tbTransp("NumeroEndereco")
                    Endereco_Consignatario.Complemento = tbTransp("Complemento")
                    Endereco_Consignatario.CEP = tbTransp("CEP")
                    Endereco_Consignatario.CodigoMunicipio = tbTransp("MunicipioIBGE")
                    Consignatario.Endereco = Endereco_Consignatario

                    Telefones = New Telefones

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Celular = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fixo = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fax = Telefone
                    End If

                    Consignatario.Telefones = Telefones

                    ' The label is matched with its accent, "Consignatário".
                    If tbCIOT("ResponsavelPagamento") = "Consignatário" Then
                        Consignatario.ResponsavelPeloPagamento = "true"
                    Else
                        Consignatario.ResponsavelPeloPagamento = "false"
                    End If

                    ParamAdicionarOperacaoTransporte.Consignatario = Consignatario
                End If

                'TomadorServico
                strSQL = "SELECT Forcli.Codigo, Forcli.RazaoSocial, Forcli.Nome, Forcli.Documento, Forcli.Bairro, Forcli.Endereco, Forcli.NumeroEndereco, Forcli.EnderecoComplemento AS Complemento, Forcli.CEP, "
                strSQL += " Cidade.CodigoMunicipioFOL AS MunicipioIBGE"
                strSQL += " FROM Forcli"
                strSQL += " LEFT JOIN Cidade ON Cidade.Codigo = Forcli.CodigoCidade"
                ' The service taker uses the Forcli query, keyed by the TomadorServico column.
                strSQL += " WHERE Forcli.Codigo = " & tbCIOT("TomadorServico")
                tbTransp.Open(strSQL, dbCIOT)
                If tbTransp.EOF = False Then
                    If Trim(tbTransp("RazaoSocial")) <> "" Then
                        TomadorServico.NomeOuRazaoSocial = tbTransp("RazaoSocial")
                    Else
                        TomadorServico.NomeOuRazaoSocial = tbTransp("Nome")
                    End If
                    TomadorServico.CpfOuCnpj = Regex.Replace(tbTransp("Documento").ToString, "[^a-zA-Z0-9]", "")

                    Endereco_TomadorServico.Bairro = tbTransp("Bairro")
                    Endereco_TomadorServico.Rua = tbTransp("Endereco")
                    Endereco_TomadorServico.Numero = tbTransp("NumeroEndereco")
                    Endereco_TomadorServico.Complemento = tbTransp("Complemento")
                    Endereco_TomadorServico.CEP = tbTransp("CEP")
                    Endereco_TomadorServico.CodigoMunicipio = tbTransp("MunicipioIBGE")
                    TomadorServico.Endereco = Endereco_TomadorServico

                    Telefones = New Telefones

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'CELULAR' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Celular = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND (Tipo = 'COMERCIAL' OR Tipo = 'RESIDENCIAL') ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fixo = Telefone
                    End If

                    strSQL = "SELECT TOP 1 DDD, Fone FROM Telefone WHERE TabelaOrigem = 'Forcli' AND Codigo = " & tbTransp("Codigo") & " AND Tipo = 'FAX' ORDER BY DataAlt"
                    tbDestinatario.Open(strSQL, dbCIOT)
                    If tbDestinatario.EOF = False Then
                        Telefone = New Telefone
                        Telefone.DDD = tbDestinatario("DDD")
                        Telefone.Numero = CInt(SoNumeros(tbDestinatario("Fone"), ""))
                        Telefones.Fax = Telefone
                    End If

                    TomadorServico.Telefones = Telefones

                    ' The label checked for this party is "Tomador", not the full member name.
                    If tbCIOT("ResponsavelPagamento") = "Tomador" Then
                        TomadorServico.ResponsavelPeloPagamento = "true"
                    Else
                        TomadorServico.ResponsavelPeloPagamento = "false"
                    End If

                    ParamAdicionarOperacaoTransporte.TomadorServico = TomadorServico

                End If

                ' Each non-blank plate N grows the array to N slots with ReDim Preserve, keeping
                ' earlier vehicles, so the final length is the number of the last non-blank plate.
                ' Example: Placa1 and Placa3 set and Placa2 blank gives three slots, with slot 1
                ' left Nothing.
                If Trim(tbCIOT("Placa1")) <> "" Then
                    ReDim Preserve Veiculos(0 To 0)
                    Veiculos(0) = New CIOT_efrete_PEF.Veiculo
                    Veiculos(0).Placa = Trim(tbCIOT("Placa1"))
                End If

                If Trim(tbCIOT("Placa2")) <> "" Then
                    ReDim Preserve Veiculos(0 To 1)
                    Veiculos(1) = New CIOT_efrete_PEF.Veiculo
                    Veiculos(1).Placa = Trim(tbCIOT("Placa2"))
                End If

                If Trim(tbCIOT("Placa3")) <> "" Then
                    ReDim Preserve Veiculos(0 To 2)
                    Veiculos(2) = New CIOT_efrete_PEF.Veiculo
                    Veiculos(2).Placa = Trim(tbCIOT("Placa3"))
                End If

                If Trim(tbCIOT("Placa4")) <> "" Then
                    ReDim Preserve Veiculos(0 To 3)
                    Veiculos(3) = New CIOT_efrete_PEF.Veiculo
                    Veiculos(3).Placa = Trim(tbCIOT("Placa4"))
                End If

                If Trim(tbCIOT("Placa5")) <> "" Then
                    ReDim Preserve Veiculos(0 To 4)
                    Veiculos(4) = New CIOT_efrete_PEF.Veiculo
                    Veiculos(4).Placa = Trim(tbCIOT("Placa5"))
                End If

                ' Vehicles are attached for every trip type.
                ParamAdicionarOperacaoTransporte.Veiculos = Veiculos

                ' Copied as stored from the operation row.
                ParamAdicionarOperacaoTransporte.CodigoIdentificacaoOperacaoPrincipal = tbCIOT("CodigoIdentificacaoOperacaoPrincipal")

                ' ObservacoesAoTransportador keeps a reference to this array; the ReDim below
                ' allocates a new one, so writing the credenciado text does not overwrite the
                ' transporter text already assigned.
                Observacoes(0) = Trim(tbCIOT("ObservacoesAoTransportador"))
                ParamAdicionarOperacaoTransporte.ObservacoesAoTransportador = Observacoes
                ReDim Observacoes(0)
                Observacoes(0) = Trim(tbCIOT("ObservacoesAoCredenciado"))
                ParamAdicionarOperacaoTransporte.ObservacoesAoCredenciado = Observacoes

                ' A blank value means the field is not sent; otherwise only "Rede Credenciada" or
                ' "Cliente" is accepted, and any other value exits with False.
                If Trim(tbCIOT("EntregaDocumentacao")) <> "" Then
                    Select Case tbCIOT("EntregaDocumentacao")
                        Case "Rede Credenciada" : ParamAdicionarOperacaoTransporte.EntregaDocumentacao = TipoEntregaDocumentacao.RedeCredenciada
                        Case "Cliente" : ParamAdicionarOperacaoTransporte.EntregaDocumentacao = TipoEntregaDocumentacao.Cliente
                        Case Else
                            Imprime("Entrega Documentação [" & tbCIOT("EntregaDocumentacao") & "] não encontrado...", byTblCIOT("controle"), True, True, False, 0, False, 0, False)
                            Exit Function
                    End Select
                End If

                ' Withdrawal and transfer counts are copied as stored.
                ParamAdicionarOperacaoTransporte.QuantidadeSaques = tbCIOT("QuantidadeSaques")
                ParamAdicionarOperacaoTransporte.QuantidadeTransferencias = tbCIOT("QuantidadeTransferencias")

            End If

            ' Only the service call and the status update are guarded here; an exception in either
            ' is logged with its message and the method returns False.
            Try

                FuncionalidadeCIOT.ClientCertificates.Add(cert)

                ' Sends the assembled request; the response carries Sucesso, the operation code,
                ' the service protocol and, on rejection, Excecao.Mensagem.
                RetornoFuncionalidadeCIOT = FuncionalidadeCIOT.AdicionarOperacaoTransporte(ParamAdicionarOperacaoTransporte)

                If RetornoFuncionalidadeCIOT.Sucesso = True Then
                    Imprime("CIOT enviado com sucesso.", byTblCIOT("Controle"), False, True, False, 0, False, 0, False)

                    Select Case UCase(tbCIOT("TipoViagem"))
                        Case "TAC AGREGADO"

                            ' TAC Agregado operations are stored with Status 1 and every other
                            ' type with Status 3, both together with the returned CIOT code and
                            ' protocol.
                            tb.Clear()
                            tb.Add("CIOT", RetornoFuncionalidadeCIOT.CodigoIdentificacaoOperacao, 2)
                            tb.Add("Protocolo", RetornoFuncionalidadeCIOT.ProtocoloServico, 2)
                            tb.Add("Status", 1, 1)
                            ' AtribuirDataOperador is applied to the same column set before
                            ' Update(False) produces the text placed between the table name and
                            ' the WHERE clause.
                            AtribuirDataOperador(tb)
                            ' The row is updated in MovimentoCIOT, keyed by the same Controle that
                            ' was used to read CIOTMovto.
                            dbCIOT.Execute("UPDATE MovimentoCIOT " & tb.Update(False) & " WHERE Controle = " & byTblCIOT("Controle"))

                        Case Else

                            tb.Clear()
                            tb.Add("CIOT", RetornoFuncionalidadeCIOT.CodigoIdentificacaoOperacao, 2)
                            tb.Add("Protocolo", RetornoFuncionalidadeCIOT.ProtocoloServico, 2)
                            tb.Add("Status", 3, 1)
                            AtribuirDataOperador(tb)
                            dbCIOT.Execute("UPDATE MovimentoCIOT " & tb.Update(False) & " WHERE Controle = " & byTblCIOT("Controle"))

                    End Select

                    ' True is set only after the update has run; if Execute throws, the catch
                    ' below logs it and the result stays False even though the service has already
                    ' accepted the operation.
                    TransmiteCIOT = True
                Else
                    ' A rejected operation logs the service's own message and leaves the result
                    ' False.
                    Imprime(RetornoFuncionalidadeCIOT.Excecao.Mensagem, byTblCIOT("Controle"), True, True, False, 0, False, 0, False)
                End If

            Catch ex As Exception
                ' Any exception from the call or the update is logged with its message against the
                ' operation's Controle.
                Imprime("Erro ao tentar enviar CIOT. Erro: " & ex.Message, byTblCIOT("Controle"), True, True, False, 0, False, 0, False)
            End Try

        End If
    End Function

End Class
