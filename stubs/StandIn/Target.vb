' Stands in for the Target freight service (FreteTMSService, SOAP 1.1 at /frete/TMS/FreteService.svc):
' carriers, drivers and parties are registered and kept, transport operations get ids, a CIOT number and
' protocols, and the emitted document is a PDF made from the stored operation. A bad request gets Erro.
Module Target
    Private Const NS = "http://tmsfrete.v2.targetmp.com.br"

    Private Class Operacao
        Public Id As Integer, Integrador, Contratado, CPFMotorista, Partes, Estado As String
        Public CIOT, Protocolo, NCM, Peso, Origem, Destino, Inicio, Termino, Frete, Placas As String, Parcelas, Retificacoes As Integer
    End Class

    Private ReadOnly Transportadores As New Dictionary(Of String, String)
    Private ReadOnly Motoristas As New Dictionary(Of String, String())      ' CPF -> id, name, carrier
    Private ReadOnly Participantes As New Dictionary(Of String, String())   ' CPFCNPJ -> id, name
    Private ReadOnly Operacoes As New Dictionary(Of Integer, Operacao)
    Private ReadOnly Tokens As New HashSet(Of String)

    Public Function Atende(p As Pedido) As Resposta
        Dim op = CorpoSoap(p)
        If op Is Nothing Then Return Responde(400, "stand-in Target: no SOAP body")
        Dim auth = Filho(op, "auth"), x = op.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(e) e.LocalName <> "auth")
        Dim r As String
        If op.LocalName = "GerarTokenParaAcesso" Then
            r = Token(auth)
        ElseIf Txt(auth, "Token") = "" AndAlso (Txt(auth, "Usuario") = "" OrElse Txt(auth, "Senha") = "") OrElse Txt(auth, "Token") <> "" AndAlso Not Tokens.Contains(Txt(auth, "Token")) Then
            r = Erro(1, "Usuário, senha ou token inválidos.")
        ElseIf x Is Nothing Then
            r = Erro(2, "Requisição sem dados (" & op.LocalName & ").")
        Else
            Select Case op.LocalName
                Case "BuscarTransportador" : r = If(Transportadores.ContainsKey(Txt(x, "CPFCNPJ")), "<CPFCNPJ>" & Txt(x, "CPFCNPJ") & "</CPFCNPJ>", Erro(404, "Transportador não encontrado: " & Txt(x, "CPFCNPJ")))
                Case "CadastrarAtualizarTransportador" : r = Transportador(x)
                Case "BuscarMotorista" : r = BuscaMotorista(x)
                Case "CadastrarAtualizarMotorista" : r = Motorista(x)
                Case "BuscarParticipante" : r = BuscaParticipante(x)
                Case "CadastrarAtualizarParticipante" : r = Participante(x)
                Case "CadastrarAtualizarOperacaoTransporte" : r = Cadastra(x)
                Case "DeclararOperacaoTransporte", "EmitirDocumento", "CancelarOperacaoTransporte", "EncerrarOperacaoTransporte", "RetificarOperacaoTransporte"
                    r = Evento(op.LocalName, x)
                Case Else : Return Responde(404, "stand-in Target: no operation " & op.LocalName)
            End Select
        End If
        Return RespondeSoap(p, "<" & op.LocalName & "Response xmlns=""" & NS & """><" & op.LocalName & "Result>" & r & "</" & op.LocalName & "Result></" & op.LocalName & "Response>")
    End Function

    Private Function Token(auth As XmlElement) As String
        If Txt(auth, "Usuario") = "" OrElse Txt(auth, "Senha") = "" Then Return Erro(1, "Usuário e senha são obrigatórios.")
        Dim t = Convert.ToBase64String(Security.Cryptography.SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(Txt(auth, "Usuario") & ":" & Proximo("target-token"))))
        Tokens.Add(t)
        Return "<Token>" & t & "</Token><DataValidade>" & Now.AddHours(1).ToString("s") & "</DataValidade>"
    End Function

    Private Function Transportador(x As XmlElement) As String
        Dim doc = Txt(x, "CPFCNPJ")
        If Not Documento(doc) Then Return Erro(10, "CPF/CNPJ do transportador inválido: '" & doc & "'.")
        If Txt(x, "Instrucao") = "1" AndAlso Not Transportadores.ContainsKey(doc) Then Return Erro(11, "Transportador não cadastrado para atualização: " & doc)
        Transportadores(doc) = If(doc.Length = 14, Txt(x, "RazaoSocial"), Trim(Txt(x, "Nome") & " " & Txt(x, "Sobrenome")))
        Return "<CPFCNPJ>" & doc & "</CPFCNPJ>"
    End Function

    Private Function BuscaMotorista(x As XmlElement) As String
        Dim m As String() = Nothing
        If Not Motoristas.TryGetValue(Txt(x, "CPF"), m) OrElse (Txt(x, "CPFCNPJTransportador") <> "" AndAlso m(2) <> Txt(x, "CPFCNPJTransportador")) Then Return Erro(404, "Motorista não encontrado: " & Txt(x, "CPF"))
        Return "<Itens><MotoristaResponse><IdMotorista>" & m(0) & "</IdMotorista><Nome>" & Esc(m(1)) & "</Nome><CPF>" & Txt(x, "CPF") & "</CPF></MotoristaResponse></Itens>"
    End Function

    Private Function Motorista(x As XmlElement) As String
        Dim cpf = Txt(x, "CPF"), transp = Txt(x, "CPFCNPJTransportador"), m As String() = Nothing
        If cpf.Length <> 11 OrElse Not Documento(cpf) Then Return Erro(20, "CPF do motorista inválido: '" & cpf & "'.")
        If Not Transportadores.ContainsKey(transp) Then Return Erro(21, "Transportador do motorista não cadastrado: '" & transp & "'.")
        If Txt(x, "IdMotorista") <> "" AndAlso (Not Motoristas.TryGetValue(cpf, m) OrElse m(0) <> Txt(x, "IdMotorista")) Then Return Erro(22, "IdMotorista " & Txt(x, "IdMotorista") & " não corresponde ao CPF " & cpf)
        Dim id = If(Motoristas.TryGetValue(cpf, m), m(0), CStr(Proximo("target-motorista")))
        Dim nome = Trim(Txt(x, "Nome") & " " & Txt(x, "Sobrenome"))
        Motoristas(cpf) = {id, nome, transp}
        Return "<IdMotorista>" & id & "</IdMotorista><Nome>" & Esc(nome) & "</Nome><CPF>" & cpf & "</CPF>"
    End Function

    Private Function BuscaParticipante(x As XmlElement) As String
        Dim pa As String() = Nothing
        If Not Participantes.TryGetValue(Txt(x, "CPFCNPJ"), pa) Then Return Erro(404, "Participante não encontrado: " & Txt(x, "CPFCNPJ"))
        Return "<Itens><ParticipanteResponse><IdParticipante>" & pa(0) & "</IdParticipante><CPFCNPJ>" & Txt(x, "CPFCNPJ") & "</CPFCNPJ></ParticipanteResponse></Itens>"
    End Function

    Private Function Participante(x As XmlElement) As String
        Dim doc = Txt(x, "CPFCNPJ"), pa As String() = Nothing
        If Not Documento(doc) Then Return Erro(30, "CPF/CNPJ do participante inválido: '" & doc & "'.")
        Dim id = If(Participantes.TryGetValue(doc, pa), pa(0), CStr(Proximo("target-participante")))
        Dim nome = If(Txt(x, "RazaoSocial") <> "", Txt(x, "RazaoSocial"), Txt(x, "Nome"))
        Participantes(doc) = {id, nome}
        Return "<IdParticipante>" & id & "</IdParticipante><Nome>" & Esc(Txt(x, "Nome")) & "</Nome><RazaoSocial>" & Esc(Txt(x, "RazaoSocial")) & "</RazaoSocial><CPFCNPJ>" & doc & "</CPFCNPJ>"
    End Function

    Private Function Cadastra(x As XmlElement) As String
        If Not Transportadores.ContainsKey(Txt(x, "CPFCNPJContratado")) Then Return Erro(40, "Contratado não cadastrado: '" & Txt(x, "CPFCNPJContratado") & "'.")
        If Not Motoristas.ContainsKey(Txt(x, "CPFMotorista")) Then Return Erro(41, "Motorista não cadastrado: '" & Txt(x, "CPFMotorista") & "'.")
        Dim partes As New List(Of String)
        For Each papel In {"Destinatario", "Contratante", "Subcontratante", "Consignatario"}
            Dim doc = Txt(x, "CPFCNPJParticipante" & papel)
            If doc = "" Then Continue For
            If Not Participantes.ContainsKey(doc) Then Return Erro(42, papel & " não cadastrado: '" & doc & "'.")
            partes.Add(papel & ": " & Participantes(doc)(1) & " (" & doc & ")")
        Next
        If Txt(x, "MunicipioOrigemCodigoIBGE") = "" OrElse Txt(x, "MunicipioDestinoCodigoIBGE") = "" Then Return Erro(43, "Municípios de origem e destino são obrigatórios.")
        Dim o = Operacoes.Values.FirstOrDefault(Function(v) v.Integrador = Txt(x, "IdIntegrador") AndAlso v.Estado = "Registrada")
        If o Is Nothing Then
            o = New Operacao With {.Id = CInt(Proximo("target-operacao")), .Integrador = Txt(x, "IdIntegrador"), .Estado = "Registrada"}
            Operacoes(o.Id) = o
        End If
        o.Contratado = Txt(x, "CPFCNPJContratado") : o.CPFMotorista = Txt(x, "CPFMotorista") : o.Partes = String.Join("|", partes)
        Aplica(o, x)
        o.Frete = Txt(x, "ValorFrete")
        o.Parcelas = If(Filho(x, "Parcelas") Is Nothing, 0, Filho(x, "Parcelas").ChildNodes.Count)
        Return "<IdOperacaoTransporte>" & o.Id & "</IdOperacaoTransporte>"
    End Function

    Private Sub Aplica(o As Operacao, x As XmlElement)
        o.NCM = Txt(x, "NCM") : o.Peso = Txt(x, "PesoCarga") : o.Origem = Txt(x, "MunicipioOrigemCodigoIBGE") : o.Destino = Txt(x, "MunicipioDestinoCodigoIBGE")
        o.Inicio = Txt(x, "DataHoraInicio") : o.Termino = Txt(x, "DataHoraTermino")
        Dim v = Filho(x, "Veiculos")
        o.Placas = If(v Is Nothing, "", String.Join(", ", v.ChildNodes.OfType(Of XmlElement)().Select(Function(e) Txt(e, "Placa"))))
    End Sub

    ' Declare, emit, cancel, close and rectify: each names the operation by its id.
    Private Function Evento(nome As String, x As XmlElement) As String
        Dim campo = Select_(nome), id As Integer, o As Operacao = Nothing
        If Not Integer.TryParse(Txt(x, campo), id) OrElse Not Operacoes.TryGetValue(id, o) Then Return Erro(404, "Operação de transporte não encontrada: '" & Txt(x, campo) & "'.")
        If o.Estado = "Cancelada" Then Return Erro(50, "Operação " & id & " está cancelada.")
        Select Case nome
            Case "DeclararOperacaoTransporte"
                If o.Estado = "Registrada" Then
                    o.CIOT = (100000000000L + id).ToString : o.Protocolo = Protocolo("7", "target-protocolo") : o.Estado = "Declarada"
                End If
                Return "<IdOperacaoTransporte>" & id & "</IdOperacaoTransporte><DataHoraRegistro>" & Now.ToString("s") & "</DataHoraRegistro><NumeroCIOT>" & o.CIOT &
                    "</NumeroCIOT><ProtocoloCIOT>" & o.Protocolo & "</ProtocoloCIOT><DispensadoPelaANTT>false</DispensadoPelaANTT><ObservacoesANTT>Operação " & id & " declarada</ObservacoesANTT>"
            Case "EmitirDocumento"
                If Txt(x, "Tipo") <> "1" Then Return Erro(51, "Tipo de documento não suportado: '" & Txt(x, "Tipo") & "'.")
                If o.Estado = "Registrada" Then Return Erro(52, "Operação " & id & " ainda não declarada.")
                Return "<DocumentoBinario>" & Convert.ToBase64String(Pdf(o)) & "</DocumentoBinario>"
        End Select
        If o.Estado = "Encerrada" Then Return Erro(53, "Operação " & id & " está encerrada.")
        Select Case nome
            Case "CancelarOperacaoTransporte"
                If Txt(x, "MotivoCancelamento") = "" Then Return Erro(54, "Motivo do cancelamento é obrigatório.")
                o.Estado = "Cancelada"
                Return "<ProtocoloCancelamento>" & Protocolo("7", "target-protocolo") & "</ProtocoloCancelamento><DataCancelamento>" & Now.ToString("s") &
                    "</DataCancelamento><IdCancelamentoOperacaoTransporte>" & Proximo("target-cancelamento") & "</IdCancelamentoOperacaoTransporte>"
            Case "EncerrarOperacaoTransporte"
                If o.Estado = "Registrada" Then Return Erro(55, "Operação " & id & " ainda não declarada.")
                o.Estado = "Encerrada"
                Return "<IdEncerramentoOperacaoTransporte>" & Proximo("target-encerramento") & "</IdEncerramentoOperacaoTransporte><DataEncerramento>" & Now.ToString("s") &
                    "</DataEncerramento><ProtocoloEncerramento>" & Protocolo("7", "target-protocolo") & "</ProtocoloEncerramento>"
            Case Else
                Aplica(o, x)
                o.Frete = Txt(x, "Valores", "ValorFrete") : o.Retificacoes += 1
                Return "<DataHoraRetificacao>" & Now.ToString("s") & "</DataHoraRetificacao><IdRetificacaoOperacaoTransporte>" & Proximo("target-retificacao") & "</IdRetificacaoOperacaoTransporte>"
        End Select
    End Function

    Private Function Select_(nome As String) As String
        Select Case nome
            Case "EmitirDocumento" : Return "IdEntidade"
            Case "CancelarOperacaoTransporte" : Return "IdOperacao"
            Case "EncerrarOperacaoTransporte" : Return "CodigoOperacao"
            Case Else : Return "IdOperacaoTransporte"
        End Select
    End Function

    ' The CIOT document: one page of text from the stored operation, as a minimal PDF.
    Private Function Pdf(o As Operacao) As Byte()
        Dim linhas As New List(Of String) From {"CIOT " & o.CIOT & " - Operacao de transporte " & o.Id & " (" & o.Estado & ")", "Protocolo: " & o.Protocolo,
            "Contratado: " & Transportadores(o.Contratado) & " (" & o.Contratado & ")", "Motorista: " & Motoristas(o.CPFMotorista)(1) & " (" & o.CPFMotorista & ")"}
        linhas.AddRange(Split(o.Partes, "|").Where(Function(t) t <> ""))
        linhas.AddRange({"NCM " & o.NCM & "  Peso " & o.Peso & "  Origem " & o.Origem & "  Destino " & o.Destino, "Inicio " & o.Inicio & "  Termino " & o.Termino,
            "Frete " & o.Frete & "  Parcelas " & o.Parcelas & "  Veiculos " & o.Placas, "Retificacoes: " & o.Retificacoes})
        Dim texto = "BT /F1 11 Tf 50 800 Td 16 TL" & String.Concat(linhas.Select(Function(l) " (" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")) & " ET"
        Dim objetos = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            "<< /Length " & texto.Length & " >>" & vbLf & "stream" & vbLf & texto & vbLf & "endstream"}
        Dim s As New StringBuilder("%PDF-1.4" & vbLf), posicoes As New List(Of Integer)
        For i = 0 To objetos.Length - 1
            posicoes.Add(s.Length)
            s.Append(i + 1 & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = s.Length
        s.Append("xref" & vbLf & "0 " & objetos.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each n In posicoes : s.Append(n.ToString("0000000000") & " 00000 n " & vbLf) : Next
        s.Append("trailer" & vbLf & "<< /Size " & objetos.Length + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        Return Encoding.GetEncoding("iso-8859-1").GetBytes(s.ToString())   ' one byte a character: the offsets hold
    End Function

    Private Function Documento(doc As String) As Boolean
        Return (doc.Length = 11 OrElse doc.Length = 14) AndAlso doc.All(Function(c) Char.IsDigit(c))
    End Function

    Private Function Erro(codigo As Integer, mensagem As String) As String
        Return "<Erro><CodigoErro>" & codigo & "</CodigoErro><MensagemErro>" & Esc(mensagem) & "</MensagemErro></Erro>"
    End Function

    Private Function Esc(s As String) As String
        Return Security.SecurityElement.Escape(If(s, ""))
    End Function

    Private Function Filho(e As XmlElement, nome As String) As XmlElement
        Return If(e Is Nothing, Nothing, e.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(c) c.LocalName = nome))
    End Function

    ' Text of the element at the path below e; "" when absent or nil.
    Private Function Txt(e As XmlElement, ParamArray caminho() As String) As String
        For Each nome In caminho
            e = Filho(e, nome)
        Next
        Return If(e Is Nothing, "", e.InnerText.Trim())
    End Function
End Module
