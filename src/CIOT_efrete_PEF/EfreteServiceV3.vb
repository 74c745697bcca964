' Holds the data classes that XmlSerializer maps to and from the service's XML messages. The first
' group is the replies, each deriving from Response. The second group is the nested objects placed
' inside requests. Each class holds only backing fields and pass-through properties, so all
' mapping rules live in the attributes: XmlType picks the XML type name and namespace a class
' matches, and per-property XmlElement settings change element namespace, nil handling and array
' layout. Several classes differ only by a number suffix because the same XML type name
' (NotaFiscal, Pagamento, Viagem) occurs in separate XML namespaces, and each one needs its own
' CLR class. Elements take their names from the properties and are written in property declaration
' order, so renaming or reordering a property changes the XML.
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
#Region "Responses"

    ''' <summary>
    ''' Reply carrying a list of Transacao objects alongside what Response supplies. XmlType places
    ''' the class in the shared objects namespace, and XmlSerializer only maps XML whose type
    ''' carries that namespace onto this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class ObterTransacoesResponse
        Inherits Response
        ''' <summary>
        ''' Stays Nothing when the reply has no Transacoes element, so callers must test for Nothing
        ''' before looping over it.
        ''' </summary>
        Private transacoesField() As Transacao

        ''' <summary>
        ''' Without XmlArray or XmlElement settings, the array comes from a Transacoes wrapper
        ''' element whose children are named after the Transacao XML type. For example, a wrapper
        ''' holding two Transacao children yields a two-item array, and an empty wrapper yields a
        ''' zero-length array rather than Nothing.
        ''' </summary>
        Public Property Transacoes() As Transacao()
            Get
                Return Me.transacoesField
            End Get
            Set(ByVal value As Transacao())
                Me.transacoesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for AbonarQuebraDeFrete carrying the operation code, one trip document string and the
    ''' invoices. The invoices use NotaFiscal3, whose XML type lives in the AbonarQuebraDeFrete
    ''' namespace rather than the shared objects namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class AbonarQuebraDeFreteResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        ''' <summary>
        ''' A single String here, while AdicionarViagemResponse declares DocumentoViagem as a String
        ''' array. The two produce different XML shapes, so values cannot be moved between them
        ''' without conversion.
        ''' </summary>
        Private documentoViagemField As String

        Private notasFiscaisField() As NotaFiscal3

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property DocumentoViagem() As String
            Get
                Return Me.documentoViagemField
            End Get
            Set(ByVal value As String)
                Me.documentoViagemField = value
            End Set
        End Property

        ''' <summary>
        ''' Item elements inside the NotasFiscais wrapper are named NotaFiscal, taken from the
        ''' TypeName on NotaFiscal3 rather than the class name, so the numeric suffix does not show
        ''' up in the XML.
        ''' </summary>
        Public Property NotasFiscais() As NotaFiscal3()
            Get
                Return Me.notasFiscaisField
            End Get
            Set(ByVal value As NotaFiscal3())
                Me.notasFiscaisField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Number-and-series invoice reference used by AbonarQuebraDeFreteResponse. TypeName maps it to
    ''' NotaFiscal in this operation's namespace, so it does not collide with NotaFiscal2,
    ''' NotaFiscal4 or NotaFiscal5. Those share the XML type name but sit in other namespaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="NotaFiscal", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects/AbonarQuebraDeFrete")> _
    Public Class NotaFiscal3

        ''' <summary>
        ''' Number and series are Strings, so leading zeros survive a round trip. For example,
        ''' 000123 stays 000123, while a numeric type would turn it into 123.
        ''' </summary>
        Private numeroField As String

        Private serieField As String

        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set(ByVal value As String)
                Me.serieField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply wrapping one OperacaoTransporte object. If the reply omits that element, the property
    ''' stays Nothing instead of holding an empty object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class ObterOperacaoTransporteResponse
        Inherits Response
        ''' <summary>
        ''' The property that exposes this field has the same name as its type. Code inside this
        ''' class that means the type may need the namespace qualifier to avoid resolving to the
        ''' property.
        ''' </summary>
        Private operacaoTransporteField As OperacaoTransporte

        Public Property OperacaoTransporte() As OperacaoTransporte
            Get
                Return Me.operacaoTransporteField
            End Get
            Set(ByVal value As OperacaoTransporte)
                Me.operacaoTransporteField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply whose payload is a PDF sent as base64 text. XmlSerializer decodes it directly into the
    ''' byte array, so the whole file sits in memory at once.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class ObterOperacaoTransportePdfResponse
        Inherits Response
        Private pdfField() As Byte

        ''' <summary>
        ''' Base64 turns every 3 bytes into 4 characters. A 300,000-byte PDF therefore arrives as
        ''' 400,000 characters of element text before decoding. A missing element leaves the
        ''' property Nothing, not an empty array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property Pdf() As Byte()
            Get
                Return Me.pdfField
            End Get
            Set(ByVal value As Byte())
                Me.pdfField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply listing Documento objects under a Documentos wrapper. As with the other wrapped arrays
    ''' in this file, Nothing means the wrapper was absent, and a zero-length array means it was
    ''' present but empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class DownloadDocumentoResponse
        Inherits Response
        Private documentosField() As Documento

        Public Property Documentos() As Documento()
            Get
                Return Me.documentosField
            End Get
            Set(ByVal value As Documento())
                Me.documentosField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply listing transaction identifiers as Guids rather than full Transacao objects, unlike
    ''' ObterTransacoesResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class ConsultarDownloadDocumentoResponse
        Inherits Response
        ''' <summary>
        ''' Items are read from children with the serializer's default item name for Guid arrays.
        ''' Each must be in the standard 36-character hyphenated form. A malformed value makes
        ''' deserialization throw rather than produce an empty Guid.
        ''' </summary>
        Private transacoesField() As System.Guid

        Public Property Transacoes() As System.Guid()
            Get
                Return Me.transacoesField
            End Get
            Set(ByVal value As System.Guid())
                Me.transacoesField = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Reply carrying printable HTML as a single string instead of a PDF.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class ObterOperacaoTransporteParaImpressaoResponse
        Inherits Response
        ''' <summary>
        ''' The markup travels as escaped text content of the Html element. The serializer unescapes
        ''' it, so the property holds ready-to-use markup, not XML nodes.
        ''' </summary>
        Private htmlField As String

        Public Property Html() As String
            Get
                Return Me.htmlField
            End Get
            Set(ByVal value As String)
                Me.htmlField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for a change of a payment's release date, identifying the payment by operation code
    ''' plus IdPagamentoCliente.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class AlterarDataLiberacaoPagamentoResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        Private idPagamentoClienteField As String

        ''' <summary>
        ''' Date is a value type with no matching Specified member. If the reply omits
        ''' DataLiberacao, the field keeps Date.MinValue, which cannot be told apart from a real
        ''' value by this class alone.
        ''' </summary>
        Private dataLiberacaoField As Date

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set(ByVal value As String)
                Me.idPagamentoClienteField = value
            End Set
        End Property

        Public Property DataLiberacao() As Date
            Get
                Return Me.dataLiberacaoField
            End Get
            Set(ByVal value As Date)
                Me.dataLiberacaoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for a payment cancellation. It identifies the payment through the same pair of keys as
    ''' AlterarDataLiberacaoPagamentoResponse: operation code and IdPagamentoCliente.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class CancelarPagamentoResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        Private idPagamentoClienteField As String

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set(ByVal value As String)
                Me.idPagamentoClienteField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for adding payments to an operation, returning the operation code and a count.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class AdicionarPagamentoResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        ''' <summary>
        ''' An Integer with no Specified companion, so a missing QuantidadePagamentos element leaves
        ''' 0, the same as an explicit zero.
        ''' </summary>
        Private quantidadePagamentosField As Integer

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property QuantidadePagamentos() As Integer
            Get
                Return Me.quantidadePagamentosField
            End Get
            Set(ByVal value As Integer)
                Me.quantidadePagamentosField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for adding trips. It returns counts and document arrays for both trips and payments.
    ''' The counts and the array lengths come from separate elements, and nothing in this class
    ''' keeps them equal, so check both when relying on either.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class AdicionarViagemResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        Private quantidadeViagensField As Integer

        ''' <summary>
        ''' A String array with no XmlElement setting, so it reads a DocumentoViagem wrapper with
        ''' one child per item under the serializer's default name for strings. For example, two
        ''' children A and B give the array {"A", "B"}.
        ''' </summary>
        Private documentoViagemField() As String

        Private quantidadePagamentosField As Integer

        ''' <summary>
        ''' Follows the same wrapper-and-items layout as DocumentoViagem. QuantidadePagamentos is a
        ''' separate value and may differ from this array's length.
        ''' </summary>
        Private documentoPagamentoField() As String

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property QuantidadeViagens() As Integer
            Get
                Return Me.quantidadeViagensField
            End Get
            Set(ByVal value As Integer)
                Me.quantidadeViagensField = value
            End Set
        End Property

        Public Property DocumentoViagem() As String()
            Get
                Return Me.documentoViagemField
            End Get
            Set(ByVal value As String())
                Me.documentoViagemField = value
            End Set
        End Property

        Public Property QuantidadePagamentos() As Integer
            Get
                Return Me.quantidadePagamentosField
            End Get
            Set(ByVal value As Integer)
                Me.quantidadePagamentosField = value
            End Set
        End Property

        Public Property DocumentoPagamento() As String()
            Get
                Return Me.documentoPagamentoField
            End Get
            Set(ByVal value As String())
                Me.documentoPagamentoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for closing a transport operation, returning the operation code and a protocol string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class EncerrarOperacaoTransporteResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        ''' <summary>
        ''' Kept as a String, so any formatting or leading zeros in the protocol come back
        ''' unchanged.
        ''' </summary>
        Private protocoloField As String

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set(ByVal value As String)
                Me.protocoloField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for amending a transport operation, returning the operation code and the amendment
    ''' date.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class RetificarOperacaoTransporteResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        ''' <summary>
        ''' XmlSerializer reads this as an xs:dateTime. The Kind of the resulting Date depends on
        ''' whether the text carries an offset or Z, so compare values with that in mind.
        ''' </summary>
        Private dataRetificacaoField As Date

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property DataRetificacao() As Date
            Get
                Return Me.dataRetificacaoField
            End Get
            Set(ByVal value As Date)
                Me.dataRetificacaoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for cancelling a transport operation, carrying the operation code, a date and a
    ''' protocol string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class CancelarOperacaoTransporteResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        ''' <summary>
        ''' As with the other non-nullable Date fields here, a missing element leaves Date.MinValue
        ''' rather than signalling absence.
        ''' </summary>
        Private dataField As Date

        Private protocoloField As String

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property

        Public Property Data() As Date
            Get
                Return Me.dataField
            End Get
            Set(ByVal value As Date)
                Me.dataField = value
            End Set
        End Property

        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set(ByVal value As String)
                Me.protocoloField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply for creating a transport operation, carrying only the operation code. The other
    ''' replies in this file carry a property of the same name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
    Public Class AdicionarOperacaoTransporteResponse
        Inherits Response
        Private codigoIdentificacaoOperacaoField As String

        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set(ByVal value As String)
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same shape as ObterOperacaoTransportePdfResponse, but its XmlType namespace lacks the
    ''' objects segment used by every other reply here. Changing that namespace would change which
    ''' XML this class matches.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef")> _
    Public Class ObterOperacoesTransporteAgrupadasPdfResponse
        Inherits Response
        ''' <summary>
        ''' Holds the whole base64-decoded PDF in memory, sized at three quarters of the element's
        ''' text length.
        ''' </summary>
        Private pdfField() As Byte

        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property Pdf() As Byte()
            Get
                Return Me.pdfField
            End Get
            Set(ByVal value As Byte())
                Me.pdfField = value
            End Set
        End Property
    End Class

#End Region

#Region "Requests"
    ''' <summary>
    ''' Invoice entry in the RegistrarPagamentoQuitacao namespace. It has the same members as
    ''' NotaFiscal4, but the two are not interchangeable on the wire because their XmlType
    ''' namespaces differ.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="NotaFiscal", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects/RegistrarPagamentoQuitacao")> _
    Public Class NotaFiscal5

        Private numeroField As String

        Private serieField As String

        ''' <summary>
        ''' Decimal keeps exact fractional quantities with no binary rounding. XmlSerializer writes
        ''' it with the invariant culture, so 12.5 goes out as 12.5 whatever the machine's locale.
        ''' </summary>
        Private quantidadeDaMercadoriaNoDesembarqueField As Decimal

        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set(ByVal value As String)
                Me.serieField = value
            End Set
        End Property

        Public Property QuantidadeDaMercadoriaNoDesembarque() As Decimal
            Get
                Return Me.quantidadeDaMercadoriaNoDesembarqueField
            End Get
            Set(ByVal value As Decimal)
                Me.quantidadeDaMercadoriaNoDesembarqueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Invoice entry in the RegistrarQuantidadeDaMercadoriaNoDesembarque namespace, matching
    ''' NotaFiscal5 field for field.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="NotaFiscal", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects/RegistrarQuantidadeDaMercadoriaNoDesembarque")> _
    Public Class NotaFiscal4

        Private numeroField As String

        Private serieField As String

        ''' <summary>
        ''' A value type with no Specified companion, so it is written even when unset, going out as
        ''' 0.
        ''' </summary>
        Private quantidadeDaMercadoriaNoDesembarqueField As Decimal

        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set(ByVal value As String)
                Me.serieField = value
            End Set
        End Property

        Public Property QuantidadeDaMercadoriaNoDesembarque() As Decimal
            Get
                Return Me.quantidadeDaMercadoriaNoDesembarqueField
            End Get
            Set(ByVal value As Decimal)
                Me.quantidadeDaMercadoriaNoDesembarqueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Vehicle lookup object in the ObterVinculoParaTransporteObjects namespace. That namespace
    ''' differs from both the objects namespace and the per-operation ones used elsewhere in this
    ''' file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/ObterVinculoParaTransporteObjects")> _
    Public Class VeiculoRequest

        ''' <summary>
        ''' Plate text is passed through as given. No formatting or validation happens in this
        ''' class.
        ''' </summary>
        Private placaField As String

        Public Property Placa() As String
            Get
                Return Me.placaField
            End Get
            Set(ByVal value As String)
                Me.placaField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Waiver entry whose XML type sits in the AbonarQuebraDeFrete namespace while both of its
    ''' child elements are qualified with the objects namespace. A matching Tipo element in that
    ''' type's own namespace would not bind.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects/AbonarQuebraDeFrete")> _
    Public Class AbonoDeQuebra

        ''' <summary>
        ''' Enum values travel as text names defined by TipoAbonoDeQuebra, not as numbers. An
        ''' unrecognised name in incoming XML makes deserialization throw.
        ''' </summary>
        Private tipoField As TipoAbonoDeQuebra

        ''' <summary>
        ''' Written with the invariant culture and kept in the objects namespace by the property's
        ''' XmlElement setting.
        ''' </summary>
        Private valorField As Decimal

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property Tipo() As TipoAbonoDeQuebra
            Get
                Return Me.tipoField
            End Get
            Set(ByVal value As TipoAbonoDeQuebra)
                Me.tipoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set(ByVal value As Decimal)
                Me.valorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Payment entry for AdicionarPagamento. It has the same members and attributes as Pagamento2
    ''' but a different XmlType namespace, so an instance of one cannot be sent where the other is
    ''' expected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Pagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarPagamento")> _
    Public Class Pagamento3

        Private idPagamentoClienteField As String

        ''' <summary>
        ''' A non-nullable Date with no Specified companion, so it is written even when never set.
        ''' An unset value goes out as 0001-01-01T00:00:00.
        ''' </summary>
        Private dataDeLiberacaoField As Date

        Private valorField As Decimal

        Private tipoPagamentoField As TipoPagamento

        ''' <summary>
        ''' Nullable so the category can be left unset. Because the property sets IsNullable to
        ''' True, an unset value goes out as an empty Categoria element marked xsi:nil="true"
        ''' instead of being left out.
        ''' </summary>
        Private categoriaField As System.Nullable(Of CategoriaPagamento)

        ''' <summary>
        ''' A String property with no IsNullable setting, so Nothing here makes the serializer omit
        ''' the Documento element entirely rather than send nil. This differs from how Categoria is
        ''' handled.
        ''' </summary>
        Private documentoField As String

        ''' <summary>
        ''' The element is qualified with the objects namespace by the property's XmlElement
        ''' setting, while IdPagamentoCliente and the other plain properties stay in the
        ''' AdicionarPagamento namespace. Nothing omits the element.
        ''' </summary>
        Private informacoesBancariasField As InformacoesBancarias

        Private informacaoAdicionalField As String

        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set(ByVal value As String)
                Me.idPagamentoClienteField = value
            End Set
        End Property

        Public Property DataDeLiberacao() As Date
            Get
                Return Me.dataDeLiberacaoField
            End Get
            Set(ByVal value As Date)
                Me.dataDeLiberacaoField = value
            End Set
        End Property

        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set(ByVal value As Decimal)
                Me.valorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property TipoPagamento() As TipoPagamento
            Get
                Return Me.tipoPagamentoField
            End Get
            Set(ByVal value As TipoPagamento)
                Me.tipoPagamentoField = value
            End Set
        End Property

        ''' <summary>
        ''' With IsNullable set, incoming xsi:nil="true" becomes Nothing. An absent element also
        ''' leaves Nothing, so the two cases cannot be told apart after deserialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=True)> _
        Public Property Categoria() As System.Nullable(Of CategoriaPagamento)
            Get
                Return Me.categoriaField
            End Get
            Set(ByVal value As System.Nullable(Of CategoriaPagamento))
                Me.categoriaField = value
            End Set
        End Property

        Public Property Documento() As String
            Get
                Return Me.documentoField
            End Get
            Set(ByVal value As String)
                Me.documentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property InformacoesBancarias() As InformacoesBancarias
            Get
                Return Me.informacoesBancariasField
            End Get
            Set(ByVal value As InformacoesBancarias)
                Me.informacoesBancariasField = value
            End Set
        End Property

        Public Property InformacaoAdicional() As String
            Get
                Return Me.informacaoAdicionalField
            End Get
            Set(ByVal value As String)
                Me.informacaoAdicionalField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Payment entry for AdicionarViagem, identical in members and per-property namespaces to
    ''' Pagamento3 except for the XmlType namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Pagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarViagem")> _
    Public Class Pagamento2

        Private idPagamentoClienteField As String

        Private dataDeLiberacaoField As Date

        Private valorField As Decimal

        Private tipoPagamentoField As TipoPagamento

        ''' <summary>
        ''' Same nil-versus-omitted rule as Pagamento3: Nothing is written as an xsi:nil Categoria
        ''' element because of IsNullable.
        ''' </summary>
        Private categoriaField As System.Nullable(Of CategoriaPagamento)

        Private documentoField As String

        Private informacoesBancariasField As InformacoesBancarias

        Private informacaoAdicionalField As String

        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set(ByVal value As String)
                Me.idPagamentoClienteField = value
            End Set
        End Property

        Public Property DataDeLiberacao() As Date
            Get
                Return Me.dataDeLiberacaoField
            End Get
            Set(ByVal value As Date)
                Me.dataDeLiberacaoField = value
            End Set
        End Property

        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set(ByVal value As Decimal)
                Me.valorField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property TipoPagamento() As TipoPagamento
            Get
                Return Me.tipoPagamentoField
            End Get
            Set(ByVal value As TipoPagamento)
                Me.tipoPagamentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects", IsNullable:=True)> _
        Public Property Categoria() As System.Nullable(Of CategoriaPagamento)
            Get
                Return Me.categoriaField
            End Get
            Set(ByVal value As System.Nullable(Of CategoriaPagamento))
                Me.categoriaField = value
            End Set
        End Property

        Public Property Documento() As String
            Get
                Return Me.documentoField
            End Get
            Set(ByVal value As String)
                Me.documentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property InformacoesBancarias() As InformacoesBancarias
            Get
                Return Me.informacoesBancariasField
            End Get
            Set(ByVal value As InformacoesBancarias)
                Me.informacoesBancariasField = value
            End Set
        End Property

        Public Property InformacaoAdicional() As String
            Get
                Return Me.informacaoAdicionalField
            End Get
            Set(ByVal value As String)
                Me.informacaoAdicionalField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Invoice shape nested in Viagem2 in the AdicionarViagem namespace. It holds the most fields
    ''' of the NotaFiscal variants: dates, values, cargo description, unit, calculation type,
    ''' embarked quantity and loss tolerance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="NotaFiscal", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarViagem")> _
    Public Class NotaFiscal2

        Private numeroField As String

        Private serieField As String

        ''' <summary>
        ''' A nullable Date with IsNullable, so an unknown invoice date is sent as an xsi:nil Data
        ''' element. This differs from the non-nullable dates elsewhere, which would go out as
        ''' 0001-01-01.
        ''' </summary>
        Private dataField As System.Nullable(Of Date)

        ''' <summary>
        ''' Required in practice by its type: a Decimal with no nil support, so an unset value is
        ''' still sent, as 0.
        ''' </summary>
        Private valorTotalField As Decimal

        ''' <summary>
        ''' The two nullable Decimals here go out as xsi:nil when Nothing.
        ''' QuantidadeDaMercadoriaNoEmbarque and ValorTotal are sent as numbers, 0 if unset.
        ''' </summary>
        Private valorDaMercadoriaPorUnidadeField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' An Integer, so a code typed with leading zeros loses them. For example, 0102 is stored
        ''' and sent as 102.
        ''' </summary>
        Private codigoNCMNaturezaCargaField As Integer

        Private descricaoDaMercadoriaField As String

        ''' <summary>
        ''' This enum and the two below are the suffix-1 types, and their elements are qualified
        ''' with the objects namespace. Numero, Serie and the other plain properties stay in the
        ''' AdicionarViagem namespace, so one NotaFiscal element mixes two namespaces.
        ''' </summary>
        Private unidadeDeMedidaDaMercadoriaField As UnidadeDeMedidaDaMercadoria1

        Private tipoDeCalculoField As ViagemTipoDeCalculo1

        Private valorDoFretePorUnidadeDeMercadoriaField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Embarked quantity as an exact Decimal. NotaFiscal4 and NotaFiscal5 carry the matching
        ''' QuantidadeDaMercadoriaNoDesembarque under their own operations.
        ''' </summary>
        Private quantidadeDaMercadoriaNoEmbarqueField As Decimal

        Private toleranciaDePerdaDeMercadoriaField As ToleranciaDePerdaDeMercadoria1

        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set(ByVal value As String)
                Me.numeroField = value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set(ByVal value As String)
                Me.serieField = value
            End Set
        End Property

        ''' <summary>
        ''' IsNullable here only affects Nothing. A set date is written as an ordinary xs:dateTime
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property Data() As System.Nullable(Of Date)
            Get
                Return Me.dataField
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Me.dataField = value
            End Set
        End Property

        Public Property ValorTotal() As Decimal
            Get
                Return Me.valorTotalField
            End Get
            Set(ByVal value As Decimal)
                Me.valorTotalField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property ValorDaMercadoriaPorUnidade() As System.Nullable(Of Decimal)
            Get
                Return Me.valorDaMercadoriaPorUnidadeField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.valorDaMercadoriaPorUnidadeField = value
            End Set
        End Property

        Public Property CodigoNCMNaturezaCarga() As Integer
            Get
                Return Me.codigoNCMNaturezaCargaField
            End Get
            Set(ByVal value As Integer)
                Me.codigoNCMNaturezaCargaField = value
            End Set
        End Property

        Public Property DescricaoDaMercadoria() As String
            Get
                Return Me.descricaoDaMercadoriaField
            End Get
            Set(ByVal value As String)
                Me.descricaoDaMercadoriaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property UnidadeDeMedidaDaMercadoria() As UnidadeDeMedidaDaMercadoria1
            Get
                Return Me.unidadeDeMedidaDaMercadoriaField
            End Get
            Set(ByVal value As UnidadeDeMedidaDaMercadoria1)
                Me.unidadeDeMedidaDaMercadoriaField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property TipoDeCalculo() As ViagemTipoDeCalculo1
            Get
                Return Me.tipoDeCalculoField
            End Get
            Set(ByVal value As ViagemTipoDeCalculo1)
                Me.tipoDeCalculoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)> _
        Public Property ValorDoFretePorUnidadeDeMercadoria() As System.Nullable(Of Decimal)
            Get
                Return Me.valorDoFretePorUnidadeDeMercadoriaField
            End Get
            Set(ByVal value As System.Nullable(Of Decimal))
                Me.valorDoFretePorUnidadeDeMercadoriaField = value
            End Set
        End Property

        Public Property QuantidadeDaMercadoriaNoEmbarque() As Decimal
            Get
                Return Me.quantidadeDaMercadoriaNoEmbarqueField
            End Get
            Set(ByVal value As Decimal)
                Me.quantidadeDaMercadoriaNoEmbarqueField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property ToleranciaDePerdaDeMercadoria() As ToleranciaDePerdaDeMercadoria1
            Get
                Return Me.toleranciaDePerdaDeMercadoriaField
            End Get
            Set(ByVal value As ToleranciaDePerdaDeMercadoria1)
                Me.toleranciaDePerdaDeMercadoriaField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Trip entry for AdicionarViagem. Its invoices are NotaFiscal2 items, and Valores,
    ''' TipoPagamento and InformacoesBancarias are qualified with the objects namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Viagem", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarViagem")> _
    Public Class Viagem2

        Private documentoViagemField As String

        ''' <summary>
        ''' Origin and destination are Integers with no Specified companion, so both are sent even
        ''' when unset, as 0.
        ''' </summary>
        Private codigoMunicipioOrigemField As Integer

        Private codigoMunicipioDestinoField As Integer

        ''' <summary>
        ''' Nothing omits the Valores element. Reading XML that lacks it also leaves Nothing here,
        ''' so consumers must check before dereferencing.
        ''' </summary>
        Private valoresField As ViagemValores

        Private tipoPagamentoField As TipoPagamento

        Private informacoesBancariasField As InformacoesBancarias

        ''' <summary>
        ''' Each array item becomes its own NotasFiscais element because of the property's
        ''' XmlElement setting.
        ''' </summary>
        Private notasFiscaisField() As NotaFiscal2

        Public Property DocumentoViagem() As String
            Get
                Return Me.documentoViagemField
            End Get
            Set(ByVal value As String)
                Me.documentoViagemField = value
            End Set
        End Property

        Public Property CodigoMunicipioOrigem() As Integer
            Get
                Return Me.codigoMunicipioOrigemField
            End Get
            Set(ByVal value As Integer)
                Me.codigoMunicipioOrigemField = value
            End Set
        End Property

        Public Property CodigoMunicipioDestino() As Integer
            Get
                Return Me.codigoMunicipioDestinoField
            End Get
            Set(ByVal value As Integer)
                Me.codigoMunicipioDestinoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property Valores() As ViagemValores
            Get
                Return Me.valoresField
            End Get
            Set(ByVal value As ViagemValores)
                Me.valoresField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property TipoPagamento() As TipoPagamento
            Get
                Return Me.tipoPagamentoField
            End Get
            Set(ByVal value As TipoPagamento)
                Me.tipoPagamentoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")> _
        Public Property InformacoesBancarias() As InformacoesBancarias
            Get
                Return Me.informacoesBancariasField
            End Get
            Set(ByVal value As InformacoesBancarias)
                Me.informacoesBancariasField = value
            End Set
        End Property

        ''' <summary>
        ''' Naming the element in XmlElement flattens the array. There is no wrapper: two invoices
        ''' appear as two sibling NotasFiscais elements directly inside Viagem, each holding one
        ''' NotaFiscal2's fields. Nothing or an empty array writes no NotasFiscais elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("NotasFiscais")> _
        Public Property NotasFiscais() As NotaFiscal2()
            Get
                Return Me.notasFiscaisField
            End Get
            Set(ByVal value As NotaFiscal2())
                Me.notasFiscaisField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Payment entry for EncerrarOperacaoTransporte. Unlike Pagamento2 and Pagamento3, it has no
    ''' Categoria or Documento, uses TipoPagamento1, and places every element in its own type's
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(TypeName:="Pagamento", [Namespace]:="http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte")> _
    Public Class Pagamento1

        Private idPagamentoClienteField As String

        Private dataDeLiberacaoField As Date

        Private valorField As Decimal

        ''' <summary>
        ''' Typed as TipoPagamento1, not the TipoPagamento used by the other payment classes, so
        ''' values cannot be assigned across them without conversion.
        ''' </summary>
        Private tipoPagamentoField As TipoPagamento1

        ''' <summary>
        ''' This element has no XmlElement namespace override, so it is written in the
        ''' EncerrarOperacaoTransporte namespace. The same InformacoesBancarias object nested in
        ''' Pagamento2 or Pagamento3 is written in the objects namespace.
        ''' </summary>
        Private informacoesBancariasField As InformacoesBancarias

        Private informacaoAdicionalField As String

        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set(ByVal value As String)
                Me.idPagamentoClienteField = value
            End Set
        End Property

        Public Property DataDeLiberacao() As Date
            Get
                Return Me.dataDeLiberacaoField
            End Get
            Set(ByVal value As Date)
                Me.dataDeLiberacaoField = value
            End Set
        End Property

        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set(ByVal value As Decimal)
                Me.valorField = value
            End Set
        End Property

        ''' <summary>
        ''' No XmlElement namespace here either, so TipoPagamento is qualified with the
        ''' EncerrarOperacaoTransporte namespace. Adding an objects namespace setting to match the
        ''' other payment classes would change the XML this class produces and accepts.
        ''' </summary>
        Public Property TipoPagamento() As TipoPagamento1
            Get
                Return Me.tipoPagamentoField
            End Get
            Set(ByVal value As TipoPagamento1)
                Me.tipoPagamentoField = value
            End Set
        End Property

        Public Property InformacoesBancarias() As InformacoesBancarias
            Get
                Return Me.informacoesBancariasField
            End Get
            Set(ByVal value As InformacoesBancarias)
                Me.informacoesBancariasField = value
            End Set
        End Property

        Public Property InformacaoAdicional() As String
            Get
                Return Me.informacaoAdicionalField
            End Get
            Set(ByVal value As String)
                Me.informacaoAdicionalField = value
            End Set
        End Property
    End Class

#End Region
End Namespace
