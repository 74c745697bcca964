' Builds the access key of an MDF-e manifest, records processing messages, signs the XML with the
' branch certificate, validates it against the schema and walks pending cancellations. The two key
' builders take the state's IBGE code and the row's stored random code from dbMDFE, assemble the
' key, add a mod-11 check digit and write the key back to MovimentoMDFE. ImprimeNovo is the common
' reporting path: the key builders and the schema handler call it, and it writes to a daily log
' file and prepends the message to the database row. Shared fields drive where messages land:
' fProcessandoEvento picks the table and status column, and fControle and fErrControle pick the
' row, so callers such as CancelarMDFE set them before starting any work.
Option Compare Text

Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports CentralDranolix.Net
Imports RestSharp
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security

Partial Public Class MDFE

    ''' <summary>
    ''' Appends the message to a daily text log. When byGravar is set it also prepends the message
    ''' to MensagemErro, either on the DFe-inclusion event row or on MovimentoMDFE rows. When byErro
    ''' is set it also writes a status code.
    ''' </summary>
    Public Sub ImprimeNovo(ByRef byMSG As String, byControle As Double, Optional byLote As Long = 0, _
        Optional byErro As Boolean = True, Optional byGravar As Boolean = True, Optional byStatus As Byte = 0)
        Dim tblMensagem As New Recordset
        Dim tblImprimir As New Recordset
        'Grava Log
        On Error Resume Next
        ' Channel 9 is closed first so a handle left open by an earlier failed write does not
        ' block FileOpen; errors here are suppressed so a logging failure never stops processing.
        FileClose(09)
        FileOpen(9, fCommander.Caminho & "\log\MDF-e " & Format(Today, "yyyy-MM-dd") & ".txt", OpenMode.Append)
        PrintLine(9, "(" & TimeOfDay & ") " & byMSG)
        FileClose(09)
        ' Normal error raising is restored, so database failures below do reach the caller.
        On Error GoTo 0
        'Grava Resumo
        If byGravar Then
            Dim wSQL As String
            'Grava (Append) a mensagem de erro no campo MensagemErro de MovimentoMDFE
            If fProcessandoEvento = ProcessandoEvento.InclusaoDFe Then
                ' During a DFe inclusion event only that event's row is touched, and byLote is
                ' ignored.
                tblMensagem.Open("SELECT MensagemErro FROM ManifestoMDFEEventoIncluirDFe WHERE Controle = " & byControle, dbMDFE)
                If Not tblMensagem.EOF Then
                    tblImprimir.Add()
                    ' The new text goes first, as timestamp, message and blank line, then the
                    ' older text, so the newest entry is at the top. Single quotes are doubled
                    ' only in the new message.
                    tblImprimir.Add("MensagemErro", FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & vbCrLf & Replace(byMSG, "'", "''") & vbCrLf & vbCrLf & tblMensagem.Fields("MensagemErro"), Recordset.TP.Descrever)
                    If byErro Then
                        ' A status of 0 means none was given and becomes 2; when byErro is False
                        ' no status column is written at all.
                        If byStatus = 0 Then byStatus = 2
                        tblImprimir.Add("Status", byStatus)
                    End If
                    fCommander.AtribuirDataOperador(tblImprimir)
                    dbMDFE.Execute("UPDATE ManifestoMDFEEventoIncluirDFe " & tblImprimir.Update() & " WHERE Controle = " & byControle)
                End If
            Else
                ' A positive byLote addresses every row of that batch, otherwise only the
                ' byControle row; for example byLote = 15 prepends the same message to each row of
                ' batch 15.
                wSQL = "SELECT Controle, MensagemErro "
                wSQL &= " FROM MovimentoMDFE"
                If byLote > 0 Then
                    wSQL &= " WHERE Lote = " & byLote
                Else
                    wSQL &= " WHERE Controle = " & byControle
                End If
                tblMensagem.Open(wSQL, dbMDFE)
                While Not tblMensagem.EOF
                    tblImprimir.Add()
                    tblImprimir.Add("MensagemErro", FormatDateTime(Now, Microsoft.VisualBasic.DateFormat.GeneralDate) & vbCrLf & Replace(byMSG, "'", "''") & vbCrLf & vbCrLf & tblMensagem.Fields("MensagemErro"), Recordset.TP.Descrever)
                    If byErro Then
                        If byStatus = 0 Then byStatus = 2
                        ' The status column depends on the event being processed; for any other
                        ' event value only the message is stored.
                        Select Case fProcessandoEvento
                            Case ProcessandoEvento.MDFE
                                tblImprimir.Add("Status", byStatus)
                            Case ProcessandoEvento.Cancelamento
                                tblImprimir.Add("StatusCancelar", byStatus)
                            Case ProcessandoEvento.Encerramento
                                tblImprimir.Add("StatusEncerrar", byStatus)
                            Case ProcessandoEvento.Pagamento
                                tblImprimir.Add("StatusPagamento", byStatus)
                        End Select
                    End If
                    fCommander.AtribuirDataOperador(tblImprimir)
                    ' Each row is updated by its own Controle, so in batch mode byControle plays
                    ' no part.
                    dbMDFE.Execute("UPDATE MovimentoMDFE " & tblImprimir.Update() & " WHERE Controle = " & tblMensagem.Fields("Controle"))
                    tblMensagem.MoveNext()
                End While
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the 44-digit key and stores it with its random code, batch, check digit and version
    ''' on the MovimentoMDFE row. If the state is unknown it logs and returns an empty string
    ''' without writing anything.
    ''' </summary>
    Public Function CalcularChaveMDFE(byControle As Double, byUF As String, byData As String, byCNPJ As String, byNumero As Long, byLote As Long, bySerieMDFE As String, bytpEmis As Long, byVersaoMDFE As String) As String
        'Grava o Controle do Movimento
        Dim tblUF As New Recordset
        Dim tblNumero As New Recordset
        Dim sRetorno As String = ""
        Dim i As Long
        Dim tot As Long
        Dim digito As Long
        Dim wRND As Long
        Dim tblPodeCalcular As New Recordset
        tblUF.Open("SELECT * FROM UFRegiao WHERE Estado = '" & Replace(byUF, "'", "''") & "'", dbMDFE)
        If tblUF.EOF Then
            ImprimeNovo("Codigo do IBGE para estado [" & byUF & "] não encontrado!", byControle)
            Return sRetorno
        End If
        wRND = 0
        ' An existing code on the row is reused, so recalculating the key of the same manifest
        ' keeps the same code; values wider than 8 digits are dropped and regenerated.
        tblNumero.Open("SELECT Numero FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE)
        If Not tblNumero.EOF Then
            wRND = tblNumero.Fields("Numero")
            If wRND > 99999999 Then wRND = 0
        End If
        If wRND = 0 Then
            'Evitar numeros sequenciais.
            Dim g_dont_use As String = "00000000, 11111111, 22222222, 33333333,
                                       44444444, 55555555, 66666666, 77777777, 88888888, 99999999, 12345678,
                                       23456789, 34567890, 45678901, 56789012, 67890123, 78901234, 89012345,
                                       90123456, 01234567"
            ' Draws until the number is unused by any row and its decimal text is absent from the
            ' list. The check is a substring match, so short values such as 45 are rejected as
            ' well.
            Do
                Randomize()
                ' Int(99999999 * Rnd() + 1) yields 1 to 99999999.
                wRND = Int((99999999 - 1 + 1) * Rnd() + 1)
                tblNumero.Open("SELECT Controle FROM MovimentoMDFE WHERE Numero = " & wRND, dbMDFE)

            Loop While Not (tblNumero.EOF And InStr(g_dont_use, CStr(wRND), CompareMethod.Text) = 0)
        End If
        ' Field widths are UF 2, year and month 4, CNPJ digits 14, model 58 as 2, series 3, number
        ' 9, emission type 1 and code 8, giving 43 characters before the check digit.
        sRetorno = Format(tblUF.Fields("CodigoIBGE"), "00") & _
            Format(CDate(byData), "yyMM") & Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(byCNPJ), "**")), "00000000000000") & _
            "58" & Format(CDbl(bySerieMDFE), "000") & Format(byNumero, "000000000") & CStr(bytpEmis) & Format(wRND, "00000000")
        'CalcularDigito
        digito = 2
        tot = 0
        ' Weights run 2 to 9 starting from the rightmost digit and then wrap back to 2.
        For i = Len(sRetorno) To 1 Step -1
            tot += (digito * CDbl(Mid(sRetorno, i, 1)))
            digito += 1
            If digito = 10 Then
                digito = 2
            End If
        Next
        Dim varDigito As Long
        ' Results of 10 or 11 become 0; for example tot = 100 gives 100 Mod 11 = 1, so 11 - 1 =
        ' 10, which becomes 0, while tot = 95 gives 7, so the digit is 4.
        varDigito = 11 - (tot Mod 11)
        If varDigito > 9 Then varDigito = 0
        sRetorno = sRetorno & varDigito
        tblPodeCalcular.Add()
        tblPodeCalcular.Add("Chave", sRetorno, Recordset.TP.Descrever)
        tblPodeCalcular.Add("Numero", wRND, Recordset.TP.Valor)
        tblPodeCalcular.Add("Lote", byLote, Recordset.TP.Valor)
        tblPodeCalcular.Add("Digito", varDigito)
        tblPodeCalcular.Add("Versao", byVersaoMDFE, Recordset.TP.Descrever)
        fCommander.AtribuirDataOperador(tblPodeCalcular)
        dbMDFE.Execute("UPDATE MovimentoMDFE " & tblPodeCalcular.Update() & " WHERE Controle = " & byControle)
        Return sRetorno
    End Function
    ''' <summary>
    ''' Same flow as CalcularChaveMDFE, but the CNPJ keeps letters. Any other character is stripped,
    ''' and the result is left-padded with zeros to 14 characters.
    ''' </summary>
    Public Function CalcularChaveMDFEAlfanumerica(byControle As Double, byUF As String, byData As String, byCNPJ As String, byNumero As Long, byLote As Long, bySerieMDFE As String, bytpEmis As Long, byVersaoMDFE As String) As String
        'Grava o Controle do Movimento
        Dim tblUF As New Recordset
        Dim tblNumero As New Recordset
        Dim sRetorno As String = ""
        Dim i As Integer
        Dim tot As Long
        Dim digito As Long
        Dim wRND As Long
        Dim Vetor(42) As Byte

        Dim tblPodeCalcular As New Recordset
        tblUF.Open("SELECT * FROM UFRegiao WHERE Estado = '" & Replace(byUF, "'", "''") & "'", dbMDFE)
        If tblUF.EOF Then
            ImprimeNovo("Codigo do IBGE para estado [" & byUF & "] não encontrado!", byControle)
            Return sRetorno
        End If
        wRND = 0
        tblNumero.Open("SELECT Numero FROM MovimentoMDFE WHERE Controle = " & byControle, dbMDFE)
        If Not tblNumero.EOF Then
            wRND = tblNumero.Fields("Numero")
            If wRND > 99999999 Then wRND = 0
        End If
        If wRND = 0 Then
            'Evitar numeros sequenciais.
            Dim g_dont_use As String = "00000000, 11111111, 22222222, 33333333,
                                       44444444, 55555555, 66666666, 77777777, 88888888, 99999999, 12345678,
                                       23456789, 34567890, 45678901, 56789012, 67890123, 78901234, 89012345,
                                       90123456, 01234567"
            Do
                Randomize()
                wRND = Int((99999999 - 1 + 1) * Rnd() + 1)
                tblNumero.Open("SELECT Controle FROM MovimentoMDFE WHERE Numero = " & wRND, dbMDFE)

            Loop While Not (tblNumero.EOF And InStr(g_dont_use, CStr(wRND), CompareMethod.Text) = 0)
        End If
        ' The CNPJ is taken as text rather than converted to a number, so alphanumeric identifiers
        ' survive; the first 43 characters feed the check digit.
        sRetorno = Format(tblUF.Fields("CodigoIBGE"), "00") &
            Format(CDate(byData), "yyMM") & RegularExpressions.Regex.Replace(byCNPJ.ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c) &
            "58" & Format(CDbl(bySerieMDFE), "000") & Format(byNumero, "000000000") & CStr(bytpEmis) & Format(wRND, "00000000")

        'CalcularDigito
        digito = 2
        tot = 0
        For i = 0 To 42
            ' Subtracting 48 keeps digits at their face value and gives letters larger weights,
            ' for example 'A' (65) becomes 17.
            Vetor(i) = (Asc(sRetorno(i)) - 48) ' Convert ASCII para valor correspondente
        Next

        For i = 42 To 0 Step -1
            tot += System.Convert.ToInt32(Vetor(i)) * digito
            digito += 1
            ' Uses the same 2-to-9 weight cycle as the numeric version.
            If digito > 9 Then
                digito = 2
            End If
        Next

        Dim varDigito As Long
        varDigito = 11 - (tot Mod 11)
        If varDigito >= 10 Then
            varDigito = 0
        End If
        sRetorno = sRetorno & varDigito
        tblPodeCalcular.Add()
        tblPodeCalcular.Add("Chave", sRetorno, Recordset.TP.Descrever)
        tblPodeCalcular.Add("Numero", wRND, Recordset.TP.Valor)
        tblPodeCalcular.Add("Lote", byLote, Recordset.TP.Valor)
        tblPodeCalcular.Add("Digito", varDigito)
        tblPodeCalcular.Add("Versao", byVersaoMDFE, Recordset.TP.Descrever)
        fCommander.AtribuirDataOperador(tblPodeCalcular)
        dbMDFE.Execute("UPDATE MovimentoMDFE " & tblPodeCalcular.Update() & " WHERE Controle = " & byControle)
        Return sRetorno
    End Function

#Region "Certificado"
    ''' <summary>
    ''' Produces an enveloped XML-DSig over the element whose Id is "MDFe" plus the key, using SHA-1
    ''' digest and RSA-SHA1. The Signature element is appended to the document root. It throws when
    ''' no certificate is found or when the certificate has no private key.
    ''' </summary>
    Private Sub geraAssinaturaDigitalXML(ByRef oDocMDFE As XmlDocument, byChave As String, byTblFilial As Recordset)
        Dim Certificado As System.Security.Cryptography.X509Certificates.X509Certificate2
        Certificado = ObterCertificado(byTblFilial.Fields("CertificadoBase64"), byTblFilial.Fields("Certificado"), byTblFilial.Fields("CertificadoSenha"), byTblFilial.Fields("CertificadoA3"), byTblFilial.Fields("CertificadoA3Senha"))
        If Certificado Is Nothing Then Throw New Exception("Certificado Digital não encontrado")
        Dim chavePrivada As Boolean = Certificado.HasPrivateKey
        If chavePrivada = False Then Throw New Exception("Certificado Digital deve possuir chave privada.")
        Dim reference As New System.Security.Cryptography.Xml.Reference()
        'Seleciona a referencia pelo Id
        reference.Uri = "#MDFe" & byChave
        reference.DigestMethod = System.Security.Cryptography.Xml.SignedXml.XmlDsigSHA1Url
        'Define as transformacoes da referencia
        Dim env As New System.Security.Cryptography.Xml.XmlDsigEnvelopedSignatureTransform()
        Dim c14n As New System.Security.Cryptography.Xml.XmlDsigC14NTransform
        ' The enveloped transform leaves the Signature element out of the digest, so appending it
        ' afterwards keeps the digest valid; C14N canonicalises the referenced element before
        ' hashing.
        reference.AddTransform(env)
        reference.AddTransform(c14n)
        Dim signedxml As New System.Security.Cryptography.Xml.SignedXml(oDocMDFE)
        'defini a chave privada
        signedxml.SigningKey = Certificado.PrivateKey
        signedxml.SignedInfo.SignatureMethod = System.Security.Cryptography.Xml.SignedXml.XmlDsigRSASHA1Url
        'adiciona a referencia
        signedxml.AddReference(reference)
        'calcula a assinatura
        signedxml.ComputeSignature()
        Dim xnl As System.Security.Cryptography.Xml.KeyInfo = New System.Security.Cryptography.Xml.KeyInfo()
        ' KeyInfo is not part of SignedInfo, so setting it after ComputeSignature does not change
        ' the signature value.
        xnl.AddClause(New System.Security.Cryptography.Xml.KeyInfoX509Data(Certificado))
        signedxml.KeyInfo = xnl
        Dim xmlDigitalSignature As XmlElement = signedxml.GetXml()
        ' GetXml returns an element owned by another XmlDocument, so it must be imported before
        ' AppendChild accepts it.
        oDocMDFE.DocumentElement.AppendChild(oDocMDFE.ImportNode(xmlDigitalSignature, True))
    End Sub
#End Region
    ''' <summary>
    ''' Reads the whole document through a validating reader against the schema in byXSD. Because
    ''' handlers are attached, schema problems go to them instead of being thrown, and callers must
    ''' set fControle and fErrControle first.
    ''' </summary>
    Public Sub validaXML(byXML As XmlDocument, byXSD As String)
        Dim schema As XmlSchemaSet = New XmlSchemaSet()
        schema.Add("http://www.portalfiscal.inf.br/mdfe", byXSD)
        Dim readerSettings As XmlReaderSettings = New XmlReaderSettings()
        readerSettings.ValidationType = ValidationType.Schema
        readerSettings.Schemas = schema
        AddHandler readerSettings.ValidationEventHandler, AddressOf ValidationEventHandler
        AddHandler readerSettings.ValidationEventHandler, AddressOf ValidationCallBack
        Dim reader As XmlReader
        ' Validation runs on the serialized InnerXml, so reported line and column positions refer
        ' to that text.
        reader = XmlReader.Create(New StringReader(byXML.InnerXml), readerSettings)
        While reader.Read()
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Logs each schema message against fControle; when no event is being processed it also resets
    ''' Lote to 0 on the fErrControle row.
    ''' </summary>
    Public Sub ValidationEventHandler(sender As Object, e As ValidationEventArgs)
        Dim tblGravar = New Recordset()
        Dim txt As String = ("Erro na linha: " & e.Exception.LineNumber & ", coluna: " & e.Exception.LinePosition & ", mensagem: " & e.Exception.Message).ToString()
        ImprimeNovo(txt, fControle)
        If fProcessandoEvento = 0 Then
            tblGravar.Add()
            tblGravar.Add("Lote", 0, Recordset.TP.Valor)
            fCommander.AtribuirDataOperador(tblGravar)
            dbMDFE.Execute("UPDATE MovimentoMDFE " & tblGravar.Update() & " WHERE Controle = " & fErrControle)
        End If
    End Sub

    Public Sub ValidationCallBack(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
    End Sub

    ''' <summary>
    ''' Processes every manifest of the branch whose StatusCancelar is 1. The LEFT JOIN keeps rows
    ''' that have no ManifestoMDFE record.
    ''' </summary>
    Public Sub CancelarMDFE(byTblFilial As Recordset)
        Dim tblMDFE As New Recordset
        tblMDFE.Open("SELECT MovimentoMDFE.Controle, Chave, Protocolo, MotivoCancelar, StatusCancelar, DataHoraCancelar, HorarioVeraoCancelar FROM MovimentoMDFE LEFT JOIN ManifestoMDFE ON ManifestoMDFE.Controle = MovimentoMDFE.Controle WHERE StatusCancelar = 1 AND MovimentoMDFE.FilialMDFE = " & byTblFilial.Fields("Codigo"), dbMDFE)
        If Not tblMDFE.EOF Then
            While Not tblMDFE.EOF
                ' Both shared fields are set for each row before the call, so any message raised
                ' during it updates StatusCancelar on that manifest's row.
                fProcessandoEvento = ProcessandoEvento.Cancelamento
                fControle = tblMDFE.Fields("Controle")
                CancelarWEBMDFEEvento(tblMDFE.Fields("Protocolo"), tblMDFE.Fields("Chave"), tblMDFE.Fields("Controle"), tblMDFE.Fields("MotivoCancelar"), byTblFilial, tblMDFE.Fields("HorarioVeraoCancelar"), fCommander.ValNull(tblMDFE.Fields("DataHoraCancelar"), ""))
                tblMDFE.MoveNext()
            End While
        End If
    End Sub


End Class
