Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "18.9.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe.svrs.rs.gov.br/ws/MDFeConsulta/MDFeConsulta.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_MDFeConsulta_MDFeConsulta() As String
            Get
                Return CType(Me("CentralDranolix_Net_MDFeConsulta_MDFeConsulta"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe.svrs.rs.gov.br/ws/MDFerecepcao/MDFeRecepcao.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_mdfeRecepcaoLote_MDFeRecepcao() As String
            Get
                Return CType(Me("CentralDranolix_Net_mdfeRecepcaoLote_MDFeRecepcao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe.svrs.rs.gov.br/ws/MDFeRetRecepcao/MDFeRetRecepcao.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_mdfeRetRecepcao_MDFeRetRecepcao() As String
            Get
                Return CType(Me("CentralDranolix_Net_mdfeRetRecepcao_MDFeRetRecepcao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe.svrs.rs.gov.br/ws/MDFeRecepcaoEvento/MDFeRecepcaoEvento.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_mdfeRecepcaoEvento_MDFeRecepcaoEvento() As String
            Get
                Return CType(Me("CentralDranolix_Net_mdfeRecepcaoEvento_MDFeRecepcaoEvento"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeConsNaoEnc/MDFeConsNaoEnc.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_mdfeConsNaoEnc_MDFeConsNaoEnc() As String
            Get
                Return CType(Me("CentralDranolix_Net_mdfeConsNaoEnc_MDFeConsNaoEnc"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe-homologacao.svrs.rs.gov.br/ws/MDFeStatusServico/MDFeStatusServico.asmx"& _ 
            "")>  _
        Public ReadOnly Property CentralDranolix_Net_mdfeStatusServicoMDF_MDFeStatusServico() As String
            Get
                Return CType(Me("CentralDranolix_Net_mdfeStatusServicoMDF_MDFeStatusServico"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://sistema.efrete.com:6061/Services/LogonService.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_efrete_Logon_LogonService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_efrete_Logon_LogonService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://sistema.efrete.com:6061/Services/ProprietariosService.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_efrete_Proprietario_ProprietariosService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_efrete_Proprietario_ProprietariosService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://sistema.efrete.com:6061/Services/VeiculosService.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_efrete_Veiculo_VeiculosService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_efrete_Veiculo_VeiculosService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://sistema.efrete.com:6061/Services/PefService.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_efrete_PEF_PefService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_efrete_PEF_PefService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://sistema.efrete.com:6061/Services/FaturamentoTransportadoraService.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_efrete_Faturamento_FaturamentoTransportadoraService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_efrete_Faturamento_FaturamentoTransportadoraS"& _ 
                        "ervice"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte-homologacao.svrs.rs.gov.br/ws/cteconsulta/CteConsulta.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CteConsulta_CteConsulta() As String
            Get
                Return CType(Me("CentralDranolix_Net_CteConsulta_CteConsulta"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/cteretrecepcao/cteRetRecepcao.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteRetRecepcao_CteRetRecepcao() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteRetRecepcao_CteRetRecepcao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/cterecepcao/CteRecepcao.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteRecepcao_CteRecepcao() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteRecepcao_CteRecepcao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/cterecepcaoevento/cterecepcaoevento.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteRecepcaoEvento_CteRecepcaoEvento() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteRecepcaoEvento_CteRecepcaoEvento"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/ctestatusservico/CteStatusServico.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteStatusServicoCT_CteStatusServico() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteStatusServicoCT_CteStatusServico"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/cteinutilizacao/cteinutilizacao.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteInutilizacao_CteInutilizacao() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteInutilizacao_CteInutilizacao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/cterecepcaoos/cterecepcaoos.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteRecepcaoOS_CteRecepcaoOS() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteRecepcaoOS_CteRecepcaoOS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://dev.efrete.com/Services/MotoristasService.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_efrete_Motorista_MotoristasService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_efrete_Motorista_MotoristasService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.sefazrs.rs.gov.br/ws/NfeAutorizacao/NFeAutorizacao4.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_NFe4_0Autorizacao_NFeAutorizacao4() As String
            Get
                Return CType(Me("CentralDranolix_Net_NFe4_0Autorizacao_NFeAutorizacao4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.sefazrs.rs.gov.br/ws/nfeinutilizacao/nfeinutilizacao4.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_NFe4_0Inutilizacao_NFeInutilizacao4() As String
            Get
                Return CType(Me("CentralDranolix_Net_NFe4_0Inutilizacao_NFeInutilizacao4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.sefazrs.rs.gov.br/ws/NfeConsulta/NfeConsulta4.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_NFe4_0Consulta_NFeConsultaProtocolo4() As String
            Get
                Return CType(Me("CentralDranolix_Net_NFe4_0Consulta_NFeConsultaProtocolo4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.sefazrs.rs.gov.br/ws/NfeStatusServico/NfeStatusServico4.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_NFe4_0StatusServico_NfeStatusServico4() As String
            Get
                Return CType(Me("CentralDranolix_Net_NFe4_0StatusServico_NfeStatusServico4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.sefazrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_NFe4_0RecepcaoEvento_NFeRecepcaoEvento4() As String
            Get
                Return CType(Me("CentralDranolix_Net_NFe4_0RecepcaoEvento_NFeRecepcaoEvento4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.sefazrs.rs.gov.br/ws/NfeRetAutorizacao/NFeRetAutorizacao4.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_NFe4_0RetAutorizacao_NFeRetAutorizacao4() As String
            Get
                Return CType(Me("CentralDranolix_Net_NFe4_0RetAutorizacao_NFeRetAutorizacao4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www1.cte.fazenda.gov.br/CTeDistribuicaoDFe/CTeDistribuicaoDFe.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteDistDFeInteresse_CTeDistribuicaoDFe() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteDistDFeInteresse_CTeDistribuicaoDFe"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://dfe-servico.svrs.rs.gov.br/ws/CTeIntegracao/CTeIntegracao.asmx")>  _
        Public ReadOnly Property CentralDranolix_Net_cteIntegracaoContab_CTeIntegracao() As String
            Get
                Return CType(Me("CentralDranolix_Net_cteIntegracaoContab_CTeIntegracao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://dev.transportesbra.com.br/frete/TMS/FreteService.svc")>  _
        Public ReadOnly Property CentralDranolix_Net_CIOT_Target_Service_FreteService() As String
            Get
                Return CType(Me("CentralDranolix_Net_CIOT_Target_Service_FreteService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://webserver.averba.com.br/20/index.soap")>  _
        Public ReadOnly Property CentralDranolix_Net_AverbacaoATeM_ATMWebSvr() As String
            Get
                Return CType(Me("CentralDranolix_Net_AverbacaoATeM_ATMWebSvr"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_NFe4RecepcaoEventoAN_NFeRecepcaoEvento4() As String
            Get
                Return CType(Me("VeldaTia_Net_NFe4RecepcaoEventoAN_NFeRecepcaoEvento4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoSincV4/CTeRecepcaoSincV4.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_CTeRecepcaoSincV4_CTeRecepcaoSincV4() As String
            Get
                Return CType(Me("VeldaTia_Net_CTeRecepcaoSincV4_CTeRecepcaoSincV4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte-homologacao.svrs.rs.gov.br/ws/CTeConsultaV4/CTeConsultaV4.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_CTeConsultaV4_CTeConsultaV4() As String
            Get
                Return CType(Me("VeldaTia_Net_CTeConsultaV4_CTeConsultaV4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte-homologacao.svrs.rs.gov.br/ws/CTeRecepcaoEventoV4/CTeRecepcaoEventoV4.as"& _ 
            "mx")>  _
        Public ReadOnly Property VeldaTia_Net_CTeRecepcaoEventoV4_CTeRecepcaoEventoV4() As String
            Get
                Return CType(Me("VeldaTia_Net_CTeRecepcaoEventoV4_CTeRecepcaoEventoV4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte-homologacao.svrs.rs.gov.br/ws/CTeStatusServicoV4/CTeStatusServicoV4.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_CTeStatusServicoV4_CTeStatusServicoV4() As String
            Get
                Return CType(Me("VeldaTia_Net_CTeStatusServicoV4_CTeStatusServicoV4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://cte.svrs.rs.gov.br/ws/CTeRecepcaoOSV4/CTeRecepcaoOSV4.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_CTeRecepcaoOSV4_CTeRecepcaoOSV4() As String
            Get
                Return CType(Me("VeldaTia_Net_CTeRecepcaoOSV4_CTeRecepcaoOSV4"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://mdfe.svrs.rs.gov.br/ws/MDFeRecepcaoSinc/MDFeRecepcaoSinc.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_MDFeRecepcaoSinc_MDFeRecepcaoSinc() As String
            Get
                Return CType(Me("VeldaTia_Net_MDFeRecepcaoSinc_MDFeRecepcaoSinc"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfe.svrs.rs.gov.br/ws/recepcaoevento/recepcaoevento4.asmx")>  _
        Public ReadOnly Property VeldaTia_Net_NFeRecepcaoEvento4SVRS_NFeRecepcaoEvento4() As String
            Get
                Return CType(Me("VeldaTia_Net_NFeRecepcaoEvento4SVRS_NFeRecepcaoEvento4"),String)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.VeldaTia.Net.My.MySettings
            Get
                Return Global.VeldaTia.Net.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
