Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace mdfeStatusServicoMDF

    ''' <summary>SOAP 1.2 client of the MDF-e service status query (consStatServMDFe).</summary>
    <WebServiceBindingAttribute(Name:="MDFeStatusServicoSoap12", [Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeStatusServico")>
    Public Class MDFeStatusServico
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Header sent with each call; because the direction is InOut, the header the service
        ''' returns replaces it, so it must be set again before the next call.
        ''' </summary>
        Public Property mdfeCabecMsgValue As mdfeCabecMsg

        ''' <summary>
        ''' SOAP 1.2 matches the binding; unlike the NFe event clients, this constructor applies no
        ''' localhost credential rule.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.SoapVersion = SoapProtocolVersion.Soap12
            ' The endpoint comes from application settings and can be changed through Url before a
            ' call.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_mdfeStatusServicoMDF_MDFeStatusServico
        End Sub

        ''' <summary>
        ''' The header member is bound by its name as a string, so renaming the mdfeCabecMsgValue
        ''' property breaks calls at run time. Bare literal style sends mdfeDadosMsg as the whole
        ''' body.
        ''' </summary>
        <SoapHeaderAttribute("mdfeCabecMsgValue", Direction:=SoapHeaderDirection.InOut),
         SoapDocumentMethodAttribute("http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeStatusServico/mdfeStatusServicoMDF", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Bare)>
        Public Function mdfeStatusServicoMDF(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeStatusServico")> ByVal mdfeDadosMsg As System.Xml.XmlNode) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeStatusServico")> System.Xml.XmlNode
            ' The first part Invoke returns is the result node, cast without any check.
            Return CType(Me.Invoke("mdfeStatusServicoMDF", New Object() {mdfeDadosMsg})(0), System.Xml.XmlNode)
        End Function
    End Class

    ''' <summary>SOAP header of the MDFeStatusServico service (cUF, versaoDados).</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeStatusServico"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeStatusServico", IsNullable:=False)>
    Public Class mdfeCabecMsg
        Inherits SoapHeader
        ''' <summary>
        ''' State code and data version the service receives in the header; either one left Nothing
        ''' is omitted.
        ''' </summary>
        Public Property cUF As String
        Public Property versaoDados As String
        ''' <summary>
        ''' Keeps header attributes this class does not declare instead of losing them.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr As System.Xml.XmlAttribute()
    End Class

End Namespace
