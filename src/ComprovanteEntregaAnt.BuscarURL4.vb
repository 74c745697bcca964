' Resolves the web-service address for one service ID by matching five text keys against a fixed
' table of NFeServer entries and returning the matching entry's URL. BuscarURL4 first rewrites the
' incoming UF code in a fixed order: byNacional forces "NACIONAL", a list of codes is folded into
' "SVRS", and tpEmis 6 or 7 then overrides whatever was chosen with "SVC-AN" or "SVC-RS". It then
' builds the whole table in a local list, runs one List.Find over it and returns the URL as an
' Object, or Nothing when no entry matches. Option Compare Text makes every = between strings in
' this file a case-insensitive text comparison, including the Select Case and the Find predicate,
' so callers may pass codes and IDs in any letter case. The method reads and writes only its own
' locals, so no call depends on an earlier one.
Option Compare Text

Imports CentralDranolix.Net.Util
Imports CentralDranolix.Net.Assinatura
Imports CentralDranolix.Net

Partial Public Class ComprovanteEntregaAnt
    ''' <summary>
    ''' Every argument is compared as text, including byVersao, byModelo and byAmbiente. They must
    ''' equal the table's strings apart from letter case: the table holds only "4.00" for Versao,
    ''' "55" or "65" for Modelo and "1" or "2" for Ambiente, so "4.0", "01" or " 2" find nothing.
    ''' Parameters are passed ByVal, so the rewrites of byUF below stay local and the caller's
    ''' variable keeps its value. With the optional arguments left at False and 1, the SVRS folding
    ''' is the one step that can still change byUF.
    ''' </summary>
    Public Function BuscarURL4(byUF As String, byID As String, byVersao As String, byModelo As String, byAmbiente As String, Optional ByVal byNacional As Boolean = False, Optional ByVal tpEmis As Integer = 1) As Object
        ' Declared without an initial value, so it is Nothing unless a match is found below.
        ' Callers receive either a boxed String or Nothing and must test for Nothing before
        ' converting it to a string.
        Dim _retorno As Object
        ' Built fresh on every call and dropped on return, with nothing cached between calls. Each
        ' lookup therefore allocates and fills the whole table before searching it, and an edit to
        ' the entries below takes effect on the very next call with no reset step.
        Dim _servers As New List(Of NFeServer)

        ' Runs first so the later steps can still replace it. "NACIONAL" is not in the Select Case
        ' list, so it survives that step, but the table's NACIONAL entries are RecepcaoEvento for
        ' model "55" alone. For example, byNacional True with byID "NFeAutorizacao" returns
        ' Nothing whatever UF the caller passed.
        If byNacional = True Then
            byUF = "NACIONAL"
        End If

        ' Under Option Compare Text the Case list matches regardless of letter case, so "pb" and
        ' "PB" both become "SVRS". Codes not in the list keep their value: MG, MT, BA, PR, RS and
        ' SP have entries of their own, while a code with no entries, such as "ZZ", passes through
        ' unchanged, finds no entry and makes the call return Nothing.
        Select Case byUF
            ' These codes have no entries of their own and share the SVRS entries for both models.
            ' Worked case: byUF "ES", byModelo "65", byAmbiente "2" and byID "NFeAutorizacao"
            ' become UF "SVRS" and resolve to the SVRS model "65" Ambiente "2" NFeAutorizacao
            ' entry.
            Case "AC", "AL", "AP", "DF", "ES", "PB", "PI", "RJ", "RN", "RO", "RR", "SC", "SE", "TO"
                byUF = "SVRS"
        End Select

        ' These two checks come after the byNacional and SVRS steps, so they take precedence over
        ' both. byUF "SP" with tpEmis 6 searches the "SVC-AN" entries, and byNacional True with
        ' tpEmis 7 searches "SVC-RS" rather than "NACIONAL". Any other tpEmis value leaves byUF as
        ' it was. The SVC-AN and SVC-RS entries exist for model "55" alone, so a model "65"
        ' request with tpEmis 6 or 7 returns Nothing.
        If tpEmis = 6 Then byUF = "SVC-AN"
        ' The SVC-RS entries cover five IDs and have no NfeInutilizacao or consultaCadastro entry,
        ' so those two requests return Nothing under tpEmis 7. The SVC-AN entries reached through
        ' tpEmis 6 likewise have no consultaCadastro entry.
        If tpEmis = 7 Then byUF = "SVC-RS"

        'MG
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeInutilizacao4", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' Each entry is keyed by UF, Versao, Modelo, Ambiente and ID, all five of which the Find
        ' at the end compares. URL is the value handed back, and Classe is set on the same object.
        ' A full block like this one holds seven IDs per Ambiente: NfeInutilizacao,
        ' NfeConsultaProtocolo, NfeStatusServico, consultaCadastro, RecepcaoEvento, NFeAutorizacao
        ' and NFeRetAutorizacao. Their mixed casing is harmless because of the text comparison.
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeConsultaProtocolo4", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeStatusServico4", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/CadConsultaCadastro4", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeRecepcaoEvento4", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeAutorizacao4", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.fazenda.mg.gov.br/nfe2/services/NFeRetAutorizacao4", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' The Ambiente "2" half repeats the same seven IDs with its own addresses. Callers pick a
        ' half by passing the string "1" or "2"; a variant such as "02" is a different string and
        ' matches neither half.
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeInutilizacao4", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeConsultaProtocolo4", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeStatusServico4", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/CadConsultaCadastro4", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeRecepcaoEvento4", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeAutorizacao4", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "MG", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://hnfe.fazenda.mg.gov.br/nfe2/services/NFeRetAutorizacao4", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'MT
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeInutilizacao4?wsdl", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' MT addresses carry a "?wsdl" query, and the caller receives them with it unchanged. The
        ' path names here do not always echo the ID, as with the protocol-query entry. Matching
        ' uses the ID field alone, so the path text has no bearing on which entry is found.
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeConsulta4?wsdl", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeStatusServico4?wsdl", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/CadConsultaCadastro4?wsdl", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento4?wsdl", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeAutorizacao4?wsdl", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.sefaz.mt.gov.br/nfews/v2/services/NfeRetAutorizacao4?wsdl", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' Same seven IDs for MT under Ambiente "2". Only the host part differs from the Ambiente
        ' "1" block.
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeInutilizacao4?wsdl", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeConsulta4?wsdl", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeStatusServico4?wsdl", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/CadConsultaCadastro4?wsdl", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/RecepcaoEvento4?wsdl", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeAutorizacao4?wsdl", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "MT", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://homologacao.sefaz.mt.gov.br/nfews/v2/services/NfeRetAutorizacao4?wsdl", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'BA
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.sefaz.ba.gov.br/webservices/NFeInutilizacao4/NFeInutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' Order inside the table does not affect the result, because no two entries share all five
        ' key values. Find therefore has exactly one candidate for any given key. A new entry that
        ' repeated an existing key would be shadowed by the earlier one.
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.sefaz.ba.gov.br/webservices/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.sefaz.ba.gov.br/webservices/NFeStatusServico4/NFeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://nfe.sefaz.ba.gov.br/webservices/CadConsultaCadastro4/CadConsultaCadastro4.asmx", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.sefaz.ba.gov.br/webservices/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", .Classe = "BARecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.sefaz.ba.gov.br/webservices/NFeAutorizacao4/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.sefaz.ba.gov.br/webservices/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' The BA Ambiente "2" block has the same seven IDs on a separate host.
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/NFeInutilizacao4/NFeInutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/NFeStatusServico4/NFeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/CadConsultaCadastro4/CadConsultaCadastro4.asmx", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/NFeAutorizacao4/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "BA", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://hnfe.sefaz.ba.gov.br/webservices/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'PR
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.sefa.pr.gov.br/nfe/NFeInutilizacao4?wsdl", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' PR addresses, like MT's, end in "?wsdl", and that query reaches the caller as part of
        ' the returned string.
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.sefa.pr.gov.br/nfe/NFeConsultaProtocolo4?wsdl", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.sefa.pr.gov.br/nfe/NFeStatusServico4?wsdl", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://nfe.sefa.pr.gov.br/nfe/CadConsultaCadastro4?wsdl", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.sefa.pr.gov.br/nfe/NFeRecepcaoEvento4?wsdl", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.sefa.pr.gov.br/nfe/NFeAutorizacao4?wsdl", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.sefa.pr.gov.br/nfe/NFeRetAutorizacao4?wsdl", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' The PR Ambiente "2" block has the same IDs with a different host prefix.
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeInutilizacao4?wsdl", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeConsultaProtocolo4?wsdl", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeStatusServico4?wsdl", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/CadConsultaCadastro4?wsdl", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeRecepcaoEvento4?wsdl", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeAutorizacao4?wsdl", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "PR", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://homologacao.nfe.sefa.pr.gov.br/nfe/NFeRetAutorizacao4?wsdl", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'RS
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' For RS model "55", consultaCadastro sits on a host separate from the other six services.
        ' A change to the main RS host has to be made on those six entries and does not reach this
        ' one.
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://cad.sefazrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' RS Ambiente "2" entries for model "55". The RS model "65" entries further down share UF
        ' "RS", so byModelo is the only key that separates the two sets.
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://nfe-homologacao.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://cad.sefazrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://nfe-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://nfe-homologacao.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'SP
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.fazenda.sp.gov.br/ws/nfeinutilizacao4.asmx", .Classe = "SPnfeinutilizacao4.NFeInutilizacao4"})
        ' SP entries carry SP-prefixed Classe values instead of the shared names used elsewhere.
        ' The URL lookup is unaffected because Classe is not one of the matched fields.
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.fazenda.sp.gov.br/ws/nfeconsultaprotocolo4.asmx", .Classe = "SPnfeconsultaprotocolo4.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.fazenda.sp.gov.br/ws/nfestatusservico4.asmx", .Classe = "SPnfestatusservico4.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://nfe.fazenda.sp.gov.br/ws/cadconsultacadastro4.asmx", .Classe = "SPcadconsultacadastro4.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.fazenda.sp.gov.br/ws/nferecepcaoevento4.asmx", .Classe = "SPnferecepcaoevento4.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.fazenda.sp.gov.br/ws/nfeautorizacao4.asmx", .Classe = "SPnfeautorizacao4.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.fazenda.sp.gov.br/ws/nferetautorizacao4.asmx", .Classe = "SPnferetautorizacao4.NFeRetAutorizacao4"})

        ' The SP Ambiente "2" block has the same seven IDs on its own host.
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeinutilizacao4.asmx", .Classe = "SPnfeinutilizacao4.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeconsultaprotocolo4.asmx", .Classe = "SPnfeconsultaprotocolo4.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfestatusservico4.asmx", .Classe = "SPnfestatusservico4.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/cadconsultacadastro4.asmx", .Classe = "SPcadconsultacadastro4.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/nferecepcaoevento4.asmx", .Classe = "SPnferecepcaoevento4.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/nfeautorizacao4.asmx", .Classe = "SPnfeautorizacao4.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SP", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://homologacao.nfe.fazenda.sp.gov.br/ws/nferetautorizacao4.asmx", .Classe = "SPnferetautorizacao4.NFeRetAutorizacao4"})

        'NFCe

        'RS
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfce.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' Model "65" entries exist only for RS and SVRS. RS model "65" has six IDs per Ambiente
        ' and no consultaCadastro, so that ID returns Nothing for model "65". A model "65" request
        ' for MG, MT, BA, PR or SP also returns Nothing, because those UFs have model "55" entries
        ' alone.
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfce.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfce.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfce.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfce.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfce.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' RS model "65" Ambiente "2" entries, with the same six IDs as the Ambiente "1" set above.
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://nfce-homologacao.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://nfce-homologacao.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "RS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://nfce-homologacao.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'SVRS
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfe.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' The SVRS model "55" block is reached either by passing "SVRS" directly or through the
        ' codes folded by the Select Case. It has all seven IDs, including consultaCadastro.
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "consultaCadastro", .URL = "https://cad.svrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' SVRS model "55" Ambiente "2" entries. Folded codes such as "DF" land here when
        ' byAmbiente is "2".
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "consultaCadastro", .URL = "https://cad.svrs.rs.gov.br/ws/cadconsultacadastro/cadconsultacadastro4.asmx", .Classe = "consultaCadastroRS.CadConsultaCadastro4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' SVRS model "65" follows the RS model "65" layout, with six IDs and no consultaCadastro.
        ' A folded code such as "AC" with model "65" resolves here.
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://nfce.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfce.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfce.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfce.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfce.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfce.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' SVRS model "65" Ambiente "2", with the same six IDs.
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://nfce-homologacao.svrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://nfce-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVRS", .Versao = "4.00", .Modelo = "65", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://nfce-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'SVCAN
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeInutilizacao", .URL = "https://www.svc.fazenda.gov.br/NFeInutilizacao4/NFeInutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        ' SVC-AN entries are reached when tpEmis is 6 or when "SVC-AN" is passed directly as byUF.
        ' There are six IDs per Ambiente, for model "55" alone, with no consultaCadastro.
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://www.svc.fazenda.gov.br/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://www.svc.fazenda.gov.br/NFeStatusServico4/NFeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://www.svc.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://www.svc.fazenda.gov.br/NFeAutorizacao4/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://www.svc.fazenda.gov.br/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' SVC-AN Ambiente "2", with the same six IDs as Ambiente "1".
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeInutilizacao", .URL = "https://hom.svc.fazenda.gov.br/NFeInutilizacao4/NFeInutilizacao4.asmx", .Classe = "NFe4Inutilizacao.NFeInutilizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://hom.svc.fazenda.gov.br/NFeConsultaProtocolo4/NFeConsultaProtocolo4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://hom.svc.fazenda.gov.br/NFeStatusServico4/NFeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://hom.svc.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://hom.svc.fazenda.gov.br/NFeAutorizacao4/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVC-AN", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://hom.svc.fazenda.gov.br/NFeRetAutorizacao4/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'SVCRS
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeConsultaProtocolo", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        ' SVC-RS entries, reached through tpEmis 7, reuse for both Ambientes the same addresses as
        ' the matching SVRS model "55" entries. Changing one of those SVRS addresses leaves the
        ' SVC-RS copy as it was. Five IDs are present.
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NfeStatusServico", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeAutorizacao", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "NFeRetAutorizacao", .URL = "https://nfe.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        ' SVC-RS Ambiente "2", with the same five IDs as Ambiente "1".
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeConsultaProtocolo", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx", .Classe = "NFe4ConsultaProtocolo.NFeConsultaProtocolo4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NfeStatusServico", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx", .Classe = "NFe4StatusServico.NFeStatusServico4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx", .Classe = "NFe4RecepcaoEvento.NFeRecepcaoEvento4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeAutorizacao", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx", .Classe = "NFe4Autorizacao.NFeAutorizacao4"})
        _servers.Add(New NFeServer With {.UF = "SVC-RS", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "NFeRetAutorizacao", .URL = "https://nfe-homologacao.svrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx", .Classe = "NFe4RetAutorizacao.NFeRetAutorizacao4"})

        'NACIONAL
        _servers.Add(New NFeServer With {.UF = "NACIONAL", .Versao = "4.00", .Modelo = "55", .Ambiente = "1", .ID = "RecepcaoEvento", .URL = "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", .Classe = "NFe4RecepcaoEventoAN.NFeRecepcaoEvento4"})
        ' NACIONAL holds only RecepcaoEvento, one entry per Ambiente, both for model "55". It is
        ' reached through byNacional or by passing "NACIONAL" as byUF, unless tpEmis 6 or 7
        ' redirects the search.
        _servers.Add(New NFeServer With {.UF = "NACIONAL", .Versao = "4.00", .Modelo = "55", .Ambiente = "2", .ID = "RecepcaoEvento", .URL = "https://hom1.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx", .Classe = "NFe4RecepcaoEventoAN.NFeRecepcaoEvento4"})

        ' List.Find scans in insertion order and returns the first entry whose five fields all
        ' compare equal, or Nothing when none do. Each = is a text comparison under Option Compare
        ' Text, so "nfeautorizacao" matches "NFeAutorizacao". In Visual Basic string comparison a
        ' Nothing argument compares as an empty string, and no entry has an empty key, so a
        ' Nothing argument yields no match rather than an exception. Worked case: "pb",
        ' "NfeStatusServico", "4.00", "55", "1" becomes UF "SVRS" and hits the SVRS Ambiente "1"
        ' status-service entry.
        Dim _busca As NFeServer = _servers.Find(Function(x) x.UF = byUF AndAlso x.Versao = byVersao AndAlso x.Modelo = byModelo AndAlso x.Ambiente = byAmbiente AndAlso x.ID = byID)

        ' The result is set only when an entry was found. Without a match, _retorno keeps its
        ' default Nothing.
        If _busca IsNot Nothing Then
            ' The URL string is returned exactly as stored, including any query text, and boxed
            ' into the Object return type.
            _retorno = _busca.URL
        End If
        ' Returns either the matched URL or Nothing. An unknown UF, ID, model, version or
        ' environment all end the same way, so callers cannot tell from the result which key
        ' failed to match.
        Return _retorno
    End Function
End Class
