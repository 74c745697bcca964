' Defines the data exchanged with a SOAP service that manages drivers. GravarRequest carries one
' driver's data to be saved. GravarResponse and ObterResponse each return a single Motorista after
' a save or a fetch. The request and response classes store values in plain backing fields,
' inherit from Request and Response, and XmlSerializer reads and writes them under one shared XML
' namespace. The two event-argument classes deliver the results of asynchronous calls: the caller
' passes an object array whose first element is the reply, and Result checks for an error or
' cancellation before casting that element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_efrete_Motorista
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")>  _
    Public Class GravarResponse
        Inherits Response
        
        ''' <summary>
        ''' Holds the driver returned by a save; it stays Nothing until it is set, for example when
        ''' a reply is deserialized.
        ''' </summary>
        Private motoristaField As Motorista
        
        '''<remarks/>
        Public Property Motorista() As Motorista
            Get
                Return Me.motoristaField
            End Get
            Set
                Me.motoristaField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")>  _
    Public Class ObterResponse
        Inherits Response
        
        ''' <summary>
        ''' Holds the fetched driver; a reply without this element leaves it Nothing.
        ''' </summary>
        Private motoristaField As Motorista
        
        '''<remarks/>
        Public Property Motorista() As Motorista
            Get
                Return Me.motoristaField
            End Get
            Set
                Me.motoristaField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/motoristas/objects")>  _
    Public Class GravarRequest
        Inherits Request
        
        ''' <summary>
        ''' Because this is a non-nullable Long, it is always serialized, as 0 when never set, and
        ''' leading zeros are not kept, so 00012 is written as 12.
        ''' </summary>
        Private cPFField As Long
        
        Private nomeField As String
        
        ''' <summary>
        ''' Same rules as CPF: the value is always written, defaults to 0, and loses any leading
        ''' zeros.
        ''' </summary>
        Private cNHField As Long
        
        ''' <summary>
        ''' Nullable so the birth date can be left unset.
        ''' </summary>
        Private dataNascimentoField As System.Nullable(Of Date)
        
        Private nomeDeSolteiraDaMaeField As String
        
        ''' <summary>
        ''' A Nothing reference here, like Telefones below, makes XmlSerializer leave the element
        ''' out entirely.
        ''' </summary>
        Private enderecoField As Endereco
        
        Private telefonesField As Telefones
        
        '''<remarks/>
        Public Property CPF() As Long
            Get
                Return Me.cPFField
            End Get
            Set
                Me.cPFField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CNH() As Long
            Get
                Return Me.cNHField
            End Get
            Set
                Me.cNHField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DataNascimento() As System.Nullable(Of Date)
            Get
                ' The IsNullable setting on this property means an unset date is written as an
                ' element marked xsi:nil instead of being dropped.
                Return Me.dataNascimentoField
            End Get
            Set
                Me.dataNascimentoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NomeDeSolteiraDaMae() As String
            Get
                Return Me.nomeDeSolteiraDaMaeField
            End Get
            Set
                Me.nomeDeSolteiraDaMaeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Endereco() As Endereco
            Get
                Return Me.enderecoField
            End Get
            Set
                Me.enderecoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Telefones() As Telefones
            Get
                Return Me.telefonesField
            End Get
            Set
                Me.telefonesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 holds the deserialized reply; no other index is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these args; the base class keeps the error,
        ''' the cancel flag and the caller's state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ObterResponse
            Get
                ' Throws InvalidOperationException if the call was cancelled, or a
                ' TargetInvocationException wrapping the stored error, so the cast below runs only
                ' on success.
                Me.RaiseExceptionIfNecessary
                ' A Nothing reply comes back as Nothing; any other type raises
                ' InvalidCastException.
                Return CType(Me.results(0),ObterResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GravarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Mirrors the Obter args; the base class keeps the error, cancel flag and state for the
        ''' guard in Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As GravarResponse
            Get
                ' Same guard as in ObterCompletedEventArgs: reading Result after a failed or
                ' cancelled save throws instead of returning.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to GravarResponse; an array without an element 0 would throw
                ' IndexOutOfRangeException.
                Return CType(Me.results(0),GravarResponse)
            End Get
        End Property
    End Class
    
End Namespace
