' Holds the criteria for a paged participant lookup (page size, page number, an identifier, a
' CPFCNPJ string and an active flag) in a shape the XmlSerializer turns into XML elements.
' Assigning a value and sending it are separate steps: each numeric or boolean member goes out
' only when its ...Specified companion is True. CPFCNPJ, a reference type with no companion, is
' written on every serialization, as a nil element when it is Nothing.
Imports System.Xml.Serialization

Namespace CIOT_Target_Service

    ''' <summary>
    ''' Solicitação de busca dos dados de um participante
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tmsfrete.v2.targetmp.com.br")>  _
    Public Class BuscaParticipanteRequest
        
        ''' <summary>
        ''' A plain Integer rather than Nullable, so an unset page size reads as 0; only the
        ''' Specified flag decides whether it is sent.
        ''' </summary>
        Private quantidadeItensPorPaginaField As Integer
        
        Private quantidadeItensPorPaginaFieldSpecified As Boolean
        
        Private numeroPaginaField As Integer
        
        Private numeroPaginaFieldSpecified As Boolean
        
        Private idParticipanteField As System.Nullable(Of Integer)
        
        Private idParticipanteFieldSpecified As Boolean
        
        Private cPFCNPJField As String
        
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
        ''' NumeroPagina = 3 with NumeroPaginaSpecified still False is serialized as if no page had
        ''' been asked for; set both members.
        ''' </summary>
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
        ''' Omitted, nil or a number, depending on IdParticipanteSpecified and on whether a value is
        ''' held.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property IdParticipante() As System.Nullable(Of Integer)
            Get
                Return Me.idParticipanteField
            End Get
            Set
                Me.idParticipanteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer finds this flag by its name, so renaming IdParticipante or
        ''' IdParticipanteSpecified without renaming the other silently removes the control over
        ''' omission.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property IdParticipanteSpecified() As Boolean
            Get
                Return Me.idParticipanteFieldSpecified
            End Get
            Set
                Me.idParticipanteFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Specified partner: Nothing yields an element marked nil, and an empty string yields
        ''' an empty element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CPFCNPJ() As String
            Get
                Return Me.cPFCNPJField
            End Get
            Set
                Me.cPFCNPJField = value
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
        ''' On deserialization the serializer sets this True when it reads the Ativo element, so it
        ''' also reports whether a read-back instance carried the filter.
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
