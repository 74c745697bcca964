Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CTeConsultaV4
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub cteConsultaCTCompletedEventHandler(ByVal sender As Object, ByVal e As cteConsultaCTCompletedEventArgs)
    
End Namespace
