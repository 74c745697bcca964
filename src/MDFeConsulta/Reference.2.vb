Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace MDFeConsulta
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub mdfeConsultaMDFCompletedEventHandler(ByVal sender As Object, ByVal e As mdfeConsultaMDFCompletedEventArgs)
    
End Namespace
