' Declares XmlSerializer data classes for a SOAP service, all mapped to one XML namespace. The
' requests are CompraValePedagioRequest, BuscaCartoesRequest and
' RetificacaoEncerramentoOperacaoTransporteRequest; the responses are BuscarCartoesResponse and
' EncerramentoOperacaoTransporteResponse. Each class stores its data in private backing fields
' behind plain get/set properties, with no validation, so values go on and off the wire exactly as
' set. Many optional members have a Boolean partner named with a Specified suffix and marked
' XmlIgnore: the serializer reads it to decide whether to write the element, and sets it when it
' reads the element back. Requests nest other request objects and arrays, and responses carry an
' ErroResponse next to their result fields.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    ''' <summary>
    ''' XmlSerializer takes element names from property names and applies the XmlType namespace to
    ''' them, so renaming a property or changing that namespace changes the XML sent. The class
    ''' attributes only affect serialization, debugging and designer behaviour, not the data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class CompraValePedagioRequest
        
        ''' <summary>
        ''' An Integer field cannot hold Nothing, so the Specified field next to it is the only
        ''' record of whether a caller set a value. They start as 0 and False.
        ''' </summary>
        Private idModoCompraValePedagioField As Integer
        
        ''' <summary>
        ''' XmlSerializer finds this flag by the Specified suffix on the public property. While it
        ''' is False, the IdModoCompraValePedagio element is left out of the request even if the
        ''' number was assigned.
        ''' </summary>
        Private idModoCompraValePedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' A Nullable field with a Specified flag has three wire states: flag False omits the
        ''' element, flag True with Nothing writes an xsi:nil element, and flag True with a number
        ''' writes that number.
        ''' </summary>
        Private idRotaModeloField As System.Nullable(Of Integer)
        
        Private idRotaModeloFieldSpecified As Boolean
        
        Private codigoCategoriaVeiculoField As Integer
        
        Private codigoCategoriaVeiculoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Origin and destination codes are independent pairs, so setting
        ''' MunicipioOrigemCodigoIBGESpecified alone sends only the origin.
        ''' </summary>
        Private municipioOrigemCodigoIBGEField As System.Nullable(Of Integer)
        
        Private municipioOrigemCodigoIBGEFieldSpecified As Boolean
        
        Private municipioDestinoCodigoIBGEField As System.Nullable(Of Integer)
        
        Private municipioDestinoCodigoIBGEFieldSpecified As Boolean
        
        ''' <summary>
        ''' String fields have no Specified partner. Because their properties use IsNullable, a
        ''' Nothing string is written as an xsi:nil element and an empty string as an empty element;
        ''' neither is omitted.
        ''' </summary>
        Private placaField As String
        
        Private numeroCartaoField As String
        
        Private motoristaNomeField As String
        
        ''' <summary>
        ''' Kept as a String, so any leading zeros in the digits survive serialization, which an
        ''' Integer would drop.
        ''' </summary>
        Private motoristaCPFField As String
        
        Private motoristaRNTRCField As String
        
        Private idIntegradorField As String
        
        Private codigoCentroDeCustoField As System.Nullable(Of Integer)
        
        Private codigoCentroDeCustoFieldSpecified As Boolean
        
        Private numeroDocumentoEmbarqueField As String
        
        Private itemFinanceiroField As String
        
        ''' <summary>
        ''' Validity start and end are separate Nullable dates, each with its own flag; nothing here
        ''' checks that the start comes before the end.
        ''' </summary>
        Private inicioVigenciaField As System.Nullable(Of Date)
        
        Private inicioVigenciaFieldSpecified As Boolean
        
        Private fimVigenciaField As System.Nullable(Of Date)
        
        Private fimVigenciaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Decimal values are written in invariant form with a dot separator, whatever the current
        ''' culture, and keep their scale: 12.50D is sent as 12.50.
        ''' </summary>
        Private valorPrevioCalculadoField As System.Nullable(Of Decimal)
        
        Private valorPrevioCalculadoFieldSpecified As Boolean
        
        Private compraSimplesField As System.Nullable(Of Boolean)
        
        Private compraSimplesFieldSpecified As Boolean
        
        Private idOperacaoTransporteField As System.Nullable(Of Integer)
        
        Private idOperacaoTransporteFieldSpecified As Boolean
        
        ''' <summary>
        ''' Reference member with no Specified flag, so it is always written: as a child element
        ''' when set, as nil when Nothing. Its own members follow their own Specified rules.
        ''' </summary>
        Private dadosComplementaresField As DadosComplementaresCompraValePedagio
        
        Private cargaDiferencialField As System.Nullable(Of Boolean)
        
        Private cargaDiferencialFieldSpecified As Boolean
        
        ''' <summary>
        ''' Example: IdModoCompraValePedagio = 3 with IdModoCompraValePedagioSpecified still False
        ''' sends no element, so callers must set both the value and the flag.
        ''' </summary>
        Public Property IdModoCompraValePedagio() As Integer
            Get
                Return Me.idModoCompraValePedagioField
            End Get
            Set
                Me.idModoCompraValePedagioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself off the wire. The pairing works by name only, so
        ''' renaming either member without the other silently stops the element from being written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdModoCompraValePedagioSpecified() As Boolean
            Get
                Return Me.idModoCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idModoCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable allows Nothing to be sent as an explicit nil, but only after
        ''' IdRotaModeloSpecified is True; otherwise nothing is sent for the route.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdRotaModelo() As System.Nullable(Of Integer)
            Get
                Return Me.idRotaModeloField
            End Get
            Set
                Me.idRotaModeloField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdRotaModeloSpecified() As Boolean
            Get
                Return Me.idRotaModeloFieldSpecified
            End Get
            Set
                Me.idRotaModeloFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain Integer without IsNullable: once specified, 0 is sent as a real value, and nil
        ''' cannot be expressed for this element.
        ''' </summary>
        Public Property CodigoCategoriaVeiculo() As Integer
            Get
                Return Me.codigoCategoriaVeiculoField
            End Get
            Set
                Me.codigoCategoriaVeiculoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoCategoriaVeiculoSpecified() As Boolean
            Get
                Return Me.codigoCategoriaVeiculoFieldSpecified
            End Get
            Set
                Me.codigoCategoriaVeiculoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Example: MunicipioOrigemCodigoIBGE = Nothing with the flag True sends a nil origin
        ''' element, which differs from leaving the flag False and sending no element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioOrigemCodigoIBGE() As System.Nullable(Of Integer)
            Get
                Return Me.municipioOrigemCodigoIBGEField
            End Get
            Set
                Me.municipioOrigemCodigoIBGEField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MunicipioOrigemCodigoIBGESpecified() As Boolean
            Get
                Return Me.municipioOrigemCodigoIBGEFieldSpecified
            End Get
            Set
                Me.municipioOrigemCodigoIBGEFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioDestinoCodigoIBGE() As System.Nullable(Of Integer)
            Get
                Return Me.municipioDestinoCodigoIBGEField
            End Get
            Set
                Me.municipioDestinoCodigoIBGEField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MunicipioDestinoCodigoIBGESpecified() As Boolean
            Get
                Return Me.municipioDestinoCodigoIBGEFieldSpecified
            End Get
            Set
                Me.municipioDestinoCodigoIBGEFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' No format or length check is made here; the string is serialized as given, with XML
        ''' special characters escaped by the serializer.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Placa() As String
            Get
                Return Me.placaField
            End Get
            Set
                Me.placaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The card number is a String, so any leading zeros are kept exactly as typed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroCartao() As String
            Get
                Return Me.numeroCartaoField
            End Get
            Set
                Me.numeroCartaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MotoristaNome() As String
            Get
                Return Me.motoristaNomeField
            End Get
            Set
                Me.motoristaNomeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as text with no digit or check-digit validation; any formatting characters the
        ''' caller leaves in reach the service unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MotoristaCPF() As String
            Get
                Return Me.motoristaCPFField
            End Get
            Set
                Me.motoristaCPFField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MotoristaRNTRC() As String
            Get
                Return Me.motoristaRNTRCField
            End Get
            Set
                Me.motoristaRNTRCField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing produces a nil element, not an absent one, because this property has no
        ''' Specified partner.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdIntegrador() As String
            Get
                Return Me.idIntegradorField
            End Get
            Set
                Me.idIntegradorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same three-state rule as the other Nullable members: the flag decides presence, and the
        ''' Nullable value decides nil or number.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoCentroDeCusto() As System.Nullable(Of Integer)
            Get
                Return Me.codigoCentroDeCustoField
            End Get
            Set
                Me.codigoCentroDeCustoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoCentroDeCustoSpecified() As Boolean
            Get
                Return Me.codigoCentroDeCustoFieldSpecified
            End Get
            Set
                Me.codigoCentroDeCustoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' NumeroDocumentoEmbarque and ItemFinanceiro are free strings serialized verbatim; empty
        ''' and Nothing produce different XML, an empty element and a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroDocumentoEmbarque() As String
            Get
                Return Me.numeroDocumentoEmbarqueField
            End Get
            Set
                Me.numeroDocumentoEmbarqueField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ItemFinanceiro() As String
            Get
                Return Me.itemFinanceiroField
            End Get
            Set
                Me.itemFinanceiroField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Dates are written as xs:dateTime. The Kind of the value decides the zone suffix (Utc
        ''' adds Z, Local adds the machine offset), so the same clock time can reach the service
        ''' differently.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property InicioVigencia() As System.Nullable(Of Date)
            Get
                Return Me.inicioVigenciaField
            End Get
            Set
                Me.inicioVigenciaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property InicioVigenciaSpecified() As Boolean
            Get
                Return Me.inicioVigenciaFieldSpecified
            End Get
            Set
                Me.inicioVigenciaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing here ties FimVigenciaSpecified to InicioVigenciaSpecified; either date can be
        ''' sent without the other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FimVigencia() As System.Nullable(Of Date)
            Get
                Return Me.fimVigenciaField
            End Get
            Set
                Me.fimVigenciaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FimVigenciaSpecified() As Boolean
            Get
                Return Me.fimVigenciaFieldSpecified
            End Get
            Set
                Me.fimVigenciaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is sent only when ValorPrevioCalculadoSpecified is True; nothing here computes
        ''' it from the other members.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorPrevioCalculado() As System.Nullable(Of Decimal)
            Get
                Return Me.valorPrevioCalculadoField
            End Get
            Set
                Me.valorPrevioCalculadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorPrevioCalculadoSpecified() As Boolean
            Get
                Return Me.valorPrevioCalculadoFieldSpecified
            End Get
            Set
                Me.valorPrevioCalculadoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nullable Boolean, written as true or false when it has a value and as nil when it is
        ''' Nothing with the flag True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CompraSimples() As System.Nullable(Of Boolean)
            Get
                Return Me.compraSimplesField
            End Get
            Set
                Me.compraSimplesField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CompraSimplesSpecified() As Boolean
            Get
                Return Me.compraSimplesFieldSpecified
            End Get
            Set
                Me.compraSimplesFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The flag must be True for the operation id to be sent; left False, the request carries
        ''' no link to a transport operation.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdOperacaoTransporte() As System.Nullable(Of Integer)
            Get
                Return Me.idOperacaoTransporteField
            End Get
            Set
                Me.idOperacaoTransporteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdOperacaoTransporteSpecified() As Boolean
            Get
                Return Me.idOperacaoTransporteFieldSpecified
            End Get
            Set
                Me.idOperacaoTransporteFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Assigning Nothing still emits a DadosComplementares element marked nil, since reference
        ''' members have no Specified switch.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DadosComplementares() As DadosComplementaresCompraValePedagio
            Get
                Return Me.dadosComplementaresField
            End Get
            Set
                Me.dadosComplementaresField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Last member of the request; members are written in declaration order, so moving
        ''' properties changes element order in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CargaDiferencial() As System.Nullable(Of Boolean)
            Get
                Return Me.cargaDiferencialField
            End Get
            Set
                Me.cargaDiferencialField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CargaDiferencialSpecified() As Boolean
            Get
                Return Me.cargaDiferencialFieldSpecified
            End Get
            Set
                Me.cargaDiferencialFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One card entry read from a search response. The serializer sets the Specified flags while
    ''' reading, so they report which elements the service actually sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ItemBuscarCartoesResponse
        
        Private numeroCartaoField As String
        
        ''' <summary>
        ''' Example: if the Vinculado element is absent, Vinculado reads False and
        ''' VinculadoSpecified reads False; an explicit false from the service gives False with the
        ''' flag True.
        ''' </summary>
        Private vinculadoField As Boolean
        
        Private vinculadoFieldSpecified As Boolean
        
        Private cnpjEmpresarialField As String
        
        Private cpfPortadorField As String
        
        Private nomePortadorField As String
        
        ''' <summary>
        ''' Ativo follows the same rule: check AtivoSpecified before treating False as an answer
        ''' from the service.
        ''' </summary>
        Private ativoField As Boolean
        
        Private ativoFieldSpecified As Boolean
        
        ''' <summary>
        ''' When StatusCartaoSpecified is False, this field holds the default value of its type,
        ''' which the service did not send.
        ''' </summary>
        Private statusCartaoField As StatusCartao
        
        Private statusCartaoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nothing when the element is absent or nil; ValidadeSpecified tells those two apart when
        ''' the element appears.
        ''' </summary>
        Private validadeField As System.Nullable(Of Date)
        
        Private validadeFieldSpecified As Boolean
        
        Private descricaoProdutoCartaoField As String
        
        ''' <summary>
        ''' As with StatusCartao, read LiberacaoCargaSpecified first; otherwise the value is only
        ''' the type default.
        ''' </summary>
        Private liberacaoCargaField As LiberacaoCarga
        
        Private liberacaoCargaFieldSpecified As Boolean
        
        ''' <summary>
        ''' The response strings are Nothing when their element is missing or nil, so callers should
        ''' check before using string methods on them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroCartao() As String
            Get
                Return Me.numeroCartaoField
            End Get
            Set
                Me.numeroCartaoField = value
            End Set
        End Property
        
        Public Property Vinculado() As Boolean
            Get
                Return Me.vinculadoField
            End Get
            Set
                Me.vinculadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property VinculadoSpecified() As Boolean
            Get
                Return Me.vinculadoFieldSpecified
            End Get
            Set
                Me.vinculadoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CnpjEmpresarial() As String
            Get
                Return Me.cnpjEmpresarialField
            End Get
            Set
                Me.cnpjEmpresarialField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CpfPortador() As String
            Get
                Return Me.cpfPortadorField
            End Get
            Set
                Me.cpfPortadorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NomePortador() As String
            Get
                Return Me.nomePortadorField
            End Get
            Set
                Me.nomePortadorField = value
            End Set
        End Property
        
        Public Property Ativo() As Boolean
            Get
                Return Me.ativoField
            End Get
            Set
                Me.ativoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AtivoSpecified() As Boolean
            Get
                Return Me.ativoFieldSpecified
            End Get
            Set
                Me.ativoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The property shares its name with its type. The value is meaningful only when
        ''' StatusCartaoSpecified is True.
        ''' </summary>
        Public Property StatusCartao() As StatusCartao
            Get
                Return Me.statusCartaoField
            End Get
            Set
                Me.statusCartaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property StatusCartaoSpecified() As Boolean
            Get
                Return Me.statusCartaoFieldSpecified
            End Get
            Set
                Me.statusCartaoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Validade() As System.Nullable(Of Date)
            Get
                Return Me.validadeField
            End Get
            Set
                Me.validadeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValidadeSpecified() As Boolean
            Get
                Return Me.validadeFieldSpecified
            End Get
            Set
                Me.validadeFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DescricaoProdutoCartao() As String
            Get
                Return Me.descricaoProdutoCartaoField
            End Get
            Set
                Me.descricaoProdutoCartaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting this on a response object before re-serializing it has no effect on the XML
        ''' unless LiberacaoCargaSpecified is also True.
        ''' </summary>
        Public Property LiberacaoCarga() As LiberacaoCarga
            Get
                Return Me.liberacaoCargaField
            End Get
            Set
                Me.liberacaoCargaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property LiberacaoCargaSpecified() As Boolean
            Get
                Return Me.liberacaoCargaFieldSpecified
            End Get
            Set
                Me.liberacaoCargaFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Erro and ListaCartoesAtivos are independent members. Nothing here prevents both being set or
    ''' both being Nothing, so callers must handle each case.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class BuscarCartoesResponse
        
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' After reading, the array is Nothing when the wrapper element is absent or nil, and
        ''' zero-length when the wrapper is present but has no items.
        ''' </summary>
        Private listaCartoesAtivosField() As ItemBuscarCartoesResponse
        
        ''' <summary>
        ''' A missing Erro element leaves the property Nothing, the same as an explicit nil; the two
        ''' cannot be told apart here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray writes one wrapper element with each card as a child element; with IsNullable,
        ''' a Nothing array is sent as nil instead of being dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property ListaCartoesAtivos() As ItemBuscarCartoesResponse()
            Get
                Return Me.listaCartoesAtivosField
            End Get
            Set
                Me.listaCartoesAtivosField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The whole request is one string. A single property means a single element in the body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class BuscaCartoesRequest
        
        ''' <summary>
        ''' Sent as nil when left Nothing. No check is made on which document kind, or how many
        ''' digits, the string holds.
        ''' </summary>
        Private cPFCNPJField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPFCNPJ() As String
            Get
                Return Me.cPFCNPJField
            End Get
            Set
                Me.cPFCNPJField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Closing result: Erro plus an id, a date, a protocol string and an operation type. Value
    ''' members use Specified flags to show whether the service returned them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class EncerramentoOperacaoTransporteResponse
        
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Reads 0 with IdEncerramentoOperacaoTransporteSpecified False when the id is absent, so 0
        ''' alone does not prove an id was returned.
        ''' </summary>
        Private idEncerramentoOperacaoTransporteField As Integer
        
        Private idEncerramentoOperacaoTransporteFieldSpecified As Boolean
        
        ''' <summary>
        ''' Plain Date, not Nullable. When the element is absent, the field stays at Date.MinValue
        ''' (1/1/0001), so check DataEncerramentoSpecified before using it.
        ''' </summary>
        Private dataEncerramentoField As Date
        
        Private dataEncerramentoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Reference strings need no flag. Nothing means the element was absent or nil.
        ''' </summary>
        Private protocoloEncerramentoField As String
        
        Private tipoOperacaoField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        Public Property IdEncerramentoOperacaoTransporte() As Integer
            Get
                Return Me.idEncerramentoOperacaoTransporteField
            End Get
            Set
                Me.idEncerramentoOperacaoTransporteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdEncerramentoOperacaoTransporteSpecified() As Boolean
            Get
                Return Me.idEncerramentoOperacaoTransporteFieldSpecified
            End Get
            Set
                Me.idEncerramentoOperacaoTransporteFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The getter returns the stored Date even when DataEncerramentoSpecified is False, so it
        ''' never throws on a missing date.
        ''' </summary>
        Public Property DataEncerramento() As Date
            Get
                Return Me.dataEncerramentoField
            End Get
            Set
                Me.dataEncerramentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataEncerramentoSpecified() As Boolean
            Get
                Return Me.dataEncerramentoFieldSpecified
            End Get
            Set
                Me.dataEncerramentoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ProtocoloEncerramento() As String
            Get
                Return Me.protocoloEncerramentoField
            End Get
            Set
                Me.protocoloEncerramentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' TipoOperacao is kept as raw text; no mapping to a fixed set of values is made here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoOperacao() As String
            Get
                Return Me.tipoOperacaoField
            End Get
            Set
                Me.tipoOperacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Rectification request: an optional PesoCarga with its flag, and a nested
    ''' RetificacaoValoresRequest that is written even when Nothing, as a nil element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class RetificacaoEncerramentoOperacaoTransporteRequest
        
        ''' <summary>
        ''' Example: PesoCarga = 1250.5D with PesoCargaSpecified True writes 1250.5. With the flag
        ''' False, no weight element is sent, even though the value is kept in memory.
        ''' </summary>
        Private pesoCargaField As System.Nullable(Of Decimal)
        
        Private pesoCargaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Holds the monetary block. Assigning a new object replaces the whole set of values;
        ''' nothing is merged.
        ''' </summary>
        Private valoresField As RetificacaoValoresRequest
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PesoCarga() As System.Nullable(Of Decimal)
            Get
                Return Me.pesoCargaField
            End Get
            Set
                Me.pesoCargaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PesoCargaSpecified() As Boolean
            Get
                Return Me.pesoCargaFieldSpecified
            End Get
            Set
                Me.pesoCargaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Valores() As RetificacaoValoresRequest
            Get
                Return Me.valoresField
            End Get
            Set
                Me.valoresField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Monetary figures of a rectification. The early members are plain Decimal with Specified
    ''' flags, the later ones are Nullable, and Parcelas is an array. Every figure is sent as set:
    ''' nothing here sums, derives or cross-checks them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class RetificacaoValoresRequest
        
        ''' <summary>
        ''' Example: ValorFrete = 1500.50D with ValorFreteSpecified False sends no freight element.
        ''' With the flag True, 1500.50 is written, keeping the trailing zero.
        ''' </summary>
        Private valorFreteField As Decimal
        
        Private valorFreteFieldSpecified As Boolean
        
        Private valorCombustivelField As Decimal
        
        Private valorCombustivelFieldSpecified As Boolean
        
        Private valorPedagioField As Decimal
        
        Private valorPedagioFieldSpecified As Boolean
        
        Private valorDespesasField As Decimal
        
        Private valorDespesasFieldSpecified As Boolean
        
        ''' <summary>
        ''' The tax members (SestSenat, IRRF, INSS, IcmsIssqn) are independent pairs; specifying one
        ''' does not specify the others.
        ''' </summary>
        Private valorImpostoSestSenatField As Decimal
        
        Private valorImpostoSestSenatFieldSpecified As Boolean
        
        Private valorImpostoIRRFField As Decimal
        
        Private valorImpostoIRRFFieldSpecified As Boolean
        
        Private valorImpostoINSSField As Decimal
        
        Private valorImpostoINSSFieldSpecified As Boolean
        
        Private valorImpostoIcmsIssqnField As Decimal
        
        Private valorImpostoIcmsIssqnFieldSpecified As Boolean
        
        ''' <summary>
        ''' A plain Decimal cannot be nil, so the only way to leave this deduction out is to keep
        ''' its flag False. Setting 0 with the flag True sends an explicit 0.
        ''' </summary>
        Private valorDescontoAntecipadoField As Decimal
        
        Private valorDescontoAntecipadoFieldSpecified As Boolean
        
        ''' <summary>
        ''' The four adjustment pairs (fuel, services, maintenance, others) follow the same flag
        ''' rule. They are not added into ValorFrete or any other member.
        ''' </summary>
        Private valorAjusteCombustivelField As Decimal
        
        Private valorAjusteCombustivelFieldSpecified As Boolean
        
        Private valorAjusteServicosField As Decimal
        
        Private valorAjusteServicosFieldSpecified As Boolean
        
        Private valorAjusteManutencaoField As Decimal
        
        Private valorAjusteManutencaoFieldSpecified As Boolean
        
        Private valorAjusteOutrosField As Decimal
        
        Private valorAjusteOutrosFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nullable Boolean: unlike the Decimal members above, it can be sent as nil when its flag
        ''' is True and the value is Nothing.
        ''' </summary>
        Private deduzirImpostosField As System.Nullable(Of Boolean)
        
        Private deduzirImpostosFieldSpecified As Boolean
        
        ''' <summary>
        ''' TarifasBancarias and QuantidadeTarifasBancarias are stored separately; nothing checks
        ''' that a count goes with an amount or multiplies one by the other.
        ''' </summary>
        Private tarifasBancariasField As System.Nullable(Of Decimal)
        
        Private tarifasBancariasFieldSpecified As Boolean
        
        Private quantidadeTarifasBancariasField As System.Nullable(Of Integer)
        
        Private quantidadeTarifasBancariasFieldSpecified As Boolean
        
        ''' <summary>
        ''' Array of parcel requests with no Specified flag; the array is always written, as nil
        ''' when Nothing.
        ''' </summary>
        Private parcelasField() As OperacaoTransporteParcelaRequest
        
        ''' <summary>
        ''' Kept apart from ValorImpostoIcmsIssqn; both are sent when specified, and nothing here
        ''' reconciles them.
        ''' </summary>
        Private valorImpostoISSField As System.Nullable(Of Decimal)
        
        Private valorImpostoISSFieldSpecified As Boolean
        
        Public Property ValorFrete() As Decimal
            Get
                Return Me.valorFreteField
            End Get
            Set
                Me.valorFreteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Must be True for ValorFrete to reach the service. Assigning ValorFrete does not set it
        ''' automatically.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorFreteSpecified() As Boolean
            Get
                Return Me.valorFreteFieldSpecified
            End Get
            Set
                Me.valorFreteFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' ValorCombustivel and ValorPedagio are plain Decimals; with their flags False they stay
        ''' out of the XML even when non-zero.
        ''' </summary>
        Public Property ValorCombustivel() As Decimal
            Get
                Return Me.valorCombustivelField
            End Get
            Set
                Me.valorCombustivelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorCombustivelSpecified() As Boolean
            Get
                Return Me.valorCombustivelFieldSpecified
            End Get
            Set
                Me.valorCombustivelFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorPedagio() As Decimal
            Get
                Return Me.valorPedagioField
            End Get
            Set
                Me.valorPedagioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorPedagioSpecified() As Boolean
            Get
                Return Me.valorPedagioFieldSpecified
            End Get
            Set
                Me.valorPedagioFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorDespesas() As Decimal
            Get
                Return Me.valorDespesasField
            End Get
            Set
                Me.valorDespesasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorDespesasSpecified() As Boolean
            Get
                Return Me.valorDespesasFieldSpecified
            End Get
            Set
                Me.valorDespesasFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Tax amounts are passed through as given; no rate or base is applied here.
        ''' </summary>
        Public Property ValorImpostoSestSenat() As Decimal
            Get
                Return Me.valorImpostoSestSenatField
            End Get
            Set
                Me.valorImpostoSestSenatField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorImpostoSestSenatSpecified() As Boolean
            Get
                Return Me.valorImpostoSestSenatFieldSpecified
            End Get
            Set
                Me.valorImpostoSestSenatFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorImpostoIRRF() As Decimal
            Get
                Return Me.valorImpostoIRRFField
            End Get
            Set
                Me.valorImpostoIRRFField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorImpostoIRRFSpecified() As Boolean
            Get
                Return Me.valorImpostoIRRFFieldSpecified
            End Get
            Set
                Me.valorImpostoIRRFFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorImpostoINSS() As Decimal
            Get
                Return Me.valorImpostoINSSField
            End Get
            Set
                Me.valorImpostoINSSField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorImpostoINSSSpecified() As Boolean
            Get
                Return Me.valorImpostoINSSFieldSpecified
            End Get
            Set
                Me.valorImpostoINSSFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorImpostoIcmsIssqn() As Decimal
            Get
                Return Me.valorImpostoIcmsIssqnField
            End Get
            Set
                Me.valorImpostoIcmsIssqnField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorImpostoIcmsIssqnSpecified() As Boolean
            Get
                Return Me.valorImpostoIcmsIssqnFieldSpecified
            End Get
            Set
                Me.valorImpostoIcmsIssqnFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The discount is sent as a positive or negative Decimal exactly as set, with no sign
        ''' rules.
        ''' </summary>
        Public Property ValorDescontoAntecipado() As Decimal
            Get
                Return Me.valorDescontoAntecipadoField
            End Get
            Set
                Me.valorDescontoAntecipadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorDescontoAntecipadoSpecified() As Boolean
            Get
                Return Me.valorDescontoAntecipadoFieldSpecified
            End Get
            Set
                Me.valorDescontoAntecipadoFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorAjusteCombustivel() As Decimal
            Get
                Return Me.valorAjusteCombustivelField
            End Get
            Set
                Me.valorAjusteCombustivelField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorAjusteCombustivelSpecified() As Boolean
            Get
                Return Me.valorAjusteCombustivelFieldSpecified
            End Get
            Set
                Me.valorAjusteCombustivelFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorAjusteServicos() As Decimal
            Get
                Return Me.valorAjusteServicosField
            End Get
            Set
                Me.valorAjusteServicosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorAjusteServicosSpecified() As Boolean
            Get
                Return Me.valorAjusteServicosFieldSpecified
            End Get
            Set
                Me.valorAjusteServicosFieldSpecified = value
            End Set
        End Property
        
        Public Property ValorAjusteManutencao() As Decimal
            Get
                Return Me.valorAjusteManutencaoField
            End Get
            Set
                Me.valorAjusteManutencaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorAjusteManutencaoSpecified() As Boolean
            Get
                Return Me.valorAjusteManutencaoFieldSpecified
            End Get
            Set
                Me.valorAjusteManutencaoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' ValorAjusteOutros is the last plain Decimal pair; the members after it use Nullable
        ''' types, so they also support nil.
        ''' </summary>
        Public Property ValorAjusteOutros() As Decimal
            Get
                Return Me.valorAjusteOutrosField
            End Get
            Set
                Me.valorAjusteOutrosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorAjusteOutrosSpecified() As Boolean
            Get
                Return Me.valorAjusteOutrosFieldSpecified
            End Get
            Set
                Me.valorAjusteOutrosFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Example: DeduzirImpostos = Nothing with DeduzirImpostosSpecified True sends a nil
        ''' element. With the flag False, no element is sent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DeduzirImpostos() As System.Nullable(Of Boolean)
            Get
                Return Me.deduzirImpostosField
            End Get
            Set
                Me.deduzirImpostosField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DeduzirImpostosSpecified() As Boolean
            Get
                Return Me.deduzirImpostosFieldSpecified
            End Get
            Set
                Me.deduzirImpostosFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TarifasBancarias() As System.Nullable(Of Decimal)
            Get
                Return Me.tarifasBancariasField
            End Get
            Set
                Me.tarifasBancariasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TarifasBancariasSpecified() As Boolean
            Get
                Return Me.tarifasBancariasFieldSpecified
            End Get
            Set
                Me.tarifasBancariasFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nullable Integer count. A negative number is not rejected here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeTarifasBancarias() As System.Nullable(Of Integer)
            Get
                Return Me.quantidadeTarifasBancariasField
            End Get
            Set
                Me.quantidadeTarifasBancariasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeTarifasBancariasSpecified() As Boolean
            Get
                Return Me.quantidadeTarifasBancariasFieldSpecified
            End Get
            Set
                Me.quantidadeTarifasBancariasFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing is sent as a nil wrapper and an empty array as an empty wrapper. Each parcel is
        ''' written as a child element whose own members follow their Specified flags.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property Parcelas() As OperacaoTransporteParcelaRequest()
            Get
                Return Me.parcelasField
            End Get
            Set
                Me.parcelasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorImpostoISS() As System.Nullable(Of Decimal)
            Get
                Return Me.valorImpostoISSField
            End Get
            Set
                Me.valorImpostoISSField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Last flag of the class. Like the others, it is not set by assigning ValorImpostoISS, so
        ''' both must be set for the ISS amount to be sent.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorImpostoISSSpecified() As Boolean
            Get
                Return Me.valorImpostoISSFieldSpecified
            End Get
            Set
                Me.valorImpostoISSFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
