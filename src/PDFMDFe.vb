' Renders an MDF-e manifest XML, plus an optional protocol XML, as a multi-page A4 PDF drawn with
' absolute coordinates on iTextSharp direct content. Processar loads the XML into the DataSet fDS,
' finds the matching protocol, and opens a temporary PDF. It then draws the header through
' Cabecalho, followed by the vehicle/driver, toll, insurance, linked-document and observation
' sections, moving the shared cursor fY down the page as it goes. FimDaFolha starts a new page and
' redraws the header once fY falls below 30. The drawing helpers all write to fPDFWriter, so they
' work only after Processar has opened it. Finally the temporary file is reopened with PdfStamper
' to stamp "page/total", and then deleted. Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Imports System
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Text.RegularExpressions

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports CentralDranolix.Net

Public Class PDFMDFe

    ''' <summary>
    ''' Stream of the temporary ".tmp" file. Processar closes any stream left from an earlier run
    ''' before it creates a new one.
    ''' </summary>
    Private fs As FileStream
    ''' <summary>
    ''' Current iTextSharp document. Processar replaces it on every run, with zero margins because
    ''' every element is positioned absolutely.
    ''' </summary>
    Private fPDF As New Document
    ''' <summary>
    ''' Writer whose DirectContent is the drawing surface that every PDF* helper uses.
    ''' </summary>
    Private fPDFWriter As PdfWriter

    Private fArquivo As String
    Private fCaminhoSchema As String

    ''' <summary>
    ''' Raw MDF-e XML text. It is kept beside fDS because BuscaDadoByTag searches it by element path
    ''' when the flattened tables cannot tell which nested element belongs to which row.
    ''' </summary>
    Private fXml As String
    Private fXmlProt As String

    ''' <summary>
    ''' MDF-e data as DataSet tables (ide, emit, veicTracao, seg, InfCTE, ...). Processar loads it
    ''' twice: first without a schema to read the version, then with the version's schema.
    ''' </summary>
    Private fDS As New DataSet
    ''' <summary>
    ''' Protocol XML tables. Only infProt is read from them.
    ''' </summary>
    Private fDSProt As New DataSet

    Private fVersao As String
    ''' <summary>
    ''' The infMDFe Id with non-alphanumeric characters removed and the first four characters
    ''' dropped. It is matched against chMDFe in the protocol and encoded as the header barcode.
    ''' </summary>
    Private fChave As String
    Private fProtocolo As String
    Private fdhProtocolo As String

    ''' <summary>
    ''' Vertical cursor in PDF points, measured from the bottom edge, so subtracting from it moves
    ''' down the page. Processar, the section headers and FimDaFolha all share it.
    ''' </summary>
    Private fY As Single
    Private fYAnterior As Single
    ''' <summary>
    ''' Left x of the current drawing column. Cabecalho shifts it right for the emitter block and
    ''' resets it to fMargemPadraoEsquerda before it returns.
    ''' </summary>
    Private fX As Single
    Private fAltura As Single
    Private fLargura As Single
    Private fpaginas As Integer = 1
    ''' <summary>
    ''' Most recently encoded barcode image. Cabecalho first puts the QR code here and then
    ''' overwrites it with the access-key barcode, which is drawn later in the same call.
    ''' </summary>
    Private fBarra As System.Drawing.Image
    Private fLogo As System.Drawing.Image
    Private fTexto As String

    Private fFilial As Integer = 0

    Private fCommander As Commander
    Private fDb As Connection

    Private fTamanhoDocumento As Single
    Private fTamanhoDocumentoPadrao As Single

    Private fQuantidadeDocumentosImpressos As Integer

    Private fPaginaAdicionalTexto As Boolean

    ''' <summary>
    ''' Baseline of the "FL" label in the header. Every header starts at fAltura with fX at the
    ''' margin, so the value is the same on each page, and the page-number stamping after close
    ''' relies on that.
    ''' </summary>
    Private mFYnumeroFolhas As Single
    ''' <summary>
    ''' Status code passed to Processar. Values 3 and 4 make the header print "CANCELADO" instead of
    ''' the barcode or the environment label.
    ''' </summary>
    Private mStatusCancelar As Integer

    ''' <summary>
    ''' Left margin of 20 points. It is also subtracted twice from the page width to get the right
    ''' end of the full-width rules.
    ''' </summary>
    Private fMargemPadraoEsquerda As Single
    Private fYFolhas As Single

    ''' <summary>
    ''' Mirror mode, set only in the constructor. It suppresses the QR code and the access key, and
    ''' it prints "ESPELHO" in the non-production environment.
    ''' </summary>
    Private fEspelho As Boolean

    ''' <summary>
    ''' Stores the helper object and connection used for the logo query and the configuration
    ''' lookups. The PDF itself is created later, in Processar.
    ''' </summary>
    Public Sub New(ByVal byCommander As Commander, ByVal byDb As Connection, Optional ByVal byEspelho As Boolean = False)
        fCommander = byCommander
        fDb = byDb
        fEspelho = byEspelho
    End Sub

    ''' <summary>
    ''' Builds the whole PDF at byArquivo. It writes first to byArquivo &amp; ".tmp" and, after
    ''' stamping page numbers, writes the final file and deletes the temporary one. byCaminhoSchema
    ''' is the folder holding the mdfe_v&lt;version&gt;.xsd files.
    ''' </summary>
    Public Sub Processar(ByVal byArquivo As String, ByVal byCaminhoSchema As String, ByVal byXML As String, ByVal byXMLProt As String, ByVal byPastaLogo As String, ByVal byFilial As Integer, ByVal byMeiaFolha As Boolean, byStatusCancelar As Integer)
        Dim mvarRecordsetConsulta As New Recordset
        Dim mvarRecordsetLogotipo As New Recordset

        fFilial = byFilial

        fArquivo = byArquivo
        fCaminhoSchema = byCaminhoSchema

        fXml = byXML
        fXmlProt = byXMLProt

        ' Clears tables left from a previous call on the same instance before the first,
        ' schema-less read.
        fDS.Reset()
        ' This first read only needs infMDFe, to get the version and the Id. The data is reloaded
        ' below with the schema.
        fDS.ReadXml(XmlReader.Create(New StringReader(fXml)))

        ' Throws if infMDFe is missing, so the input must be an MDF-e document.
        fVersao = fDS.Tables("infMDFe").Rows(0)("Versao")
        ' Example: an Id of four letters followed by 44 digits loses its non-alphanumeric
        ' characters and then its first four characters, leaving only the 44 digits.
        fChave = System.Text.RegularExpressions.Regex.Replace(fDS.Tables("infMDFe").Rows(0)("ID"), "[^a-zA-Z0-9]", "").Substring(4)
        ' A4 in points. Every y coordinate below is measured up from the bottom edge of this page.
        fAltura = PageSize.A4.Height
        fLargura = PageSize.A4.Width

        'Margem Padrao
        fY = fAltura
        ' fTamanhoDocumentoPadrao is copied into fTamanhoDocumento below, and no drawing code here
        ' reads either value.
        fMargemPadraoEsquerda = 20
        fTamanhoDocumentoPadrao = 305
        fX = fMargemPadraoEsquerda

        fpaginas = 1

        ' A logo stored as Base64 in the branch's record takes precedence. The file at byPastaLogo
        ' is used only when that column is null or empty.
        mvarRecordsetLogotipo.Open("SELECT NFeLogotipoBase64 FROM CRP0001..Filial WHERE Codigo = " & byFilial, fDb)
        If fCommander.ValNull(mvarRecordsetLogotipo.Fields("NFeLogotipoBase64"), "") <> "" Then
            Dim bytes As Byte() = Convert.FromBase64String(mvarRecordsetLogotipo.Fields("NFeLogotipoBase64"))
            Dim im As System.Drawing.Image

            im = System.Drawing.Image.FromStream(New MemoryStream(bytes))
            fLogo = im

        ElseIf File.Exists(byPastaLogo) Then
            ' If neither source yields an image, fLogo stays Nothing and Cabecalho draws no logo.
            fLogo = System.Drawing.Image.FromFile(byPastaLogo)

        End If

        ' Reloads with the version's XSD so that every table the schema defines exists, even with
        ' zero rows. Later code reads tables such as veicReboque, seg, disp and infCIOT by name
        ' without checking that they exist.
        If fVersao <> "" Then
            fDS = Nothing
            fDS = New DataSet
            fDS.ReadXmlSchema(fCaminhoSchema & "\mdfe_v" & fVersao & ".xsd")
            fDS.ReadXml(XmlReader.Create(New StringReader(fXml)))
        End If

        ' Any failure while reading the protocol, such as empty text or a missing infProt, is
        ' swallowed. fProtocolo then stays empty, and Cabecalho may show the contingency box
        ' instead of the protocol number.
        Try
            fDSProt.ReadXml(XmlReader.Create(New StringReader(fXmlProt)))
            ' Every row is checked, so if several protocols carry this key the last one wins.
            For mvarIndice = 0 To fDSProt.Tables("infProt").Rows.Count - 1
                If fDSProt.Tables("infProt").Rows(mvarIndice)("chMDFe") = fChave Then
                    fProtocolo = fDSProt.Tables("infProt").Rows(mvarIndice)("nProt")
                    ' dhRecbto is printed as "dd/MM/yyyy HH:mm:ss", for example 05/03/2024
                    ' 14:07:09.
                    fdhProtocolo = Format(CDate(fDSProt.Tables("infProt").Rows(mvarIndice)("dhRecbto")), "dd/MM/yyyy") & " " & Format(CDate(fDSProt.Tables("infProt").Rows(mvarIndice)("dhRecbto")), "HH:mm:ss")
                End If
            Next
        Catch e As Exception
        End Try

        ' Closes a stream left from an earlier call, so that FileMode.Create can reopen the same
        ' temporary path.
        If fs IsNot Nothing Then
            fs.Close()
        End If

        ' Drawing goes to a temporary file because the total page count is known only after the
        ' document is closed; the final file is then stamped from it.
        fs = New FileStream(fArquivo & ".tmp", FileMode.Create)

        ' Page size equals A4 with zero margins, so coordinates passed to the helpers are absolute
        ' page coordinates.
        fPDF = New Document(New iTextSharp.text.Rectangle(fLargura, fAltura), 0, 0, 0, 0)
        fPDFWriter = PdfWriter.GetInstance(fPDF, fs)

        fPDF.Open()

        ' Per-document counters are reset here so a reused instance starts clean.
        fTamanhoDocumento = fTamanhoDocumentoPadrao
        fQuantidadeDocumentosImpressos = 0

        fPaginaAdicionalTexto = False

        mStatusCancelar = byStatusCancelar

        ' Cabecalho must run first. It draws the header at the top of page 1 and leaves fY just
        ' below it, where the vehicle and driver tables start.
        Cabecalho()

        ' Two side-by-side tables: vehicles span fX..fX+224, and drivers run from fX+251 to the
        ' right margin.
        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Veículo")
        PDFTexto(fX + 251, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Condutor")
        fY -= 8
        PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Placa")
        PDFTexto(fX + 64, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "RNTRC")
        PDFTexto(fX + 126, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "RENAVAM")
        PDFTexto(fX + 251, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "CPF")
        PDFTexto(fX + 331, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Nome")
        fY -= 2
        PDFLinha(fX, fY, fX + 224, fY, False)
        ' With A4 width 595, the driver rule ends at 595 - 20*2 = 555, the same right edge as the
        ' full-width rules drawn with fLargura - 40.
        PDFLinha(fX + 251, fY, fLargura - fMargemPadraoEsquerda * 2, fY, False)


        ' Drivers are listed in the right column on their own cursor, fYCondutor, so they start
        ' level with the first vehicle while fY tracks the vehicle column.
        Dim fYCondutor As Double
        Dim fYVeiculo As Double

        Dim rntrc As String

        fY -= 2
        fYCondutor = fY

        'Veiculo de Tração
        rntrc = ""
        ' The RNTRC for the tractor comes from the owner element (prop) inside veicTracao. If that
        ' is blank, the company RNTRC from infANTT is used instead.
        rntrc = BuscaDadoByTag(fXml, "veicTracao/prop", "RNTRC", 0)

        If Trim(rntrc) = "" Then
            If fDS.Tables("infANTT").Rows.Count > 0 Then
                rntrc = fCommander.ValNull(fDS.Tables("infANTT").Rows(0)("RNTRC"), "")
            End If
        End If

        fY -= 8
        ' Only the first veicTracao row is printed; the schema allows one tractor.
        PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("veicTracao").Rows(0)("placa"))
        PDFTexto(fX + 64, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, rntrc)
        ' Renavam is optional, so a null value leaves that cell empty instead of failing the
        ' string conversion.
        If Not IsDBNull(fDS.Tables("veicTracao").Rows(0)("Renavam")) Then
            PDFTexto(fX + 126, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("veicTracao").Rows(0)("Renavam"))
        End If

        fY -= 2
        PDFLinha(fX, fY, fX + 224, fY, True)

        'Veiculo de Reboque
        For mvarIndice = 0 To fDS.Tables("veicReboque").Rows.Count - 1
            ' Row mvarIndice of the veicReboque table is paired with the mvarIndice-th veicReboque
            ' element in the XML. A trailer with no prop/RNTRC falls back to the infANTT RNTRC,
            ' just as the tractor does.
            rntrc = ""
            rntrc = BuscaDadoByTag(fXml, "veicReboque/prop", "RNTRC", mvarIndice)

            If Trim(rntrc) = "" Then
                If fDS.Tables("infANTT").Rows.Count > 0 Then
                    rntrc = fCommander.ValNull(fDS.Tables("infANTT").Rows(0)("RNTRC"), "")
                End If
            End If

            fY -= 8
            PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("veicReboque").Rows(mvarIndice)("placa"))
            PDFTexto(fX + 64, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, rntrc)
            If Not IsDBNull(fDS.Tables("veicReboque").Rows(mvarIndice)("Renavam")) Then
                PDFTexto(fX + 126, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("veicReboque").Rows(mvarIndice)("Renavam"))
            End If

            fY -= 2
            PDFLinha(fX, fY, fX + 224, fY, True)
        Next

        ' Each driver lowers fY by 10 as well as moving fYCondutor. After both loops fY therefore
        ' sits below the combined height of the two columns, which is enough to clear whichever is
        ' longer.
        For mvarIndice = 0 To fDS.Tables("condutor").Rows.Count - 1
            fYCondutor -= 8
            ' Example: CPF 12345678901 prints as 123.456.789-01. A null CPF becomes 0 and prints
            ' as 000.000.000-00.
            PDFTexto(fX + 251, fYCondutor, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, Format(CDbl(fCommander.ValNull(fDS.Tables("condutor").Rows(mvarIndice)("CPF"), 0)), "000\.000\.000\-00"))
            ' Wraps the name at 35 characters. fYCondutor is passed ByRef through an Integer
            ' parameter, so it comes back rounded and lowered 8 points for each printed name line.
            QuebraLinha(fX + 331, fYCondutor, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("condutor").Rows(mvarIndice)("xNome"), 35, 8)
            fYCondutor -= 2
            fY -= 10
            ' fYCondutor + 8 puts the dotted rule just under the last name line, after the extra
            ' 2-point drop above.
            PDFLinha(fX + 251, fYCondutor + 8, fLargura - fMargemPadraoEsquerda * 2, fYCondutor + 8, True)
        Next

        ' Gap between the vehicle/driver block and the toll section.
        fY -= 10

        Dim fCNPJForn As String

        'ValePedgio
        If fDS.Tables("disp").Rows.Count > 0 Then
            ' The toll section appears only when disp rows exist. Its table spans the left 224
            ' points, the same width as the vehicle table.
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Vale Pedágio")
            fY -= 10
            ' The forced call draws the column titles. It still calls FimDaFolha first, so a page
            ' break can happen here too.
            CabecalhoValePedagio(True)
            For mvarIndice = 0 To fDS.Tables("disp").Rows.Count - 1
                fY -= 10
                ' On rows after a page break, this redraws the column titles at the new position.
                CabecalhoValePedagio()

                ' The payer is shown by CNPJ when CNPJPg is filled, otherwise by CPFPg formatted
                ' as a CPF.
                If fCommander.ValNull(fDS.Tables("disp").Rows(mvarIndice)("CNPJPg"), "") <> "" Then
                    fCNPJForn = fDS.Tables("disp").Rows(mvarIndice)("CNPJPg").ToString.PadLeft(14, "0")
                    ' PadLeft restores leading zeros lost in numeric storage. Example:
                    ' 345678000195 becomes 00345678000195 and prints as 00.345.678/0001-95.
                    fCNPJForn = String.Format("{0}.{1}.{2}/{3}-{4}", fCNPJForn.Substring(0, 2), fCNPJForn.Substring(2, 3), fCNPJForn.Substring(5, 3), fCNPJForn.Substring(8, 4), fCNPJForn.Substring(12, 2))
                    PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCNPJForn)
                    fCNPJForn = ""
                Else
                    PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, Format(CDbl(fCommander.ValNull(fDS.Tables("disp").Rows(mvarIndice)("CPFPg"), 0)), "000\.000\.000\-00"))
                End If

                ' CNPJForn is always treated as a CNPJ; there is no CPF fallback for the supplier.
                fCNPJForn = fDS.Tables("disp").Rows(mvarIndice)("CNPJForn").ToString.PadLeft(14, "0")
                fCNPJForn = String.Format("{0}.{1}.{2}/{3}-{4}", fCNPJForn.Substring(0, 2), fCNPJForn.Substring(2, 3), fCNPJForn.Substring(5, 3), fCNPJForn.Substring(8, 4), fCNPJForn.Substring(12, 2))

                PDFTexto(fX + 80, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCNPJForn)
                fCNPJForn = ""

                PDFTexto(fX + 153, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("disp").Rows(mvarIndice)("nCompra"))
                fY -= 2

                ' The value line appears only when the configuration entry
                ' MDFeImpressaoImprimirValorPedagio equals 1. It is drawn 6 points below the row,
                ' with the rule 8 points below it instead of at fY.
                If fCommander.ValNull(fCommander.BuscaEntradaPadrao("MDFeImpressaoImprimirValorPedagio", fDb), 0) = 1 Then
                    PDFTexto(fX + 2, fY - 6, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Valor")
                    ' The '.' decimal separator from the XML is swapped for ',' before CDbl, so
                    ' the parse assumes a culture whose decimal separator is a comma. Example:
                    ' "150.50" becomes 150.5 and prints as 150,50.
                    PDFTexto(fX + 25, fY - 6, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, Format(CDbl(Replace(fDS.Tables("disp").Rows(mvarIndice)("vValePed"), ".", ",")), "###,###,##0.00"))
                    PDFLinha(fX, fY - 8, fX + 224, fY - 8, True)
                Else
                    PDFLinha(fX, fY, fX + 224, fY, True)
                End If
            Next
            ' Gap before the next section.
            fY -= 28
        End If

        'Seguro
        If fDS.Tables("seg").Rows.Count > 0 Then
            ' The insurance table spans the full width, 20 to 555 points, unlike the toll and
            ' vehicle tables.
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Informações de Seguro da Carga")
            fY -= 10
            CabecalhoSeguro(True)
            ' Solid rule under the insurance column titles. Each row adds a dotted rule below.
            PDFLinha(fX, fY - 2, fLargura - 40, fY - 2, False)
            For mvarIndice = 0 To fDS.Tables("seg").Rows.Count - 1
                fY -= 10
                ' Column titles are repeated only when FimDaFolha actually broke the page.
                CabecalhoSeguro()
                If mvarIndice = 41 Then
                    fY -= 10
                End If

                ' The insurer is the infSeg inside this seg row. A row without one leaves the
                ' insurer columns blank.
                Dim vInfSeg() As DataRow = fDS.Tables("seg").Rows(mvarIndice).GetChildRows("seg_infSeg")
                If vInfSeg.Length > 0 Then
                    fCNPJForn = vInfSeg(0)("CNPJ").ToString.PadLeft(14, "0")
                    fCNPJForn = String.Format("{0}.{1}.{2}/{3}-{4}", fCNPJForn.Substring(0, 2), fCNPJForn.Substring(2, 3), fCNPJForn.Substring(5, 3), fCNPJForn.Substring(8, 4), fCNPJForn.Substring(12, 2))

                    PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCNPJForn)
                    fCNPJForn = ""

                    PDFTexto(fX + 85, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCommander.ValNull(vInfSeg(0)("xSeg"), ""))
                End If

                ' The policy number (nApol) is always printed, as an empty string when null. The
                ' endorsement number (nAver) below is printed only when present.
                PDFTexto(fX + 225, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCommander.ValNull(fDS.Tables("seg").Rows(mvarIndice)("nApol"), ""))

                If fCommander.ValNull(fDS.Tables("seg").Rows(mvarIndice)("nAver"), "") <> "" Then
                    PDFTexto(fX + 320, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("seg").Rows(mvarIndice)("nAver"))
                End If

                fY -= 2
                PDFLinha(fX, fY, fLargura - 40, fY, True)

            Next
            fY -= 28
        End If

        ' Checked before the composition section so that its title never starts below the 30-point
        ' limit.
        FimDaFolha()

        'Informações da Composição da Carga
        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Informações da Composição da Carga")
        PDFLinha(fX, fY - 3, fLargura - 40, fY - 3, False)
        fY -= 11
        ' The forced header draws the three column titles, so the rows start 10 points below.
        CabecalhoDocumentos(True)
        Dim tpUnidTransp As String

        ' CTe rows are listed first, then NFe rows, under the same column headers.
        For mvarIndice = 0 To fDS.Tables("InfCTE").Rows.Count - 1
            tpUnidTransp = ""
            fY -= 10
            CabecalhoDocumentos()

            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "CTe - ")
            ' Characters 26 to 34 of the access key, with leading zeros trimmed, are printed as a
            ' short number. Example: if those nine characters are 000001234, the text is "1234". A
            ' null key becomes "0" and prints nothing.
            PDFTexto(fX + 20, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, Mid(fCommander.ValNull(fDS.Tables("InfCTE").Rows(mvarIndice)("chCTe"), 0), 26, 9).TrimStart("0"))
            PDFTexto(fX + 68, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("InfCTE").Rows(mvarIndice)("chCTe"))

            ' Row mvarIndice is paired with the mvarIndice-th infCTe element. Code 1 maps to
            ' tractor, 2 to trailer, and anything else, including absence, to blank.
            tpUnidTransp = BuscaDadoByTag(fXml, "infCTe/infUnidTransp", "tpUnidTransp", mvarIndice)
            If tpUnidTransp = "1" Then
                tpUnidTransp = "Rodoviário Tração"
            ElseIf tpUnidTransp = "2" Then
                tpUnidTransp = "Rodoviário Reboque"
            Else
                tpUnidTransp = ""
            End If
            PDFTexto(fX + 280, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, tpUnidTransp)

            ' GetElementsByTagName searches all descendants, so the first infUnidCarga anywhere
            ' inside this infCTe is found. The variable is reused for the cargo-unit label; codes
            ' 1-4 map to names and anything else to blank.
            tpUnidTransp = BuscaDadoByTag(fXml, "infCTe/infUnidCarga", "tpUnidCarga", mvarIndice)
            If tpUnidTransp = "1" Then
                tpUnidTransp = "Container"
            ElseIf tpUnidTransp = "2" Then
                tpUnidTransp = "ULD"
            ElseIf tpUnidTransp = "3" Then
                tpUnidTransp = "Pallet"
            ElseIf tpUnidTransp = "4" Then
                tpUnidTransp = "Outros"
            Else
                tpUnidTransp = ""
            End If
            PDFTexto(fX + 420, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, tpUnidTransp)

            fY -= 2
            ' The dotted rule is drawn 2 points below fY, so it sits 4 points under the text
            ' baseline.
            PDFLinha(fX, fY - 2, fLargura - 40, fY - 2, True)
        Next

        ' Same layout as the CTe loop, with rows paired by index to the infNFe elements.
        For mvarIndice = 0 To fDS.Tables("InfNFe").Rows.Count - 1
            tpUnidTransp = ""
            fY -= 10

            CabecalhoDocumentos()

            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "NFe - ")
            PDFTexto(fX + 20, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, Mid(fCommander.ValNull(fDS.Tables("InfNFe").Rows(mvarIndice)("chNFe"), 0), 26, 9).TrimStart("0"))
            PDFTexto(fX + 68, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("InfNFe").Rows(mvarIndice)("chNFe"))

            tpUnidTransp = BuscaDadoByTag(fXml, "infNFe/infUnidTransp", "tpUnidTransp", mvarIndice)
            If tpUnidTransp = "1" Then
                tpUnidTransp = "Rodoviário Tração"
            ElseIf tpUnidTransp = "2" Then
                tpUnidTransp = "Rodoviário Reboque"
            Else
                tpUnidTransp = ""
            End If
            PDFTexto(fX + 280, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, tpUnidTransp)

            ' This path also searches descendants, so the first infUnidCarga under the first
            ' infUnidTransp of that infNFe is found.
            tpUnidTransp = BuscaDadoByTag(fXml, "infNFe/infUnidTransp/infUnidCarga", "tpUnidCarga", mvarIndice)
            If tpUnidTransp = "1" Then
                tpUnidTransp = "Container"
            ElseIf tpUnidTransp = "2" Then
                tpUnidTransp = "ULD"
            ElseIf tpUnidTransp = "3" Then
                tpUnidTransp = "Pallet"
            ElseIf tpUnidTransp = "4" Then
                tpUnidTransp = "Outros"
            Else
                tpUnidTransp = ""
            End If
            PDFTexto(fX + 420, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, tpUnidTransp)

            fY -= 2
            PDFLinha(fX, fY - 2, fLargura - 40, fY - 2, True)
        Next

        'Informacoes Adicionais
        Dim mvarInformacaoAdicional As String
        Dim fInfAdFisco As String

        fInfAdFisco = ""
        ' Each row overwrites the previous one, so only the last infAdic row's infCpl and
        ' infAdFisco are kept, joined by a space and trimmed.
        For mvarIndice = 0 To fDS.Tables("infAdic").Rows.Count - 1
            fInfAdFisco = Trim(fDS.Tables("infAdic").Rows(mvarIndice)("infCpl") & " " & fDS.Tables("infAdic").Rows(mvarIndice)("infAdFisco"))
        Next

        ' CIOT numbers are appended as a sentence. Example: "Carga seca" with CIOTs 111 and 222
        ' becomes "Carga seca. CIOT 111, 222."
        If fDS.Tables("infCIOT").Rows.Count > 0 Then

            If Trim(fInfAdFisco) <> "" And Right(Trim(fInfAdFisco), 1) <> "." Then
                fInfAdFisco = fInfAdFisco & "."
            End If

            If Trim(fInfAdFisco) <> "" Then
                fInfAdFisco = fInfAdFisco & " "
            End If

            ' A period and a space are added only when there is already text, so a document with
            ' no other text starts directly with "CIOT".
            fInfAdFisco = fInfAdFisco & "CIOT "
            For mvarIndice = 0 To fDS.Tables("infCIOT").Rows.Count - 1
                If mvarIndice <> 0 Then
                    fInfAdFisco = fInfAdFisco & ", "
                End If
                fInfAdFisco = fInfAdFisco & Trim(fDS.Tables("infCIOT").Rows(mvarIndice)("CIOT"))
            Next
            fInfAdFisco = fInfAdFisco & "."

        End If

        ' The trip start is appended as the final sentence. Continuing the example: "Carga seca.
        ' CIOT 111, 222. Início da viagem 05/03/2024 08:00:00."
        If fCommander.ValNull(fDS.Tables("ide").Rows(0)("dhIniViagem"), "") <> "" Then

            If Trim(fInfAdFisco) <> "" And Right(Trim(fInfAdFisco), 1) <> "." Then
                fInfAdFisco = fInfAdFisco & "."
            End If

            If Trim(fInfAdFisco) <> "" Then
                fInfAdFisco = fInfAdFisco & " "
            End If

            fInfAdFisco = fInfAdFisco & "Início da viagem " & Format(CDate(fDS.Tables("ide").Rows(0)("dhIniViagem")), "dd/MM/yyyy") & " " & Format(CDate(fDS.Tables("ide").Rows(0)("dhIniViagem")), "HH:mm:ss") & "."
        End If

        ' Gap before the observations. The check below may move them to a new page.
        fY -= 28
        FimDaFolha()

        ' Title of the observations block. It is repeated on each new page that the block reaches.
        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Observações")
        PDFLinha(fX, fY - 2, fLargura - 40, fY - 2, False)
        ' Each pass prints the next slice of up to 111 characters. ProcuraBrancoTexto removes that
        ' slice from fInfAdFisco, and the loop stops when nothing but blanks remains. The loop
        ' always runs once, so empty text still produces one blank line.
        Do
            fY -= 10

            ' After a page break, the title and rule are redrawn, and the text continues 10 points
            ' below them.
            If FimDaFolha() Then
                PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Observações")
                PDFLinha(fX, fY - 2, fLargura - 40, fY - 2, False)
                fY -= 10
            End If

            ' Courier is monospaced, so the 111-character slice width maps to a fixed line length
            ' on the page.
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.COURIER, 8, PDF_Alinhamento.Left, PDF_Tipo.Normal, ProcuraBrancoTexto(fInfAdFisco, 111))

        Loop While Trim(fInfAdFisco) <> ""

        ' Both the document and the stream must be closed so that the temporary file is complete
        ' before PdfReader opens it.
        fPDF.Close()
        fs.Close()

        ' Reopens the finished temporary PDF to learn the page count and stamp onto each page.
        Dim reader As New PdfReader(fArquivo & ".tmp")

        Using stream As New FileStream(fArquivo, FileMode.Create, FileAccess.Write, FileShare.None)
            Using stamper As New PdfStamper(reader, stream)
                Dim totalPaginas As Integer = reader.NumberOfPages
                Dim i As Integer

                ' Writes "i/total" centred at x 150, 10 points below the FL label, which is inside
                ' the grey box that starts at fX+122 = 142. Example: three pages get 1/3, 2/3 and
                ' 3/3.
                For i = 1 To totalPaginas
                    Dim f_10 As iTextSharp.text.Font = FontFactory.GetFont(iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Tipo.Normal)
                    ' PDF_Alinhamento.Centro is passed as the ColumnText alignment, and
                    ' PDF_Tipo.Normal was used above as the font style.
                    ColumnText.ShowTextAligned(stamper.GetOverContent(i), PDF_Alinhamento.Centro, New Phrase(String.Format("{0}/{1}", i, totalPaginas), f_10), 150, mFYnumeroFolhas - 10, 0)
                Next i
            End Using
        End Using

        ' Fecha os arquivos
        reader.Close()

        ' The temporary file is deleted only after the reader is closed; an open reader could keep
        ' the file locked.
        If System.IO.File.Exists(fArquivo & ".tmp") = True Then
            System.IO.File.Delete(fArquivo & ".tmp")
        End If

    End Sub

    ''' <summary>
    ''' Draws the complete page header from fY downward: logo, QR code, emitter data, the
    ''' identification grid, the road-cargo block with barcode or status text, totals, protocol and
    ''' access key. It records mFYnumeroFolhas and returns with fY 17 points below the key line and
    ''' fX back at the margin. Processar calls it for page 1 and FimDaFolha calls it for every later
    ''' page.
    ''' </summary>
    Public Sub Cabecalho()
        Dim fCNPJForn As String

        fY -= 20

        If Not Debugger.IsLogging Then
            If Not fLogo Is Nothing Then
                ' PDFImagem scales the logo to fit a 70x60 box whose bottom edge is 50 points
                ' below the current fY, and centres it in that box.
                PDFImagem(fLogo, fX, fY - 50, 70, 60, False)
            End If
        End If

        ' The QR code needs an infMDFeSupl row, and it is never drawn in mirror mode. Both
        ' conditions are evaluated because And does not short-circuit.
        If fDS.Tables("infMDFeSupl").Rows.Count > 0 And Not fEspelho Then
            Dim fQrCode As New MessagingToolkit.Barcode.BarcodeEncoder
            fQrCode.Width = 90
            fQrCode.Height = 90
            fQrCode.MarginSize = 0
            ' The 90x90 image is placed at fX+425, with its top edge level with the current fY.
            fBarra = fQrCode.Encode(CType(1, MessagingToolkit.Barcode.BarcodeFormat), fDS.Tables("infMDFeSupl").Rows(0)("qrCodMDFe"))
            PDFImagem(fBarra, fX + 425, fY - fQrCode.Height, fQrCode.Width, fQrCode.Height, False)
        End If

        ' The access-key barcode is encoded on every header but drawn only in the
        ' production-environment branch below, when the document is not cancelled.
        Dim fBarCode As New MessagingToolkit.Barcode.BarcodeEncoder
        fBarCode.Width = 320
        fBarCode.Height = 60
        fBarCode.MarginSize = 0

        ' The encoder format depends on whether the key is all digits.
        If IsNumeric(fChave) Then
            fBarra = fBarCode.Encode(CType(33, MessagingToolkit.Barcode.BarcodeFormat), fChave)
        Else
            fBarra = fBarCode.Encode(CType(31, MessagingToolkit.Barcode.BarcodeFormat), fChave)
        End If

        ' Emitter text starts 75 points right of the margin: the 70-point logo box plus a 5-point
        ' gap.
        fX = fX + 70 + 5
        fY -= 8
        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("emit").Rows(0)("xNOME"))
        fY -= 8

        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("enderemit").Rows(0)("xLGR") & ", " & fDS.Tables("enderemit").Rows(0)("NRO") & " - " & fDS.Tables("enderemit").Rows(0)("xbairro"))

        fY -= 8
        ' Example: CEP 01310100 prints as 01.310-100.
        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, Format(CDbl(fDS.Tables("enderemit").Rows(0)("cep")), "00\.000\-000") & " - " & fDS.Tables("enderemit").Rows(0)("xmun") & " - " & fDS.Tables("enderemit").Rows(0)("UF"))


        ' A 10-digit phone uses the 4+4 pattern, and any other length uses the 5+4 pattern.
        ' Example: 1133334444 prints as (11) 3333-4444, and 11933334444 as (11) 93333-4444.
        If Len(fDS.Tables("enderemit").Rows(0)("fone")) = 10 Then
            fY -= 8
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Fone: " & Format(CDbl(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), 0)), "\(00\) 0000\-0000"))
        Else
            fY -= 8
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Fone: " & Format(CDbl(fCommander.ValNull(fDS.Tables("enderemit").Rows(0)("fone"), 0)), "\(00\) 00000\-0000"))
        End If

        fY -= 8

        ' A positive CNPJ is printed as a company number. Otherwise the emitter's CPF is printed,
        ' or zeros if it is null.
        If CDbl(fCommander.ValNull(fDS.Tables("emit").Rows(0)("CNPJ"), 0)) > 0 Then
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "CNPJ:")
            fCNPJForn = fDS.Tables("emit").Rows(0)("CNPJ").ToString.PadLeft(14, "0")
            fCNPJForn = String.Format("{0}.{1}.{2}/{3}-{4}", fCNPJForn.Substring(0, 2), fCNPJForn.Substring(2, 3), fCNPJForn.Substring(5, 3), fCNPJForn.Substring(8, 4), fCNPJForn.Substring(12, 2))
            PDFTexto(fX + 22, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCNPJForn)
            fCNPJForn = ""
        Else
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "CPF:")
            PDFTexto(fX + 20, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, Format(CDbl(fCommander.ValNull(fDS.Tables("emit").Rows(0)("CPF"), 0)), "000\.000\.000\-00"))
        End If

        PDFTexto(fX + 95, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "IE:")
        PDFTexto(fX + 105, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("emit").Rows(0)("IE"))

        PDFTexto(fX + 159, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "RNTRC:")
        ' The RNTRC value is printed only when infANTT has a row; otherwise only the label
        ' appears.
        If fDS.Tables("infANTT").Rows.Count > 0 Then
            PDFTexto(fX + 187, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fCommander.ValNull(fDS.Tables("infANTT").Rows(0)("RNTRC"), ""))
        End If

        fY -= 20
        ' Restores the margin that Processar and FimDaFolha expect after the header.
        fX = fMargemPadraoEsquerda

        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "DAMDFE")
        PDFTexto(fX + 31, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "- Documento Auxiliar de Manifesto Eletrônico de Documentos Fiscais")
        fY -= 10

        ' The grey cells are drawn before their labels, so the text lands on top of the fill.
        PDFRetanguloFundo(fX, fY - 20, 120, 20, BaseColor.LightGray)
        PDFRetanguloFundo(fX + 122, fY - 20, 40, 20, BaseColor.LightGray)
        PDFRetanguloFundo(fX + 164, fY - 20, 100, 20, BaseColor.LightGray)
        PDFRetanguloFundo(fX + 266, fY - 20, 50, 20, BaseColor.LightGray)
        PDFRetanguloFundo(fX + 318, fY - 20, 50, 20, BaseColor.LightGray)

        fY -= 8

        PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Modelo")
        PDFTexto(fX + 42, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Série")
        PDFTexto(fX + 82, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Número")
        PDFTexto(fX + 124, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "FL")
        ' The stamping pass after close uses this baseline to place the page numbers in the FL
        ' cell.
        mFYnumeroFolhas = fY

        PDFTexto(fX + 166, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Data e hora de Emissão")
        PDFTexto(fX + 268, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "UF Carreg.")
        PDFTexto(fX + 320, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "UF Descarreg.")
        fY -= 9

        PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("ide").Rows(0)("mod"))
        PDFTexto(fX + 42, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("ide").Rows(0)("serie"))
        PDFTexto(fX + 82, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fDS.Tables("ide").Rows(0)("nMDF"))
        ' The emission timestamp is printed as "dd/MM/yyyy HH:mm:ss", for example 05/03/2024
        ' 14:07:09.
        PDFTexto(fX + 166, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "dd/MM/yyyy") & " " & Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "HH:mm:ss"))
        PDFTexto(fX + 268, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("ide").Rows(0)("UFIni"))
        PDFTexto(fX + 320, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fDS.Tables("ide").Rows(0)("UFFim"))
        fY -= 3
        fY -= 15

        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Modelo Rodoviário de Carga")
        fY -= 10
        PDFRetanguloFundo(fX, fY - 20, 60, 20, BaseColor.LightGray)
        PDFRetanguloFundo(fX + 62, fY - 20, 60, 20, BaseColor.LightGray)
        PDFRetanguloFundo(fX + 124, fY - 20, 100, 20, BaseColor.LightGray)

        ' A tpAmb of 1 takes the production branch: the barcode, or "CANCELADO" for status 3 or 4.
        ' Mirror mode does not change this branch.
        If fDS.Tables("ide").Rows(0)("tpAmb") = 1 Then

            If mStatusCancelar = 3 Or mStatusCancelar = 4 Then
                PDFTexto(fX + 251, fY - 15, iTextSharp.text.FontFactory.HELVETICA, 20, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "CANCELADO")

            Else
                PDFImagem(fBarra, fX + 230, fY - 44, 320, 60, False)

            End If
        Else

            ' Outside production, mirror mode prints "ESPELHO" whatever the status. Otherwise it
            ' prints "CANCELADO" or "HOMOLOGAÇÃO".
            If Not fEspelho Then
                If mStatusCancelar = 3 Or mStatusCancelar = 4 Then
                    PDFTexto(fX + 251, fY - 15, iTextSharp.text.FontFactory.HELVETICA, 20, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "CANCELADO")
                Else
                    PDFTexto(fX + 251, fY - 15, iTextSharp.text.FontFactory.HELVETICA, 20, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "HOMOLOGAÇÃO")
                End If
            Else
                PDFTexto(fX + 251, fY - 15, iTextSharp.text.FontFactory.HELVETICA, 20, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "ESPELHO")
            End If
        End If
        PDFTexto(fX + 251, fY + 10, iTextSharp.text.FontFactory.HELVETICA, 6, PDF_Alinhamento.Left, PDF_Tipo.Normal, "CONTROLE DO FISCO")
        fY -= 8
        PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Qtd. CTe")
        PDFTexto(fX + 64, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Qtd. NFe")

        ' cUnid 1 labels the weight in kilograms and 2 in tonnes. Any other value leaves the
        ' column untitled, but the weight is still printed.
        If fCommander.ValNull(fDS.Tables("tot").Rows(0)("cUnid"), "**") = 1 Then
            PDFTexto(fX + 126, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Peso Total (Kg)")
        End If

        If fCommander.ValNull(fDS.Tables("tot").Rows(0)("cUnid"), "**") = 2 Then
            PDFTexto(fX + 126, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Peso Total (TON)")
        End If

        fY -= 9

        PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fCommander.ValNull(fDS.Tables("tot").Rows(0)("qCTe"), "**"))
        PDFTexto(fX + 64, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, fCommander.ValNull(fDS.Tables("tot").Rows(0)("qNFe"), "**"))
        ' As with the toll value, '.' is swapped for ',' before CDbl. Up to four decimals are
        ' kept, for example 12500.5 prints as 12.500,5.
        PDFTexto(fX + 126, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, Format(CDbl(Replace(fDS.Tables("tot").Rows(0)("qCarga"), ".", ",")), "##,###,##0.####"))

        fY -= 3
        fY -= 20

        PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Protocolo de autorização")
        PDFTexto(fX + 251, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Chave de acesso")

        fY -= 8

        ' The black contingency box replaces the protocol line when emission type is not 1 and no
        ' matching protocol was found.
        If fCommander.ValNull(fDS.Tables("ide").Rows(0)("TpEmis"), "") <> 1 And fCommander.ValNull(fProtocolo, "") = "" Then

            PDFRetanguloFundo(fX, fY - 11, 224, 18, BaseColor.BLACK)

            PDFTextoCor(fX + 1, fY - 1, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Left, PDF_Tipo.Negrito, BaseColor.WHITE, "EMISSÃO EM CONTINGÊNCIA.")
            PDFTextoCor(fX + 120, fY - 1, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, BaseColor.WHITE, "Obrigatório a autorização em")
            ' The deadline text repeats the emission timestamp that the 168-hour period counts
            ' from.
            PDFTextoCor(fX + 1, fY - 9, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, BaseColor.WHITE, "168 horas após esta emissão (" & Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "dd/MM/yyyy") & " " & Format(CDate(fDS.Tables("ide").Rows(0)("dhEmi")), "HH:mm:ss") & ")")

        Else
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, fProtocolo & " - " & fdhProtocolo)
        End If

        If Not fEspelho Then
            ' Characters 5 to 48 of the Id are printed in eleven groups of four separated by
            ' spaces. These are the same 44 characters as fChave when the Id has no separators.
            PDFTexto(fX + 251, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Normal, Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 5, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 9, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 13, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 17, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 21, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 25, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 29, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 33, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 37, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 41, 4) & " " & Mid(fDS.Tables("infMDFe").Rows(0)("Id"), 45, 4))
        End If

        fY -= 9
        PDFTexto(fX + 251, fY, iTextSharp.text.FontFactory.HELVETICA, 6, PDF_Alinhamento.Left, PDF_Tipo.Normal, "Consulte em")
        PDFTexto(fX + 286, fY, iTextSharp.text.FontFactory.HELVETICA, 6, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "https://dfe-portal.svrs.rs.gov.br/MDFE/Consulta")

        ' Leaves room below the header before the first section starts.
        fY -= 17
    End Sub

    ''' <summary>
    ''' Draws the linked-document column titles when forced, or when FimDaFolha has just started a
    ''' new page. Or does not short-circuit, so FimDaFolha is evaluated even on forced calls.
    ''' </summary>
    Public Sub CabecalhoDocumentos(Optional ByVal byCabecalho As Boolean = False)
        If FimDaFolha() Or byCabecalho Then
            PDFTexto(fX, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Informações dos documentos fiscais vinculados ao manifesto")
            PDFTexto(fX + 280, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Informações da unidade de transporte")
            PDFTexto(fX + 420, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Informações da unidade de carga")
            fY -= 2
            PDFLinha(fX, fY - 2, fLargura - 40, fY - 2, True)

            ' After a page break, the row being drawn moves 10 points down to clear the repeated
            ' titles. A forced call relies on the caller to lower fY before its first row.
            If Not byCabecalho Then
                fY -= 10
            End If
        End If
    End Sub

    ''' <summary>
    ''' Insurance column titles, drawn on force or after a page break. Unlike CabecalhoDocumentos,
    ''' it never moves fY itself.
    ''' </summary>
    Public Sub CabecalhoSeguro(Optional ByVal byCabecalho As Boolean = False)
        If FimDaFolha() Or byCabecalho Then
            PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "CNPJ Seguradora")
            PDFTexto(fX + 85, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Seguradora")
            PDFTexto(fX + 225, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Nº Apólice")
            PDFTexto(fX + 320, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Nº Averbação")
        End If
    End Sub

    ''' <summary>
    ''' Toll column titles with a solid rule 2 points below. FimDaFolha is checked first, as in the
    ''' other header routines.
    ''' </summary>
    Public Sub CabecalhoValePedagio(Optional ByVal byCabecalho As Boolean = False)
        If FimDaFolha() Or byCabecalho Then
            PDFTexto(fX + 2, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Responsável CNPJ") 'CNPJPg
            PDFTexto(fX + 80, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Fornecedor CNPJ") 'CNPJForn
            PDFTexto(fX + 153, fY, iTextSharp.text.FontFactory.HELVETICA, 7, PDF_Alinhamento.Left, PDF_Tipo.Negrito, "Nº Comprovante") 'nCompra
            PDFLinha(fX, fY - 2, fX + 224, fY - 2, False)
        End If
    End Sub

    ''' <summary>
    ''' Returns True and starts a new page when fY has dropped below 30 points. Callers use the
    ''' result to redraw their section titles. Only content drawn between checks is affected, so a
    ''' single row may still be drawn below 30.
    ''' </summary>
    Public Function FimDaFolha() As Boolean
        Dim fFim As Boolean = False

        ' Example: a row at fY 25 triggers the break. "CONTINUA NA PRÓXIMA PÁGINA" is
        ' right-aligned at x 555 on the old page, and fY restarts at 842 for the new header.
        If fY < 30 Then
            fFim = True
            PDFTexto(fLargura - 40, fY, iTextSharp.text.FontFactory.HELVETICA, 8, PDF_Alinhamento.Right, PDF_Tipo.Negrito, "CONTINUA NA PRÓXIMA PÁGINA")
            fY = fAltura

            ' NewPage must come before Cabecalho so that the header is drawn on the new page.
            fPDF.NewPage()
            Cabecalho()
        End If

        Return fFim
    End Function

    ''' <summary>
    ''' Closes the document and stream and ignores any errors, such as either one already being
    ''' closed by Processar.
    ''' </summary>
    Public Sub Dispose()
        Try
            fPDF.Close()
        Catch e As Exception

        End Try

        Try
            If fs IsNot Nothing Then
                fs.Close()
            End If
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws one line of black text at an absolute baseline point. The font is requested at size 60
    ''' only to obtain its BaseFont; the real size comes from byTamanho in SetFontAndSize.
    ''' </summary>
    Public Sub PDFTexto(ByVal x As Single, ByVal y As Single, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byTexto As String)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent
        contentByte.SetColorFill(iTextSharp.text.BaseColor.BLACK)

        contentByte.BeginText()
        ' byTipo is passed as the font style, so PDF_Tipo values map directly to iTextSharp style
        ' flags.
        Dim times As iTextSharp.text.Font = FontFactory.GetFont(byFonte, 60, byTipo)
        contentByte.SetFontAndSize(times.BaseFont, byTamanho)
        contentByte.ShowTextAligned(byAlinhamento, byTexto, x, y, 0)
        contentByte.EndText()
    End Sub

    ''' <summary>
    ''' Same as PDFTexto but with a caller-chosen fill colour, used for the white text on the black
    ''' contingency box.
    ''' </summary>
    Public Sub PDFTextoCor(ByVal x As Single, ByVal y As Single, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byColor As BaseColor, ByVal byTexto As String)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent
        contentByte.SetColorFill(byColor)

        contentByte.BeginText()
        Dim times As iTextSharp.text.Font = FontFactory.GetFont(byFonte, 60, byTipo, byColor)
        contentByte.SetFontAndSize(times.BaseFont, byTamanho)
        contentByte.ShowTextAligned(byAlinhamento, byTexto, x, y, 0)
        contentByte.EndText()
    End Sub

    ''' <summary>
    ''' Lays out wrapped text inside the box from (x, y) to (x+w, y+h). Line height is
    ''' byEspacoEntreLinhas times the font size, because the fixed leading is zero.
    ''' </summary>
    Public Sub PDFParagrafo(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal byIndentar As Single, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byTexto As String, Optional ByVal byEspacoEntreLinhas As Single = 0.8, Optional ByVal byMultiline As Boolean = False)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent
        Dim ct As ColumnText = New ColumnText(contentByte)

        ct.SetSimpleColumn(x, y, x + w, y + h)
        ct.Alignment = byAlinhamento

        Dim times As iTextSharp.text.Font = FontFactory.GetFont(byFonte, byTamanho, byTipo)
        Dim p1 As Paragraph = New Paragraph(byTexto, times)
        p1.Alignment = byAlinhamento
        p1.Leading = 0
        p1.MultipliedLeading = byEspacoEntreLinhas
        ct.Indent = byIndentar

        ' AddElement uses composite mode, which keeps the paragraph's own alignment and leading.
        ' AddText uses text mode, where the column's alignment applies.
        If byMultiline Then
            ct.AddElement(p1)

        Else
            ct.AddText(p1)

        End If
        ct.Go()
    End Sub

    ''' <summary>
    ''' Places a System.Drawing image in a byWidth x byHeight box whose lower-left corner is (x, y).
    ''' ImagemBytes converts the image to PNG bytes first.
    ''' </summary>
    Public Sub PDFImagem(ByVal byImagem As System.Drawing.Image, ByVal x As Single, ByVal y As Single, ByVal byWidth As Single, ByVal byHeight As Single, Optional ByVal byBorda As Boolean = False)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent
        Dim iTextImage As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(ImagemBytes(byImagem, System.Drawing.Imaging.ImageFormat.Png))

        If byBorda = True Then
            PDFRetangulo(x, y, byWidth, byHeight)
            iTextImage.Border = 15
            iTextImage.BorderWidth = 3
            iTextImage.BorderColor = BaseColor.RED
        End If

        ' ScaleToFit keeps the aspect ratio, so the image may fill only one dimension of the box.
        iTextImage.ScaleToFit(byWidth, byHeight)

        ' Centres the scaled image in the box. Example: a 90x45 result in a 90x90 box is raised by
        ' (90-45)/2 = 22.5 points.
        iTextImage.SetAbsolutePosition(x + (byWidth - iTextImage.ScaledWidth) / 2, y + (byHeight - iTextImage.ScaledHeight) / 2)
        contentByte.AddImage(iTextImage)
    End Sub

    ''' <summary>
    ''' Strokes a rectangle outline 0.5 points wide, optionally dashed.
    ''' </summary>
    Public Sub PDFRetangulo(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, Optional ByVal byPontilhado As Boolean = False)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent

        contentByte.SetLineWidth(0.5F)
        contentByte.SetGrayStroke(0.0F)
        contentByte.Rectangle(x, y, w, h)
        ' The dash is set before Stroke and reset right after, so later strokes on the shared
        ' content are solid.
        If byPontilhado Then contentByte.SetLineDash(1, 1)
        contentByte.Stroke()
        If byPontilhado Then contentByte.SetLineDash(0)
    End Sub

    ''' <summary>
    ''' Fills a box by stroking one horizontal line as thick as the box is tall. This leaves the
    ''' line width at byHeight until the next helper sets it again.
    ''' </summary>
    Public Sub PDFRetanguloFundo(ByVal x As Single, ByVal y As Single, ByVal byWidht As Single, ByVal byHeight As Single, ByVal byColor As BaseColor)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent
        ' Moves the line to the box's vertical centre. Example: y 100 and height 20 give a
        ' 20-point stroke at y 110, which covers 100 to 120.
        y = y + byHeight / 2

        contentByte.SetLineWidth(byHeight)
        contentByte.SetGrayStroke(0.0F)
        contentByte.MoveTo(x, y)
        contentByte.LineTo(x + byWidht, y)
        ' The colour is set after SetGrayStroke, so byColor is the one that takes effect.
        contentByte.SetColorStroke(byColor)
        contentByte.Stroke()
    End Sub

    ''' <summary>
    ''' Draws a 0.5-point line, optionally dashed, from (x, y) to (xTo, yTo).
    ''' </summary>
    Public Sub PDFLinha(ByVal x As Single, ByVal y As Single, Optional ByVal xTo As Single = 0, Optional ByVal yTo As Single = 0, Optional ByVal byPontilhado As Boolean = False)
        Dim contentByte As PdfContentByte = fPDFWriter.DirectContent

        ' A target of 0 means "same as the start", so a line cannot end exactly at coordinate 0.
        If yTo = 0 Then yTo = y
        If xTo = 0 Then xTo = x

        contentByte.SetLineWidth(0.5)
        contentByte.SetGrayStroke(0.0)
        contentByte.MoveTo(x, y)
        contentByte.LineTo(xTo, yTo)
        If byPontilhado Then contentByte.SetLineDash(1, 1)
        contentByte.Stroke()
        If byPontilhado Then contentByte.SetLineDash(0)
    End Sub

    ''' <summary>
    ''' Pads or cuts a value to exactly byTamanho characters. "N" right-aligns it with leading
    ''' spaces, and any other type left-aligns it. Example: CFixo("42", 5, "N") returns "   42".
    ''' DBNull becomes an all-space field.
    ''' </summary>
    Public Function CFixo(ByVal byValor As Object, ByVal byTamanho As Integer, ByVal byTipo_T_N As String) As String
        Dim mvarRetornar As String

        If IsDBNull(byValor) Then byValor = ""
        mvarRetornar = Mid(byValor, 1, byTamanho)

        ' Values longer than byTamanho were already cut by Mid, so Space never receives a negative
        ' count.
        If byTipo_T_N = "N" Then
            mvarRetornar = Space(byTamanho - Len(mvarRetornar)) & mvarRetornar
        Else
            mvarRetornar = mvarRetornar & Space(byTamanho - Len(mvarRetornar))
        End If

        Return mvarRetornar
    End Function

    ''' <summary>
    ''' Prints text wrapped at byQtdeCaracteresLinha characters and lowers the caller's byPosicaoY
    ''' by byEspacamentoEntreLinhas for each printed line. Example with limit 10 and "abc defgh
    ''' ijklmnopqrstu": it prints "abc defgh", then "ijklmnopqr", then "stu", lowering Y by three
    ''' spacings.
    ''' </summary>
    Private Sub QuebraLinha(ByVal byPosicaoX As Integer, ByRef byPosicaoY As Integer, ByVal byFonte As String, ByVal byTamanho As Single, ByVal byAlinhamento As Integer, ByVal byTipo As Integer, ByVal byTexto As String, ByVal byQtdeCaracteresLinha As Integer, ByVal byEspacamentoEntreLinhas As Integer)
        Dim mvarLinhas() As String
        Dim mvarPalavras() As String
        Dim mvarPosicao As Long = 1
        Dim mvarLinha As String = ""

        'Quebra byTexto em linhas em função do Sinal de "Enter" digitado na GField
        mvarLinhas = Split(byTexto, vbNewLine, , vbTextCompare)
        ' Explicit line breaks are kept. Each line is wrapped on its own.
        For mvarIndiceLinha = 0 To UBound(mvarLinhas)

            ' A line that fits is printed whole, with no word splitting.
            If Len(mvarLinhas(mvarIndiceLinha)) <= byQtdeCaracteresLinha Then
                PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, mvarLinhas(mvarIndiceLinha))
                byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
            Else

                mvarLinha = ""
                mvarPalavras = Split(mvarLinhas(mvarIndiceLinha), " ", , vbTextCompare)

                ' Words are added greedily while the line plus a space plus the next word stays
                ' within the limit.
                For mvarIndicePalavras = 0 To UBound(mvarPalavras)
                    If (mvarLinha = "" And Len(mvarPalavras(mvarIndicePalavras)) <= byQtdeCaracteresLinha) Or Len(mvarLinha & " " & mvarPalavras(mvarIndicePalavras)) <= byQtdeCaracteresLinha Then
                        If mvarLinha <> "" Then mvarLinha = mvarLinha & " "
                        mvarLinha = mvarLinha & mvarPalavras(mvarIndicePalavras)

                    Else

                        ' A word longer than the limit on an empty line is printed in full-width
                        ' chunks, and its leftover tail starts the next line.
                        If mvarLinha = "" Then
                            mvarPosicao = 1
                            Do While Len(Mid(mvarPalavras(mvarIndicePalavras), mvarPosicao, Len(mvarPalavras(mvarIndicePalavras)))) > byQtdeCaracteresLinha
                                PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, Mid(mvarPalavras(mvarIndicePalavras), mvarPosicao, byQtdeCaracteresLinha))
                                byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
                                mvarPosicao = mvarPosicao + byQtdeCaracteresLinha
                            Loop
                            mvarLinha = Mid(mvarPalavras(mvarIndicePalavras), mvarPosicao, Len(mvarPalavras(mvarIndicePalavras)))

                        Else
                            PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, mvarLinha)
                            byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
                            mvarLinha = ""
                            ' Stepping the loop index back makes the word that did not fit be
                            ' tried again on the now-empty line.
                            mvarIndicePalavras = mvarIndicePalavras - 1
                        End If
                    End If
                Next
                ' The last part of a long line is printed before the next line is read.
                If mvarLinha <> "" Then
                    PDFTexto(byPosicaoX, byPosicaoY, byFonte, byTamanho, byAlinhamento, byTipo, mvarLinha)
                    byPosicaoY = byPosicaoY - byEspacamentoEntreLinhas
                    mvarLinha = ""
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Cuts the next printable slice of at most byTamanho characters off byTexto (ByRef) and
    ''' returns it. Example with "abc ** def": "**" sits at 5, the cut falls at 7, the slice "abc **
    ''' " becomes "abc" after " ** " is removed, and "def" remains.
    ''' </summary>
    Public Function ProcuraBrancoTexto(ByRef byTexto As String, ByVal byTamanho As Long) As String
        Dim mvarPosicao As Long

        ' A "**" marker inside the first byTamanho characters forces a break right after it.
        mvarPosicao = InStr(1, byTexto, "**", vbTextCompare)
        ' Without a usable marker, the cut falls on the last space at or before byTamanho, so
        ' words are not split.
        If mvarPosicao > byTamanho Or mvarPosicao = 0 Then
            mvarPosicao = InStrRev(byTexto, " ", byTamanho, vbTextCompare)
        Else
            mvarPosicao = mvarPosicao + 2
        End If

        ' No space found means a hard cut at exactly byTamanho characters.
        If mvarPosicao = 0 Then
            ProcuraBrancoTexto = Replace(Mid(byTexto, 1, byTamanho), " ** ", "", , , vbTextCompare)
            byTexto = Mid(byTexto, byTamanho + 1)

        Else
            ProcuraBrancoTexto = Replace(Mid(byTexto, 1, mvarPosicao), " ** ", "", , , vbTextCompare)
            byTexto = Mid(byTexto, mvarPosicao + 1)

        End If
        ' Makes sure the caller's PDFTexto always receives a string, never Nothing.
        If ProcuraBrancoTexto Is Nothing Then ProcuraBrancoTexto = ""
    End Function

    ''' <summary>
    ''' Prints a branch-specific consultation text, or two fixed default lines, centred at fX+456.5.
    ''' fY + 13 is an expression, so QuebraLinha's ByRef changes do not reach fY.
    ''' </summary>
    Public Sub site(ByVal byFilial As Integer)

        ' The configuration key is the branch code padded to seven digits plus a suffix. Example:
        ' branch 12 gives "0000012NFENormalTexto".
        If fCommander.BuscaEntradaPadrao(Format(byFilial, "0000000") & "NFENormalTexto", fDb) <> "" Then
            QuebraLinha(fX + 456.5, fY + 13, iTextSharp.text.FontFactory.COURIER, 6, PDF_Alinhamento.Centro, PDF_Tipo.Negrito, fCommander.BuscaEntradaPadrao(Format(byFilial, "0000000") & "NFENormalTexto", fDb), 65, 9)

        Else
            PDFTexto(fX + 456.5, fY + 13, iTextSharp.text.FontFactory.COURIER, 6, PDF_Alinhamento.Centro, PDF_Tipo.Negrito, "Consulta de autenticidade no portal nacional da NF-e")
            PDFTexto(fX + 456.5, fY + 4, iTextSharp.text.FontFactory.COURIER, 6, PDF_Alinhamento.Centro, PDF_Tipo.Negrito, "www.fazenda.gov.br/portal ou no site da Sefaz Autorizadora")

        End If

    End Sub

    ''' <summary>
    ''' Returns the inner text of the first byColuna element under a path. The path's first segment
    ''' picks the byLinha-th match (zero-based) anywhere in the document, and each later segment
    ''' picks the first descendant with that name. Any missing step returns "". The XML is parsed
    ''' again on every call.
    ''' </summary>
    Public Function BuscaDadoByTag(ByVal byXML As String, ByVal byTagName As String, ByVal byColuna As String, ByVal byLinha As Integer) As String
        Dim xmlDoc As New XmlDocument
        Dim xmlNodeElement As XmlElement
        Dim xmlElements As XmlNodeList
        Dim mvarTag() As String
        Dim mvarContador As Long

        xmlDoc.LoadXml(byXML)

        mvarTag = Split(byTagName, "/", , vbTextCompare)

        If UBound(mvarTag) = -1 Then
            Return ""
        End If

        ' Example: for "veicReboque/prop", RNTRC and byLinha 1, this selects the second
        ' veicReboque in document order.
        xmlElements = xmlDoc.GetElementsByTagName(mvarTag(0))
        If byLinha > xmlElements.Count - 1 Then
            Return ""
        End If
        xmlNodeElement = xmlElements(byLinha)

        ' Later segments search all descendants, not just direct children, so intermediate levels
        ' may be skipped.
        For mvarContador = 1 To UBound(mvarTag)
            xmlElements = xmlNodeElement.GetElementsByTagName(mvarTag(mvarContador))

            If xmlElements.Count = 0 Then
                Return ""
            End If

            xmlNodeElement = xmlElements(0)
        Next

        ' The column is also the first matching descendant, so an element of the same name nested
        ' deeper can be returned if it comes first.
        xmlElements = xmlNodeElement.GetElementsByTagName(byColuna)

        If xmlElements.Count = 0 Then
            Return ""
        End If

        xmlNodeElement = xmlElements(0)

        Return xmlNodeElement.InnerText
    End Function


End Class
