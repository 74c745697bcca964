' Stands in for the SEFAZ MDF-e web services (mdfe[-homologacao].svrs.rs.gov.br): synchronous and batch
' reception, receipt query, query by key, service status, event reception and the not-closed query.
' Every reply is computed from the request; the keys authorised here, their protocol, emitter and
' cancelled/closed state, the batches and the events seen are kept for later calls.
Module Mdfe
    Private Const NS = "http://www.portalfiscal.inf.br/mdfe"

    Private Class Manifesto
        Public Chave, Prot, Recebido, Emitente As String, Cancelado, Encerrado As Boolean
        Public Eventos As New List(Of String)
    End Class

    Private ReadOnly fChaves As New Dictionary(Of String, Manifesto)
    Private ReadOnly fLotes As New Dictionary(Of String, List(Of String))
    Private ReadOnly fEventos As New HashSet(Of String)

    Private Function Agora() As String
        Return DateTimeOffset.UtcNow.ToOffset(TimeSpan.FromHours(-3)).ToString("yyyy-MM-ddTHH:mm:sszzz")
    End Function

    Private Function Txt(el As XmlNode, nome As String) As String
        If el Is Nothing Then Return ""
        Dim n = CType(el, XmlElement).GetElementsByTagName(nome, "*")
        Return If(n.Count = 0, "", n(0).InnerText)
    End Function

    ' The request's payload (the element inside mdfeDadosMsg, or its text for the synchronous service).
    Private Function Dados(p As Pedido) As XmlElement
        Return CorpoSoap(p)
    End Function

    ' The cUF of the request's header (mdfeCabecMsg).
    Private Function CUF(p As Pedido) As String
        Dim doc As New XmlDocument
        doc.LoadXml(p.Corpo)
        Return Txt(doc.DocumentElement.FirstChild, "cUF")
    End Function

    Private Function Envia(p As Pedido, op As String, svc As String, payload As String) As Resposta
        Return RespondeSoap(p, "<" & op & "Result xmlns=""http://www.portalfiscal.inf.br/mdfe/wsdl/" & svc & """>" & payload & "</" & op & "Result>")
    End Function

    ' Mod-11 check digit (weights 2 to 9 from the right): of a key's 43 digits, or of a CNPJ.
    Public Function Digito(chave43 As String) As Integer
        Dim soma = 0, peso = 2
        For i = chave43.Length - 1 To 0 Step -1
            soma += (AscW(chave43(i)) - 48) * peso
            peso = If(peso = 9, 2, peso + 1)
        Next
        Dim r = soma Mod 11
        Return If(r < 2, 0, 11 - r)
    End Function

    ' Receives one signed MDFe: 100 with a protocol, 204 for a key seen before, 253/252 for a bad key,
    ' 207 for an emitter CNPJ with wrong check digits, 298 for a signature in another algorithm.
    Private Function Recebe(mdfe As XmlElement, tpAmb As String, ByRef chave As String) As String
        Dim inf = CType(mdfe.GetElementsByTagName("infMDFe", "*")(0), XmlElement)
        chave = Replace(inf.GetAttribute("Id"), "MDFe", "")
        Dim ide = inf.GetElementsByTagName("ide", "*")(0)
        Dim montada = Txt(ide, "cUF") & Mid(chave, 3, 4) & Mid(chave, 7, 14) & "58" & Txt(ide, "serie").PadLeft(3, "0"c) &
            Txt(ide, "nMDF").PadLeft(9, "0"c) & Txt(ide, "tpEmis") & Txt(ide, "cMDF").PadLeft(8, "0"c) & Txt(ide, "cDV")
        Dim prot As String = Nothing, cStat As String, xMotivo As String
        If Not AssinaturaSha1(mdfe) Then
            cStat = "298" : xMotivo = "Rejeição: Assinatura difere do padrão do Sistema"
        ElseIf chave.Length <> 44 OrElse Digito(Left(chave, 43)) <> Val(Right(chave, 1)) Then
            cStat = "253" : xMotivo = "Rejeição: Digito Verificador da chave de acesso composta inválido"
        ElseIf Not Mid(chave, 7, 3) = "000" AndAlso Mid(chave, 19, 2) <> Digito(Mid(chave, 7, 12)) & Digito(Mid(chave, 7, 13)) Then
            cStat = "207" : xMotivo = "Rejeição: CNPJ do emitente inválido"
        ElseIf montada <> chave Then
            cStat = "252" : xMotivo = "Rejeição: Chave de acesso difere da composta pelos campos do MDF-e"
        ElseIf fChaves.ContainsKey(chave) Then
            cStat = "204" : xMotivo = "Rejeição: Duplicidade de MDF-e [nProt:" & fChaves(chave).Prot & "]"
        Else
            Dim m As New Manifesto With {.Chave = chave, .Prot = Protocolo("9" & Left(chave, 2), "mdfe"), .Recebido = Agora(),
                .Emitente = Mid(chave, 7, 14)}
            fChaves(chave) = m
            Return ProtMDFe(m, tpAmb, "100", "Autorizado o uso do MDF-e")
        End If
        Return "<cStat>" & cStat & "</cStat><xMotivo>" & xMotivo & "</xMotivo>"
    End Function

    Private Function ProtMDFe(m As Manifesto, tpAmb As String, cStat As String, xMotivo As String) As String
        Return "<protMDFe versao=""3.00""><infProt Id=""MDFe" & m.Prot & """><tpAmb>" & tpAmb & "</tpAmb><verAplic>SI-MDFe</verAplic><chMDFe>" &
            m.Chave & "</chMDFe><dhRecbto>" & m.Recebido & "</dhRecbto><nProt>" & m.Prot & "</nProt><cStat>" & cStat &
            "</cStat><xMotivo>" & xMotivo & "</xMotivo></infProt></protMDFe>"
    End Function

    Public Function RecepcaoSinc(p As Pedido) As Resposta
        Dim gz = Convert.FromBase64String(Dados(p).InnerText.Trim())
        Dim doc As New XmlDocument
        Using z As New IO.Compression.GZipStream(New MemoryStream(gz), IO.Compression.CompressionMode.Decompress)
            doc.Load(z)
        End Using
        Dim tpAmb = Txt(doc.DocumentElement, "tpAmb"), chave = ""
        Dim r = Recebe(doc.DocumentElement, tpAmb, chave)
        Dim cStat = If(r.StartsWith("<protMDFe"), "<cStat>100</cStat><xMotivo>Autorizado o uso do MDF-e</xMotivo>" & r, r)
        Return Envia(p, "mdfeRecepcao", "MDFeRecepcaoSinc", "<retMDFe versao=""3.00"" xmlns=""" & NS & """><tpAmb>" & tpAmb &
            "</tpAmb><cUF>" & Left(chave, 2) & "</cUF><verAplic>SI-MDFe</verAplic>" & cStat & "</retMDFe>")
    End Function

    Public Function RecepcaoLote(p As Pedido) As Resposta
        Dim envi = Dados(p).FirstChild
        Dim nRec = Protocolo("9", "recibo"), chaves As New List(Of String), tpAmb = ""
        ' Each MDFe in the batch is judged and recorded as soon as the batch arrives, so a later
        ' receipt query finds the batch already processed (104). The real MDF-e batch reception is
        ' asynchronous, and there a receipt query can still get 105 (batch in processing); this
        ' stub never returns 105.
        For Each m As XmlElement In CType(envi, XmlElement).GetElementsByTagName("MDFe", "*")
            tpAmb = Txt(m, "tpAmb")
            Dim chave = "", r = Recebe(m, tpAmb, chave)
            chaves.Add(chave & "|" & r)
        Next
        fLotes(nRec) = chaves
        Return Envia(p, "mdfeRecepcaoLote", "MDFeRecepcao", "<retEnviMDFe versao=""3.00"" xmlns=""" & NS & """><tpAmb>" & tpAmb &
            "</tpAmb><cUF>" & CUF(p) & "</cUF><verAplic>SI-MDFe</verAplic><cStat>103</cStat><xMotivo>Arquivo recebido com sucesso</xMotivo><infRec><nRec>" &
            nRec & "</nRec><dhRecbto>" & Agora() & "</dhRecbto><tMed>1</tMed></infRec></retEnviMDFe>")
    End Function

    Public Function RetRecepcao(p As Pedido) As Resposta
        Dim d = Dados(p).FirstChild, nRec = Txt(d, "nRec"), tpAmb = Txt(d, "tpAmb"), corpo As String
        If fLotes.ContainsKey(nRec) Then
            corpo = "<cStat>104</cStat><xMotivo>Lote processado</xMotivo><cUF>" & CUF(p) & "</cUF>"
            For Each item In fLotes(nRec)
                Dim partes = item.Split("|"c)
                corpo &= If(partes(1).StartsWith("<protMDFe"), partes(1),
                    "<protMDFe versao=""3.00""><infProt><tpAmb>" & tpAmb & "</tpAmb><verAplic>SI-MDFe</verAplic><chMDFe>" & partes(0) &
                    "</chMDFe><dhRecbto>" & Agora() & "</dhRecbto>" & partes(1) & "</infProt></protMDFe>")
            Next
        Else
            corpo = "<cStat>248</cStat><xMotivo>Rejeição: Recibo de Lote inexistente</xMotivo><cUF>" & CUF(p) & "</cUF>"
        End If
        Return Envia(p, "mdfeRetRecepcao", "MDFeRetRecepcao", "<retConsReciMDFe versao=""3.00"" xmlns=""" & NS & """><tpAmb>" & tpAmb &
            "</tpAmb><verAplic>SI-MDFe</verAplic><nRec>" & nRec & "</nRec>" & corpo & "</retConsReciMDFe>")
    End Function

    Public Function Consulta(p As Pedido) As Resposta
        Dim d = Dados(p).FirstChild, chave = Txt(d, "chMDFe"), tpAmb = Txt(d, "tpAmb"), corpo As String
        Dim m As Manifesto = Nothing
        If Not fChaves.TryGetValue(chave, m) Then
            corpo = "<cStat>217</cStat><xMotivo>Rejeição: MDF-e não consta na base de dados da SEFAZ</xMotivo><cUF>" & Left(chave, 2) & "</cUF>"
        Else
            Dim cStat = If(m.Cancelado, "101", If(m.Encerrado, "132", "100"))
            corpo = "<cStat>" & cStat & "</cStat><xMotivo>" & If(m.Cancelado, "Cancelamento de MDF-e homologado", If(m.Encerrado, "Encerramento de MDF-e homologado", "Autorizado o uso do MDF-e")) &
                "</xMotivo><cUF>" & Left(chave, 2) & "</cUF>" & ProtMDFe(m, tpAmb, "100", "Autorizado o uso do MDF-e") & String.Join("", m.Eventos)
        End If
        Return Envia(p, "mdfeConsultaMDF", "MDFeConsulta", "<retConsSitMDFe versao=""3.00"" xmlns=""" & NS & """><tpAmb>" & tpAmb &
            "</tpAmb><verAplic>SI-MDFe</verAplic>" & corpo & "</retConsSitMDFe>")
    End Function

    Public Function StatusServico(p As Pedido) As Resposta
        Dim d = Dados(p).FirstChild
        ' Always answers 107 (service in operation) with tMed 1. The real status service can also
        ' report that the service is stopped (108 or 109).
        Return Envia(p, "mdfeStatusServicoMDF", "MDFeStatusServico", "<retConsStatServMDFe versao=""" & CType(d, XmlElement).GetAttribute("versao") &
            """ xmlns=""" & NS & """><tpAmb>" & Txt(d, "tpAmb") & "</tpAmb><verAplic>SI-MDFe</verAplic><cStat>107</cStat><xMotivo>Serviço em Operação</xMotivo><cUF>" &
            CUF(p) & "</cUF><dhRecbto>" & Agora() & "</dhRecbto><tMed>1</tMed></retConsStatServMDFe>")
    End Function

    ' Event reception: 135 for a known authorised key with its protocol, 573 for a repeat,
    ' 218 when closing a cancelled one, 298 for a signature in another algorithm; a cancel or close marks the key.
    Public Function RecepcaoEvento(p As Pedido) As Resposta
        Dim ev = CType(Dados(p).FirstChild, XmlElement)
        Dim inf = CType(ev.GetElementsByTagName("infEvento", "*")(0), XmlElement)
        Dim tp = Txt(inf, "tpEvento"), chave = Txt(inf, "chMDFe"), seq = Txt(inf, "nSeqEvento"), tpAmb = Txt(inf, "tpAmb")
        Dim det = inf.GetElementsByTagName("detEvento", "*")(0)
        Dim nProtMDFe = Txt(det, "nProt")
        Dim m As Manifesto = Nothing, cStat As String, xMotivo As String, nProt = ""
        Dim nomes As New Dictionary(Of String, String) From {{"110111", "Cancelamento"}, {"110112", "Encerramento"}, {"110114", "Inclusao Condutor"}, {"110115", "Inclusao DF-e"}, {"110116", "Pagamento Operacao MDF-e"}}
        If Not AssinaturaSha1(ev) Then
            cStat = "298" : xMotivo = "Rejeição: Assinatura difere do padrão do Sistema"
        ElseIf Not fChaves.TryGetValue(chave, m) Then
            cStat = "217" : xMotivo = "Rejeição: MDF-e não consta na base de dados da SEFAZ"
        ElseIf nProtMDFe <> "" AndAlso nProtMDFe <> m.Prot Then
            cStat = "222" : xMotivo = "Rejeição: Protocolo de Autorização de Uso difere do cadastrado"
        ElseIf fEventos.Contains(tp & chave & seq) Then
            cStat = "573" : xMotivo = "Rejeição: Duplicidade de evento"
        ElseIf tp = "110112" AndAlso m.Cancelado Then
            cStat = "218" : xMotivo = "Rejeição: MDF-e já está cancelado na base de dados da SEFAZ"
        ElseIf (m.Cancelado OrElse m.Encerrado) AndAlso tp <> "110112" Then
            cStat = "609" : xMotivo = "Rejeição: MDF-e já está encerrado ou cancelado"
        ElseIf Not nomes.ContainsKey(tp) Then
            cStat = "491" : xMotivo = "Rejeição: O tpEvento informado inválido"
        Else
            cStat = "135" : xMotivo = "Evento registrado e vinculado a MDF-e"
            nProt = Protocolo("9" & Left(chave, 2), "mdfe")
            fEventos.Add(tp & chave & seq)
            If tp = "110111" Then m.Cancelado = True
            If tp = "110112" Then m.Encerrado = True
        End If
        Dim ret = "<retEventoMDFe versao=""3.00"" xmlns=""" & NS & """><infEvento><tpAmb>" & tpAmb & "</tpAmb><verAplic>SI-MDFe</verAplic><cOrgao>" &
            Left(chave, 2) & "</cOrgao><cStat>" & cStat & "</cStat><xMotivo>" & xMotivo & "</xMotivo><chMDFe>" & chave & "</chMDFe><tpEvento>" & tp &
            "</tpEvento><xEvento>" & If(nomes.ContainsKey(tp), nomes(tp), "") & "</xEvento><nSeqEvento>" & seq & "</nSeqEvento><dhRegEvento>" & Agora() &
            "</dhRegEvento>" & If(nProt = "", "", "<nProt>" & nProt & "</nProt>") & "</infEvento></retEventoMDFe>"
        If cStat = "135" AndAlso (tp = "110111" OrElse tp = "110112") Then
            m.Eventos.Add("<procEventoMDFe versao=""3.00"">" & Replace(ev.OuterXml, " xmlns=""" & NS & """", "") & Replace(ret, " xmlns=""" & NS & """", "") & "</procEventoMDFe>")
        End If
        Return Envia(p, "mdfeRecepcaoEvento", "MDFeRecepcaoEvento", ret)
    End Function

    ' Not-closed query: the emitter's authorised keys that are neither cancelled nor closed (111), or 112.
    Public Function ConsNaoEnc(p As Pedido) As Resposta
        Dim d = Dados(p).FirstChild, doc = SoNumeros(Txt(d, "CNPJ") & Txt(d, "CPF")), tpAmb = Txt(d, "tpAmb"), lista = ""
        For Each m In fChaves.Values
            If m.Emitente.EndsWith(doc) AndAlso doc <> "" AndAlso Not m.Cancelado AndAlso Not m.Encerrado Then
                lista &= "<infMDFe><chMDFe>" & m.Chave & "</chMDFe><nProt>" & m.Prot & "</nProt></infMDFe>"
            End If
        Next
        Return Envia(p, "mdfeConsNaoEnc", "MDFeConsNaoEnc", "<retConsMDFeNaoEnc versao=""3.00"" xmlns=""" & NS & """><tpAmb>" & tpAmb &
            "</tpAmb><verAplic>SI-MDFe</verAplic>" & If(lista = "", "<cStat>112</cStat><xMotivo>Consulta MDF-e não encerrados não localizou MDF-e nessa situação</xMotivo>",
            "<cStat>111</cStat><xMotivo>Consulta MDF-e não encerrados localizou MDF-e nessa situação</xMotivo>") & "<cUF>" & CUF(p) & "</cUF>" & lista & "</retConsMDFeNaoEnc>")
    End Function

    Private Function SoNumeros(s As String) As String
        Return RegularExpressions.Regex.Replace(s, "\D", "")
    End Function
End Module
