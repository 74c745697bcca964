Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace CTeRecepcaoOSV4
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0")>  _
    Public Delegate Sub cteRecepcaoOSCompletedEventHandler(ByVal sender As Object, ByVal e As cteRecepcaoOSCompletedEventArgs)
    
End Namespace
