' Gathers CT-e helper routines: loading the signing certificate, building the time-zone offset
' string, wrapping a signed event with its protocol reply, and picking the web-service endpoint.
' The certificate comes either from the current user's store, found by subject, or from A1 bytes
' plus a password, and its expiry is handed to fCommander each time. LinkWebService turns the
' state (UF), the emission type, the environment and the service type into a URL and reports
' through its return value whether a URL was found. Option Compare Text makes every string
' comparison here case-insensitive, including the UF cases, the certificate subject match and
' fModeloSigla.
Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Web
Imports System.Xml
Imports System.Xml.Serialization
Imports VeldaTia.Net.ModeloDocumento
Imports System.Xml.Schema
Imports System.Net.Mail
Imports System.Math
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Threading.Thread
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports RestSharp
Imports CentralDranolix.Net

Partial Public Class ComprovanteEntregaAnt


#Region "AUXILIARES CTe"

	''' <summary>
	''' An A3 subject name, when not blank, takes priority over any A1 data. Otherwise the A1 bytes
	''' come from the Base64 field when it is present and non-empty, and from the raw byCertificado
	''' string otherwise. The A1 bytes are opened with bySenha.
	''' </summary>
	Private Function ObterCertificado(ByVal byCertificadoBase64 As Object, ByVal byCertificado As String, ByVal bySenha As String, ByVal byCertificadoA3 As String, ByVal byCertificadoA3Senha As String) As X509Certificate2

		Dim oCertA1_A3 As New X509Certificate2()
		Dim Certificado As Byte() = System.Text.Encoding.Default.GetBytes(byCertificado)
		If Trim(byCertificadoA3) <> "" Then
			' Looks the certificate up in the current user's personal store by exact subject;
			' Nothing means no match.
			oCertA1_A3 = obterCertificadoRepositorio(byCertificadoA3)
			If IsNothing(oCertA1_A3) Then
				Throw New Exception("Certificado Digital A3 não encontrado ou inválido")
			End If
			' Hands the certificate's NotAfter expiry to fCommander.GravaEntradaPadrao before
			' returning, so the A3 path reports it the same way the A1 path does.
			fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", oCertA1_A3.NotAfter.ToString, dbGeral, 0)
			Return oCertA1_A3
		Else
			' DBNull is tested first so that the string comparison is only reached with real data.
			If Not IsDBNull(byCertificadoBase64) AndAlso byCertificadoBase64 <> "" Then
				Certificado = Convert.FromBase64String(CStr(byCertificadoBase64))
			Else
				' Falls back to the string's bytes in the system default code page, not a Base64
				' decode.
				Certificado = System.Text.Encoding.Default.GetBytes(byCertificado)
			End If
			'
			If IsNothing(Certificado) Then
				Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
			End If
			' An empty source string yields a zero-length array, so this check, not the
			' constructor, is what reports a missing A1 certificate.
			If Certificado.Length = 0 Then
				Throw New Exception("Certificado Digital A1 não encontrado ou inválido")
			End If
			'
			oCertA1_A3 = New X509Certificate2(Certificado, bySenha)
			'
			fCommander.GravaEntradaPadrao("DATA VALIDADE CERTIFICADO", oCertA1_A3.NotAfter.ToString, dbGeral, 0)
		End If
		Return oCertA1_A3
	End Function
	''' <summary>
	''' Scans the current user's "My" store and returns the first certificate whose full Subject
	''' distinguished name equals the argument, compared case-insensitively. Returns Nothing when
	''' none match.
	''' </summary>
	Private Function obterCertificadoRepositorio(ByVal sCertificadoSubject As String) As X509Certificate2

		' Para acessar um armazenamento que não seja o armazenamento pessoal,
		' altere o parâmetro de StoreLocation.
		Dim store As New X509Store("My", StoreLocation.CurrentUser)
		Dim X509 As X509Certificate2 = Nothing

		Try
			' OpenExistingOnly makes Open throw instead of creating the store when it does not
			' exist.
			store.Open(OpenFlags.OpenExistingOnly)
			' Percorre todos os certificados do armazenamento.
			Dim X509Enum As X509Certificate2Enumerator = store.Certificates.GetEnumerator()
			While X509Enum.MoveNext()
				X509 = X509Enum.Current
				If X509.Subject = sCertificadoSubject Then
					Return X509
				End If
			End While
		Finally
			' Runs on the early Return inside the loop as well, so the store is closed whether or
			' not a match was found.
			store.Close()
		End Try
		Return Nothing
	End Function
	''' <summary>
	''' Returns an offset such as "-03:00". With no offset given, any nonzero daylight-saving flag
	''' gives "-02:00". A six-character offset is used as is, and when the flag is exactly 1 its
	''' hour is reduced by one. Any other length leaves the default "-03:00".
	''' </summary>
	Private Function FusoHorario(ByVal byHorarioVerao As Byte, ByVal byFusoHorario As String) As String
		Dim byFuso As Long
		FusoHorario = "-03:00"
		If (Trim(byFusoHorario) = "") Then

			If byHorarioVerao = 0 Then
				FusoHorario = "-03:00"
			Else
				FusoHorario = "-02:00"
			End If

		Else

			If Len(byFusoHorario) = 6 Then
				FusoHorario = byFusoHorario
				If byHorarioVerao = 1 Then
					' Characters 2 and 3 are the hour digits. For "-04:00" this gives 4, which
					' becomes 3 and is rebuilt as "-" & "03" & ":00" = "-03:00".
					byFuso = CLng(Mid(byFusoHorario, 2, 2))
					byFuso = byFuso - 1
					FusoHorario = Mid(byFusoHorario, 1, 1) & Format(byFuso, "00") & Mid(byFusoHorario, 4, 3)
				End If
			End If



		End If
	End Function

	''' <summary>
	''' Builds a proc document. The root is ProcEventoNFe with version "1.00" when fModeloSigla is
	''' "NFe", and ProcEventoCTe with byVersao otherwise. The signed event XML goes in first, then
	''' the first retEnvEvento or retEventoCTe element taken from the protocol reply.
	''' </summary>
	Private Function GerarXMLDistribuicaoComprovanteEntrega(ByVal byXML As String, ByVal byXMLProt As String, ByVal byVersao As String) As String

		Dim xmldoc As XmlDocument
		Dim rootNodeAssinatura As XmlElement
		Dim rootNodeProtocolo As XmlElement
		Dim distNode As XmlElement
		Dim docNodeAssinatura As XmlDocumentFragment
		Dim docNodeProtocolo As XmlDocumentFragment
		Dim xDoc As XmlDocument
		Dim xNode As XmlElement
		Dim I As Long

		xmldoc = New XmlDocument
		rootNodeAssinatura = Nothing
		rootNodeProtocolo = Nothing
		distNode = Nothing
		docNodeAssinatura = Nothing
		xDoc = New XmlDocument
		xNode = Nothing

		If (fModeloSigla = "NFe") Then
			xmldoc.AppendChild(xmldoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
			rootNodeProtocolo = xmldoc.CreateElement("ProcEventoNFe", xmlNameSpace)
			rootNodeProtocolo.SetAttribute("versao", "1.00")
			xmldoc.AppendChild(rootNodeProtocolo)

			docNodeAssinatura = xmldoc.CreateDocumentFragment()
			' Assigning InnerXml parses byXML as a fragment, so it must be well-formed XML without
			' its own declaration.
			docNodeAssinatura.InnerXml = byXML
			rootNodeProtocolo.AppendChild(docNodeAssinatura)
			'
			If Trim(byXMLProt) <> "" Then
				xDoc.LoadXml(byXMLProt)
				'
				For I = 0 To xDoc.GetElementsByTagName("retEnvEvento").Count - 1
					xNode = xDoc.GetElementsByTagName("retEnvEvento").Item(I)
					Exit For
				Next

				docNodeProtocolo = xmldoc.CreateDocumentFragment()
				docNodeProtocolo.InnerXml = xNode.OuterXml
				rootNodeProtocolo.AppendChild(docNodeProtocolo)

			End If
		Else
			xmldoc.AppendChild(xmldoc.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'"))
			rootNodeAssinatura = xmldoc.CreateElement("ProcEventoCTe", xmlNameSpace)
			rootNodeAssinatura.SetAttribute("versao", byVersao)
			xmldoc.AppendChild(rootNodeAssinatura)

			docNodeAssinatura = xmldoc.CreateDocumentFragment()
			docNodeAssinatura.InnerXml = byXML
			rootNodeAssinatura.AppendChild(docNodeAssinatura)
			If Trim(byXMLProt) <> "" Then
				xDoc.LoadXml(byXMLProt)
				'
				For I = 0 To xDoc.GetElementsByTagName("retEventoCTe").Count - 1
					xNode = xDoc.GetElementsByTagName("retEventoCTe").Item(I)
					Exit For
				Next

				docNodeAssinatura = xmldoc.CreateDocumentFragment()
				docNodeAssinatura.InnerXml = xNode.OuterXml
				rootNodeAssinatura.AppendChild(docNodeAssinatura)

			End If
		End If
		' OuterXml includes the UTF-8 declaration added by the processing instruction.
		GerarXMLDistribuicaoComprovanteEntrega = xmldoc.OuterXml
	End Function

	''' <summary>
	''' RETORNA O LINK DO WEB SERVICES, CONFORME PARAMETROS
	''' </summary>
	Private Function LinkWebService(ByVal byTipoLink As CTe_TipoLink, ByVal byUF As String,
	 ByVal byAmbiente As Byte, ByVal byVersao As String,
	 ByRef RetornoLink As String,
	 ByVal byControleCTE As Guid,
	 Optional TpEmis As Integer = 1,
	 Optional byTpEmisConsulta As Integer = 0) As Boolean

		' Stays False when the UF is not handled; the caller must check the result, because
		' RetornoLink is left unchanged in that case.
		LinkWebService = False

		'#################################################################################
		'#### [NT 2016.002] - CONTINGÊNCIA
		'#################################################################################
		If byTpEmisConsulta = 1 Or TpEmis <> 1 Then
			Select Case byUF
				Case "MT", "MS", "SP", "RR", "AP", "PE"
					byUF = "SVCRS"
				Case "RS", "MG", "PR", "AC", "AL", "AM", "BA", "CE", "DF", "ES", "GO", "MA", "PA", "PB", "PI", "RJ", "RO", "SC", "SE", "TO"
					byUF = "SVCRSP" '# PARA ESTES ESTADOS
			End Select
		End If
		'
		Select Case byUF
			Case "RS"
				' Version "3.00" uses the original RS paths. Any other version uses the V4 paths,
				' which have no return-receipt or disablement entry.
				If byVersao = "3.00" Then
					If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcao/CteRecepcao.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeRetRecepcao Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cteretrecepcao/cteRetRecepcao.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeRecepcaoEvento Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcaoevento/cterecepcaoevento.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeConsulta Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cteconsulta/CteConsulta.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeStatusServico Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/ctestatusservico/CteStatusServico.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeInutilizar Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cteinutilizacao/cteinutilizacao.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeRecepcaoOS Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcaoos/cterecepcaoos.asmx"
					End If
					If byAmbiente <> 2 Then
						RetornoLink = Replace(RetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
					End If
				Else
					If byTipoLink = CTe_TipoLink.CTeRecepcaoEvento Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeConsulta Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeConsultaV4/CTeConsultaV4.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeStatusServico Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeStatusServicoV4/CTeStatusServicoV4.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeRecepcaoOS Then
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoOSV4/CTeRecepcaoOSV4.asmx"
					End If
					If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
						' For versions other than 3.00, the asynchronous-reception type maps to
						' the synchronous V4 reception service.
						RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoSincV4/CTeRecepcaoSincV4.asmx"
					End If
					If byAmbiente <> 2 Then
						RetornoLink = Replace(RetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
					End If
				End If
			Case "PR"
				If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteRecepcao?wsdl"
				End If
				If byTipoLink = CTe_TipoLink.CTeRetRecepcao Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteRetRecepcao?wsdl"
				End If
				If byTipoLink = CTe_TipoLink.CTeRecepcaoEvento Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteRecepcaoEvento?wsdl"
				End If
				If byTipoLink = CTe_TipoLink.CTeConsulta Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteConsulta?wsdl"
				End If
				If byTipoLink = CTe_TipoLink.CTeStatusServico Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteStatusServico?wsdl"
				End If
				If byTipoLink = CTe_TipoLink.CTeInutilizar Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteInutilizacao?wsdl"
				End If
				If byTipoLink = CTe_TipoLink.CTeRecepcaoOS Then
					RetornoLink = "https://homologacao.cte.fazenda.pr.gov.br/cte/CteRecepcaoOS?wsdl"
				End If
				If byAmbiente <> 2 Then
					RetornoLink = Replace(RetornoLink, "https://homologacao.cte.fazenda.pr.gov.br", "https://cte.fazenda.pr.gov.br")
				End If
			' PA and SC without contingency share the RS virtual authority's URLs with the 3.00
			' paths.
			Case "PA", "SC"
				If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcao/CteRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRetRecepcao Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cteretrecepcao/cteRetRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRecepcaoEvento Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcaoevento/cterecepcaoevento.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeConsulta Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cteconsulta/CteConsulta.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeStatusServico Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/ctestatusservico/CteStatusServico.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeInutilizar Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cteinutilizacao/cteinutilizacao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRecepcaoOS Then
					RetornoLink = "https://cte-homologacao.svrs.rs.gov.br/ws/cterecepcaoos/cterecepcaoos.asmx"
				End If
				If byAmbiente <> 2 Then
					RetornoLink = Replace(RetornoLink, "https://cte-homologacao.svrs.rs.gov.br", "https://cte.svrs.rs.gov.br")
				End If
			Case "SP"
				If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/cteRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRetRecepcao Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/cteRetRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRecepcaoEvento Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteweb/services/cteRecepcaoEvento.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeConsulta Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/cteConsulta.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeStatusServico Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/cteStatusServico.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeInutilizar Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/cteInutilizacao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRecepcaoOS Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/cteRecepcaoOS.asmx"
				End If
				If byAmbiente <> 2 Then
					RetornoLink = Replace(RetornoLink, "https://homologacao.nfe.fazenda.sp.gov.br", "https://nfe.fazenda.sp.gov.br")
				End If

			' The contingency authorities list only reception, return-receipt, query and status.
			' Event and disablement types keep the incoming RetornoLink.
			Case "SVCRS" '# NACIONAL
				If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
					RetornoLink = "https://homologacao.cte.sefaz.rs.gov.br/ws/CTeRecepcao/CTeRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRetRecepcao Then
					RetornoLink = "https://homologacao.cte.sefaz.rs.gov.br/ws/CTeRetRecepcao/CTeRetRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeConsulta Then
					RetornoLink = "https://homologacao.cte.sefaz.rs.gov.br/ws/CTeConsulta/CTeConsulta.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeStatusServico Then
					RetornoLink = "https://homologacao.cte.sefaz.rs.gov.br/ws/CTeStatusServico/CTeStatusServico.asmx"
				End If
				If byAmbiente <> 2 Then
					RetornoLink = Replace(RetornoLink, "https://homologacao.cte.sefaz.rs.gov.br", "https://cte.sefaz.rs.gov.br")
				End If
			Case "SVCRSP" '# NACIONAL
				If byTipoLink = CTe_TipoLink.CTeRecepcaoAssincrono Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/CteRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeRetRecepcao Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/CteRetRecepcao.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeConsulta Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/CteConsulta.asmx"
				End If
				If byTipoLink = CTe_TipoLink.CTeStatusServico Then
					RetornoLink = "https://homologacao.nfe.fazenda.sp.gov.br/cteWEB/services/CteStatusServico.asmx"
				End If
				If byAmbiente <> 2 Then
					RetornoLink = Replace(RetornoLink, "https://homologacao.nfe.fazenda.sp.gov.br", "https://nfe.fazenda.sp.gov.br")
				End If
			' In normal emission, only RS, PR, PA, SC and SP are handled. For example, "MG" with
			' TpEmis 1 ends here: a message goes through ImprimeComprovanteEntrega and the
			' function returns False.
			Case Else
				ImprimeComprovanteEntrega("CT-e não diponível para a UF do emitente!", byControleCTE, 0, True, True, False, 0)
				Exit Function
		End Select

		' Distribution DFe always uses the national endpoint and overrides whatever the UF branch
		' set. It is only reached when the UF itself was accepted.
		If byTipoLink = CTe_TipoLink.CTeDistribuicaoDFe Then
			RetornoLink = "https://hom1.cte.fazenda.gov.br/CTeDistribuicaoDFe/CTeDistribuicaoDFe.asmx"
		End If
		' Only affects a link on the national homologation host. Other URLs already point at the
		' right host, so the replace leaves them unchanged.
		If byAmbiente <> 2 Then
			RetornoLink = Replace(RetornoLink, "https://hom1.cte.fazenda.gov.br", "https://www1.cte.fazenda.gov.br")
		End If

		LinkWebService = True

	End Function

#End Region

End Class
