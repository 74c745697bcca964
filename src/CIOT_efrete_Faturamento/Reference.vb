Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Faturamento
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
    Public Enum FaturamentoTransportadoraFaturaItemTipo
        
        '''<remarks/>
        PrePago = 0
        
        '''<remarks/>
        PosPago = 1
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
    Public Enum FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData
        
        '''<remarks/>
        DataDeRegistro = 0
        
        '''<remarks/>
        DataDeAlteracao = 1
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
    Public Enum FaturamentoTransportadoraTipoFatura
        
        '''<remarks/>
        PrePago = 0
        
        '''<remarks/>
        Adiantamentos = 1
        
        '''<remarks/>
        Quitacao = 2
        
        '''<remarks/>
        Frota = 3
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
    Public Enum FaturamentoTransportadoraTipoStatus
        
        '''<remarks/>
        Aberto = 0
        
        '''<remarks/>
        Cancelado = 1
        
        '''<remarks/>
        Encerrado = 2
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterFaturasPorIntervaloDeDatasCompletedEventHandler(ByVal sender As Object, ByVal e As ObterFaturasPorIntervaloDeDatasCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterFaturasCredenciadoPorIntervaloDeDatasCompletedEventHandler(ByVal sender As Object, ByVal e As ObterFaturasCredenciadoPorIntervaloDeDatasCompletedEventArgs)
    
End Namespace
