' Stands in for the outside services the program calls (SEFAZ MDF-e/CT-e/NF-e, ANTT, NDD, Target, eFrete,
' ATeM, Lognex, SimFrete): none of them is reachable here. nginx ends TLS for their host names and hands
' each request here with its original Host header; the table below sends it to the service's handler.
' Usage: mono StandIn.exe [port=8180] [log folder=/tmp/standin]
' Every exchange is written to the log folder, one numbered file each (request, then reply).

Public Class Pedido
    Public Metodo, Host, Caminho, Consulta, Acao, Corpo As String
    Public Cabecalhos As Specialized.NameValueCollection
End Class

Public Class Resposta
    Public Status As Integer = 200, Tipo As String = "text/plain; charset=utf-8", Corpo As String = ""
End Class

Public Class Rota
    Public Host, Caminho, Acao As String, Trata As Func(Of Pedido, Resposta)
    ' host: pattern with * and ?; caminho: path prefix; acao: text the SOAPAction must contain ("" = any)
    Public Sub New(byHost As String, byCaminho As String, byTrata As Func(Of Pedido, Resposta), Optional byAcao As String = "")
        Host = byHost : Caminho = byCaminho : Trata = byTrata : Acao = byAcao
    End Sub
    Public Function Serve(p As Pedido) As Boolean
        Return LCase(p.Host) Like LCase(Host) AndAlso p.Caminho.StartsWith(Caminho, StringComparison.OrdinalIgnoreCase) _
            AndAlso (Acao = "" OrElse p.Acao.IndexOf(Acao, StringComparison.OrdinalIgnoreCase) >= 0)
    End Function
End Class

Module Program
    ' The one routing table (host pattern, path prefix, handler[, SOAPAction part]); first match wins.
    Public ReadOnly Rotas As New List(Of Rota)

    Private Sub PreencheRotas()
        ' Each service adds its lines here, e.g.: Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeStatusServico/", AddressOf Mdfe.StatusServico, "mdfeStatusServicoMDF"))
        Rotas.Add(New Rota("*transportesbra.com.br", "/frete/TMS/FreteService.svc", AddressOf Target.Atende))
        Rotas.Add(New Rota("appservices*.antt.gov.br", "/pefServices/Gerar", AddressOf Antt.Gerar))
        Rotas.Add(New Rota("appservices*.antt.gov.br", "/pefServices/api/DeclaracaoOperacaoTransporte", AddressOf Antt.Declara))
        Rotas.Add(New Rota("appservices*.antt.gov.br", "/pefServices/api/ConsultarCIOTGerado", AddressOf Antt.Consulta))
        Rotas.Add(New Rota("appservices*.antt.gov.br", "/pefServices/api/CancelamentoOperacaoTransporte", AddressOf Antt.Cancela))
        Rotas.Add(New Rota("appservices*.antt.gov.br", "/pefServices/api/EncerramentoOperacaoTransporte", AddressOf Antt.Encerra))
        Rotas.Add(New Rota("appservices*.antt.gov.br", "/pefServices/api/RetificacaoOperacaoTransporte", AddressOf Antt.Retifica))
        Rotas.Add(New Rota("gerador-ciot.example", "/api-ciot-prd/GeradorCIOT/token", AddressOf Antt.GeradorToken))
        Rotas.Add(New Rota("gerador-ciot.example", "/api-ciot-prd/GeradorCIOT/gerar", AddressOf Antt.GeradorGerar))
        Rotas.Add(New Rota("integra-api*.nddcargo.com.br", "/auth/token", AddressOf Ndd.Token))
        Rotas.Add(New Rota("integra-api*.nddcargo.com.br", "/frete/lote/operacaoTransporte/", AddressOf Ndd.Frete))
        ' Delivery proof and failed delivery events (Comprovante.vb)
        Rotas.Add(New Rota("*.nfe.fazenda.gov.br", "/NFeRecepcaoEvento4/", AddressOf Comprovante.NFe))
        Rotas.Add(New Rota("nfe*.svrs.rs.gov.br", "/ws/recepcaoevento/", AddressOf Comprovante.NFe))
        Rotas.Add(New Rota("cte*.svrs.rs.gov.br", "/ws/CTeRecepcaoEventoV4/", AddressOf Comprovante.CTe))
        Rotas.Add(New Rota("cte*.svrs.rs.gov.br", "/ws/cterecepcaoevento/", AddressOf Comprovante.CTe))
        Rotas.Add(New Rota("*nfe.fazenda.sp.gov.br", "/cteweb/services/cteRecepcaoEvento", AddressOf Comprovante.CTe))
        Rotas.Add(New Rota("*cte.fazenda.pr.gov.br", "/cte/CteRecepcaoEvento", AddressOf Comprovante.CTe))
        Rotas.Add(New Rota("webserver.averba.com.br", "/", AddressOf Atem.Averba, "urn:ATMWebSvr#"))
        Rotas.Add(New Rota("tms.lognex.com.br", "/api/v1/lognex/integrations/edi/ocorens", AddressOf Lognex.Ocoren))
        Rotas.Add(New Rota("tms.lognex.com.br", "/api/v1/lognex/integrations/edi/doccobs", AddressOf Lognex.Doccob))
        Rotas.Add(New Rota("portal*.simfrete.com", "/Api/Tracking", AddressOf SimFrete.Tracking))
        ' MDF-e SEFAZ (Mdfe.vb)
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeRecepcaoSinc/", AddressOf Mdfe.RecepcaoSinc))
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFerecepcao/", AddressOf Mdfe.RecepcaoLote))
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeRetRecepcao/", AddressOf Mdfe.RetRecepcao))
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeRecepcaoEvento/", AddressOf Mdfe.RecepcaoEvento))
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeConsulta/", AddressOf Mdfe.Consulta))
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeStatusServico/", AddressOf Mdfe.StatusServico))
        Rotas.Add(New Rota("mdfe*.svrs.rs.gov.br", "/ws/MDFeConsNaoEnc/", AddressOf Mdfe.ConsNaoEnc))
        Rotas.Add(New Rota("*efrete.com", "/Services/", AddressOf Efrete.Servico, "schemas.ipc.adm.br/efrete/"))
    End Sub

    Private fContadores As New Dictionary(Of String, Long)
    Private fLog As String, fNumero As Integer

    Sub Main(args As String())
        Dim porta = If(args.Length > 0, args(0), "8180")
        fLog = If(args.Length > 1, args(1), "/tmp/standin")
        Directory.CreateDirectory(fLog)
        fNumero = Directory.GetFiles(fLog, "*.txt").Length
        PreencheRotas()
        Dim ouvinte As New HttpListener
        ' Mono hands over only requests whose Host header matches a prefix, and nginx keeps the service's
        ' host name, so the prefix takes any host (Mono then binds every address): Atende answers 403 to
        ' any caller but this machine.
        ouvinte.Prefixes.Add("http://*:" & porta & "/")
        ouvinte.Start()
        Console.WriteLine("stand-in on port " & porta & ", log " & fLog)
        Do
            Atende(ouvinte.GetContext())
        Loop
    End Sub

    Private Sub Atende(ctx As HttpListenerContext)
        Dim req = ctx.Request, p As New Pedido, r As Resposta
        p.Metodo = req.HttpMethod : p.Cabecalhos = req.Headers
        p.Host = Split(If(req.Headers("Host"), ""), ":")(0)
        p.Caminho = req.Url.AbsolutePath : p.Consulta = req.Url.Query
        p.Acao = Replace(If(req.Headers("SOAPAction"), ""), """", "")
        Dim tipo = If(req.ContentType, "")
        If p.Acao = "" Then p.Acao = RegularExpressions.Regex.Match(tipo, "action=""?([^"";]+)").Groups(1).Value
        Using leitor As New StreamReader(req.InputStream, If(req.ContentType Is Nothing OrElse Not tipo.Contains("charset"), Encoding.UTF8, req.ContentEncoding))
            p.Corpo = leitor.ReadToEnd()
        End Using
        Try
            If Not IPAddress.IsLoopback(req.RemoteEndPoint.Address) Then
                r = Responde(403, "only this machine")
            Else
                Dim rota = Rotas.Find(Function(x) x.Serve(p))
                r = If(rota Is Nothing, Responde(404, "stand-in: no service for " & p.Host & p.Caminho & If(p.Acao = "", "", " (" & p.Acao & ")")), rota.Trata(p))
            End If
        Catch ex As Exception
            r = Responde(500, "stand-in: " & ex.ToString())
        End Try
        Registra(p, r)
        Dim bytes = Encoding.UTF8.GetBytes(r.Corpo)
        ctx.Response.StatusCode = r.Status
        ctx.Response.ContentType = r.Tipo
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    Private Sub Registra(p As Pedido, r As Resposta)
        fNumero += 1
        Dim s As New StringBuilder
        s.AppendLine("# stand-in for the outside services: one exchange")
        s.AppendLine(p.Metodo & " " & p.Host & " " & p.Caminho & p.Consulta)
        For Each k As String In p.Cabecalhos.AllKeys
            s.AppendLine(k & ": " & p.Cabecalhos(k))
        Next
        s.AppendLine().AppendLine(p.Corpo).AppendLine("=== reply " & r.Status & " " & r.Tipo).AppendLine(r.Corpo)
        File.WriteAllText(Path.Combine(fLog, Format(fNumero, "000000") & "-" & p.Host & ".txt"), s.ToString())
    End Sub

    ' ---- helpers for the handlers ----

    ' The reply body always goes out as UTF-8.
    Public Function Responde(byStatus As Integer, byCorpo As String, Optional byTipo As String = "text/plain; charset=utf-8") As Resposta
        Return New Resposta With {.Status = byStatus, .Corpo = byCorpo, .Tipo = byTipo}
    End Function

    Public Function RespondeJson(byCorpo As String, Optional byStatus As Integer = 200) As Resposta
        Return Responde(byStatus, byCorpo, "application/json; charset=utf-8")
    End Function

    ' SOAP envelope around the body's inner XML, in the SOAP version the request came in (1.2 when application/soap+xml).
    Public Function RespondeSoap(p As Pedido, byConteudo As String, Optional byStatus As Integer = 200) As Resposta
        Dim soap12 = If(p.Cabecalhos("Content-Type"), "").Contains("soap+xml")
        Return Responde(byStatus, Envelope(byConteudo, soap12), If(soap12, "application/soap+xml; charset=utf-8", "text/xml; charset=utf-8"))
    End Function

    Public Function Envelope(byConteudo As String, Optional bySoap12 As Boolean = True) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" &
            If(bySoap12, "http://www.w3.org/2003/05/soap-envelope", "http://schemas.xmlsoap.org/soap/envelope/") &
            """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" &
            byConteudo & "</soap:Body></soap:Envelope>"
    End Function

    ' The request's SOAP Body content as an XmlElement (Nothing when there is none).
    Public Function CorpoSoap(p As Pedido) As XmlElement
        Dim d As New XmlDocument
        d.LoadXml(p.Corpo)
        Dim b = d.GetElementsByTagName("Body", d.DocumentElement.NamespaceURI)
        If b.Count = 0 Then Return Nothing
        For Each n As XmlNode In b(0).ChildNodes
            If TypeOf n Is XmlElement Then Return n
        Next
        Return Nothing
    End Function

    ' True when the element's XML signature is rsa-sha1 with sha1 digests, the only algorithms the fiscal layouts take.
    Public Function AssinaturaSha1(el As XmlElement) As Boolean
        Const Dsig = "http://www.w3.org/2000/09/xmldsig#"
        Dim metodos = el.GetElementsByTagName("SignatureMethod", Dsig), resumos = el.GetElementsByTagName("DigestMethod", Dsig)
        If metodos.Count = 0 OrElse CType(metodos(0), XmlElement).GetAttribute("Algorithm") <> Dsig & "rsa-sha1" Then Return False
        For Each d As XmlElement In resumos
            If d.GetAttribute("Algorithm") <> Dsig & "sha1" Then Return False
        Next
        Return resumos.Count > 0
    End Function

    ' Next number of a named series, kept for the life of the process (1, 2, 3, ...).
    Public Function Proximo(bySerie As String) As Long
        SyncLock fContadores
            Dim n As Long = 0
            fContadores.TryGetValue(bySerie, n)
            fContadores(bySerie) = n + 1
            Return n + 1
        End SyncLock
    End Function

    ' A 15-digit protocol number: prefix (e.g. "1" & cUF), 2-digit year, then the series' next number.
    Public Function Protocolo(byPrefixo As String, Optional bySerie As String = "protocolo") As String
        Return byPrefixo & Format(Now, "yy") & Proximo(bySerie).ToString.PadLeft(13 - byPrefixo.Length, "0"c)
    End Function
End Module
