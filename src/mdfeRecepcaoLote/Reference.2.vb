Namespace mdfeRecepcaoLote

    ''' <summary>SOAP header of the MDFeRecepcao service (cUF, versaoDados).</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcao"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcao", IsNullable:=False)>
    Public Class mdfeCabecMsg
        Inherits System.Web.Services.Protocols.SoapHeader
        ''' <summary>
        ''' Header state code and data version; any left as Nothing is omitted when XmlSerializer
        ''' writes the header.
        ''' </summary>
        Public Property cUF As String
        Public Property versaoDados As String
        ''' <summary>
        ''' Captures attributes the header class does not declare, so they round-trip.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr As System.Xml.XmlAttribute()
    End Class
    ''' <summary>
    ''' Signature for handlers of the mdfeRecepcaoLote completion event, receiving sender and
    ''' mdfeRecepcaoLoteCompletedEventArgs.
    ''' </summary>
    Public Delegate Sub mdfeRecepcaoLoteCompletedEventHandler(ByVal sender As Object, ByVal e As mdfeRecepcaoLoteCompletedEventArgs)

End Namespace
