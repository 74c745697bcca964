' Receives one cost-centre record from the service, alongside an Erro slot of type ErroResponse in
' the same reply. Unlike in the request types, IdCentroDeCusto and Ativo are plain value types
' here, so when an element is absent after deserialization they hold 0 or False. Only the matching
' ...Specified flag, which the serializer sets when it reads the element, separates a real value
' from a default. The string members read back as Nothing when their elements are absent or nil.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Entidade para retorno de dados de um centro de custo
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class CentroDeCustoResponse
        
        ''' <summary>
        ''' Nothing when the reply has no Erro element or marks it nil; test for Nothing before
        ''' using its members.
        ''' </summary>
        Private erroField As ErroResponse
        
        Private idCentroDeCustoField As Integer
        
        Private idCentroDeCustoFieldSpecified As Boolean
        
        Private codigoField As String
        
        Private descricaoField As String
        
        Private comentarioField As String
        
        Private ativoField As Boolean
        
        Private ativoFieldSpecified As Boolean
        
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
        ''' Example: a reply without IdCentroDeCusto yields IdCentroDeCusto = 0 and
        ''' IdCentroDeCustoSpecified = False; check the flag rather than comparing with 0.
        ''' </summary>
        Public Property IdCentroDeCusto() As Integer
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
        ''' Codigo, Descricao and Comentario have no flag; absence and nil both read back as
        ''' Nothing.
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Comentario() As String
            Get
                Return Me.comentarioField
            End Get
            Set
                Me.comentarioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False here can mean either an inactive record or a missing element; AtivoSpecified tells
        ''' the two apart.
        ''' </summary>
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
    End Class

End Namespace
