' Wraps one page of cost-centre results returned by the service: an ErroResponse slot, an array of
' CentroDeCustoResponse items and four paging counters. The class only holds what the
' XmlSerializer reads. It derives no counter from another, does not check that Itens.Length
' matches QuantidadeItensPorPagina, and does not fetch further pages. Each Integer counter has a
' ...Specified flag that reports whether the reply carried it, since a missing counter reads as 0.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Estrutura padrão de resposta de consulta de centros de custo paginada
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class ResultadoPaginadoCentroDeCustoResponse
        
        ''' <summary>
        ''' Nothing unless the reply includes a non-nil Erro element.
        ''' </summary>
        Private erroField As ErroResponse
        
        ''' <summary>
        ''' Itens maps to a wrapper element with one child per item, named by default after the item
        ''' type. An absent or nil wrapper leaves Nothing, and an empty wrapper yields a zero-length
        ''' array, so check for Nothing before iterating.
        ''' </summary>
        Private itensField() As CentroDeCustoResponse
        
        ''' <summary>
        ''' NumeroPagina is taken as sent; nothing here compares it with the page requested in
        ''' BuscaCentroDeCustoRequest.
        ''' </summary>
        Private numeroPaginaField As Integer
        
        Private numeroPaginaFieldSpecified As Boolean
        
        Private quantidadeItensPorPaginaField As Integer
        
        Private quantidadeItensPorPaginaFieldSpecified As Boolean
        
        Private quantidadeTotalItensField As Integer
        
        Private quantidadeTotalItensFieldSpecified As Boolean
        
        Private quantidadeTotalPaginasField As Integer
        
        Private quantidadeTotalPaginasFieldSpecified As Boolean
        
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
        ''' IsNullable on the array lets a Nothing value serialize as a nil wrapper instead of being
        ''' dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true)>  _
        Public Property Itens() As CentroDeCustoResponse()
            Get
                Return Me.itensField
            End Get
            Set
                Me.itensField = value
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
        
        ''' <summary>
        ''' If this instance is serialized again, any counter whose flag is False is omitted, even
        ''' when it holds a non-zero number.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property NumeroPaginaSpecified() As Boolean
            Get
                Return Me.numeroPaginaFieldSpecified
            End Get
            Set
                Me.numeroPaginaFieldSpecified = value
            End Set
        End Property
        
        Public Property QuantidadeItensPorPagina() As Integer
            Get
                Return Me.quantidadeItensPorPaginaField
            End Get
            Set
                Me.quantidadeItensPorPaginaField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeItensPorPaginaSpecified() As Boolean
            Get
                Return Me.quantidadeItensPorPaginaFieldSpecified
            End Get
            Set
                Me.quantidadeItensPorPaginaFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Before trusting a 0 here, check QuantidadeTotalItensSpecified: when the element is
        ''' missing the value is 0 and the flag stays False.
        ''' </summary>
        Public Property QuantidadeTotalItens() As Integer
            Get
                Return Me.quantidadeTotalItensField
            End Get
            Set
                Me.quantidadeTotalItensField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeTotalItensSpecified() As Boolean
            Get
                Return Me.quantidadeTotalItensFieldSpecified
            End Get
            Set
                Me.quantidadeTotalItensFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Arrives as sent, not computed. With QuantidadeTotalItens 45 and QuantidadeItensPorPagina
        ''' 20, one would expect 3 (45 / 20 rounded up), but the class keeps whatever value the
        ''' reply contained.
        ''' </summary>
        Public Property QuantidadeTotalPaginas() As Integer
            Get
                Return Me.quantidadeTotalPaginasField
            End Get
            Set
                Me.quantidadeTotalPaginasField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property QuantidadeTotalPaginasSpecified() As Boolean
            Get
                Return Me.quantidadeTotalPaginasFieldSpecified
            End Get
            Set
                Me.quantidadeTotalPaginasFieldSpecified = value
            End Set
        End Property
    End Class

End Namespace
