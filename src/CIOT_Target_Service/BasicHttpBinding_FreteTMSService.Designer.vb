Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    Partial Public Class BasicHttpBinding_FreteTMSService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/RegistrarParcelaAdicional", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegistrarParcelaAdicional(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal parcelaAdicionalRequest As ParcelaAdicionalRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ParcelaAdicionalResponse
            Dim results() As Object = Me.Invoke("RegistrarParcelaAdicional", New Object() {auth, parcelaAdicionalRequest})
            Return CType(results(0),ParcelaAdicionalResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RegistrarParcelaAdicionalAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaAdicionalRequest As ParcelaAdicionalRequest)
            Me.RegistrarParcelaAdicionalAsync(auth, parcelaAdicionalRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RegistrarParcelaAdicionalAsync(ByVal auth As AutenticacaoRequest, ByVal parcelaAdicionalRequest As ParcelaAdicionalRequest, ByVal userState As Object)
            If (Me.RegistrarParcelaAdicionalOperationCompleted Is Nothing) Then
                Me.RegistrarParcelaAdicionalOperationCompleted = AddressOf Me.OnRegistrarParcelaAdicionalOperationCompleted
            End If
            Me.InvokeAsync("RegistrarParcelaAdicional", New Object() {auth, parcelaAdicionalRequest}, Me.RegistrarParcelaAdicionalOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegistrarParcelaAdicionalOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegistrarParcelaAdicionalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegistrarParcelaAdicionalCompleted(Me, New RegistrarParcelaAdicionalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterInformacaoCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterInformacaoCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal info As InformacaoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> InformacaoCartaoResponse
            Dim results() As Object = Me.Invoke("ObterInformacaoCartao", New Object() {auth, info})
            Return CType(results(0),InformacaoCartaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObterInformacaoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal info As InformacaoCartaoRequest)
            Me.ObterInformacaoCartaoAsync(auth, info, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObterInformacaoCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal info As InformacaoCartaoRequest, ByVal userState As Object)
            If (Me.ObterInformacaoCartaoOperationCompleted Is Nothing) Then
                Me.ObterInformacaoCartaoOperationCompleted = AddressOf Me.OnObterInformacaoCartaoOperationCompleted
            End If
            Me.InvokeAsync("ObterInformacaoCartao", New Object() {auth, info}, Me.ObterInformacaoCartaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterInformacaoCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterInformacaoCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterInformacaoCartaoCompleted(Me, New ObterInformacaoCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/AssociarSubstituirCartao", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AssociarSubstituirCartao(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal associar As AssociacaoSubstituicaoCartaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> AssociacaoSubstituicaoCartaoResponse
            Dim results() As Object = Me.Invoke("AssociarSubstituirCartao", New Object() {auth, associar})
            Return CType(results(0),AssociacaoSubstituicaoCartaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AssociarSubstituirCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal associar As AssociacaoSubstituicaoCartaoRequest)
            Me.AssociarSubstituirCartaoAsync(auth, associar, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociarSubstituirCartaoAsync(ByVal auth As AutenticacaoRequest, ByVal associar As AssociacaoSubstituicaoCartaoRequest, ByVal userState As Object)
            If (Me.AssociarSubstituirCartaoOperationCompleted Is Nothing) Then
                Me.AssociarSubstituirCartaoOperationCompleted = AddressOf Me.OnAssociarSubstituirCartaoOperationCompleted
            End If
            Me.InvokeAsync("AssociarSubstituirCartao", New Object() {auth, associar}, Me.AssociarSubstituirCartaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAssociarSubstituirCartaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AssociarSubstituirCartaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AssociarSubstituirCartaoCompleted(Me, New AssociarSubstituirCartaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CancelarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal cancelamentoOperacaoRequest As CancelamentoOperacaoRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CancelamentoOperacaoResponse
            Dim results() As Object = Me.Invoke("CancelarOperacaoTransporte", New Object() {auth, cancelamentoOperacaoRequest})
            Return CType(results(0),CancelamentoOperacaoResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal cancelamentoOperacaoRequest As CancelamentoOperacaoRequest)
            Me.CancelarOperacaoTransporteAsync(auth, cancelamentoOperacaoRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal cancelamentoOperacaoRequest As CancelamentoOperacaoRequest, ByVal userState As Object)
            If (Me.CancelarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.CancelarOperacaoTransporteOperationCompleted = AddressOf Me.OnCancelarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("CancelarOperacaoTransporte", New Object() {auth, cancelamentoOperacaoRequest}, Me.CancelarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarOperacaoTransporteCompleted(Me, New CancelarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/EncerrarOperacaoTransporte", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EncerrarOperacaoTransporte(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal encerramentoRequest As EncerramentoOperacaoTransporteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> EncerramentoOperacaoTransporteResponse
            Dim results() As Object = Me.Invoke("EncerrarOperacaoTransporte", New Object() {auth, encerramentoRequest})
            Return CType(results(0),EncerramentoOperacaoTransporteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub EncerrarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal encerramentoRequest As EncerramentoOperacaoTransporteRequest)
            Me.EncerrarOperacaoTransporteAsync(auth, encerramentoRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub EncerrarOperacaoTransporteAsync(ByVal auth As AutenticacaoRequest, ByVal encerramentoRequest As EncerramentoOperacaoTransporteRequest, ByVal userState As Object)
            If (Me.EncerrarOperacaoTransporteOperationCompleted Is Nothing) Then
                Me.EncerrarOperacaoTransporteOperationCompleted = AddressOf Me.OnEncerrarOperacaoTransporteOperationCompleted
            End If
            Me.InvokeAsync("EncerrarOperacaoTransporte", New Object() {auth, encerramentoRequest}, Me.EncerrarOperacaoTransporteOperationCompleted, userState)
        End Sub
        
        Private Sub OnEncerrarOperacaoTransporteOperationCompleted(ByVal arg As Object)
            If (Not (Me.EncerrarOperacaoTransporteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EncerrarOperacaoTransporteCompleted(Me, New EncerrarOperacaoTransporteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/BuscarCartoesPortador", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BuscarCartoesPortador(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal buscaRequest As BuscaCartoesRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> BuscarCartoesResponse
            Dim results() As Object = Me.Invoke("BuscarCartoesPortador", New Object() {auth, buscaRequest})
            Return CType(results(0),BuscarCartoesResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub BuscarCartoesPortadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRequest As BuscaCartoesRequest)
            Me.BuscarCartoesPortadorAsync(auth, buscaRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub BuscarCartoesPortadorAsync(ByVal auth As AutenticacaoRequest, ByVal buscaRequest As BuscaCartoesRequest, ByVal userState As Object)
            If (Me.BuscarCartoesPortadorOperationCompleted Is Nothing) Then
                Me.BuscarCartoesPortadorOperationCompleted = AddressOf Me.OnBuscarCartoesPortadorOperationCompleted
            End If
            Me.InvokeAsync("BuscarCartoesPortador", New Object() {auth, buscaRequest}, Me.BuscarCartoesPortadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnBuscarCartoesPortadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.BuscarCartoesPortadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BuscarCartoesPortadorCompleted(Me, New BuscarCartoesPortadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ComprarPedagioAvulso", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComprarPedagioAvulso(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal compraRequest As CompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CompraValePedagioResponse
            Dim results() As Object = Me.Invoke("ComprarPedagioAvulso", New Object() {auth, compraRequest})
            Return CType(results(0),CompraValePedagioResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ComprarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As CompraValePedagioRequest)
            Me.ComprarPedagioAvulsoAsync(auth, compraRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ComprarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As CompraValePedagioRequest, ByVal userState As Object)
            If (Me.ComprarPedagioAvulsoOperationCompleted Is Nothing) Then
                Me.ComprarPedagioAvulsoOperationCompleted = AddressOf Me.OnComprarPedagioAvulsoOperationCompleted
            End If
            Me.InvokeAsync("ComprarPedagioAvulso", New Object() {auth, compraRequest}, Me.ComprarPedagioAvulsoOperationCompleted, userState)
        End Sub
        
        Private Sub OnComprarPedagioAvulsoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ComprarPedagioAvulsoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ComprarPedagioAvulsoCompleted(Me, New ComprarPedagioAvulsoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/AtualizarPedagioAvulso", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AtualizarPedagioAvulso(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal compraRequest As AtualizaCompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> AtualizaCompraValePedagioResponse
            Dim results() As Object = Me.Invoke("AtualizarPedagioAvulso", New Object() {auth, compraRequest})
            Return CType(results(0),AtualizaCompraValePedagioResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AtualizarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As AtualizaCompraValePedagioRequest)
            Me.AtualizarPedagioAvulsoAsync(auth, compraRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AtualizarPedagioAvulsoAsync(ByVal auth As AutenticacaoRequest, ByVal compraRequest As AtualizaCompraValePedagioRequest, ByVal userState As Object)
            If (Me.AtualizarPedagioAvulsoOperationCompleted Is Nothing) Then
                Me.AtualizarPedagioAvulsoOperationCompleted = AddressOf Me.OnAtualizarPedagioAvulsoOperationCompleted
            End If
            Me.InvokeAsync("AtualizarPedagioAvulso", New Object() {auth, compraRequest}, Me.AtualizarPedagioAvulsoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAtualizarPedagioAvulsoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AtualizarPedagioAvulsoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AtualizarPedagioAvulsoCompleted(Me, New AtualizarPedagioAvulsoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ConfirmarPedagioTAG", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConfirmarPedagioTAG(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal confirmacaoRequest As ConfirmacaoPedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ConfirmarPedagioResponse
            Dim results() As Object = Me.Invoke("ConfirmarPedagioTAG", New Object() {auth, confirmacaoRequest})
            Return CType(results(0),ConfirmarPedagioResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ConfirmarPedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal confirmacaoRequest As ConfirmacaoPedagioRequest)
            Me.ConfirmarPedagioTAGAsync(auth, confirmacaoRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ConfirmarPedagioTAGAsync(ByVal auth As AutenticacaoRequest, ByVal confirmacaoRequest As ConfirmacaoPedagioRequest, ByVal userState As Object)
            If (Me.ConfirmarPedagioTAGOperationCompleted Is Nothing) Then
                Me.ConfirmarPedagioTAGOperationCompleted = AddressOf Me.OnConfirmarPedagioTAGOperationCompleted
            End If
            Me.InvokeAsync("ConfirmarPedagioTAG", New Object() {auth, confirmacaoRequest}, Me.ConfirmarPedagioTAGOperationCompleted, userState)
        End Sub
        
        Private Sub OnConfirmarPedagioTAGOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConfirmarPedagioTAGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConfirmarPedagioTAGCompleted(Me, New ConfirmarPedagioTAGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CancelarCompraValePedagio", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CancelarCompraValePedagio(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal cancelaVPRequest As CancelaCompraValePedagioRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> CancelaCompraValePedagioResponse
            Dim results() As Object = Me.Invoke("CancelarCompraValePedagio", New Object() {auth, cancelaVPRequest})
            Return CType(results(0),CancelaCompraValePedagioResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CancelarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal cancelaVPRequest As CancelaCompraValePedagioRequest)
            Me.CancelarCompraValePedagioAsync(auth, cancelaVPRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CancelarCompraValePedagioAsync(ByVal auth As AutenticacaoRequest, ByVal cancelaVPRequest As CancelaCompraValePedagioRequest, ByVal userState As Object)
            If (Me.CancelarCompraValePedagioOperationCompleted Is Nothing) Then
                Me.CancelarCompraValePedagioOperationCompleted = AddressOf Me.OnCancelarCompraValePedagioOperationCompleted
            End If
            Me.InvokeAsync("CancelarCompraValePedagio", New Object() {auth, cancelaVPRequest}, Me.CancelarCompraValePedagioOperationCompleted, userState)
        End Sub
        
        Private Sub OnCancelarCompraValePedagioOperationCompleted(ByVal arg As Object)
            If (Not (Me.CancelarCompraValePedagioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CancelarCompraValePedagioCompleted(Me, New CancelarCompraValePedagioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ListarRotas", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ListarRotas(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal listarRotasRequest As ListarRotaClienteRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ResultadoPaginadoListarRotasClienteResponse
            Dim results() As Object = Me.Invoke("ListarRotas", New Object() {auth, listarRotasRequest})
            Return CType(results(0),ResultadoPaginadoListarRotasClienteResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ListarRotasAsync(ByVal auth As AutenticacaoRequest, ByVal listarRotasRequest As ListarRotaClienteRequest)
            Me.ListarRotasAsync(auth, listarRotasRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ListarRotasAsync(ByVal auth As AutenticacaoRequest, ByVal listarRotasRequest As ListarRotaClienteRequest, ByVal userState As Object)
            If (Me.ListarRotasOperationCompleted Is Nothing) Then
                Me.ListarRotasOperationCompleted = AddressOf Me.OnListarRotasOperationCompleted
            End If
            Me.InvokeAsync("ListarRotas", New Object() {auth, listarRotasRequest}, Me.ListarRotasOperationCompleted, userState)
        End Sub
        
        Private Sub OnListarRotasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ListarRotasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ListarRotasCompleted(Me, New ListarRotasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/ObterCustoRota", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterCustoRota(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal custoRotaRequest As ObtencaoCustoRotaRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ObtencaoCustoRotaResponse
            Dim results() As Object = Me.Invoke("ObterCustoRota", New Object() {auth, custoRotaRequest})
            Return CType(results(0),ObtencaoCustoRotaResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObterCustoRotaAsync(ByVal auth As AutenticacaoRequest, ByVal custoRotaRequest As ObtencaoCustoRotaRequest)
            Me.ObterCustoRotaAsync(auth, custoRotaRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObterCustoRotaAsync(ByVal auth As AutenticacaoRequest, ByVal custoRotaRequest As ObtencaoCustoRotaRequest, ByVal userState As Object)
            If (Me.ObterCustoRotaOperationCompleted Is Nothing) Then
                Me.ObterCustoRotaOperationCompleted = AddressOf Me.OnObterCustoRotaOperationCompleted
            End If
            Me.InvokeAsync("ObterCustoRota", New Object() {auth, custoRotaRequest}, Me.ObterCustoRotaOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterCustoRotaOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObterCustoRotaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterCustoRotaCompleted(Me, New ObterCustoRotaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tmsfrete.v2.targetmp.com.br/FreteTMSService/CadastrarRoteiro", RequestNamespace:="http://tmsfrete.v2.targetmp.com.br", ResponseNamespace:="http://tmsfrete.v2.targetmp.com.br", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CadastrarRoteiro(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal auth As AutenticacaoRequest, <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal roteiroRequest As RoteiroRequest) As <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> RoteiroResponse
            Dim results() As Object = Me.Invoke("CadastrarRoteiro", New Object() {auth, roteiroRequest})
            Return CType(results(0),RoteiroResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CadastrarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroRequest As RoteiroRequest)
            Me.CadastrarRoteiroAsync(auth, roteiroRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CadastrarRoteiroAsync(ByVal auth As AutenticacaoRequest, ByVal roteiroRequest As RoteiroRequest, ByVal userState As Object)
            If (Me.CadastrarRoteiroOperationCompleted Is Nothing) Then
                Me.CadastrarRoteiroOperationCompleted = AddressOf Me.OnCadastrarRoteiroOperationCompleted
            End If
            Me.InvokeAsync("CadastrarRoteiro", New Object() {auth, roteiroRequest}, Me.CadastrarRoteiroOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
