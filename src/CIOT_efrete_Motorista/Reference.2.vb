Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CIOT_efrete_Motorista
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub ObterCompletedEventHandler(ByVal sender As Object, ByVal e As ObterCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub GravarCompletedEventHandler(ByVal sender As Object, ByVal e As GravarCompletedEventArgs)
    
End Namespace
