' Stands in for the Lognex TMS EDI API (OCOREN and DOCCOB as JSON). It checks the headers and the JSON the
' program sends: a well-formed document gets the success reply (OCOREN: empty body; DOCCOB: ""), a malformed
' one a 200 reply whose body lists what is wrong in plain ASCII (the program stores that body as the error). Accepted
' documents are counted per account and type (printed on the stand-in's console).
Module Lognex
    Private fRecebidos As New Dictionary(Of String, Integer)

    Public Function Ocoren(p As Pedido) As Resposta
        Return Recebe(p, "ocoren", {"cgcEmpresaEmissoraNotaFiscal:cnpj", "numeroNotaFiscal:num", "serieNotaFiscal:num", "codigoOcorrencia:cod",
                                    "dataHoraOcorrencia:data", "serieDoConhecimento:num", "numeroDoConhecimento:num", "cgcTransportadora:cnpj"},
                      Function(j) String.Join("/", j("cgcEmpresaEmissoraNotaFiscal"), j("serieNotaFiscal"), j("numeroNotaFiscal"), j("codigoOcorrencia"), j("dataHoraOcorrencia")))
    End Function

    Public Function Doccob(p As Pedido) As Resposta
        Return Recebe(p, "doccob", {"cnpjEmissorNfe:cnpj", "serieFatura:texto", "numeroFatura:num", "dataEmissao:data", "dataVencimento:data", "valorCobranca:valor"},
                      Function(j) String.Join("/", j("transportadora")?("cnpj"), j("serieFatura"), j("numeroFatura"), j("dataVencimento")))
    End Function

    Private Function Recebe(p As Pedido, tipo As String, campos As String(), chave As Func(Of Newtonsoft.Json.Linq.JObject, String)) As Resposta
        Dim erros As New List(Of String)
        If p.Metodo <> "POST" Then Return Responde(405, "")
        For Each h In {"accountid", "accountkey", "company"}
            If If(p.Cabecalhos(h), "") = "" Then erros.Add("header " & h & " ausente")
        Next
        ' Passes only a non-empty all-digit value: "123" passes, while "12a" and "" fail, because
        ' Like needs at least one digit and the pattern rejects any non-digit.
        If Not If(p.Cabecalhos("company"), "") Like "*#*" OrElse RegularExpressions.Regex.IsMatch(If(p.Cabecalhos("company"), ""), "\D") Then erros.Add("header company deve ter so digitos")
        If Not If(p.Cabecalhos("Content-Type"), "").StartsWith("application/json") Then erros.Add("content-type deve ser application/json")
        Dim j As Newtonsoft.Json.Linq.JObject = Nothing
        Try
            ' DateParseHandling.None keeps dates as the raw strings sent, so the "data" pattern
            ' below checks the text as written rather than a value Json.NET has re-formatted.
            j = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Newtonsoft.Json.Linq.JObject)(p.Corpo, New Newtonsoft.Json.JsonSerializerSettings With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None})
        Catch ex As Exception
            erros.Add("JSON invalido: " & ex.Message)
        End Try
        If j IsNot Nothing Then
            For Each c In campos
                Dim nome = Split(c, ":")(0), v = If(j(nome) Is Nothing, "", j(nome).ToString())
                ' Only JSON numbers count: 12.5 gives "1" and passes, while the string "12.5"
                ' gives "" and fails.
                If Split(c, ":")(1) = "valor" Then v = If(j(nome) IsNot Nothing AndAlso j(nome).Type = Newtonsoft.Json.Linq.JTokenType.Float OrElse j(nome)?.Type = Newtonsoft.Json.Linq.JTokenType.Integer, "1", "")
                If Not Valido(Split(c, ":")(1), v) Then erros.Add("campo " & nome & " invalido: '" & v & "'")
            Next
            If tipo = "doccob" Then
                If Not TypeOf j("ctes") Is Newtonsoft.Json.Linq.JArray OrElse j("ctes").Count = 0 Then erros.Add("campo ctes vazio")
                If j("transportadora") Is Nothing OrElse Not RegularExpressions.Regex.IsMatch(If(j("transportadora")("cnpj"), "").ToString(), "^\d{14}$") Then erros.Add("campo transportadora.cnpj invalido")
                If If(j("status"), "").ToString() <> "I" Then erros.Add("campo status deve ser I")
            End If
            If erros.Count = 0 Then
                SyncLock fRecebidos
                    Dim conta = tipo & "|" & p.Cabecalhos("accountid")
                    fRecebidos(conta) = If(fRecebidos.ContainsKey(conta), fRecebidos(conta), 0) + 1
                    Console.WriteLine(tipo.ToUpper() & " " & chave(j) & " aceito (" & fRecebidos(conta) & " da conta " & p.Cabecalhos("accountid") & ")")
                End SyncLock
            End If
        End If
        If erros.Count > 0 Then Return RespondeJson(Newtonsoft.Json.JsonConvert.SerializeObject(New With {.message = String.Join("; ", erros)}))
        Return RespondeJson(If(tipo = "ocoren", "", """"""))
    End Function

    Private Function Valido(regra As String, v As String) As Boolean
        Select Case regra
            Case "cnpj" : Return RegularExpressions.Regex.IsMatch(v, "^\d{14}$")
            Case "num" : Return RegularExpressions.Regex.IsMatch(v, "^\d{1,9}$")
            Case "cod" : Return RegularExpressions.Regex.IsMatch(v, "^\d{3}$")
            Case "data" : Return RegularExpressions.Regex.IsMatch(v, "^\d{4}-\d\d-\d\dT\d\d:\d\d:\d\d(\.\d+)?Z$")
            Case "valor" : Return v = "1"
            Case Else : Return v <> ""
        End Select
    End Function
End Module
