' Stands in for the NDD Cargo integration API (OAuth client-credentials token; batch declaration of
' transport operations and its query; cancel, close and alter with their queries; summary): each reply is
' computed from the request and from what was declared, and every lot and event is kept for later calls.
' A client's secret is registered by its first token request; a later request with another secret is refused.
Imports Newtonsoft.Json.Linq

Module Ndd
    Private Class Lote
        Public Guid, Cnpj, Numero, Serie, Ciot, Verificador As String, Tipo As Integer
        Public Cancelado, Encerrado As Boolean, Alteracoes As Integer
    End Class

    Private ReadOnly fLotes As New Dictionary(Of String, Lote)      ' by guid of the declaration
    Private ReadOnly fPorCiot As New Dictionary(Of String, Lote)
    Private ReadOnly fEventos As New Dictionary(Of String, KeyValuePair(Of String, Lote))   ' guid -> (kind, lot)
    Private ReadOnly fClientes As New Dictionary(Of String, String)
    Private ReadOnly fTokens As New Dictionary(Of String, Date)

    Private Function V(o As JToken, nome As String) As String
        Dim j As JObject = TryCast(o, JObject)
        If j Is Nothing Then Return ""
        ' Names match ignoring case, so this one lookup serves both "Ciot" in Evento and "ciot" in
        ' Resumo.
        Dim t = j.GetValue(nome, StringComparison.OrdinalIgnoreCase)
        Return If(t Is Nothing OrElse t.Type = JTokenType.Null, "", t.ToString())
    End Function

    Private Function Json(o As JObject, Optional status As Integer = 200) As Resposta
        Return RespondeJson(o.ToString(Newtonsoft.Json.Formatting.None), status)
    End Function

    Private Function Falha(codigo As String, mensagem As String, Optional campo As String = "", Optional status As Integer = 200) As Resposta
        Dim erro As New JObject From {{"codigo", codigo}, {"mensagem", mensagem}}
        If campo <> "" Then erro("campo") = campo
        Return Json(New JObject From {{"sucesso", False}, {"codigo", codigo}, {"mensagem", mensagem}, {"erros", New JArray(erro)}}, status)
    End Function

    Private Function NovoGuid(semente As String) As String
        ' The series counter is joined to the seed, so the same seed still yields a new GUID on
        ' each call.
        Return New Guid(Security.Cryptography.MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(semente & Proximo("ndd-guid")))).ToString()
    End Function

    Public Function Token(p As Pedido) As Resposta
        Dim f = Web.HttpUtility.ParseQueryString(p.Corpo)
        Dim id = If(f("client_id"), ""), segredo = If(f("client_secret"), "")
        If f("grant_type") <> "client_credentials" OrElse id = "" OrElse segredo = "" Then Return Json(New JObject From {{"error", "invalid_request"}}, 400)
        SyncLock fClientes
            If Not fClientes.ContainsKey(id) Then fClientes(id) = segredo
            If fClientes(id) <> segredo Then Return Json(New JObject From {{"error", "invalid_client"}, {"error_description", "client_secret inválido para " & id}}, 401)
            Dim t = Antt.Hash(id & segredo & Proximo("ndd-token"))
            fTokens(t) = Now.AddSeconds(3600)
            Return Json(New JObject From {{"access_token", t}, {"token_type", "Bearer"}, {"expires_in", 3600}})
        End SyncLock
    End Function

    Public Function Frete(p As Pedido) As Resposta
        Dim t = Replace(If(p.Cabecalhos("Authorization"), ""), "Bearer ", ""), validade As Date
        If Not fTokens.TryGetValue(t, validade) OrElse validade < Now Then Return Json(New JObject From {{"sucesso", False}, {"mensagem", "token ausente ou vencido"}}, 401)
        ' /frete/lote/operacaoTransporte/[acao/]{cnpj}[/{guid}]
        Dim partes = p.Caminho.Substring("/frete/lote/operacaoTransporte/".Length).Split("/"c).ToList()
        ' A path with no action starts with the numeric CNPJ and counts as "declarar";
        ' "cancelar/{cnpj}/{guid}" gives acao "cancelar", and the next line drops that segment.
        Dim acao = If(partes.Count > 0 AndAlso Not IsNumeric(partes(0)), partes(0).ToLower(), "declarar")
        If acao <> "declarar" Then partes.RemoveAt(0)
        Dim cnpj = partes(0), guid = If(partes.Count > 1, partes(1), "")
        If p.Metodo = "GET" Then Return Consulta(acao, cnpj, guid)
        Dim o As JObject
        Try
            o = JObject.Parse(p.Corpo)
        Catch ex As Exception
            Return Falha("400", "JSON inválido", status:=400)
        End Try
        Select Case acao
            Case "declarar" : Return Declara(cnpj, o)
            Case "resumo" : Return Resumo(cnpj, o)
            Case Else : Return Evento(acao, cnpj, o)
        End Select
    End Function

    Private Function Declara(cnpj As String, o As JObject) As Resposta
        Dim ide = o("ide"), transp = o("transp")
        If V(ide, "cnpj") <> cnpj Then Return Falha("400", "ide.cnpj difere do CNPJ da rota", "ide.cnpj", 400)
        If V(ide, "numero") = "" OrElse V(ide, "serie") = "" Then Return Falha("400", "numero e serie obrigatórios", "ide.numero", 400)
        If Not RegularExpressions.Regex.IsMatch(V(transp, "rntrc"), "^\d{9}$") Then Return Falha("400", "RNTRC deve ter 9 dígitos: '" & V(transp, "rntrc") & "'", "transp.rntrc", 400)
        If Not RegularExpressions.Regex.IsMatch(V(transp, "cpfCnpj"), "^(\d{11}|\d{14})$") Then Return Falha("400", "CPF/CNPJ do transportador inválido", "transp.cpfCnpj", 400)
        If TryCast(o("veiculos"), JArray) Is Nothing OrElse o("veiculos").Count = 0 Then Return Falha("400", "Informe ao menos um veículo", "veiculos", 400)
        SyncLock fLotes
            If fLotes.Values.Any(Function(x) x.Cnpj = cnpj AndAlso x.Numero = V(ide, "numero") AndAlso x.Serie = V(ide, "serie")) Then
                Return Falha("219", "Operação " & V(ide, "numero") & "/" & V(ide, "serie") & " já declarada")
            End If
            Dim l As New Lote With {.Cnpj = cnpj, .Numero = V(ide, "numero"), .Serie = V(ide, "serie"), .Tipo = CInt(Val(V(ide, "tipoOperacao")))}
            l.Guid = NovoGuid(cnpj & l.Numero)
            Dim h = Antt.Hash(cnpj & l.Numero & l.Serie)
            ' The CIOT is "2", then the two-digit year, then the series number padded to nine
            ' digits, so the first lot gets "2" & yy & "000000001".
            l.Ciot = "2" & Format(Now, "yy") & Proximo("ndd-ciot").ToString.PadLeft(9, "0"c)
            ' The first six characters of the hash, read as hexadecimal, mod 9000 plus 1000, give
            ' a four-digit code from 1000 to 9999; "00000a" gives 1010.
            l.Verificador = (1000 + Convert.ToInt32(h.Substring(0, 6), 16) Mod 9000).ToString()
            fLotes(l.Guid) = l : fPorCiot(l.Ciot) = l
            Return Json(New JObject From {{"sucesso", True}, {"guid", l.Guid}, {"mensagem", "Lote " & l.Numero & " recebido"}})
        End SyncLock
    End Function

    Private Function Consulta(acao As String, cnpj As String, guid As String) As Resposta
        If acao = "declarar" Then
            Dim l As Lote = Nothing
            If Not fLotes.TryGetValue(guid, l) OrElse l.Cnpj <> cnpj Then Return Falha("404", "Lote não encontrado: " & guid, status:=404)
            Return Json(New JObject From {{"concluido", True}, {"retornoLoteOT", New JArray(New JObject From {{"numero", l.Numero}, {"serie", l.Serie},
                {"sucesso", True}, {"ciot", l.Ciot}, {"ciotCodVerificador", l.Verificador}, {"erros", New JArray()}})}})
        End If
        Dim e As KeyValuePair(Of String, Lote)
        If Not fEventos.TryGetValue(guid, e) OrElse e.Key <> acao OrElse e.Value.Cnpj <> cnpj Then
            Return Json(New JObject From {{"sucesso", False}, {"erros", New JArray(New JObject From {{"codigo", "404"}, {"mensagem", "Nenhum pedido de " & acao & " com o guid " & guid}})}})
        End If
        Return Json(New JObject From {{"sucesso", True}, {"numero", e.Value.Ciot}, {"ciotCodVerificador", e.Value.Verificador}, {"erros", New JArray()}})
    End Function

    Private Function Evento(acao As String, cnpj As String, o As JObject) As Resposta
        Dim ciot = V(o, If(acao = "alterar", "numeroCiot", "Ciot")), l As Lote = Nothing
        Dim verificador = V(o, If(acao = "alterar", "codigoVerificadorCiot", If(acao = "cancelar", "codigoVerificador", "CiotCodVerificador")))
        If Not fPorCiot.TryGetValue(ciot, l) OrElse l.Cnpj <> cnpj Then Return Falha("404", "CIOT não encontrado: '" & ciot & "'")
        If l.Verificador <> verificador Then Return Falha("405", "Código verificador não confere para o CIOT " & ciot)
        If acao = "cancelar" AndAlso l.Cancelado Then Return Falha("222", "CIOT já cancelado")
        ' This runs after the 222 check, so a second cancel reports 222, and any other event on a
        ' cancelled or closed CIOT gets 223.
        If l.Cancelado OrElse l.Encerrado Then Return Falha("223", "CIOT " & If(l.Cancelado, "cancelado", "encerrado"))
        Select Case acao
            Case "cancelar"
                If V(o, "motivo").Trim = "" Then Return Falha("400", "Motivo obrigatório", "motivo")
                l.Cancelado = True
            Case "encerrar"
                If l.Tipo = 1 AndAlso V(o("DadosCarga"), "PesoTotalCarga") = "" Then Return Falha("400", "PesoTotalCarga obrigatório para carga lotação", "DadosCarga.PesoTotalCarga")
                l.Encerrado = True
            Case "alterar"
                If Val(V(o, "ValorFrete")) <= 0 Then Return Falha("400", "ValorFrete inválido", "ValorFrete")
                Dim fim As Date, rota = TryCast(o("OrigemDestino"), JArray)
                If l.Tipo = 3 AndAlso (Not Date.TryParse(V(o, "DataFimViagem"), New Globalization.CultureInfo("pt-BR"), Globalization.DateTimeStyles.None, fim) OrElse rota Is Nothing OrElse rota.Count = 0) Then
                    Return Falha("400", "TAC agregado: DataFimViagem e OrigemDestino obrigatórios", "DataFimViagem")
                End If
                l.Alteracoes += 1
            Case Else
                Return Falha("404", "Serviço desconhecido: " & acao, status:=404)
        End Select
        Dim g = NovoGuid(acao & ciot)
        SyncLock fEventos
            fEventos(g) = New KeyValuePair(Of String, Lote)(acao, l)
        End SyncLock
        Return Json(New JObject From {{"sucesso", True}, {"guid", g}, {"mensagem", "Pedido de " & acao & " do CIOT " & ciot & " recebido"}})
    End Function

    Private Function Resumo(cnpj As String, o As JObject) As Resposta
        Dim l = fLotes.Values.FirstOrDefault(Function(x) x.Cnpj = cnpj AndAlso If(V(o, "ciot") <> "", x.Ciot = V(o, "ciot"), x.Numero = V(o, "numero") AndAlso x.Serie = V(o, "serie")))
        If l Is Nothing Then Return Falha("404", "Operação não encontrada", status:=404)
        ' Status 2 means cancelled, 1 closed and 0 open, with cancelled taking precedence;
        ' emAlteracao is always "false" here, whatever Alteracoes counts.
        Return Json(New JObject From {{"cnpj", cnpj}, {"numero", l.Numero}, {"serie", l.Serie}, {"status", If(l.Cancelado, "2", If(l.Encerrado, "1", "0"))},
            {"ciot", l.Ciot}, {"codigoVerificadorCiot", l.Verificador}, {"emAlteracao", "false"}})
    End Function
End Module
