' Builds the MDF-e (model 58) XML for one manifest, then stores and checks it. GerarMDFE_3 reads
' the branch, the manifest and its child tables through dbMDFE recordsets. For each group of XML
' elements it adds rows to the class's ds DataSet, linking each child row to its parent through
' the _Id key read back from the parent row. ds.GetXml turns that tree into text; suffixed table
' names are renamed, the text is loaded into an XmlDocument, and several nodes are moved into the
' element order the schema expects. The document is then signed, written to disk, inserted into
' CTE..MDFE and, unless byEspelho is set, checked against the XSD files, while lookup or signing
' failures are reported through ImprimeNovo and return False.
Option Compare Text
Imports System.Text.RegularExpressions
Imports CentralDranolix.Net

Partial Public Class MDFE

    ''' <summary>
    ''' byTblMDFE supplies the manifest's Controle, which keys every query below, and its stored
    ''' TpEmissao. byTblFilial supplies the branch code, series, schema version, environment and
    ''' document. byIdLote reaches only the key calculation. With byEspelho True the XML is still
    ''' built, signed, saved and stored, but the XSD checks at the end are skipped.
    ''' </summary>
    Public Function GerarMDFE_3(ByVal byTblFilial As Recordset, ByVal byTblMDFE As Recordset, ByVal byIdLote As Long, Optional ByVal byEspelho As Boolean = False) As Boolean

        Dim tblFilial As New Recordset
        Dim tblManifestoMDFe As New Recordset
        Dim tblManifestoMDFeDoc As New Recordset
        Dim tblTransportadoraVeiculo As New Recordset
        Dim tblMunPercurso As New Recordset
        Dim tblUFPercurso As New Recordset
        Dim tblLacres As New Recordset
        Dim tblMotorista As New Recordset
        Dim tblComp As New Recordset
        Dim tblValePed As New Recordset
        Dim tblConsultaMDFE As New Recordset
        Dim tblConsultaMDFEDOC As New Recordset
        Dim tblConsultaMDFEUNTP As New Recordset
        Dim tblConsultaMDFEUNTPLcre As New Recordset
        Dim tblConsultaMDFEUNCG As New Recordset
        Dim tblConsultaMDFEPedig As New Recordset
        Dim tblConsultaMDFESEG As New Recordset
        Dim rNew As System.Data.DataRow
        Dim vValePedId As Long
        Dim vStr As String
        Dim vTexto As String
        Dim vIdSeg, vInfANTTID, vRodoID, vVeicTracaoID, vVeicReboqueID, vInfDocID, vInfMunDescarregaID, vInfNFeID, vInfCteID, vInfUnidDeTranspID, vInfUnidDeTransp2ID, vInfUnidCargaID, vInfUnidCarga2ID, vprodPredID, vInfLotacaoID, vIdInfContratante, vInfPag As Long
        Dim xmlDoc As New Xml.XmlDocument
        Dim xmlDocRodo As New Xml.XmlDocument
        Dim vChave As String = ""
        Dim vLong As Long = 0
        Dim tblAux As New Recordset

        ' Every Exit Function below leaves this False, so callers see False for a missing branch,
        ' state code, random number or manifest, or for a signing error; only the last step sets
        ' True.
        GerarMDFE_3 = False

        If tblFilial.State = 1 Then tblFilial.Close()
        ' The joined city supplies CidadeIBGE and NomeCidade for enderEmit. Address, IE, RNTRC, UF
        ' and TpEmissaoMDFe also come from this row, while series, version, environment and
        ' document type keep coming from byTblFilial.
        tblFilial.Open("SELECT Filial.*, Cidade.CodigoMunicipioFOL AS CidadeIBGE, Cidade.Nome AS NomeCidade FROM CRP0001.dbo.Filial AS Filial INNER JOIN Cidade ON Filial.CodigoCidade = Cidade.Codigo WHERE Filial.Codigo = " & byTblFilial.Fields("Codigo"), dbMDFE)
        If tblFilial.EOF Then
            ImprimeNovo("Filial [" & byTblFilial.Fields("Codigo") & "] não encontrada...", byTblMDFE.Fields("controle"), 0, True, True)
            Exit Function
        End If

        ' vIMDFE_TPEMISSAO feeds the key calculation, tpEmis and the decision whether the QR code
        ' gets a sign parameter.
        Dim vIMDFE_TPEMISSAO As Long
        ' A manifest with no emission type (null or 0) takes the branch default, and that value is
        ' written back to MovimentoMDFe so the stored row matches tpEmis. tblAux collects the
        ' column pairs whose Update text is placed after the table name in the statement;
        ' AtribuirDataOperador is applied to it first.
        If fCommander.ValNull(byTblMDFE.Fields("TpEmissao"), 0) = 0 Then
            vIMDFE_TPEMISSAO = tblFilial.Fields("TpEmissaoMDFe")
            tblAux.Add("")
            tblAux.Add("TpEmissao", tblFilial.Fields("TpEmissaoMDFe"), 1)
            fCommander.AtribuirDataOperador(tblAux)
            dbMDFE.Execute("UPDATE MovimentoMDFe " & tblAux.Update & " WHERE Controle = " & byTblMDFE.Fields("Controle"))
        Else
            vIMDFE_TPEMISSAO = byTblMDFE.Fields("TpEmissao")
        End If

        ' Maps the branch UF to the numeric IBGE state code used for cUF; single quotes in the UF
        ' are doubled so the SQL literal stays intact. No match stops generation.
        tblConsultaMDFE.Open("SELECT * FROM UFRegiao WHERE Estado = '" & Replace(tblFilial.Fields("UF") & "", "'", "''") & "'", dbMDFE)
        If tblConsultaMDFE.EOF Then
            ImprimeNovo("Codigo do IBGE para estado [" & tblFilial.Fields("UF") & "] não encontrado!", byTblMDFE.Fields("controle"), 0, True, True)
            Exit Function
        End If
        Dim ICUF As Long
        Dim CMDF As Long
        Dim CDV As Long

        ICUF = tblConsultaMDFE.Fields("CodigoIBGE")

        ' The same offset suffix is appended to both dhEmi and dhIniViagem, so both timestamps
        ' carry the zone and daylight-saving setting that FusoHorario returns for the branch.
        Dim vFusoHorario As String = FusoHorario(fCommander.ValNull(byTblFilial.Fields("HorarioVerao"), "**"), fCommander.ValNull(byTblFilial.Fields("FusoHorario"), ""))

        ' The LEFT JOIN keeps manifests that have no carrier; ISNULL turns a missing
        ' TipoTransportadora into 0, which later suppresses tpTransp.
        Dim vSQL As String = "SELECT ManifestoMDFE.*, ISNULL(Transportadora.TipoTransportadora, 0) TipoTransportadora, Transportadora.Documento AS TransportadoraDocumento"
        vSQL += " FROM ManifestoMDFE"
        vSQL += " LEFT JOIN Transportadora ON ManifestoMDFE.Transportadora = Transportadora.Codigo"
        vSQL += " WHERE ManifestoMDFE.Controle = " & byTblMDFE.Fields("Controle")
        tblManifestoMDFe.Open(vSQL, dbMDFE)

        If Not tblManifestoMDFe.EOF Then
            ' ds belongs to the class and is cleared before each build; rows left over from a
            ' previous manifest would otherwise be serialized into this XML.
            ds.Clear()

            rNew = ds.Tables("infMDFe").Rows.Add()

            ' The id attribute is MDFe followed by the key CalcularChaveMDFE derives from state,
            ' date, branch document, number, series and emission type. The key used for file
            ' names, the QR code and the signature is instead the Chave column read from
            ' MovimentoMDFE just below, so the two must agree.
            rNew("id") = "MDFe" & CalcularChaveMDFE(byTblMDFE.Fields("Controle"), tblFilial.Fields("UF"), tblManifestoMDFe.Fields("Data"), tblFilial.Fields("Documento"), tblManifestoMDFe.Fields("Numero"), byIdLote, byTblFilial.Fields("SerieMDFE"), vIMDFE_TPEMISSAO, byTblFilial.Fields("VersaoMDFE"))
            rNew("versao") = byTblFilial.Fields("VersaoMDFE")
            ' The key is read back right after Add without being assigned, so the DataSet
            ' generates it; every parent key below (ide_Id, emit_Id, rodo_Id and so on) is
            ' obtained the same way.
            Dim infMDFe_Id As Long = rNew("infMDFe_Id")

            ' Reopening tblConsultaMDFE discards the UFRegiao result, which has already been
            ' copied into ICUF. cMDF, cDV and Chave must already be stored in MovimentoMDFE for
            ' this Controle, or generation stops here.
            tblConsultaMDFE.Open("SELECT Numero, Digito, Chave FROM MovimentoMDFE WHERE Controle = " & byTblMDFE.Fields("Controle"), dbMDFE)
            If tblConsultaMDFE.EOF Then
                ImprimeNovo("Número aleatório MDFE não encontrado...", byTblMDFE.Fields("controle"), 0, True, True)
                Exit Function
            End If
            CMDF = tblConsultaMDFE.Fields("Numero")
            CDV = tblConsultaMDFE.Fields("Digito")
            vChave = tblConsultaMDFE.Fields("Chave")

            rNew = ds.Tables("ide").Rows.Add()
            ' ide_Id links the infMunCarrega and infPercurso rows added below to this ide row.
            Dim vIde_Id As Long = rNew("ide_Id")
            rNew("infMDFe_Id") = infMDFe_Id

            rNew("cUF") = ICUF
            rNew("tpAmb") = byTblFilial.Fields("AmbienteMDFE")
            rNew("tpEmit") = tblManifestoMDFe.Fields("TipoEmitente")

            ' tpTransp is written only when the carrier's document differs from the issuer's and
            ' the carrier type is non-zero. A manifest without a carrier has TipoTransportadora 0
            ' here and gets no tpTransp.
            If fCommander.ValNull(tblManifestoMDFe.Fields("TransportadoraDocumento"), "") <> byTblFilial.Fields("Documento") And
                fCommander.ValNull(tblManifestoMDFe.Fields("TipoTransportadora"), 0) <> 0 Then
                rNew("tpTransp") = tblManifestoMDFe.Fields("TipoTransportadora")
            End If

            ' Model 58 marks the document as an MDF-e. The series goes through CDbl, so a stored
            ' value such as 001 is written as 1.
            rNew("mod") = 58
            rNew("serie") = CDbl(byTblFilial.Fields("SerieMDFE"))
            rNew("nMDF") = tblManifestoMDFe.Fields("Numero")
            ' cMDF is zero-padded to eight digits; for example, a stored Numero of 4521 becomes
            ' 00004521.
            rNew("cMDF") = Format(CMDF, "00000000")
            rNew("cDV") = CDV

            ' The modal code is fixed at 1, and the modal subtree built below is always rodo;
            ' ModalidadeTransporte is checked separately only at the end.
            rNew("modal") = "1"

            ' Data supplies the day and only the HH:mm:ss part of Hora is kept. The joined text is
            ' reparsed with CDate and written as yyyy-MM-ddTHH:mm:ss plus the zone suffix, so a
            ' Hora of 14:05:09 ends as T14:05:09 followed by vFusoHorario.
            rNew("dhEmi") = Format(CDate(tblManifestoMDFe.Fields("Data") & " " & Format(tblManifestoMDFe.Fields("Hora"), "HH:mm:ss")), "yyyy-MM-ddTHH:mm:ss") & vFusoHorario

            rNew("tpEmis") = vIMDFE_TPEMISSAO
            rNew("procEmi") = 0
            rNew("verProc") = "3.0"
            rNew("UFIni") = tblManifestoMDFe.Fields("UFInicio")
            rNew("UFFim") = tblManifestoMDFe.Fields("UFDestino")
            ' dhIniViagem is skipped when DataViagemInicio is not a date. It is added at the end
            ' of ide here and moved after the route elements once the XML exists.
            If IsDate(tblManifestoMDFe.Fields("DataViagemInicio")) Then
                rNew("dhIniViagem") = Format(tblManifestoMDFe.Fields("DataViagemInicio"), "yyyy-MM-ddTHH:mm:ss") & vFusoHorario
            End If
            ' Only the value 1 enables indCarregaPosterior; any other value, or a null, leaves the
            ' element out.
            If fCommander.ValNull(tblManifestoMDFe.Fields("CarregamentoPosterior"), "**") = 1 Then
                rNew("indCarregaPosterior") = tblManifestoMDFe.Fields("CarregamentoPosterior")
            End If

            vSQL = "SELECT Cidade.CodigoMunicipioFOL, Cidade.Nome"
            vSQL += " FROM ManifestoMDFEMunicipios"
            vSQL += " INNER JOIN Cidade ON Cidade.Codigo = ManifestoMDFEMunicipios.Municipio"
            ' Tipo = 0 selects the loading municipalities; each row becomes one infMunCarrega
            ' under ide.
            vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle") & " AND Tipo = 0"
            tblMunPercurso.Open(vSQL, dbMDFE)
            While Not tblMunPercurso.EOF
                rNew = ds.Tables("infMunCarrega").Rows.Add()
                rNew("ide_Id") = vIde_Id
                rNew("cMunCarrega") = tblMunPercurso.Fields("CodigoMunicipioFOL")
                rNew("xMunCarrega") = tblMunPercurso.Fields("Nome")
                tblMunPercurso.MoveNext()
            End While

            ' Each transit UF stored for the manifest becomes one infPercurso under ide.
            vSQL = "SELECT UF"
            vSQL += " FROM ManifestoMDFEUFPercurso"
            vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
            tblUFPercurso.Open(vSQL, dbMDFE)
            While Not tblUFPercurso.EOF
                rNew = ds.Tables("infPercurso").Rows.Add()
                rNew("ide_Id") = vIde_Id
                rNew("UFPer") = tblUFPercurso.Fields("UF")
                tblUFPercurso.MoveNext()
            End While


            ' emit_Id from this row links the enderEmit row created next.
            rNew = ds.Tables("emit").Rows.Add()

            rNew("infMDFe_Id") = infMDFe_Id
            Dim emit_Id As Long = rNew("emit_Id")

            ' TipoDocumento 2 means a person: only digits are kept, padded to eleven for CPF. Any
            ' other type is a CNPJ: characters that are not letters or digits are removed and the
            ' rest is left-padded to 14, so 12.345/0001 becomes 00000123450001.
            If byTblFilial.Fields("TipoDocumento") = 2 Then
                rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(byTblFilial.Fields("documento"), ""), "**")), "00000000000")

            Else
                rNew("CNPJ") = Regex.Replace(byTblFilial.Fields("documento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")

            End If
            ' IE becomes the literal ISENTO when its digit string is empty or not numeric;
            ' otherwise the digits are written.
            vStr = fCommander.SoNumeros(tblFilial.Fields("IE"), "")

            If Not IsNumeric(vStr) Or Trim(vStr) = "" Then
                vStr = "ISENTO"
            Else
                vStr = fCommander.SoNumeros(vStr, "")

            End If
            rNew("IE") = vStr
            ' Names are cut to 60 characters and then trimmed, which keeps them within the element
            ' length.
            rNew("xNome") = Trim(Left(tblFilial.Fields("RazaoSocial"), 60))
            rNew("xFant") = Trim(Left(tblFilial.Fields("Nome"), 60))

            rNew = ds.Tables("enderEmit").Rows.Add()
            rNew("emit_Id") = emit_Id
            rNew("xLgr") = Trim(Left(tblFilial.Fields("Endereco"), 60))
            ' A blank street number is written as a single dot, so nro is never empty.
            If Trim(Left(tblFilial.Fields("NumeroEndereco"), 60)) <> "" Then
                rNew("nro") = Trim(Left(tblFilial.Fields("NumeroEndereco"), 60))
            Else
                rNew("nro") = "."
            End If
            rNew("xBairro") = Trim(Left(tblFilial.Fields("Bairro"), 60))
            rNew("cMun") = tblFilial.Fields("CidadeIBGE")
            rNew("xMun") = Trim(Left(tblFilial.Fields("NomeCidade"), 60))
            ' CEP keeps its digits and is padded to eight; for example, 12345 becomes 00012345.
            rNew("CEP") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblFilial.Fields("CEP"), ""), "**")), "00000000")
            rNew("UF") = Trim(Left(tblFilial.Fields("UF"), 2))

            vStr = fCommander.SoNumeros(tblFilial.Fields("Fone"), "")

            ' A phone without usable digits becomes 0 and is written as ten zeros. Format pads
            ' short numbers but does not cut longer ones, so an eleven-digit number keeps all
            ' eleven.
            If Not IsNumeric(vStr) Or Trim(vStr) = "" Then
                vStr = 0
            End If
            rNew("fone") = Format(CDbl(vStr), "0000000000")

            ' infModal carries the modal version. rodo under it holds everything road-specific,
            ' and its outer XML is later copied into xmlDocRodo for separate validation.
            rNew = ds.Tables("infModal").Rows.Add()
            rNew("infMDFe_Id") = infMDFe_Id
            rNew("versaoModal") = byTblFilial.Fields("VersaoMDFE")
            Dim infModal_Id As Long = rNew("infModal_Id")

            rNew = ds.Tables("rodo").Rows.Add()
            rNew("infModal_Id") = infModal_Id
            vRodoID = rNew("rodo_Id")

            ' codAgPorto is a column of rodo, so GetXml writes it before the child vehicle
            ' elements. It is moved after the last vehicle further down.
            If Trim(tblManifestoMDFe.Fields("CodigoAgendamentoPorto")) <> "" Then
                rNew("codAgPorto") = tblManifestoMDFe.Fields("CodigoAgendamentoPorto")
            End If

            ' infANTT is always created, even without an RNTRC, because CIOT, toll vouchers,
            ' contracting parties and payments all hang from vInfANTTID.
            rNew = ds.Tables("infANTT").Rows.Add()
            rNew("rodo_Id") = vRodoID
            vInfANTTID = rNew("infANTT_Id")

            ' RNTRC is written only when it is positive, padded to eight digits; for example,
            ' 123456 becomes 00123456.
            If fCommander.ValNull(tblFilial.Fields("RNTRC"), "**") > 0 Then
                rNew("RNTRC") = Format(CDbl(fCommander.ValNull(tblFilial.Fields("RNTRC"), "**")), "00000000")
            End If

            ' Each CIOT row gets a CPF when one is filled in; otherwise it gets the CNPJ, stripped
            ' to letters and digits and padded to 14.
            vSQL = "SELECT CIOT, CPF, CNPJ"
            vSQL += " FROM ManifestoMDFECIOT"
            vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
            tblConsultaMDFE.Open(vSQL, dbMDFE)
            While Not tblConsultaMDFE.EOF
                rNew = ds.Tables("infCIOT").Rows.Add()
                rNew("infANTT_Id") = vInfANTTID
                rNew("CIOT") = tblConsultaMDFE.Fields("CIOT")
                If Trim(fCommander.ValNull(tblConsultaMDFE.Fields("CPF"), "")) <> "" Then
                    rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblConsultaMDFE.Fields("CPF"), ""), "**")), "00000000000")

                Else
                    rNew("CNPJ") = Regex.Replace(tblConsultaMDFE.Fields("CNPJ").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")

                End If
                tblConsultaMDFE.MoveNext()
            End While

            vSQL = "SELECT CNPJFornecedor, CNPJPagamento, CPFPagamento, Numero, Valor, tpValePed"
            vSQL += " FROM ManifestoMDFEValePedagio"
            vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
            tblValePed.Open(vSQL, dbMDFE)
            ' Only the record at AbsolutePosition 0 creates the single valePed parent and its
            ' optional categCombVeic. Every record, the first included, adds one disp carrying
            ' vValePedId, so all toll entries share that parent.
            While Not tblValePed.EOF
                If tblValePed.AbsolutePosition = 0 Then
                    rNew = ds.Tables("valePed").Rows.Add()
                    rNew("infANTT_Id") = vInfANTTID

                    If Trim(fCommander.ValNull(tblManifestoMDFe.Fields("categCombVeic"), "")) <> "" Then
                        rNew("categCombVeic") = Trim(tblManifestoMDFe.Fields("categCombVeic"))
                    End If
                    vValePedId = rNew("valePed_Id")
                End If
                rNew = ds.Tables("disp").Rows.Add()
                rNew("valePed_Id") = vValePedId
                rNew("CNPJForn") = Regex.Replace(tblValePed.Fields("CNPJFornecedor").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")
                ' Padding an empty CNPJPagamento gives fourteen zeros, which is why the check also
                ' rejects 00000000000000; CNPJPg is written only for a payer CNPJ that is really
                ' filled.
                vTexto = Regex.Replace(tblValePed.Fields("CNPJPagamento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")
                If vTexto <> "" AndAlso vTexto <> "00000000000000" Then rNew("CNPJPg") = vTexto
                vTexto = ""

                ' CPFPg is written only when its digits are greater than zero, and then it is
                ' padded to eleven digits.
                If CDbl(fCommander.ValNull(fCommander.SoNumeros(tblValePed.Fields("CPFPagamento"), ""), "**")) > 0 Then rNew("CPFPg") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblValePed.Fields("CPFPagamento"), ""), "**")), "00000000000")
                rNew("nCompra") = tblValePed.Fields("Numero")
                ' Money values are formatted with two decimals and passed through CPonto before
                ' being stored; every monetary field below uses the same pattern.
                rNew("vValePed") = CPonto(Format(tblValePed.Fields("Valor"), "0.00"))

                If Trim(fCommander.ValNull(tblValePed.Fields("tpValePed"), "")) <> "" Then
                    rNew("tpValePed") = Trim(tblValePed.Fields("tpValePed"))
                End If

                tblValePed.MoveNext()
            End While

            vSQL = "SELECT TipoDocumento, Documento, NumeroContrato, ValorContrato"
            vSQL += " FROM ManifestoMDFEContratante"
            vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
            tblConsultaMDFE.Open(vSQL, dbMDFE)
            While Not tblConsultaMDFE.EOF
                rNew = ds.Tables("infContratante").Rows.Add()
                rNew("infANTT_Id") = vInfANTTID
                ' TipoDocumento 1 gives a padded CNPJ, 2 a padded CPF, and any other value is
                ' written, trimmed, as idEstrangeiro.
                If tblConsultaMDFE.Fields("TipoDocumento") = 1 Then
                    rNew("CNPJ") = Regex.Replace(tblConsultaMDFE.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")

                ElseIf tblConsultaMDFE.Fields("TipoDocumento") = 2 Then
                    rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblConsultaMDFE.Fields("Documento"), ""), "**")), "00000000000")

                Else
                    rNew("idEstrangeiro") = Trim(fCommander.ValNull(tblConsultaMDFE.Fields("Documento"), ""))

                End If
                ' The contracting party's key is kept before rNew is reused, so the optional
                ' infContrato row can point back to it.
                vIdInfContratante = rNew("infContratante_Id")
                ' infContrato needs both a contract number, which may hold letters, and a value above zero.
                If (fCommander.ValNull(tblConsultaMDFE.Fields("NumeroContrato"), "") <> "" And fCommander.ValNull(tblConsultaMDFE.Fields("ValorContrato"), 0) > 0) Then
                    rNew = ds.Tables("infContrato").Rows.Add()
                    rNew("infContratante_Id") = vIdInfContratante
                    rNew("NroContrato") = tblConsultaMDFE.Fields("NumeroContrato")
                    rNew("vContratoGlobal") = CPonto(Format(tblConsultaMDFE.Fields("ValorContrato"), "0.00"))

                End If

                tblConsultaMDFE.MoveNext()
            End While

            ' Responsavel supplies the payer's name and document, and IPEF supplies the CNPJ used
            ' when ModoPag is 1. Both joins are LEFT, so a payment lacking either still produces
            ' infPag.
            vSQL = "SELECT ManifestoMDFEPagamento.Controle, Responsavel.Nome, Responsavel.RazaoSocial, Responsavel.TipoDocumento, Responsavel.Documento, IPEF.Documento AS CNPJIPEF,"
            vSQL += " ManifestoMDFEPagamento.vContrato, ManifestoMDFEPagamento.indPag, ManifestoMDFEPagamento.codBanco, ManifestoMDFEPagamento.codAgencia, ManifestoMDFEPagamento.ModoPag, AnteciparParcelas, "
            vSQL += " ManifestoMDFEPagamento.PIX"
            vSQL += " FROM ManifestoMDFEPagamento"
            vSQL += " LEFT JOIN Forcli AS Responsavel ON ManifestoMDFEPagamento.CodigoResponsavelPagamento = Responsavel.Codigo"
            vSQL += " LEFT JOIN Forcli AS IPEF ON ManifestoMDFEPagamento.CodigoIPEF = IPEF.Codigo"
            vSQL += " WHERE ManifestoMDFEPagamento.ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
            tblConsultaMDFE.Open(vSQL, dbMDFE)
            While Not tblConsultaMDFE.EOF
                rNew = ds.Tables("infPag").Rows.Add()

                rNew("infANTT_Id") = vInfANTTID
                vInfPag = rNew("infPag_Id")
                ' Companies (TipoDocumento 1) use RazaoSocial as xNome and everyone else uses
                ' Nome. The document element follows the same split as contracting parties: 1
                ' CNPJ, 2 CPF, otherwise idEstrangeiro.
                If tblConsultaMDFE.Fields("TipoDocumento") = 1 Then
                    rNew("xNome") = Trim(tblConsultaMDFE.Fields("RazaoSocial"))
                    rNew("CNPJ") = Regex.Replace(tblConsultaMDFE.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")
                Else
                    rNew("xNome") = Trim(tblConsultaMDFE.Fields("Nome"))

                    If tblConsultaMDFE.Fields("TipoDocumento") = 2 Then
                        rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblConsultaMDFE.Fields("Documento"), ""), "**")), "00000000000")

                    Else
                        rNew("idEstrangeiro") = Trim(fCommander.ValNull(tblConsultaMDFE.Fields("Documento"), ""))

                    End If

                End If
                rNew("vContrato") = CPonto(Format(tblConsultaMDFE.Fields("vContrato"), "0.00"))
                rNew("indPag") = tblConsultaMDFE.Fields("indPag")
                ' Any positive AnteciparParcelas sets indAntecipaAdiant. tpAntecip copies the
                ' values 0, 1 and 2 as text; any other value leaves tpAntecip out while
                ' indAntecipaAdiant is still set.
                If fCommander.ValNull(tblConsultaMDFE.Fields("AnteciparParcelas"), 0) > 0 Then
                    rNew("indAntecipaAdiant") = 1

                End If
                Select Case fCommander.ValNull(tblConsultaMDFE.Fields("AnteciparParcelas"), 0)
                    Case 0
                        rNew("tpAntecip") = "0"
                    Case 1
                        rNew("tpAntecip") = "1"
                    Case 2
                        rNew("tpAntecip") = "2"
                End Select


                ' tblComp serves both the components and the instalments of the current payment,
                ' each query opened after the previous loop has ended. tpComp is two digits; for
                ' example, 1 becomes 01.
                tblComp.Open("SELECT tpComp, vComp, xComp FROM ManifestoMDFEPagamentoComponentes WHERE ControleMDFEPagamento = " & tblConsultaMDFE.Fields("Controle"), dbMDFE)
                While Not tblComp.EOF
                    rNew = ds.Tables("Comp").Rows.Add()

                    rNew("infPag_Id") = vInfPag
                    rNew("tpComp") = Format(tblComp.Fields("tpComp"), "00")
                    rNew("vComp") = CPonto(Format(tblComp.Fields("vComp"), "0.00"))
                    If Trim(tblComp.Fields("xComp")) <> "" Then
                        rNew("xComp") = Trim(tblComp.Fields("xComp"))

                    End If
                    tblComp.MoveNext()
                End While

                ' Instalment numbers are padded to three digits (2 becomes 002), and due dates are
                ' written as yyyy-MM-dd.
                tblComp.Open("SELECT nParcela, dVenc, vParcela FROM ManifestoMDFEPagamentoPrazo WHERE ControleMDFEPagamento = " & tblConsultaMDFE.Fields("Controle"), dbMDFE)
                While Not tblComp.EOF
                    rNew = ds.Tables("infPrazo").Rows.Add()

                    rNew("infPag_Id") = vInfPag
                    rNew("nParcela") = Format(tblComp.Fields("nParcela"), "000")
                    rNew("dVenc") = Format(CDate(tblComp.Fields("dVenc")), "yyyy-MM-dd")
                    rNew("vParcela") = CPonto(Format(tblComp.Fields("vParcela"), "0.00"))

                    tblComp.MoveNext()
                End While


                ' infBanc is added for every payment. ModoPag 0 fills bank and agency, 1 the IPEF
                ' CNPJ (stripped but not padded), and 2 the PIX key cut to 60 characters. Other
                ' values leave infBanc empty.
                rNew = ds.Tables("infBanc").Rows.Add()
                rNew("infPag_Id") = vInfPag

                Select Case tblConsultaMDFE.Fields("ModoPag")
                    Case 0
                        rNew("codBanco") = Trim(tblConsultaMDFE.Fields("codBanco"))
                        rNew("codAgencia") = Trim(tblConsultaMDFE.Fields("codAgencia"))
                    Case 1
                        rNew("CNPJIPEF") = Regex.Replace(tblConsultaMDFE.Fields("CNPJIPEF").ToString(), "[^a-zA-Z0-9]", "")
                    Case 2
                        rNew("PIX") = Left(fCommander.ValNull(tblConsultaMDFE.Fields("PIX"), ""), 60)
                End Select

                tblConsultaMDFE.MoveNext()
            End While

            ' A plate may be registered under more than one carrier. TOP 1 with this ORDER BY
            ' returns the row of the manifest's own carrier when there is one, and another
            ' carrier's row otherwise. With no match, no veicTracao, prop or condutor is emitted.
            vSQL = "SELECT TOP 1 TransportadoraVeiculo.*, Transportadora.Documento, Transportadora.TipoDocumento, Transportadora.RNTRC, Transportadora.Nome, Transportadora.IE, Transportadora.UF"
            vSQL += " FROM TransportadoraVeiculo"
            vSQL += " INNER JOIN Transportadora ON TransportadoraVeiculo.CodigoTransportadora = Transportadora.Codigo"
            vSQL += " WHERE TransportadoraVeiculo.Placa = '" & Replace(tblManifestoMDFe.Fields("Placa") & "", "'", "''") & "'"
            vSQL += " ORDER BY CASE WHEN Transportadora.Codigo = " & tblManifestoMDFe.Fields("Transportadora") & " THEN 0 ELSE 1 END"
            tblTransportadoraVeiculo.Open(vSQL, dbMDFE)

            If Not tblTransportadoraVeiculo.EOF Then
                rNew = ds.Tables("veicTracao").Rows.Add()

                rNew("rodo_Id") = vRodoID
                vVeicTracaoID = rNew("veicTracao_Id")

                ' Plate, RENAVAM, tare and capacities are copied as stored; RENAVAM is skipped
                ' when blank.
                rNew("placa") = tblTransportadoraVeiculo.Fields("Placa")
                If Trim(tblTransportadoraVeiculo.Fields("Renavam")) <> "" Then
                    rNew("RENAVAM") = tblTransportadoraVeiculo.Fields("Renavam")
                End If
                rNew("tara") = tblTransportadoraVeiculo.Fields("Tara")
                rNew("capKG") = tblTransportadoraVeiculo.Fields("CapacidadeKG")
                rNew("capM3") = tblTransportadoraVeiculo.Fields("CapacidadeM3")
                ' tpRod and tpCar are two-digit codes; for example, 3 becomes 03.
                rNew("tpRod") = Format(CDbl(tblTransportadoraVeiculo.Fields("TipoRodado")), "00")
                rNew("tpCar") = Format(CDbl(tblTransportadoraVeiculo.Fields("TipoCarroceria")), "00")

                rNew("UF") = tblTransportadoraVeiculo.Fields("UFLicenciado")

                '\\\ PROPRIETARIO ///
                If tblFilial.Fields("documento") <> tblTransportadoraVeiculo.Fields("Documento") And
                fCommander.ValNull(tblTransportadoraVeiculo.Fields("NaoIdentificarProprietarioMDFe"), "**") = 0 Then
                    ' Owner data is written only when the vehicle's carrier document differs from
                    ' the branch document and the carrier is not flagged to hide the owner. Under
                    ' Option Compare Text, that document comparison ignores letter case.
                    rNew = ds.Tables("prop").Rows.Add()
                    rNew("veicTracao_Id") = vVeicTracaoID
                    ' The document element is skipped when the carrier document has no letters or
                    ' digits. TipoDocumento 1 gives a padded CNPJ; anything else gives a padded
                    ' CPF.
                    vTexto = Regex.Replace(tblTransportadoraVeiculo.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "")
                    If vTexto <> "" Then

                        If tblTransportadoraVeiculo.Fields("TipoDocumento") = 1 Then
                            rNew("CNPJ") = Regex.Replace(tblTransportadoraVeiculo.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")
                        Else
                            rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblTransportadoraVeiculo.Fields("Documento"), ""), "**")), "00000000000")

                        End If
                    End If

                    If fCommander.ValNull(tblTransportadoraVeiculo.Fields("RNTRC"), "**") > 0 Then
                        rNew("RNTRC") = Format(CDbl(fCommander.ValNull(tblTransportadoraVeiculo.Fields("RNTRC"), "**")), "00000000")
                    End If

                    rNew("xNome") = Trim(Left(tblTransportadoraVeiculo.Fields("Nome"), 60))
                    ' Unlike the issuer's IE, an owner IE that is empty or not numeric is not
                    ' replaced with ISENTO; whatever SoNumeros returned is written.
                    vStr = fCommander.SoNumeros(tblTransportadoraVeiculo.Fields("IE"), "")

                    If Not IsNumeric(vStr) Or Trim(vStr) = "" Then
                    Else
                        vStr = fCommander.SoNumeros(vStr, "")
                    End If
                    rNew("IE") = vStr

                    ' The owner's UF comes from the carrier, cut to two characters, while the UF
                    ' of veicTracao is the licensing state.
                    rNew("UF") = Left(tblTransportadoraVeiculo.Fields("UF"), 2)
                    rNew("tpProp") = tblTransportadoraVeiculo.Fields("TipoProprietarioCodigo")

                End If
                '/// PROPRIETARIO \\\

                vSQL = "SELECT Vendedor.Nome, Vendedor.Documento"
                vSQL += " FROM ManifestoMDFEMotorista"
                vSQL += " INNER JOIN Vendedor ON ManifestoMDFEMotorista.Motorista = Vendedor.Codigo"
                vSQL += " WHERE ManifestoMDFEMotorista.ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
                ' Drivers are read only inside this block and attached to vVeicTracaoID. A CPF is
                ' added only when the document's digits are numeric, so a driver can appear with a
                ' name alone.
                tblMotorista.Open(vSQL, dbMDFE)
                While Not tblMotorista.EOF
                    rNew = ds.Tables("condutor").Rows.Add()

                    rNew("veicTracao_Id") = vVeicTracaoID
                    rNew("xNome") = Trim(Left(tblMotorista.Fields("Nome"), 60))
                    If IsNumeric(fCommander.SoNumeros(tblMotorista.Fields("Documento"), "")) Then
                        rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblMotorista.Fields("Documento"), ""), "**")), "00000000000")

                    End If
                    tblMotorista.MoveNext()
                End While

            End If

            ' Selects up to three trailers by PlacaCarreta, PlacaCarreta2 and PlacaCarreta3. For
            ' each plate, OUTER APPLY picks one carrier row, preferring the manifest's carrier.
            ' GROUP BY folds duplicate TransportadoraVeiculo rows for a plate into one, so each
            ' trailer plate yields a single veicReboque.
            vSQL = "SELECT TransportadoraVeiculo.Placa, Transportadora.*"
            vSQL += " FROM TransportadoraVeiculo"
            vSQL += " OUTER APPLY (SELECT TOP 1 TP.Documento, TP.TipoDocumento, TP.RNTRC, TP.Nome, TP.IE, TP.UF,"
            vSQL += " 			   TPV.Renavam, TPV.Tara, TPV.CapacidadeKG, TPV.CapacidadeM3,"
            vSQL += " 			   TPV.TipoCarroceria, TPV.UFLicenciado, TPV.NaoIdentificarProprietarioMDFe, TPV.TipoProprietarioCodigo"
            vSQL += "    	       FROM TransportadoraVeiculo TPV"
            vSQL += " 			   INNER JOIN Transportadora TP ON TPV.CodigoTransportadora = TP.Codigo"
            vSQL += " 			   WHERE TPV.Placa = TransportadoraVeiculo.Placa"
            vSQL += " 			   ORDER BY CASE WHEN TP.Codigo = " & tblManifestoMDFe.Fields("Transportadora") & " THEN 0 ELSE 1 END) Transportadora"
            vSQL += " WHERE TransportadoraVeiculo.Placa = '" & Replace(tblManifestoMDFe.Fields("PlacaCarreta") & "", "'", "''") & "'"
            vSQL += " OR TransportadoraVeiculo.Placa = '" & Replace(tblManifestoMDFe.Fields("PlacaCarreta2") & "", "'", "''") & "'"
            vSQL += " OR TransportadoraVeiculo.Placa = '" & Replace(tblManifestoMDFe.Fields("PlacaCarreta3") & "", "'", "''") & "'"
            vSQL += " GROUP BY TransportadoraVeiculo.Placa, Transportadora.Documento, Transportadora.TipoDocumento, Transportadora.RNTRC, Transportadora.Nome, Transportadora.IE, Transportadora.UF, "
            vSQL += " Transportadora.Renavam, Transportadora.Tara, Transportadora.CapacidadeKG, Transportadora.CapacidadeM3, Transportadora.TipoCarroceria, Transportadora.UFLicenciado, "
            vSQL += " Transportadora.NaoIdentificarProprietarioMDFe, Transportadora.TipoProprietarioCodigo"
            tblTransportadoraVeiculo.Open(vSQL, dbMDFE)
            If Not tblTransportadoraVeiculo.EOF Then
                While Not tblTransportadoraVeiculo.EOF
                    ' Trailers carry tpCar but no tpRod; otherwise their fields mirror the
                    ' traction vehicle's.
                    rNew = ds.Tables("veicReboque").Rows.Add()

                    rNew("rodo_Id") = vRodoID
                    vVeicReboqueID = rNew("veicReboque_Id")
                    rNew("placa") = tblTransportadoraVeiculo.Fields("Placa")
                    If Trim(tblTransportadoraVeiculo.Fields("Renavam")) <> "" Then
                        rNew("RENAVAM") = tblTransportadoraVeiculo.Fields("Renavam")
                    End If
                    rNew("tara") = tblTransportadoraVeiculo.Fields("Tara")
                    rNew("capKG") = tblTransportadoraVeiculo.Fields("CapacidadeKG")
                    rNew("capM3") = tblTransportadoraVeiculo.Fields("CapacidadeM3")
                    rNew("tpCar") = Format(CDbl(tblTransportadoraVeiculo.Fields("TipoCarroceria")), "00")
                    rNew("UF") = tblTransportadoraVeiculo.Fields("UFLicenciado")

                    '\\\ PROPRIETARIO ///
                    If tblFilial.Fields("documento") <> tblTransportadoraVeiculo.Fields("Documento") And
                    fCommander.ValNull(tblTransportadoraVeiculo.Fields("NaoIdentificarProprietarioMDFe"), "**") = 0 Then
                        ' The trailer owner goes into table prop1 because ds already uses prop
                        ' under veicTracao; the tag is renamed to prop after GetXml.
                        rNew = ds.Tables("prop1").Rows.Add()
                        rNew("veicReboque_Id") = vVeicReboqueID

                        vTexto = Regex.Replace(tblTransportadoraVeiculo.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "")
                        If vTexto <> "" Then

                            If tblTransportadoraVeiculo.Fields("TipoDocumento") = 1 Then
                                rNew("CNPJ") = Regex.Replace(tblTransportadoraVeiculo.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")
                            Else
                                rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblTransportadoraVeiculo.Fields("Documento"), ""), "**")), "00000000000")

                            End If
                        End If
                        vTexto = ""
                        If fCommander.ValNull(tblTransportadoraVeiculo.Fields("RNTRC"), "**") > 0 Then
                            rNew("RNTRC") = Format(CDbl(fCommander.ValNull(tblTransportadoraVeiculo.Fields("RNTRC"), "**")), "00000000")

                        End If
                        rNew("xNome") = Trim(Left(tblTransportadoraVeiculo.Fields("Nome"), 60))
                        vStr = fCommander.SoNumeros(tblTransportadoraVeiculo.Fields("IE"), "")

                        If Not IsNumeric(vStr) Or Trim(vStr) = "" Then
                        Else
                            vStr = fCommander.SoNumeros(vStr, "")
                        End If
                        rNew("IE") = vStr
                        rNew("UF") = Left(tblTransportadoraVeiculo.Fields("UF"), 2)
                        rNew("tpProp") = tblTransportadoraVeiculo.Fields("TipoProprietarioCodigo")

                    End If
                    '/// PROPRIETARIO \\\
                    tblTransportadoraVeiculo.MoveNext()
                End While
            End If

            ' A single infDoc holds every unloading municipality of the manifest.
            rNew = ds.Tables("infDoc").Rows.Add()
            rNew("infMDFe_Id") = infMDFe_Id
            vInfDocID = rNew("infDoc_Id")

            ' Grouping by MunicipioDescarga gives one infMunDescarga per distinct unloading city.
            ' The CT-e and NF-e keys for that city are then read with two further queries on the
            ' same table.
            vSQL = "SELECT ManifestoMDFEDocumentos.MunicipioDescarga, Cidade.CodigoMunicipioFOL, Cidade.Nome"
            vSQL += " FROM ManifestoMDFEDocumentos"
            vSQL += " INNER JOIN Cidade ON Cidade.Codigo = ManifestoMDFEDocumentos.MunicipioDescarga"
            vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
            vSQL += " GROUP BY ManifestoMDFEDocumentos.MunicipioDescarga, Cidade.CodigoMunicipioFOL, Cidade.Nome"
            tblManifestoMDFeDoc.Open(vSQL, dbMDFE)
            While Not tblManifestoMDFeDoc.EOF
                rNew = ds.Tables("infMunDescarga").Rows.Add()
                rNew("infDoc_Id") = vInfDocID
                vInfMunDescarregaID = rNew("infMunDescarga_Id")
                rNew("cMunDescarga") = Trim(tblManifestoMDFeDoc.Fields("CodigoMunicipioFOL"))
                rNew("xMunDescarga") = Trim(tblManifestoMDFeDoc.Fields("Nome"))

                vSQL = "SELECT * "
                vSQL += " FROM ManifestoMDFEDocumentos"
                vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle") & " AND MunicipioDescarga = " & tblManifestoMDFeDoc.Fields("MunicipioDescarga")
                ' TipoDocumento 1 rows are CT-e keys, and the TipoDocumento 3 rows further down
                ' are NF-e keys; documents of other types are not written.
                vSQL += " AND TipoDocumento = 1"
                tblConsultaMDFEDOC.Open(vSQL, dbMDFE)
                While Not tblConsultaMDFEDOC.EOF

                    rNew = ds.Tables("infCTe").Rows.Add()
                    rNew("infMunDescarga_Id") = vInfMunDescarregaID
                    vInfCteID = rNew("infCTe_Id")
                    rNew("chCTe") = Trim(tblConsultaMDFEDOC.Fields("Chave"))

                    ' Transport units, their seals, cargo units and cargo seals nest four levels
                    ' deep under each CT-e. tblConsultaMDFEUNTPLcre is reused for both
                    ' transport-unit and cargo-unit seals, which works because the transport-seal
                    ' loop has finished before the cargo loop reopens it.
                    vSQL = "SELECT *"
                    vSQL += " FROM ManifestoMDFEUnidadeTransporte"
                    vSQL += " WHERE ControleDocumento = " & tblConsultaMDFEDOC.Fields("Controle")
                    tblConsultaMDFEUNTP.Open(vSQL, dbMDFE)
                    While Not tblConsultaMDFEUNTP.EOF

                        rNew = ds.Tables("infUnidTransp").Rows.Add()
                        rNew("infCTe_Id") = vInfCteID
                        vInfUnidDeTranspID = rNew("infUnidTransp_Id")
                        rNew("tpUnidTransp") = Trim(tblConsultaMDFEUNTP.Fields("Tipo"))
                        rNew("idUnidTransp") = Trim(tblConsultaMDFEUNTP.Fields("Identificacao"))

                        vSQL = "SELECT *"
                        vSQL += " FROM ManifestoMDFEUnidadeTransporteLacres"
                        vSQL += " WHERE ControleUnidadeTransporte = " & tblConsultaMDFEUNTP.Fields("Controle")
                        tblConsultaMDFEUNTPLcre.Open(vSQL, dbMDFE)
                        While Not tblConsultaMDFEUNTPLcre.EOF
                            rNew = ds.Tables("lacUnidTransp").Rows.Add()
                            rNew("infUnidTransp_Id") = vInfUnidDeTranspID
                            rNew("nLacre") = Trim(tblConsultaMDFEUNTPLcre.Fields("Lacre"))
                            tblConsultaMDFEUNTPLcre.MoveNext()
                        End While

                        vSQL = "SELECT *"
                        vSQL += " FROM ManifestoMDFEUnidadeCarga"
                        vSQL += " WHERE ControleUnidadeTransporte = " & tblConsultaMDFEUNTP.Fields("Controle")
                        tblConsultaMDFEUNCG.Open(vSQL, dbMDFE)
                        While Not tblConsultaMDFEUNCG.EOF

                            rNew = ds.Tables("infUnidCarga").Rows.Add()
                            rNew("infUnidTransp_Id") = vInfUnidDeTranspID
                            vInfUnidCargaID = rNew("infUnidCarga_Id")
                            rNew("tpUnidCarga") = Trim(tblConsultaMDFEUNCG.Fields("Tipo"))
                            rNew("idUnidCarga") = Trim(tblConsultaMDFEUNCG.Fields("Identificacao"))

                            vSQL = "SELECT *"
                            vSQL += " FROM ManifestoMDFEUnidadeCargaLacres"
                            vSQL += " WHERE ControleUnidadeCarga = " & tblConsultaMDFEUNCG.Fields("Controle")
                            tblConsultaMDFEUNTPLcre.Open(vSQL, dbMDFE)
                            While Not tblConsultaMDFEUNTPLcre.EOF
                                rNew = ds.Tables("lacUnidCarga").Rows.Add()
                                rNew("infUnidCarga_Id") = vInfUnidCargaID
                                rNew("nLacre") = Trim(tblConsultaMDFEUNTPLcre.Fields("Lacre"))
                                tblConsultaMDFEUNTPLcre.MoveNext()
                            End While
                            tblConsultaMDFEUNCG.MoveNext()
                        End While
                        tblConsultaMDFEUNTP.MoveNext()
                    End While

                    ' Dangerous-goods rows are copied as trimmed text into peri under the current
                    ' CT-e.
                    vSQL = "SELECT NumeroONU, Nome, ClasseRisco, GrupoEmbalagem, Quantidade, QuantidadeTipoVolume"
                    vSQL += " FROM ManifestoMDFEProdutosPerigosos"
                    vSQL += " WHERE ControleDocumento = " & tblConsultaMDFEDOC.Fields("Controle")
                    tblConsultaMDFEPedig.Open(vSQL, dbMDFE)
                    While Not tblConsultaMDFEPedig.EOF

                        rNew = ds.Tables("peri").Rows.Add()
                        rNew("infCTe_Id") = vInfCteID
                        rNew("nONU") = Trim(tblConsultaMDFEPedig.Fields("NumeroONU"))
                        rNew("xNomeAE") = Trim(tblConsultaMDFEPedig.Fields("Nome"))
                        rNew("xClaRisco") = Trim(tblConsultaMDFEPedig.Fields("ClasseRisco"))
                        rNew("grEmb") = Trim(tblConsultaMDFEPedig.Fields("GrupoEmbalagem"))
                        rNew("qTotProd") = Trim(tblConsultaMDFEPedig.Fields("Quantidade"))
                        rNew("qVolTipo") = Trim(tblConsultaMDFEPedig.Fields("QuantidadeTipoVolume"))

                        tblConsultaMDFEPedig.MoveNext()
                    End While

                    tblConsultaMDFEDOC.MoveNext()
                End While

                ' The NF-e branch repeats the CT-e structure with tables suffixed 2
                ' (infUnidTransp2, lacUnidTransp2, infUnidCarga2, lacUnidCarga2, peri2), because
                ' ds cannot hold two tables with one name here; the suffixes are stripped after
                ' GetXml.
                vSQL = "SELECT * "
                vSQL += " FROM ManifestoMDFEDocumentos"
                vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle") & " AND MunicipioDescarga = " & tblManifestoMDFeDoc.Fields("MunicipioDescarga")
                vSQL += " AND TipoDocumento = 3"
                tblConsultaMDFEDOC.Open(vSQL, dbMDFE)
                While Not tblConsultaMDFEDOC.EOF

                    rNew = ds.Tables("infNFe").Rows.Add()
                    rNew("infMunDescarga_Id") = vInfMunDescarregaID
                    vInfNFeID = rNew("infNFe_Id")
                    rNew("chNFe") = Trim(tblConsultaMDFEDOC.Fields("Chave"))
                    ' SegCodBarra is optional and added only when it is non-blank.
                    If Trim(tblConsultaMDFEDOC.Fields("SegCodBarra")) <> "" Then
                        rNew("SegCodBarra") = Trim(tblConsultaMDFEDOC.Fields("SegCodBarra"))
                    End If

                    vSQL = "SELECT *"
                    vSQL += " FROM ManifestoMDFEUnidadeTransporte"
                    vSQL += " WHERE ControleDocumento = " & tblConsultaMDFEDOC.Fields("Controle")
                    tblConsultaMDFEUNTP.Open(vSQL, dbMDFE)
                    While Not tblConsultaMDFEUNTP.EOF

                        rNew = ds.Tables("infUnidTransp2").Rows.Add()
                        rNew("infNFe_Id") = vInfNFeID
                        vInfUnidDeTransp2ID = rNew("infUnidTransp2_Id")
                        rNew("tpUnidTransp") = Trim(tblConsultaMDFEUNTP.Fields("Tipo"))
                        rNew("idUnidTransp") = Trim(tblConsultaMDFEUNTP.Fields("Identificacao"))

                        vSQL = "SELECT *"
                        vSQL += " FROM ManifestoMDFEUnidadeTransporteLacres"
                        vSQL += " WHERE ControleUnidadeTransporte = " & tblConsultaMDFEUNTP.Fields("Controle")
                        tblConsultaMDFEUNTPLcre.Open(vSQL, dbMDFE)
                        While Not tblConsultaMDFEUNTPLcre.EOF
                            rNew = ds.Tables("lacUnidTransp2").Rows.Add()
                            rNew("infUnidTransp2_Id") = vInfUnidDeTransp2ID
                            rNew("nLacre") = Trim(tblConsultaMDFEUNTPLcre.Fields("Lacre"))
                            tblConsultaMDFEUNTPLcre.MoveNext()
                        End While

                        vSQL = "SELECT *"
                        vSQL += " FROM ManifestoMDFEUnidadeCarga"
                        vSQL += " WHERE ControleUnidadeTransporte = " & tblConsultaMDFEUNTP.Fields("Controle")
                        tblConsultaMDFEUNCG.Open(vSQL, dbMDFE)
                        While Not tblConsultaMDFEUNCG.EOF

                            rNew = ds.Tables("infUnidCarga2").Rows.Add()
                            rNew("infUnidTransp2_Id") = vInfUnidDeTransp2ID
                            vInfUnidCarga2ID = rNew("infUnidCarga2_Id")
                            rNew("tpUnidCarga") = Trim(tblConsultaMDFEUNCG.Fields("Tipo"))
                            rNew("idUnidCarga") = Trim(tblConsultaMDFEUNCG.Fields("Identificacao"))

                            vSQL = "SELECT *"
                            vSQL += " FROM ManifestoMDFEUnidadeCargaLacres"
                            vSQL += " WHERE ControleUnidadeCarga = " & tblConsultaMDFEUNCG.Fields("Controle")
                            tblConsultaMDFEUNTPLcre.Open(vSQL, dbMDFE)
                            While Not tblConsultaMDFEUNTPLcre.EOF
                                rNew = ds.Tables("lacUnidCarga2").Rows.Add()
                                rNew("infUnidCarga2_Id") = vInfUnidCarga2ID
                                rNew("nLacre") = Trim(tblConsultaMDFEUNTPLcre.Fields("Lacre"))
                                tblConsultaMDFEUNTPLcre.MoveNext()
                            End While
                            tblConsultaMDFEUNCG.MoveNext()
                        End While
                        tblConsultaMDFEUNTP.MoveNext()
                    End While

                    vSQL = "SELECT NumeroONU, Nome, ClasseRisco, GrupoEmbalagem, Quantidade, QuantidadeTipoVolume"
                    vSQL += " FROM ManifestoMDFEProdutosPerigosos"
                    vSQL += " WHERE ControleDocumento = " & tblConsultaMDFEDOC.Fields("Controle")
                    tblConsultaMDFEPedig.Open(vSQL, dbMDFE)
                    While Not tblConsultaMDFEPedig.EOF

                        rNew = ds.Tables("peri2").Rows.Add()
                        rNew("infNFe_Id") = vInfNFeID
                        rNew("nONU") = Trim(tblConsultaMDFEPedig.Fields("NumeroONU"))
                        rNew("xNomeAE") = Trim(tblConsultaMDFEPedig.Fields("Nome"))
                        rNew("xClaRisco") = Trim(tblConsultaMDFEPedig.Fields("ClasseRisco"))
                        rNew("grEmb") = Trim(tblConsultaMDFEPedig.Fields("GrupoEmbalagem"))
                        rNew("qTotProd") = Trim(tblConsultaMDFEPedig.Fields("Quantidade"))
                        rNew("qVolTipo") = Trim(tblConsultaMDFEPedig.Fields("QuantidadeTipoVolume"))

                        tblConsultaMDFEPedig.MoveNext()
                    End While
                    tblConsultaMDFEDOC.MoveNext()
                End While
                tblManifestoMDFeDoc.MoveNext()
            End While

            ' Each insurer row gives one seg with infResp and infSeg children. nApol and nAver are
            ' columns of seg, so GetXml writes them first, and they are moved after infSeg later.
            tblConsultaMDFESEG.Open("SELECT * FROM ManifestoMDFESeguradora WHERE ControleMDFe = " & tblManifestoMDFe.Fields("Controle"), dbMDFE)
            If Not tblConsultaMDFESEG.EOF Then
                While Not tblConsultaMDFESEG.EOF
                    rNew = ds.Tables("seg").Rows.Add()
                    rNew("infMDFe_Id") = infMDFe_Id

                    vIdSeg = rNew("seg_Id")
                    If Trim(fCommander.ValNull(tblConsultaMDFESEG.Fields("NumeroApolice"), "")) <> "" Then
                        rNew("nApol") = Trim(tblConsultaMDFESEG.Fields("NumeroApolice"))

                    End If

                    If Trim(fCommander.ValNull(tblConsultaMDFESEG.Fields("NumeroAverbacao"), "")) <> "" Then
                        rNew("nAver") = Trim(tblConsultaMDFESEG.Fields("NumeroAverbacao"))

                    End If

                    rNew = ds.Tables("infResp").Rows.Add()
                    rNew("seg_Id") = vIdSeg
                    rNew("respSeg") = tblConsultaMDFESEG.Fields("ResponsavelSeguro")

                    ' The responsible party's CNPJ keeps letters and digits without padding, and
                    ' the CPF keeps digits only. Nothing is written when the document has no
                    ' letters or digits.
                    vTexto = Regex.Replace(tblConsultaMDFESEG.Fields("ResponsavelDocumento").ToString(), "[^a-zA-Z0-9]", "")
                    If vTexto <> "" Then

                        If tblConsultaMDFESEG.Fields("ResponsavelTipoDocumento") = 1 Then
                            rNew("CNPJ") = vTexto
                        Else
                            rNew("CPF") = Trim(fCommander.SoNumeros(tblConsultaMDFESEG.Fields("ResponsavelDocumento"), ""))
                        End If
                    End If
                    vTexto = ""
                    rNew = ds.Tables("infSeg").Rows.Add()
                    rNew("seg_Id") = vIdSeg

                    ' Insurer name and CNPJ are each cut to 30 characters before use; the CNPJ is
                    ' then stripped to letters and digits.
                    If Trim(fCommander.ValNull(tblConsultaMDFESEG.Fields("SeguradoraNome"), "")) <> "" Then
                        rNew("xSeg") = Trim(Left(tblConsultaMDFESEG.Fields("SeguradoraNome"), 30))

                    End If

                    If Trim(fCommander.ValNull(tblConsultaMDFESEG.Fields("SeguradoraCNPJ"), "")) <> "" Then
                        rNew("CNPJ") = Regex.Replace(Trim(Left(tblConsultaMDFESEG.Fields("SeguradoraCNPJ"), 30)).ToString(), "[^a-zA-Z0-9]", "")

                    End If

                    tblConsultaMDFESEG.MoveNext()

                End While
            End If
            ' prodPred is written only when ProdutoPredominante is filled; tpCarga is two digits,
            ' so 5 becomes 05.
            If Trim(fCommander.ValNull(tblManifestoMDFe.Fields("ProdutoPredominante"), "")) <> "" Then
                rNew = ds.Tables("prodPred").Rows.Add()

                rNew("infMDFe_Id") = infMDFe_Id
                vprodPredID = rNew("prodPred_Id")
                rNew("tpCarga") = Format(fCommander.ValNull(tblManifestoMDFe.Fields("TipoCarga"), "**"), "00")
                rNew("xProd") = Trim(fCommander.ValNull(tblManifestoMDFe.Fields("ProdutoPredominante"), ""))
                If Trim(fCommander.ValNull(tblManifestoMDFe.Fields("ProdutoPredominanteEAN"), "")) <> "" Then
                    rNew("cEAN") = Trim(fCommander.ValNull(tblManifestoMDFe.Fields("ProdutoPredominanteEAN"), ""))
                End If
                If Trim(fCommander.ValNull(tblManifestoMDFe.Fields("ProdutoPredominanteNCM"), "")) <> "" Then
                    rNew("NCM") = Trim(fCommander.ValNull(tblManifestoMDFe.Fields("ProdutoPredominanteNCM"), ""))
                End If

                ' infLotacao is built only for a manifest with exactly one document, and only when
                ' that document has digits in CEPCarga or CEPDescarga. The second query returns
                ' that single row, and either CEP may still be written empty.
                vSQL = "SELECT COUNT(0) AS Count "
                vSQL += " FROM ManifestoMDFEDocumentos"
                vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
                tblConsultaMDFEDOC.Open(vSQL, dbMDFE)
                If tblConsultaMDFEDOC.Fields("Count") = 1 Then
                    vSQL = "SELECT CEPCarga, CEPDescarga "
                    vSQL += " FROM ManifestoMDFEDocumentos"
                    vSQL += " WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle")
                    tblConsultaMDFEDOC.Open(vSQL, dbMDFE)
                    If fCommander.SoNumeros(tblConsultaMDFEDOC.Fields("CEPCarga"), "") <> "" Or fCommander.SoNumeros(tblConsultaMDFEDOC.Fields("CEPDescarga"), "") <> "" Then
                        rNew = ds.Tables("infLotacao").Rows.Add()
                        rNew("prodPred_Id") = vprodPredID
                        vInfLotacaoID = rNew("infLotacao_Id")

                        rNew = ds.Tables("infLocalCarrega").Rows.Add()
                        rNew("infLotacao_Id") = vInfLotacaoID
                        rNew("CEP") = Trim(fCommander.ValNull(fCommander.SoNumeros(tblConsultaMDFEDOC.Fields("CEPCarga"), ""), ""))

                        rNew = ds.Tables("infLocalDescarrega").Rows.Add()
                        rNew("infLotacao_Id") = vInfLotacaoID
                        rNew("CEP") = Trim(fCommander.ValNull(fCommander.SoNumeros(tblConsultaMDFEDOC.Fields("CEPDescarga"), ""), ""))

                    End If
                End If
            End If

            ' qCTe and qNFe are written only when above zero. vCarga uses two decimals and qCarga
            ' four, so a PesoBruto of 1500.5 is formatted as 1500.5000 before CPonto. cUnid is
            ' padded to two digits.
            rNew = ds.Tables("tot").Rows.Add()
            rNew("infMDFe_Id") = infMDFe_Id

            If Trim(tblManifestoMDFe.Fields("QuantidadeCTe")) > 0 Then
                rNew("qCTe") = Trim(tblManifestoMDFe.Fields("QuantidadeCTe"))

            End If
            If Trim(tblManifestoMDFe.Fields("QuantidadeNFe")) > 0 Then
                rNew("qNFe") = Trim(tblManifestoMDFe.Fields("QuantidadeNFe"))
            End If
            rNew("vCarga") = CPonto(Format(tblManifestoMDFe.Fields("ValorCarga"), "0.00"))
            rNew("cUnid") = Format(tblManifestoMDFe.Fields("CodigoUNPesoBruto"), "00")
            rNew("qCarga") = CPonto(Format(tblManifestoMDFe.Fields("PesoBruto"), "0.0000"))

            ' Manifest-level seals go directly under infMDFe, separate from the unit seals under
            ' documents.
            tblLacres.Open("SELECT Lacre FROM ManifestoMDFELacres WHERE ControleMDFE = " & tblManifestoMDFe.Fields("Controle"), dbMDFE)
            While Not tblLacres.EOF
                rNew = ds.Tables("lacres").Rows.Add()
                rNew("infMDFe_Id") = infMDFe_Id
                rNew("nLacre") = Trim(tblLacres.Fields("Lacre"))
                tblLacres.MoveNext()
            End While

            ' Lists the documents stored in FilialAutorizacaoXML for this branch with Modelo
            ' 'MDF-e'. TipoDocumento 1 gives a padded CNPJ; anything else gives a padded CPF.
            tblConsultaMDFE.Open("SELECT TipoDocumento, Documento FROM CRP0001..FilialAutorizacaoXML AS FilialAutorizacaoXML WHERE Modelo = 'MDF-e' AND Filial = " & byTblFilial.Fields("Codigo"), dbMDFE)

            While Not tblConsultaMDFE.EOF
                rNew = ds.Tables("autXML").Rows.Add()
                rNew("infMDFe_Id") = infMDFe_Id
                If tblConsultaMDFE.Fields("TipoDocumento") = 1 Then
                    rNew("CNPJ") = Regex.Replace(tblConsultaMDFE.Fields("Documento").ToString(), "[^a-zA-Z0-9]", "").PadLeft(14, "0")
                Else
                    rNew("CPF") = Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(tblConsultaMDFE.Fields("Documento"), ""), "**")), "00000000000")
                End If

                tblConsultaMDFE.MoveNext()
            End While

            ' infAdic appears only when at least one of the two texts is filled, and each child
            ' appears only when its own text is.
            If Trim(fCommander.ValNull(tblManifestoMDFe.Fields("InformacoesComplementares"), "")) <> "" _
                Or Trim(fCommander.ValNull(tblManifestoMDFe.Fields("InformacoesAdicionais"), "")) <> "" Then
                rNew = ds.Tables("infAdic").Rows.Add()
                rNew("infMDFe_Id") = infMDFe_Id
                If Trim(tblManifestoMDFe.Fields("InformacoesAdicionais")) <> "" Then
                    rNew("infAdFisco") = Trim(tblManifestoMDFe.Fields("InformacoesAdicionais"))
                End If

                If Trim(tblManifestoMDFe.Fields("InformacoesComplementares")) <> "" Then
                    rNew("infCpl") = Trim(tblManifestoMDFe.Fields("InformacoesComplementares"))

                End If

            End If

            ' infRespTec carries fixed technical-contact values that do not depend on branch or
            ' manifest.
            rNew = ds.Tables("infRespTec").Rows.Add()
            rNew("infMDFe_Id") = infMDFe_Id
            rNew("CNPJ") = "11222333000181"
            rNew("xContato") = "Suporte Tecnico"
            rNew("email") = "suporte@empresa.example"
            rNew("fone") = "5100000000"
        Else
            ImprimeNovo("Manifesto MDFE não encontrado...", byTblMDFE.Fields("controle"), 0, True, True)
            Exit Function
        End If

        ' This point is reached only when the manifest was found, because the Else branch exits.
        ' The QR text uses vChave from MovimentoMDFE and the environment; for any tpEmis other
        ' than 1, a sign parameter from geraAssinaturaDigitalMDfe is appended.
        rNew = ds.Tables("infMDFeSupl").Rows.Add()
        rNew("qrCodMDFe") = "https://dfe-portal.svrs.rs.gov.br/mdfe/qrCode?chMDFe=" & vChave & "&tpAmb=" & byTblFilial.Fields("AmbienteMDFE")
        If vIMDFE_TPEMISSAO <> 1 Then
            rNew("qrCodMDFe") = rNew("qrCodMDFe") & "&sign=" & geraAssinaturaDigitalMDfe(byTblFilial, vChave)

        End If

        ' GetXml writes each row's column values as child elements and nests related child rows
        ' after them, which is why several elements are moved further down.
        vStr = ds.GetXml


        ' Repeated MDF-e tags were created as suffixed table names so the DataSet keeps them
        ' apart. These Replace calls rename every occurrence in the text, ignoring case, back to
        ' the schema names.
        vStr = Replace(vStr, "lacUnidCarga3", "lacUnidCarga", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "infUnidCarga3", "infUnidCarga", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "lacUnidTransp3", "lacUnidTransp", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "infUnidTransp3", "infUnidTransp", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "lacUnidCarga2", "lacUnidCarga", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "infUnidCarga2", "infUnidCarga", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "lacUnidTransp2", "lacUnidTransp", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "infUnidTransp2", "infUnidTransp", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "lacUnidCarga1", "lacUnidCarga", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "infUnidCarga1", "infUnidCarga", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "lacUnidTransp1", "lacUnidTransp", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "infUnidTransp1", "infUnidTransp", 1, -1, CompareMethod.Text)
        ' peri2 and prop1 come from the NF-e dangerous-goods table and the trailer owner table.
        vStr = Replace(vStr, "peri2", "peri", 1, -1, CompareMethod.Text)
        vStr = Replace(vStr, "prop1", "prop", 1, -1, CompareMethod.Text)

        ' Loading the renamed text yields the XmlDocument in which nodes are reordered, signed and
        ' saved.
        xmlDoc.LoadXml(vStr)

        Dim xNode As Xml.XmlElement


        ' Inside veicTracao, prop and condutor arrive after tpRod, tpCar and UF. For each driver,
        ' prop is moved right after capM3 and that condutor right after prop; without prop, the
        ' condutor goes right after capM3. With no drivers the loop does not run and prop stays
        ' where GetXml put it.
        xNode = xmlDoc.GetElementsByTagName("veicTracao").Item(0)
        If xNode IsNot Nothing Then
            For vLong = 0 To xmlDoc.GetElementsByTagName("condutor").Count - 1

                If xNode.GetElementsByTagName("prop").Item(0) IsNot Nothing Then
                    xNode.InsertAfter(xNode.GetElementsByTagName("prop").Item(0), xNode.GetElementsByTagName("capM3").Item(0))
                    If xNode.GetElementsByTagName("condutor").Item(vLong) IsNot Nothing Then
                        xNode.InsertAfter(xNode.GetElementsByTagName("condutor").Item(vLong), xNode.GetElementsByTagName("prop").Item(0))
                    End If
                Else
                    xNode.InsertAfter(xNode.GetElementsByTagName("condutor").Item(vLong), xNode.GetElementsByTagName("capM3").Item(0))

                End If
            Next
        End If

        ' In every seg, nApol is moved after infSeg and nAver after nApol, giving infResp, infSeg,
        ' nApol, nAver. nAver stays in place when there is no nApol.
        For vLong = 0 To xmlDoc.GetElementsByTagName("seg").Count - 1
            xNode = xmlDoc.GetElementsByTagName("seg").Item(vLong)
            If xNode IsNot Nothing Then
                If Not xNode.GetElementsByTagName("nApol").Item(0) Is Nothing And Not xNode.GetElementsByTagName("infSeg").Item(0) Is Nothing Then
                    xNode.InsertAfter(xNode.GetElementsByTagName("nApol").Item(0), xNode.GetElementsByTagName("infSeg").Item(0))
                End If
                If Not xNode.GetElementsByTagName("nAver").Item(0) Is Nothing And Not xNode.GetElementsByTagName("nApol").Item(0) Is Nothing Then
                    xNode.InsertAfter(xNode.GetElementsByTagName("nAver").Item(0), xNode.GetElementsByTagName("nApol").Item(0))
                End If

            End If
        Next

        ' For each infPag, every Comp is moved before vContrato, and inside that loop every
        ' infPrazo is moved before tpAntecip, so instalments are reordered only when the payment
        ' has at least one component. When tpAntecip is absent, InsertBefore with a Nothing
        ' reference appends the instalment at the end of infPag.
        xNode = xmlDoc.GetElementsByTagName("infANTT").Item(0)
        If xNode.GetElementsByTagName("infPag").Item(0) IsNot Nothing Then
            For vIdChild As Integer = 0 To xmlDoc.GetElementsByTagName("infPag").Count - 1
                xNode = xmlDoc.GetElementsByTagName("infPag").Item(vIdChild)
                If xNode.GetElementsByTagName("Comp").Item(0) IsNot Nothing Then
                    For vLong = 0 To xNode.GetElementsByTagName("Comp").Count - 1
                        xNode.InsertBefore(xNode.GetElementsByTagName("Comp").Item(vLong), xNode.GetElementsByTagName("vContrato").Item(0))
                        If xNode.GetElementsByTagName("infPrazo").Item(0) IsNot Nothing Then
                            For vIdChild2 As Integer = 0 To xNode.GetElementsByTagName("infPrazo").Count - 1
                                xNode.InsertBefore(xNode.GetElementsByTagName("infPrazo").Item(vIdChild2), xNode.GetElementsByTagName("tpAntecip").Item(0))
                            Next
                        End If
                    Next
                End If
            Next
        End If

        ' dhIniViagem goes right after the last infPercurso or, with no transit UFs, after the
        ' last infMunCarrega. InsertAfter moves the existing node rather than copying it.
        xNode = xmlDoc.GetElementsByTagName("infPercurso").Item(0)
        If xNode IsNot Nothing Then
            xNode = xmlDoc.GetElementsByTagName("dhIniViagem").Item(0)
            If xNode IsNot Nothing Then
                xNode = xmlDoc.GetElementsByTagName("ide").Item(0)
                xNode.InsertAfter(xNode.GetElementsByTagName("dhIniViagem").Item(0), xNode.GetElementsByTagName("infPercurso").Item(xNode.GetElementsByTagName("infPercurso").Count - 1))
            End If
        Else
            xNode = xmlDoc.GetElementsByTagName("infMunCarrega").Item(0)
            If xNode IsNot Nothing Then
                xNode = xmlDoc.GetElementsByTagName("dhIniViagem").Item(0)
                If xNode IsNot Nothing Then
                    xNode = xmlDoc.GetElementsByTagName("ide").Item(0)
                    xNode.InsertAfter(xNode.GetElementsByTagName("dhIniViagem").Item(0), xNode.GetElementsByTagName("infMunCarrega").Item(xNode.GetElementsByTagName("infMunCarrega").Count - 1))
                End If
            End If
        End If

        ' indCarregaPosterior is then placed right after dhIniViagem; without dhIniViagem it stays
        ' at the end of ide.
        xNode = xmlDoc.GetElementsByTagName("indCarregaPosterior").Item(0)
        If xNode IsNot Nothing Then
            xNode = xmlDoc.GetElementsByTagName("dhIniViagem").Item(0)
            If xNode IsNot Nothing Then
                xNode = xmlDoc.GetElementsByTagName("ide").Item(0)
                xNode.InsertAfter(xNode.GetElementsByTagName("indCarregaPosterior").Item(0), xNode.GetElementsByTagName("dhIniViagem").Item(0))
            End If
        End If

        ' categCombVeic is moved after the last disp inside valePed, as it was written before the
        ' disp children.
        xNode = xmlDoc.GetElementsByTagName("valePed").Item(0)
        If xNode IsNot Nothing Then
            xNode = xmlDoc.GetElementsByTagName("categCombVeic").Item(0)
            If xNode IsNot Nothing Then
                xNode = xmlDoc.GetElementsByTagName("valePed").Item(0)
                xNode.InsertAfter(xNode.GetElementsByTagName("categCombVeic").Item(0), xNode.GetElementsByTagName("disp").Item(xNode.GetElementsByTagName("disp").Count - 1))
            End If

        End If

        ' Each of the first three veicReboque elements has its prop moved right after capM3,
        ' matching the three trailer plates queried above.
        xNode = xmlDoc.GetElementsByTagName("rodo").Item(0)
        If xNode.GetElementsByTagName("veicReboque").Item(0) IsNot Nothing Then
            xNode = xmlDoc.GetElementsByTagName("veicReboque").Item(0)
            If xNode.GetElementsByTagName("prop").Item(0) IsNot Nothing Then
                xNode.InsertAfter(xNode.GetElementsByTagName("prop").Item(0), xNode.GetElementsByTagName("capM3").Item(0))
            End If
        End If

        xNode = xmlDoc.GetElementsByTagName("rodo").Item(0)
        If xNode.GetElementsByTagName("veicReboque").Count > 1 Then
            If xNode.GetElementsByTagName("veicReboque").Item(1) IsNot Nothing Then
                xNode = xmlDoc.GetElementsByTagName("veicReboque").Item(1)
                If xNode.GetElementsByTagName("prop").Item(0) IsNot Nothing Then
                    xNode.InsertAfter(xNode.GetElementsByTagName("prop").Item(0), xNode.GetElementsByTagName("capM3").Item(0))
                End If
            End If
        End If


        xNode = xmlDoc.GetElementsByTagName("rodo").Item(0)
        If xNode.GetElementsByTagName("veicReboque").Count > 2 Then
            If xNode.GetElementsByTagName("veicReboque").Item(2) IsNot Nothing Then
                xNode = xmlDoc.GetElementsByTagName("veicReboque").Item(2)
                If xNode.GetElementsByTagName("prop").Item(0) IsNot Nothing Then
                    xNode.InsertAfter(xNode.GetElementsByTagName("prop").Item(0), xNode.GetElementsByTagName("capM3").Item(0))
                End If
            End If
        End If

        ' codAgPorto is moved after the last veicTracao and then, when trailers exist, after the
        ' last veicReboque, so it ends up after every vehicle.
        xNode = xmlDoc.GetElementsByTagName("rodo").Item(0)

        If xNode.GetElementsByTagName("veicTracao").Count > 0 AndAlso xNode.GetElementsByTagName("veicTracao").Item(xNode.GetElementsByTagName("veicTracao").Count - 1) IsNot Nothing AndAlso xNode.GetElementsByTagName("codAgPorto").Item(0) IsNot Nothing Then
            xNode.InsertAfter(xNode.GetElementsByTagName("codAgPorto").Item(0), xNode.GetElementsByTagName("veicTracao").Item(xNode.GetElementsByTagName("veicTracao").Count - 1))
        End If

        xNode = xmlDoc.GetElementsByTagName("rodo").Item(0)
        If xNode.GetElementsByTagName("veicReboque").Count > 0 AndAlso xNode.GetElementsByTagName("veicReboque").Item(xNode.GetElementsByTagName("veicReboque").Count - 1) IsNot Nothing AndAlso xNode.GetElementsByTagName("codAgPorto").Item(0) IsNot Nothing Then
            xNode.InsertAfter(xNode.GetElementsByTagName("codAgPorto").Item(0), xNode.GetElementsByTagName("veicReboque").Item(xNode.GetElementsByTagName("veicReboque").Count - 1))
        End If

        ' For ModalidadeTransporte 1, the rodo subtree is copied into its own document before
        ' signing, so the copy carries no signature.
        If tblManifestoMDFe.Fields("ModalidadeTransporte") = 1 Then
            xmlDocRodo.LoadXml(xmlDoc.GetElementsByTagName("rodo").Item(0).OuterXml)
        End If

        ' A signing error stops generation before anything is written to disk or inserted into
        ' CTE..MDFE.
        Try
            geraAssinaturaDigitalXML(xmlDoc, vChave, byTblFilial)
        Catch ex As Exception
            ImprimeNovo("Erro ao assinar xml da Filial [" & byTblFilial.Fields("Codigo") & "]: " & ex.Message, byTblMDFE.Fields("controle"), 0, True, True)
            Exit Function
        End Try

        ' The file is named with the MovimentoMDFE key followed by -MDFE.xml, in the
        ' CTERepositorioTemp folder under fCommander.Caminho.
        xmlDoc.Save(fCommander.Caminho & "\CTERepositorioTemp\" & vChave & "-MDFE.xml")

        If tblManifestoMDFe.Fields("ModalidadeTransporte") = 1 Then
            xmlDocRodo.Save(fCommander.Caminho & "\CTERepositorioTemp\" & vChave & "-MDFE-RODO.xml")
        End If
        ' Runs with this manifest's Controle filter just before the INSERT that stores the same
        ' Controle in CTE..MDFE.
        fCommander.Exclusao("MDFE", " WHERE Controle = " & byTblMDFE.Fields("controle"), dbMDFE, "CTE")

        ' tblAux is reused from the TpEmissao update; the signed XML text is stored with the
        ' manifest's Controle.
        tblAux.Add("")
        tblAux.Add("Controle", byTblMDFE.Fields("Controle"), 0)
        tblAux.Add("XML", xmlDoc.OuterXml, 2)
        fCommander.AtribuirDataOperador(tblAux)
        dbMDFE.Execute("INSERT INTO CTE..MDFE " & tblAux.Insert)

        ' fErrControle holds this manifest's Controle while validaXML runs and is reset to 0
        ' afterwards.
        fErrControle = byTblMDFE.Fields("Controle")
        ' Validation runs only after the XML has been saved and stored. It uses the mdfe_v schema,
        ' plus mdfeModalRodoviario_v for road transport, for the branch's VersaoMDFE; a mirror run
        ' (byEspelho True) skips both checks.
        If byEspelho = False Then
            validaXML(xmlDoc, fCommander.Caminho & "\Schema\mdfe_v" & byTblFilial.Fields("VersaoMDFE") & ".xsd")
            If tblManifestoMDFe.Fields("ModalidadeTransporte") = 1 Then
                validaXML(xmlDocRodo, fCommander.Caminho & "\Schema\mdfeModalRodoviario_v" & byTblFilial.Fields("VersaoMDFE") & ".xsd")
            End If
        End If
        fErrControle = 0
        ' Reached only after signing, saving and storing, and, for runs that are not mirrors,
        ' validation.
        GerarMDFE_3 = True

    End Function

End Class
