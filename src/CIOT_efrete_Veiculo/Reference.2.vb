Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Veiculo
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterPorPlacaCompletedEventHandler(ByVal sender As Object, ByVal e As ObterPorPlacaCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub GravarCompletedEventHandler(ByVal sender As Object, ByVal e As GravarCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Enum TipoCarroceria
        
        '''<remarks/>
        NaoAplicavel = 0
        
        '''<remarks/>
        Aberta = 1
        
        '''<remarks/>
        FechadaOuBau = 2
        
        '''<remarks/>
        Granelera = 3
        
        '''<remarks/>
        PortaContainer = 4
        
        '''<remarks/>
        Sider = 5
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/veiculos/objects")>  _
    Public Enum TipoRodado
        
        '''<remarks/>
        NaoAplicavel = 0
        
        '''<remarks/>
        Truck = 1
        
        '''<remarks/>
        Toco = 2
        
        '''<remarks/>
        Cavalo = 3
    End Enum
    
End Namespace
