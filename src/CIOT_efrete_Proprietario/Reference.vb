Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Proprietario
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterCompletedEventHandler(ByVal sender As Object, ByVal e As ObterCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub GravarCompletedEventHandler(ByVal sender As Object, ByVal e As GravarCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/proprietarios/objects")>  _
    Public Enum TipoTransportador
        
        '''<remarks/>
        TAC = 0
        
        '''<remarks/>
        ETC = 1
        
        '''<remarks/>
        CTC = 2
    End Enum
    
End Namespace
