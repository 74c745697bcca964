' Builds delivery-proof events for NF-e (model 55) and CT-e (model 57) rows in
' MovimentoComprovanteEntrega that have StatusEvento = 1. Each row becomes an event XML that is
' signed, schema-validated, saved back to the row and then passed to TransmiteComprovanteEntrega.
' Processa is the entry point: it runs IniciaProcesso, which reads model 55 and then 57, and after
' that calls CancelarComprovanteEntrega for both models. The fRodando flag makes an overlapping
' call do nothing. LerComprovanteEntrega sets fTipoEvento and fModeloSigla for the model being
' read, and its loop body depends on them. Option Compare Text makes every string = and <> here
' case-insensitive, including the "NFe" check and the empty-coordinate tests.
Option Compare Text

Imports System.Xml
Imports CentralDranolix.Net


Partial Public Class ComprovanteEntregaAnt
    ''' <summary>
    ''' Holds the Guid of the row being processed; it is assigned just before each validaXML call.
    ''' </summary>
    Private errControleCE As Guid
    Dim dbGeral As Connection
    Dim fCommander As Commander
    Private xmlNameSpace As String = "http://www.portalfiscal.inf.br/cte"
    Private fModeloSigla As String
    Private fTipoEvento As Integer
    Private fTipoEventoCanc As Integer
    ''' <summary>
    ''' Re-entry guard. IniciaProcesso sets it while running, and Processa clears it when an
    ''' exception escapes, so a failed run does not block every later call.
    ''' </summary>
    Private fRodando As Boolean

    ''' <summary>
    ''' Stores the connection and commander that every query, update and helper call in this class
    ''' goes through.
    ''' </summary>
    Sub New(byDB As Connection, byCommander As Commander)
        dbGeral = byDB
        fCommander = byCommander
    End Sub

    Sub Processa()
        Try
            IniciaProcesso()
        Catch ex As Exception
            ' Must be cleared here because IniciaProcesso never reaches its own reset when it
            ' throws.
            fRodando = False
            ' The error message is reported with no row Guid, since the failure is not tied to a
            ' single event.
            ImprimeComprovanteEntrega(ex.Message, Nothing, 0, True, True, False, 0)
        End Try
    End Sub

    Private Sub IniciaProcesso()
        If Not fRodando Then
            fRodando = True
            ' Order matters: both models are read and transmitted before any cancellation runs.
            ' Each call overwrites fTipoEvento and fModeloSigla.
            LerComprovanteEntrega(55)
            LerComprovanteEntrega(57)
            CancelarComprovanteEntrega(55)
            CancelarComprovanteEntrega(57)
            fRodando = False
        End If
    End Sub

    Private Sub LerComprovanteEntrega(ByVal byModelo As Integer)
        Dim dbRecordset2 As New Recordset
        Dim dbRecordset4 As New Recordset
        Dim strChaveAssinatura As String
        Dim dbRecordset3 As New Recordset
        Dim strXml As String
        Dim strIDEvento As String
        Dim XmlCTe As XmlDocument = New XmlDocument()
        Dim lngIDLote As Long
        Dim strTimeZone As String
        Dim dbRecordsetCK As New Recordset
        Dim strSQL As String

        ' Any model other than 55 takes the CT-e branch, with event type 110180. The CT-e query
        ' also filters ModeloCTE = 57.
        If byModelo = 55 Then
            fTipoEvento = 110130
            fModeloSigla = "NFe"

            strSQL = "SELECT MovimentoComprovanteEntrega.*, Movimentonfe.Ambiente, MovimentoNFE.Controle, MovimentoNFe.Chave, MovimentoNFe.Protocolo , Filial.FusoHorario, Filial.HorarioVerao, VersaoNFE AS Versao, Filial.UF,"
            strSQL &= " Filial.Documento, Filial.CertificadoBase64, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha , UFRegiao.CodigoIBGE"
            strSQL &= " FROM MovimentoComprovanteEntrega "
            ' The Status > 0 test sits in the LEFT JOIN condition, not the WHERE. An event whose
            ' NF-e does not match still comes back, with the NF-e, filial and certificate columns
            ' null.
            strSQL &= " LEFT JOIN MovimentoNFE On movimentonfe.chave = MovimentoComprovanteEntrega.chaveevento And MovimentoNFE.Status > 0"
            strSQL &= " LEFT JOIN CRP0001..Filial As Filial On MovimentoNFE.FilialNFE = Filial.Codigo"
            strSQL &= " LEFT JOIN UFRegiao On Filial.UF = UFRegiao.Estado"
            strSQL &= " WHERE  StatusEvento = 1"
            strSQL &= " AND Origem = 'NFe'"
            dbRecordset2.Open(strSQL, dbGeral, True, 0, 10, 0, "")
        Else
            fTipoEvento = 110180
            fModeloSigla = "CTe"

            strSQL = "SELECT MovimentoComprovanteEntrega.*, MovimentoCTE.Ambiente, MovimentoCTE.Controle, MovimentoCTe.Chave, MovimentoCTE.Protocolo, Filial.FusoHorario, Filial.HorarioVerao, VersaoCTE AS Versao, Filial.UF,"
            strSQL &= "  Filial.Documento, Filial.CertificadoBase64, Filial.Certificado, Filial.CertificadoSenha, Filial.CertificadoA3, Filial.CertificadoA3Senha, UFRegiao.CodigoIBGE"
            strSQL &= "  FROM MovimentoComprovanteEntrega "
            strSQL &= "  LEFT JOIN MovimentoCTE ON MovimentoCTE.Chave = MovimentoComprovanteEntrega.ChaveEvento "
            strSQL &= "  LEFT JOIN CRP0001..Filial AS Filial ON MovimentoCTE.FilialCTE = Filial.Codigo"
            strSQL &= "  LEFT JOIN UFRegiao ON Filial.UF = UFRegiao.Estado"
            strSQL &= "  WHERE StatusEvento = 1 "
            strSQL &= "  AND ModeloCTE = 57"
            strSQL &= "  AND Origem = 'CTe'"
            dbRecordset2.Open(strSQL, dbGeral, True, 0, 10, 0, "")
        End If
        If Not dbRecordset2.EOF Then
            While Not dbRecordset2.EOF
                ' The batch number is re-read on every row. The UPDATE further down writes
                ' LoteEvento before the next pass, so each event gets a new number; for example, a
                ' stored maximum of 41 gives 42, then 43 on the next row.
                dbRecordset3.Open("SELECT MAX(LoteEvento) AS Lote FROM MovimentoComprovanteEntrega ", dbGeral, True, 0, 10, 0, "")

                lngIDLote = fCommander.ValNull(dbRecordset3.Fields("lote"), "**") + 1

                ' strTimeZone is appended after every seconds field below, so all timestamps in
                ' one event share the same offset.
                strTimeZone = FusoHorario(fCommander.ValNull(dbRecordset2.Fields("HorarioVerao"), "**"), fCommander.ValNull(dbRecordset2.Fields("FusoHorario"), ""))

                ' The hash is computed over the access key concatenated with the delivery image in
                ' Base64, and the same value fills the hash element of either model.
                strChaveAssinatura = geraAssinaturaDigitalComprovanteEntrega(dbRecordset2, dbRecordset2.Fields("ChaveEvento") & dbRecordset2.Fields("ImagemBase64"))

                Dim asLatCK As String()
                Dim asLongCK As String()
                Dim strLatCK As String
                Dim strLongCK As String

                If fModeloSigla = "NFe" Then

                    'Monta arquivo XML
                    strIDEvento = fTipoEvento & dbRecordset2.Fields("ChaveEvento") & Format(dbRecordset2.Fields("SequenciaEvento"), "00")

                    strXml = " <evento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe"">"
                    strXml &= " <infEvento Id=""ID" & strIDEvento & """>"
                    strXml &= " <cOrgao>91</cOrgao>"
                    strXml &= " <tpAmb>" & dbRecordset2.Fields("Ambiente") & "</tpAmb>"
                    ' Format with fourteen zeros left-pads the numeric document, so a shorter
                    ' number still yields a 14-digit CNPJ.
                    strXml &= " <CNPJ>" & Format(CDbl(fCommander.SoNumeros(fCommander.ValNull(dbRecordset2.Fields("Documento"), 0), "")), "00000000000000") & "</CNPJ>"
                    strXml &= " <chNFe>" & dbRecordset2.Fields("ChaveEvento") & "</chNFe>"
                    strXml &= " <dhEvento>" & Format(CDate(dbRecordset2.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & strTimeZone & "</dhEvento>"
                    strXml &= " <tpEvento>" & fTipoEvento & "</tpEvento>"
                    strXml &= " <nSeqEvento>" & dbRecordset2.Fields("SequenciaEvento") & "</nSeqEvento>"
                    strXml &= " <verEvento>1.00</verEvento>"
                    strXml &= " <detEvento versao=""1.00"">"
                    strXml &= " <descEvento>Comprovante de Entrega da NF-e</descEvento>"
                    strXml &= " <cOrgaoAutor>" & dbRecordset2.Fields("CodigoIBGE") & "</cOrgaoAutor>"
                    strXml &= " <tpAutor>1</tpAutor>"
                    strXml &= " <verAplic>1.00</verAplic>"
                    strXml &= " <dhEntrega>" & Format(CDate(dbRecordset2.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & strTimeZone & "</dhEntrega>"
                    ' SecurityElement.Escape turns characters such as &, < and quotes into
                    ' entities, so a receiver name containing them does not make LoadXml fail.
                    strXml &= " <nDoc>" & System.Security.SecurityElement.Escape(Trim(dbRecordset2.Fields("DocRecebedor"))) & "</nDoc>"
                    strXml &= " <xNome>" & System.Security.SecurityElement.Escape(Trim(dbRecordset2.Fields("NomeRecebedor"))) & "</xNome>"


                    ' Coordinates are sent only when both are non-empty; one without the other is
                    ' dropped.
                    If dbRecordset2.Fields("Latitude") <> "" And dbRecordset2.Fields("Longitude") <> "" Then

                        ' The decimals are padded to six places, e.g. "-23.5" becomes "-23.500000"
                        ' and "-23" becomes "-23.000000". Longer decimals are kept as they are.
                        asLatCK = Split(dbRecordset2.Fields("Latitude") & ".", ".")
                        strLatCK = asLatCK(0) & "." & asLatCK(1).PadRight(6, "0"c)

                        asLongCK = Split(dbRecordset2.Fields("Longitude") & ".", ".")
                        strLongCK = asLongCK(0) & "." & asLongCK(1).PadRight(6, "0"c)

                        strXml &= " <latGPS>" & strLatCK & "</latGPS>"
                        strXml &= " <longGPS>" & strLongCK & "</longGPS>"

                        ' When either decimal part was not exactly six digits long, the padded
                        ' values are written back to the row by Guid, so the stored coordinates
                        ' match what is sent.
                        If asLatCK(1).Length <> 6 Or asLongCK(1).Length <> 6 Then
                            dbRecordsetCK.Add("")
                            dbRecordsetCK.Add("Latitude", strLatCK, 2)
                            dbRecordsetCK.Add("Longitude", strLongCK, 2)
                            fCommander.AtribuirDataOperador(dbRecordsetCK)

                            dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " & dbRecordsetCK.Update() & " WHERE Guid = '" & dbRecordset2.Fields("Guid").ToString & "'")
                        End If
                    End If

                    strXml &= " <hashComprovante>" & strChaveAssinatura & "</hashComprovante>"
                    strXml &= " <dhHashComprovante>" & Format(CDate(dbRecordset2.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & strTimeZone & "</dhHashComprovante>"

                    strXml &= " </detEvento>"
                    strXml &= " </infEvento>"
                    strXml &= " </evento>"

                    XmlCTe.LoadXml(strXml)

                    Try
                        ' A signing failure is reported with the row Guid and code 2, and the loop
                        ' continues with the document as it stands.
                        geraAssinaturaDigitalXMLID(XmlCTe, strIDEvento, dbRecordset2)
                    Catch ex As Exception
                        ImprimeComprovanteEntrega("Erro gerando assinatura certificado", dbRecordset2.Fields("Guid"), 0, True, True, False, 2)
                    End Try

                    ' The envelope with idLote is added only after signing, so the signature is
                    ' computed before the evento element is wrapped. The schema used below
                    ' describes this envelope.
                    XmlCTe.InnerXml = "<envEvento versao=""1.00"" xmlns=""http://www.portalfiscal.inf.br/nfe""> <idLote>" & lngIDLote & "</idLote>" & XmlCTe.OuterXml & "</envEvento>"

                    errControleCE = dbRecordset2.Fields("Guid")
                    validaXML(XmlCTe, fCommander.Caminho & "\Schema\" & "envEventoEntregaNFe_v1.00.xsd", lngIDLote)

                Else

                    ' Same Id scheme as NF-e, but with a three-digit sequence; CT-e uses the row's
                    ' Versao for both the root and detEvento versions.
                    strIDEvento = fTipoEvento & dbRecordset2.Fields("ChaveEvento") & Format(dbRecordset2.Fields("SequenciaEvento"), "000")

                    strXml = "<eventoCTe xmlns=""http://www.portalfiscal.inf.br/cte"" versao=""" & dbRecordset2.Fields("Versao") & """>"
                    strXml &= " <infEvento Id=""ID" & strIDEvento & """>"
                    strXml &= "<cOrgao>" & dbRecordset2.Fields("CodigoIBGE") & "</cOrgao>"
                    strXml &= "<tpAmb>" & dbRecordset2.Fields("Ambiente") & "</tpAmb>"
                    strXml &= "<CNPJ>" & Format(CDbl(fCommander.ValNull(fCommander.SoNumeros(dbRecordset2.Fields("Documento"), ""), "**")), "00000000000000") & "</CNPJ>"
                    strXml &= "<chCTe>" & dbRecordset2.Fields("ChaveEvento") & "</chCTe>"
                    strXml &= "<dhEvento>" & Format(CDate(dbRecordset2.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & strTimeZone & "</dhEvento>"
                    strXml &= "<tpEvento>" & fTipoEvento & "</tpEvento>"
                    strXml &= "<nSeqEvento>" & dbRecordset2.Fields("SequenciaEvento") & "</nSeqEvento>"
                    strXml &= "<detEvento versaoEvento=""" & dbRecordset2.Fields("Versao") & """>"
                    strXml &= "<evCECTe>"
                    strXml &= "<descEvento>Comprovante de Entrega do CT-e</descEvento>"
                    strXml &= "<nProt>" & dbRecordset2.Fields("protocolo") & "</nProt>"
                    strXml &= "<dhEntrega>" & Format(CDate(dbRecordset2.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & strTimeZone & "</dhEntrega>"
                    strXml &= "<nDoc>" & System.Security.SecurityElement.Escape(Trim(dbRecordset2.Fields("DocRecebedor"))) & "</nDoc>"
                    strXml &= "<xNome>" & System.Security.SecurityElement.Escape(Trim(dbRecordset2.Fields("NomeRecebedor"))) & "</xNome>"
                    If dbRecordset2.Fields("Latitude") <> "" And dbRecordset2.Fields("Longitude") <> "" Then
                        ' Unlike the NF-e branch, CT-e coordinates are sent exactly as stored,
                        ' with no padding or write-back.
                        strXml &= "<latitude>" & dbRecordset2.Fields("Latitude") & "</latitude><longitude>" & dbRecordset2.Fields("Longitude") & "</longitude>"
                    End If
                    strXml &= "<hashEntrega>" & strChaveAssinatura & "</hashEntrega>"
                    strXml &= "<dhHashEntrega>" & Format(CDate(dbRecordset2.Fields("DataEvento")), "yyyy-MM-ddTHH:mm:ss") & strTimeZone & "</dhHashEntrega>"

                    ' Every NF-e key linked to this CT-e through ConhecimentoNF adds one
                    ' infEntrega element; blank keys are skipped.
                    dbRecordset4.Open("SELECT Chave FROM ConhecimentoNF WHERE ControleCTE = " & dbRecordset2.Fields("Controle"), dbGeral, True, 0, 10, 0, "")
                    Do While Not dbRecordset4.EOF
                        If dbRecordset4.Fields("Chave") <> "" Then
                            strXml &= "<infEntrega><chNFe>" & dbRecordset4.Fields("Chave") & "</chNFe></infEntrega>"
                        End If
                        dbRecordset4.MoveNext()
                    Loop

                    strXml &= "</evCECTe>"
                    strXml &= "</detEvento>"
                    strXml &= "</infEvento>"
                    strXml &= "</eventoCTe>"

                    XmlCTe.LoadXml(strXml)
                    Try
                        geraAssinaturaDigitalXMLID(XmlCTe, strIDEvento, dbRecordset2)
                    Catch ex As Exception
                        ImprimeComprovanteEntrega("Erro gerando assinatura certificado", dbRecordset2.Fields("Guid"), 0, True, True, False, 2)
                    End Try

                    errControleCE = dbRecordset2.Fields("Guid")
                    ' CT-e is validated without an envelope, so lote 0 is passed and the schema
                    ' file name follows the row's Versao.
                    validaXML(XmlCTe, fCommander.Caminho & "\Schema\" & "eventoCTe_v" & dbRecordset2.Fields("Versao") & ".xsd", 0)
                End If

                ' The stored xml is the final document: the wrapped envelope for NF-e, the bare
                ' signed event for CT-e.
                dbRecordsetCK.Add("")
                dbRecordsetCK.Add("LoteEvento", lngIDLote, 0)
                dbRecordsetCK.Add("xml", XmlCTe.OuterXml, Recordset.TP.BM)
                dbRecordsetCK.Add("OrgaoEvento", dbRecordset2.Fields("CodigoIBGE"))
                fCommander.AtribuirDataOperador(dbRecordsetCK)

                ' The row is matched by key, sequence and the current fModeloSigla rather than by
                ' Guid. Single quotes in the key are doubled so they cannot break the SQL literal.
                dbGeral.Execute("UPDATE MovimentoComprovanteEntrega " & dbRecordsetCK.Update() & " WHERE ChaveEvento = '" & Replace(CStr(dbRecordset2.Fields("ChaveEvento")), "'", "''") & "' AND SequenciaEvento = " & dbRecordset2.Fields("SequenciaEvento") & " AND Origem = '" & fModeloSigla & "'")

                ' The row is re-read by Guid after the update, and transmission happens only if it
                ' still exists.
                dbRecordset3.Open("SELECT StatusEvento FROM MovimentoComprovanteEntrega WHERE Guid = '" & dbRecordset2.Fields("Guid").ToString & "'", dbGeral, True, 0, 10, 0, "")
                If Not dbRecordset3.EOF Then
                    TransmiteComprovanteEntrega(XmlCTe, dbRecordset2.Fields("ChaveEvento"), dbRecordset2.Fields("Guid"), dbRecordset2.Fields("SequenciaEvento"), dbRecordset2, dbRecordset2.Fields("Versao"), dbRecordset2.Fields("Ambiente"), dbRecordset2.Fields("Controle"))

                End If
                ' Moving on only after transmission keeps events processed one at a time, in the
                ' order the query returned them.
                dbRecordset2.MoveNext()
            End While
        End If
    End Sub
End Class
