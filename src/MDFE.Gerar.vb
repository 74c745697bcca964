' Builds, signs, saves and stores the XML of one MDF-e manifest for a branch. GerarMDFE reads the
' branch, its state code, the manifest header and its related rows through Recordset queries on
' dbMDFE, and fills the shared DataSet ds table by table. Each child row is tied to its parent
' through the *_Id value read back from the parent row just after it is added. The DataSet's XML
' is loaded into an XmlDocument, suffixed table names are folded back into shared element names,
' and owner and driver elements are moved to follow capM3. The document is then signed, written
' under Caminho, inserted into CTE..MDFE and passed to validaXML, with fErrControle holding the
' manifest's Controle during validation.
Option Compare Text
Imports System.Xml
Imports CentralDranolix.Net

Partial Public Class MDFE
    ''' <summary>
    ''' Builds the manifest for the record in byTblMDFE using branch settings from byTblFilial
    ''' (Codigo, SerieMDFE, VersaoMDFE, AmbienteMDFE); byIdLote is only passed on to
    ''' CalcularChaveMDFE. Every early exit returns False: branch or state not found, no
    ''' MovimentoMDFE row, or a signing exception. Each of these reports through ImprimeNovo with
    ''' the manifest's controle. True is returned only after the XML has been saved, stored and
    ''' handed to validaXML.
    ''' </summary>
    Public Function GerarMDFE(ByVal byTblFilial As Recordset, ByVal byTblMDFE As Recordset, ByVal byIdLote As Long) As Boolean
        Dim tblMDFE As New Recordset
        Dim tblCTE As New Recordset
        Dim tblMDFENota As New Recordset
        Dim tblMDFEMunicipio As New Recordset
        Dim tblMDFEPercurso As New Recordset
        Dim tblMDFEDocumento As New Recordset
        Dim tblMDFEValePedagio As New Recordset
        Dim tblMdfeLacre As New Recordset
        Dim tblMDFELacres As New Recordset
        Dim tblMDFEUnidadeCarga As New Recordset
        Dim tblMDFEUnidadeTransporte As New Recordset
        Dim tblUf As New Recordset
        Dim qMotorista As New Recordset
        Dim qCondutorVeiculoTracao As New Recordset

        Dim dtRow As DataRow
        Dim cUF As Long
        Dim cAleat As Long
        Dim cDV As Long
        Dim cInfMDFE As Long
        ' Essegnavio is the loop counter used when condutor elements are reordered inside
        ' veicTracao after the XML is built.
        Dim Essegnavio As Long = 0
        Dim vXMLMDFE As New XmlDocument
        Dim vXMLRODO As New XmlDocument
        Dim cControleXML As String = ""

        Dim cRod As Long
        Dim codValePedagio As Long
        ' cmd is 1 and serves both as tpEmis in ide and as an argument to CalcularChaveMDFE, so
        ' the emission type inside the id and the one in ide come from the same value; changing
        ' only one place would make them disagree.
        Dim cmd As Long = CLng("1")
        Dim cXML As String
        Dim tblInsert As New Recordset

        ' Setting False first means each Exit Function and each branch that finds data missing
        ' reports failure without assigning the result again.
        GerarMDFE = False

        If tblCTE.State = 1 Then tblCTE.Close()

        ' Despite its name, tblCTE holds the issuing branch row joined to its city. The aliases
        ' CidadeIBGE and NomeCidade feed enderEmit, and UF, Documento, IE, RNTRC, names and
        ' address fields for emit also come from this row.
        tblCTE.Open("SELECT Filial.*, Cidade.CodigoMunicipioFOL AS CidadeIBGE, Cidade.Nome AS NomeCidade FROM CRP0001.dbo.Filial AS Filial INNER JOIN Cidade ON Filial.CodigoCidade = Cidade.Codigo WHERE Filial.Codigo = " & byTblFilial.Fields("Codigo"), dbMDFE, True, 0, 10, 0, "")
        If tblCTE.EOF Then
            ImprimeNovo("Filial [" & byTblFilial.Fields("Codigo") & "] não encontrada...", byTblMDFE.Fields("controle"), 0, True, True, 0)
        Else
            ' The branch UF text is looked up in UFRegiao to get CodigoIBGE, which becomes cUF in
            ' ide; single quotes are doubled so a quote in the field stays inside the SQL literal.
            tblUf.Open("SELECT * FROM UFRegiao WHERE Estado = '" & Replace(tblCTE.Fields("UF") & "", "'", "''") & "'", dbMDFE, True, 0, 10, 0, "")
            If tblUf.EOF Then
                ImprimeNovo("Codigo do IBGE para estado [" & tblCTE.Fields("UF") & "] não encontrado!", byTblMDFE.Fields("controle"), 0, True, True, 0)
            Else
                cUF = tblUf.Fields("CodigoIBGE")

                cXML = "SELECT ManifestoMDFE.*"
                cXML = cXML & " FROM ManifestoMDFE"
                cXML = cXML & " WHERE ManifestoMDFE.Controle = " & byTblMDFE.Fields("Controle")
                ' tblMDFE is the manifest header row; when the Controle has no row, none of the
                ' DataSet tables below are filled.
                tblMDFE.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                If Not tblMDFE.EOF Then
                    ' ds is shared state; clearing it first keeps rows from a previously generated
                    ' manifest out of this XML, since every table below only adds rows.
                    ds.Clear()
                    dtRow = ds.Tables("infMDFe").Rows.Add()
                    ' The id attribute is the text MDFe followed by the key computed by
                    ' CalcularChaveMDFE from the branch UF and Documento, the manifest date and
                    ' number, the lote, the series, cmd and the version.
                    dtRow("id") = "MDFe" & CalcularChaveMDFE(byTblMDFE.Fields("Controle"), tblCTE.Fields("UF"), tblMDFE.Fields("Data"), tblCTE.Fields("Documento"), tblMDFE.Fields("Numero"), byIdLote, byTblFilial.Fields("SerieMDFE"), cmd, byTblFilial.Fields("VersaoMDFE"))
                    dtRow("versao") = byTblFilial.Fields("VersaoMDFE")
                    ' infMDFe_Id is read back from the row just added and written into every
                    ' top-level child row (ide, emit, infModal, infDoc, tot, lacres, autXML,
                    ' infAdic), which is what ties them to this infMDFe row.
                    cInfMDFE = dtRow("infMDFe_Id")

                    ' tblUf is reused here for MovimentoMDFE. Numero becomes cMDF, Digito becomes
                    ' cDV, and Chave becomes cControleXML, which names the output files and is
                    ' passed to the signing routine. Without this row the function stops and
                    ' returns False.
                    tblUf.Open("SELECT Numero, Digito, Chave FROM MovimentoMDFE WHERE Controle = " & byTblMDFE.Fields("Controle"), dbMDFE, True, 0, 10, 0, "")
                    If tblUf.EOF Then
                        ImprimeNovo("Número aleatório MDFE não encontrado...", byTblMDFE.Fields("controle"), 0, True, True, 0)
                        Exit Function
                    Else
                        cAleat = tblUf.Fields("Numero")
                        cDV = tblUf.Fields("Digito")
                        cControleXML = tblUf.Fields("Chave")
                    End If

                    dtRow = ds.Tables("ide").Rows.Add()
                    ' cIDE is stored in each infMunCarrega and infPercurso row so they nest under
                    ' this ide.
                    Dim cIDE As Long = dtRow("ide_Id")
                    dtRow("infMDFe_Id") = cInfMDFE
                    dtRow("cUF") = cUF
                    dtRow("tpAmb") = byTblFilial.Fields("AmbienteMDFE")
                    dtRow("tpEmit") = tblMDFE.Fields("TipoEmitente")
                    ' mod, modal, procEmi and verProc are fixed in code, not read from the
                    ' database.
                    dtRow("mod") = 58
                    ' CDbl turns SerieMDFE into a number, so leading zeros in a text value are
                    ' dropped before the row receives it.
                    dtRow("serie") = CDbl(byTblFilial.Fields("SerieMDFE"))
                    dtRow("nMDF") = tblMDFE.Fields("Numero")
                    ' The random number is padded to eight digits: 1234 becomes 00001234, while a
                    ' value with more than eight digits keeps all of them.
                    dtRow("cMDF") = Format(cAleat, "00000000")
                    dtRow("cDV") = cDV
                    dtRow("modal") = "1"
                    ' dhEmi joins the Data field with the time of Hora formatted as HH:mm:ss,
                    ' parses that text with CDate and formats it as yyyy-MM-ddTHH:mm:ss with a
                    ' literal T; any date part held in Hora is not used.
                    dtRow("dhEmi") = Format(CDate(tblMDFE.Fields("Data") & " " & Format(tblMDFE.Fields("Hora"), "HH:mm:ss")), "yyyy-MM-ddTHH:mm:ss")
                    dtRow("tpEmis") = cmd
                    dtRow("procEmi") = 0
                    dtRow("verProc") = "3.0"
                    dtRow("UFIni") = tblMDFE.Fields("UFInicio")
                    dtRow("UFFim") = tblMDFE.Fields("UFDestino")

                    cXML = "SELECT Cidade.CodigoMunicipioFOL, Cidade.Nome"
                    cXML = cXML & " FROM ManifestoMDFEMunicipios"
                    cXML = cXML & " INNER JOIN Cidade ON Cidade.Codigo = ManifestoMDFEMunicipios.Municipio"
                    ' Only municipalities with Tipo = 0 are taken as loading points; each row
                    ' becomes one infMunCarrega under ide, in the order the query returns them.
                    cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle") & " AND Tipo = 0"
                    tblMDFEMunicipio.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                    While tblMDFEMunicipio.EOF = False
                        dtRow = ds.Tables("infMunCarrega").Rows.Add()
                        dtRow("ide_Id") = cIDE
                        dtRow("cMunCarrega") = tblMDFEMunicipio.Fields("CodigoMunicipioFOL")
                        dtRow("xMunCarrega") = tblMDFEMunicipio.Fields("Nome")
                        tblMDFEMunicipio.MoveNext()
                    End While

                    cXML = "SELECT UF"
                    cXML = cXML & " FROM ManifestoMDFEUFPercurso"
                    cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle")
                    ' Each UF row of the route becomes an infPercurso element; the query has no
                    ' ORDER BY, so the element order is whatever order the rows come back in.
                    tblMDFEPercurso.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                    While tblMDFEPercurso.EOF = False
                        dtRow = ds.Tables("infPercurso").Rows.Add()
                        dtRow("ide_Id") = cIDE
                        dtRow("UFPer") = tblMDFEPercurso.Fields("UF")
                        tblMDFEPercurso.MoveNext()
                    End While

                    dtRow = ds.Tables("emit").Rows.Add()
                    dtRow("infMDFe_Id") = cInfMDFE
                    Dim cEmit As Long = dtRow("emit_Id")
                    ' Every character other than a letter or digit is removed from the branch
                    ' Documento and the result is left-padded with zeros to 14 characters; for
                    ' example 1.234/5 gives 00000000012345.
                    dtRow("CNPJ") = System.Text.RegularExpressions.Regex.Replace(tblCTE.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                    Dim IE As String = SoNumeros(tblCTE.Fields("IE"), "")
                    ' When the value returned by SoNumeros is blank or not numeric, the emitter IE
                    ' is written as ISENTO; otherwise the numeric text is kept.
                    If Not IsNumeric(IE) Or Trim(IE) = "" Then
                        IE = "ISENTO"
                    Else
                        IE = SoNumeros(IE, "")
                    End If
                    dtRow("IE") = IE
                    ' Left caps the text at 60 characters before Trim runs, so a value with spaces
                    ' near the cut can end up shorter than 60.
                    dtRow("xNome") = Trim(Left(tblCTE.Fields("RazaoSocial"), 60))
                    dtRow("xFant") = Trim(Left(tblCTE.Fields("Nome"), 60))

                    dtRow = ds.Tables("enderEmit").Rows.Add()
                    dtRow("emit_Id") = cEmit
                    dtRow("xLgr") = Trim(Left(tblCTE.Fields("Endereco"), 60))
                    ' A blank street number is written as a single dot, so nro is never empty.
                    If Trim(Left(tblCTE.Fields("NumeroEndereco"), 60)) <> "" Then dtRow("nro") = Trim(Left(tblCTE.Fields("NumeroEndereco"), 60)) Else dtRow("nro") = "."
                    dtRow("xBairro") = Trim(Left(tblCTE.Fields("Bairro"), 60))
                    dtRow("cMun") = tblCTE.Fields("CidadeIBGE")
                    dtRow("xMun") = Trim(Left(tblCTE.Fields("NomeCidade"), 60))
                    ' The CEP is formatted as eight digits, so 1234567 becomes 01234567.
                    dtRow("CEP") = Format(CDbl(ValNull(SoNumeros(tblCTE.Fields("CEP"), ""), "**")), "00000000")
                    dtRow("UF") = Trim(Left(tblCTE.Fields("UF"), 2))
                    IE = SoNumeros(tblCTE.Fields("Fone"), "")
                    ' A blank or non-numeric phone becomes 0, which the format turns into ten
                    ' zeros; 123456789 becomes 0123456789, and numbers longer than ten digits keep
                    ' all their digits.
                    If Not IsNumeric(IE) Or Trim(IE) = "" Then IE = 0
                    dtRow("fone") = Format(CDbl(IE), "0000000000")

                    dtRow = ds.Tables("infModal").Rows.Add()
                    dtRow("infMDFe_Id") = cInfMDFE
                    dtRow("versaoModal") = byTblFilial.Fields("VersaoMDFE")
                    ' cInfModal links the single rodo row to this infModal.
                    Dim cInfModal As Long = dtRow("infModal_Id")

                    dtRow = ds.Tables("rodo").Rows.Add()
                    dtRow("infModal_Id") = cInfModal
                    ' cRod is the parent id for veicTracao, every veicReboque and the valePed row.
                    cRod = dtRow("rodo_Id")
                    ' RNTRC is formatted as eight digits, so 12345 becomes 00012345.
                    dtRow("RNTRC") = Format(CDbl(ValNull(tblCTE.Fields("RNTRC"), "**")), "00000000")

                    ' Only the first CIOT row, if any, is written; with none, rodo carries no CIOT
                    ' element.
                    tblUf.Open("SELECT CIOT FROM ManifestoMDFECIOT WHERE ControleMDFE = " & tblMDFE.Fields("Controle"), dbMDFE, True, 0, 10, 0, "")
                    If Not tblUf.EOF Then
                        dtRow("CIOT") = tblUf.Fields("CIOT")
                    End If

                    cXML = "SELECT TransportadoraVeiculo.*, Transportadora.Documento, Transportadora.TipoDocumento, Transportadora.RNTRC, Transportadora.Nome, Transportadora.IE, Transportadora.UF"
                    cXML = cXML & " FROM TransportadoraVeiculo"
                    cXML = cXML & " INNER JOIN Transportadora ON TransportadoraVeiculo.CodigoTransportadora = Transportadora.Codigo"
                    cXML = cXML & " WHERE TransportadoraVeiculo.Placa = '" & Replace(tblMDFE.Fields("Placa") & "", "'", "''") & "'"
                    ' The tractor is looked up by the manifest's Placa. When no vehicle row
                    ' matches, neither veicTracao nor any condutor is written, because the driver
                    ' query runs inside this block.
                    qCondutorVeiculoTracao.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                    If qCondutorVeiculoTracao.EOF = False Then
                        dtRow = ds.Tables("veicTracao").Rows.Add()
                        dtRow("rodo_Id") = cRod
                        Dim cVeiculoTracao As Long = dtRow("veicTracao_Id")
                        dtRow("placa") = qCondutorVeiculoTracao.Fields("Placa")
                        dtRow("tara") = qCondutorVeiculoTracao.Fields("Tara")
                        dtRow("capKG") = qCondutorVeiculoTracao.Fields("CapacidadeKG")
                        dtRow("capM3") = qCondutorVeiculoTracao.Fields("CapacidadeM3")
                        ' tpRod and tpCar are written as two-digit codes, so 3 becomes 03.
                        dtRow("tpRod") = Format(CDbl(qCondutorVeiculoTracao.Fields("TipoRodado")), "00")
                        dtRow("tpCar") = Format(CDbl(qCondutorVeiculoTracao.Fields("TipoCarroceria")), "00")
                        dtRow("UF") = qCondutorVeiculoTracao.Fields("UFLicenciado")

                        ' A prop element is added only when the vehicle owner's Documento differs
                        ' from the branch Documento. The raw stored values are compared, so the
                        ' same number with different punctuation counts as different, while Option
                        ' Compare Text makes a letter-case difference alone not count.
                        If tblCTE.Fields("documento") <> qCondutorVeiculoTracao.Fields("Documento") Then
                            dtRow = ds.Tables("prop").Rows.Add()
                            dtRow("veicTracao_Id") = cVeiculoTracao
                            dtRow("RNTRC") = Format(CDbl(ValNull(qCondutorVeiculoTracao.Fields("RNTRC"), "**")), "00000000")
                            Dim Doc As String = System.Text.RegularExpressions.Regex.Replace(qCondutorVeiculoTracao.Fields("Documento").ToString, "[^a-zA-Z0-9]", "")
                            If Doc <> "" Then
                                ' TipoDocumento 1 puts the cleaned document into CNPJ padded to 14
                                ' characters; any other value puts it into CPF padded to 11. An
                                ' empty document writes neither element.
                                If qCondutorVeiculoTracao.Fields("TipoDocumento") = 1 Then
                                    dtRow("CNPJ") = System.Text.RegularExpressions.Regex.Replace(qCondutorVeiculoTracao.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                                Else
                                    dtRow("CPF") = System.Text.RegularExpressions.Regex.Replace(qCondutorVeiculoTracao.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(11, "0"c)
                                End If
                            End If
                            Doc = ""
                            dtRow("xNome") = Trim(Left(qCondutorVeiculoTracao.Fields("Nome"), 60))
                            IE = SoNumeros(qCondutorVeiculoTracao.Fields("IE"), "")
                            ' Unlike the emitter, a blank or non-numeric owner IE is not replaced
                            ' with ISENTO; the SoNumeros result is written as it is.
                            If Not IsNumeric(IE) Or Trim(IE) = "" Then
                            Else
                                IE = SoNumeros(IE, "")
                            End If
                            dtRow("IE") = IE
                            dtRow("UF") = Left(qCondutorVeiculoTracao.Fields("UF"), 2)
                            dtRow("tpProp") = qCondutorVeiculoTracao.Fields("TipoProprietarioCodigo")
                        End If

                        cXML = "SELECT Vendedor.Nome, Vendedor.Documento"
                        cXML = cXML & " FROM ManifestoMDFEMotorista"
                        cXML = cXML & " INNER JOIN Vendedor ON ManifestoMDFEMotorista.Motorista = Vendedor.Codigo"
                        cXML = cXML & " WHERE ManifestoMDFEMotorista.ControleMDFE = " & tblMDFE.Fields("Controle")
                        ' Every driver linked to the manifest becomes a condutor row under
                        ' veicTracao; where those elements sit inside veicTracao is rearranged
                        ' after the XML is loaded.
                        qMotorista.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                        While qMotorista.EOF = False
                            dtRow = ds.Tables("condutor").Rows.Add()
                            dtRow("veicTracao_Id") = cVeiculoTracao
                            dtRow("xNome") = Trim(Left(qMotorista.Fields("Nome"), 60))
                            ' The driver document is formatted as eleven digits, so 1234567890
                            ' becomes 01234567890.
                            dtRow("CPF") = Format(CDbl(ValNull(SoNumeros(qMotorista.Fields("Documento"), ""), "**")), "00000000000")
                            qMotorista.MoveNext()
                        End While
                    End If

                    ' Up to three trailer plates are matched in one query, and each matching
                    ' vehicle row becomes its own veicReboque with its own owner data.
                    cXML = "SELECT TransportadoraVeiculo.*, Transportadora.Documento, Transportadora.TipoDocumento, Transportadora.RNTRC, Transportadora.Nome, Transportadora.IE, Transportadora.UF"
                    cXML = cXML & " FROM TransportadoraVeiculo"
                    cXML = cXML & " INNER JOIN Transportadora ON TransportadoraVeiculo.CodigoTransportadora = Transportadora.Codigo"
                    cXML = cXML & " WHERE TransportadoraVeiculo.Placa = '" & Replace(tblMDFE.Fields("PlacaCarreta") & "", "'", "''") & "'"
                    cXML = cXML & " OR TransportadoraVeiculo.Placa = '" & Replace(tblMDFE.Fields("PlacaCarreta2") & "", "'", "''") & "'"
                    cXML = cXML & " OR TransportadoraVeiculo.Placa = '" & Replace(tblMDFE.Fields("PlacaCarreta3") & "", "'", "''") & "'"
                    qCondutorVeiculoTracao.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                    If qCondutorVeiculoTracao.EOF = False Then

                        While qCondutorVeiculoTracao.EOF = False
                            dtRow = ds.Tables("veicReboque").Rows.Add()
                            dtRow("rodo_Id") = cRod
                            ' cveicReboque links the owner row in prop1 to this trailer.
                            Dim cveicReboque As Long = dtRow("veicReboque_Id")
                            dtRow("placa") = qCondutorVeiculoTracao.Fields("Placa")
                            dtRow("tara") = qCondutorVeiculoTracao.Fields("Tara")
                            dtRow("capKG") = qCondutorVeiculoTracao.Fields("CapacidadeKG")
                            dtRow("capM3") = qCondutorVeiculoTracao.Fields("CapacidadeM3")
                            ' Trailers get tpCar but no tpRod, unlike the tractor.
                            dtRow("tpCar") = Format(CDbl(qCondutorVeiculoTracao.Fields("TipoCarroceria")), "00")
                            dtRow("UF") = qCondutorVeiculoTracao.Fields("UFLicenciado")

                            If tblCTE.Fields("documento") <> qCondutorVeiculoTracao.Fields("Documento") Then

                                ' A separate prop1 table keeps trailer owners apart from the
                                ' tractor's prop table in the DataSet; the text replacement before
                                ' LoadXml turns prop1 back into prop.
                                dtRow = ds.Tables("prop1").Rows.Add()
                                dtRow("veicReboque_Id") = cveicReboque
                                dtRow("RNTRC") = Format(CDbl(ValNull(qCondutorVeiculoTracao.Fields("RNTRC"), "**")), "00000000")
                                Dim Doc As String = System.Text.RegularExpressions.Regex.Replace(qCondutorVeiculoTracao.Fields("Documento").ToString, "[^a-zA-Z0-9]", "")
                                If Doc <> "" Then
                                    If qCondutorVeiculoTracao.Fields("TipoDocumento") = 1 Then
                                        dtRow("CNPJ") = System.Text.RegularExpressions.Regex.Replace(qCondutorVeiculoTracao.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                                    Else
                                        dtRow("CPF") = System.Text.RegularExpressions.Regex.Replace(qCondutorVeiculoTracao.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(11, "0"c)
                                    End If
                                End If
                                Doc = ""
                                dtRow("xNome") = Trim(Left(qCondutorVeiculoTracao.Fields("Nome"), 60))
                                IE = SoNumeros(qCondutorVeiculoTracao.Fields("IE"), "")
                                ' As for the tractor owner, a blank or non-numeric trailer owner
                                ' IE is written unchanged instead of ISENTO.
                                If Not IsNumeric(IE) Or Trim(IE) = "" Then Else IE = SoNumeros(IE, "")
                                dtRow("IE") = IE
                                dtRow("UF") = Left(qCondutorVeiculoTracao.Fields("UF"), 2)
                                dtRow("tpProp") = qCondutorVeiculoTracao.Fields("TipoProprietarioCodigo")

                            End If

                            qCondutorVeiculoTracao.MoveNext()
                        End While
                    End If

                    cXML = "SELECT *"
                    cXML = cXML & " FROM ManifestoMDFEValePedagio"
                    cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle")
                    tblMDFEValePedagio.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                    While tblMDFEValePedagio.EOF = False
                        ' The valePed parent is created only when AbsolutePosition is 0, so every
                        ' disp row from this query attaches to that one valePed; with no rows, no
                        ' valePed is written at all.
                        If tblMDFEValePedagio.AbsolutePosition = 0 Then
                            dtRow = ds.Tables("valePed").Rows.Add()
                            dtRow("rodo_Id") = cRod
                            codValePedagio = dtRow("valePed_Id")
                        End If

                        dtRow = ds.Tables("disp").Rows.Add()
                        dtRow("valePed_Id") = codValePedagio
                        dtRow("CNPJForn") = System.Text.RegularExpressions.Regex.Replace(tblMDFEValePedagio.Fields("CNPJPagamento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                        ' CNPJForn and CNPJPg both come from CNPJPagamento. After padding to 14,
                        ' Doc is never empty, and an empty or punctuation-only CNPJPagamento
                        ' yields fourteen zeros, in which case CNPJPg is left out.
                        Dim Doc As String = System.Text.RegularExpressions.Regex.Replace(tblMDFEValePedagio.Fields("CNPJPagamento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                        If Doc <> "" Then
                            If Doc <> "00000000000000" Then dtRow("CNPJPg") = Doc
                        End If
                        dtRow("nCompra") = tblMDFEValePedagio.Fields("Numero")
                        tblMDFEValePedagio.MoveNext()
                    End While

                    ' A single infDoc holds all unloading municipalities of the manifest.
                    dtRow = ds.Tables("infDoc").Rows.Add()
                    dtRow("infMDFe_Id") = cInfMDFE
                    Dim cInfDoc As Long = dtRow("infDoc_Id")

                    cXML = "SELECT ManifestoMDFEDocumentos.MunicipioDescarga, Cidade.CodigoMunicipioFOL, Cidade.Nome"
                    cXML = cXML & " FROM ManifestoMDFEDocumentos"
                    cXML = cXML & " INNER JOIN Cidade ON Cidade.Codigo = ManifestoMDFEDocumentos.MunicipioDescarga"
                    cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle")
                    ' GROUP BY yields one row per distinct MunicipioDescarga, so each unloading
                    ' city gets a single infMunDescarga even when many documents share it.
                    cXML = cXML & " GROUP BY ManifestoMDFEDocumentos.MunicipioDescarga, Cidade.CodigoMunicipioFOL, Cidade.Nome"
                    tblMDFEDocumento.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                    While tblMDFEDocumento.EOF = False
                        dtRow = ds.Tables("infMunDescarga").Rows.Add()
                        dtRow("infDoc_Id") = cInfDoc
                        ' cInfMunDesc is the parent for the four document kinds that follow,
                        ' queried in this order: TipoDocumento 1 as infCTe, 0 as infCT, 3 as
                        ' infNFe and 2 as infNF.
                        Dim cInfMunDesc As Long = dtRow("infMunDescarga_Id")
                        dtRow("cMunDescarga") = Trim(tblMDFEDocumento.Fields("CodigoMunicipioFOL"))
                        dtRow("xMunDescarga") = Trim(tblMDFEDocumento.Fields("Nome"))

                        'Pra cada documento incluso no municipio
                        cXML = "SELECT * "
                        cXML = cXML & " FROM ManifestoMDFEDocumentos"
                        cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle") & " AND MunicipioDescarga = " & tblMDFEDocumento.Fields("MunicipioDescarga")
                        ' TipoDocumento 1 documents are identified by their access key in chCTe.
                        cXML = cXML & " AND TipoDocumento = 1"

                        tblMDFENota.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                        While tblMDFENota.EOF = False

                            dtRow = ds.Tables("infCTe").Rows.Add()
                            dtRow("infMunDescarga_Id") = cInfMunDesc
                            Dim cInfOs As Long = dtRow("infCTe_Id")
                            dtRow("chCTe") = Trim(tblMDFENota.Fields("Chave"))
                            ' SegCodBarra is written only when it is not blank.
                            If Trim(tblMDFENota.Fields("SegCodBarra")) <> "" Then dtRow("SegCodBarra") = Trim(tblMDFENota.Fields("SegCodBarra"))

                            cXML = "SELECT *"
                            cXML = cXML & " FROM ManifestoMDFEUnidadeTransporte"
                            cXML = cXML & " WHERE ControleDocumento = " & tblMDFENota.Fields("Controle")
                            ' Transport units are matched through the document's own Controle;
                            ' each unit gets its seals and cargo units nested beneath it.
                            tblMDFEUnidadeTransporte.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                            While tblMDFEUnidadeTransporte.EOF = False
                                dtRow = ds.Tables("infUnidTransp").Rows.Add()
                                dtRow("infCTe_Id") = cInfOs
                                Dim cinfUnidTransp As Long = dtRow("infUnidTransp_Id")
                                dtRow("tpUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Tipo"))
                                dtRow("idUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Identificacao"))

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeTransporteLacres"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                ' tblMdfeLacre is reopened for transport-unit seals here and again
                                ' for each cargo unit's seals below; the transport-unit seal loop
                                ' finishes before the cargo query reopens it, and that order must
                                ' be kept.
                                tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMdfeLacre.EOF = False
                                    dtRow = ds.Tables("lacUnidTransp").Rows.Add()
                                    dtRow("infUnidTransp_Id") = cinfUnidTransp
                                    dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                    tblMdfeLacre.MoveNext()
                                End While

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeCarga"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                ' Cargo units are matched by the transport unit's Controle, and
                                ' each cargo unit's seals by the cargo unit's own Controle.
                                tblMDFEUnidadeCarga.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMDFEUnidadeCarga.EOF = False
                                    dtRow = ds.Tables("infUnidCarga").Rows.Add()
                                    dtRow("infUnidTransp_Id") = cinfUnidTransp
                                    Dim cinfUnidCarga As Long = dtRow("infUnidCarga_Id")
                                    dtRow("tpUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Tipo"))
                                    dtRow("idUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Identificacao"))

                                    cXML = "SELECT *"
                                    cXML = cXML & " FROM ManifestoMDFEUnidadeCargaLacres"
                                    cXML = cXML & " WHERE ControleUnidadeCarga = " & tblMDFEUnidadeCarga.Fields("Controle")
                                    tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                    While tblMdfeLacre.EOF = False
                                        dtRow = ds.Tables("lacUnidCarga").Rows.Add()
                                        dtRow("infUnidCarga_Id") = cinfUnidCarga
                                        dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                        tblMdfeLacre.MoveNext()
                                    End While

                                    tblMDFEUnidadeCarga.MoveNext()
                                End While

                                tblMDFEUnidadeTransporte.MoveNext()
                            End While

                            tblMDFENota.MoveNext()
                        End While

                        'Pra cada documento incluso no municipio
                        cXML = "SELECT * "
                        cXML = cXML & " FROM ManifestoMDFEDocumentos"
                        cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle") & " AND MunicipioDescarga = " & tblMDFEDocumento.Fields("MunicipioDescarga")
                        ' TipoDocumento 0 documents become infCT and are identified by number,
                        ' series, subseries, date and value instead of a key.
                        cXML = cXML & " AND TipoDocumento = 0"

                        tblMDFENota.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                        While tblMDFENota.EOF = False

                            dtRow = ds.Tables("infCT").Rows.Add()
                            dtRow("infMunDescarga_Id") = cInfMunDesc
                            Dim cinfCT As Long = dtRow("infCT_Id")
                            dtRow("nCT") = Trim(tblMDFENota.Fields("Numero"))
                            dtRow("serie") = Trim(tblMDFENota.Fields("Serie"))
                            dtRow("subser") = Trim(tblMDFENota.Fields("Subserie"))
                            ' dEmi keeps only the date part, formatted as yyyy-MM-dd.
                            dtRow("dEmi") = Format(CDate(tblMDFENota.Fields("Data")), "yyyy-MM-dd")
                            ' Format with 0.00 rounds to two decimals using the current culture's
                            ' separator, so 1234.5 becomes 1234.50 with that separator, and CPonto
                            ' is then applied to the text.
                            dtRow("vCarga") = CPonto(Format(tblMDFENota.Fields("Valor"), "0.00"))

                            cXML = "SELECT *"
                            cXML = cXML & " FROM ManifestoMDFEUnidadeTransporte"
                            cXML = cXML & " WHERE ControleDocumento = " & tblMDFENota.Fields("Controle")
                            tblMDFEUnidadeTransporte.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                            While tblMDFEUnidadeTransporte.EOF = False
                                ' The tables with suffix 1 hold units under infCT, separate from
                                ' the infCTe ones; their id columns keep the suffixed names, so
                                ' each child row must be linked through infUnidTransp1_Id or
                                ' infUnidCarga1_Id.
                                dtRow = ds.Tables("infUnidTransp1").Rows.Add()
                                dtRow("infCT_Id") = cinfCT
                                Dim cinfUnidTransp As Long = dtRow("infUnidTransp1_Id")
                                dtRow("tpUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Tipo"))
                                dtRow("idUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Identificacao"))

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeTransporteLacres"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMdfeLacre.EOF = False
                                    dtRow = ds.Tables("lacUnidTransp1").Rows.Add()
                                    dtRow("infUnidTransp1_Id") = cinfUnidTransp
                                    dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                    tblMdfeLacre.MoveNext()
                                End While

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeCarga"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                tblMDFEUnidadeCarga.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMDFEUnidadeCarga.EOF = False
                                    dtRow = ds.Tables("infUnidCarga1").Rows.Add()
                                    dtRow("infUnidTransp1_Id") = cinfUnidTransp
                                    Dim cinfUnidCarga As Long = dtRow("infUnidCarga1_Id")
                                    dtRow("tpUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Tipo"))
                                    dtRow("idUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Identificacao"))

                                    cXML = "SELECT *"
                                    cXML = cXML & " FROM ManifestoMDFEUnidadeCargaLacres"
                                    cXML = cXML & " WHERE ControleUnidadeCarga = " & tblMDFEUnidadeCarga.Fields("Controle")
                                    tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                    While tblMdfeLacre.EOF = False
                                        dtRow = ds.Tables("lacUnidCarga1").Rows.Add()
                                        dtRow("infUnidCarga1_Id") = cinfUnidCarga
                                        dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                        tblMdfeLacre.MoveNext()
                                    End While

                                    tblMDFEUnidadeCarga.MoveNext()
                                End While

                                tblMDFEUnidadeTransporte.MoveNext()
                            End While

                            tblMDFENota.MoveNext()
                        End While

                        'Pra cada documento incluso no municipio
                        cXML = "SELECT * "
                        cXML = cXML & " FROM ManifestoMDFEDocumentos"
                        cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle") & " AND MunicipioDescarga = " & tblMDFEDocumento.Fields("MunicipioDescarga")
                        ' TipoDocumento 3 documents become infNFe identified by chNFe, with their
                        ' units in the tables suffixed 2.
                        cXML = cXML & " AND TipoDocumento = 3"

                        tblMDFENota.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                        While tblMDFENota.EOF = False

                            dtRow = ds.Tables("infNFe").Rows.Add()
                            dtRow("infMunDescarga_Id") = cInfMunDesc
                            Dim cinfNFe As Long = dtRow("infNFe_Id")
                            dtRow("chNFe") = Trim(tblMDFENota.Fields("Chave"))
                            If Trim(tblMDFENota.Fields("SegCodBarra")) <> "" Then dtRow("SegCodBarra") = Trim(tblMDFENota.Fields("SegCodBarra"))

                            cXML = "SELECT *"
                            cXML = cXML & " FROM ManifestoMDFEUnidadeTransporte"
                            cXML = cXML & " WHERE ControleDocumento = " & tblMDFENota.Fields("Controle")
                            tblMDFEUnidadeTransporte.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                            While tblMDFEUnidadeTransporte.EOF = False
                                dtRow = ds.Tables("infUnidTransp2").Rows.Add()
                                dtRow("infNFe_Id") = cinfNFe
                                Dim cinfUnidTransp As Long = dtRow("infUnidTransp2_Id")
                                dtRow("tpUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Tipo"))
                                dtRow("idUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Identificacao"))

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeTransporteLacres"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMdfeLacre.EOF = False
                                    dtRow = ds.Tables("lacUnidTransp2").Rows.Add()
                                    dtRow("infUnidTransp2_Id") = cinfUnidTransp
                                    dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                    tblMdfeLacre.MoveNext()
                                End While

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeCarga"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                tblMDFEUnidadeCarga.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMDFEUnidadeCarga.EOF = False
                                    dtRow = ds.Tables("infUnidCarga2").Rows.Add()
                                    dtRow("infUnidTransp2_Id") = cinfUnidTransp
                                    Dim cinfUnidCarga As Long = dtRow("infUnidCarga2_Id")
                                    dtRow("tpUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Tipo"))
                                    dtRow("idUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Identificacao"))

                                    cXML = "SELECT *"
                                    cXML = cXML & " FROM ManifestoMDFEUnidadeCargaLacres"
                                    cXML = cXML & " WHERE ControleUnidadeCarga = " & tblMDFEUnidadeCarga.Fields("Controle")
                                    tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                    While tblMdfeLacre.EOF = False
                                        dtRow = ds.Tables("lacUnidCarga2").Rows.Add()
                                        dtRow("infUnidCarga2_Id") = cinfUnidCarga
                                        dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                        tblMdfeLacre.MoveNext()
                                    End While

                                    tblMDFEUnidadeCarga.MoveNext()
                                End While

                                tblMDFEUnidadeTransporte.MoveNext()
                            End While

                            tblMDFENota.MoveNext()
                        End While

                        'Pra cada documento incluso no municipio
                        cXML = "SELECT * "
                        cXML = cXML & " FROM ManifestoMDFEDocumentos"
                        cXML = cXML & " WHERE ControleMDFE = " & tblMDFE.Fields("Controle") & " AND MunicipioDescarga = " & tblMDFEDocumento.Fields("MunicipioDescarga")
                        ' TipoDocumento 2 documents become infNF with the emitter CNPJ,
                        ' destination UF, number, series, date and value, with their units in the
                        ' tables suffixed 3.
                        cXML = cXML & " AND TipoDocumento = 2"

                        tblMDFENota.Open(cXML, dbMDFE, True, 0, 10, 0, "")
                        While tblMDFENota.EOF = False

                            dtRow = ds.Tables("infNF").Rows.Add()
                            dtRow("infMunDescarga_Id") = cInfMunDesc
                            Dim cinfNF As Long = dtRow("infNF_Id")
                            ' The emitter CNPJ is cleaned and padded to 14 characters the same way
                            ' as the branch document.
                            dtRow("CNPJ") = System.Text.RegularExpressions.Regex.Replace(tblMDFENota.Fields("CNPJEmitente").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                            dtRow("UF") = Trim(tblMDFENota.Fields("UFDestinatario"))


                            dtRow("nNF") = Trim(tblMDFENota.Fields("Numero"))
                            dtRow("serie") = Trim(tblMDFENota.Fields("Serie"))
                            dtRow("dEmi") = Format(CDate(tblMDFENota.Fields("Data")), "yyyy-MM-dd")
                            dtRow("vNF") = CPonto(Format(tblMDFENota.Fields("Valor"), "0.00"))
                            ' PIN is written only when PINSUFRAMA is not zero.
                            If Trim(tblMDFENota.Fields("PINSUFRAMA")) <> 0 Then dtRow("PIN") = Trim(tblMDFENota.Fields("PINSUFRAMA"))

                            cXML = "SELECT *"
                            cXML = cXML & " FROM ManifestoMDFEUnidadeTransporte"
                            cXML = cXML & " WHERE ControleDocumento = " & tblMDFENota.Fields("Controle")
                            tblMDFEUnidadeTransporte.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                            While tblMDFEUnidadeTransporte.EOF = False
                                dtRow = ds.Tables("infUnidTransp3").Rows.Add()
                                dtRow("infNF_Id") = cinfNF
                                Dim cinfUnidTransp As Long = dtRow("infUnidTransp3_Id")
                                dtRow("tpUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Tipo"))
                                dtRow("idUnidTransp") = Trim(tblMDFEUnidadeTransporte.Fields("Identificacao"))

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeTransporteLacres"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMdfeLacre.EOF = False
                                    dtRow = ds.Tables("lacUnidTransp3").Rows.Add()
                                    dtRow("infUnidTransp3_Id") = cinfUnidTransp
                                    dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                    tblMdfeLacre.MoveNext()
                                End While

                                cXML = "SELECT *"
                                cXML = cXML & " FROM ManifestoMDFEUnidadeCarga"
                                cXML = cXML & " WHERE ControleUnidadeTransporte = " & tblMDFEUnidadeTransporte.Fields("Controle")
                                tblMDFEUnidadeCarga.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                While tblMDFEUnidadeCarga.EOF = False
                                    dtRow = ds.Tables("infUnidCarga3").Rows.Add()
                                    dtRow("infUnidTransp3_Id") = cinfUnidTransp
                                    Dim cinfUnidCarga As Long = dtRow("infUnidCarga3_Id")
                                    dtRow("tpUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Tipo"))
                                    dtRow("idUnidCarga") = Trim(tblMDFEUnidadeCarga.Fields("Identificacao"))

                                    cXML = "SELECT *"
                                    cXML = cXML & " FROM ManifestoMDFEUnidadeCargaLacres"
                                    cXML = cXML & " WHERE ControleUnidadeCarga = " & tblMDFEUnidadeCarga.Fields("Controle")
                                    tblMdfeLacre.Open(cXML, dbMDFE, True, 0, 10, 0, "")

                                    While tblMdfeLacre.EOF = False
                                        dtRow = ds.Tables("lacUnidCarga3").Rows.Add()
                                        dtRow("infUnidCarga3_Id") = cinfUnidCarga
                                        dtRow("nLacre") = Trim(tblMdfeLacre.Fields("Lacre"))
                                        tblMdfeLacre.MoveNext()
                                    End While

                                    tblMDFEUnidadeCarga.MoveNext()
                                End While

                                tblMDFEUnidadeTransporte.MoveNext()
                            End While

                            tblMDFENota.MoveNext()
                        End While

                        tblMDFEDocumento.MoveNext()
                    End While

                    dtRow = ds.Tables("tot").Rows.Add()
                    dtRow("infMDFe_Id") = cInfMDFE
                    ' Each document count is written only when greater than zero, so a kind with
                    ' no documents has no count element.
                    If Trim(tblMDFE.Fields("QuantidadeCTe")) > 0 Then dtRow("qCTe") = Trim(tblMDFE.Fields("QuantidadeCTe"))
                    If Trim(tblMDFE.Fields("QuantidadeCT")) > 0 Then dtRow("qCT") = Trim(tblMDFE.Fields("QuantidadeCT"))
                    If Trim(tblMDFE.Fields("QuantidadeNFe")) > 0 Then dtRow("qNFe") = Trim(tblMDFE.Fields("QuantidadeNFe"))
                    If Trim(tblMDFE.Fields("QuantidadeNF")) > 0 Then dtRow("qNF") = Trim(tblMDFE.Fields("QuantidadeNF"))
                    dtRow("vCarga") = CPonto(Format(tblMDFE.Fields("ValorCarga"), "0.00"))
                    ' cUnid is two digits, so 1 becomes 01; qCarga keeps four decimals, so 1500
                    ' becomes 1500.0000 with the culture separator before CPonto.
                    dtRow("cUnid") = Format(tblMDFE.Fields("CodigoUNPesoBruto"), "00")
                    dtRow("qCarga") = CPonto(Format(tblMDFE.Fields("PesoBruto"), "0.0000"))

                    ' Manifest-level seals are written directly under infMDFe, apart from the
                    ' seals of transport and cargo units.
                    tblMDFELacres.Open("SELECT Lacre FROM ManifestoMDFELacres WHERE ControleMDFE = " & tblMDFE.Fields("Controle"), dbMDFE, True, 0, 10, 0, "")
                    While tblMDFELacres.EOF = False
                        dtRow = ds.Tables("lacres").Rows.Add()
                        dtRow("infMDFe_Id") = cInfMDFE
                        dtRow("nLacre") = Trim(tblMDFELacres.Fields("Lacre"))
                        tblMDFELacres.MoveNext()
                    End While

                    ' Rows of FilialAutorizacaoXML for this branch with Modelo MDF-e each become
                    ' an autXML; TipoDocumento 1 writes a CNPJ padded to 14, anything else a CPF
                    ' formatted as eleven digits.
                    tblUf.Open("SELECT TipoDocumento, Documento FROM CRP0001..FilialAutorizacaoXML AS FilialAutorizacaoXML WHERE Modelo = 'MDF-e' AND Filial = " & byTblFilial.Fields("Codigo"), dbMDFE, True, 0, 10, 0, "")
                    While tblUf.EOF = False
                        dtRow = ds.Tables("autXML").Rows.Add()
                        dtRow("infMDFe_Id") = cInfMDFE
                        If tblUf.Fields("TipoDocumento") = 1 Then
                            dtRow("CNPJ") = System.Text.RegularExpressions.Regex.Replace(tblUf.Fields("Documento").ToString, "[^a-zA-Z0-9]", "").PadLeft(14, "0"c)
                        Else
                            dtRow("CPF") = Format(CDbl(ValNull(SoNumeros(tblUf.Fields("Documento"), ""), "**")), "00000000000")
                        End If
                        tblUf.MoveNext()
                    End While

                    ' infAdic is added only when at least one of the two texts is not blank;
                    ' InformacoesAdicionais goes to infAdFisco and InformacoesComplementares to
                    ' infCpl, each only when its own text is not blank.
                    If Trim(tblMDFE.Fields("InformacoesComplementares")) <> "" Or Trim(tblMDFE.Fields("InformacoesAdicionais")) <> "" Then
                        dtRow = ds.Tables("infAdic").Rows.Add()
                        dtRow("infMDFe_Id") = cInfMDFE
                        If Trim(tblMDFE.Fields("InformacoesAdicionais")) <> "" Then dtRow("infAdFisco") = Trim(tblMDFE.Fields("InformacoesAdicionais"))
                        If Trim(tblMDFE.Fields("InformacoesComplementares")) <> "" Then dtRow("infCpl") = Trim(tblMDFE.Fields("InformacoesComplementares"))
                    End If
                End If

                ' The suffixed DataSet tables are renamed to their shared element names by text
                ' replacement over the whole XML before LoadXml, so the loaded document only
                ' contains names such as prop, infUnidTransp and lacUnidCarga.
                vXMLMDFE.LoadXml(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(ds.GetXml, "prop1", "prop"), "infUnidTransp1", "infUnidTransp"), "lacUnidTransp1", "lacUnidTransp"), "infUnidCarga1", "infUnidCarga"), "lacUnidCarga1", "lacUnidCarga"), "infUnidTransp2", "infUnidTransp"), "lacUnidTransp2", "lacUnidTransp"), "infUnidCarga2", "infUnidCarga"), "lacUnidCarga2", "lacUnidCarga"), "infUnidTransp3", "infUnidTransp"), "lacUnidTransp3", "lacUnidTransp"), "infUnidCarga3", "infUnidCarga"), "lacUnidCarga3", "lacUnidCarga"))

                Dim xNodo1 As XmlElement
                ' Only the first veicTracao is handled. The loop runs once per condutor element in
                ' the whole document, moving prop right after capM3 and then that condutor right
                ' after prop, or right after capM3 when there is no prop. With one driver and an
                ' owner the children read capM3, prop, condutor, tpRod. With no condutor elements
                ' the loop does not run and prop stays where GetXml put it.
                xNodo1 = vXMLMDFE.GetElementsByTagName("veicTracao").Item(0)
                If Not xNodo1 Is Nothing Then
                    For Essegnavio = 0 To vXMLMDFE.GetElementsByTagName("condutor").Count - 1
                        If Not xNodo1.GetElementsByTagName("prop").Item(0) Is Nothing Then
                            xNodo1.InsertAfter(xNodo1.GetElementsByTagName("prop").Item(0), xNodo1.GetElementsByTagName("capM3").Item(0))

                            If Not xNodo1.GetElementsByTagName("condutor").Item(Essegnavio) Is Nothing Then
                                xNodo1.InsertAfter(xNodo1.GetElementsByTagName("condutor").Item(Essegnavio), xNodo1.GetElementsByTagName("prop").Item(0))
                            End If
                        Else
                            xNodo1.InsertAfter(xNodo1.GetElementsByTagName("condutor").Item(Essegnavio), xNodo1.GetElementsByTagName("capM3").Item(0))
                        End If

                    Next Essegnavio
                End If

                ' The first trailer's prop is moved right after its capM3; the two blocks below
                ' repeat this for the second and third trailers, guarded by the veicReboque count,
                ' so only the first three trailers are reordered.
                xNodo1 = vXMLMDFE.GetElementsByTagName("rodo").Item(0)
                If Not xNodo1.GetElementsByTagName("veicReboque").Item(0) Is Nothing Then
                    xNodo1 = vXMLMDFE.GetElementsByTagName("veicReboque").Item(0)
                    If Not xNodo1.GetElementsByTagName("prop").Item(0) Is Nothing Then
                        xNodo1.InsertAfter(xNodo1.GetElementsByTagName("prop").Item(0), xNodo1.GetElementsByTagName("capM3").Item(0))
                    End If
                End If

                xNodo1 = vXMLMDFE.GetElementsByTagName("rodo").Item(0)
                If xNodo1.GetElementsByTagName("veicReboque").Count > 1 Then
                    If Not xNodo1.GetElementsByTagName("veicReboque").Item(1) Is Nothing Then
                        xNodo1 = vXMLMDFE.GetElementsByTagName("veicReboque").Item(1)
                        If Not xNodo1.GetElementsByTagName("prop").Item(0) Is Nothing Then
                            xNodo1.InsertAfter(xNodo1.GetElementsByTagName("prop").Item(0), xNodo1.GetElementsByTagName("capM3").Item(0))
                        End If
                    End If
                End If

                xNodo1 = vXMLMDFE.GetElementsByTagName("rodo").Item(0)
                If xNodo1.GetElementsByTagName("veicReboque").Count > 2 Then
                    If Not xNodo1.GetElementsByTagName("veicReboque").Item(2) Is Nothing Then
                        xNodo1 = vXMLMDFE.GetElementsByTagName("veicReboque").Item(2)
                        If Not xNodo1.GetElementsByTagName("prop").Item(0) Is Nothing Then
                            xNodo1.InsertAfter(xNodo1.GetElementsByTagName("prop").Item(0), xNodo1.GetElementsByTagName("capM3").Item(0))
                        End If
                    End If
                End If

                ' For ModalidadeTransporte 1 the rodo element is copied into vXMLRODO before
                ' signing; that copy is later saved as the -MDFE-RODO file and validated against
                ' the road modal schema.
                If tblMDFE.Fields("ModalidadeTransporte") = 1 Then
                    vXMLRODO.LoadXml(vXMLMDFE.GetElementsByTagName("rodo").Item(0).OuterXml)
                End If

                Try
                    ' Signing receives the Chave held in cControleXML and the branch record; any
                    ' exception is reported, the function returns False, and no file or database
                    ' row is written.
                    geraAssinaturaDigitalXML(vXMLMDFE, cControleXML, byTblFilial)
                Catch ex As Exception
                    ImprimeNovo("Erro ao assinar xml da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message, byTblMDFE.Fields("controle"), 0, True, True, 0)
                    Exit Function
                End Try

                ' The file name combines the Chave from MovimentoMDFE with -MDFE.xml inside the
                ' CTERepositorioTemp folder under Caminho.
                vXMLMDFE.Save(Caminho & "\CTERepositorioTemp\" & cControleXML & "-MDFE.xml")
                If tblMDFE.Fields("ModalidadeTransporte") = 1 Then vXMLRODO.Save(Caminho & "\CTERepositorioTemp\" & cControleXML & "-MDFE-RODO.xml")

                ' Exclusao runs with the same Controle filter before the INSERT into CTE..MDFE,
                ' which stores the signed XML as a TPX value next to the Controle.
                Exclusao("MDFE", " WHERE Controle = " & byTblMDFE.Fields("controle"), dbMDFE, "CTE")
                tblInsert.Add("", Nothing, Recordset.TP.TPN)
                tblInsert.Add("Controle", byTblMDFE.Fields("Controle"), Recordset.TP.TPN)
                tblInsert.Add("XML", vXMLMDFE.OuterXml, Recordset.TP.TPX)
                AtribuirDataOperador(tblInsert)
                dbMDFE.Execute("INSERT INTO CTE..MDFE " & tblInsert.Insert(False))

                ' fErrControle holds this manifest's Controle while both validations run and is
                ' reset to 0 afterwards, so anything reading it during validaXML sees the right
                ' manifest.
                fErrControle = byTblMDFE.Fields("Controle")
                ' The schema path places VersaoMDFE between mdfe_v and .xsd; validation runs after
                ' the file and the database row have already been written.
                validaXML(vXMLMDFE, Caminho & "\Schema\mdfe_v" & byTblFilial.Fields("VersaoMDFE") & ".xsd")
                If tblMDFE.Fields("ModalidadeTransporte") = 1 Then validaXML(vXMLRODO, Caminho & "\Schema\mdfeModalRodoviario_v" & byTblFilial.Fields("VersaoMDFE") & ".xsd")
                fErrControle = 0

                ' Reaching this line means the XML was built, signed, saved, stored and passed to
                ' validaXML.
                GerarMDFE = True
            End If
        End If
    End Function
End Class
