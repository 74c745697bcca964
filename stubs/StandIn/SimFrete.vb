' Stands in for the SimFrete tracking API (POST /Api/Tracking/ with login, senha and notas as JSON). It
' answers {status, mensagem, notasProcessadas, ocorrenciasRegistradas} with one entry per nota, in order:
' "Nota[i]: importada com sucesso!" for a well-formed nota, "Nota[i]: <reason>" otherwise; status 1 when
' any nota fails, else 0 (texts in plain ASCII). Occurrences already registered for a key are not registered twice.
Module SimFrete
    Private fOcorrencias As New HashSet(Of String)

    Public Function Tracking(p As Pedido) As Resposta
        If p.Metodo <> "POST" Then Return Responde(405, "")
        Dim j As Newtonsoft.Json.Linq.JObject
        Try
            j = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(p.Corpo, New Newtonsoft.Json.JsonSerializerSettings With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None})
        Catch ex As Exception
            Return RespondeJson("{""status"":1,""mensagem"":""JSON invalido"",""notasProcessadas"":[],""ocorrenciasRegistradas"":[]}")
        End Try
        Dim login = If(j("login"), "").ToString(), senha = If(j("senha"), "").ToString()
        Dim notas As New List(Of String), ocorrencias As New List(Of String), falhas = 0, i = 0
        For Each n As Newtonsoft.Json.Linq.JObject In If(j("notas"), New Newtonsoft.Json.Linq.JArray())
            i += 1
            Dim motivo = ""
            Dim doc = n("docsTransporte")?.FirstOrDefault(), oc = n("ocorrencias")?.FirstOrDefault()
            If login = "" Or senha = "" Then
                motivo = "login ou senha nao informados"
            ElseIf Not RegularExpressions.Regex.IsMatch(If(n("nfChave"), "").ToString(), "^\d{44}$") Then
                motivo = "chave da NF-e invalida"
            ElseIf doc Is Nothing OrElse If(doc("docTranspChave"), "").ToString() = "" Then
                motivo = "documento de transporte sem chave"
            ElseIf oc Is Nothing OrElse If(oc("ocorrenciaCodigo"), "").ToString() = "" Then
                motivo = "ocorrencia sem codigo"
            End If
            If motivo = "" Then
                notas.Add("Nota[" & i & "]: importada com sucesso!")
                SyncLock fOcorrencias
                    If fOcorrencias.Add(n("nfChave").ToString() & "|" & oc("ocorrenciaCodigo").ToString() & "|" & If(oc("ocorrenciaData"), "").ToString()) Then ocorrencias.Add("Ocorrencia " & oc("ocorrenciaCodigo").ToString() & " registrada para a nota " & n("nfNum").ToString())
                End SyncLock
            Else
                falhas += 1
                notas.Add("Nota[" & i & "]: " & motivo)
            End If
        Next
        Return RespondeJson(Newtonsoft.Json.JsonConvert.SerializeObject(New With {.status = If(falhas > 0, 1, 0), .mensagem = (i - falhas) & " de " & i & " notas importadas", .notasProcessadas = notas, .ocorrenciasRegistradas = ocorrencias}))
    End Function
End Module
