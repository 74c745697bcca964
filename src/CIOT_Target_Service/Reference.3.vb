' Holds the XML message classes for a route-listing and vale-pedágio web service. The request
' classes carry a paged route query, or the parameters for purchase update, cancellation and
' confirmation. The response classes carry an ErroResponse, a message, and any returned ids,
' amounts or paged route items. Each class is a set of private fields behind pass-through
' properties with no validation, read and written by XmlSerializer in the service's XML namespace.
' Every value-type element has a Boolean companion property, hidden from XML, that decides whether
' the element is written and records whether it was present when read, so callers must set the
' value and its flag together.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class ResultadoPaginadoListarRotasClienteResponse
        
        ''' <summary>
        ''' Paged route-listing result: the route items plus four page counters, copied exactly as
        ''' received. Erro is nil-able, so a Nothing error is written as an element marked xsi:nil
        ''' rather than left out, and an incoming nil element reads back as Nothing.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' XmlArray with IsNullable means a Nothing array becomes a nil wrapper element, while a
        ''' zero-length array becomes a wrapper with no children; code that tests for "no routes"
        ''' should handle both Nothing and a zero-length array.
        ''' </summary>
        Private itensField() As ListarRotasClienteResponse
        
        ''' <summary>
        ''' A plain Integer cannot be Nothing, so when the element is absent this stays 0 and only
        ''' NumeroPaginaSpecified tells a real page 0 apart from a missing one.
        ''' </summary>
        Private numeroPaginaField As Integer
        
        'OBSERVAÇÃO: O uso do campo numeroPaginaFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private numeroPaginaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nothing compares this with Itens.Length, nor checks the counters against each other; a
        ''' response claiming 45 total items, 20 per page and 5 pages is kept unchanged.
        ''' </summary>
        Private quantidadeItensPorPaginaField As Integer
        
        'OBSERVAÇÃO: O uso do campo quantidadeItensPorPaginaFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private quantidadeItensPorPaginaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Same presence rule as the other counters: an absent element leaves 0 here and False in
        ''' the matching Specified flag.
        ''' </summary>
        Private quantidadeTotalItensField As Integer
        
        'OBSERVAÇÃO: O uso do campo quantidadeTotalItensFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private quantidadeTotalItensFieldSpecified As Boolean
        
        ''' <summary>
        ''' Kept as received from the server and not derived from QuantidadeTotalItens and
        ''' QuantidadeItensPorPagina; any page-count arithmetic is left to callers.
        ''' </summary>
        Private quantidadeTotalPaginasField As Integer
        
        'OBSERVAÇÃO: O uso do campo quantidadeTotalPaginasFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private quantidadeTotalPaginasFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                ' Returns the stored reference itself, so a caller that changes the returned
                ' ErroResponse changes this response too.
                Return Me.erroField
            End Get
            Set
                ' Assigning Nothing here still produces an Erro element on serialization, marked
                ' nil, because of the IsNullable setting above.
                Me.erroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property Itens() As ListarRotasClienteResponse()
            Get
                ' Hands back the stored array rather than a copy, so changing an element through
                ' the result changes this response's contents.
                Return Me.itensField
            End Get
            Set
                Me.itensField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NumeroPagina() As Integer
            Get
                ' Read this only together with NumeroPaginaSpecified, because a 0 here may simply
                ' mean the element was absent.
                Return Me.numeroPaginaField
            End Get
            Set
                ' Setting the page number alone does not make it appear in written XML;
                ' NumeroPaginaSpecified must also be True.
                Me.numeroPaginaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property NumeroPaginaSpecified() As Boolean
            Get
                ' XmlIgnore keeps this flag out of the XML itself. XmlSerializer finds it by its
                ' name and treats it as the presence switch for NumeroPagina: it sets the flag
                ' when the element is read and checks it before writing.
                Return Me.numeroPaginaFieldSpecified
            End Get
            Set
                Me.numeroPaginaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property QuantidadeItensPorPagina() As Integer
            Get
                ' Page size as reported; an absent element reads back as 0, which is only
                ' meaningful when QuantidadeItensPorPaginaSpecified is True.
                Return Me.quantidadeItensPorPaginaField
            End Get
            Set
                Me.quantidadeItensPorPaginaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeItensPorPaginaSpecified() As Boolean
            Get
                ' True only if the page-size element was present in the parsed XML, or if a caller
                ' set it before serializing this object again.
                Return Me.quantidadeItensPorPaginaFieldSpecified
            End Get
            Set
                Me.quantidadeItensPorPaginaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property QuantidadeTotalItens() As Integer
            Get
                ' Total item count across all pages, not the length of Itens for this page; the
                ' two are never reconciled here.
                Return Me.quantidadeTotalItensField
            End Get
            Set
                Me.quantidadeTotalItensField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeTotalItensSpecified() As Boolean
            Get
                ' False after reading means the server sent no total, and QuantidadeTotalItens
                ' then holds its default of 0.
                Return Me.quantidadeTotalItensFieldSpecified
            End Get
            Set
                Me.quantidadeTotalItensFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property QuantidadeTotalPaginas() As Integer
            Get
                ' A value of 0 with QuantidadeTotalPaginasSpecified False means "not sent", not
                ' "no pages".
                Return Me.quantidadeTotalPaginasField
            End Get
            Set
                Me.quantidadeTotalPaginasField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeTotalPaginasSpecified() As Boolean
            Get
                ' Controls both whether QuantidadeTotalPaginas is written and whether its value
                ' was present on read, like the other companion flags in this class.
                Return Me.quantidadeTotalPaginasFieldSpecified
            End Get
            Set
                Me.quantidadeTotalPaginasFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class ListarRotaClienteRequest
        
        ''' <summary>
        ''' Route query filters and paging, all Nullable(Of Integer) with nil allowed. Each element
        ''' therefore has three wire states: omitted when its Specified flag is False, xsi:nil when
        ''' the flag is True and the value is Nothing, and a number otherwise.
        ''' </summary>
        Private codigoIBGEOrigemField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo codigoIBGEOrigemFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private codigoIBGEOrigemFieldSpecified As Boolean
        
        ''' <summary>
        ''' For example, CodigoIBGEDestino = 1234567 with CodigoIBGEDestinoSpecified left False
        ''' sends no destination element at all, and the value is silently ignored.
        ''' </summary>
        Private codigoIBGEDestinoField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo codigoIBGEDestinoFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private codigoIBGEDestinoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Whether a missing or nil page number falls back to a server default is not decided here;
        ''' this class only relays what the caller sets.
        ''' </summary>
        Private numeroPaginaField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo numeroPaginaFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private numeroPaginaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Same three-state rule as the other fields: leave the flag False to omit the element, or
        ''' set it True with Nothing to send an explicit nil.
        ''' </summary>
        Private quantidadeItensPorPaginaField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo quantidadeItensPorPaginaFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private quantidadeItensPorPaginaFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoIBGEOrigem() As System.Nullable(Of Integer)
            Get
                ' Returns Nothing when no origin was set or when a nil element was read;
                ' CodigoIBGEOrigemSpecified tells those two cases apart.
                Return Me.codigoIBGEOrigemField
            End Get
            Set
                ' Assigning a value does not set CodigoIBGEOrigemSpecified, so the origin filter
                ' is not sent until that flag is also set to True.
                Me.codigoIBGEOrigemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoIBGEOrigemSpecified() As Boolean
            Get
                ' Hidden from the XML by XmlIgnore; XmlSerializer pairs it with CodigoIBGEOrigem
                ' by its name suffix.
                Return Me.codigoIBGEOrigemFieldSpecified
            End Get
            Set
                Me.codigoIBGEOrigemFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoIBGEDestino() As System.Nullable(Of Integer)
            Get
                ' As with the origin, Nothing here covers both "never set" and "received as nil".
                Return Me.codigoIBGEDestinoField
            End Get
            Set
                Me.codigoIBGEDestinoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoIBGEDestinoSpecified() As Boolean
            Get
                ' Must be True for any destination filter, including an explicit nil, to reach the
                ' request body.
                Return Me.codigoIBGEDestinoFieldSpecified
            End Get
            Set
                Me.codigoIBGEDestinoFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroPagina() As System.Nullable(Of Integer)
            Get
                ' Nullable page number; with the flag True and the value Nothing, the request
                ' carries an explicit nil page element.
                Return Me.numeroPaginaField
            End Get
            Set
                Me.numeroPaginaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property NumeroPaginaSpecified() As Boolean
            Get
                ' Leaving this False omits the page element entirely, which is a different message
                ' from sending nil.
                Return Me.numeroPaginaFieldSpecified
            End Get
            Set
                Me.numeroPaginaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property QuantidadeItensPorPagina() As System.Nullable(Of Integer)
            Get
                ' Page size requested; nothing here enforces a positive value, so 0 or a negative
                ' number is sent as given.
                Return Me.quantidadeItensPorPaginaField
            End Get
            Set
                Me.quantidadeItensPorPaginaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeItensPorPaginaSpecified() As Boolean
            Get
                ' Presence switch for QuantidadeItensPorPagina, following the same naming
                ' convention that XmlSerializer uses throughout this document.
                Return Me.quantidadeItensPorPaginaFieldSpecified
            End Get
            Set
                Me.quantidadeItensPorPaginaFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class CancelaCompraValePedagioResponse
        
        ''' <summary>
        ''' Cancellation outcome: an error object and a message, both nil-able. No member here marks
        ''' success, so callers must inspect Erro and Mensagem themselves.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' With IsNullable, a Nothing message is written as a nil element while an empty string is
        ''' written as an empty element, and the two read back differently.
        ''' </summary>
        Private mensagemField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                ' Returns the same ErroResponse instance held by this object; nothing is copied.
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Mensagem() As String
            Get
                ' Nothing here means the element was missing or marked nil, while "" means it was
                ' present but empty.
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class CancelaCompraValePedagioRequest
        
        ''' <summary>
        ''' Id of the purchase to cancel, held as a plain Integer; e.g. IdCompraValePedagio = 987
        ''' with IdCompraValePedagioSpecified left False sends a request with no id element.
        ''' </summary>
        Private idCompraValePedagioField As Integer
        
        'OBSERVAÇÃO: O uso do campo idCompraValePedagioFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idCompraValePedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nullable(Of Boolean) has three states: omitted (flag False), nil (flag True, value
        ''' Nothing), or true/false.
        ''' </summary>
        Private viaFacilField As System.Nullable(Of Boolean)
        
        'OBSERVAÇÃO: O uso do campo viaFacilFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private viaFacilFieldSpecified As Boolean
        
        '''<remarks/>
        Public Property IdCompraValePedagio() As Integer
            Get
                ' Defaults to 0 until set; 0 is sent as a real value whenever
                ' IdCompraValePedagioSpecified is True.
                Return Me.idCompraValePedagioField
            End Get
            Set
                Me.idCompraValePedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCompraValePedagioSpecified() As Boolean
            Get
                ' Must be set True alongside IdCompraValePedagio, or serialization drops the id.
                Return Me.idCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ViaFacil() As System.Nullable(Of Boolean)
            Get
                ' Nothing may mean either never set or an explicit nil, depending on
                ' ViaFacilSpecified.
                Return Me.viaFacilField
            End Get
            Set
                Me.viaFacilField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ViaFacilSpecified() As Boolean
            Get
                ' Decides whether ViaFacil appears at all in the XML; XmlIgnore keeps the flag out
                ' of the message itself.
                Return Me.viaFacilFieldSpecified
            End Get
            Set
                Me.viaFacilFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class ConfirmarPedagioResponse
        
        ''' <summary>
        ''' Confirmation outcome with the same members as CancelaCompraValePedagioResponse, but it
        ''' is a separate type, so instances of the two cannot be used in place of each other.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Nil-able like the other Mensagem fields: a Nothing message is sent as a nil element, not
        ''' omitted.
        ''' </summary>
        Private mensagemField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Mensagem() As String
            Get
                ' Returned exactly as received; no trimming or decoding is applied.
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class ConfirmacaoPedagioRequest
        
        ''' <summary>
        ''' The only field of this request; if its Specified flag stays False, the serialized
        ''' request has no child elements at all.
        ''' </summary>
        Private idCompraValePedagioViaFacilField As Integer
        
        'OBSERVAÇÃO: O uso do campo idCompraValePedagioViaFacilFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idCompraValePedagioViaFacilFieldSpecified As Boolean
        
        '''<remarks/>
        Public Property IdCompraValePedagioViaFacil() As Integer
            Get
                ' Holds 0 until assigned, and 0 is indistinguishable from an unset id except
                ' through IdCompraValePedagioViaFacilSpecified.
                Return Me.idCompraValePedagioViaFacilField
            End Get
            Set
                Me.idCompraValePedagioViaFacilField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCompraValePedagioViaFacilSpecified() As Boolean
            Get
                ' Set this True whenever the id is assigned, otherwise the id is not sent.
                Return Me.idCompraValePedagioViaFacilFieldSpecified
            End Get
            Set
                Me.idCompraValePedagioViaFacilFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class AtualizaCompraValePedagioResponse
        
        ''' <summary>
        ''' Update outcome: error, message and the purchase id. When the id element is absent on
        ''' read, IdCompraValePedagio stays 0 and its flag stays False.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Nothing for a missing or nil message and "" for an empty one; callers comparing text
        ''' should allow for Nothing.
        ''' </summary>
        Private mensagemField As String
        
        ''' <summary>
        ''' Check IdCompraValePedagioSpecified before trusting this id, since 0 is also the value
        ''' left when the server omitted it.
        ''' </summary>
        Private idCompraValePedagioField As Integer
        
        'OBSERVAÇÃO: O uso do campo idCompraValePedagioFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idCompraValePedagioFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdCompraValePedagio() As Integer
            Get
                ' Plain read of the stored id; nothing here checks it against the id sent in the
                ' matching request.
                Return Me.idCompraValePedagioField
            End Get
            Set
                Me.idCompraValePedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCompraValePedagioSpecified() As Boolean
            Get
                ' Reports whether the id element was present in the received XML.
                Return Me.idCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idCompraValePedagioFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class AtualizaCompraValePedagioRequest
        
        ''' <summary>
        ''' Update parameters for a purchase, mixing plain Integers with nil-able Integers, Dates,
        ''' Decimal, Boolean and strings. The plain Integer members can never be nil: they are
        ''' either omitted (flag False) or sent as a number.
        ''' </summary>
        Private idModoCompraValePedagioField As Integer
        
        'OBSERVAÇÃO: O uso do campo idModoCompraValePedagioFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idModoCompraValePedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nil-able, so IdRotaModelo can be sent as an explicit nil by setting
        ''' IdRotaModeloSpecified True and leaving the value Nothing.
        ''' </summary>
        Private idRotaModeloField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo idRotaModeloFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idRotaModeloFieldSpecified As Boolean
        
        ''' <summary>
        ''' Plain Integer with no nil state; for example, leaving CodigoCategoriaVeiculoSpecified
        ''' False omits it even after CodigoCategoriaVeiculo = 4.
        ''' </summary>
        Private codigoCategoriaVeiculoField As Integer
        
        'OBSERVAÇÃO: O uso do campo codigoCategoriaVeiculoFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private codigoCategoriaVeiculoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Origin municipality code, following the same three-state omitted, nil or number rule as
        ''' the route query's IBGE fields.
        ''' </summary>
        Private municipioOrigemCodigoIBGEField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo municipioOrigemCodigoIBGEFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private municipioOrigemCodigoIBGEFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nothing compares this with the origin code, so an equal origin and destination is sent
        ''' as given.
        ''' </summary>
        Private municipioDestinoCodigoIBGEField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo municipioDestinoCodigoIBGEFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private municipioDestinoCodigoIBGEFieldSpecified As Boolean
        
        ''' <summary>
        ''' String members have no Specified flag, and IsNullable means a Nothing string is still
        ''' written as a nil element; each of these strings therefore always produces an element.
        ''' </summary>
        Private placaField As String
        
        ''' <summary>
        ''' Sent as text exactly as set; no length or digit check happens here.
        ''' </summary>
        Private numeroCartaoField As String
        
        ''' <summary>
        ''' Same rule as the other strings: Nothing becomes a nil element, and "" becomes an empty
        ''' element.
        ''' </summary>
        Private motoristaNomeField As String
        
        ''' <summary>
        ''' Held as text, so any leading zeros or punctuation are sent exactly as set; no format
        ''' check is made.
        ''' </summary>
        Private motoristaCPFField As String
        
        ''' <summary>
        ''' Free text with no validation; an empty string and Nothing produce different XML.
        ''' </summary>
        Private motoristaRNTRCField As String
        
        ''' <summary>
        ''' Always present in the output, either with a value or marked nil, because strings here
        ''' have no Specified companion.
        ''' </summary>
        Private idIntegradorField As String
        
        ''' <summary>
        ''' Nil-able Integer; set CodigoCentroDeCustoSpecified True to send either a value or an
        ''' explicit nil.
        ''' </summary>
        Private codigoCentroDeCustoField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo codigoCentroDeCustoFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private codigoCentroDeCustoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Like the other strings, this never disappears from the XML; at minimum it is sent as a
        ''' nil element.
        ''' </summary>
        Private numeroDocumentoEmbarqueField As String
        
        ''' <summary>
        ''' Text field with no Specified flag: Nothing is written as nil, never omitted.
        ''' </summary>
        Private itemFinanceiroField As String
        
        ''' <summary>
        ''' Written as an xs:dateTime value including its time part; a date-only intent still
        ''' carries a time component.
        ''' </summary>
        Private inicioVigenciaField As System.Nullable(Of Date)
        
        'OBSERVAÇÃO: O uso do campo inicioVigenciaFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private inicioVigenciaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nothing checks that FimVigencia falls after InicioVigencia; both are sent independently.
        ''' </summary>
        Private fimVigenciaField As System.Nullable(Of Date)
        
        'OBSERVAÇÃO: O uso do campo fimVigenciaFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private fimVigenciaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Decimal keeps amounts exact, e.g. 12.35 stays 12.35 rather than a binary approximation,
        ''' and XmlSerializer writes it as a plain decimal number.
        ''' </summary>
        Private valorPrevioCalculadoField As System.Nullable(Of Decimal)
        
        'OBSERVAÇÃO: O uso do campo valorPrevioCalculadoFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private valorPrevioCalculadoFieldSpecified As Boolean
        
        ''' <summary>
        ''' Three-state flag on the wire: omitted, nil, or true/false, chosen by
        ''' CompraSimplesSpecified together with the value.
        ''' </summary>
        Private compraSimplesField As System.Nullable(Of Boolean)
        
        'OBSERVAÇÃO: O uso do campo compraSimplesFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private compraSimplesFieldSpecified As Boolean
        
        ''' <summary>
        ''' Plain Integer; 0 here is sent as a real id whenever IdCompraValePedagioSpecified is
        ''' True.
        ''' </summary>
        Private idCompraValePedagioField As Integer
        
        'OBSERVAÇÃO: O uso do campo idCompraValePedagioFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idCompraValePedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' Nil-able, so this can be cleared explicitly by sending nil, which differs from omitting
        ''' it.
        ''' </summary>
        Private idOperacaoTransporteField As System.Nullable(Of Integer)
        
        'OBSERVAÇÃO: O uso do campo idOperacaoTransporteFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idOperacaoTransporteFieldSpecified As Boolean
        
        '''<remarks/>
        Public Property IdModoCompraValePedagio() As Integer
            Get
                ' Defaults to 0; check or set IdModoCompraValePedagioSpecified together with this
                ' value.
                Return Me.idModoCompraValePedagioField
            End Get
            Set
                Me.idModoCompraValePedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdModoCompraValePedagioSpecified() As Boolean
            Get
                ' Without this set True, the mode element is left out of the request.
                Return Me.idModoCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idModoCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdRotaModelo() As System.Nullable(Of Integer)
            Get
                ' Returns Nothing for both "not set" and "nil"; IdRotaModeloSpecified separates
                ' the two.
                Return Me.idRotaModeloField
            End Get
            Set
                Me.idRotaModeloField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdRotaModeloSpecified() As Boolean
            Get
                Return Me.idRotaModeloFieldSpecified
            End Get
            Set
                Me.idRotaModeloFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodigoCategoriaVeiculo() As Integer
            Get
                ' A plain read; nothing limits which category codes are accepted.
                Return Me.codigoCategoriaVeiculoField
            End Get
            Set
                Me.codigoCategoriaVeiculoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoCategoriaVeiculoSpecified() As Boolean
            Get
                Return Me.codigoCategoriaVeiculoFieldSpecified
            End Get
            Set
                Me.codigoCategoriaVeiculoFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioOrigemCodigoIBGE() As System.Nullable(Of Integer)
            Get
                ' Nothing is possible here, and it is sent as nil when
                ' MunicipioOrigemCodigoIBGESpecified is True.
                Return Me.municipioOrigemCodigoIBGEField
            End Get
            Set
                Me.municipioOrigemCodigoIBGEField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MunicipioOrigemCodigoIBGESpecified() As Boolean
            Get
                Return Me.municipioOrigemCodigoIBGEFieldSpecified
            End Get
            Set
                Me.municipioOrigemCodigoIBGEFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioDestinoCodigoIBGE() As System.Nullable(Of Integer)
            Get
                Return Me.municipioDestinoCodigoIBGEField
            End Get
            Set
                Me.municipioDestinoCodigoIBGEField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MunicipioDestinoCodigoIBGESpecified() As Boolean
            Get
                Return Me.municipioDestinoCodigoIBGEFieldSpecified
            End Get
            Set
                Me.municipioDestinoCodigoIBGEFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Placa() As String
            Get
                ' Returned unmodified; no normalisation such as case or spacing is applied to the
                ' plate text.
                Return Me.placaField
            End Get
            Set
                Me.placaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroCartao() As String
            Get
                Return Me.numeroCartaoField
            End Get
            Set
                Me.numeroCartaoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MotoristaNome() As String
            Get
                Return Me.motoristaNomeField
            End Get
            Set
                Me.motoristaNomeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MotoristaCPF() As String
            Get
                Return Me.motoristaCPFField
            End Get
            Set
                Me.motoristaCPFField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MotoristaRNTRC() As String
            Get
                Return Me.motoristaRNTRCField
            End Get
            Set
                Me.motoristaRNTRCField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdIntegrador() As String
            Get
                Return Me.idIntegradorField
            End Get
            Set
                Me.idIntegradorField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CodigoCentroDeCusto() As System.Nullable(Of Integer)
            Get
                ' Nothing together with CodigoCentroDeCustoSpecified True means the request
                ' carries an explicit nil cost centre.
                Return Me.codigoCentroDeCustoField
            End Get
            Set
                Me.codigoCentroDeCustoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoCentroDeCustoSpecified() As Boolean
            Get
                Return Me.codigoCentroDeCustoFieldSpecified
            End Get
            Set
                Me.codigoCentroDeCustoFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroDocumentoEmbarque() As String
            Get
                Return Me.numeroDocumentoEmbarqueField
            End Get
            Set
                Me.numeroDocumentoEmbarqueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ItemFinanceiro() As String
            Get
                Return Me.itemFinanceiroField
            End Get
            Set
                Me.itemFinanceiroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property InicioVigencia() As System.Nullable(Of Date)
            Get
                ' Nothing means no start date, and its wire form depends on
                ' InicioVigenciaSpecified.
                Return Me.inicioVigenciaField
            End Get
            Set
                Me.inicioVigenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property InicioVigenciaSpecified() As Boolean
            Get
                Return Me.inicioVigenciaFieldSpecified
            End Get
            Set
                Me.inicioVigenciaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FimVigencia() As System.Nullable(Of Date)
            Get
                Return Me.fimVigenciaField
            End Get
            Set
                Me.fimVigenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property FimVigenciaSpecified() As Boolean
            Get
                Return Me.fimVigenciaFieldSpecified
            End Get
            Set
                Me.fimVigenciaFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorPrevioCalculado() As System.Nullable(Of Decimal)
            Get
                ' Returns Nothing when no estimate was set or a nil element was read.
                Return Me.valorPrevioCalculadoField
            End Get
            Set
                Me.valorPrevioCalculadoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorPrevioCalculadoSpecified() As Boolean
            Get
                Return Me.valorPrevioCalculadoFieldSpecified
            End Get
            Set
                Me.valorPrevioCalculadoFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CompraSimples() As System.Nullable(Of Boolean)
            Get
                ' Nothing, True or False; only with CompraSimplesSpecified True does any of these
                ' reach the XML.
                Return Me.compraSimplesField
            End Get
            Set
                Me.compraSimplesField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CompraSimplesSpecified() As Boolean
            Get
                Return Me.compraSimplesFieldSpecified
            End Get
            Set
                Me.compraSimplesFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdCompraValePedagio() As Integer
            Get
                ' The id of the purchase being updated; leaving the flag False sends none.
                Return Me.idCompraValePedagioField
            End Get
            Set
                Me.idCompraValePedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCompraValePedagioSpecified() As Boolean
            Get
                Return Me.idCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdOperacaoTransporte() As System.Nullable(Of Integer)
            Get
                ' Nil-able operation id, which follows the same presence rules as the other
                ' Nullable members.
                Return Me.idOperacaoTransporteField
            End Get
            Set
                Me.idOperacaoTransporteField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdOperacaoTransporteSpecified() As Boolean
            Get
                ' Presence switch for IdOperacaoTransporte; XmlIgnore keeps it out of the message.
                Return Me.idOperacaoTransporteFieldSpecified
            End Get
            Set
                Me.idOperacaoTransporteFieldSpecified = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Partial Public Class CompraValePedagioResponse
        
        ''' <summary>
        ''' Purchase result: error, message, purchase id, purchase amount and a registration code.
        ''' Each value-type result defaults to 0 when its element is absent, with its Specified flag
        ''' left False.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' May be Nothing even when the other fields are filled; no member ties the message to
        ''' success or failure.
        ''' </summary>
        Private mensagemField As String
        
        ''' <summary>
        ''' Only meaningful when IdCompraValePedagioSpecified is True, since an absent id also
        ''' leaves 0.
        ''' </summary>
        Private idCompraValePedagioField As Integer
        
        'OBSERVAÇÃO: O uso do campo idCompraValePedagioFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private idCompraValePedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' A ValorCompra of 0 with ValorCompraSpecified False means no amount was sent, not a free
        ''' purchase.
        ''' </summary>
        Private valorCompraField As Decimal
        
        'OBSERVAÇÃO: O uso do campo valorCompraFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private valorCompraFieldSpecified As Boolean
        
        ''' <summary>
        ''' Held as a Long, so codes beyond the Integer range (above 2147483647) still fit without
        ''' overflow.
        ''' </summary>
        Private codigoRegistroValePedagioField As Long
        
        'OBSERVAÇÃO: O uso do campo codigoRegistroValePedagioFieldSpecified pode ser movido, copiado ou removido durante um processo de Limpeza/Atualização.
        Private codigoRegistroValePedagioFieldSpecified As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                ' Same nil handling as every Erro member in this namespace: an incoming nil reads
                ' back as Nothing.
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdCompraValePedagio() As Integer
            Get
                ' Read together with IdCompraValePedagioSpecified before using the id in a later
                ' cancel or update request.
                Return Me.idCompraValePedagioField
            End Get
            Set
                Me.idCompraValePedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCompraValePedagioSpecified() As Boolean
            Get
                Return Me.idCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValorCompra() As Decimal
            Get
                ' Decimal amount as received; nothing here rounds or checks the sign.
                Return Me.valorCompraField
            End Get
            Set
                Me.valorCompraField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorCompraSpecified() As Boolean
            Get
                ' True only if the amount element was present in the received XML.
                Return Me.valorCompraFieldSpecified
            End Get
            Set
                Me.valorCompraFieldSpecified = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodigoRegistroValePedagio() As Long
            Get
                ' Defaults to 0 when absent; CodigoRegistroValePedagioSpecified is the only way to
                ' tell that apart from a real 0.
                Return Me.codigoRegistroValePedagioField
            End Get
            Set
                Me.codigoRegistroValePedagioField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CodigoRegistroValePedagioSpecified() As Boolean
            Get
                ' Presence flag for the registration code; XmlIgnore hides it from the XML, while
                ' XmlSerializer still uses it as the code's presence switch.
                Return Me.codigoRegistroValePedagioFieldSpecified
            End Get
            Set
                Me.codigoRegistroValePedagioFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
