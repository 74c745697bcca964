Namespace mdfeRecepcaoEvento

    ''' <summary>SOAP header of the MDFeRecepcaoEvento service (cUF, versaoDados).</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.portalfiscal.inf.br/mdfe/wsdl/MDFeRecepcaoEvento", IsNullable:=False)>
    Public Class mdfeCabecMsg
        Inherits System.Web.Services.Protocols.SoapHeader
        ''' <summary>
        ''' State code and schema version of the header; XmlSerializer leaves out each one the
        ''' caller leaves as Nothing.
        ''' </summary>
        Public Property cUF As String
        Public Property versaoDados As String
        ''' <summary>
        ''' Keeps unknown header attributes during serialization instead of discarding them.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr As System.Xml.XmlAttribute()
    End Class
    ''' <summary>
    ''' Signature for handlers of the mdfeRecepcaoEvento completion event, receiving sender and
    ''' mdfeRecepcaoEventoCompletedEventArgs.
    ''' </summary>
    Public Delegate Sub mdfeRecepcaoEventoCompletedEventHandler(ByVal sender As Object, ByVal e As mdfeRecepcaoEventoCompletedEventArgs)

End Namespace
