' Stands in for the SEFAZ event services that receive delivery proofs and failed deliveries (not reachable
' here): NF-e NFeRecepcaoEvento4 (AN: 110130/110131; SVRS: 110192/110193) and CT-e CTeRecepcaoEventoV4
' (110180/110181/110190/110191). Each reply is computed from the signed event: its key, tpEvento and
' nSeqEvento, its Id, the key's check digit and, for a cancellation, the protocol of the event it cancels.
Module Comprovante
    Private ReadOnly fVistos As New Dictionary(Of String, String)          ' chave|tpEvento|nSeq -> nProt
    Private ReadOnly fProtocolos As New Dictionary(Of String, String)      ' nProt -> chave|tpEvento of the accepted event
    Private Const NsNFe = "http://www.portalfiscal.inf.br/nfe", NsCTe = "http://www.portalfiscal.inf.br/cte"

    Public Function NFe(p As Pedido) As Resposta
        Dim corpo = CorpoSoap(p)
        Dim ev = CType(corpo.GetElementsByTagName("evento", NsNFe)(0), XmlElement)
        Dim lote = corpo.GetElementsByTagName("idLote", NsNFe)
        Dim inf = Avalia(ev, "chNFe", 2)
        Return RespondeSoap(p, "<nfeResultMsg xmlns=""http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4""><retEnvEvento versao=""1.00"" xmlns=""" & NsNFe & """>" &
            "<idLote>" & If(lote.Count > 0, lote(0).InnerText, "0") & "</idLote><tpAmb>" & Campo(ev, "tpAmb") & "</tpAmb><verAplic>StandIn</verAplic><cOrgao>" & Campo(ev, "cOrgao") &
            "</cOrgao><cStat>128</cStat><xMotivo>Lote de Evento Processado</xMotivo><retEvento versao=""1.00"">" & inf & "</retEvento></retEnvEvento></nfeResultMsg>")
    End Function

    Public Function CTe(p As Pedido) As Resposta
        Dim ev = CType(CorpoSoap(p).GetElementsByTagName("eventoCTe", NsCTe)(0), XmlElement)
        Return RespondeSoap(p, "<cteRecepcaoEventoResult xmlns=""http://www.portalfiscal.inf.br/cte/wsdl/CTeRecepcaoEventoV4""><retEventoCTe versao=""" & ev.GetAttribute("versao") &
            """ xmlns=""" & NsCTe & """>" & Avalia(ev, "chCTe", 3) & "</retEventoCTe></cteRecepcaoEventoResult>")
    End Function

    Private Function Campo(ev As XmlElement, nome As String) As String
        Dim l = ev.GetElementsByTagName(nome, ev.NamespaceURI)
        Return If(l.Count > 0, l(0).InnerText.Trim, "")
    End Function

    ' The event's infEvento reply: 135 with a new protocol, 573 for a repeat, or a rejection (298: not rsa-sha1/sha1).
    Private Function Avalia(ev As XmlElement, tagChave As String, digitosSeq As Integer) As String
        Dim chave = Campo(ev, tagChave), tp = Campo(ev, "tpEvento"), seq = Campo(ev, "nSeqEvento")
        Dim id = CType(ev.GetElementsByTagName("infEvento", ev.NamespaceURI)(0), XmlElement).GetAttribute("Id")
        Dim cStat = 135, xMotivo = "Evento registrado e vinculado ao documento", nProt = "", dh = ""
        Dim cancela = ""                                                    ' cancellations (odd tpEvento) name the protocol they cancel
        For Each nome In {"nProtEvento", "nProtCE", "nProtIE"}
            If cancela = "" Then cancela = Campo(ev, nome)
        Next
        SyncLock fVistos
            If Not AssinaturaSha1(ev) Then
                cStat = 298 : xMotivo = "Rejeicao: Assinatura difere do padrao do Sistema"
            ElseIf id <> "ID" & tp & chave & seq.PadLeft(digitosSeq, "0"c) Then
                cStat = 490 : xMotivo = "Rejeicao: Id do evento difere de ID + tpEvento + chave + nSeqEvento"
            ElseIf Not DigitoConfere(chave) Then
                cStat = 236 : xMotivo = "Rejeicao: Chave de Acesso invalida (digito verificador)"
            ElseIf fVistos.ContainsKey(chave & "|" & tp & "|" & Val(seq)) Then
                cStat = 573 : xMotivo = "Rejeicao: Duplicidade de evento"
            ElseIf Val(tp) Mod 2 = 1 AndAlso Not (fProtocolos.ContainsKey(cancela) AndAlso fProtocolos(cancela) = chave & "|" & (Val(tp) - 1)) Then
                cStat = 494 : xMotivo = "Rejeicao: Evento a ser cancelado inexistente para a chave [" & cancela & "]"
            Else
                nProt = Protocolo(Left(chave, 2))
                dh = Date.UtcNow.AddHours(-3).ToString("yyyy-MM-ddTHH:mm:ss") & "-03:00"
                fVistos(chave & "|" & tp & "|" & Val(seq)) = nProt
                fProtocolos(nProt) = chave & "|" & tp
            End If
        End SyncLock
        Return "<infEvento><tpAmb>" & Campo(ev, "tpAmb") & "</tpAmb><verAplic>StandIn</verAplic><cOrgao>" & Campo(ev, "cOrgao") & "</cOrgao><cStat>" & cStat &
            "</cStat><xMotivo>" & xMotivo & "</xMotivo><" & tagChave & ">" & chave & "</" & tagChave & "><tpEvento>" & tp & "</tpEvento><xEvento>" & Campo(ev, "descEvento") &
            "</xEvento><nSeqEvento>" & seq & "</nSeqEvento>" & If(nProt = "", "", "<dhRegEvento>" & dh & "</dhRegEvento><nProt>" & nProt & "</nProt>") & "</infEvento>"
    End Function

    ' Modulo 11 check digit of the 44-digit access key (weights 2..9 from the right).
    Private Function DigitoConfere(chave As String) As Boolean
        If Not RegularExpressions.Regex.IsMatch(chave, "^[0-9]{44}$") Then Return False
        Dim soma = 0
        For i = 0 To 42
            soma += Val(chave(42 - i)) * (2 + i Mod 8)
        Next
        Dim dv = 11 - soma Mod 11
        Return Val(chave(43)) = If(dv >= 10, 0, dv)
    End Function
End Module
