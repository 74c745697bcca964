' Defines the request bodies sent for each operation of the web service, and the event-argument
' classes that deliver each operation's typed response when a call completes asynchronously. Each
' request class keeps plain backing fields behind get/set properties, inherits whatever members
' Request declares, and is written to XML by XmlSerializer under one shared type namespace, with
' some array properties placed in an operation-specific namespace. A caller fills a request
' object, hands it to the web-service client, and later reads Result on the matching
' CompletedEventArgs, which rethrows any failure or cancellation before casting the stored
' response. Nothing here validates input: empty, missing or out-of-range values travel to the
' service exactly as set.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterTransacoesRequest
        Inherits Request
        
        ''' <summary>
        ''' Date is a value type, so XmlSerializer always writes this element; if DataInicial is
        ''' never assigned, the default Date (midnight of 1 January, year 1) is sent rather than the
        ''' element being left out.
        ''' </summary>
        Private dataInicialField As Date
        
        ''' <summary>
        ''' Nullable so the end of the range can be left open; unlike DataInicial, an unset value is
        ''' distinguishable from any real date.
        ''' </summary>
        Private dataFinalField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Each entry is written as its own long element inside a MatrizCNPJ wrapper; a Nothing
        ''' array drops the wrapper entirely, while an empty array yields an empty wrapper, and the
        ''' two may not be read the same way by the receiver.
        ''' </summary>
        Private matrizCNPJField() As Long
        
        ''' <summary>
        ''' Written as a CIOTs wrapper holding one string element per entry; a Nothing entry inside
        ''' the array is skipped by default, so the count received can be smaller than the array
        ''' length.
        ''' </summary>
        Private cIOTsField() As String
        
        ''' <summary>
        ''' XmlSerializer emits elements in declaration order, after the members inherited from
        ''' Request, so moving these properties changes the element sequence in the outgoing XML.
        ''' </summary>
        Public Property DataInicial() As Date
            Get
                Return Me.dataInicialField
            End Get
            Set
                Me.dataInicialField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable makes XmlSerializer write an empty DataFinal element marked xsi:nil="true"
        ''' when the value is Nothing, instead of omitting it, so the element is always present on
        ''' the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataFinal() As System.Nullable(Of Date)
            Get
                Return Me.dataFinalField
            End Get
            Set
                Me.dataFinalField = value
            End Set
        End Property
        
        Public Property MatrizCNPJ() As Long()
            Get
                Return Me.matrizCNPJField
            End Get
            Set
                ' Stores the caller's array reference, not a copy, so changes the caller makes to
                ' that array before the request is serialized are what gets sent.
                Me.matrizCNPJField = value
            End Set
        End Property
        
        Public Property CIOTs() As String()
            Get
                Return Me.cIOTsField
            End Get
            Set
                Me.cIOTsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class AbonarQuebraDeFreteRequest
        Inherits Request
        
        ''' <summary>
        ''' A Nothing string is omitted from the XML, since no IsNullable is set on this property;
        ''' an empty string is written as an empty element, which is not the same thing.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        Private documentoViagemField As String
        
        ''' <summary>
        ''' Boolean is a value type, so this element is always written and defaults to false when
        ''' never set.
        ''' </summary>
        Private aplicarEmTodasAsNotasFiscaisField As Boolean
        
        ''' <summary>
        ''' Holds NotaFiscal3 items; the numbered type name keeps this operation's note shape apart
        ''' from other note types in the namespace.
        ''' </summary>
        Private notasFiscaisField() As NotaFiscal3
        
        ''' <summary>
        ''' A Nothing reference omits the whole AbonoDeQuebra element; when set, its own properties
        ''' are serialized as nested elements.
        ''' </summary>
        Private abonoDeQuebraField As AbonoDeQuebra
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property DocumentoViagem() As String
            Get
                Return Me.documentoViagemField
            End Get
            Set
                Me.documentoViagemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing in this class ties this flag to NotasFiscais: both are sent exactly as set, so a
        ''' true flag with a filled list, or a false flag with no list, reaches the service
        ''' unchanged.
        ''' </summary>
        Public Property AplicarEmTodasAsNotasFiscais() As Boolean
            Get
                Return Me.aplicarEmTodasAsNotasFiscaisField
            End Get
            Set
                Me.aplicarEmTodasAsNotasFiscaisField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArrayAttribute puts the NotasFiscais wrapper element in a namespace of its own
        ''' instead of the class's type namespace; altering it changes the qualified name the
        ''' receiver must match.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects/AbonarQuebraDeFrete")>  _
        Public Property NotasFiscais() As NotaFiscal3()
            Get
                Return Me.notasFiscaisField
            End Get
            Set
                Me.notasFiscaisField = value
            End Set
        End Property
        
        Public Property AbonoDeQuebra() As AbonoDeQuebra
            Get
                Return Me.abonoDeQuebraField
            End Get
            Set
                Me.abonoDeQuebraField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterOperacaoTransporteRequest
        Inherits Request
        
        ''' <summary>
        ''' The only member beyond those inherited from Request; left as Nothing, the element is
        ''' omitted and the request carries only the inherited members.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterOperacoesTransporteAgrupadasPdfRequest
        Inherits Request
        
        ''' <summary>
        ''' Several operation codes can go in one request; the array is serialized in order, one
        ''' string element per entry.
        ''' </summary>
        Private codigosIdentificacaoOperacaoField() As String
        
        ''' <summary>
        ''' A Nothing value omits the element; the class applies no length or format rule.
        ''' </summary>
        Private identificacaoDoLoteField As String
        
        ''' <summary>
        ''' Nothing here pairs entries of ObservacoesDasViagens with CodigosIdentificacaoOperacao by
        ''' position or checks that both arrays have the same length.
        ''' </summary>
        Private observacoesDasViagensField() As String
        
        Public Property CodigosIdentificacaoOperacao() As String()
            Get
                Return Me.codigosIdentificacaoOperacaoField
            End Get
            Set
                Me.codigosIdentificacaoOperacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other properties, this one is written in declaration order, so it appears
        ''' between the two arrays in the XML.
        ''' </summary>
        Public Property IdentificacaoDoLote() As String
            Get
                Return Me.identificacaoDoLoteField
            End Get
            Set
                Me.identificacaoDoLoteField = value
            End Set
        End Property
        
        Public Property ObservacoesDasViagens() As String()
            Get
                Return Me.observacoesDasViagensField
            End Get
            Set
                Me.observacoesDasViagensField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterOperacaoTransportePdfRequest
        Inherits Request
        
        ''' <summary>
        ''' Same two members as ObterOperacaoTransporteParaImpressaoRequest, but a distinct class,
        ''' so XmlSerializer writes a different type name and each operation gets its own request
        ''' type.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Optional in shape only: the class sends it when set and omits it when Nothing, with no
        ''' rule linking it to the operation code.
        ''' </summary>
        Private documentoViagemField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property DocumentoViagem() As String
            Get
                Return Me.documentoViagemField
            End Get
            Set
                Me.documentoViagemField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class DownloadDocumentoRequest
        Inherits Request
        
        ''' <summary>
        ''' Guid is a value type, so this element is always written, using the standard hyphenated
        ''' textual form of a Guid.
        ''' </summary>
        Private transacaoField As System.Guid
        
        Public Property Transacao() As System.Guid
            Get
                Return Me.transacaoField
            End Get
            Set
                Me.transacaoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ConsultarDownloadDocumentoRequest
        Inherits Request
        
        ''' <summary>
        ''' Same date range and MatrizCNPJ list as ObterTransacoesRequest, without the CIOTs filter;
        ''' the unset-date and empty-array rules noted there apply here too.
        ''' </summary>
        Private dataInicialField As Date
        
        ''' <summary>
        ''' Left as Nothing, the end of the range is sent as a nil element rather than left out.
        ''' </summary>
        Private dataFinalField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Entries are numeric, so any leading zeros a textual form might carry are not represented
        ''' in the XML.
        ''' </summary>
        Private matrizCNPJField() As Long
        
        Public Property DataInicial() As Date
            Get
                Return Me.dataInicialField
            End Get
            Set
                Me.dataInicialField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable forces the element to appear even when empty, marked xsi:nil="true".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataFinal() As System.Nullable(Of Date)
            Get
                Return Me.dataFinalField
            End Get
            Set
                Me.dataFinalField = value
            End Set
        End Property
        
        Public Property MatrizCNPJ() As Long()
            Get
                Return Me.matrizCNPJField
            End Get
            Set
                Me.matrizCNPJField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class ObterOperacaoTransporteParaImpressaoRequest
        Inherits Request
        
        ''' <summary>
        ''' Identifies the operation to be returned in its printable shape; the request class does
        ''' no lookup itself.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Sent only when set; a Nothing value drops the element.
        ''' </summary>
        Private documentoViagemField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property DocumentoViagem() As String
            Get
                Return Me.documentoViagemField
            End Get
            Set
                Me.documentoViagemField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class AlterarDataLiberacaoPagamentoRequest
        Inherits Request
        
        ''' <summary>
        ''' Together with IdPagamentoCliente this names one payment inside one operation; neither
        ''' value is checked for presence here.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' A String, so any identifier format the caller uses is passed through untouched.
        ''' </summary>
        Private idPagamentoClienteField As String
        
        ''' <summary>
        ''' XmlSerializer writes the Kind of this Date into the text: a Utc value ends in Z, a Local
        ''' value carries the machine's offset, and an Unspecified value carries neither, so the
        ''' same clock time can be read differently by the receiver.
        ''' </summary>
        Private dataLiberacaoField As Date
        
        ''' <summary>
        ''' Free text; no length limit is applied in this class.
        ''' </summary>
        Private motivoField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set
                Me.idPagamentoClienteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Not nullable, so a caller who forgets to set it still sends the default Date instead of
        ''' an absent element.
        ''' </summary>
        Public Property DataLiberacao() As Date
            Get
                Return Me.dataLiberacaoField
            End Get
            Set
                Me.dataLiberacaoField = value
            End Set
        End Property
        
        Public Property Motivo() As String
            Get
                Return Me.motivoField
            End Get
            Set
                Me.motivoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class CancelarPagamentoRequest
        Inherits Request
        
        ''' <summary>
        ''' Shares its first two members with AlterarDataLiberacaoPagamentoRequest, but has no date;
        ''' only the identifiers and the reason are sent.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' A Nothing identifier is omitted from the XML rather than sent as an empty element.
        ''' </summary>
        Private idPagamentoClienteField As String
        
        ''' <summary>
        ''' An empty string is written as an empty element, distinct from Nothing, which omits it.
        ''' </summary>
        Private motivoField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property IdPagamentoCliente() As String
            Get
                Return Me.idPagamentoClienteField
            End Get
            Set
                Me.idPagamentoClienteField = value
            End Set
        End Property
        
        Public Property Motivo() As String
            Get
                Return Me.motivoField
            End Get
            Set
                Me.motivoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class AdicionarPagamentoRequest
        Inherits Request
        
        ''' <summary>
        ''' The operation that the Pagamentos entries are added to.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Holds Pagamento3 items, a separate shape from the Pagamento1 and Pagamento2 types used
        ''' by other requests in this file.
        ''' </summary>
        Private pagamentosField() As Pagamento3
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The wrapper element goes into the AdicionarPagamento namespace rather than the class's
        ''' type namespace; a Nothing array omits it, an empty array sends an empty wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarPagamento")>  _
        Public Property Pagamentos() As Pagamento3()
            Get
                Return Me.pagamentosField
            End Get
            Set
                Me.pagamentosField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class AdicionarViagemRequest
        Inherits Request
        
        ''' <summary>
        ''' Viagens and Pagamentos are both attached to the operation named here, in the same
        ''' request.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Viagem2 items are serialized in array order; the class does not check for duplicates.
        ''' </summary>
        Private viagensField() As Viagem2
        
        ''' <summary>
        ''' No rule in this class requires Pagamentos to match Viagens in count or order.
        ''' </summary>
        Private pagamentosField() As Pagamento2
        
        ''' <summary>
        ''' Three states on the wire: true, false, or a nil element when Nothing, which lets the
        ''' receiver tell an unset choice from an explicit false.
        ''' </summary>
        Private naoAdicionarParcialmenteField As System.Nullable(Of Boolean)
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Wrapper placed in the AdicionarViagem namespace, shared with Pagamentos below.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarViagem")>  _
        Public Property Viagens() As Viagem2()
            Get
                Return Me.viagensField
            End Get
            Set
                Me.viagensField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same namespace as Viagens, so both arrays of this request are qualified alike.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/AdicionarViagem")>  _
        Public Property Pagamentos() As Pagamento2()
            Get
                Return Me.pagamentosField
            End Get
            Set
                Me.pagamentosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable keeps the element in the XML even when no choice was made.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NaoAdicionarParcialmente() As System.Nullable(Of Boolean)
            Get
                Return Me.naoAdicionarParcialmenteField
            End Get
            Set
                Me.naoAdicionarParcialmenteField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class EncerrarOperacaoTransporteRequest
        Inherits Request
        
        ''' <summary>
        ''' Names the operation being closed; every other member of this class is optional in the
        ''' XML.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Decimal is written with a dot as separator regardless of culture, for example 1234.5 is
        ''' sent as 1234.5, not 1.234,5.
        ''' </summary>
        Private pesoCargaField As System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' Viagem1 items are the shape used when closing, separate from Viagem2 used when adding.
        ''' </summary>
        Private viagensField() As Viagem1
        
        ''' <summary>
        ''' Pagamento1 items, likewise separate from the other payment shapes in this file.
        ''' </summary>
        Private pagamentosField() As Pagamento1
        
        ''' <summary>
        ''' A Nothing reference omits the Impostos element; no IsNullable is set, so it is not sent
        ''' as nil.
        ''' </summary>
        Private impostosField As Impostos
        
        ''' <summary>
        ''' Quantity and amount fields come in pairs for Saques and Transferencias; nothing here
        ''' checks that a count and its value agree, or that both are set together.
        ''' </summary>
        Private quantidadeSaquesField As System.Nullable(Of Integer)
        
        Private quantidadeTransferenciasField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Nothing is sent as a nil element, distinct in the XML from 0.
        ''' </summary>
        Private valorSaquesField As System.Nullable(Of Decimal)
        
        Private valorTransferenciasField As System.Nullable(Of Decimal)
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike Impostos, this nullable value is written as a nil element when unset.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PesoCarga() As System.Nullable(Of Decimal)
            Get
                Return Me.pesoCargaField
            End Get
            Set
                Me.pesoCargaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Wrapper in the EncerrarOperacaoTransporte namespace, shared with Pagamentos.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte")>  _
        Public Property Viagens() As Viagem1()
            Get
                Return Me.viagensField
            End Get
            Set
                Me.viagensField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/EncerrarOperacaoTransporte")>  _
        Public Property Pagamentos() As Pagamento1()
            Get
                Return Me.pagamentosField
            End Get
            Set
                Me.pagamentosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property and its type share the name Impostos; inside this class the type name still
        ''' resolves to the class, since property names do not hide types in As clauses.
        ''' </summary>
        Public Property Impostos() As Impostos
            Get
                Return Me.impostosField
            End Get
            Set
                Me.impostosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integer range applies: a count above 2147483647 cannot be assigned, so any overflow
        ''' happens in the caller before serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeSaques() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeSaquesField
            End Get
            Set
                Me.quantidadeSaquesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeTransferencias() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeTransferenciasField
            End Get
            Set
                Me.quantidadeTransferenciasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorSaques() As System.Nullable(Of Decimal)
            Get
                Return Me.valorSaquesField
            End Get
            Set
                Me.valorSaquesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Every nullable member of this class uses IsNullable, so an unset amount still appears as
        ''' nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorTransferencias() As System.Nullable(Of Decimal)
            Get
                Return Me.valorTransferenciasField
            End Get
            Set
                Me.valorTransferenciasField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class RetificarOperacaoTransporteRequest
        Inherits Request
        
        ''' <summary>
        ''' Only the operation code is a plain reference; the other scalar members are nullable, so
        ''' the request can carry just the fields being changed.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Nothing here checks that DataInicioViagem precedes DataFimViagem; both travel as set.
        ''' </summary>
        Private dataInicioViagemField As System.Nullable(Of Date)
        
        Private dataFimViagemField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Held as an Integer, so a code that is written with leading zeros loses them when sent.
        ''' </summary>
        Private codigoNCMNaturezaCargaField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Written with invariant formatting, a dot as decimal separator.
        ''' </summary>
        Private pesoCargaField As System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' Origin and destination codes are independent; sending one without the other is allowed
        ''' by this class.
        ''' </summary>
        Private codigoMunicipioOrigemField As System.Nullable(Of Integer)
        
        Private codigoMunicipioDestinoField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Veiculo1 items; a Nothing array omits the Veiculos wrapper, while nullable scalars are
        ''' sent as nil instead.
        ''' </summary>
        Private veiculosField() As Veiculo1
        
        Private quantidadeSaquesField As System.Nullable(Of Integer)
        
        Private quantidadeTransferenciasField As System.Nullable(Of Integer)
        
        Private valorSaquesField As System.Nullable(Of Decimal)
        
        Private valorTransferenciasField As System.Nullable(Of Decimal)
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An unset date is sent as xsi:nil="true" rather than omitted, so the element order stays
        ''' fixed whether or not a value is given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataInicioViagem() As System.Nullable(Of Date)
            Get
                Return Me.dataInicioViagemField
            End Get
            Set
                Me.dataInicioViagemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataFimViagem() As System.Nullable(Of Date)
            Get
                Return Me.dataFimViagemField
            End Get
            Set
                Me.dataFimViagemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nil when unset, so an absent code is not confused with 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoNCMNaturezaCarga() As System.Nullable(Of Integer)
            Get
                Return Me.codigoNCMNaturezaCargaField
            End Get
            Set
                Me.codigoNCMNaturezaCargaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PesoCarga() As System.Nullable(Of Decimal)
            Get
                Return Me.pesoCargaField
            End Get
            Set
                Me.pesoCargaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoMunicipioOrigem() As System.Nullable(Of Integer)
            Get
                Return Me.codigoMunicipioOrigemField
            End Get
            Set
                Me.codigoMunicipioOrigemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoMunicipioDestino() As System.Nullable(Of Integer)
            Get
                Return Me.codigoMunicipioDestinoField
            End Get
            Set
                Me.codigoMunicipioDestinoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Wrapper in the RetificarOperacaoTransporte namespace; this is the only member of the
        ''' class outside the type namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/RetificarOperacaoTransporte")>  _
        Public Property Veiculos() As Veiculo1()
            Get
                Return Me.veiculosField
            End Get
            Set
                Me.veiculosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The Saques and Transferencias fields repeat the pairing of
        ''' EncerrarOperacaoTransporteRequest, again with no cross-check between count and amount.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeSaques() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeSaquesField
            End Get
            Set
                Me.quantidadeSaquesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeTransferencias() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeTransferenciasField
            End Get
            Set
                Me.quantidadeTransferenciasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorSaques() As System.Nullable(Of Decimal)
            Get
                Return Me.valorSaquesField
            End Get
            Set
                Me.valorSaquesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorTransferencias() As System.Nullable(Of Decimal)
            Get
                Return Me.valorTransferenciasField
            End Get
            Set
                Me.valorTransferenciasField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/pef/objects")>  _
    Partial Public Class CancelarOperacaoTransporteRequest
        Inherits Request
        
        ''' <summary>
        ''' The reason travels with the code; neither is checked for being filled.
        ''' </summary>
        Private codigoIdentificacaoOperacaoField As String
        
        ''' <summary>
        ''' Free text, written as an empty element when empty and omitted when Nothing.
        ''' </summary>
        Private motivoField As String
        
        Public Property CodigoIdentificacaoOperacao() As String
            Get
                Return Me.codigoIdentificacaoOperacaoField
            End Get
            Set
                Me.codigoIdentificacaoOperacaoField = value
            End Set
        End Property
        
        Public Property Motivo() As String
            Get
                Return Me.motivoField
            End Get
            Set
                Me.motivoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AdicionarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values produced by the finished asynchronous call; only element 0, the response
        ''' object, is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in the same assembly creates these; exception and cancelled go to
        ''' the base class, which exposes them as Error and Cancelled, and userState comes back as
        ''' UserState so a caller can tell concurrent calls apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference as passed; it is not copied.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AdicionarOperacaoTransporteResponse
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed,
                ' otherwise InvalidOperationException when it was cancelled, so a response from a
                ' failed or cancelled call is never returned.
                Me.RaiseExceptionIfNecessary
                ' CType throws InvalidCastException if element 0 holds another type; a Nothing
                ' element comes back as Nothing, a Nothing array raises NullReferenceException and
                ' an empty one IndexOutOfRangeException.
                Return CType(Me.results(0),AdicionarOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CancelarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as AdicionarOperacaoTransporteCompletedEventArgs, typed for the cancel
        ''' operation's response.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CancelarOperacaoTransporteResponse
            Get
                ' Checking Error or Cancelled first lets a completion handler avoid this throw
                ' entirely.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CancelarOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RetificarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' One-element result array for the rectify operation; only index 0 is used.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As RetificarOperacaoTransporteResponse
            Get
                ' The check runs on every read of Result, so reading it twice after a failure
                ' throws twice.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RetificarOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class EncerrarOperacaoTransporteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Typed holder for the close operation's completion.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As EncerrarOperacaoTransporteResponse
            Get
                ' Nothing is cached: each read re-checks the outcome and re-casts element 0.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),EncerrarOperacaoTransporteResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AdicionarViagemCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the add-trip call; the response is read only through Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AdicionarViagemResponse
            Get
                ' Rethrows the stored failure wrapped, so the original exception is found in
                ' InnerException.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AdicionarViagemResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AdicionarPagamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the add-payment call.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AdicionarPagamentoResponse
            Get
                ' Cancellation surfaces as InvalidOperationException, not as a Nothing result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AdicionarPagamentoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CancelarPagamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the cancel-payment call.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CancelarPagamentoResponse
            Get
                ' Error takes precedence over Cancelled when both are set, because Error is
                ' checked first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CancelarPagamentoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AlterarDataLiberacaoPagamentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the release-date change.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AlterarDataLiberacaoPagamentoResponse
            Get
                ' Guards the cast below; without it a failed call would yield whatever element 0
                ' holds, which may be Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AlterarDataLiberacaoPagamentoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ObterOperacaoTransporteParaImpressaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the printable-operation query.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ObterOperacaoTransporteParaImpressaoResponse
            Get
                ' Same guard as in the other Result getters.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ObterOperacaoTransporteParaImpressaoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ConsultarDownloadDocumentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the download-listing query.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ConsultarDownloadDocumentoResponse
            Get
                ' Rethrows before the cast so a failed query never returns a partial result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ConsultarDownloadDocumentoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class DownloadDocumentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for a single document download.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DownloadDocumentoResponse
            Get
                ' Throws rather than returning Nothing when the download failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DownloadDocumentoResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ObterOperacaoTransportePdfCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the single-operation document request.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ObterOperacaoTransportePdfResponse
            Get
                ' Same check as the other Result getters, before the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ObterOperacaoTransportePdfResponse)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ObterOperacoesTransporteAgrupadasPdfCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Completion data for the grouped request built from
        ''' ObterOperacoesTransporteAgrupadasPdfRequest.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ObterOperacoesTransporteAgrupadasPdfResponse
            Get
                ' Last Result getter of the file; it follows the same rethrow-then-cast order as
                ' all the others.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ObterOperacoesTransporteAgrupadasPdfResponse)
            End Get
        End Property
    End Class
    
End Namespace
