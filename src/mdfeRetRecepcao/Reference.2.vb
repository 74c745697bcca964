Namespace mdfeRetRecepcao

    ''' <summary>SOAP header of the MDFeRetRecepcao service (cUF, versaoDados).</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRetRecepcao"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRetRecepcao", IsNullable:=False)>
    Public Class mdfeCabecMsg
        Inherits System.Web.Services.Protocols.SoapHeader
        ''' <summary>
        ''' State code and data version carried in this header; XmlSerializer skips either one left
        ''' Nothing by the caller.
        ''' </summary>
        Public Property cUF As String
        Public Property versaoDados As String
        ''' <summary>
        ''' Holds undeclared header attributes so serialization keeps them rather than dropping
        ''' them.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr As System.Xml.XmlAttribute()
    End Class
    ''' <summary>
    ''' Signature for handlers of the mdfeRetRecepcao completion event, receiving sender and
    ''' mdfeRetRecepcaoCompletedEventArgs.
    ''' </summary>
    Public Delegate Sub mdfeRetRecepcaoCompletedEventHandler(ByVal sender As Object, ByVal e As mdfeRetRecepcaoCompletedEventArgs)

End Namespace
