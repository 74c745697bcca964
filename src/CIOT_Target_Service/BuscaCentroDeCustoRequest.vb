' Carries the filter and paging values of a cost-centre search in an object the XmlSerializer maps
' onto XML elements, with each private field read and written only through a pass-through
' property. For the page size, the page number, the identifier and the active filter, the
' serializer checks the paired ...Specified flag: while that flag is False the element is left out
' of the request, and the flag turns True when the element is read back. Codigo has no such flag,
' so a Nothing value is written as an element marked nil rather than being omitted.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Solicitação de busca dos dados de um centro de custo
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class BuscaCentroDeCustoRequest
        
        ''' <summary>
        ''' Page size as a plain Integer: it defaults to 0 and reaches the XML only when
        ''' QuantidadeItensPorPaginaSpecified is set, so 0 and unset look the same in memory.
        ''' </summary>
        Private quantidadeItensPorPaginaField As Integer
        
        Private quantidadeItensPorPaginaFieldSpecified As Boolean
        
        Private numeroPaginaField As Integer
        
        Private numeroPaginaFieldSpecified As Boolean
        
        Private idCentroDeCustoField As System.Nullable(Of Integer)
        
        Private idCentroDeCustoFieldSpecified As Boolean
        
        Private codigoField As String
        
        Private ativoField As System.Nullable(Of Boolean)
        
        Private ativoFieldSpecified As Boolean
        
        Public Property QuantidadeItensPorPagina() As Integer
            Get
                Return Me.quantidadeItensPorPaginaField
            End Get
            Set
                Me.quantidadeItensPorPaginaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML, and the serializer links it to
        ''' QuantidadeItensPorPagina by its name alone. Example: QuantidadeItensPorPagina = 50 with
        ''' this left False produces no page-size element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeItensPorPaginaSpecified() As Boolean
            Get
                Return Me.quantidadeItensPorPaginaFieldSpecified
            End Get
            Set
                Me.quantidadeItensPorPaginaFieldSpecified = value
            End Set
        End Property
        
        Public Property NumeroPagina() As Integer
            Get
                Return Me.numeroPaginaField
            End Get
            Set
                Me.numeroPaginaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property NumeroPaginaSpecified() As Boolean
            Get
                Return Me.numeroPaginaFieldSpecified
            End Get
            Set
                Me.numeroPaginaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nullable(Of Integer) with IsNullable and a Specified flag has three wire outcomes:
        ''' flag False omits the element, flag True with Nothing writes it as nil, and flag True
        ''' with 7 writes 7.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdCentroDeCusto() As System.Nullable(Of Integer)
            Get
                Return Me.idCentroDeCustoField
            End Get
            Set
                Me.idCentroDeCustoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdCentroDeCustoSpecified() As Boolean
            Get
                Return Me.idCentroDeCustoFieldSpecified
            End Get
            Set
                Me.idCentroDeCustoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written on every serialization; an empty string gives an empty element, while Nothing
        ''' gives a nil element, and the two are different payloads.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same three-way rule as IdCentroDeCusto: leaving AtivoSpecified False sends no active
        ''' filter, which on the wire is not the same as sending a nil one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Ativo() As System.Nullable(Of Boolean)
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
    End Class

End Namespace
