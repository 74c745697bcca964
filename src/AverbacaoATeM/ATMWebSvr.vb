' Client for a SOAP RPC service in namespace urn:ATMWebSvr with four operations, each taking a
' user, password and code followed by operation-specific strings. Every operation has three parts:
' a blocking method that calls Invoke and casts element 0 of the reply, a pair of Async overloads
' that queue the same call through InvokeAsync, and a private callback that wraps the completion
' data and raises the matching Completed event. The constructor reads the endpoint from
' application settings. The shadowed Url and UseDefaultCredentials properties share one flag, so
' default credentials are switched on automatically only for a localhost endpoint and switched off
' again when the client moves elsewhere.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AverbacaoATeM
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ATMWebSvrBinding", [Namespace]:="urn:ATMWebSvr")>  _
    Public Class ATMWebSvr
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegates for the four operations; each is created on the first async call of
        ''' its operation and reused for every later one.
        ''' </summary>
        Private averbaCTeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private averbaNFeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private declaraMDFeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddBackMailOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has assigned UseDefaultCredentials or the endpoint was not local at
        ''' construction; while False, a later Url change away from localhost turns default
        ''' credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Goes through the shadowed Url setter; MyBase.Url is still empty here, so the
            ' setter's local check is false and it only stores the value.
            Me.Url = My.MySettings.Default.CentralDranolix_Net_AverbacaoATeM_ATMWebSvr
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint leaves default credentials untouched and counts as
                ' explicit, so the Url setter never clears them later.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving off a local endpoint can undo the automatic
        ''' credential choice made in the constructor.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three hold: the current URL is local,
                ' credentials were set automatically, and the new URL is not local. Moving from
                ' localhost:8080 to a remote host clears them; moving between two local URLs keeps
                ' them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the choice as explicit, so the Url
        ''' setter stops overriding it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event averbaCTeCompleted As averbaCTeCompletedEventHandler
        
        '''<remarks/>
        Public Event averbaNFeCompleted As averbaNFeCompletedEventHandler
        
        '''<remarks/>
        Public Event declaraMDFeCompleted As declaraMDFeCompletedEventHandler
        
        '''<remarks/>
        Public Event AddBackMailCompleted As AddBackMailCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:ATMWebSvr#averbaCTe", RequestNamespace:="urn:ATMWebSvr", ResponseNamespace:="urn:ATMWebSvr", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function averbaCTe(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlCTe As String) As <System.Xml.Serialization.XmlElementAttribute("Response")> Retorno
            ' Invoke sends the four strings as RPC parameters in this order and returns the
            ' decoded reply parts; element 0 is the Response element read as Retorno.
            Dim results() As Object = Me.Invoke("averbaCTe", New Object() {usuario, senha, codatm, xmlCTe})
            Return CType(results(0),Retorno)
        End Function
        
        '''<remarks/>
        Public Overloads Sub averbaCTeAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlCTe As String)
            ' Passes Nothing as userState; the base protocol needs a distinct userState for each
            ' call that is outstanding at the same time, so overlapping calls should use the
            ' overload below.
            Me.averbaCTeAsync(usuario, senha, codatm, xmlCTe, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub averbaCTeAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlCTe As String, ByVal userState As Object)
            If (Me.averbaCTeOperationCompleted Is Nothing) Then
                ' Created once and kept in the field, so later calls reuse the same delegate.
                Me.averbaCTeOperationCompleted = AddressOf Me.OnaverbaCTeOperationCompleted
            End If
            ' Returns at once; the reply or error arrives later through
            ' OnaverbaCTeOperationCompleted.
            Me.InvokeAsync("averbaCTe", New Object() {usuario, senha, codatm, xmlCTe}, Me.averbaCTeOperationCompleted, userState)
        End Sub
        
        Private Sub OnaverbaCTeOperationCompleted(ByVal arg As Object)
            ' averbaCTeCompletedEvent is the event's implicit backing delegate; with no handler
            ' attached, the completion data is dropped unread.
            If (Not (Me.averbaCTeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the raw Results array unchanged together with the error, the cancel
                ' flag and the caller's userState.
                RaiseEvent averbaCTeCompleted(Me, New averbaCTeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:ATMWebSvr#averbaNFe", RequestNamespace:="urn:ATMWebSvr", ResponseNamespace:="urn:ATMWebSvr", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function averbaNFe(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlNFe As String) As <System.Xml.Serialization.XmlElementAttribute("Response")> Retorno
            ' Same parameter shape as averbaCTe, with the NFe XML as the fourth part and the same
            ' Retorno reply type.
            Dim results() As Object = Me.Invoke("averbaNFe", New Object() {usuario, senha, codatm, xmlNFe})
            Return CType(results(0),Retorno)
        End Function
        
        '''<remarks/>
        Public Overloads Sub averbaNFeAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlNFe As String)
            Me.averbaNFeAsync(usuario, senha, codatm, xmlNFe, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub averbaNFeAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlNFe As String, ByVal userState As Object)
            If (Me.averbaNFeOperationCompleted Is Nothing) Then
                Me.averbaNFeOperationCompleted = AddressOf Me.OnaverbaNFeOperationCompleted
            End If
            Me.InvokeAsync("averbaNFe", New Object() {usuario, senha, codatm, xmlNFe}, Me.averbaNFeOperationCompleted, userState)
        End Sub
        
        Private Sub OnaverbaNFeOperationCompleted(ByVal arg As Object)
            ' Same pattern as the CTe callback: nothing is raised when no handler is attached.
            If (Not (Me.averbaNFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent averbaNFeCompleted(Me, New averbaNFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:ATMWebSvr#declaraMDFe", RequestNamespace:="urn:ATMWebSvr", ResponseNamespace:="urn:ATMWebSvr", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function declaraMDFe(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlMDFe As String) As <System.Xml.Serialization.XmlElementAttribute("Response")> RetornoMDFe
            ' Unlike the two averba operations, the reply part is cast to RetornoMDFe.
            Dim results() As Object = Me.Invoke("declaraMDFe", New Object() {usuario, senha, codatm, xmlMDFe})
            Return CType(results(0),RetornoMDFe)
        End Function
        
        '''<remarks/>
        Public Overloads Sub declaraMDFeAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlMDFe As String)
            Me.declaraMDFeAsync(usuario, senha, codatm, xmlMDFe, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub declaraMDFeAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal xmlMDFe As String, ByVal userState As Object)
            If (Me.declaraMDFeOperationCompleted Is Nothing) Then
                Me.declaraMDFeOperationCompleted = AddressOf Me.OndeclaraMDFeOperationCompleted
            End If
            Me.InvokeAsync("declaraMDFe", New Object() {usuario, senha, codatm, xmlMDFe}, Me.declaraMDFeOperationCompleted, userState)
        End Sub
        
        Private Sub OndeclaraMDFeOperationCompleted(ByVal arg As Object)
            If (Not (Me.declaraMDFeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent declaraMDFeCompleted(Me, New declaraMDFeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:ATMWebSvr#AddBackMail", RequestNamespace:="urn:ATMWebSvr", ResponseNamespace:="urn:ATMWebSvr", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function AddBackMail(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal aplicacao As String, ByVal assunto As String, ByVal remetentes As String, ByVal destinatarios As String, ByVal corpo As String, ByVal chave As String, ByVal chaveresp As String) As <System.Xml.Serialization.XmlElementAttribute("return")> String
            ' Ten strings are sent by position, so their order here must match the service's
            ' parameter order; the reply is the element named return, cast to String.
            Dim results() As Object = Me.Invoke("AddBackMail", New Object() {usuario, senha, codatm, aplicacao, assunto, remetentes, destinatarios, corpo, chave, chaveresp})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddBackMailAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal aplicacao As String, ByVal assunto As String, ByVal remetentes As String, ByVal destinatarios As String, ByVal corpo As String, ByVal chave As String, ByVal chaveresp As String)
            Me.AddBackMailAsync(usuario, senha, codatm, aplicacao, assunto, remetentes, destinatarios, corpo, chave, chaveresp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddBackMailAsync(ByVal usuario As String, ByVal senha As String, ByVal codatm As String, ByVal aplicacao As String, ByVal assunto As String, ByVal remetentes As String, ByVal destinatarios As String, ByVal corpo As String, ByVal chave As String, ByVal chaveresp As String, ByVal userState As Object)
            If (Me.AddBackMailOperationCompleted Is Nothing) Then
                Me.AddBackMailOperationCompleted = AddressOf Me.OnAddBackMailOperationCompleted
            End If
            ' Uses the same ten-string array as the blocking call, so both paths must be changed
            ' together.
            Me.InvokeAsync("AddBackMail", New Object() {usuario, senha, codatm, aplicacao, assunto, remetentes, destinatarios, corpo, chave, chaveresp}, Me.AddBackMailOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddBackMailOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddBackMailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddBackMailCompleted(Me, New AddBackMailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base, which cancels the pending call registered under this
            ' userState.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats a URL as local only when it parses as an absolute URI, its host is localhost in
        ''' any letter case, and its port is 1024 or more.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing or empty means there is no endpoint yet, which counts as not local; the
                ' constructor's first Url assignment relies on this.
                Return false
            End If
            ' A string that is not an absolute URI makes the Uri constructor throw, and the
            ' exception reaches the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
