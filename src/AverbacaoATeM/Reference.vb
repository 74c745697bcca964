' Data shapes and client plumbing for two SOAP services. The first namespace holds
' XML-serializable reply types bound to urn:ATMWebSvr: a RetornoMDFe or Retorno carries an array
' of error entries, a success record with a protocol and timestamp, or both. SuccessProcesso adds
' a list of DadosSeguro entries, and completed-event argument classes and delegates deliver these
' replies from asynchronous calls. The second namespace holds FaturamentoTransportadoraService, a
' SOAP client with a blocking and an asynchronous form of each of its two date-range queries. On
' the asynchronous path, an XxxAsync method hands the request to InvokeAsync with a lazily created
' callback, the callback wraps the outcome in an event-args object and raises the event, and
' reading Result on that object rethrows any failure. The client's Url and UseDefaultCredentials
' setters share one flag that decides whether default credentials are dropped when the address
' moves off the local machine.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AverbacaoATeM
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class ErroProcesso
        
        ''' <summary>
        ''' The fields in these data types are plain backing stores. The Unqualified form on each
        ''' property makes the serializer read and write child elements in no namespace rather than
        ''' urn:ATMWebSvr, so element names must match the property names exactly, case included. An
        ''' element missing from the reply leaves its String field Nothing.
        ''' </summary>
        Private codigoField As String
        
        Private descricaoField As String
        
        ''' <summary>
        ''' ValorEsperado and ValorInformado are held as text exactly as the reply sends them, so
        ''' comparing them is a string comparison unless the caller parses them.
        ''' </summary>
        Private valorEsperadoField As String
        
        Private valorInformadoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorEsperado() As String
            Get
                Return Me.valorEsperadoField
            End Get
            Set
                Me.valorEsperadoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorInformado() As String
            Get
                Return Me.valorInformadoField
            End Get
            Set
                Me.valorInformadoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class SuccessProcessoMDFe
        
        ''' <summary>
        ''' dhChancela is a Date value type, so a reply that omits the element leaves it at Date's
        ''' default (midnight, 1 January of year 1) rather than Nothing. Test for that value before
        ''' treating it as a real timestamp.
        ''' </summary>
        Private dhChancelaField As Date
        
        Private protocoloField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dhChancela() As Date
            Get
                Return Me.dhChancelaField
            End Get
            Set
                Me.dhChancelaField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class RetornoMDFe
        
        ''' <summary>
        ''' Numero, Serie and Filial are kept as text, so leading zeros and non-numeric codes come
        ''' through as sent.
        ''' </summary>
        Private numeroField As String
        
        Private serieField As String
        
        Private filialField As String
        
        ''' <summary>
        ''' Serialized as a wrapper element Erros with one Erro child per entry. IsNullable false
        ''' means Nothing entries are left out rather than written as nil. An absent wrapper leaves
        ''' the array Nothing rather than empty, so check for Nothing before reading Length.
        ''' </summary>
        Private errosField() As ErroProcesso
        
        ''' <summary>
        ''' Filled only when the reply includes a Declarado element. Nothing in this class ties it
        ''' to Erros, so both, either or neither may be set.
        ''' </summary>
        Private declaradoField As SuccessProcessoMDFe
        
        ''' <summary>
        ''' Same wrapper rule as Erros, with Info as the name of each child element.
        ''' </summary>
        Private infosField() As InfoProcesso
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Numero() As String
            Get
                Return Me.numeroField
            End Get
            Set
                Me.numeroField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Filial() As String
            Get
                Return Me.filialField
            End Get
            Set
                Me.filialField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Erro", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property Erros() As ErroProcesso()
            Get
                ' Returns the stored array itself, so changes made through the returned array show
                ' up in this object.
                Return Me.errosField
            End Get
            Set
                Me.errosField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Declarado() As SuccessProcessoMDFe
            Get
                Return Me.declaradoField
            End Get
            Set
                Me.declaradoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Info", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property Infos() As InfoProcesso()
            Get
                Return Me.infosField
            End Get
            Set
                Me.infosField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class InfoProcesso
        
        ''' <summary>
        ''' Carries only a code and a description, without the expected and informed values that
        ''' ErroProcesso has.
        ''' </summary>
        Private codigoField As String
        
        Private descricaoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class ErroProcessoRCV
        
        ''' <summary>
        ''' Same two fields as InfoProcesso, but a separate XML type name under urn:ATMWebSvr, so
        ''' the serializer maps it only where that type name is used.
        ''' </summary>
        Private codigoField As String
        
        Private descricaoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class SuccessProcessoRCV
        
        ''' <summary>
        ''' dhAverbacao follows the same Date default rule as dhChancela: a missing element leaves
        ''' it at the year-1 default, not Nothing.
        ''' </summary>
        Private dhAverbacaoField As Date
        
        Private protocoloField As String
        
        ''' <summary>
        ''' IdViagem is kept as text, like the protocol.
        ''' </summary>
        Private idViagemField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dhAverbacao() As Date
            Get
                Return Me.dhAverbacaoField
            End Get
            Set
                Me.dhAverbacaoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property IdViagem() As String
            Get
                Return Me.idViagemField
            End Get
            Set
                Me.idViagemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class DadosSeguro
        
        ''' <summary>
        ''' All eight fields are strings, including ValorAverbado and the TpMov and TpDDR codes, so
        ''' amounts and codes reach callers as unparsed text. Converting an amount to a number, and
        ''' choosing the culture for it, is left to the caller.
        ''' </summary>
        Private numeroAverbacaoField As String
        
        Private cNPJSeguradoraField As String
        
        Private nomeSeguradoraField As String
        
        Private numApoliceField As String
        
        Private tpMovField As String
        
        Private tpDDRField As String
        
        Private valorAverbadoField As String
        
        Private ramoAverbadoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property NumeroAverbacao() As String
            Get
                Return Me.numeroAverbacaoField
            End Get
            Set
                Me.numeroAverbacaoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property CNPJSeguradora() As String
            Get
                Return Me.cNPJSeguradoraField
            End Get
            Set
                Me.cNPJSeguradoraField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property NomeSeguradora() As String
            Get
                Return Me.nomeSeguradoraField
            End Get
            Set
                Me.nomeSeguradoraField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property NumApolice() As String
            Get
                Return Me.numApoliceField
            End Get
            Set
                Me.numApoliceField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property TpMov() As String
            Get
                Return Me.tpMovField
            End Get
            Set
                Me.tpMovField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property TpDDR() As String
            Get
                Return Me.tpDDRField
            End Get
            Set
                Me.tpDDRField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property ValorAverbado() As String
            Get
                Return Me.valorAverbadoField
            End Get
            Set
                Me.valorAverbadoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property RamoAverbado() As String
            Get
                Return Me.ramoAverbadoField
            End Get
            Set
                Me.ramoAverbadoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9340.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class SuccessProcesso
        
        ''' <summary>
        ''' Same Date default rule as the other success types when the element is absent.
        ''' </summary>
        Private dhAverbacaoField As Date
        
        Private protocoloField As String
        
        ''' <summary>
        ''' Unlike Erros, this array uses XmlElement, so each entry is its own DadosSeguro element
        ''' directly under the success element, with no wrapper. Two DadosSeguro elements in the
        ''' reply give a two-entry array, and none leaves it Nothing.
        ''' </summary>
        Private dadosSeguroField() As DadosSeguro
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property dhAverbacao() As Date
            Get
                Return Me.dhAverbacaoField
            End Get
            Set
                Me.dhAverbacaoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Protocolo() As String
            Get
                Return Me.protocoloField
            End Get
            Set
                Me.protocoloField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("DadosSeguro", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property DadosSeguro() As DadosSeguro()
            Get
                Return Me.dadosSeguroField
            End Get
            Set
                Me.dadosSeguroField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class averbaCTeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values from the SOAP call, as handed over by the completion callback. Index 0
        ''' holds the reply object.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds it. The exception, cancelled and userState
        ''' values go to AsyncCompletedEventArgs, which Result checks before reading results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Retorno
            Get
                ' Throws if the call failed, wrapping the stored exception, or if it was
                ' cancelled. A handler that wants no exception here must check Error and Cancelled
                ' first.
                Me.RaiseExceptionIfNecessary
                ' If the reply element was nil or absent, the cast yields Nothing rather than
                ' throwing.
                Return CType(Me.results(0),Retorno)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class averbaNFeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Retorno
            Get
                ' Runs the same failure and cancellation check as
                ' averbaCTeCompletedEventArgs.Result before the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Retorno)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class declaraMDFeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RetornoMDFe
            Get
                ' Checks failure and cancellation first. The reply here is a RetornoMDFe, which
                ' has Declarado and Infos instead of Averbado.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),RetornoMDFe)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AddBackMailCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The reply is a plain string. A nil reply gives Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<summary>The reply of averbaCTe and averbaNFe: the errors, or the registration with its insurer data.</summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ATMWebSvr")>  _
    Partial Public Class Retorno
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("Erro", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property Erros() As ErroProcesso()
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property Averbado() As SuccessProcesso
    End Class
    
    ''' <summary>
    ''' Handlers receive the client instance as sender and the matching event-args object. Read
    ''' e.Result only after checking e.Error and e.Cancelled.
    ''' </summary>
    Public Delegate Sub averbaCTeCompletedEventHandler(ByVal sender As Object, ByVal e As averbaCTeCompletedEventArgs)
    
    Public Delegate Sub averbaNFeCompletedEventHandler(ByVal sender As Object, ByVal e As averbaNFeCompletedEventArgs)
    
    Public Delegate Sub declaraMDFeCompletedEventHandler(ByVal sender As Object, ByVal e As declaraMDFeCompletedEventArgs)
    
    ''' <summary>
    ''' Same handler shape as the three above, but its Result is a String.
    ''' </summary>
    Public Delegate Sub AddBackMailCompletedEventHandler(ByVal sender As Object, ByVal e As AddBackMailCompletedEventArgs)
End Namespace

Namespace CIOT_efrete_Faturamento
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="FaturamentoTransportadoraServiceSoap", [Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Response)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Request))>  _
    Partial Public Class FaturamentoTransportadoraService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each callback delegate is created on the first asynchronous call of its operation and
        ''' reused afterwards. It routes InvokeAsync's completion to the matching
        ''' On...OperationCompleted method.
        ''' </summary>
        Private ObterFaturasPorIntervaloDeDatasOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ObterFaturasCredenciadoPorIntervaloDeDatasOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True once a caller assigns UseDefaultCredentials, or when the constructor finds
        ''' a non-local Url. While it is False, moving Url from a local address to a remote one
        ''' switches default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The address comes from application settings, so the endpoint changes without a code
            ' change. MyBase.Url is still Nothing at this point, so the shadowed setter's reset
            ' test fails and the setter only stores the value.
            Me.Url = Global.VeldaTia.Net.My.MySettings.Default.CentralDranolix_Net_CIOT_efrete_Faturamento_FaturamentoTransportadoraService
            ' Local means the host name is localhost and the port is 1024 or higher, as decided by
            ' IsLocalFileSystemWebService.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter, which sets the flag True. The
                ' next line must therefore reset the flag to False, which records this True value
                ' as implicit so that a later move to a remote Url can undo it.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote address, the credentials keep the base class setting. With the flag
                ' True, the Url setter never changes them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three tests must hold: the old address is local, no caller has set
                ' credentials, and the new address is not local. For example, moving from
                ' localhost port 8080 to another host turns default credentials off. The same move
                ' after a caller has assigned UseDefaultCredentials leaves them unchanged.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored after the test, because the test needs the old address
                ' still in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the current value, marks the setting as explicit and
                ' keeps later Url changes from altering it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event ObterFaturasPorIntervaloDeDatasCompleted As ObterFaturasPorIntervaloDeDatasCompletedEventHandler
        
        '''<remarks/>
        Public Event ObterFaturasCredenciadoPorIntervaloDeDatasCompleted As ObterFaturasCredenciadoPorIntervaloDeDatasCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/faturamentotransportadora/ObterFaturasPorIntervaloDeD"& _ 
            "atas", RequestNamespace:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterFaturasPorIntervaloDeDatas(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")> ByVal faturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest As FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects", IsNullable:=true)> FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasResponse
            ' Invoke sends the request under the operation name used by this method. The single
            ' argument is serialized as the wrapped parameter element in the objects namespace.
            ' SOAP faults and transport errors surface as exceptions from this call.
            Dim results() As Object = Me.Invoke("ObterFaturasPorIntervaloDeDatas", New Object() {faturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest})
            ' results(0) is the deserialized response. Because the return element is nullable, a
            ' nil response yields Nothing.
            Return CType(results(0),FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObterFaturasPorIntervaloDeDatasAsync(ByVal faturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest As FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest)
            ' Passes Nothing as userState, so this call cannot be told apart from others started
            ' the same way, either when cancelling or in the completed event.
            Me.ObterFaturasPorIntervaloDeDatasAsync(faturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObterFaturasPorIntervaloDeDatasAsync(ByVal faturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest As FaturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest, ByVal userState As Object)
            ' The callback is created once per client instance and reused for every later call of
            ' this operation.
            If (Me.ObterFaturasPorIntervaloDeDatasOperationCompleted Is Nothing) Then
                Me.ObterFaturasPorIntervaloDeDatasOperationCompleted = AddressOf Me.OnObterFaturasPorIntervaloDeDatasOperationCompleted
            End If
            ' Returns at once. The completion callback runs later, posted through the
            ' synchronization context that was current when the call started.
            Me.InvokeAsync("ObterFaturasPorIntervaloDeDatas", New Object() {faturamentoTransportadoraObterFaturasPorIntervaloDeDatasRequest}, Me.ObterFaturasPorIntervaloDeDatasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterFaturasPorIntervaloDeDatasOperationCompleted(ByVal arg As Object)
            ' The handler list behind ObterFaturasPorIntervaloDeDatasCompleted is checked first.
            ' When no handler is attached, the result and any error are dropped without notice.
            If (Not (Me.ObterFaturasPorIntervaloDeDatasCompletedEvent) Is Nothing) Then
                ' arg is the InvokeCompletedEventArgs built by the base class. Its Results, Error,
                ' Cancelled and UserState values are copied into the typed args object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterFaturasPorIntervaloDeDatasCompleted(Me, New ObterFaturasPorIntervaloDeDatasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.ipc.adm.br/efrete/faturamentotransportadora/ObterFaturasCredenciadoPor"& _ 
            "IntervaloDeDatas", RequestNamespace:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora", ResponseNamespace:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObterFaturasCredenciadoPorIntervaloDeDatas(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects")> ByVal faturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest As FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest) As <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://schemas.ipc.adm.br/efrete/faturamentotransportadora/objects", IsNullable:=true)> FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasResponse
            ' Same flow as ObterFaturasPorIntervaloDeDatas, with the credenciado request and
            ' response types and its own operation name.
            Dim results() As Object = Me.Invoke("ObterFaturasCredenciadoPorIntervaloDeDatas", New Object() {faturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest})
            Return CType(results(0),FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasResponse)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ObterFaturasCredenciadoPorIntervaloDeDatasAsync(ByVal faturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest As FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest)
            ' As in the other single-argument overload, Nothing becomes the userState.
            Me.ObterFaturasCredenciadoPorIntervaloDeDatasAsync(faturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ObterFaturasCredenciadoPorIntervaloDeDatasAsync(ByVal faturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest As FaturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest, ByVal userState As Object)
            ' A separate lazily created callback keeps this operation's completions apart from the
            ' other operation's event.
            If (Me.ObterFaturasCredenciadoPorIntervaloDeDatasOperationCompleted Is Nothing) Then
                Me.ObterFaturasCredenciadoPorIntervaloDeDatasOperationCompleted = AddressOf Me.OnObterFaturasCredenciadoPorIntervaloDeDatasOperationCompleted
            End If
            Me.InvokeAsync("ObterFaturasCredenciadoPorIntervaloDeDatas", New Object() {faturamentoCredenciadoObterFaturasPorIntervaloDeDatasRequest}, Me.ObterFaturasCredenciadoPorIntervaloDeDatasOperationCompleted, userState)
        End Sub
        
        Private Sub OnObterFaturasCredenciadoPorIntervaloDeDatasOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the outcome is discarded, as in the other completion
            ' method.
            If (Not (Me.ObterFaturasCredenciadoPorIntervaloDeDatasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObterFaturasCredenciadoPorIntervaloDeDatasCompleted(Me, New ObterFaturasCredenciadoPorIntervaloDeDatasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Forwards to the base class, which looks up the pending asynchronous call registered
            ' under userState and aborts it.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Tests whether url points at this machine on a port of 1024 or higher. Only the
        ''' constructor and the Url setter call it, and only to decide the default-credentials
        ''' behaviour.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing address counts as not local, so the first Url assignment, when the base
            ' holds no address yet, never triggers the credentials reset.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for relative or malformed text, so a
            ' bad address in settings makes construction fail here.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
