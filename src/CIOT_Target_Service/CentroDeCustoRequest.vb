' Describes a cost-centre record sent to the service for maintenance, pairing an operation code in
' Instrucao with the record's identifier, code, description, comment and active state. The
' XmlSerializer writes the Integer Instrucao, the Nullable identifier and the Nullable active
' state only when each matching ...Specified flag is True. The three string members carry no flag
' and are emitted on every serialization, as nil elements when Nothing. No member validates or
' transforms its value.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Entidade para manutenção de centros de custo da transportadora
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class CentroDeCustoRequest
        
        ''' <summary>
        ''' Instrucao is a bare Integer with no range check in this class; its default 0 is sent
        ''' only if InstrucaoSpecified is set.
        ''' </summary>
        Private instrucaoField As Integer
        
        Private instrucaoFieldSpecified As Boolean
        
        Private idCentroDeCustoField As System.Nullable(Of Integer)
        
        Private idCentroDeCustoFieldSpecified As Boolean
        
        Private codigoField As String
        
        Private descricaoField As String
        
        Private comentarioField As String
        
        Private ativoField As System.Nullable(Of Boolean)
        
        Private ativoFieldSpecified As Boolean
        
        Public Property Instrucao() As Integer
            Get
                Return Me.instrucaoField
            End Get
            Set
                Me.instrucaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' If this flag is left False, Instrucao is dropped from the XML even when a non-zero value
        ''' was assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property InstrucaoSpecified() As Boolean
            Get
                Return Me.instrucaoFieldSpecified
            End Get
            Set
                Me.instrucaoFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' An explicit nil can be sent by setting IdCentroDeCustoSpecified True while leaving this
        ''' value Nothing; leaving the flag False sends no element.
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
        ''' Codigo, Descricao and Comentario are all written on every serialization, each as a nil
        ''' element when Nothing.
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
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Ativo() As System.Nullable(Of Boolean)
            Get
                Return Me.ativoField
            End Get
            Set
                Me.ativoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer locates this flag by name and sets it True when it reads Ativo from XML.
        ''' </summary>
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
