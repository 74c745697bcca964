' Builds a printable PDF of an electronic transport document (CT-e) from its XML, its
' authorization-protocol XML and per-branch settings, drawing every box at absolute coordinates
' through iTextSharp. Processar loads the XML into a DataSet, reads settings and a logo, builds
' the barcode images, then calls the section writers in page order. Each writer draws relative to
' the shared cursor fX/fY and moves fY down by the height it used. The documents list and the two
' free-text sections share a height budget and a printed-document count, and when they overflow,
' one extra page repeats the header and continues them. In half-sheet mode every drawing helper
' scales by fPercMeiaFolha and a second copy is drawn to the right; the result goes to a temporary
' file that is then restamped with page numbers into the final path.
Option Compare Text

Public Class PDFCTe
    ''' <summary>
    ''' Stream of the intermediate ".tmp" PDF. Processar closes any stream left here by an earlier
    ''' call before opening a new one, and Dispose closes it as well.
    ''' </summary>
    Private fs As System.IO.FileStream
    Private fPDF As New iTextSharp.text.Document
    ''' <summary>
    ''' Writer whose DirectContent every drawing helper writes to, so the helpers only produce
    ''' output between its creation in Processar and the fPDF.Close call there.
    ''' </summary>
    Private fPDFWriter As iTextSharp.text.pdf.PdfWriter
    ''' <summary>
    ''' Final output path. The first pass writes to this path plus ".tmp", and that temporary file
    ''' is deleted once page numbers have been stamped into this path.
    ''' </summary>
    Private fArquivo As String
    Private fCaminhoSchema As String
    Private fXml As String
    Private fXmlProt As String
    ''' <summary>
    ''' CT-e XML held as tables. Processar fills it twice: first without a schema, only to read the
    ''' version, then again after loading the matching XSD, so every table the schema declares
    ''' exists even when the XML omits it. The Rows.Count checks in the section writers depend on
    ''' that second load.
    ''' </summary>
    Private fDS As New DataSet
    Private fDSProt As New DataSet
    Private fVersao As String
    ''' <summary>
    ''' Access key: the infCTe Id with every non-alphanumeric character removed and then its first
    ''' three characters dropped. It feeds the key barcode, the database lookup of the payer and the
    ''' match against protocol rows.
    ''' </summary>
    Private fChave As String
    ''' <summary>
    ''' Protocol number and its receipt date-time, joined as "dd/MM/yyyy HH:mm:ss". Both stay empty
    ''' when no protocol row matches the key or the protocol XML cannot be read.
    ''' </summary>
    Private fProtocolo As String
    Private fdhProtocolo As String
    ''' <summary>
    ''' Vertical drawing cursor in unscaled points. It starts at the top of a copy, and each section
    ''' subtracts its own height before drawing, because PDF y grows upward from the bottom of the
    ''' page.
    ''' </summary>
    Private fY As Single
    ''' <summary>
    ''' Top edge of the section being drawn, saved before content is placed so the box height can be
    ''' computed afterwards as fYAnterior minus fY.
    ''' </summary>
    Private fYAnterior As Single
    ''' <summary>
    ''' Horizontal origin of the copy being drawn: fMargemPadraoEsquerda for the first copy and
    ''' fXMeiaFolha for the second half-sheet copy. Every x coordinate in the section writers is an
    ''' offset from it.
    ''' </summary>
    Private fX As Single
    ''' <summary>
    ''' Page height and width in unscaled points. Half-sheet mode swaps the A4 values so that the
    ''' page is landscape.
    ''' </summary>
    Private fAltura As Single
    Private fLargura As Single
    ''' <summary>
    ''' Page counter. It is 1 while the first page is drawn, and only on that page do the documents
    ''' list and the text sections enforce their size limits.
    ''' </summary>
    Private fpaginas As Integer = 1
    ''' <summary>
    ''' Key barcode image, built once per Processar call and reused by every header that draws it.
    ''' </summary>
    Private fBarra As System.Drawing.Image
    ''' <summary>
    ''' QR image built from infCTeSupl. It stays Nothing when the XML carries no such data or when
    ''' encoding fails.
    ''' </summary>
    Private fQRCode As System.Drawing.Image
    Private fLogo As System.Drawing.Image
    Private fTexto As String
    ''' <summary>
    ''' Branch code used to build the per-branch setting keys. Processar forces it to 1 when a
    ''' non-positive branch is passed.
    ''' </summary>
    Private fFilial As Integer = 0
    Private fCommander As CentralDranolix.Net.Commander
    Private fDb As CentralDranolix.Net.Connection
    ''' <summary>
    ''' Remaining height budget, in points, for the documents list on the first page. It starts at
    ''' fTamanhoDocumentoPadrao, and Participantes reduces it by the extra participant rows it adds.
    ''' </summary>
    Private fTamanhoDocumento As Single
    Private fTamanhoDocumentoPadrao As Single
    ''' <summary>
    ''' Number of referenced documents already listed. It is shared across pages so that the
    ''' overflow page resumes right after the last document printed on page 1.
    ''' </summary>
    Private fQuantidadeDocumentosImpressos As Integer
    ''' <summary>
    ''' Set when observation or additional text was cut on the first page. Processar then adds a
    ''' page even if every document fit.
    ''' </summary>
    Private fPaginaAdicionalTexto As Boolean
    ''' <summary>
    ''' When half-sheet mode is on, every drawing helper multiplies coordinates and sizes by
    ''' fPercMeiaFolha, which Processar sets to 0.71; otherwise the factor is 1.
    ''' </summary>
    Private fMeiaFolha As Boolean = False
    Private fPercMeiaFolha As Single = 0.5
    Private fMargemPadraoEsquerda As Single
    ''' <summary>
    ''' Unscaled position of the page-number box, captured by Remetente. The stamping pass writes
    ''' "page/total" there after the document is closed.
    ''' </summary>
    Private fYFolhas As Single
    Private fXFolhas As Single
    ''' <summary>
    ''' Left origin of the second half-sheet copy: the landscape height plus the margin, 595 + 9 =
    ''' 604. After scaling by 0.71 that is about 428.8 points, near the middle of the 842-point-wide
    ''' page.
    ''' </summary>
    Private fXMeiaFolha As Single
    ''' <summary>
    ''' Stub layout read from settings: 0 selects Canhoto1 and 1 selects Canhoto2; any other value
    ''' draws no stub and leaves fY where it was.
    ''' </summary>
    Private fCanhotoModelo As Integer = 0
    ''' <summary>
    ''' When 1, the stub is drawn at the bottom of the copy by FimPagina instead of at the top, and
    ''' the top only gets a 10-point gap.
    ''' </summary>
    Private fCanhotoParteInferior As Integer = 0
    ''' <summary>
    ''' Set when the paying party's BloquearVenda flag is nonzero. Canhoto2 then draws the Raio_50
    ''' resource image in its right box.
    ''' </summary>
    Private fExibirRaio As Boolean
    Private fEmailEmitente As String
    ''' <summary>
    ''' Extra height the value-components grid grew beyond its fixed three-row size.
    ''' DocumentosComChave removes the same amount from its own box, so the first page keeps its
    ''' overall height.
    ''' </summary>
    Private fValorRedQuadroNFE As Double
    ''' <summary>
    ''' Font size for the observation texts. A value of 0 from settings becomes 6, and only the
    ''' value 8 switches those sections to their alternate characters-per-line settings.
    ''' </summary>
    Private fObservacoesFonte As Single


#Region "PDF CTe"

    ''' <summary>
    ''' Keeps the commander used for setting lookups and the connection used for database queries;
    ''' nothing is drawn until Processar is called.
    ''' </summary>
    Sub New(ByVal byCommander As CentralDranolix.Net.Commander, ByVal byDb As CentralDranolix.Net.Connection)
        fCommander = byCommander
        fDb = byDb
    End Sub

    ''' <summary>
    ''' Renders the whole CT-e into byArquivo. byXML is the CT-e, byXMLProt holds authorization
    ''' rows, byPastaLogo is a fallback logo file path, byMeiaFolha turns on the scaled two-copy
    ''' landscape layout, and byStatusCancelar of 3 or 4 prints CANCELADO in place of the barcode.
    ''' The section writers must run in the order used below, because each starts from the fY the
    ''' previous one left.
    ''' </summary>
    Public Sub Processar(ByVal byArquivo As String, ByVal byCaminhoSchema As String, ByVal byXML As String, ByVal byXMLProt As String, ByVal byPastaLogo As String, ByVal byFilial As Integer, ByVal byMeiaFolha As Boolean, ByVal byStatusCancelar As Integer)

        Dim lRecordset, lRecordsetLogo As New CentralDranolix.Net.Recordset
        Dim vSQL As String
        vSQL = ""

        'Seta nome do arquivo e XML
        fFilial = byFilial
        fArquivo = byArquivo
        fCaminhoSchema = byCaminhoSchema
        fXml = byXML
        fXmlProt = byXMLProt

        'Obtem a versao do xml
        fDS.Reset()
        ' Schema-less read, used only to learn the version and the Id; tables absent from the XML
        ' do not exist in the DataSet at this point.
        fDS.ReadXml(System.Xml.XmlReader.Create(New System.IO.StringReader(fXml)))
        ' Version comes from the first infCTe row. It also selects the XSD loaded further down and
        ' is printed in the footer; an empty value skips that schema reload.
        fVersao = fDS.Tables("infCTe").Rows(0)("Versao")

        'Obtem a chave
        fChave = System.Text.RegularExpressions.Regex.Replace(fDS.Tables("infCTe").Rows(0)("ID"), "[^a-zA-Z0-9]", "").Substring(3)

        ' Stub model and position come from installation-wide settings rather than branch
        ' settings. They decide which stub is drawn, where, and which documents budget is set
        ' further down.
        fCanhotoModelo = fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEImpressaoCanhotoModelo", fDb), "**")

        fCanhotoParteInferior = fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEImpressaoCanhotoParteInferior", fDb), "**")

        fExibirRaio = False
        ' Only stub model 1 can show the image, so the database lookups run only then. The CASE
        ' maps the stored Tomador code to a party column: 0 the sender, 1 and 2 the
        ' redespacho/consignatário column, 3 the recipient, anything else TomadorOutros.
        If fCanhotoModelo = 1 Then
            vSQL = "SELECT CASE ConhecimentoE.Tomador WHEN 0 THEN ConhecimentoE.Remetente WHEN 1 THEN ConhecimentoE.RedespachoConsignatario WHEN 2 THEN ConhecimentoE.RedespachoConsignatario WHEN 3 THEN ConhecimentoE.Destinatario ELSE ConhecimentoE.TomadorOutros END AS Tomador"
            vSQL = vSQL & " FROM MovimentoCTE"
            vSQL = vSQL & " INNER JOIN ConhecimentoE ON MovimentoCTE.Controle = ConhecimentoE.Controle"
            vSQL = vSQL & " WHERE MovimentoCTE.Chave = '" & fChave & "'"
            lRecordset.Open(vSQL, fDb, True, 0, 10, 0, "")
            If Not lRecordset.EOF Then
                ' The same recordset is reopened with the customer query, so the Tomador value is
                ' read while building this statement, before the reopen. No customer row, or a
                ' zero flag, leaves the image off.
                vSQL = "SELECT BloquearVenda FROM Forcli WHERE Codigo = " & lRecordset.Fields("Tomador")
                lRecordset.Open(vSQL, fDb, True, 0, 10, 0, "")
                If Not lRecordset.EOF Then
                    If lRecordset.Fields("BloquearVenda") <> 0 Then
                        fExibirRaio = True
                    End If
                End If
            End If
        End If

        'Seta o tamanho da página
        fMeiaFolha = byMeiaFolha
        ' Half-sheet: landscape A4 of 842 by 595 with all drawing shrunk to 71 percent. fY starts
        ' at 842 unscaled, which lands at about 597.8 after scaling, the top of the 595-point
        ' page. Full page: portrait 595 by 842 with scale 1.
        If fMeiaFolha Then
            fPercMeiaFolha = 0.71
            fAltura = iTextSharp.text.PageSize.A4.Width
            fLargura = iTextSharp.text.PageSize.A4.Height
            fY = fLargura
        Else
            fPercMeiaFolha = 1
            fAltura = iTextSharp.text.PageSize.A4.Height
            fLargura = iTextSharp.text.PageSize.A4.Width
            fY = fAltura
        End If

        fMargemPadraoEsquerda = 9
        ' Documents budget per stub model. Model 1's stub is much taller than model 0's (about 166
        ' against 76 points at the top), so less height is left for the list. Any other model
        ' leaves the previous value in place.
        Select Case fCanhotoModelo
            Case 0
                fTamanhoDocumentoPadrao = 305
            Case 1
                fTamanhoDocumentoPadrao = 210
        End Select
        fX = fMargemPadraoEsquerda
        fXMeiaFolha = fAltura + fMargemPadraoEsquerda
        fpaginas = 1

        ' The font setting is read through ValNull; a zero result falls back to size 6.
        fObservacoesFonte = fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEImpressaoFonteObsercacoes", fDb), "**")
        If fObservacoesFonte = 0 Then fObservacoesFonte = 6

        'Seta variaveis de código de barra e QRCode
        Dim vQRCode As New MessagingToolkit.Barcode.BarcodeEncoder
        ' One encoder is configured twice: here for the key barcode at 308 by 60, then again below
        ' for the QR code.
        vQRCode.CharacterSet = "UTF-8"
        vQRCode.ErrorCorrectionLevel = MessagingToolkit.Barcode.QRCode.Decoder.ErrorCorrectionLevel.M
        vQRCode.ForeColor = System.Drawing.Color.Black
        vQRCode.BackColor = System.Drawing.Color.White
        vQRCode.QuietZone = 1
        vQRCode.Width = 308
        vQRCode.Height = 60
        vQRCode.MarginSize = 0

        ' An all-digit key is encoded with format code 33 and any other key with format code 31.
        ' Canhoto2 makes the same choice for its own barcode.
        If IsNumeric(fChave) Then
            fBarra = vQRCode.Encode(CType(33, MessagingToolkit.Barcode.BarcodeFormat), fChave)
        Else
            fBarra = vQRCode.Encode(CType(31, MessagingToolkit.Barcode.BarcodeFormat), fChave)
        End If

        'QRCode
        fQRCode = Nothing
        ' The Try also covers infCTeSupl being absent from the schema-less DataSet: Tables then
        ' returns Nothing, the access throws, and the QR code stays Nothing.
        Try

            If fDS.Tables("infCTeSupl").Rows.Count > 0 Then

                'Seta variaveis de código de barra e QRCode
                vQRCode.CharacterSet = "UTF-8"
                vQRCode.ErrorCorrectionLevel = MessagingToolkit.Barcode.QRCode.Decoder.ErrorCorrectionLevel.L
                vQRCode.ForeColor = System.Drawing.Color.Black
                vQRCode.BackColor = System.Drawing.Color.White
                vQRCode.QuietZone = 1
                vQRCode.Width = 90
                vQRCode.Height = 90
                vQRCode.MarginSize = 0
                ' QR content is the qrCodCTe text of the first infCTeSupl row, encoded at 90 by 90
                ' with format code 1 and low error correction.
                fQRCode = vQRCode.Encode(CType(1, MessagingToolkit.Barcode.BarcodeFormat), fDS.Tables("infCTeSupl").Rows(0)("qrCodCTe"))

            End If

        Catch ex As Exception
        End Try

        'Obtem log e email da filial
        If byFilial > 0 Then

            ' The branch query supplies a Base64 logo and the e-mail printed under the emitter. A
            ' stored logo takes priority over the file at byPastaLogo, which is used only when it
            ' exists.
            vSQL = "SELECT NFeLogotipoBase64, Email FROM CRP0001..Filial WHERE Codigo = " & byFilial
            lRecordsetLogo.Open(vSQL, fDb, True, 0, 10, 0, "")

            If fCommander.ValNull(lRecordsetLogo.Fields("NFeLogotipoBase64"), "") <> "" Then
                Dim vMemoryStream As New System.IO.MemoryStream(Convert.FromBase64String(lRecordsetLogo.Fields("NFeLogotipoBase64")))
                Dim vImagem As System.Drawing.Image
                vImagem = System.Drawing.Image.FromStream(vMemoryStream)
                fLogo = vImagem
            ElseIf System.IO.File.Exists(byPastaLogo) Then
                fLogo = System.Drawing.Image.FromFile(byPastaLogo)
            End If

        Else
            ' A non-positive branch skips the query and makes the setting keys read in Remetente
            ' use branch 1.
            fFilial = 1
        End If

        ' The e-mail is read only when the branch query returned a row; otherwise fEmailEmitente
        ' keeps its previous value.
        If Not lRecordsetLogo.EOF Then
            fEmailEmitente = fCommander.ValNull(lRecordsetLogo.Fields("Email"), "")
        End If


        'Obtem o xml aplicado a versao
        If fVersao <> "" Then
            fDS = Nothing
            fDS = New DataSet
            ' The XSD is picked by version as cte_v, the version and .xsd inside fCaminhoSchema.
            ' Loading the schema first creates every table and column it declares, so later code
            ' can test Rows.Count on tables the XML leaves out instead of failing on a missing
            ' table.
            fDS.ReadXmlSchema(fCaminhoSchema & "\cte_v" & fVersao & ".xsd")
            fDS.ReadXml(System.Xml.XmlReader.Create(New System.IO.StringReader(fXml)))
        End If

        'Define o protocolo de autorização
        Try

            ' fDSProt is never reset, so rows read by earlier calls on this instance remain. Only
            ' rows whose chCTe equals the key are used, and the last one wins if several match.
            ' Any failure leaves the protocol box empty.
            fProtocolo = "" : fdhProtocolo = ""
            fDSProt.ReadXml(System.Xml.XmlReader.Create(New System.IO.StringReader(fXmlProt)))
            For I As Integer = 0 To fDSProt.Tables("infProt").Rows.Count - 1
                If fDSProt.Tables("infProt").Rows(I)("chCTe") = fChave Then
                    fProtocolo = fDSProt.Tables("infProt").Rows(I)("nProt")
                    fdhProtocolo = Format(CDate(fDSProt.Tables("infProt").Rows(I)("dhRecbto")), "dd/MM/yyyy") & " " & Format(CDate(fDSProt.Tables("infProt").Rows(I)("dhRecbto")), "HH:mm:ss")
                End If
            Next

        Catch ex As Exception
        End Try

        'Fecha o arquivo para impressão
        If fs IsNot Nothing Then
            ' Closes a stream left open by a previous call on this instance before the field is
            ' reused.
            fs.Close()
        End If
        ' The first pass goes to a temporary file because the total page count is only known after
        ' the document is closed.
        fs = New System.IO.FileStream(fArquivo & ".tmp", System.IO.FileMode.Create)

        'Seta o documento
        fPDF = New iTextSharp.text.Document(New iTextSharp.text.Rectangle(fLargura, fAltura), 0, 0, 0, 0)
        ' Zero margins: every section places content at absolute coordinates on the writer's
        ' DirectContent rather than through the document flow.
        fPDFWriter = iTextSharp.text.pdf.PdfWriter.GetInstance(fPDF, fs)
        fPDF.Open()

        'Recebe o tamanho padrão do documento
        fTamanhoDocumento = fTamanhoDocumentoPadrao
        ' Budget, printed count and overflow flag are reset for each copy, so the second
        ' half-sheet copy lists exactly the same documents as the first.
        fQuantidadeDocumentosImpressos = 0
        fPaginaAdicionalTexto = False

        ' With the stub at the bottom, the top gets only a 10-point gap and FimPagina draws the
        ' stub after the last section.
        If fCanhotoParteInferior = 0 Then
            Canhoto()
        Else
            fY = fY - 10
        End If
        ' Section order fixes the vertical layout: header, participants, cargo and values,
        ' documents, observations, road-modal data, additional data.
        Remetente(byStatusCancelar)
        Participantes()
        DadosCarga()
        DocumentosComChave()
        Observacoes()
        InformacoesModalRodoviario()
        DadosAdicionais()

        ' FimPagina is called only for the first page's copies, so a bottom stub and the footer
        ' appear on page 1 only.
        FimPagina()

        'Copia o conhecimeto
        If fMeiaFolha Then

            ' Second copy: the same sequence, restarting at the top with fX moved to the right
            ' half.
            fY = fLargura
            fX = fXMeiaFolha

            'Recebe o tamanho padrão do documento
            fTamanhoDocumento = fTamanhoDocumentoPadrao
            fQuantidadeDocumentosImpressos = 0
            fPaginaAdicionalTexto = False

            If fCanhotoParteInferior = 0 Then
                Canhoto()
            Else
                fY = fY - 10
            End If
            Remetente(byStatusCancelar)
            Participantes()
            DadosCarga()
            DocumentosComChave()
            Observacoes()
            InformacoesModalRodoviario()
            DadosAdicionais()

            FimPagina()

        End If

        ' Count reached on page 1, kept so the second copy on the overflow page can restart from
        ' the same document.
        Dim vQuantidadeDocumentosImpressos As Integer = fQuantidadeDocumentosImpressos

        ' An extra page is added when documents were cut off; the total counts every infNF, infNFe
        ' and infOutros row. Example: 40 references with 30 listed on page 1 leave 10 for the new
        ' page. At most one extra page is ever added.
        If fQuantidadeDocumentosImpressos < fDS.Tables("infNF").Rows.Count + fDS.Tables("infNFe").Rows.Count + fDS.Tables("infOutros").Rows.Count Then

            fPDF.NewPage()
            If byMeiaFolha Then
                fY = fLargura
            Else
                fY = fAltura
            End If
            fX = fMargemPadraoEsquerda
            ' fpaginas becoming 2 lifts the first-page limits, so the remaining documents and
            ' texts print without a budget check.
            fpaginas += 1

            If fCanhotoParteInferior = 0 Then
                ' Canhoto(False) advances fY by the stub's height without drawing, keeping the
                ' header at the same height as on page 1 so the page-number position saved in
                ' fYFolhas still fits this page.
                Canhoto(False)
            Else
                fY = fY - 10
            End If
            Remetente(byStatusCancelar)
            ' Participants and cargo are not repeated here, so the budget is simply restored to
            ' its default; the budget is not enforced once fpaginas is above 1.
            fTamanhoDocumento = fTamanhoDocumentoPadrao
            DocumentosComChave()
            Observacoes()
            DadosAdicionais()

            If fMeiaFolha Then

                fY = fLargura
                fX = fXMeiaFolha

                'Recebe o tamanho padrão do documento
                fTamanhoDocumento = fTamanhoDocumentoPadrao

                ' Restores the count from before the left copy listed its continuation, so the
                ' right copy lists the same documents.
                fQuantidadeDocumentosImpressos = vQuantidadeDocumentosImpressos

                If fCanhotoParteInferior = 0 Then
                    Canhoto(False)
                Else
                    fY = fY - 10
                End If
                Remetente(byStatusCancelar)
                DocumentosComChave()
                Observacoes()
                DadosAdicionais()

            End If

        ElseIf fPaginaAdicionalTexto Then

            ' Text-only overflow: every document fit, but observation or additional text was cut.
            ' The new page repeats the header and calls only the two text sections, which draw on
            ' later pages only when their text exceeds the first-page limit.
            fPDF.NewPage()
            If byMeiaFolha Then
                fY = fLargura
            Else
                fY = fAltura
            End If
            fX = fMargemPadraoEsquerda
            fpaginas += 1

            If fCanhotoParteInferior = 0 Then
                Canhoto(False)
            Else
                fY = fY - 10
            End If
            Remetente(byStatusCancelar)
            Observacoes()
            DadosAdicionais()

            If fMeiaFolha Then

                fY = fLargura
                fX = fXMeiaFolha

                If fCanhotoParteInferior = 0 Then
                    Canhoto(False)
                Else
                    fY = fY - 10
                End If
                Remetente(byStatusCancelar)
                Observacoes()
                DadosAdicionais()

            End If

        End If

        ' Closing the document flushes the first pass; the stream is closed too so the reader
        ' below can open the temporary file.
        fPDF.Close()
        fs.Close()

        'Adiciona total de paginas e paginação
        Dim vPdfReader As New iTextSharp.text.pdf.PdfReader(fArquivo & ".tmp")
        ' Second pass: the stamper copies every page into the final path and writes "page/total"
        ' over each one, e.g. "1/2" and "2/2" when an overflow page exists.
        Using fs As New System.IO.FileStream(fArquivo, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            Using tStamper As iTextSharp.text.pdf.PdfStamper = New iTextSharp.text.pdf.PdfStamper(vPdfReader, fs)
                For i As Integer = 1 To vPdfReader.NumberOfPages
                    Dim fonte As iTextSharp.text.Font
                    ' The stamper bypasses PDFTexto, so half-sheet scaling is applied by hand:
                    ' font 8 × 0.71 = 5.68, and the second copy's box is found by adding fAltura
                    ' (595), the same offset fXMeiaFolha uses. Example: fXFolhas 461.5 gives x ≈
                    ' 327.7 for the left copy and ≈ 750.1 for the right.
                    If fMeiaFolha Then
                        fonte = iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA, 8 * fPercMeiaFolha, iTextSharp.text.Font.BOLD)
                        iTextSharp.text.pdf.ColumnText.ShowTextAligned(tStamper.GetOverContent(i), iTextSharp.text.Element.ALIGN_CENTER, New iTextSharp.text.Phrase(String.Format("{0}/{1}", i, vPdfReader.NumberOfPages), fonte), fXFolhas * fPercMeiaFolha, fYFolhas * fPercMeiaFolha, 0)
                        iTextSharp.text.pdf.ColumnText.ShowTextAligned(tStamper.GetOverContent(i), iTextSharp.text.Element.ALIGN_CENTER, New iTextSharp.text.Phrase(String.Format("{0}/{1}", i, vPdfReader.NumberOfPages), fonte), (fXFolhas + fAltura) * fPercMeiaFolha, fYFolhas * fPercMeiaFolha, 0)
                    Else
                        fonte = iTextSharp.text.FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.Font.BOLD)
                        iTextSharp.text.pdf.ColumnText.ShowTextAligned(tStamper.GetOverContent(i), iTextSharp.text.Element.ALIGN_CENTER, New iTextSharp.text.Phrase(String.Format("{0}/{1}", i, vPdfReader.NumberOfPages), fonte), fXFolhas, fYFolhas, 0)
                    End If
                Next
            End Using
        End Using
        vPdfReader.Close()
        ' The temporary file is deleted only after the reader has been closed, since the reader
        ' keeps it open while the stamper works.
        If IO.File.Exists(fArquivo & ".tmp") Then
            IO.File.Delete(fArquivo & ".tmp")
        End If

    End Sub

    ''' <summary>
    ''' Closes the document and the temporary stream. Each close is in its own Try, so the stream is
    ''' still closed when closing the document throws, and neither error reaches the caller.
    ''' </summary>
    Public Sub Dispose()
        Try

            fPDF.Close()

        Catch ex As Exception
            'Do nothing
        End Try

        Try

            If fs IsNot Nothing Then
                fs.Close()
            End If

        Catch ex As Exception
            'Do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches to the stub for the configured model. byImprime False still moves fY by the
    ''' stub's full height without drawing anything, which later pages use to keep the header
    ''' aligned with page 1.
    ''' </summary>
    Private Sub Canhoto(Optional byImprime As Boolean = True)
        Select Case fCanhotoModelo
            Case 0
                Canhoto1(byImprime)
            Case 1
                Canhoto2(byImprime)
        End Select
    End Sub

    ''' <summary>
    ''' Draws the 76-point stub for model 0: a 10-point declaration strip under a 10-point gap, name
    ''' and ID boxes stacked at the left, then signature, start/end date-time and number/series
    ''' boxes to their right, and a dashed cut line. Every fY step happens whether or not byImprime
    ''' is set.
    ''' </summary>
    Private Sub Canhoto1(Optional byImprime As Boolean = True)
        Dim vTexto As String

        'ATENÇÃO: NAO ALTERAR QUANTIDADE DE LINHAS ABAIXO POIS COM ESSA VAR fY O CTE FICA FORA DO TAMANHO DO PAPEL A4
        fY = fY - 20
        If byImprime Then
            PDFRetangulo(fX + 10, fY, 558, 10)
            PDFTexto(fX + 12 + 279, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "DECLARO QUE RECEBI OS VOLUMES DESTE CONHECIMENTO EM PERFEITO ESTADO PELO QUE DOU POR CUMPRIDO O PRESENTE CONTRATO DE TRANSPORTE")
        End If

        fY -= 23
        If byImprime Then
            PDFRetangulo(fX + 10, fY, 168, 23)
            PDFTexto(fX + 12, fY + 18, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "NOME")
        End If

        fY -= 23
        If byImprime Then
            PDFRetangulo(fX + 10, fY, 168, 23)
            PDFTexto(fX + 12, fY + 18, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CPF\RG")
        End If

        ' The following three boxes share the bottom edge of the lower ID box and rise 46 points,
        ' the height of the two stacked 23-point boxes.
        fY = fY
        If byImprime Then
            PDFRetangulo(fX + 178, fY, 145, 46)
            PDFTexto(fX + 250.5, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "ASSINATURA/CARIMBO")
        End If

        fY = fY
        If byImprime Then
            PDFRetangulo(fX + 323, fY, 145, 46)
            PDFTexto(fX + 395.5, fY + 41, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "INÍCIO DA PRESTAÇÃO - DATA/HORA")
            PDFTexto(fX + 395.5, fY + 27, iTextSharp.text.FontFactory.HELVETICA, 10, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "___/___/______   ___:___")
            PDFTexto(fX + 395.5, fY + 18, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "TÉRMINO DA PRESTAÇÃO - DATA/HORA")
            PDFTexto(fX + 395.5, fY + 4, iTextSharp.text.FontFactory.HELVETICA, 10, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "___/___/______   ___:___")
        End If

        fY = fY
        If byImprime Then
            PDFRetangulo(fX + 468, fY, 100, 46)
            PDFTexto(fX + 518, fY + 39, iTextSharp.text.FontFactory.HELVETICA, 7, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "CT-E")
            PDFTexto(fX + 470, fY + 30, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "Nº DOCUMENTO")
            ' The CT-e number is grouped with thousands separators, e.g. 1234 prints as 1,234 or
            ' 1.234 depending on the culture.
            PDFTexto(fX + 518, fY + 22, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, Format(CDbl(fDS.Tables("ide").Rows(0)("nCT")), "###,###,##0"))
            PDFTexto(fX + 470, fY + 14, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "SÉRIE")
            PDFTexto(fX + 518, fY + 6, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, fDS.Tables("ide").Rows(0)("Serie"))
        End If

        ' Dashed cut line across the full 558-point width, 5 points below the boxes.
        fY = fY - 5
        If byImprime Then
            PDFLinha(fX + 10, fY, fX + 568, 0, True)
        End If

        fY = fY - 5

    End Sub

    ''' <summary>
    ''' Draws the larger stub for model 1: a key barcode, a 3 mm title strip and a 45 mm row with
    ''' fiscal-control text and observations on the left (75 mm wide) and declaration, parties,
    ''' payer and signature fields on the right. A dashed cut line goes below the stub at the top or
    ''' above it at the bottom. Height is about 166 points at the top and 156 at the bottom, and
    ''' byImprime False keeps every fY step.
    ''' </summary>
    Private Sub Canhoto2(Optional byImprime As Boolean = True)
        Dim vAltura As Single
        Dim vLargura As Single
        Dim vTexto As String = ""
        Dim vX As Single

        If byImprime Then

            Dim vImagem As System.Drawing.Image
            Dim vQRCode As New MessagingToolkit.Barcode.BarcodeEncoder

            ' MillimetersToPoints gives about 311.8 by 85 points for the barcode, which is then
            ' placed at 70 percent scale.
            vQRCode.Width = iTextSharp.text.Utilities.MillimetersToPoints(110)
            vQRCode.Height = iTextSharp.text.Utilities.MillimetersToPoints(30)
            vQRCode.MarginSize = 1

            If IsNumeric(fChave) Then
                vImagem = vQRCode.Encode(CType(33, MessagingToolkit.Barcode.BarcodeFormat), fChave)
            Else
                vImagem = vQRCode.Encode(CType(31, MessagingToolkit.Barcode.BarcodeFormat), fChave)
            End If
            ' The barcode's y depends on stub position: at the bottom the stub sits 10 points
            ' lower because of the cut-line gap drawn above it.
            If fCanhotoParteInferior = 1 Then
                PDFImagem(fX + 7, fY - 20 - iTextSharp.text.Utilities.MillimetersToPoints(3) - vQRCode.Height + 30, vImagem, 70)
            Else
                PDFImagem(fX + 7, fY - 10 - iTextSharp.text.Utilities.MillimetersToPoints(3) - vQRCode.Height + 30, vImagem, 70)
            End If

        End If

        If fCanhotoParteInferior = 1 Then
            fY = fY - 10
            If byImprime Then
                PDFLinha(fX + 10, fY, fX + 568, 0, True)
            End If
            fY = fY - 10
        Else
            fY = fY - 10
        End If

        'Seta a margem do lado esquerdo

        vX = fX

        '1a LINHA - CANHOTO COM VALOR E OBSERVAÇÕES

        'Cria a linha 1 titulo
        vAltura = iTextSharp.text.Utilities.MillimetersToPoints(3)

        ' 3 mm is about 8.5 points; the title strip spans the full 558-point width.
        fY = fY - vAltura
        If byImprime Then
            vLargura = 558
            PDFRetangulo(fX + 10, fY, vLargura, vAltura)
            PDFTexto(fX + 12 + 279, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "USO EXCLUSIVO DO EMISSOR DO CT-E")
        End If

        'LINHA 1 - Cria a linha 2
        vAltura = iTextSharp.text.Utilities.MillimetersToPoints(45)

        ' 45 mm is about 127.6 points of row height; the left box below is 75 mm, about 212.6
        ' points, wide.
        fY = fY - vAltura
        If byImprime Then
            vLargura = iTextSharp.text.Utilities.MillimetersToPoints(75)
            PDFRetangulo(fX + 10, fY, vLargura, vAltura)
            PDFTexto(fX + 10 + (vLargura / 2), fY + vAltura - 5, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "CONTROLE DO FISCO")
            ' The key is shown in groups of four starting at the fourth character of the Id:
            ' eleven groups, 44 characters.
            PDFTexto(fX + 10 + (vLargura / 2), fY + 77, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, Mid(fDS.Tables("infCTE").Rows(0)("Id"), 4, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 8, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 12, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 16, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 20, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 24, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 28, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 32, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 36, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 40, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 44, 4))

            ' Observations and every ObsCont text are joined with single spaces and laid out in a
            ' 64-point-high column; text beyond that height is not drawn.
            If fDS.Tables("compl").Rows.Count > 0 Then
                vTexto = Trim(fCommander.ValNull(fDS.Tables("compl").Rows(0)("xObs"), ""))
            End If
            For I As Integer = 0 To fDS.Tables("ObsCont").Rows.Count - 1
                If Trim(vTexto) <> "" Then vTexto = vTexto & " "
                vTexto = vTexto & fDS.Tables("ObsCont").Rows(I)("xTexto")
            Next
            vTexto = Trim(vTexto)

            PDFParagrafo(fX + 11, fY + 9, vLargura - 2, 64, 0, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, vTexto, 0.9, True)
            PDFTexto(fX + 10 + 3, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CT-e " & fDS.Tables("ide").Rows(0)("nCT") & "-" & fDS.Tables("ide").Rows(0)("serie"))
            PDFTexto(fX + 10 + (vLargura / 2), fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "dd/MM/yyyy HH:mm"))
            ' Dots in vRec are turned into commas before CDbl, so the value parses as intended
            ' only under a culture whose decimal separator is a comma; e.g. "150.50" becomes
            ' "150,50" and prints as 150,50.
            PDFTexto(fX + 10 + vLargura - 3, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.NORMAL, "R$ " & Format(CDbl(Replace(fDS.Tables("vPrest").Rows(0)("vRec"), ".", ",")), "###,###,##0.00"))
            ' fX is moved right by the left box's width so the right box can reuse the same
            ' offsets; it is restored from vX at the end of the block. The right box is 558 −
            ' 212.6 ≈ 345.4 points wide.
            fX += vLargura

            vLargura = 558 - vLargura

            PDFRetangulo(fX + 10, fY, vLargura, vAltura)
            PDFTexto(fX + 20, fY + vAltura - 11, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "DECLARO QUE RECEBI OS VOLUMES DESTE CONHECIMENTO EM PERFEITO ESTADO PELO QUE DOU POR CUMPRIDO O")
            PDFTexto(fX + 20, fY + vAltura - 17, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PRESENTE CONTRATO DE TRANSPORTE.")

            PDFTexto(fX + 10 + (vLargura / 2), fY + vAltura - 40, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "CHEGADA DATA: ____/____/________  HORA: ____:____")

            ' The image is positioned from its own pixel width and height, near the right edge of
            ' the right box.
            If fExibirRaio Then
                Dim I As System.Drawing.Image = My.Resources.Raio_50
                PDFImagem(fX + vLargura - I.Width + 20, fY + I.Height + 20, I, 70)
            End If

            PDFTexto(fX + 20, fY + vAltura - 57, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "Remetente: " & fCommander.ValNull(fDS.Tables("rem").Rows(0)("xNome"), ""))

            ' With no recipient row a single space is printed after the label.
            vTexto = " "
            If fDS.Tables("dest").Rows.Count > 0 Then
                vTexto = fDS.Tables("dest").Rows(0)("xNome")
            End If
            PDFTexto(fX + 20, fY + vAltura - 63, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "Destinatário: " & vTexto)

            ' The payer line uses toma4 when present. Otherwise the toma3 code picks whose name,
            ' city and state are shown: 0 sender, 1 expedidor, 2 recebedor, 3 recipient; any other
            ' code prints no payer line.
            If fDS.Tables("toma4").Rows.Count > 0 Then
                PDFParagrafo(fX + 20, fY + vAltura - 74, vLargura - 10, 20, 0, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAGADOR: " & fCommander.ValNull(fDS.Tables("toma4").Rows(0)("xNome"), "") & " - " & fCommander.ValNull(fDS.Tables("enderToma").Rows(0)("xMun"), "") & " / " & fCommander.ValNull(fDS.Tables("enderToma").Rows(0)("UF"), ""), 0.8, False)
            Else

                Select Case fCommander.ValNull(fDS.Tables("toma3").Rows(0)("toma"), "**")
                    Case 0
                        PDFParagrafo(fX + 20, fY + vAltura - 74, vLargura - 10, 20, 0, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAGADOR: " & fCommander.ValNull(fDS.Tables("rem").Rows(0)("xNome"), "") & " - " & fCommander.ValNull(fDS.Tables("enderReme").Rows(0)("xMun"), "") & " / " & fCommander.ValNull(fDS.Tables("enderReme").Rows(0)("UF"), ""), 0.8, False)
                    Case 1
                        PDFParagrafo(fX + 20, fY + vAltura - 74, vLargura - 10, 20, 0, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAGADOR: " & fCommander.ValNull(fDS.Tables("exped").Rows(0)("xNome"), "") & " - " & fCommander.ValNull(fDS.Tables("enderExped").Rows(0)("xMun"), "") & " / " & fCommander.ValNull(fDS.Tables("enderExped").Rows(0)("UF"), ""), 0.8, False)
                    Case 2
                        PDFParagrafo(fX + 20, fY + vAltura - 74, vLargura - 10, 20, 0, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAGADOR: " & fCommander.ValNull(fDS.Tables("receb").Rows(0)("xNome"), "") & " - " & fCommander.ValNull(fDS.Tables("enderReceb").Rows(0)("xMun"), "") & " / " & fCommander.ValNull(fDS.Tables("enderReceb").Rows(0)("UF"), ""), 0.8, False)
                    Case 3
                        PDFParagrafo(fX + 20, fY + vAltura - 74, vLargura - 10, 20, 0, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAGADOR: " & fCommander.ValNull(fDS.Tables("dest").Rows(0)("xNome"), "") & " - " & fCommander.ValNull(fDS.Tables("enderDest").Rows(0)("xMun"), "") & " / " & fCommander.ValNull(fDS.Tables("enderDest").Rows(0)("UF"), ""), 0.8, False)
                End Select

            End If

            ' Two dashed boxes split the right box in half: name and ID lines on the left,
            ' signature on the right, each vAltura − 75 ≈ 52.6 points tall.
            PDFRetangulo(fX + 12, fY + 2, (vLargura / 2) - 4, vAltura - 75, True)

            PDFLinha(fX + 15, fY + 35, fX + 4 + (vLargura / 2) - 2)
            PDFTexto(fX + 12 + ((vLargura / 2) / 2), fY + 29, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "NOME LEGÍVEL")

            PDFLinha(fX + 15, fY + 10, fX + 4 + (vLargura / 2) - 2)
            PDFTexto(fX + 12 + ((vLargura / 2) / 2), fY + 4, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "CPF/RG")

            PDFRetangulo(fX + 10 + (vLargura / 2), fY + 2, (vLargura / 2) - 2, vAltura - 75, True)
            PDFLinha(fX + 15 + (vLargura / 2), fY + 9, fX + 4 + (vLargura / 2) + (vLargura / 2) - 2)
            PDFTexto(fX + 10 + (vLargura / 2) + ((vLargura / 2) / 2), fY + 4, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "ASSINATURA/CARIMBO")

            ' Restores the copy's left origin for the sections that follow.
            fX = vX

        End If

        'FINAL DA 1a LINHA - CANHOTO COM VALOR E OBSERVAÇÕES

        If fCanhotoParteInferior = 0 Then
            fY = fY - 10
            If byImprime Then
                PDFLinha(fX + 10, fY, fX + 568, 0, True)
            End If
            fY = fY - 10
        End If

    End Sub

    ''' <summary>
    ''' Draws the header block: a 78-point row with logo and emitter data on the left and
    ''' identification boxes plus barcode or status word on the right, then three 18-point rows
    ''' (type and service, globalized indicator and authenticity note, CFOP and protocol), 132
    ''' points in all. Layout numbers come from per-branch settings in millimetres converted to
    ''' points. It also records where the page-number box sits for the stamping pass.
    ''' </summary>
    Private Sub Remetente(ByVal byStatusCancelar As Integer)
        Dim vTexto As String
        Dim vTexto2 As String

        Dim vYLogo As Single = 0
        Dim vXLogo As Single = 155
        Dim vYLinhas2 As Single = 0

        'Share // Importação
        Dim vShare As Byte

        'Critério
        Dim vSuperiorLogo As Double
        Dim vEsquerdaLogo As Double
        Dim vAlturaLogo As Double
        Dim vLarguraLogo As Double
        Dim vSuperiorEmitente As Double
        Dim vEsquerdaEmitente As Double
        Dim vAlturaEmitente As Double
        Dim vLarguraEmitente As Double
        Dim vNomeFilialEmitente As Single
        Dim vMostrarCPFCNPJFilialEmitente As Single
        Dim vQuebraNomeNFETamanhoPercentual As Byte
        Dim vMostrarNomeFantasia As Byte

        ' When this setting is 1, 9 points are added to the y of every emitter line so a CNPJ/IE
        ' line fits beneath them.
        If fCommander.ValNull(fCommander.BuscaEntradaPadrao("CTEImpressaoImprimirDocumentosEmitente", fDb), "**") = 1 Then
            vMostrarCPFCNPJFilialEmitente = 9
        Else
            vMostrarCPFCNPJFilialEmitente = 0
        End If

        'Regras quando ** vShare = 1 (Local do Logo // Posição Logo)
        '   Posicao logo 0 LOGO E EMITENTE ESQUERDA E DIREITA
        '   Posicao logo 1 LOGO ACIMA DO EMITENTE
        '   Indepentende Posição Logo, LOGO E EMITENTE DEPENDEM Superior, Esquerda, Altura e Largura

        vShare = fCommander.ValNull(fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "PosicaoLogo", fDb), "**")

        ' Each layout setting falls back to a default when empty and is converted from millimetres
        ' to points by 72/25.4 = 2.83464567; both "Superior" values are first reduced by 4 mm.
        ' Logo defaults: top 0.5 mm ≈ 1.4 pt, left 0.5 mm, height 16.51 mm ≈ 46.8 pt, width 84 mm
        ' ≈ 238.1 pt, which matches the 238-point emitter box.
        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "SuperiorLogo", fDb) = "" Then
            vSuperiorLogo = 4.5
        Else
            vSuperiorLogo = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "SuperiorLogo", fDb)
        End If
        vSuperiorLogo = vSuperiorLogo - 4
        vSuperiorLogo = vSuperiorLogo * 2.83464567

        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "EsquerdaLogo", fDb) = "" Then
            vEsquerdaLogo = 0.5
        Else
            vEsquerdaLogo = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "EsquerdaLogo", fDb)
        End If
        vEsquerdaLogo = vEsquerdaLogo * 2.83464567

        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "AlturaLogo", fDb) = "" Then
            vAlturaLogo = 16.51
        Else
            vAlturaLogo = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "AlturaLogo", fDb)
        End If
        vAlturaLogo = vAlturaLogo * 2.83464567

        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "LarguraLogo", fDb) = "" Then
            vLarguraLogo = 84
        Else
            vLarguraLogo = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "LarguraLogo", fDb)
        End If
        vLarguraLogo = (vLarguraLogo * 2.83464567)

        ' Emitter defaults: top 21.5 − 4 = 17.5 mm ≈ 49.6 pt, left 0.5 mm, height 9 mm ≈ 25.5 pt,
        ' width 84 mm ≈ 238.1 pt.
        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "SuperiorEmitente", fDb) = "" Then
            vSuperiorEmitente = 21.5
        Else
            vSuperiorEmitente = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "SuperiorEmitente", fDb)
        End If
        vSuperiorEmitente = vSuperiorEmitente - 4
        vSuperiorEmitente = vSuperiorEmitente * 2.83464567

        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "EsquerdaEmitente", fDb) = "" Then
            vEsquerdaEmitente = 0.5
        Else
            vEsquerdaEmitente = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "EsquerdaEmitente", fDb)
        End If
        vEsquerdaEmitente = vEsquerdaEmitente * 2.83464567

        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "AlturaEmitente", fDb) = "" Then
            vAlturaEmitente = 9
        Else
            vAlturaEmitente = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "AlturaEmitente", fDb)
        End If
        vAlturaEmitente = vAlturaEmitente * 2.83464567

        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "LarguraEmitente", fDb) = "" Then
            vLarguraEmitente = 84
        Else
            vLarguraEmitente = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "LarguraEmitente", fDb)
        End If
        vLarguraEmitente = (vLarguraEmitente * 2.83464567)

        ' Name font size defaults to 7; the address, phone, CNPJ and e-mail lines use one point
        ' less.
        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "FonteEmitente", fDb) = "" Then
            vNomeFilialEmitente = 7
        Else
            vNomeFilialEmitente = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "FonteEmitente", fDb)
        End If

        ' A value of 1 splits the emitter name over two lines through ProcuraBrancoTexto.
        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "Nome2Linhas", fDb) = "" Then
            vQuebraNomeNFETamanhoPercentual = 0
        Else
            vQuebraNomeNFETamanhoPercentual = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "Nome2Linhas", fDb)
        End If

        ' A value of 1 prefers the trade name xFant, falling back to xNOME when it is empty or the
        ' column is missing.
        If fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "ImprimirNomeFantasia", fDb) = "" Then
            vMostrarNomeFantasia = 0
        Else
            vMostrarNomeFantasia = fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "ImprimirNomeFantasia", fDb)
        End If

        '(0) PRIMEIRA LINHA EMITENTE E CONTROLE DO FISCO

        fY = fY - 78

        'Logo
        If System.Diagnostics.Debugger.IsLogging = False Then
            If fLogo IsNot Nothing Then

                vXLogo = vEsquerdaLogo
                ' Logo bottom offset so its top sits vSuperiorLogo below the row top; with
                ' defaults 78 − (46.8 + 1.4) ≈ 29.8.
                vYLogo = 78 - (vAlturaLogo + vSuperiorLogo)

                ' The logo's pixel width times 0.67 mirrors the 67 percent scale passed to
                ' PDFImagem. When narrower than the configured width, it is shifted right to
                ' centre it; e.g. 200 pixels give 134, and (238.1 − 1.4 − 134) / 2 ≈ 51.3 is
                ' added.
                If ((fLogo.Width / 100) * 67) < vLarguraLogo Then
                    vXLogo = vXLogo + (vLarguraLogo - vEsquerdaLogo - ((fLogo.Width / 100) * 67)) / 2
                End If

                ' Vertical centring only applies to position 1, where logo and emitter are
                ' stacked.
                If vShare = 1 And ((fLogo.Height / 100) * 67) < vAlturaLogo Then
                    vYLogo = vYLogo + (78 - ((fLogo.Height / 100) * 67)) / 2
                End If

                PDFImagem(fX + 10 + vXLogo, fY + vYLogo, fLogo, 67)

            End If
        End If

        'Linha 2 (sem share)
        If vShare = 0 Then
            ' Position 0 keeps the emitter lines at fixed offsets above the row bottom; otherwise
            ' they start from the emitter top and height settings, with defaults 78 − (25.5 +
            ' 49.6) ≈ 2.9.
            vYLinhas2 = 0
        Else
            vYLinhas2 = 78 - (vAlturaEmitente + vSuperiorEmitente)
        End If
        vXLogo = vEsquerdaEmitente
        ' vXLogo is reused as the emitter column's centre: 1.4 + 238.1 / 2 ≈ 120.5 with defaults,
        ' and every emitter line is centred on it.
        vXLogo = vXLogo + (vLarguraEmitente / 2)

        'Empresa
        vTexto = ""
        Try
            ' The Try absorbs a missing xFant column, leaving vTexto empty so the legal name is
            ' used.
            If vMostrarNomeFantasia = 1 Then vTexto = fDS.Tables("emit").Rows(0)("xFant")
        Catch ex As Exception
        End Try
        If vTexto = "" Then vTexto = fDS.Tables("emit").Rows(0)("xNOME")

        If vQuebraNomeNFETamanhoPercentual = 1 Then
            ' ProcuraBrancoTexto takes vTexto ByRef: it returns the upper line and leaves the rest
            ' in vTexto for the lower line. Example: "ALFA BETA CARGAS LTDA" (21 characters, half
            ' rounds to 10) splits at the space in position 10 into "ALFA BETA " and "CARGAS
            ' LTDA".
            vTexto2 = ProcuraBrancoTexto(vTexto, Len(vTexto) / 2)
            vTexto = vTexto
        Else
            vTexto2 = ""
            vTexto = vTexto
        End If

        Dim EmailEmitenteNFE As Integer
        ' A setting of 1 becomes a 9-point lift, like the CNPJ option, and the e-mail then prints
        ' on the lowest line.
        EmailEmitenteNFE = fCommander.ValNull(fCommander.BuscaEntradaPadrao(Format(fFilial, "###,###,###,###0000000") & "ExibirEmailEmitenteNFE", fDb), "**")
        If EmailEmitenteNFE = 1 Then EmailEmitenteNFE = 9

        ' Position 0 stack from top: optional second name line at +28, name at +20, street at +11,
        ' CEP/city/phone at +2, each raised by the CNPJ and e-mail lifts so those lines fit
        ' underneath.
        If vShare = 0 Then

            If vTexto2 <> "" Then PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 28 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, vTexto2)
            PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 20 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, vTexto)
            PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 11 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, fDS.Tables("enderemit").Rows(0)("xLGR") & ", " & fDS.Tables("enderemit").Rows(0)("NRO") & " - " & fDS.Tables("enderemit").Rows(0)("xbairro"))
            ' A 10-digit phone gets the 4+4 mask; any other length, including an empty one turned
            ' into 0, gets the 5+4 mask.
            If Len(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), "")) = 10 Then
                ' CEP is shown as 00.000-000, e.g. 12345678 prints as 12.345-678.
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, Format(CDbl(fDS.Tables("enderemit").Rows(0)("cep")), "00\.000\-000") & " - " & fDS.Tables("enderemit").Rows(0)("xmun") & " - " & fDS.Tables("enderemit").Rows(0)("UF") & " - Fone: " & Format(CDbl(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), 0)), "\(00\) 0000\-0000"))
            Else
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, Format(CDbl(fDS.Tables("enderemit").Rows(0)("cep")), "00\.000\-000") & " - " & fDS.Tables("enderemit").Rows(0)("xmun") & " - " & fDS.Tables("enderemit").Rows(0)("UF") & " - Fone: " & Format(CDbl(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), 0)), "\(00\) 00000\-0000"))
            End If

            If vMostrarCPFCNPJFilialEmitente > 0 Then
                vTexto = fDS.Tables("emit").Rows(0)("CNPJ")
                ' A 14-digit CNPJ is split into 2.3.3/4-2 groups, e.g. 11222333000144 becomes
                ' 11.222.333/0001-44.
                vTexto = String.Format("{0}.{1}.{2}/{3}-{4}", vTexto.Substring(0, 2), vTexto.Substring(2, 3), vTexto.Substring(5, 3), vTexto.Substring(8, 4), vTexto.Substring(12, 2))
                ' The CNPJ line sits at +2 plus only the e-mail lift, so it lands just above the
                ' e-mail line.
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "CNPJ: " & vTexto & " - IE: " & fDS.Tables("emit").Rows(0)("IE"))
                vTexto = ""
            End If


            If fEmailEmitente <> "" And EmailEmitenteNFE > 1 Then PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, fEmailEmitente)

        Else

            ' Stacked position: the block starts 17 points higher, less half the CNPJ lift when
            ' that line is shown, and prints city and phone on separate lines.
            If vMostrarCPFCNPJFilialEmitente = 0 Then
                vYLinhas2 = vYLinhas2 + 17
            Else
                vYLinhas2 = vYLinhas2 + 17 - (vMostrarCPFCNPJFilialEmitente / 2)
            End If

            If vTexto2 <> "" Then PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 37 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, vTexto2)
            PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 29 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, vTexto)

            PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 20 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, fDS.Tables("enderemit").Rows(0)("xLGR") & ", " & fDS.Tables("enderemit").Rows(0)("NRO") & " - " & fDS.Tables("enderemit").Rows(0)("xbairro"))
            PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 11 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, Format(CDbl(fDS.Tables("enderemit").Rows(0)("cep")), "00\.000\-000") & " - " & fDS.Tables("enderemit").Rows(0)("xmun") & " - " & fDS.Tables("enderemit").Rows(0)("UF"))
            ' An empty phone still prints the label alone.
            If fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), "") = "" Then
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "Fone: ")
            ElseIf Len(fDS.Tables("enderemit").Rows(0)("fone")) = 10 Then
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "Fone: " & Format(CDbl(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), 0)), "\(00\) 0000\-0000"))
            Else
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + vMostrarCPFCNPJFilialEmitente + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "Fone: " & Format(CDbl(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), 0)), "\(00\) 00000\-0000"))
            End If

            If vMostrarCPFCNPJFilialEmitente > 0 Then
                vTexto = fDS.Tables("emit").Rows(0)("CNPJ")
                vTexto = String.Format("{0}.{1}.{2}/{3}-{4}", vTexto.Substring(0, 2), vTexto.Substring(2, 3), vTexto.Substring(5, 3), vTexto.Substring(8, 4), vTexto.Substring(12, 2))
                PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2 + EmailEmitenteNFE, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "CNPJ: " & vTexto & " - IE: " & fDS.Tables("emit").Rows(0)("IE"))
                vTexto = ""
            End If
            If fEmailEmitente <> "" And EmailEmitenteNFE > 1 Then PDFTexto(fX + 10 + vXLogo, fY + vYLinhas2 + 2, iTextSharp.text.FontFactory.HELVETICA, vNomeFilialEmitente - 1, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, fEmailEmitente)

        End If


        'Dados do emitente (sem share)

        PDFRetangulo(fX + 10, fY, 238, 78)
        fY = fY

        ' tpAmb 1 shows the barcode, or CANCELADO when byStatusCancelar is 3 or 4. tpAmb 2 shows
        ' HOMOLOGAÇÃO only when the recipient name equals the fixed test text, compared
        ' case-insensitively. Anything else, a CT-e without a recipient too, prints ESPELHO.
        If fDS.Tables("ide").Rows(0)("tpAmb") = 1 Then
            If byStatusCancelar = 3 Or byStatusCancelar = 4 Then
                PDFTexto(fX + 248 + (219 / 2), fY + 5, iTextSharp.text.FontFactory.HELVETICA, 20, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "CANCELADO")
            Else
                ' The barcode is drawn at 70 percent with its bottom 9 points below the row's
                ' bottom edge.
                PDFImagem(fX + 248, fY - 9, fBarra, 70)
            End If
        ElseIf fDS.Tables("ide").Rows(0)("tpAmb") = 2 AndAlso fDS.Tables("dest").Rows.Count > 0 AndAlso fDS.Tables("dest").Rows(0)("xNOME") = "CT-E EMITIDO EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL" Then
            If byStatusCancelar = 3 Or byStatusCancelar = 4 Then
                PDFTexto(fX + 248 + (219 / 2), fY + 5, iTextSharp.text.FontFactory.HELVETICA, 20, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "CANCELADO")
            Else
                PDFTexto(fX + 248 + (219 / 2), fY + 5, iTextSharp.text.FontFactory.HELVETICA, 20, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "HOMOLOGAÇÃO")
            End If
        Else
            PDFTexto(fX + 248 + (219 / 2), fY + 5, iTextSharp.text.FontFactory.HELVETICA, 20, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "ESPELHO")
        End If

        ' Status box, 219 by 24, holding the barcode, CANCELADO, HOMOLOGAÇÃO or ESPELHO.
        PDFRetangulo(fX + 248, fY, 219, 24)
        ' The QR code goes to the right of the identification boxes, whose right edge is at 467,
        ' and only for tpAmb 1.
        If fQRCode IsNot Nothing And fDS.Tables("ide").Rows(0)("tpAmb") = 1 Then
            PDFImagem(fX + 475, fY - 30, fQRCode, 100)
        End If

        'Primeiro quadro
        fY = fY
        ' Top line of the right side, 29 points tall and starting 49 points above the row bottom:
        ' title, modal and the FL box that later receives the page number.
        PDFRetangulo(fX + 248, fY + 49, 120, 29)
        PDFTexto(fX + 248 + 60, fY + 49 + 20, iTextSharp.text.FontFactory.HELVETICA, 7, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "DACTE")
        PDFTexto(fX + 248 + 60, fY + 49 + 12, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "Documento Auxiliar do Conhecimento")
        PDFTexto(fX + 248 + 60, fY + 49 + 4, iTextSharp.text.FontFactory.HELVETICA, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "de Transporte Eletrônico")

        PDFRetangulo(fX + 368, fY + 49, 70, 29)
        PDFTexto(fX + 368 + 35, fY + 72, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "MODAL")
        PDFTexto(fX + 368 + 35, fY + 72 - 14, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "RODOVIÁRIO")

        PDFRetangulo(fX + 438, fY + 49, 29, 29)
        PDFTexto(fX + 438 + 2, fY + 72, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "FL")

        ' Saves the FL box centre without fX: 9 + 438 + 14.5 = 461.5 across and 58 points above
        ' the row bottom. Using the margin instead of fX lets the stamping pass derive the second
        ' copy by adding fAltura.
        fYFolhas = fY + 72 - 14
        fXFolhas = fMargemPadraoEsquerda + 438 + 14.5

        ' Middle line of the right side, 25 points tall: model, series, number, issue date and
        ' time.
        PDFRetangulo(fX + 248, fY + 24, 22, 25)
        PDFTexto(fX + 248 + 2, fY + 49 - 6, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "MODELO")
        PDFTexto(fX + 248 + 12, fY + 39 - 9, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, fDS.Tables("ide").Rows(0)("mod"))
        PDFRetangulo(fX + 270, fY + 24, 20, 25)
        PDFTexto(fX + 270 + 2, fY + 49 - 7, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "SÉRIE")
        PDFTexto(fX + 270 + 11, fY + 39 - 9, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, fDS.Tables("ide").Rows(0)("serie"))
        PDFRetangulo(fX + 290, fY + 24, 40, 25)
        PDFTexto(fX + 290 + 2, fY + 49 - 6, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "NÚMERO")
        PDFTexto(fX + 290 + 20, fY + 39 - 9, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, fDS.Tables("ide").Rows(0)("nCT"))
        PDFRetangulo(fX + 330, fY + 24, 57, 25)
        PDFTexto(fX + 330 + 2, fY + 49 - 6, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "DATA E HORA DE EMISSÃO")
        PDFTexto(fX + 330 + 30, fY + 39 - 5, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "dd/MM/yyyy"))
        PDFTexto(fX + 330 + 30, fY + 39 - 13, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "HH:mm"))

        'Segundo quadro (sem parâmetro)
        fY = fY
        PDFRetangulo(fX + 387, fY + 24, 80, 25)
        PDFTexto(fX + 387 + 2, fY + 49 - 6, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "INSC. SUFRAMA DESTINATÁRIO")

        vTexto = " "
        If fDS.Tables("dest").Rows.Count > 0 Then
            vTexto = fCommander.ValNull(fDS.Tables("dest").Rows(0)("ISUF"), "")
        End If
        PDFTexto(fX + 387 + (80 / 2), fY + 39 - 9, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, vTexto)

        'FINAL DO CANHOTO E PRIMEIRA LINHA

        'Terceiro quadro
        Select Case fDS.Tables("ide").Rows(0)("tpCTe")
            Case 0
                vTexto = "NORMAL"
            Case 1
                vTexto = "COMPLEMENTO DE VALORES"
            Case 2
                vTexto = "ANULAÇÃO"
            Case 3
                vTexto = "SUBSTITUTO"
            ' Codes outside 0 to 3 print as their raw value.
            Case Else
                vTexto = fDS.Tables("ide").Rows(0)("tpCTe")
        End Select

        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 121, 18)
        PDFTexto(fX + 12, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "TIPO DO CT-E")
        PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto)

        'Quarto quadro
        Select Case fDS.Tables("ide").Rows(0)("tpServ")
            Case 0
                vTexto = "NORMAL"
            Case 1
                vTexto = "SUBCONTRATAÇÃO"
            Case 2
                vTexto = "REDESPACHO"
            Case 3
                vTexto = "REDESP. INTERMEDIÁRIO"
            Case 4
                vTexto = "SERV. VINC. MULTIMODAL"
            Case Else
                vTexto = fDS.Tables("ide").Rows(0)("tpServ")
        End Select

        fY = fY
        PDFRetangulo(fX + 131, fY, 117, 18)
        PDFTexto(fX + 133, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "TIPO DO SERVIÇO")
        PDFTexto(fX + 133, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto)

        'Quinto quadro
        fY = fY
        PDFRetangulo(fX + 248, fY, 219, 18)
        PDFTexto(fX + 250, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CHAVE DE ACESSO")

        vTexto = " "
        If fDS.Tables("dest").Rows.Count > 0 Then
            vTexto = fDS.Tables("dest").Rows(0)("xNome")
        End If
        ' The key text is hidden only for tpAmb 2 when the recipient is not the fixed test name;
        ' with no recipient vTexto is a space, so it is hidden then as well.
        If Not (fDS.Tables("ide").Rows(0)("tpAmb") = 2 And vTexto <> "CT-E EMITIDO EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL") Then
            PDFTexto(fX + 248 + (219 / 2), fY + 3, iTextSharp.text.FontFactory.HELVETICA, 7, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, Mid(fDS.Tables("infCTE").Rows(0)("Id"), 4, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 8, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 12, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 16, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 20, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 24, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 28, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 32, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 36, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 40, 4) & " " & Mid(fDS.Tables("infCTE").Rows(0)("Id"), 44, 4))
        End If

        'FINAL DO PRIMEIRO E SEGUNDO QUADRO
        'FINAL DA SEGUNDA LINHA

        'SEGUNDA LINHA

        'Primeiro quadro
        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 121, 18)
        PDFTexto(fX + 12, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "INDICADOR DO CT-E GLOBALIZADO")
        PDFRetangulo(fX + 35, fY + 2, 7, 8)
        PDFTexto(fX + 35 + 9, fY + 2 + 1, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "SIM")
        PDFRetangulo(fX + 35 + 48, fY + 2, 7, 8)
        PDFTexto(fX + 35 + 57, fY + 2 + 1, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "NÃO")

        ' indGlobalizado 1 marks SIM; anything else, including a missing value, marks NÃO.
        If fCommander.ValNull(fDS.Tables("ide").Rows(0)("indGlobalizado"), "**") = 1 Then
            PDFTexto(fX + 35 + 1, fY + 2 + 1, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "X")
        Else
            PDFTexto(fX + 35 + 49, fY + 2 + 1, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "X")
        End If

        'Segundo quadro
        fY = fY
        PDFRetangulo(fX + 131, fY, 117, 18)
        PDFTexto(fX + 133, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "INFORMAÇÕES DO CT-E GLOBALIZADO")

        'Terceiro quadro
        fY = fY
        PDFRetangulo(fX + 248, fY, 219, 18)

        PDFTexto(fX + 248 + (219 / 2), fY + 10, iTextSharp.text.FontFactory.HELVETICA, 7, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "Consulta de autenticidade no portal nacional do CT-e, no site da")
        PDFTexto(fX + 248 + (219 / 2), fY + 3, iTextSharp.text.FontFactory.HELVETICA, 7, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "Sefaz Autorizadora, ou em http://www.cte.fazenda.gov.br/portal")


        'FINAL DA SEGUNDA LINHA

        'TERCEIRA LINHA

        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 238, 18)
        PDFTexto(fX + 12, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CÓDIGO FISCAL DE OPERAÇÕES E PRESTAÇÕES - NATUREZA DA OPERAÇÃO")
        ' CFOP and nature of operation are joined and cut to 50 characters to stay inside the
        ' 238-point box.
        PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Left(fCommander.ValNull(fDS.Tables("ide").Rows(0)("CFOP"), "") & " - " & fCommander.ValNull(fDS.Tables("ide").Rows(0)("natOp"), ""), 50))
        fY = fY
        PDFRetangulo(fX + 248, fY, 219, 18)
        PDFTexto(fX + 248 + 2, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PROTOCOLO DE AUTORIZAÇÃO DE USO")
        ' Shows an empty box when no protocol matched the key.
        PDFTexto(fX + 248 + (219 / 2), fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, fProtocolo & "   " & fdhProtocolo)

        'FINAL DA TERCEIRA LINHA

    End Sub

    ''' <summary>
    ''' Draws the start/end locality row and the party blocks, then reduces the documents budget by
    ''' the height added beyond the fixed rows. The service taker comes from toma4 when present,
    ''' otherwise from the party named by the toma3 code.
    ''' </summary>
    Private Sub Participantes()
        Dim vTag As String = ""
        Dim vTagEndereco As String = ""

        ' Picks the table pair used for the taker; a toma3 code outside 0 to 3, or neither table
        ' having a row, leaves both names empty.
        If fDS.Tables("toma4").Rows.Count > 0 Then
            vTag = "toma4"
            vTagEndereco = "enderToma"
        ElseIf fDS.Tables("toma3").Rows.Count > 0 Then

            Select Case fCommander.ValNull(fDS.Tables("toma3").Rows(0)("toma"), "**")
                Case 0
                    vTag = "rem"
                    vTagEndereco = "enderReme"
                Case 1
                    vTag = "exped"
                    vTagEndereco = "enderExped"
                Case 2
                    vTag = "receb"
                    vTagEndereco = "enderReceb"
                Case 3
                    vTag = "dest"
                    vTagEndereco = "enderDest"
            End Select

        End If

        'NOVA LINHA

        'Primeiro quadro
        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 279, 18)
        PDFTexto(fX + 12, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "INÍCIO DA PRESTAÇÃO")
        PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables("ide").Rows(0)("UFIni"), "") & " - " & fCommander.ValNull(fDS.Tables("ide").Rows(0)("xMunIni"), ""))

        'Segundo quadro
        fY = fY
        PDFRetangulo(fX + 289, fY, 279, 18)
        PDFTexto(fX + 291, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "TÉRMINO DA PRESTAÇÃO")
        PDFTexto(fX + 291, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables("ide").Rows(0)("UFFim"), "") & " - " & fCommander.ValNull(fDS.Tables("ide").Rows(0)("xMunFim"), ""))

        ' Sender and recipient always share one 50-point row as left and right halves of 279
        ' points; ParticipanteMeio draws at the current fY, so the caller lowers fY first.
        fY = fY - 50
        ParticipanteMeio("REMETENTE", "rem", "enderReme")
        fX += 279
        ParticipanteMeio("DESTINATÁRIO", "dest", "enderDest")
        fX -= 279

        ' Both expedidor and recebedor: another 50-point row plus a 26-point taker row, budget
        ' −76. Only one: it goes left with the taker right in a 50-point row, −50. Neither: only
        ' the 26-point taker row, −26.
        If fDS.Tables("exped").Rows.Count > 0 And fDS.Tables("receb").Rows.Count > 0 Then
            fY = fY - 50
            ParticipanteMeio("EXPEDIDOR", "exped", "enderExped")
            fX += 279
            ParticipanteMeio("RECEBEDOR", "receb", "enderReceb")
            fX -= 279
            ' ParticipanteInteiro lowers fY by its own 26 points.
            ParticipanteInteiro("TOMADOR DO SERVIÇO", vTag, vTagEndereco)
            fTamanhoDocumento -= 76
        ElseIf fDS.Tables("exped").Rows.Count > 0 Or fDS.Tables("receb").Rows.Count > 0 Then
            fY = fY - 50
            If fDS.Tables("exped").Rows.Count > 0 Then
                ParticipanteMeio("EXPEDIDOR", "exped", "enderExped")
            Else
                ParticipanteMeio("RECEBEDOR", "receb", "enderReceb")
            End If
            fX += 279
            ParticipanteMeio("TOMADOR", vTag, vTagEndereco)
            fX -= 279
            fTamanhoDocumento -= 50
        Else
            ParticipanteInteiro("TOMADOR DO SERVIÇO", vTag, vTagEndereco)
            fTamanhoDocumento -= 26
        End If

    End Sub

    ''' <summary>
    ''' Draws one 279 by 50 party box with its bottom at the current fY, using byTag for name,
    ''' CNPJ/CPF, IE and phone and byTagEndereco for address, city, CEP, UF and country. Missing
    ''' rows leave the value fields blank while the labels are still drawn.
    ''' </summary>
    Private Sub ParticipanteMeio(ByVal byDescricao As String, ByVal byTag As String, ByVal byTagEndereco As String)

        Dim vTexto As String

        'PRIMEIRO LINHA

        PDFRetangulo(fX + 10, fY, 279, 50)
        PDFTexto(fX + 12, fY + 50 - 7, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, Trim(byDescricao) & ":")
        ' The recipient name gets a single space when there is no row and starts 5 points further
        ' right than the other names.
        If byTag = "dest" Then
            vTexto = " "
            If fDS.Tables(byTag).Rows.Count > 0 Then
                vTexto = fDS.Tables(byTag).Rows(0)("xNome")
            End If
            PDFParagrafo(fX + 45, fY + 50 - 8, 279 - 35, 8, 0, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto, 0.9, True)
        Else
            If fDS.Tables(byTag).Rows.Count > 0 Then
                PDFParagrafo(fX + 40, fY + 50 - 8, 279 - 30, 8, 0, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTag).Rows(0)("xNome"), ""), 0.9, True)
            End If
        End If

        If fDS.Tables(byTagEndereco).Rows.Count > 0 Then

            ' Address is built as street, number, optional complement and district, e.g. "Rua A,
            ' 10 - Sala 2 - Centro".
            vTexto = fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xLgr"), "") & ", " & fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("nro"), "")
            If Trim(fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xCpl"), "")) <> "" Then vTexto = vTexto & " - " & fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xCpl"), "")
            vTexto = vTexto & " - " & fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xBairro"), "")

        Else
            vTexto = ""
        End If

        PDFTexto(fX + 12, fY + 50 - 15, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "ENDEREÇO:")
        ' A 16-point-high paragraph at 0.9 × 8 = 7.2-point leading holds two address lines;
        ' anything longer is not drawn.
        PDFParagrafo(fX + 40, fY + 50 - 25, 279 - 30, 16, 0, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto, 0.9, True)

        PDFTexto(fX + 12, fY + 50 - 31, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "MUNICÍPIO:")
        If fDS.Tables(byTagEndereco).Rows.Count > 0 Then PDFTexto(fX + 40, fY + 50 - 32, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xMun"), ""))

        PDFTexto(fX + 213, fY + 50 - 31, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CEP:")
        ' CEP is shown as 00000-000, e.g. 12345678 prints as 12345-678.
        If fDS.Tables(byTagEndereco).Rows.Count > 0 Then PDFTexto(fX + 225, fY + 50 - 32, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("CEP"), "**")), "00000\-000"))

        If fDS.Tables(byTag).Rows.Count > 0 Then

            ' CNPJ takes precedence over CPF; a missing CPF prints as 000.000.000-00.
            If fCommander.ValNull(fDS.Tables(byTag).Rows(0)("CNPJ"), "") <> "" Then
                PDFTexto(fX + 12, fY + 50 - 39, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CNPJ:")
                vTexto = fDS.Tables(byTag).Rows(0)("CNPJ")
                vTexto = String.Format("{0}.{1}.{2}/{3}-{4}", vTexto.Substring(0, 2), vTexto.Substring(2, 3), vTexto.Substring(5, 3), vTexto.Substring(8, 4), vTexto.Substring(12, 2))
                PDFTexto(fX + 40, fY + 50 - 40, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto)
                vTexto = ""
            Else
                PDFTexto(fX + 12, fY + 50 - 39, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CPF:")
                PDFTexto(fX + 40, fY + 50 - 40, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
            End If
        Else
            PDFTexto(fX + 12, fY + 50 - 39, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CNPJ/CPF:")
        End If

        PDFTexto(fX + 190, fY + 50 - 39, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "IE:")
        If fDS.Tables(byTag).Rows.Count > 0 Then PDFTexto(fX + 198, fY + 50 - 40, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTag).Rows(0)("IE"), ""))

        PDFTexto(fX + 12, fY + 50 - 47, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "UF:")
        If fDS.Tables(byTagEndereco).Rows.Count > 0 Then PDFTexto(fX + 40, fY + 50 - 48, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("UF"), ""))

        PDFTexto(fX + 90, fY + 50 - 47, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAÍS:")
        If fDS.Tables(byTagEndereco).Rows.Count > 0 Then PDFTexto(fX + 103, fY + 50 - 48, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xPais"), ""))

        PDFTexto(fX + 210, fY + 50 - 47, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "FONE:")
        If fDS.Tables(byTag).Rows.Count > 0 Then
            ' Same phone rule as the emitter: 10 digits get the 4+4 mask, anything else the 5+4
            ' mask.
            If Len(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("Fone"), "")) = 10 Then
                PDFTexto(fX + 210 + 15, fY + 50 - 48, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("Fone"), 0)), "(00) 0000-0000"))
            Else
                PDFTexto(fX + 210 + 15, fY + 50 - 48, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("Fone"), 0)), "(00) 00000-0000"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws a full-width 558 by 26 box for one party after moving fY down 26. It reads row 0 of
    ''' both tables without checking, so both must have a row.
    ''' </summary>
    Private Sub ParticipanteInteiro(ByVal byDescricao As String, ByVal byTag As String, ByVal byTagEndereco As String)

        Dim vTexto As String

        'NOVA LINHA

        fY = fY - 26
        PDFRetangulo(fX + 10, fY, 558, 26)
        PDFTexto(fX + 12, fY + 26 - 7, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, byDescricao & ":")
        ' Name is cut to 47 characters and, below, the address to 110, since this box uses
        ' single-line text instead of a paragraph.
        PDFTexto(fX + 62, fY + 26 - 8, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Left(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("xNome"), ""), 47))
        PDFTexto(fX + 291, fY + 26 - 7, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "MUNICÍPIO:")
        PDFTexto(fX + 315, fY + 26 - 8, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xMun"), ""))
        PDFTexto(fX + 492, fY + 26 - 7, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CEP:")
        PDFTexto(fX + 504, fY + 26 - 8, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("CEP"), "**")), "00000\-000"))

        vTexto = fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xLgr"), "") & ", " & fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("nro"), "")
        If Trim(fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xCpl"), "")) <> "" Then vTexto = vTexto & " - " & fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xCpl"), "")
        vTexto = vTexto & " - " & fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xBairro"), "")

        PDFTexto(fX + 12, fY + 11, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "ENDEREÇO:")
        PDFTexto(fX + 40, fY + 10, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Left(vTexto, 110))

        If fCommander.ValNull(fDS.Tables(byTag).Rows(0)("CNPJ"), "") <> "" Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CNPJ:")
            vTexto = fDS.Tables(byTag).Rows(0)("CNPJ")
            vTexto = String.Format("{0}.{1}.{2}/{3}-{4}", vTexto.Substring(0, 2), vTexto.Substring(2, 3), vTexto.Substring(5, 3), vTexto.Substring(8, 4), vTexto.Substring(12, 2))
            PDFTexto(fX + 40, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto)
            vTexto = ""
        Else
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CPF:")
            PDFTexto(fX + 40, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
        End If

        PDFTexto(fX + 190, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "IE:")
        PDFTexto(fX + 190 + 8, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTag).Rows(0)("IE"), ""))
        PDFTexto(fX + 291, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "UF:")
        PDFTexto(fX + 291 + 9, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("UF"), ""))
        PDFTexto(fX + 369, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PAÍS:")
        PDFTexto(fX + 369 + 13, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables(byTagEndereco).Rows(0)("xPais"), ""))
        PDFTexto(fX + 489, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "FONE:")
        If Len(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("Fone"), "")) = 10 Then
            PDFTexto(fX + 489 + 15, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("Fone"), 0)), "(00) 0000-0000"))
        Else
            PDFTexto(fX + 489 + 15, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables(byTag).Rows(0)("Fone"), 0)), "(00) 00000-0000"))
        End If

    End Sub

    ''' <summary>
    ''' Draws the cargo row, the quantity row, the value-components grid with its totals, and the
    ''' tax row. Quantities from infQ are summed by unit and measure type; the grid grows when there
    ''' are more than nine components, and that growth is stored in fValorRedQuadroNFE for
    ''' DocumentosComChave.
    ''' </summary>
    Private Sub DadosCarga()

        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 186, 18)
        PDFTexto(fX + 12, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PRODUTO PREDOMINANTE")
        If fDS.Tables("infCarga").Rows.Count > 0 Then PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Left(Trim(fCommander.ValNull(fDS.Tables("infCarga").Rows(0)("proPred"), "")), 31))
        fY = fY
        PDFRetangulo(fX + 196, fY, 186, 18)
        PDFTexto(fX + 198, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "OUTRAS CARACTERÍSTICAS DA CARGA")
        If fDS.Tables("infCarga").Rows.Count > 0 Then PDFTexto(fX + 198, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables("infCarga").Rows(0)("xOutCat"), ""))
        fY = fY
        PDFRetangulo(fX + 382, fY, 186, 18)
        PDFTexto(fX + 384, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "VALOR TOTAL DA CARGA")
        ' Same comma conversion as the amount in Canhoto2: the XML's dot decimal becomes a comma
        ' before CDbl.
        If fDS.Tables("infCarga").Rows.Count > 0 Then PDFTexto(fX + 382 + 184, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("infCarga").Rows(0)("vCarga"), ".", ",")), "###,###,##0.00"))

        Dim vPesoBrutoKG As Double = 0
        Dim vPesoBaseCalculoKG As Double = 0
        Dim vPesoAferido As Double = 0
        Dim vPesoCubagem As Double = 0
        Dim vQuantidadeVolumes As Double = 0

        Dim I As Integer
        ' Units: "00" cubage, "01" kilograms, "02" tonnes multiplied by 1000 into kilograms, "03"
        ' volume count; other units and unmatched measure types are ignored. Example: "01" PESO
        ' BRUTO 150.5 plus "02" PESO BRUTO 1.2 gives 1,350.50 kg.
        For I = 0 To fDS.Tables("infQ").Rows.Count - 1

            If fDS.Tables("infQ").Rows(I)("cUnid") = "00" Then

                'DECIMO - OBTER O PESO EM M3
                vPesoCubagem = vPesoCubagem + CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ","))

            End If

            If fDS.Tables("infQ").Rows(I)("cUnid") = "01" Then

                'DECIMO QUARTO A DECIMO NONO - OBTER O PESO EM KG DE PESO BRUTO, PESO BASE DE CALCULO E PESO AFERIDO
                Select Case UCase(fDS.Tables("infQ").Rows(I)("tpMed"))

                    Case "BASE DE CÁLCULO"
                        vPesoBaseCalculoKG = vPesoBaseCalculoKG + CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ","))

                    Case "PESO AFERIDO"
                        vPesoAferido = vPesoAferido + CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ","))

                    Case "PESO BRUTO"
                        vPesoBrutoKG = vPesoBrutoKG + CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ","))

                End Select

            End If

            If fDS.Tables("infQ").Rows(I)("cUnid") = "02" Then

                'VIGÉSIMO SEGUNDO - OBTER PARA UNIDADE EM TONELADA
                Select Case UCase(fDS.Tables("infQ").Rows(I)("tpMed"))

                    Case "BASE DE CÁLCULO"
                        vPesoBaseCalculoKG = vPesoBaseCalculoKG + (CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ",")) * 1000)

                    Case "PESO AFERIDO"
                        vPesoAferido = vPesoAferido + (CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ",")) * 1000)

                    Case "PESO BRUTO"
                        vPesoBrutoKG = vPesoBrutoKG + (CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ",")) * 1000)

                End Select

            End If

            If fDS.Tables("infQ").Rows(I)("cUnid") = "03" Then

                'VIGÉSIMO TERCEIRO - OBTER QUANTIDADE DE VOLUMES
                vQuantidadeVolumes = vQuantidadeVolumes + CDbl(Replace(fDS.Tables("infQ").Rows(I)("qCarga"), ".", ","))

            End If

        Next

        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 18, 18)
        PDFTexto(fX + 14, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "QTD")
        PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CARGA")

        fY = fY
        PDFRetangulo(fX + 28, fY, 108, 18)
        PDFTexto(fX + 30, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PESO BRUTO (KG)")
        ' A zero total leaves its box empty instead of printing 0,00.
        If vPesoBrutoKG > 0 Then PDFTexto(fX + 132, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(vPesoBrutoKG, "###,###,##0.00"))
        fY = fY
        PDFRetangulo(fX + 28 + 108, fY, 108, 18)
        PDFTexto(fX + 30 + 108, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PESO BASE CÁLCULO (KG)")
        If vPesoBaseCalculoKG > 0 Then PDFTexto(fX + 134 + 108, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(vPesoBaseCalculoKG, "###,###,##0.00"))
        fY = fY
        PDFRetangulo(fX + 28 + 216, fY, 108, 18)
        PDFTexto(fX + 30 + 216, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "PESO AFERIDO (KG)")
        If vPesoAferido > 0 Then PDFTexto(fX + 134 + 216, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(vPesoAferido, "###,###,##0.00"))

        fY = fY
        PDFRetangulo(fX + 28 + 324, fY, 108, 18)
        PDFTexto(fX + 30 + 324, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CUBAGEM (M³)")
        If vPesoCubagem > 0 Then PDFTexto(fX + 134 + 324, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(vPesoCubagem, "###,###,##0.00"))

        fY = fY
        PDFRetangulo(fX + 28 + 432, fY, 108, 18)
        PDFTexto(fX + 30 + 432, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "QUANTIDADE DE VOLUMES (UND)")
        If vQuantidadeVolumes > 0 Then PDFTexto(fX + 134 + 432, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(vQuantidadeVolumes, "###,###,##0.00"))

        fY = fY - 9
        PDFRetangulo(fX + 10, fY, 558, 9)
        PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "COMPONENTES DO VALOR DA PRESTAÇÃO DE SERVIÇO")

        '30 DE ALTURA (POR LINHA) E DE LARGURA 292 (2 COLS) E 187.2 (3 COLS)
        'VARIÁVEL: X TAMANHO DO QUADRADO VALOR, Y TOTAL DE LINHAS
        'REGRA: 1 DE 3 ACIMA || 2 DE 20 ALTURA
        Dim vYTamanho As Double = 38
        ' Rows per column: 3, or the ceiling of count / 3 once there are more than nine
        ' components. Example: 11 components give 4 rows, with items 0–3 in column one, 4–7 in
        ' column two and 8–10 in column three.
        Dim vColunasTotal As Integer = 3
        Dim vYLinhas As Integer = 3
        If fDS.Tables("Comp").Rows.Count > 9 Then vYLinhas = CInt(Math.Ceiling(fDS.Tables("Comp").Rows.Count / 3))

        ' The grid section is 38 points tall: column labels at +33, first component at +23, each
        ' further component 10 points lower.
        fY = fY - 38
        fYAnterior = fY
        PDFTexto(fX + 12, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "NOME")
        PDFTexto(fX + 12 + 144.8, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.NORMAL, "VALOR")
        PDFTexto(fX + 12 + 148.8, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "NOME")
        PDFTexto(fX + 12 + 293.6, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.NORMAL, "VALOR")
        PDFTexto(fX + 12 + 297.6, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "NOME")
        PDFTexto(fX + 12 + 442.4, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.NORMAL, "VALOR")

        Dim vColuna As Integer = 0
        Dim vLoopX As Double = 12 + fX
        Dim vLoopX2 As Double = 144.8 + 12 + fX
        Dim vLoopY As Double = (fY + 30 - 7)
        Dim vLoopY2 As Double

        For I = 0 To fDS.Tables("Comp").Rows.Count - 1

            ' On a column switch vLoopY2 keeps the y the finished column stopped at; with 4 rows
            ' that is fY + 23 − 40 = fY − 17.
            If vColuna >= vYLinhas Then
                vLoopY2 = vLoopY
                vLoopX = vLoopX + 148.8
                vLoopX2 = vLoopX2 + 148.8
                vLoopY = (fY + 30 - 7)
                vColuna = 0
            End If

            PDFTexto(vLoopX, vLoopY, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fDS.Tables("Comp").Rows(I)("xNome"))
            PDFTexto(vLoopX2, vLoopY, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("Comp").Rows(I)("vComp"), ".", ",")), "###,###,##0.00"))

            vLoopY = vLoopY - 10
            vColuna = vColuna + 1

        Next

        ' Over nine components the boxes start at vLoopY2 with height 38 + (fY − vLoopY2); with 4
        ' rows that is 38 + 17 = 55, keeping the same top as the three-row box. Otherwise vLoopY2
        ' is set to fY and the boxes are 38 tall.
        If fDS.Tables("Comp").Rows.Count > 9 Then
            vYTamanho += fYAnterior - vLoopY2
            PDFRetangulo(fX + 10, vLoopY2, 148.8, vYTamanho)
            PDFRetangulo(fX + 10 + 148.8, vLoopY2, 148.8, vYTamanho)
            PDFRetangulo(fX + 10 + 148.8 + 148.8, vLoopY2, 148.8, vYTamanho)
        Else
            PDFRetangulo(fX + 10, fY, 148.8, vYTamanho)
            PDFRetangulo(fX + 10 + 148.8, fY, 148.8, vYTamanho)
            PDFRetangulo(fX + 10 + 148.8 + 148.8, fY, 148.8, vYTamanho)
            vLoopY2 = fY
        End If

        fY = fY
        ' The two totals are stacked in the right column, each half the grid height: total service
        ' value above, amount to receive below.
        PDFRetangulo(fX + 456.4, vLoopY2 + (vYTamanho / 2), 111.6, (vYTamanho / 2))
        PDFTexto(fX + 456.4 + 2, fY + 30 + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "VALOR TOTAL DA PRESTAÇÃO DO SERVIÇO")
        PDFTexto(fX + 566, fY + 30 - 7, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("vPrest").Rows(0)("vTPrest"), ".", ",")), "###,###,##0.00"))

        PDFRetangulo(fX + 456.4, vLoopY2, 111.6, (vYTamanho / 2))
        PDFTexto(fX + 456.4 + 2, vLoopY2 + (vYTamanho / 2) - 5, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "VALOR A RECEBER")
        PDFTexto(fX + 566, vLoopY2 + (vYTamanho / 2) - 15, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("vPrest").Rows(0)("vRec"), ".", ",")), "###,###,##0.00"))

        ' Growth of the grid: 0 for nine or fewer components, 17 in the four-row example; fY moves
        ' down by the same amount.
        fValorRedQuadroNFE = (fYAnterior - vLoopY2)

        fY = fY - fValorRedQuadroNFE

        fY = fY - 9
        PDFRetangulo(fX + 10, fY, 558, 9)
        PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "INFORMAÇÕES RELATIVAS AO IMPOSTO")

        ' Tax row: each ICMS group present writes its label and values into this one 18-point row,
        ' with values right-aligned 2 points inside each 70-point box.
        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 279, 18)
        PDFTexto(fX + 12, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CLASSIFICAÇÃO TRIBUTÁRIA DO SERVIÇO")
        PDFRetangulo(fX + 289, fY, 70, 18)
        PDFTexto(fX + 289 + 2, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "BASE DE CALCULO")
        PDFRetangulo(fX + 289 + 70, fY, 70, 18)
        PDFTexto(fX + 289 + 70 + 2, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "ALÍQUOTA ICMS")
        PDFRetangulo(fX + 289 + 70 + 70, fY, 70, 18)
        PDFTexto(fX + 289 + 70 + 70 + 2, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "VALOR DO ICMS")
        PDFRetangulo(fX + 289 + 70 + 70 + 70, fY, 69, 18)
        PDFTexto(fX + 289 + 70 + 70 + 70 + 2, fY + 14 - 1, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "% RED.BC.CALC.")

        'TRIBUTAÇÃO NORMAL ICMS
        If fDS.Tables("ICMS00").Rows.Count > 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "00 - TRIBUTAÇÃO NORMAL ICMS")
            PDFTexto(fX + 289 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS00").Rows(0)("vBC"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS00").Rows(0)("pICMS"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS00").Rows(0)("vICMS"), ".", ",")), "###,###,##0.00"))
        End If

        'TRIBUTAÇÃO COM BC REDUZIDA DO ICMS
        If fDS.Tables("ICMS20").Rows.Count > 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "20 - TRIBUTAÇÃO COM BC REDUZIDA DO ICMS")
            PDFTexto(fX + 289 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS20").Rows(0)("vBC"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS20").Rows(0)("pICMS"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS20").Rows(0)("vICMS"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 + 69 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS20").Rows(0)("pRedBC"), ".", ",")), "###,###,##0.00"))
        End If

        If fDS.Tables("ICMS45").Rows.Count > 0 Then

            ' CST 40, 41 and 51 only print a label; no base, rate or value is shown for them.
            If fDS.Tables("ICMS45").Rows(0)("CST") = 40 Then
                PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "40 - ICMS ISENÇÃO")
            End If

            If fDS.Tables("ICMS45").Rows(0)("CST") = 41 Then
                PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "41 - ICMS NÃO TRIBUTADA")
            End If

            If fDS.Tables("ICMS45").Rows(0)("CST") = 51 Then
                PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "51 - ICMS DIFERIDO")
            End If

        End If

        'ICMS COBRADO POR SUBSITUIÇÃO TRIBUTÁRIA
        If fDS.Tables("ICMS60").Rows.Count > 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "60 - ICMS COBRADO POR SUBSITUIÇÃO TRIBUTÁRIA")
            PDFTexto(fX + 289 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS60").Rows(0)("vBCSTRet"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS60").Rows(0)("pICMSSTRet"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS60").Rows(0)("vICMSSTRet"), ".", ",")), "###,###,##0.00"))
        End If

        'ICMS OUTROS
        If fDS.Tables("ICMS90").Rows.Count > 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "90 - ICMS OUTROS")
            PDFTexto(fX + 289 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS90").Rows(0)("vBC"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS90").Rows(0)("pICMS"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMS90").Rows(0)("vICMS"), ".", ",")), "###,###,##0.00"))
            ' pRedBC may be absent from ICMS90, so it goes through ValNull before the conversion.
            PDFTexto(fX + 289 + 70 + 70 + 70 + 69 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fCommander.ValNull(fDS.Tables("ICMS90").Rows(0)("pRedBC"), "**"), ".", ",")), "###,###,##0.00"))
        End If

        'ICMS Simples Nacional
        If fDS.Tables("ICMSSN").Rows.Count > 0 Then
            ' Simples Nacional prints only its label.
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "90 - ICMS SIMPLES NACIONAL")

        End If

        'ICMS OUTROS
        If fDS.Tables("ICMSOutraUF").Rows.Count > 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "90 - ICMS OUTRA UF")
            PDFTexto(fX + 289 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMSOutraUF").Rows(0)("vBCOutraUF"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMSOutraUF").Rows(0)("pICMSOutraUF"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("ICMSOutraUF").Rows(0)("vICMSOutraUF"), ".", ",")), "###,###,##0.00"))
            PDFTexto(fX + 289 + 70 + 70 + 70 + 69 - 2, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fCommander.ValNull(fDS.Tables("ICMSOutraUF").Rows(0)("pRedBCOutraUF"), "**"), ".", ",")), "###,###,##0.00"))
        End If

    End Sub

    Private Sub Documentos()
        Dim vTexto As String
        Dim vContador As Integer = 0
        Dim vContadorTotal As Integer = 0

        fY = fY - 9
        PDFRetangulo(fX + 10, fY, 558, 9)
        If fDS.Tables("ide").Rows(0)("tpCTe") = 0 Then
            PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "DOCUMENTOS ORIGINÁRIOS")

        Else
            PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "DETALHAMENTO DO CT-E COMPLEMENTADO")
        End If
        fYAnterior = fY

        fY = fY - 8
        If fDS.Tables("ide").Rows(0)("tpCTe") = 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "TP DOC.")
            PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CNPJ/CPF EMITENTE")
            PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "SÉRIE/Nº DOCUMENTO")

            PDFTexto(fX + 12 + 279, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "TP DOC.")
            PDFTexto(fX + 65 + 279, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CNPJ/CPF EMITENTE")
            PDFTexto(fX + 145 + 279, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "SÉRIE/Nº DOCUMENTO")
        Else
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CHAVE DO CT-E COMPLEMENTADO")
            PDFTexto(fX + 501, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "VALOR COMPLEMENTADO")
        End If

        Dim vCNPJ As String
        For I As Integer = 0 To fDS.Tables("infNF").Rows.Count - 1
            vContadorTotal = vContadorTotal + 1

            If vContadorTotal > fQuantidadeDocumentosImpressos Then

                If (fQuantidadeDocumentosImpressos + 1) Mod 2 <> 0 Then
                    If fTamanhoDocumento < (fYAnterior - fY) + 9 And fpaginas = 1 Then
                        PDFTexto(fX + 566, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                        Exit For
                    Else
                        fY = fY - 9
                    End If
                Else
                    fX += 279
                End If

                fQuantidadeDocumentosImpressos = fQuantidadeDocumentosImpressos + 1

                PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "NF")
                If fCommander.ValNull(fDS.Tables("rem").Rows(0)("CNPJ"), "") <> "" Then
                    vCNPJ = fDS.Tables("rem").Rows(0)("CNPJ")
                    vCNPJ = String.Format("{0}.{1}.{2}/{3}-{4}", vCNPJ.Substring(0, 2), vCNPJ.Substring(2, 3), vCNPJ.Substring(5, 3), vCNPJ.Substring(8, 4), vCNPJ.Substring(12, 2))
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vCNPJ)
                    vCNPJ = ""
                Else
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables("rem").Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
                End If
                PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fDS.Tables("infNF").Rows(I)("serie") & "/" & fDS.Tables("infNF").Rows(I)("nDoc"))

                If fQuantidadeDocumentosImpressos Mod 2 = 0 Then
                    fX -= 279
                End If
            End If

        Next

        For I As Integer = 0 To fDS.Tables("infNFe").Rows.Count - 1
            vContadorTotal = vContadorTotal + 1

            If vContadorTotal > fQuantidadeDocumentosImpressos Then

                If (fQuantidadeDocumentosImpressos + 1) Mod 2 <> 0 Then
                    If fTamanhoDocumento < (fYAnterior - fY) + 9 And fpaginas = 1 Then
                        PDFTexto(fX + 566, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                        Exit For
                    Else
                        fY = fY - 9
                    End If
                Else
                    fX += 279
                End If

                fQuantidadeDocumentosImpressos = fQuantidadeDocumentosImpressos + 1

                PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "NF-E")
                If fCommander.ValNull(fDS.Tables("rem").Rows(0)("CNPJ"), "") <> "" Then
                    vCNPJ = fDS.Tables("rem").Rows(0)("CNPJ")
                    vCNPJ = String.Format("{0}.{1}.{2}/{3}-{4}", vCNPJ.Substring(0, 2), vCNPJ.Substring(2, 3), vCNPJ.Substring(5, 3), vCNPJ.Substring(8, 4), vCNPJ.Substring(12, 2))
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vCNPJ)
                    vCNPJ = ""
                Else
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables("rem").Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
                End If
                PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, CInt(Mid(fDS.Tables("infNFe").Rows(I)("chave"), 23, 3)) & "/" & CInt(Mid(fDS.Tables("infNFe").Rows(I)("chave"), 26, 9)))

                If fQuantidadeDocumentosImpressos Mod 2 = 0 Then
                    fX -= 279
                End If
            End If

        Next

        For I As Integer = 0 To fDS.Tables("infOutros").Rows.Count - 1

            vContadorTotal = vContadorTotal + 1

            If vContadorTotal > fQuantidadeDocumentosImpressos Then

                If (fQuantidadeDocumentosImpressos + 1) Mod 2 <> 0 Then
                    If fTamanhoDocumento < (fYAnterior - fY) + 9 And fpaginas = 1 Then
                        PDFTexto(fX + 566, fY + 2, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                        Exit For
                    Else
                        fY = fY - 9
                    End If
                Else
                    fX += 279
                End If

                fQuantidadeDocumentosImpressos = fQuantidadeDocumentosImpressos + 1

                vTexto = ""
                Select Case fDS.Tables("infOutros").Rows(I)("tpDoc")
                    Case "00"
                        vTexto = "DECLARAÇÃO"
                    Case "10"
                        vTexto = "DUTOVIÁRIO"
                    Case "59"
                        vTexto = "CF-E SAT"
                    Case "65"
                        vTexto = "NFC-E"
                    Case "99"
                        vTexto = "OUTROS"
                End Select

                PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto)
                If fCommander.ValNull(fDS.Tables("rem").Rows(0)("CNPJ"), "") <> "" Then
                    vCNPJ = fDS.Tables("rem").Rows(0)("CNPJ")
                    vCNPJ = String.Format("{0}.{1}.{2}/{3}-{4}", vCNPJ.Substring(0, 2), vCNPJ.Substring(2, 3), vCNPJ.Substring(5, 3), vCNPJ.Substring(8, 4), vCNPJ.Substring(12, 2))
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vCNPJ)
                    vCNPJ = ""
                Else
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables("rem").Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
                End If
                Try
                    PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fDS.Tables("infOutros").Rows(I)("nDoc"))
                Catch ex As Exception
                End Try

                If fQuantidadeDocumentosImpressos Mod 2 = 0 Then
                    fX -= 279
                End If
            End If

        Next

        'Faz a impressão do total de documentos impressos
        If fpaginas = 1 Then

            fTamanhoDocumento = fTamanhoDocumento - (fYAnterior - fY)
            If fTamanhoDocumento > 0 Then
                fY = fY - fTamanhoDocumento
            End If
        End If

        'Desenha os retângulos
        PDFRetangulo(fX + 10, fY, 279, (fYAnterior - fY))
        PDFRetangulo(fX + 10 + 279, fY, 279, (fYAnterior - fY))

    End Sub

    ''' <summary>
    ''' Lists referenced documents one per 9-point row, full width, and sizes the box so page 1
    ''' keeps a fixed total height. Already-printed documents are skipped by counting every row
    ''' against fQuantidadeDocumentosImpressos; on page 1 listing stops with a continuation note
    ''' when the next row would exceed the budget.
    ''' </summary>
    Private Sub DocumentosComChave()

        Dim vTexto As String
        Dim vContador As Integer = 0
        Dim vContadorTotal As Integer = 0

        fY = fY - 9
        PDFRetangulo(fX + 10, fY, 558, 9)
        ' Complement CT-e (tpCTe 1) gets the complemented-CT-e heading and columns; every other
        ' type lists originating documents.
        If fDS.Tables("ide").Rows(0)("tpCTe") <> 1 Then
            PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "DOCUMENTOS ORIGINÁRIOS")

        Else
            PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "DETALHAMENTO DO CT-E COMPLEMENTADO")

        End If
        ' Top of the documents box; the header strip above it is not counted in the budget.
        fYAnterior = fY

        fY = fY - 8
        If fDS.Tables("ide").Rows(0)("tpCTe") <> 1 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "TP DOC.")
            PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CNPJ/CPF EMITENTE")
            PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "SÉRIE/Nº DOCUMENTO")

            PDFTexto(fX + 12 + 279, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CHAVE")
        Else
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "CHAVE DO CT-E COMPLEMENTADO")
            PDFTexto(fX + 501, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "VALOR COMPLEMENTADO")
        End If

        Dim vCNPJ As String
        ' For a complement CT-e the infNF loop is skipped and a single row shows the complemented
        ' key and vTPrest; the NF-e and other-document loops still run.
        If fDS.Tables("ide").Rows(0)("tpCTe") <> 1 Then
            For I As Integer = 0 To fDS.Tables("infNF").Rows.Count - 1
                vContadorTotal = vContadorTotal + 1

                ' vContadorTotal counts rows across all three tables in the order NF, NF-e,
                ' others, so on the overflow page the first N, already printed on page 1, are
                ' skipped.
                If vContadorTotal > fQuantidadeDocumentosImpressos Then

                    ' Page-1 budget check: stop when budget < used height + 9 + grid growth.
                    ' Example: budget 279 (305 − 26) and no growth; used height starts at 8 and
                    ' rises 9 per row, so rows print while 8 + 9k + 9 ≤ 279, which gives 30 rows.
                    If fTamanhoDocumento < (fYAnterior - fY) + 9 + fValorRedQuadroNFE And fpaginas = 1 Then
                        PDFTexto(fX + 566, fY - 2, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                        ' Exit For leaves only this table's loop; the following tables' loops run
                        ' their own budget checks.
                        Exit For
                    Else
                        fY = fY - 9
                        fQuantidadeDocumentosImpressos = fQuantidadeDocumentosImpressos + 1

                        PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "NF")
                        If fCommander.ValNull(fDS.Tables("rem").Rows(0)("CNPJ"), "") <> "" Then
                            vCNPJ = fDS.Tables("rem").Rows(0)("CNPJ")
                            vCNPJ = String.Format("{0}.{1}.{2}/{3}-{4}", vCNPJ.Substring(0, 2), vCNPJ.Substring(2, 3), vCNPJ.Substring(5, 3), vCNPJ.Substring(8, 4), vCNPJ.Substring(12, 2))
                            PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vCNPJ)
                            vCNPJ = ""
                        Else
                            PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables("rem").Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
                        End If
                        PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fDS.Tables("infNF").Rows(I)("serie") & " / " & fDS.Tables("infNF").Rows(I)("nDoc"))
                    End If

                End If
            Next
        Else
            fY = fY - 9
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fDS.Tables("infCteComp").Rows(0)("chCTe"))
            PDFTexto(fX + 501, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(Replace(fDS.Tables("vPrest").Rows(0)("vTPrest"), ".", ",")), "###,###,##0.00"))
        End If

        For I As Integer = 0 To fDS.Tables("infNFe").Rows.Count - 1
            vContadorTotal = vContadorTotal + 1

            If vContadorTotal > fQuantidadeDocumentosImpressos Then

                If fTamanhoDocumento < (fYAnterior - fY) + 9 + fValorRedQuadroNFE And fpaginas = 1 Then
                    PDFTexto(fX + 566, fY - 2, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                    Exit For
                Else
                    fY = fY - 9
                    fQuantidadeDocumentosImpressos = fQuantidadeDocumentosImpressos + 1

                    PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, "NF-E")
                    ' Characters 7 to 20 of the NF-e key are shown as the issuer's identifier;
                    ' series (characters 23–25) and number (26–34) go through CInt, dropping
                    ' leading zeros, e.g. "001" and "000001234" print as 1 / 1234.
                    PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Mid(fDS.Tables("infNFe").Rows(I)("chave"), 7, 14))
                    PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, CInt(Mid(fDS.Tables("infNFe").Rows(I)("chave"), 23, 3)) & " / " & CInt(Mid(fDS.Tables("infNFe").Rows(I)("chave"), 26, 9)))
                    ' The full 44-character key is printed in groups of four, starting 146 points
                    ' right of the series/number column.
                    PDFTexto(fX + 145 + 146, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Mid(fDS.Tables("infNFe").Rows(I)("chave"), 1, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 5, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 9, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 13, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 17, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 21, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 25, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 29, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 33, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 37, 4) & " " & Mid(fDS.Tables("infNFe").Rows(I)("chave"), 41, 4))
                End If

            End If
        Next

        For I As Integer = 0 To fDS.Tables("infOutros").Rows.Count - 1

            vContadorTotal = vContadorTotal + 1

            If vContadorTotal > fQuantidadeDocumentosImpressos Then

                If fTamanhoDocumento < (fYAnterior - fY) + 9 + fValorRedQuadroNFE And fpaginas = 1 Then
                    PDFTexto(fX + 566, fY - 2, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                    Exit For
                Else
                    fY = fY - 9
                    fQuantidadeDocumentosImpressos = fQuantidadeDocumentosImpressos + 1

                    vTexto = ""
                    ' tpDoc codes map to short labels; an unlisted code leaves the type column
                    ' blank.
                    Select Case fDS.Tables("infOutros").Rows(I)("tpDoc")
                        Case "00"
                            vTexto = "DECLARAÇÃO"
                        Case "10"
                            vTexto = "DUTOVIÁRIO"
                        Case "59"
                            vTexto = "CF-E SAT"
                        Case "65"
                            vTexto = "NFC-E"
                        Case "99"
                            vTexto = "OUTROS"
                    End Select

                    PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto)
                    If fCommander.ValNull(fDS.Tables("rem").Rows(0)("CNPJ"), "") <> "" Then
                        vCNPJ = fDS.Tables("rem").Rows(0)("CNPJ")
                        vCNPJ = String.Format("{0}.{1}.{2}/{3}-{4}", vCNPJ.Substring(0, 2), vCNPJ.Substring(2, 3), vCNPJ.Substring(5, 3), vCNPJ.Substring(8, 4), vCNPJ.Substring(12, 2))
                        PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vCNPJ)
                        vCNPJ = ""
                    Else
                        PDFTexto(fX + 65, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Format(CDbl(fCommander.ValNull(fDS.Tables("rem").Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
                    End If
                    ' The Try absorbs a missing or null nDoc, leaving that column blank.
                    Try
                        PDFTexto(fX + 145, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fDS.Tables("infOutros").Rows(I)("nDoc"))
                    Catch ex As Exception
                    End Try
                End If

            End If

        Next

        'Faz a impressão do total de documentos impressos
        If fpaginas = 1 Then
            ' On page 1 the unused budget is skipped so the box always spans the whole budget.
            ' Example: budget 279 with 10 rows uses 8 + 90 = 98, and fY drops another 181.
            fTamanhoDocumento = fTamanhoDocumento - (fYAnterior - fY)
            If fTamanhoDocumento > 0 Then
                fY = fY - fTamanhoDocumento
            End If
        End If


        'Desenha o retângulo
        If fpaginas = 1 Then
            ' On page 1 the box bottom is raised by the grid growth and fY gets the same amount
            ' back, so the documents box shrinks by exactly what the components grid grew.
            PDFRetangulo(fX + 10, fY + fValorRedQuadroNFE, 558, (fYAnterior - fY) - fValorRedQuadroNFE)
            fY = fY + fValorRedQuadroNFE
        Else
            PDFRetangulo(fX + 10, fY, 558, (fYAnterior - fY))
        End If
    End Sub

    ''' <summary>
    ''' Prints the general observations (compl/xObs, plus the complemented key for tpCTe 1) in
    ''' Courier lines of S characters. On page 1 it always draws a box of vLinhas lines, cutting
    ''' longer text with a continuation note and setting fPaginaAdicionalTexto; on later pages it
    ''' draws only when the text exceeds S × vLinhas, and then without a line limit.
    ''' </summary>
    Private Sub Observacoes()
        Dim r As Byte = 0
        Dim I As Integer
        Dim vTexto As String = ""
        Dim S As Integer = 154
        Dim vAlturaTexto As Integer = 5
        Dim vLinhas As Integer = 8

        'Muda de acordo com a configuração
        If fObservacoesFonte = 8 Then
            ' Font 8: 115 characters per line, 6-point rows, 6 lines; otherwise 154 characters,
            ' 5-point rows, 8 lines.
            S = 115
            vAlturaTexto = 6
            vLinhas = 6
        End If

        If fDS.Tables("compl").Rows.Count > 0 Then
            vTexto = Trim(fCommander.ValNull(fDS.Tables("compl").Rows(0)("xObs"), ""))
        End If
        If fDS.Tables("ide").Rows(0)("tpCTe") = 1 Then
            vTexto = vTexto & " Chave CT-e complementado: " & fDS.Tables("infCteComp").Rows(0)("chCTe")
        End If

        ' With the default settings the later-page threshold is 154 × 8 = 1232 characters.
        If fpaginas = 1 Or Len(vTexto) > S * vLinhas Then

            'Se exibir acima da primeira linha
            If fpaginas > 1 Then
                I = S * vLinhas
            End If

            fY = fY - 9
            PDFRetangulo(fX + 10, fY, 558, 9)
            PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "OBSERVAÇÕES GERAIS")

            fYAnterior = fY
            If Len(vTexto) > 0 Then
                I = 1
                ' Each iteration prints one chunk. The loop continues while trimmed text remains
                ' beyond the printed chunks and either this is not page 1 or fewer than vLinhas
                ' lines have been printed; otherwise it stops, writing the continuation note when
                ' text remains on page 1.
                Do
                    r = r + 1
                    fY = fY - vAlturaTexto
                    PDFTexto(fX + 12, fY, iTextSharp.text.FontFactory.COURIER, fObservacoesFonte, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, Mid(vTexto, I, S))
                    I = I + S

                    If Len(Trim(vTexto)) > I - 1 Then

                        If r >= vLinhas And fpaginas = 1 Then
                            fY = fY - vAlturaTexto
                            PDFTexto(fX + 566, fY, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                            fPaginaAdicionalTexto = True
                        Else
                            Continue Do
                        End If
                    End If
                    Exit Do
                Loop
            End If

            ' Pads a short text on page 1 so the box keeps its height; with default settings and 2
            ' lines printed, fY drops 5 × 6 + 1 = 31 more points.
            If r < vLinhas And fpaginas = 1 Then
                fY = fY - (vAlturaTexto * (vLinhas - r)) - 1
            End If

            fY = fY - 2
            PDFRetangulo(fX + 10, fY, 558, fYAnterior - fY)

        End If
    End Sub

    Private Sub InformacoesModalRodoviario()

        fY = fY - 9
        PDFRetangulo(fX + 10, fY, 558, 9)
        PDFTexto(fX + 289, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "INFORMAÇÕES ESPECÍFICAS DO MODAL RODOVIÁRIO")

        fY = fY - 18
        PDFRetangulo(fX + 10, fY, 558, 18)
        PDFTexto(fX + 12, fY + 13, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "RNTRC DA EMPRESA")
        If fDS.Tables("rodo").Rows.Count > 0 Then
            PDFTexto(fX + 12, fY + 3, iTextSharp.text.FontFactory.HELVETICA, 8, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, fCommander.ValNull(fDS.Tables("rodo").Rows(0)("RNTRC"), ""))
        End If

    End Sub

    ''' <summary>
    ''' Prints the ObsCont texts in the left two-thirds box and leaves the right third reserved,
    ''' with the same chunking, line limit, padding and continuation behaviour as Observacoes but
    ''' 102 characters per line, or 76 with font 8.
    ''' </summary>
    Private Sub DadosAdicionais()
        Dim r As Byte = 0
        Dim vTexto As String
        Dim vTexto2 As String = ""
        Dim I As Integer
        Dim S As Integer = 102
        Dim vAlturaTexto As Integer = 5
        Dim vLinhas As Integer = 8

        'Muda de acordo com a configuração
        If fObservacoesFonte = 8 Then
            S = 76
            vAlturaTexto = 6
            vLinhas = 7
        End If

        vTexto = ""
        For I = 0 To fDS.Tables("ObsCont").Rows.Count - 1
            ' An ObsCont whose xCampo is "Vcto:" (case-insensitive under Option Compare Text) is
            ' kept apart as vTexto2, the last such entry winning, and drawn in bold at the left of
            ' the printed rows; all other entries are joined into vTexto.
            If fDS.Tables("ObsCont").Rows(I)("xCampo") = "Vcto:" Then
                vTexto2 = fDS.Tables("ObsCont").Rows(I)("xCampo") & " " & fDS.Tables("ObsCont").Rows(I)("xTexto")
            ElseIf Trim(vTexto) = "" Then
                vTexto = fDS.Tables("ObsCont").Rows(I)("xTexto") & " "
            Else
                vTexto = vTexto & " "
                vTexto = vTexto & fDS.Tables("ObsCont").Rows(I)("xTexto")
            End If
        Next

        If fpaginas = 1 Or Len(vTexto) > S * vLinhas Then

            'Se exibir acima da primeira linha
            If fpaginas > 1 Then
                I = S * vLinhas
            End If

            fY = fY - 9
            ' 558 / 3 × 2 = 372 and 558 / 3 = 186 points wide; the second box starts at 382 = 10 +
            ' 372.
            PDFRetangulo(fX + 10, fY, 558 / 3 * 2, 9)
            PDFRetangulo(fX + 382, fY, 558 / 3, 9)
            PDFTexto(fX + 10 + (558 / 3), fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "USO EXCLUSIVO DO EMISSOR DO CT-E")
            PDFTexto(fX + 382 + (186 / 2), fY + 3, iTextSharp.text.FontFactory.HELVETICA, 4, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.NORMAL, "RESERVADO AO FISCO")

            fYAnterior = fY

            If vTexto <> "" Or vTexto2 <> "" Then

                I = 1
                Do
                    r = r + 1
                    fY = fY - vAlturaTexto
                    PDFTexto(fX + 12, fY, iTextSharp.text.FontFactory.COURIER, fObservacoesFonte, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.BOLD, vTexto2)
                    PDFTexto(fX + 12, fY, iTextSharp.text.FontFactory.COURIER, fObservacoesFonte, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, Mid(vTexto, I, S))
                    I = I + S

                    If Len(Trim(vTexto)) > I - 1 Then

                        If r >= vLinhas And fpaginas = 1 Then
                            fY = fY - vAlturaTexto
                            ' The continuation note is right-aligned at x 380, just inside the
                            ' left box.
                            PDFTexto(fX + 380, fY, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.BOLD, "(CONTINUA NA ÚLTIMA PÁGINA)")
                            fPaginaAdicionalTexto = True
                        Else
                            Continue Do
                        End If
                    End If
                    Exit Do
                Loop

            End If

            ' On page 1 a short text is padded down by the unprinted rows, as in Observacoes.
            If r < 8 And fpaginas = 1 Then
                fY = fY - (vAlturaTexto * (vLinhas - r)) - 1
            End If

            fY = fY - 2
            PDFRetangulo(fX + 10, fY, 558 / 3 * 2, fYAnterior - fY)
            PDFRetangulo(fX + 382, fY, 558 / 3, fYAnterior - fY)

        End If

    End Sub

    Private Sub FimPagina()

        fY = fY - 6

        'Texto de desenvolvimento
        PDFTexto(fX + 10, fY, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_LEFT, iTextSharp.text.Font.NORMAL, "Desenvolvido por Fornecedor Exemplo (00) 0000-0000")
        PDFTexto(fX + 568, fY, iTextSharp.text.FontFactory.HELVETICA, 5, iTextSharp.text.pdf.PdfContentByte.ALIGN_RIGHT, iTextSharp.text.Font.NORMAL, "v" & fVersao)

        If fCanhotoParteInferior = 1 Then
            Canhoto()
        End If

    End Sub

#End Region

#Region "Geradores PDF"

    ''' <summary>
    ''' Writes one line of text at (x, y) with the given alignment and no wrapping. In half-sheet
    ''' mode position and size are scaled here, so callers always pass unscaled values.
    ''' </summary>
    Public Sub PDFTexto(ByVal x As Single, ByVal y As Single, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byTexto As String)
        Dim vPDF = fPDFWriter.DirectContent

        If fMeiaFolha Then
            x = x * fPercMeiaFolha
            y = y * fPercMeiaFolha
            byTamanho = byTamanho * fPercMeiaFolha
        End If

        vPDF.BeginText()
        ' The font is fetched at size 60 only to obtain its BaseFont; the real size is set by
        ' SetFontAndSize.
        Dim vFontBases As iTextSharp.text.Font = iTextSharp.text.FontFactory.GetFont(byFonte, 60, byTipo)
        vPDF.SetFontAndSize(vFontBases.BaseFont, byTamanho)
        vPDF.ShowTextAligned(byAlinhamento, byTexto, x, y, 0)
        vPDF.EndText()
    End Sub


    ''' <summary>
    ''' Lays out wrapped text inside the box from (x, y) to (x + w, y + h) with ColumnText; text
    ''' that does not fit the box is not drawn. Leading is byEspacoEntreLinhas times the font size,
    ''' e.g. 0.9 × 8 = 7.2 points.
    ''' </summary>
    Public Sub PDFParagrafo(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal byIndentar As Single, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byTexto As String, Optional ByVal byEspacoEntreLinhas As Single = 0.8, Optional byMultiline As Boolean = False)
        Dim vPDF = fPDFWriter.DirectContent

        If fMeiaFolha Then
            x *= fPercMeiaFolha
            y *= fPercMeiaFolha
            w *= fPercMeiaFolha
            h *= fPercMeiaFolha
            byTamanho *= fPercMeiaFolha
        End If

        Dim colunaTexto As New iTextSharp.text.pdf.ColumnText(vPDF)
        colunaTexto.SetSimpleColumn(x, y, x + w, y + h)
        colunaTexto.Alignment = byAlinhamento

        Dim vFontBases As iTextSharp.text.Font = iTextSharp.text.FontFactory.GetFont(byFonte, byTamanho, byTipo)
        Dim vParagrafo As iTextSharp.text.Paragraph = New iTextSharp.text.Paragraph(byTexto, vFontBases)

        vParagrafo.Alignment = byAlinhamento
        ' Fixed leading 0 plus a multiplied leading makes line spacing follow the font size alone.
        vParagrafo.Leading = 0
        vParagrafo.MultipliedLeading = byEspacoEntreLinhas
        colunaTexto.Indent = byIndentar
        ' AddElement (composite mode) uses the paragraph's own alignment and leading; AddText
        ' (text mode) uses the column's settings instead.
        If byMultiline Then
            colunaTexto.AddElement(vParagrafo)
        Else
            colunaTexto.AddText(vParagrafo)
        End If
        colunaTexto.Go()
    End Sub

    ''' <summary>
    ''' Places an image with its lower-left corner at (x, y) after converting it to PNG bytes with
    ''' ImagemBytes; byScala is a percentage.
    ''' </summary>
    Public Sub PDFImagem(ByVal x As Single, ByVal y As Single, ByVal byImagem As System.Drawing.Image, Optional ByVal byScala As Integer = 100)
        Dim vPDF = fPDFWriter.DirectContent

        Dim ximage As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(ImagemBytes(byImagem, System.Drawing.Imaging.ImageFormat.Png))
        If fMeiaFolha Then
            x *= fPercMeiaFolha
            y *= fPercMeiaFolha
            ' byScala is an Integer, so the scaled value is rounded: 70 becomes 50, 67 becomes 48
            ' and 100 becomes 71.
            byScala *= fPercMeiaFolha
        End If
        ximage.SetAbsolutePosition(x, y)
        ximage.ScalePercent(byScala)
        vPDF.AddImage(ximage)
    End Sub

    ''' <summary>
    ''' Strokes a rectangle with lower-left corner (x, y) and a 0.5-point black line.
    ''' </summary>
    Public Sub PDFRetangulo(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, Optional ByVal byPontilhado As Boolean = False)
        If fMeiaFolha Then
            x = x * fPercMeiaFolha
            y = y * fPercMeiaFolha
            w = w * fPercMeiaFolha
            h = h * fPercMeiaFolha
        End If

        Dim vPDF As iTextSharp.text.pdf.PdfContentByte = fPDFWriter.DirectContent

        vPDF.SetLineWidth(0.5)
        vPDF.SetGrayStroke(0)
        vPDF.Rectangle(x, y, w, h)

        ' The dash pattern stays active in the content stream, so it is reset after stroking;
        ' otherwise every later line and box would be dashed.
        If byPontilhado Then
            vPDF.SetLineDash(1, 1)
        End If

        vPDF.Stroke()

        If byPontilhado Then
            vPDF.SetLineDash(0)
        End If

    End Sub


    ''' <summary>
    ''' Strokes a line from (x, y) to (xTo, yTo); a 0 end coordinate means the same as the start, so
    ''' passing only xTo draws a horizontal line. Dash handling matches PDFRetangulo.
    ''' </summary>
    Public Sub PDFLinha(ByVal x As Single, ByVal y As Single, Optional ByVal xTo As Single = 0, Optional ByVal yTo As Single = 0, Optional ByVal byPontilhado As Boolean = False)
        Dim vPDF As iTextSharp.text.pdf.PdfContentByte = fPDFWriter.DirectContent

        If fMeiaFolha Then
            x = x * fPercMeiaFolha
            y = y * fPercMeiaFolha
            xTo = xTo * fPercMeiaFolha
            yTo = yTo * fPercMeiaFolha
        End If

        ' Scaling runs before these checks, but 0 stays 0 after scaling, so the rule holds in
        ' half-sheet mode as well.
        If yTo = 0 Then yTo = y
        If xTo = 0 Then xTo = x
        vPDF.SetLineWidth(0.5)
        vPDF.SetGrayStroke(0)
        vPDF.MoveTo(x, y)
        vPDF.LineTo(xTo, yTo)

        If byPontilhado Then
            vPDF.SetLineDash(1, 1)
        End If

        vPDF.Stroke()

        If byPontilhado Then
            vPDF.SetLineDash(0)
        End If
    End Sub

    ''' <summary>
    ''' Returns byValor cut or padded to exactly byTamanho characters: "N" right-aligns with leading
    ''' spaces, any other type left-aligns with trailing spaces. Example: CFixo(123, 6, "N") gives
    ''' three spaces followed by "123"; DBNull becomes all spaces.
    ''' </summary>
    Public Function CFixo(ByVal byValor As Object, ByVal byTamanho As Integer, ByVal byTipo_T_N As String) As String
        If IsDBNull(byValor) Then byValor = ""

        Dim vRetorno As String = Mid(byValor, 1, byTamanho)
        If byTipo_T_N = "N" Then
            vRetorno = Space(byTamanho - Len(vRetorno)) & vRetorno
        Else
            vRetorno = vRetorno & Space(byTamanho - Len(vRetorno))
        End If
        CFixo = vRetorno

    End Function

    ''' <summary>
    ''' Writes text with PDFTexto one line at a time, lowering byPosicaoY (ByRef) by
    ''' byEspacamentoEntreLinhas after each line. A piece longer than byQtdeCaracteresLinha is
    ''' wrapped at spaces, and a single word longer than the limit is cut into limit-sized chunks.
    ''' </summary>
    Private Sub QuebraLinha(ByVal byPosicaoX As Integer, ByRef byPosicaoY As Integer, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byTexto As String, ByVal byQtdeCaracteresLinha As Integer, ByVal byEspacamentoEntreLinhas As Integer)
        Dim vCortes() As String
        Dim vPalavras() As String
        Dim vPosicionamento As Long
        Dim I As Integer
        Dim vLinha As String

        'Separa o texto por quebra de linha
        vPosicionamento = 1
        vLinha = ""
        ' Explicit CRLF line breaks are honoured first; each resulting piece is then checked
        ' against the limit separately.
        vCortes = Split(byTexto, vbCrLf)

        For I = 0 To UBound(vCortes)

            'Se o tamanho do texto for menor que o tamanho padrão não divide
            If Len(vCortes(I)) <= byQtdeCaracteresLinha Then
                PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, vCortes(I))
                byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
            Else

                vLinha = ""
                vPalavras = Split(vCortes(I), " ")
                Dim r As Integer
                For r = 0 To UBound(vPalavras)
                    ' A word joins the current line when the line is empty and the word fits, or
                    ' when line, space and word together fit.
                    If (vLinha = "" And Len(vPalavras(r)) <= byQtdeCaracteresLinha) Or Len(vLinha & " " & vPalavras(r)) <= byQtdeCaracteresLinha Then
                        If vLinha <> "" Then
                            vLinha = vLinha & " "
                        End If
                        vLinha = vLinha & vPalavras(r)
                    Else

                        ' With an empty line, an overlong word is printed in limit-sized chunks
                        ' and its tail starts the next line; e.g. with limit 10, a 14-character
                        ' word prints characters 1–10 and keeps characters 11–14 in vLinha.
                        If vLinha = "" Then
                            vPosicionamento = 1
                            Do
                                If Len(Mid(vPalavras(r), vPosicionamento, Len(vPalavras(r)))) > byQtdeCaracteresLinha Then
                                    PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, Mid(vPalavras(r), vPosicionamento, byQtdeCaracteresLinha))
                                    byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
                                    vPosicionamento = vPosicionamento + byQtdeCaracteresLinha
                                Else
                                    Exit Do
                                End If
                            Loop
                            vLinha = Mid(vPalavras(r), vPosicionamento, Len(vPalavras(r)))
                        Else
                            PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, vLinha)
                            byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
                            vLinha = ""
                            ' Stepping r back makes the For revisit the same word against the
                            ' now-empty line.
                            r = r - 1
                        End If

                    End If
                Next
                ' The last part of a long line is printed before the next line is read.
                If vLinha <> "" Then
                    PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, vLinha)
                    byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
                    vLinha = ""
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Splits byTexto for a two-line name: returns the first part and leaves the rest in byTexto
    ''' (ByRef). The split goes just after a marker found within the first byTamanho characters,
    ''' otherwise at the last space at or before byTamanho, otherwise a hard cut at byTamanho; the
    ''' marker with surrounding spaces is removed from the returned part.
    ''' </summary>
    Public Function ProcuraBrancoTexto(ByRef byTexto As String, byTamanho As Long) As String

        Dim vProcura As Long
        Dim vTextoMontado As String

        vProcura = InStr(1, byTexto, "**", vbTextCompare)

        If vProcura > byTamanho Or vProcura = 0 Then
            vProcura = InStrRev(byTexto, " ", byTamanho, vbTextCompare)
        Else
            ' Adding 2 moves past the two-character marker so it stays in the first part.
            vProcura = vProcura + 2
        End If

        If vProcura = 0 Then
            vTextoMontado = Replace(Mid(byTexto, 1, byTamanho), " ** ", "", 1, -1, vbTextCompare)
            byTexto = Mid(byTexto, byTamanho + 1)
        Else
            vTextoMontado = Replace(Mid(byTexto, 1, vProcura), " ** ", "", 1, -1, vbTextCompare)
            byTexto = Mid(byTexto, vProcura + 1)
        End If

        ' VB's Replace returns Nothing for an empty input, e.g. an empty byTexto; this turns that
        ' into an empty string.
        If vTextoMontado Is Nothing Then
            vTextoMontado = ""
        End If

        ProcuraBrancoTexto = vTextoMontado

    End Function

#End Region

    ''' <summary>
    ''' Writes an authenticity-consultation text centred at fX + 456.5: the branch's NFENormalTexto
    ''' setting wrapped at 65 characters with 9-point spacing, or two fixed lines when the setting
    ''' is empty. The key prefix is the branch padded to 7 digits, e.g. branch 12 gives
    ''' 0000012NFENormalTexto.
    ''' </summary>
    Public Sub site(ByVal byFilial As Integer)

        ' fY + 13 is an expression, so QuebraLinha's ByRef changes to it do not flow back and fY
        ' is left unchanged.
        If fCommander.BuscaEntradaPadrao(Format(byFilial, "0000000") & "NFENormalTexto", fDb) <> "" Then
            QuebraLinha(fX + 456.5, fY + 13, iTextSharp.text.FontFactory.COURIER, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, fCommander.BuscaEntradaPadrao(Format(byFilial, "0000000") & "NFENormalTexto", fDb), 65, 9)
        Else
            PDFTexto(fX + 456.5, fY + 13, iTextSharp.text.FontFactory.COURIER, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "Consulta de autenticidade no portal nacional da NF-e")
            PDFTexto(fX + 456.5, fY + 4, iTextSharp.text.FontFactory.COURIER, 6, iTextSharp.text.pdf.PdfContentByte.ALIGN_CENTER, iTextSharp.text.Font.BOLD, "www.fazenda.gov.br/portal ou no site da Sefaz Autorizadora")
        End If

    End Sub

End Class
