' Stands in for the ATeM insurance registration service (SOAP 1.1, urn:ATMWebSvr: averbaCTe, averbaNFe,
' declaraMDFe). It reads the credentials and the document XML of the request and answers Averbado /
' Declarado with a protocol computed from the operation, the account code and the document key, or Erros.
' Credentials: the first password a user sends is the one it keeps; a later call with another one is refused.
Module Atem
    Private fSenhas As New Dictionary(Of String, String)

    Public Function Averba(p As Pedido) As Resposta
        Dim op = CorpoSoap(p), erros As New List(Of String)
        Dim usuario = Campo(op, "usuario"), senha = Campo(op, "senha"), codatm = Campo(op, "codatm")
        Dim documento = Campo(op, "xmlCTe") & Campo(op, "xmlNFe") & Campo(op, "xmlMDFe")
        If usuario = "" Or senha = "" Or codatm = "" Then erros.Add("001|Usuário, senha ou código AT&M não informado")
        SyncLock fSenhas
            If usuario <> "" AndAlso Not fSenhas.ContainsKey(usuario) Then fSenhas(usuario) = senha
            If usuario <> "" AndAlso fSenhas(usuario) <> senha Then erros.Add("002|Usuário ou senha inválidos")
        End SyncLock
        Dim doc As New XmlDocument, tipo = "", chave = "", valor = ""
        Try
            doc.LoadXml(documento)
            Dim raiz = doc.DocumentElement
            Select Case raiz.LocalName
                Case "cteProc"
                    tipo = If(Texto(raiz, "mod") = "97", "OC", "CT-e")
                    chave = If(tipo = "OC", Texto(raiz, "nCT"), Texto(raiz, "chCTe"))
                    If chave = "" Then chave = Mid(CType(raiz.GetElementsByTagName("infCte")(0), XmlElement).GetAttribute("Id"), 4)
                    valor = If(Texto(raiz, "vTPrest") <> "", Texto(raiz, "vTPrest"), Texto(raiz, "vCarga"))
                Case "nfeProc"
                    tipo = "NF-e" : chave = Texto(raiz, "chNFe") : valor = Texto(raiz, "vNF")
                Case "mdfeProc"
                    tipo = "MDF-e" : chave = Texto(raiz, "chMDFe")
                Case "retCancCTe"
                    tipo = "OC cancelamento" : chave = Texto(raiz, "nProt")
                Case Else
                    If LCase(raiz.LocalName) = "proceventomdfe" AndAlso doc.GetElementsByTagName("evEncMDFe").Count > 0 Then
                        tipo = "MDF-e encerramento"
                    Else
                        tipo = "cancelamento"
                    End If
                    chave = Texto(raiz, "chCTe") & Texto(raiz, "chNFe") & Texto(raiz, "chMDFe")
            End Select
            If chave = "" Then erros.Add("003|Chave do documento não encontrada no XML (" & raiz.LocalName & ")")
        Catch ex As Exception
            erros.Add("004|XML do documento inválido: " & ex.Message)
        End Try
        Dim r As New StringBuilder
        If erros.Count > 0 Then
            r.Append("<Erros>")
            For Each e In erros
                r.Append("<Erro><Codigo>" & Split(e, "|")(0) & "</Codigo><Descricao>" & Security.SecurityElement.Escape(Split(e, "|")(1)) & "</Descricao></Erro>")
            Next
            r.Append("</Erros>")
        Else
            Dim protocolo = Digitos(op.LocalName & "|" & codatm & "|" & tipo & "|" & chave, 20)
            Dim quando = Format(Now, "yyyy-MM-ddTHH:mm:ss")
            If op.LocalName = "declaraMDFe" Then
                r.Append("<Declarado><dhChancela>" & quando & "</dhChancela><Protocolo>" & protocolo & "</Protocolo></Declarado>")
            Else
                r.Append("<Averbado><dhAverbacao>" & quando & "</dhAverbacao><Protocolo>" & protocolo & "</Protocolo>")
                ' The insurer's CNPJ, policy number and name are derived here from the account
                ' code, through the SHA-1 digits of Digitos and the code itself. RamoAverbado and
                ' TpDDR are fixed values. The real AT&M service reports the data of the insurance
                ' policy registered for the account, so a CNPJ from this stub need not carry valid
                ' check digits.
                r.Append("<DadosSeguro><NumeroAverbacao>" & Digitos(chave, 15) & "</NumeroAverbacao><CNPJSeguradora>" & Digitos("seguradora|" & codatm, 14) &
                         "</CNPJSeguradora><NomeSeguradora>SEGURADORA " & Security.SecurityElement.Escape(codatm) & "</NomeSeguradora><NumApolice>" & Digitos("apolice|" & codatm, 10) &
                         "</NumApolice><TpMov>" & If(tipo Like "*cancelamento", "2", "1") & "</TpMov><TpDDR>1</TpDDR><ValorAverbado>" & If(valor = "", "0.00", valor) &
                         "</ValorAverbado><RamoAverbado>54</RamoAverbado></DadosSeguro>")
                r.Append("</Averbado>")
            End If
        End If
        Return RespondeSoap(p, "<n:" & op.LocalName & "Response xmlns:n=""urn:ATMWebSvr""><Response>" & r.ToString() & "</Response></n:" & op.LocalName & "Response>")
    End Function

    Private Function Campo(op As XmlElement, nome As String) As String
        Dim n = op.GetElementsByTagName(nome)
        Return If(n.Count = 0, "", n(0).InnerText)
    End Function

    Private Function Texto(e As XmlElement, nome As String) As String
        Dim n = e.GetElementsByTagName(nome, "*")
        Return If(n.Count = 0, "", n(0).InnerText.Trim())
    End Function

    ' n decimal digits taken from the SHA-1 of the text: the same request gives the same number.
    Private Function Digitos(texto As String, n As Integer) As String
        Dim h = Security.Cryptography.SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(texto)), s As New StringBuilder
        For i = 0 To n - 1
            s.Append(h(i Mod h.Length) Mod 10)
        Next
        Return s.ToString()
    End Function
End Module
