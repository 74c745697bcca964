' XmlSerializer maps these plain property-bag classes to and from XML elements in one shared
' service namespace. Each public property becomes a child element named exactly after the
' property. Request objects are filled by the caller and written out. Response objects are filled
' by the serializer from a reply, and the only state is each instance's private backing fields.
' Every value-typed property has a companion Boolean flag ending in Specified, which decides
' whether its element is written and records whether it was read. Responses nest:
' DetalhesQuitacaoResponse holds an array of InformacoesParcelasResponse and one
' DadosQuitacaoFreteResponse, which in turn holds an array of
' DadosQuitacaoFreteDocumentosResponse.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    ''' <summary>
    ''' The same attribute set is repeated on each class. XmlType ties the type to the service's XML
    ''' namespace, Serializable allows runtime serialization of instances, DebuggerStepThrough makes
    ''' the debugger step over these accessors, and DesignerCategory keeps designers from opening
    ''' the class as a component. No class declares a constructor, so each keeps the public
    ''' parameterless one that XmlSerializer needs to build instances while reading. Adding only a
    ''' parameterized constructor would break deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ParcelaAdicionalResponse
        
        ''' <summary>
        ''' Backing field for Erro. Reading a reply leaves it Nothing when the element is absent or
        ''' marked nil, so callers must test for Nothing before using it.
        ''' </summary>
        Private erroField As ErroResponse
        
        Private mensagemField As String
        
        ''' <summary>
        ''' As an Integer this defaults to 0, so 0 alone cannot tell a real id from one the reply
        ''' never carried; the flag field below is what separates the two.
        ''' </summary>
        Private idOperacaoTransporteParcelaField As Integer
        
        ''' <summary>
        ''' Paired with the field above through the property named
        ''' IdOperacaoTransporteParcelaSpecified. The serializer sets it True when the element is
        ''' read and writes the element only while it is True.
        ''' </summary>
        Private idOperacaoTransporteParcelaFieldSpecified As Boolean
        
        ''' <summary>
        ''' IsNullable True makes the serializer write Nothing as an element carrying xsi:nil rather
        ''' than dropping it, so the element is always present on output. On input, an absent
        ''' element and a nil one both end as Nothing.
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Read this only after checking IdOperacaoTransporteParcelaSpecified. For example, a reply
        ''' without the element leaves 0 with the flag False, while a reply carrying 0 gives 0 with
        ''' the flag True.
        ''' </summary>
        Public Property IdOperacaoTransporteParcela() As Integer
            Get
                Return Me.idOperacaoTransporteParcelaField
            End Get
            Set
                Me.idOperacaoTransporteParcelaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. XmlSerializer finds it only by the
        ''' pattern of the property name plus Specified, with a Boolean type. Renaming either
        ''' property without the other silently breaks the pairing: the element is then always
        ''' written and the flag is never set.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdOperacaoTransporteParcelaSpecified() As Boolean
            Get
                Return Me.idOperacaoTransporteParcelaFieldSpecified
            End Get
            Set
                Me.idOperacaoTransporteParcelaFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' In this outgoing request, a value-typed field reaches the wire only when its Specified flag
    ''' is True, and nothing here sets the flags automatically. For example, setting Valor to 150.75
    ''' but leaving ValorSpecified False sends no Valor element at all; setting both sends 150.75.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ParcelaAdicionalRequest
        
        Private idOperacaoTransporteField As Integer
        
        Private idOperacaoTransporteFieldSpecified As Boolean
        
        ''' <summary>
        ''' String members have no flag. Nothing is sent as a nil element and an empty string as an
        ''' empty element, so the two reach the receiver differently.
        ''' </summary>
        Private numeroCartaoField As String
        
        Private valorField As Decimal
        
        Private valorFieldSpecified As Boolean
        
        ''' <summary>
        ''' Date defaults to its minimum value, the first day of year 1. Setting
        ''' DataVencimentoSpecified without assigning a date therefore sends that minimum date
        ''' rather than omitting the element.
        ''' </summary>
        Private dataVencimentoField As Date
        
        Private dataVencimentoFieldSpecified As Boolean
        
        Private descricaoField As String
        
        ''' <summary>
        ''' A Boolean needs its flag to express three outcomes: flag False omits the element, flag
        ''' True with False sends false, and flag True with True sends true.
        ''' </summary>
        Private automaticaField As Boolean
        
        Private automaticaFieldSpecified As Boolean
        
        Private observacaoField As String
        
        ''' <summary>
        ''' IdOperacaoTransporte is the only identifier in this request, and it is sent only while
        ''' IdOperacaoTransporteSpecified is True.
        ''' </summary>
        Public Property IdOperacaoTransporte() As Integer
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroCartao() As String
            Get
                Return Me.numeroCartaoField
            End Get
            Set
                Me.numeroCartaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Decimal values are written in the invariant format, so 1234.5 goes out with a dot
        ''' separator whatever the current thread culture uses. ValorSpecified must still be True
        ''' for the value to be sent.
        ''' </summary>
        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorSpecified() As Boolean
            Get
                Return Me.valorFieldSpecified
            End Get
            Set
                Me.valorFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The Kind of the assigned Date decides how the time zone appears in the written value. A
        ''' local, a UTC and an unspecified Date of the same clock time are therefore not serialized
        ''' alike, and the value is written only with DataVencimentoSpecified True.
        ''' </summary>
        Public Property DataVencimento() As Date
            Get
                Return Me.dataVencimentoField
            End Get
            Set
                Me.dataVencimentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataVencimentoSpecified() As Boolean
            Get
                Return Me.dataVencimentoFieldSpecified
            End Get
            Set
                Me.dataVencimentoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Setting Automatica does not touch AutomaticaSpecified. That flag must be set separately,
        ''' or the chosen value, True included, never reaches the wire.
        ''' </summary>
        Public Property Automatica() As Boolean
            Get
                Return Me.automaticaField
            End Get
            Set
                Me.automaticaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AutomaticaSpecified() As Boolean
            Get
                Return Me.automaticaFieldSpecified
            End Get
            Set
                Me.automaticaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Observacao() As String
            Get
                Return Me.observacaoField
            End Get
            Set
                Me.observacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This response has the same Erro and Mensagem layout as ParcelaAdicionalResponse plus one
    ''' flagged Boolean. An instance is only as complete as the XML read into it, since nothing here
    ''' fills in defaults.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class PagamentoParcelaIndividualResponse
        
        Private erroField As ErroResponse
        
        Private mensagemField As String
        
        Private agendadoAutomaticamenteField As Boolean
        
        Private agendadoAutomaticamenteFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Mensagem() As String
            Get
                Return Me.mensagemField
            End Get
            Set
                Me.mensagemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False here is ambiguous on its own. AgendadoAutomaticamenteSpecified False means the
        ''' reply had no such element, while True means the false came from the reply.
        ''' </summary>
        Public Property AgendadoAutomaticamente() As Boolean
            Get
                Return Me.agendadoAutomaticamenteField
            End Get
            Set
                Me.agendadoAutomaticamenteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property AgendadoAutomaticamenteSpecified() As Boolean
            Get
                Return Me.agendadoAutomaticamenteFieldSpecified
            End Get
            Set
                Me.agendadoAutomaticamenteFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This request carries a single flagged Integer. Its property names start in lower case, and
    ''' because the element name is taken from the property name, the XML element is written in
    ''' lower case too.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class PagamentoParcelaRequest
        
        Private idOperacaoTransporteParcelaField As Integer
        
        Private idOperacaoTransporteParcelaFieldSpecified As Boolean
        
        ''' <summary>
        ''' XML names are case-sensitive, so capitalizing this property would change the element
        ''' sent from idOperacaoTransporteParcela to IdOperacaoTransporteParcela. Keeping the wire
        ''' form after such a rename takes an XmlElement attribute that carries the old name.
        ''' </summary>
        Public Property idOperacaoTransporteParcela() As Integer
            Get
                Return Me.idOperacaoTransporteParcelaField
            End Get
            Set
                Me.idOperacaoTransporteParcelaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The flag follows the same lower-case start and matches the property name plus Specified
        ''' exactly. Unless it is True, the request carries no id element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property idOperacaoTransporteParcelaSpecified() As Boolean
            Get
                Return Me.idOperacaoTransporteParcelaFieldSpecified
            End Get
            Set
                Me.idOperacaoTransporteParcelaFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Each flag in this response reflects only whether its element appeared in the reply, not
    ''' whether the value is meaningful. The members are independent: nothing here ties NumeroCIOT,
    ''' the flags or the id array to one another.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class DeclaracaoOperacaoTransporteResponse
        
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' An id of 0 with IdOperacaoTransporteSpecified False means the reply carried no id
        ''' element.
        ''' </summary>
        Private idOperacaoTransporteField As Integer
        
        Private idOperacaoTransporteFieldSpecified As Boolean
        
        Private dataHoraRegistroField As Date
        
        Private dataHoraRegistroFieldSpecified As Boolean
        
        Private numeroCIOTField As String
        
        Private protocoloCIOTField As String
        
        ''' <summary>
        ''' This field is False both when the reply sends false and when it omits the element;
        ''' DispensadoPelaANTTSpecified tells the two apart.
        ''' </summary>
        Private dispensadoPelaANTTField As Boolean
        
        Private dispensadoPelaANTTFieldSpecified As Boolean
        
        Private observacoesANTTField As String
        
        ''' <summary>
        ''' A Nullable Integer with a flag gives three states on output: flag False omits the
        ''' element, flag True with Nothing writes a nil element, and flag True with a number writes
        ''' the number.
        ''' </summary>
        Private idCompraValePedagioField As System.Nullable(Of Integer)
        
        Private idCompraValePedagioFieldSpecified As Boolean
        
        Private modoCompraValePedagioField As Integer
        
        Private modoCompraValePedagioFieldSpecified As Boolean
        
        ''' <summary>
        ''' The getter returns this same array object, so changing an element through the property
        ''' changes this instance's data.
        ''' </summary>
        Private idsParcelasOperacaoTransporteField() As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        Public Property IdOperacaoTransporte() As Integer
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
        ''' While DataHoraRegistroSpecified is False, this value stays at the minimum Date and
        ''' should not be used.
        ''' </summary>
        Public Property DataHoraRegistro() As Date
            Get
                Return Me.dataHoraRegistroField
            End Get
            Set
                Me.dataHoraRegistroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataHoraRegistroSpecified() As Boolean
            Get
                Return Me.dataHoraRegistroFieldSpecified
            End Get
            Set
                Me.dataHoraRegistroFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroCIOT() As String
            Get
                Return Me.numeroCIOTField
            End Get
            Set
                Me.numeroCIOTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ProtocoloCIOT() As String
            Get
                Return Me.protocoloCIOTField
            End Get
            Set
                Me.protocoloCIOTField = value
            End Set
        End Property
        
        Public Property DispensadoPelaANTT() As Boolean
            Get
                Return Me.dispensadoPelaANTTField
            End Get
            Set
                Me.dispensadoPelaANTTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DispensadoPelaANTTSpecified() As Boolean
            Get
                Return Me.dispensadoPelaANTTFieldSpecified
            End Get
            Set
                Me.dispensadoPelaANTTFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ObservacoesANTT() As String
            Get
                Return Me.observacoesANTTField
            End Get
            Set
                Me.observacoesANTTField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer rejects IsNullable False on a Nullable type, so this setting must stay
        ''' True while the property type is Nullable(Of Integer). Changing the type to plain Integer
        ''' would lose the nil state.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdCompraValePedagio() As System.Nullable(Of Integer)
            Get
                Return Me.idCompraValePedagioField
            End Get
            Set
                Me.idCompraValePedagioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCompraValePedagioSpecified() As Boolean
            Get
                Return Me.idCompraValePedagioFieldSpecified
            End Get
            Set
                Me.idCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The Integer passes through as received; no check here limits it to any set of values. A
        ''' value of 0 with ModoCompraValePedagioSpecified False means the element was absent.
        ''' </summary>
        Public Property ModoCompraValePedagio() As Integer
            Get
                Return Me.modoCompraValePedagioField
            End Get
            Set
                Me.modoCompraValePedagioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ModoCompraValePedagioSpecified() As Boolean
            Get
                Return Me.modoCompraValePedagioFieldSpecified
            End Get
            Set
                Me.modoCompraValePedagioFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray wraps the items in one element named after the property. The wrapper is written
        ''' as nil when the array is Nothing and as an empty wrapper for a zero-length array.
        ''' XmlArrayItem puts each item in a separate array namespace, and Integer items take the
        ''' default element name int. For example, the array 7, 9 becomes a wrapper holding two int
        ''' elements, 7 then 9, in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property IdsParcelasOperacaoTransporte() As Integer()
            Get
                Return Me.idsParcelasOperacaoTransporteField
            End Get
            Set
                Me.idsParcelasOperacaoTransporteField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' IdOperacaoTransporteSpecified must be True, or this request goes out with no id element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class DeclaracaoOperacaoTransporteRequest
        
        Private idOperacaoTransporteField As Integer
        
        Private idOperacaoTransporteFieldSpecified As Boolean
        
        Public Property IdOperacaoTransporte() As Integer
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
    End Class
    
    ''' <summary>
    ''' This is the item type of the Parcelas array in DetalhesQuitacaoResponse. Unlike the
    ''' top-level responses, it has no Erro member of its own.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class InformacoesParcelasResponse
        
        Private valorField As Decimal
        
        Private valorFieldSpecified As Boolean
        
        Private dataVencimentoField As Date
        
        Private dataVencimentoFieldSpecified As Boolean
        
        ''' <summary>
        ''' DataPagamento pairs a Nullable Date with a flag, so a reply can leave it out, send it as
        ''' nil, or send a date. Both of the first two leave the property Nothing.
        ''' </summary>
        Private dataPagamentoField As System.Nullable(Of Date)
        
        Private dataPagamentoFieldSpecified As Boolean
        
        Private numeroParcelaField As Integer
        
        Private numeroParcelaFieldSpecified As Boolean
        
        Private descricaoParcelaField As String
        
        ''' <summary>
        ''' Cancelada is False both when the reply says false and when it omits the element;
        ''' CanceladaSpecified distinguishes the two.
        ''' </summary>
        Private canceladaField As Boolean
        
        Private canceladaFieldSpecified As Boolean
        
        Private formaPagamentoField As String
        
        ''' <summary>
        ''' The payment form and status arrive as free strings. Nothing here restricts their values,
        ''' so comparisons against them depend on the exact text and case the reply uses.
        ''' </summary>
        Private statusParcelaField As String
        
        Private observacaoField As String
        
        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorSpecified() As Boolean
            Get
                Return Me.valorFieldSpecified
            End Get
            Set
                Me.valorFieldSpecified = value
            End Set
        End Property
        
        Public Property DataVencimento() As Date
            Get
                Return Me.dataVencimentoField
            End Get
            Set
                Me.dataVencimentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataVencimentoSpecified() As Boolean
            Get
                Return Me.dataVencimentoFieldSpecified
            End Get
            Set
                Me.dataVencimentoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataPagamento() As System.Nullable(Of Date)
            Get
                Return Me.dataPagamentoField
            End Get
            Set
                Me.dataPagamentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataPagamentoSpecified() As Boolean
            Get
                Return Me.dataPagamentoFieldSpecified
            End Get
            Set
                Me.dataPagamentoFieldSpecified = value
            End Set
        End Property
        
        Public Property NumeroParcela() As Integer
            Get
                Return Me.numeroParcelaField
            End Get
            Set
                Me.numeroParcelaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property NumeroParcelaSpecified() As Boolean
            Get
                Return Me.numeroParcelaFieldSpecified
            End Get
            Set
                Me.numeroParcelaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DescricaoParcela() As String
            Get
                Return Me.descricaoParcelaField
            End Get
            Set
                Me.descricaoParcelaField = value
            End Set
        End Property
        
        Public Property Cancelada() As Boolean
            Get
                Return Me.canceladaField
            End Get
            Set
                Me.canceladaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CanceladaSpecified() As Boolean
            Get
                Return Me.canceladaFieldSpecified
            End Get
            Set
                Me.canceladaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property FormaPagamento() As String
            Get
                Return Me.formaPagamentoField
            End Get
            Set
                Me.formaPagamentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property StatusParcela() As String
            Get
                Return Me.statusParcelaField
            End Get
            Set
                Me.statusParcelaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Observacao() As String
            Get
                Return Me.observacaoField
            End Get
            Set
                Me.observacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This top-level reply combines operation data, an array of parcel items and a nested
    ''' DadosQuitacaoFreteResponse. Reference-typed members are read as Nothing when absent or nil,
    ''' so callers must test Parcelas and DadosQuitacao before walking them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class DetalhesQuitacaoResponse
        
        Private erroField As ErroResponse
        
        Private idOperacaoTransporteField As Integer
        
        Private idOperacaoTransporteFieldSpecified As Boolean
        
        ''' <summary>
        ''' The backing field starts in lower case, but the element name comes from the CIOT
        ''' property, so the wire name is CIOT in capitals.
        ''' </summary>
        Private cIOTField As String
        
        Private municipioOrigemField As String
        
        Private municipioDestinoField As String
        
        ''' <summary>
        ''' The start and end times are Nullable Dates with flags. A missing element leaves Nothing
        ''' and the flag False.
        ''' </summary>
        Private dataHoraInicioField As System.Nullable(Of Date)
        
        Private dataHoraInicioFieldSpecified As Boolean
        
        Private dataHoraTerminoField As System.Nullable(Of Date)
        
        Private dataHoraTerminoFieldSpecified As Boolean
        
        Private cPFCNPJContratadoField As String
        
        ''' <summary>
        ''' ValorFrete and ValorContratado are Nullable decimals. Unlike ValorMercadoria in
        ''' DadosQuitacaoFreteResponse, they can be nil as well as absent.
        ''' </summary>
        Private valorFreteField As System.Nullable(Of Decimal)
        
        Private valorFreteFieldSpecified As Boolean
        
        Private nomeMotoristaField As String
        
        Private cPFMotoristaField As String
        
        Private valorContratadoField As System.Nullable(Of Decimal)
        
        Private valorContratadoFieldSpecified As Boolean
        
        Private statusOperacaoField As String
        
        ''' <summary>
        ''' The Parcelas property has no XmlArrayItem, so each item element is named after the
        ''' InformacoesParcelasResponse type within the service namespace.
        ''' </summary>
        Private parcelasField() As InformacoesParcelasResponse
        
        Private dadosQuitacaoField As DadosQuitacaoFreteResponse
        
        Private mensagemRetornoField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        Public Property IdOperacaoTransporte() As Integer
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CIOT() As String
            Get
                Return Me.cIOTField
            End Get
            Set
                Me.cIOTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioOrigem() As String
            Get
                Return Me.municipioOrigemField
            End Get
            Set
                Me.municipioOrigemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MunicipioDestino() As String
            Get
                Return Me.municipioDestinoField
            End Get
            Set
                Me.municipioDestinoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataHoraInicio() As System.Nullable(Of Date)
            Get
                Return Me.dataHoraInicioField
            End Get
            Set
                Me.dataHoraInicioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataHoraInicioSpecified() As Boolean
            Get
                Return Me.dataHoraInicioFieldSpecified
            End Get
            Set
                Me.dataHoraInicioFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataHoraTermino() As System.Nullable(Of Date)
            Get
                Return Me.dataHoraTerminoField
            End Get
            Set
                Me.dataHoraTerminoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DataHoraTerminoSpecified() As Boolean
            Get
                Return Me.dataHoraTerminoFieldSpecified
            End Get
            Set
                Me.dataHoraTerminoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPFCNPJContratado() As String
            Get
                Return Me.cPFCNPJContratadoField
            End Get
            Set
                Me.cPFCNPJContratadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorFrete() As System.Nullable(Of Decimal)
            Get
                Return Me.valorFreteField
            End Get
            Set
                Me.valorFreteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorFreteSpecified() As Boolean
            Get
                Return Me.valorFreteFieldSpecified
            End Get
            Set
                Me.valorFreteFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NomeMotorista() As String
            Get
                Return Me.nomeMotoristaField
            End Get
            Set
                Me.nomeMotoristaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPFMotorista() As String
            Get
                Return Me.cPFMotoristaField
            End Get
            Set
                Me.cPFMotoristaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ValorContratado() As System.Nullable(Of Decimal)
            Get
                Return Me.valorContratadoField
            End Get
            Set
                Me.valorContratadoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorContratadoSpecified() As Boolean
            Get
                Return Me.valorContratadoFieldSpecified
            End Get
            Set
                Me.valorContratadoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property StatusOperacao() As String
            Get
                Return Me.statusOperacaoField
            End Get
            Set
                Me.statusOperacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray alone makes the wrapper element Parcelas. A nil wrapper reads back as Nothing
        ''' and an empty wrapper as a zero-length array, so loops must handle both.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property Parcelas() As InformacoesParcelasResponse()
            Get
                Return Me.parcelasField
            End Get
            Set
                Me.parcelasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DadosQuitacao nests a whole DadosQuitacaoFreteResponse held by reference. Nothing writes
        ''' a nil element, and one object assigned to two responses is shared rather than copied.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DadosQuitacao() As DadosQuitacaoFreteResponse
            Get
                Return Me.dadosQuitacaoField
            End Get
            Set
                Me.dadosQuitacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MensagemRetorno() As String
            Get
                Return Me.mensagemRetornoField
            End Get
            Set
                Me.mensagemRetornoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This settlement data is shared by DetalhesQuitacaoResponse and
    ''' CadastroAtualizacaoDadosQuitacaoResponse, so a change to its members alters the XML of both
    ''' replies. It mixes plain flagged value types, flagged Nullable value types and two arrays.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class DadosQuitacaoFreteResponse
        
        ''' <summary>
        ''' This plain Decimal with a flag can only be present or absent; unlike the Nullable
        ''' members below, it can never be nil.
        ''' </summary>
        Private valorMercadoriaField As Decimal
        
        Private valorMercadoriaFieldSpecified As Boolean
        
        Private pesoCarregadoMercadoriaField As Decimal
        
        Private pesoCarregadoMercadoriaFieldSpecified As Boolean
        
        ''' <summary>
        ''' QuantidadeCarregada is an Integer, while the loaded weight is a Decimal. Both default to
        ''' 0 and need their flags set to True before they mean anything.
        ''' </summary>
        Private quantidadeCarregadaField As Integer
        
        Private quantidadeCarregadaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Codes such as TipoCalculoAvaria and TipoToleranciaPeso are kept as Nullable Integers. No
        ''' meaning is attached to the numbers here, and they pass through unchanged.
        ''' </summary>
        Private tipoCalculoAvariaField As System.Nullable(Of Integer)
        
        Private tipoCalculoAvariaFieldSpecified As Boolean
        
        Private encerraNaANTTField As Boolean
        
        Private encerraNaANTTFieldSpecified As Boolean
        
        ''' <summary>
        ''' Percentages are stored exactly as given and nothing here scales them, so whether 5 or
        ''' 0.05 is carried depends entirely on whoever fills the value.
        ''' </summary>
        Private porcentagemToleranciaPesoField As System.Nullable(Of Decimal)
        
        Private porcentagemToleranciaPesoFieldSpecified As Boolean
        
        Private tipoToleranciaPesoField As System.Nullable(Of Integer)
        
        Private tipoToleranciaPesoFieldSpecified As Boolean
        
        Private porcetagemPesoAMaiorField As System.Nullable(Of Decimal)
        
        Private porcetagemPesoAMaiorFieldSpecified As Boolean
        
        ''' <summary>
        ''' As with Parcelas, the document items take their element name from the
        ''' DadosQuitacaoFreteDocumentosResponse type.
        ''' </summary>
        Private documentosQuitacaoField() As DadosQuitacaoFreteDocumentosResponse
        
        Private idsTerminaisCarregamentoField() As Integer
        
        Private quitaEmTodosTerminaisField As Boolean
        
        Private quitaEmTodosTerminaisFieldSpecified As Boolean
        
        Public Property ValorMercadoria() As Decimal
            Get
                Return Me.valorMercadoriaField
            End Get
            Set
                Me.valorMercadoriaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ValorMercadoriaSpecified() As Boolean
            Get
                Return Me.valorMercadoriaFieldSpecified
            End Get
            Set
                Me.valorMercadoriaFieldSpecified = value
            End Set
        End Property
        
        Public Property PesoCarregadoMercadoria() As Decimal
            Get
                Return Me.pesoCarregadoMercadoriaField
            End Get
            Set
                Me.pesoCarregadoMercadoriaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PesoCarregadoMercadoriaSpecified() As Boolean
            Get
                Return Me.pesoCarregadoMercadoriaFieldSpecified
            End Get
            Set
                Me.pesoCarregadoMercadoriaFieldSpecified = value
            End Set
        End Property
        
        Public Property QuantidadeCarregada() As Integer
            Get
                Return Me.quantidadeCarregadaField
            End Get
            Set
                Me.quantidadeCarregadaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeCarregadaSpecified() As Boolean
            Get
                Return Me.quantidadeCarregadaFieldSpecified
            End Get
            Set
                Me.quantidadeCarregadaFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoCalculoAvaria() As System.Nullable(Of Integer)
            Get
                Return Me.tipoCalculoAvariaField
            End Get
            Set
                Me.tipoCalculoAvariaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TipoCalculoAvariaSpecified() As Boolean
            Get
                Return Me.tipoCalculoAvariaFieldSpecified
            End Get
            Set
                Me.tipoCalculoAvariaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is a flagged Boolean: check EncerraNaANTTSpecified before treating False as a value
        ''' taken from the reply.
        ''' </summary>
        Public Property EncerraNaANTT() As Boolean
            Get
                Return Me.encerraNaANTTField
            End Get
            Set
                Me.encerraNaANTTField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property EncerraNaANTTSpecified() As Boolean
            Get
                Return Me.encerraNaANTTFieldSpecified
            End Get
            Set
                Me.encerraNaANTTFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PorcentagemToleranciaPeso() As System.Nullable(Of Decimal)
            Get
                Return Me.porcentagemToleranciaPesoField
            End Get
            Set
                Me.porcentagemToleranciaPesoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PorcentagemToleranciaPesoSpecified() As Boolean
            Get
                Return Me.porcentagemToleranciaPesoFieldSpecified
            End Get
            Set
                Me.porcentagemToleranciaPesoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property TipoToleranciaPeso() As System.Nullable(Of Integer)
            Get
                Return Me.tipoToleranciaPesoField
            End Get
            Set
                Me.tipoToleranciaPesoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TipoToleranciaPesoSpecified() As Boolean
            Get
                Return Me.tipoToleranciaPesoFieldSpecified
            End Get
            Set
                Me.tipoToleranciaPesoFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property PorcetagemPesoAMaior() As System.Nullable(Of Decimal)
            Get
                Return Me.porcetagemPesoAMaiorField
            End Get
            Set
                Me.porcetagemPesoAMaiorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PorcetagemPesoAMaiorSpecified() As Boolean
            Get
                Return Me.porcetagemPesoAMaiorFieldSpecified
            End Get
            Set
                Me.porcetagemPesoAMaiorFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property DocumentosQuitacao() As DadosQuitacaoFreteDocumentosResponse()
            Get
                Return Me.documentosQuitacaoField
            End Get
            Set
                Me.documentosQuitacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This uses the same array mapping as IdsParcelasOperacaoTransporte. The wrapper is nil
        ''' when the array is Nothing, and each Integer becomes a non-nil int element in the array
        ''' namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://schemas.microsoft.com/2003/10/Serialization/Arrays", IsNullable:=false)>  _
        Public Property IdsTerminaisCarregamento() As Integer()
            Get
                Return Me.idsTerminaisCarregamentoField
            End Get
            Set
                Me.idsTerminaisCarregamentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' QuitaEmTodosTerminais and IdsTerminaisCarregamento are independent members. Nothing here
        ''' checks that they agree, for example a True flag alongside a non-empty terminal list.
        ''' </summary>
        Public Property QuitaEmTodosTerminais() As Boolean
            Get
                Return Me.quitaEmTodosTerminaisField
            End Get
            Set
                Me.quitaEmTodosTerminaisField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuitaEmTodosTerminaisSpecified() As Boolean
            Get
                Return Me.quitaEmTodosTerminaisFieldSpecified
            End Get
            Set
                Me.quitaEmTodosTerminaisFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This leaf item of DocumentosQuitacao holds two nil-able strings and one flagged Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class DadosQuitacaoFreteDocumentosResponse
        
        Private nomeDocumentoField As String
        
        Private numeroIdentificadorDocumentoField As String
        
        Private obrigatorioField As Boolean
        
        Private obrigatorioFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NomeDocumento() As String
            Get
                Return Me.nomeDocumentoField
            End Get
            Set
                Me.nomeDocumentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property NumeroIdentificadorDocumento() As String
            Get
                Return Me.numeroIdentificadorDocumentoField
            End Get
            Set
                Me.numeroIdentificadorDocumentoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False with ObrigatorioSpecified False means the reply omitted the element. Callers
        ''' deciding whether a document is required need the flag as well as the value.
        ''' </summary>
        Public Property Obrigatorio() As Boolean
            Get
                Return Me.obrigatorioField
            End Get
            Set
                Me.obrigatorioField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ObrigatorioSpecified() As Boolean
            Get
                Return Me.obrigatorioFieldSpecified
            End Get
            Set
                Me.obrigatorioFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This request is keyed by IdOperacao rather than IdOperacaoTransporte, so its element is
    ''' named IdOperacao. IdOperacaoSpecified must be True, or no id is sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ObterDetalhesQuitacaoRequest
        
        Private idOperacaoField As Integer
        
        Private idOperacaoFieldSpecified As Boolean
        
        Public Property IdOperacao() As Integer
            Get
                Return Me.idOperacaoField
            End Get
            Set
                Me.idOperacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdOperacaoSpecified() As Boolean
            Get
                Return Me.idOperacaoFieldSpecified
            End Get
            Set
                Me.idOperacaoFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' This reply shares DadosQuitacaoFreteResponse with DetalhesQuitacaoResponse but identifies
    ''' the operation through IdOperacao.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class CadastroAtualizacaoDadosQuitacaoResponse
        
        Private erroField As ErroResponse
        
        Private mensagemRetornoField As String
        
        ''' <summary>
        ''' The id here uses the IdOperacao name, the same as ObterDetalhesQuitacaoRequest, while
        ''' DetalhesQuitacaoResponse uses IdOperacaoTransporte. Code that moves ids between these
        ''' types must map the names by hand.
        ''' </summary>
        Private idOperacaoField As Integer
        
        Private idOperacaoFieldSpecified As Boolean
        
        Private dadosQuitacaoField As DadosQuitacaoFreteResponse
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Erro() As ErroResponse
            Get
                Return Me.erroField
            End Get
            Set
                Me.erroField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MensagemRetorno() As String
            Get
                Return Me.mensagemRetornoField
            End Get
            Set
                Me.mensagemRetornoField = value
            End Set
        End Property
        
        Public Property IdOperacao() As Integer
            Get
                Return Me.idOperacaoField
            End Get
            Set
                Me.idOperacaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdOperacaoSpecified() As Boolean
            Get
                Return Me.idOperacaoFieldSpecified
            End Get
            Set
                Me.idOperacaoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' This property starts in lower case, so its element is dadosQuitacao, while
        ''' DetalhesQuitacaoResponse reads DadosQuitacao with a capital. The two replies are not
        ''' interchangeable in XML, even though both hold the same type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dadosQuitacao() As DadosQuitacaoFreteResponse
            Get
                Return Me.dadosQuitacaoField
            End Get
            Set
                Me.dadosQuitacaoField = value
            End Set
        End Property
    End Class
    
End Namespace
