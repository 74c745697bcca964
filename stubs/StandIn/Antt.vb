' Stands in for the ANTT CIOT services (pefServices: id generation, declaration, query, cancel, close,
' rectification) and the production id generator (gerador-ciot): each reply is computed from the request,
' and every operation is kept so later calls find it by its id or its protocol.
Imports Newtonsoft.Json.Linq

Module Antt
    Private Class Operacao
        Public Id, Cnpj, Contratado, Protocolo, Verificador As String, Tipo As Integer, Ano As String
        Public Declarada, Cancelada, Encerrada As Boolean, Retificacoes As Integer
    End Class

    Private ReadOnly fPorId As New Dictionary(Of String, Operacao)
    Private ReadOnly fPorProtocolo As New Dictionary(Of String, Operacao)
    Private ReadOnly fTokens As New HashSet(Of String)

    ' A member of the request, its name in any case ("" when absent or null).
    Private Function V(o As JToken, nome As String) As String
        Dim j As JObject = TryCast(o, JObject)
        If j Is Nothing Then Return ""
        Dim t = j.GetValue(nome, StringComparison.OrdinalIgnoreCase)
        Return If(t Is Nothing OrElse t.Type = JTokenType.Null, "", t.ToString())
    End Function

    Public Function Hash(texto As String) As String
        Using md5 = Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Encoding.UTF8.GetBytes(texto))).Replace("-", "")
        End Using
    End Function

    Private Function Documento(s As String) As Boolean
        Return RegularExpressions.Regex.IsMatch(s, "^(\d{11}|\d{14})$")
    End Function

    ' A new 12-digit id (no leading zero) from the document and the series.
    Private Function NovoId(cnpj As String) As Operacao
        SyncLock fPorId
            Dim op As New Operacao With {.Cnpj = cnpj}
            op.Id = "9" & Right("0000" & cnpj, 4) & Proximo("antt-id").ToString.PadLeft(7, "0"c)
            fPorId(op.Id) = op
            Return op
        End SyncLock
    End Function

    Private Function Resultado(codigo As String, mensagem As String, Optional extra As JObject = Nothing) As Resposta
        Dim o = If(extra, New JObject)
        o("Codigo") = codigo : o("Mensagem") = mensagem
        Return RespondeJson(o.ToString(Newtonsoft.Json.Formatting.None))
    End Function

    Private Function Le(p As Pedido, ByRef o As JObject) As Resposta
        Try
            o = JObject.Parse(p.Corpo)
            Return Nothing
        Catch ex As Exception
            Return RespondeJson("{""message"":""JSON inválido: " & ex.Message.Replace("""", "'") & """}", 400)
        End Try
    End Function

    Public Function Gerar(p As Pedido) As Resposta
        Dim o As JObject = Nothing, r = Le(p, o)
        If r IsNot Nothing Then Return r
        Dim cnpj = V(o, "CpfCnpj")
        If Not Documento(cnpj) Then Return RespondeJson("{""Sucesso"":false,""Erros"":[""CpfCnpj inválido: '" & cnpj & "'""]}", 400)
        Dim op = NovoId(cnpj)
        Return RespondeJson("{""Sucesso"":true,""Mensagem"":""Id gerado"",""Dados"":{""CIOT"":""" & op.Id & """,""CpfCnpj"":""" & cnpj & """,""DataGeracao"":""" & Format(Now, "yyyy-MM-ddTHH:mm:ss") & """},""Erros"":[]}")
    End Function

    Public Function GeradorToken(p As Pedido) As Resposta
        If If(p.Cabecalhos("chave"), "") = "" Then Return RespondeJson("{""erro"":""chave ausente""}", 401)
        Dim t = Hash(p.Cabecalhos("chave") & Proximo("antt-token"))
        SyncLock fTokens
            fTokens.Add(t)
        End SyncLock
        Return RespondeJson("{""token"":""" & t & """}")
    End Function

    Public Function GeradorGerar(p As Pedido) As Resposta
        Dim t = Replace(If(p.Cabecalhos("Authorization"), ""), "Bearer ", "")
        If Not fTokens.Contains(t) Then Return RespondeJson("{""erro"":""token inválido""}", 401)
        Dim o As JObject = Nothing, r = Le(p, o)
        If r IsNot Nothing Then Return r
        Dim cnpj = V(o, "cpfCnpj")
        If Not Documento(cnpj) Then Return RespondeJson("{""erro"":""cpfCnpj inválido""}")
        Return RespondeJson("{""dados"":{""ciot"":""" & NovoId(cnpj).Id & """}}")
    End Function

    Public Function Declara(p As Pedido) As Resposta
        Dim o As JObject = Nothing, r = Le(p, o)
        If r IsNot Nothing Then Return r
        Dim op As Operacao = Nothing
        If Not fPorId.TryGetValue(V(o, "IdOperacaoTransporte"), op) Then Return Resultado("201", "IdOperacaoTransporte não gerado: '" & V(o, "IdOperacaoTransporte") & "'")
        If op.Declarada Then Return Resultado("219", "Operação " & op.Id & " já declarada")
        If Not RegularExpressions.Regex.IsMatch(V(o, "RNTRCContratado"), "^\d{9}$") Then Return Resultado("202", "RNTRCContratado deve ter 9 dígitos")
        If Not Documento(V(o, "CpfCnpjContratado")) OrElse Not Documento(V(o, "CpfCnpjContratante")) Then Return Resultado("203", "CpfCnpj do contratado ou do contratante inválido")
        Dim ini, fim, decl As Date
        If Not Date.TryParse(V(o, "DataInicioViagem"), ini) OrElse Not Date.TryParse(V(o, "DataFimViagem"), fim) OrElse Not Date.TryParse(V(o, "DataDeclaracao"), decl) OrElse fim < ini Then
            Return Resultado("204", "Datas da viagem inválidas")
        End If
        Dim tipo As Integer
        If Not Integer.TryParse(V(o, "TipoOperacao"), tipo) OrElse tipo < 1 OrElse tipo > 3 Then Return Resultado("205", "TipoOperacao inválido")
        op.Declarada = True : op.Tipo = tipo : op.Contratado = V(o, "CpfCnpjContratado") : op.Ano = decl.Year.ToString
        op.Verificador = Left(Hash(op.Id & op.Contratado), 4)
        op.Protocolo = decl.Year & op.Id
        SyncLock fPorProtocolo
            fPorProtocolo(op.Protocolo) = op
        End SyncLock
        Return Resultado("110", "Operação de transporte declarada", New JObject From {{"IdOperacaoTransporte", op.Id}, {"CodigoVerificador", op.Verificador}, {"Protocolo", op.Protocolo}})
    End Function

    Public Function Consulta(p As Pedido) As Resposta
        Dim o As JObject = Nothing, r = Le(p, o)
        If r IsNot Nothing Then Return r
        Dim op As Operacao = Nothing
        If Not fPorId.TryGetValue(V(o, "CodigoIdentificacaoOperacao"), op) OrElse Not op.Declarada OrElse op.Ano <> V(o, "AnoDeclaracao") Then
            Return Resultado("112", "Nenhuma operação declarada com o código " & V(o, "CodigoIdentificacaoOperacao") & " em " & V(o, "AnoDeclaracao"))
        End If
        Return Resultado("111", "CIOT " & op.Verificador & " encontrado", New JObject From {{"CodigoIdentificacaoOperacao", op.Id}})
    End Function

    ' The operation named by the request's protocol, or the error reply.
    Private Function PorProtocolo(p As Pedido, ByRef o As JObject, ByRef op As Operacao) As Resposta
        Dim r = Le(p, o)
        If r IsNot Nothing Then Return r
        If Not fPorProtocolo.TryGetValue(V(o, "CodigoIdentificacaoOperacao"), op) Then Return Resultado("241", "Operação não encontrada: '" & V(o, "CodigoIdentificacaoOperacao") & "'")
        Return Nothing
    End Function

    Private Function Evento(op As Operacao, codigo As String, mensagem As String, campoData As String) As Resposta
        Return Resultado(codigo, mensagem, New JObject From {{"CodigoIdentificacaoOperacao", op.Id},
            {"Protocolo", Format(Now, "yyyy") & Proximo("antt-protocolo").ToString.PadLeft(10, "0"c)}, {campoData, Format(Now, "yyyy-MM-ddTHH:mm:ss")}})
    End Function

    Public Function Cancela(p As Pedido) As Resposta
        Dim o As JObject = Nothing, op As Operacao = Nothing, r = PorProtocolo(p, o, op)
        If r IsNot Nothing Then Return r
        If op.Cancelada Then Return Resultado("222", "Operação já cancelada")
        If op.Encerrada Then Return Resultado("223", "Operação encerrada não pode ser cancelada")
        If V(o, "MotivoCancelamento").Trim.Length < 3 Then Return Resultado("221", "MotivoCancelamento obrigatório")
        op.Cancelada = True
        Return Evento(op, "110", "Operação cancelada", "DataCancelamento")
    End Function

    Public Function Encerra(p As Pedido) As Resposta
        Dim o As JObject = Nothing, op As Operacao = Nothing, r = PorProtocolo(p, o, op)
        If r IsNot Nothing Then Return r
        If op.Cancelada Then Return Resultado("224", "Operação cancelada não pode ser encerrada")
        If op.Encerrada Then Return Evento(op, "251", "Operação já encerrada", "DataEncerramento")
        If op.Tipo = 1 AndAlso V(o("DadosCarga"), "PesoTotalCarga") = "" Then Return Resultado("252", "PesoTotalCarga obrigatório para carga lotação")
        op.Encerrada = True
        Return Evento(op, "110", "Operação encerrada", "DataEncerramento")
    End Function

    Public Function Retifica(p As Pedido) As Resposta
        Dim o As JObject = Nothing, op As Operacao = Nothing, r = PorProtocolo(p, o, op)
        If r IsNot Nothing Then Return r
        If op.Cancelada OrElse op.Encerrada Then Return Resultado("262", "Operação cancelada ou encerrada não pode ser retificada")
        Dim valor As Double
        If Not Double.TryParse(V(o, "ValorFrete"), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valor) OrElse valor <= 0 Then Return Resultado("261", "ValorFrete inválido: '" & V(o, "ValorFrete") & "'")
        op.Retificacoes += 1
        Return Evento(op, "110", "Operação retificada", "DataRetificacao")
    End Function
End Module
