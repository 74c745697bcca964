' Defines the replies to the date-range invoice lookup and the event arguments that pass those
' replies to asynchronous callers. Response holds what every reply has: version, success flag,
' error detail and service protocol. Two subclasses add the query filters sent back by the service
' and an array of invoices: one for the CNPJ-based query and one for the MatrizCNPJ-based query.
' XmlSerializer fills these objects from the reply XML. The completed-event classes then hold the
' object in slot 0 of an Object array and cast it back when Result is read, which works only after
' a call that finished without error or cancellation.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace CIOT_efrete_Faturamento

''' <summary>
''' Response cannot be created directly. The two XmlInclude entries let XmlSerializer accept either
''' subclass wherever a Response is declared, reading and writing it with an xsi:type marker, so a
''' new reply subclass also needs an entry here.
''' </summary>
<System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasResponse)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasResponse)),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/objects")>  _
Public MustInherit Class Response
    
    ''' <summary>
    ''' Versao is a plain Integer, so it is always written and reads back as 0 when the element is
    ''' missing from a reply.
    ''' </summary>
    Private versaoField As Integer
    
    ''' <summary>
    ''' Sucesso defaults to False, so a reply that omits the element looks the same as one that
    ''' reports failure.
    ''' </summary>
    Private sucessoField As Boolean
    
    ''' <summary>
    ''' Excecao stays Nothing when the reply carries no error element, so check it before reading
    ''' Excecao.Mensagem.
    ''' </summary>
    Private excecaoField As Excecao
    
    Private protocoloServicoField As System.Nullable(Of Long)
    
    Public Property Versao() As Integer
        Get
            Return Me.versaoField
        End Get
        Set
            Me.versaoField = value
        End Set
    End Property
    
    Public Property Sucesso() As Boolean
        Get
            Return Me.sucessoField
        End Get
        Set
            Me.sucessoField = value
        End Set
    End Property
    
    Public Property Excecao() As Excecao
        Get
            Return Me.excecaoField
        End Get
        Set
            Me.excecaoField = value
        End Set
    End Property
    
    ''' <summary>
    ''' IsNullable writes a Nothing value as an empty element marked xsi:nil instead of leaving it
    ''' out, and a nil element reads back as Nothing. Every nullable property below with this
    ''' attribute behaves the same way.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property ProtocoloServico() As System.Nullable(Of Long)
        Get
            Return Me.protocoloServicoField
        End Get
        Set
            Me.protocoloServicoField = value
        End Set
    End Property
End Class

''' <summary>
''' Reply to the CNPJ-based query, with invoices of the FaturamentoCredenciadoFatura shape. Its XML
''' type sits in a different namespace from Response, so one reply mixes both namespaces.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasResponse
    Inherits Response
    
    ''' <summary>
    ''' Uses the same TipoData enum type as both MatrizCNPJ classes, so a value taken from one query
    ''' kind can be passed to the other without conversion.
    ''' </summary>
    Private tipoDataField As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
    
    Private dataInicialField As System.Nullable(Of Date)
    
    Private dataFinalField As System.Nullable(Of Date)
    
    ''' <summary>
    ''' An array without XmlArray attributes is written as a wrapper element with one child per
    ''' entry. When the wrapper is absent the array stays Nothing, so check it before looping.
    ''' </summary>
    Private cNPJField() As String
    
    Private faturasField() As FaturamentoCredenciadoFatura
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property TipoData() As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
        Get
            Return Me.tipoDataField
        End Get
        Set
            Me.tipoDataField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property DataInicial() As System.Nullable(Of Date)
        Get
            Return Me.dataInicialField
        End Get
        Set
            Me.dataInicialField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property DataFinal() As System.Nullable(Of Date)
        Get
            Return Me.dataFinalField
        End Get
        Set
            Me.dataFinalField = value
        End Set
    End Property
    
    Public Property CNPJ() As String()
        Get
            Return Me.cNPJField
        End Get
        Set
            Me.cNPJField = value
        End Set
    End Property
    
    Public Property Faturas() As FaturamentoCredenciadoFatura()
        Get
            Return Me.faturasField
        End Get
        Set
            Me.faturasField = value
        End Set
    End Property
End Class

''' <summary>
''' Reply to the MatrizCNPJ-based query. It has the same layout as the CNPJ reply except for the
''' company-list name and the FaturamentoTransportadoraFatura entries, whose items and payments
''' carry extra fields.
''' </summary>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")>  _
Public Class FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasResponse
    Inherits Response
    
    Private tipoDataField As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
    
    Private dataInicialField As System.Nullable(Of Date)
    
    Private dataFinalField As System.Nullable(Of Date)
    
    Private matrizCNPJField() As String
    
    Private faturasField() As FaturamentoTransportadoraFatura
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property TipoData() As System.Nullable(Of FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequestTipoData)
        Get
            Return Me.tipoDataField
        End Get
        Set
            Me.tipoDataField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property DataInicial() As System.Nullable(Of Date)
        Get
            Return Me.dataInicialField
        End Get
        Set
            Me.dataInicialField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
    Public Property DataFinal() As System.Nullable(Of Date)
        Get
            Return Me.dataFinalField
        End Get
        Set
            Me.dataFinalField = value
        End Set
    End Property
    
    Public Property MatrizCNPJ() As String()
        Get
            Return Me.matrizCNPJField
        End Get
        Set
            Me.matrizCNPJField = value
        End Set
    End Property
    
    Public Property Faturas() As FaturamentoTransportadoraFatura()
        Get
            Return Me.faturasField
        End Get
        Set
            Me.faturasField = value
        End Set
    End Property
End Class

''' <summary>
''' Event arguments for a finished asynchronous MatrizCNPJ query. The constructor is Friend, so only
''' code in the same assembly can build one and fill its untyped results array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterFaturasPorIntervaloDeDatasCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The base constructor records the error, the cancel flag and the caller state. results is
    ''' stored by reference, and Result reads only index 0.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasResponse
        Get
            ' RaiseExceptionIfNecessary throws InvalidOperationException when the call was
            ' cancelled, and TargetInvocationException wrapping Error when it failed, so Result
            ' never returns an unfinished reply. Check Cancelled and Error first to avoid the
            ' throw.
            Me.RaiseExceptionIfNecessary
            ' CType raises InvalidCastException if slot 0 holds another type. A Nothing slot
            ' simply yields Nothing.
            Return CType(Me.results(0),FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasResponse)
        End Get
    End Property
End Class

''' <summary>
''' The same pattern for the CNPJ query, but Result casts slot 0 to the CNPJ reply type, so handing
''' one class the other query's results would fail at the cast.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterFaturasCredenciadoPorIntervaloDeDatasCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasResponse
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasResponse)
        End Get
    End Property
End Class

End Namespace
