' Stands in for the eFrete web services (dev.efrete.com / sistema.efrete.com: MotoristasService,
' ProprietariosService, VeiculosService, PefService), which cannot be reached here. SOAP 1.1; the
' operation is taken from the SOAPAction ".../efrete/<service>/<Op>". Drivers, owners, vehicles and
' transport operations are kept for the life of the process, so a later call finds what an earlier
' one registered or issued. A request that breaks a rule gets Sucesso=false with Excecao/Mensagem.
Module Efrete
    Private Const NsBase As String = "http://schemas.ipc.adm.br/efrete/objects"

    Private Class Operacao
        Public Codigo, Tipo, Matriz As String, Aberta As Boolean = True
        Public Viagens, Pagamentos As Integer, Protocolo As String = "", Retificacoes As New List(Of String)
    End Class

    Private ReadOnly fMotoristas As New Dictionary(Of String, String)     ' CPF -> Nome
    Private ReadOnly fProprietarios As New Dictionary(Of String, String)  ' CNPJ -> RNTRC
    Private ReadOnly fVeiculos As New Dictionary(Of String, String)       ' Placa -> RNTRC
    Private ReadOnly fOperacoes As New Dictionary(Of String, Operacao)

    ' Bad request: the message that goes back in Excecao.
    Private Class Recusa
        Inherits Exception
        Public Sub New(m As String)
            MyBase.New(m)
        End Sub
    End Class

    Public Function Servico(p As Pedido) As Resposta
        Dim partes = p.Acao.TrimEnd("/"c).Split("/"c)
        Dim op = partes(partes.Length - 1), svc = partes(partes.Length - 2)
        Dim ns = "http://schemas.ipc.adm.br/efrete/" & svc
        Dim pedido = TryCast(CorpoSoap(p)?.FirstChild, XmlElement)
        Dim campos As String, versao = "0"
        SyncLock fOperacoes
            Try
                If pedido Is Nothing Then Throw New Recusa("Requisição vazia.")
                versao = Txt(pedido, "Versao")
                ' Only checks that Integrador is present. The real eFrete also authenticates the
                ' integrator, so a request this stub accepts can still be refused there.
                If Txt(pedido, "Integrador") = "" Then Throw New Recusa("Integrador não informado.")
                campos = Executa(svc & "/" & op, pedido)
                campos = "<Sucesso xmlns=""" & NsBase & """>true</Sucesso><ProtocoloServico xmlns=""" & NsBase & """>" & Protocolo("7", "efrete") & "</ProtocoloServico>" & campos
            Catch ex As Recusa
                campos = "<Sucesso xmlns=""" & NsBase & """>false</Sucesso><Excecao xmlns=""" & NsBase & """><Mensagem>" & Esc(ex.Message) & "</Mensagem></Excecao>"
            End Try
        End SyncLock
        Return RespondeSoap(p, "<" & op & "Response xmlns=""" & ns & """><" & op & "Result xmlns=""" & ns & "/objects""><Versao xmlns=""" & NsBase & """>" &
                            Esc(versao) & "</Versao>" & campos & "</" & op & "Result></" & op & "Response>")
    End Function

    ' Checks and keeps the request; returns the operation's own reply fields.
    Private Function Executa(acao As String, r As XmlElement) As String
        Select Case acao
            Case "motoristas/Gravar"
                Dim cpf = Num(r, "CPF"), nome = Txt(r, "Nome")
                If cpf = "0" OrElse cpf.Length > 11 Then Throw New Recusa("CPF inválido: " & cpf)
                If nome = "" Then Throw New Recusa("Nome do motorista não informado.")
                If Num(r, "CNH") = "0" Then Throw New Recusa("CNH não informada.")
                If Num(Filho(r, "Endereco"), "CodigoMunicipio").Length <> 7 Then Throw New Recusa("Código de município inválido.")
                fMotoristas(cpf) = nome
                Return ""
            Case "motoristas/Obter"
                If Not fMotoristas.ContainsKey(Num(r, "CPF")) Then Throw New Recusa("Motorista não encontrado: " & Num(r, "CPF"))
                Return ""
            Case "proprietarios/Gravar"
                Dim doc = Num(r, "CNPJ"), rntrc = Num(r, "RNTRC")
                If doc = "0" OrElse rntrc = "0" Then Throw New Recusa("CNPJ/CPF ou RNTRC do proprietário inválido.")
                If Txt(r, "RazaoSocial") = "" Then Throw New Recusa("Razão social não informada.")
                fProprietarios(doc) = rntrc
                Return ""
            Case "proprietarios/Obter"
                If Not fProprietarios.ContainsKey(Num(r, "CNPJ")) Then Throw New Recusa("Proprietário não encontrado: " & Num(r, "CNPJ"))
                Return ""
            Case "veiculos/Gravar"
                Dim v = Filho(r, "Veiculo"), placa = Txt(v, "Placa")
                If placa = "" Then Throw New Recusa("Veículo não informado.")
                fVeiculos(UCase(placa)) = Num(v, "RNTRC")
                Return ""
            Case "veiculos/ObterPorPlaca"
                If Not fVeiculos.ContainsKey(UCase(Txt(r, "Placa"))) Then Throw New Recusa("Veículo não encontrado: " & Txt(r, "Placa"))
                Return ""
            Case "pef/AdicionarOperacaoTransporte"
                Dim o As New Operacao With {.Tipo = Txt(r, "TipoViagem"), .Matriz = Num(r, "MatrizCNPJ")}
                If Array.IndexOf({"Padrao", "TAC_Agregado", "Frota"}, o.Tipo) < 0 Then Throw New Recusa("Tipo de viagem inválido: " & o.Tipo)
                If o.Matriz = "0" Then Throw New Recusa("CNPJ da matriz não informado.")
                If Not fProprietarios.ContainsKey(Num(Filho(r, "Contratado"), "CpfOuCnpj")) Then Throw New Recusa("Contratado não cadastrado.")
                If Not fMotoristas.ContainsKey(Num(Filho(r, "Motorista"), "CpfOuCnpj")) Then Throw New Recusa("Motorista não cadastrado.")
                For Each v In Itens(r, "Veiculos", "Veiculo")
                    If Not fVeiculos.ContainsKey(UCase(Txt(v, "Placa"))) Then Throw New Recusa("Veículo não cadastrado: " & Txt(v, "Placa"))
                Next
                o.Viagens = Itens(r, "Viagens", "Viagem").Count
                o.Pagamentos = Itens(r, "Pagamentos", "Pagamento").Count
                If o.Tipo = "Padrao" AndAlso o.Viagens = 0 Then Throw New Recusa("Operação padrão sem viagens.")
                o.Codigo = Left(o.Matriz.PadLeft(14, "0"c), 8) & Format(Now, "yyMM") & Proximo("efrete-ciot").ToString.PadLeft(6, "0"c)
                fOperacoes(o.Codigo) = o
                Return "<CodigoIdentificacaoOperacao>" & o.Codigo & "</CodigoIdentificacaoOperacao>"
            Case "pef/AdicionarViagem"
                Dim o = Aberta(r)
                If o.Tipo <> "TAC_Agregado" Then Throw New Recusa("Só operações TAC agregado recebem viagens.")
                Dim viagens = Itens(r, "Viagens", "Viagem").Count, pagamentos = Itens(r, "Pagamentos", "Pagamento").Count
                If viagens = 0 Then Throw New Recusa("Nenhuma viagem informada.")
                o.Viagens += viagens : o.Pagamentos += pagamentos
                Return "<CodigoIdentificacaoOperacao>" & o.Codigo & "</CodigoIdentificacaoOperacao><QuantidadeViagens>" & viagens &
                       "</QuantidadeViagens><QuantidadePagamentos>" & pagamentos & "</QuantidadePagamentos>"
            Case "pef/EncerrarOperacaoTransporte"
                Dim o = Aberta(r)
                o.Aberta = False : o.Protocolo = Protocolo("8", "efrete")
                Return "<CodigoIdentificacaoOperacao>" & o.Codigo & "</CodigoIdentificacaoOperacao><Protocolo>" & o.Protocolo & "</Protocolo>"
            Case "pef/RetificarOperacaoTransporte"
                Dim o = Aberta(r), quando = Now
                Dim mudou = (From e In r.ChildNodes.OfType(Of XmlElement)() Where e.LocalName <> "CodigoIdentificacaoOperacao" AndAlso e.NamespaceURI <> NsBase AndAlso e.InnerText <> "" Select e.LocalName & "=" & e.InnerText).ToList()
                If mudou.Count = 0 Then Throw New Recusa("Nenhum campo a retificar.")
                o.Retificacoes.Add(Format(quando, "dd/MM/yyyy HH:mm") & " " & String.Join(", ", mudou))
                Return "<CodigoIdentificacaoOperacao>" & o.Codigo & "</CodigoIdentificacaoOperacao><DataRetificacao>" & quando.ToString("yyyy-MM-ddTHH:mm:ss") & "</DataRetificacao>"
            Case "pef/ObterOperacaoTransportePdf"
                Dim o As Operacao = Nothing
                If Not fOperacoes.TryGetValue(Txt(r, "CodigoIdentificacaoOperacao"), o) Then Throw New Recusa("Operação não encontrada: " & Txt(r, "CodigoIdentificacaoOperacao"))
                Dim linhas As New List(Of String) From {"CIOT " & o.Codigo, "Tipo de viagem: " & o.Tipo, "Contratante (matriz): " & o.Matriz,
                    "Viagens: " & o.Viagens & "  Pagamentos: " & o.Pagamentos, If(o.Aberta, "Situacao: aberta", "Situacao: encerrada, protocolo " & o.Protocolo)}
                linhas.AddRange(o.Retificacoes.Select(Function(x) "Retificacao " & x))
                ' The PDF returned is a plain one-page text listing of the fields kept here, not
                ' the real service's formatted operation document.
                Return "<Pdf>" & Convert.ToBase64String(Pdf(linhas)) & "</Pdf>"
        End Select
        Throw New Recusa("Operação não disponível: " & acao)
    End Function

    ' The open operation the request names.
    Private Function Aberta(r As XmlElement) As Operacao
        Dim o As Operacao = Nothing
        If Not fOperacoes.TryGetValue(Txt(r, "CodigoIdentificacaoOperacao"), o) Then Throw New Recusa("Operação não encontrada: " & Txt(r, "CodigoIdentificacaoOperacao"))
        If Not o.Aberta Then Throw New Recusa("Operação já encerrada: " & o.Codigo)
        Return o
    End Function

    Private Function Filho(e As XmlElement, nome As String) As XmlElement
        If e Is Nothing Then Return Nothing
        Return e.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(x) x.LocalName = nome)
    End Function

    Private Function Filhos(e As XmlElement, nome As String) As List(Of XmlElement)
        If e Is Nothing Then Return New List(Of XmlElement)
        Return e.ChildNodes.OfType(Of XmlElement)().Where(Function(x) x.LocalName = nome AndAlso x.InnerText <> "").ToList()
    End Function

    ' The items of a list, wrapped (<Viagens><Viagem/>..</Viagens>) or flattened (<Viagens/> repeated).
    Private Function Itens(e As XmlElement, lista As String, item As String) As List(Of XmlElement)
        Dim l = Filhos(e, lista), dentro = l.SelectMany(Function(x) Filhos(x, item)).ToList()
        Return If(dentro.Count > 0, dentro, l)
    End Function

    Private Function Txt(e As XmlElement, nome As String) As String
        Dim f = Filho(e, nome)
        Return If(f Is Nothing, "", f.InnerText.Trim())
    End Function

    ' Digits of a numeric field without leading zeros ("0" when empty).
    Private Function Num(e As XmlElement, nome As String) As String
        Dim d = New String(Txt(e, nome).Where(Function(c) Char.IsDigit(c)).ToArray()).TrimStart("0"c)
        Return If(d = "", "0", d)
    End Function

    Private Function Esc(s As String) As String
        Return Security.SecurityElement.Escape(s)
    End Function

    ' A one-page PDF with the lines given, in Helvetica.
    Private Function Pdf(linhas As List(Of String)) As Byte()
        Dim texto = "BT /F1 12 Tf 50 790 Td 18 TL " & String.Join(" ", linhas.Select(Function(l) "(" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") '")) & " ET"
        Dim objetos = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 5 0 R >> >> /Contents 4 0 R >>",
            "<< /Length " & texto.Length & " >>" & vbLf & "stream" & vbLf & texto & vbLf & "endstream",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
        Dim s As New StringBuilder("%PDF-1.4" & vbLf), posicoes As New List(Of Integer)
        For i = 0 To objetos.Length - 1
            posicoes.Add(s.Length)
            s.Append(i + 1 & " 0 obj" & vbLf & objetos(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref = s.Length
        s.Append("xref" & vbLf & "0 " & objetos.Length + 1 & vbLf & "0000000000 65535 f " & vbLf)
        For Each pos In posicoes
            s.Append(pos.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        s.Append("trailer" & vbLf & "<< /Size " & objetos.Length + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        Return Encoding.GetEncoding("ISO-8859-1").GetBytes(s.ToString())
    End Function
End Module
