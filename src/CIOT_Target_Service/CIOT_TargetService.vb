' Provides typed completion arguments for the asynchronous operations of a SOAP web-service
' client, with one class per operation. Each constructor receives four things reported when a call
' finishes: the raw results array, the error, the cancellation flag and the caller's user state.
' It passes the last three to AsyncCompletedEventArgs and keeps the array. Result is the only way
' to read the payload: it first lets the base class throw if the call failed or was cancelled,
' then casts element 0 to that operation's response type. Handlers should check Error and
' Cancelled before reading Result, or be ready for it to throw.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CIOT_Target_Service
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarCartoesPortadorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values of the finished call; element 0, the operation's return value, is the only
        ''' element Result ever reads.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create these arguments; the three trailing
        ''' parameters go straight to the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps error, cancellation and user state, and its Error, Cancelled
            ' and UserState properties return them unchanged.
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as passed, so nothing here checks its length or
            ' element types.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As BuscarCartoesResponse
            Get
                ' Throws a TargetInvocationException wrapping Error when Error is set, or an
                ' InvalidOperationException when the call was cancelled, so a failed call never
                ' reaches the cast below.
                Me.RaiseExceptionIfNecessary
                ' CType returns Nothing when element 0 is Nothing and throws InvalidCastException
                ' if it holds another type; an empty array raises IndexOutOfRangeException.
                Return CType(Me.results(0),BuscarCartoesResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ComprarPedagioAvulsoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds what the purchase call returned; the getter below indexes it without checking its
        ''' length.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same argument order as every completion class here: results, exception, cancelled,
        ''' userState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CompraValePedagioResponse
            Get
                ' Reading Result after a failed or cancelled purchase rethrows instead of
                ' returning a partial response.
                Me.RaiseExceptionIfNecessary
                ' The response type is shared with ComprarPedagioPorPracasCompletedEventArgs, so
                ' one piece of handler code can process the result of either completion.
                Return CType(Me.results(0),CompraValePedagioResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AtualizarPedagioAvulsoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Assigned once in the constructor and never replaced, so every read of Result sees the
        ''' same array.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' A call that failed still builds these arguments, carrying its exception; the failure
        ''' only surfaces when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As AtualizaCompraValePedagioResponse
            Get
                ' The guard runs before indexing, so a failure surfaces as its own exception
                ' rather than as whatever the cast of element 0 would raise.
                Me.RaiseExceptionIfNecessary
                ' Nothing is cached: each read repeats the guard and the cast.
                Return CType(Me.results(0),AtualizaCompraValePedagioResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConfirmarPedagioTAGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element 0 matters here; any further elements in the array are ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' A Nothing exception with cancelled False marks a successful call, and only in that case
        ''' does Result return a value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ConfirmarPedagioResponse
            Get
                ' When Error and Cancelled are both set, Error wins: the wrapped exception is
                ' thrown, not the cancellation error.
                Me.RaiseExceptionIfNecessary
                ' Returns the ConfirmarPedagioResponse exactly as it sits in the array, without
                ' copying or post-processing.
                Return CType(Me.results(0),ConfirmarPedagioResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CancelarCompraValePedagioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results of the finished call, read only through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The user state is passed through so a handler can tell which of several concurrent calls
        ''' has finished.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CancelaCompraValePedagioResponse
            Get
                ' A cancelled call makes this throw even when Error is Nothing, so handlers must
                ' test Cancelled first if cancellation is expected.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as CancelaCompraValePedagioResponse, or Nothing if the element
                ' is Nothing.
                Return CType(Me.results(0),CancelaCompraValePedagioResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListarRotasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Kept privately, so the response is reachable only through the guarded Result getter.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Arguments for the route-listing call follow the same pattern as the others: the payload
        ''' is kept here, and status goes to the base.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultadoPaginadoListarRotasClienteResponse
            Get
                ' Error, when present, is rethrown wrapped in a TargetInvocationException, and
                ' InnerException holds the original fault.
                Me.RaiseExceptionIfNecessary
                ' The response object is returned whole; nothing here inspects or trims its
                ' contents.
                Return CType(Me.results(0),ResultadoPaginadoListarRotasClienteResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterCustoRotaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold an ObtencaoCustoRotaResponse; this is checked only when
        ''' Result performs the cast.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor performs no validation, so a mismatched array is discovered only when
        ''' Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ObtencaoCustoRotaResponse
            Get
                ' Any failure of the cost query is raised here, at the first read of Result, not
                ' when the arguments are constructed.
                Me.RaiseExceptionIfNecessary
                ' Unlike ObterCustoRotaPorPracasCompletedEventArgs, this cast targets
                ' ObtencaoCustoRotaResponse, so the two completions cannot share one handler for
                ' the result.
                Return CType(Me.results(0),ObtencaoCustoRotaResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarRoteiroCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the results array for the route-registration call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Status values go to the base class, while only the results array stays in this class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RoteiroResponse
            Get
                ' Reading Result is the point where an exception from the registration call
                ' reaches the handler.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to RoteiroResponse; a Nothing element gives a Nothing result,
                ' not an error.
                Return CType(Me.results(0),RoteiroResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarRoteiroCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the route search, indexed only by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base constructor must run first so the status fields are set before any Result read
        ''' can consult them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultadoPaginadoRoteiroResponse
            Get
                ' Throws for failed or cancelled searches, so a caller cannot mistake a failure
                ' for an empty result set.
                Me.RaiseExceptionIfNecessary
                ' Returns ResultadoPaginadoRoteiroResponse as received, without any further
                ' processing.
                Return CType(Me.results(0),ResultadoPaginadoRoteiroResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EmitirDocumentoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Array handed in at completion; Result reads its first element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend visibility keeps outside code from fabricating completion results for this call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As EmissaoDocumentoResponse
            Get
                ' The guard is repeated on every read, so reading Result twice after a failure
                ' throws twice.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to EmissaoDocumentoResponse.
                Return CType(Me.results(0),EmissaoDocumentoResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarInformacoesContratacaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stored results of the contract-information query.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' userState is whatever object the caller supplied when the call started, passed back
        ''' unchanged.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As BuscaInformacoesContratacaoResponse
            Get
                ' Throws when the query failed or was cancelled, before element 0 is touched.
                Me.RaiseExceptionIfNecessary
                ' Returns BuscaInformacoesContratacaoResponse, or Nothing if element 0 is Nothing.
                Return CType(Me.results(0),BuscaInformacoesContratacaoResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarTransacoesFinanceirasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the financial-transaction search; element 0 carries the response.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' As with every class here, the constructor only stores the array and does no further
        ''' work.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultadoPaginadoBuscaTransacoesFinanceirasResponse
            Get
                ' The original exception is available unwrapped through Error if a handler prefers
                ' not to catch the rethrow.
                Me.RaiseExceptionIfNecessary
                ' Returns the whole response from element 0 unchanged.
                Return CType(Me.results(0),ResultadoPaginadoBuscaTransacoesFinanceirasResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarTaxasCalculadasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stored results of the calculated-fee query.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The cancelled flag is set by whatever cancelled the call; here it only decides whether
        ''' Result throws.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultadoPaginadoConsultaTaxasCalculadasResponse
            Get
                ' Must precede the cast so a cancelled query raises InvalidOperationException
                ' instead of returning stale or missing data.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to ResultadoPaginadoConsultaTaxasCalculadasResponse.
                Return CType(Me.results(0),ResultadoPaginadoConsultaTaxasCalculadasResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TrocarPlacaCompraValePedagioTAGCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the results array for the plate-change call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Builds the arguments once the call has finished; no network work happens here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As TrocaPlacaCompraValePedagioTAGResponse
            Get
                ' Any failure recorded for this call is rethrown from this line.
                Me.RaiseExceptionIfNecessary
                ' Returns TrocaPlacaCompraValePedagioTAGResponse from element 0.
                Return CType(Me.results(0),TrocaPlacaCompraValePedagioTAGResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarSituacaoTransportadorAnttCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the carrier-status query.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' exception is Nothing when the call succeeded, which is what lets Result return a value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ConsultaSituacaoTransportadorAnttResponse
            Get
                ' Error takes priority over Cancelled when both are set.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to ConsultaSituacaoTransportadorAnttResponse.
                Return CType(Me.results(0),ConsultaSituacaoTransportadorAnttResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarRoteiroCustomizadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results for the customized route registration.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor shape as the other classes, so a completion routine can build any of
        ''' them from the same four values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CadastroRoteiroCustomizadoResponse
            Get
                ' Raises the stored failure or the cancellation before any result is exposed.
                Me.RaiseExceptionIfNecessary
                ' Returns CadastroRoteiroCustomizadoResponse; InvalidCastException if element 0 is
                ' another type.
                Return CType(Me.results(0),CadastroRoteiroCustomizadoResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConsultarSituacaoEmpresaTransportadorAnttCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the company carrier-status query.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor takes ownership of nothing beyond the array reference it is given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ConsultaSituacaoEmpresaTransportadorAnttResponse
            Get
                ' Protects the cast below from running on a failed call.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to ConsultaSituacaoEmpresaTransportadorAnttResponse; a separate
                ' class from the individual carrier query because the response types differ.
                Return CType(Me.results(0),ConsultaSituacaoEmpresaTransportadorAnttResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CalcularValorTabelaFreteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the freight-table value calculation.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Status and user state go to the base class, and the results array is stored here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CalculoValorTabelaFreteResponse
            Get
                ' A handler that catches this exception still has UserState available to identify
                ' the call.
                Me.RaiseExceptionIfNecessary
                ' Returns CalculoValorTabelaFreteResponse from element 0.
                Return CType(Me.results(0),CalculoValorTabelaFreteResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarAtualizarItemReguaImpostoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the tax-rule item create-or-update call.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the payload only, with no validation of the array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CadastroAtualizacaoDadosItemReguaImpostoResponse
            Get
                ' A failed create-or-update surfaces here as an exception, not as a Nothing
                ' result.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to CadastroAtualizacaoDadosItemReguaImpostoResponse.
                Return CType(Me.results(0),CadastroAtualizacaoDadosItemReguaImpostoResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CalcularImpostosFreteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the freight-tax calculation.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The same four-value constructor as the rest, so construction never throws on a failed
        ''' call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CalculoImpostosFreteResponse
            Get
                ' The exception is thrown on read rather than at construction, so handlers decide
                ' when failures are raised.
                Me.RaiseExceptionIfNecessary
                ' Returns CalculoImpostosFreteResponse from element 0.
                Return CType(Me.results(0),CalculoImpostosFreteResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarItemReguaImpostoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the tax-rule item search.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the array reference only; the base holds everything else.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultadoPaginadoBuscaItemReguaImpostoResponse
            Get
                ' Failed or cancelled searches throw here instead of yielding an empty response.
                Me.RaiseExceptionIfNecessary
                ' Returns ResultadoPaginadoBuscaItemReguaImpostoResponse from element 0.
                Return CType(Me.results(0),ResultadoPaginadoBuscaItemReguaImpostoResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CalcularValoresPisCofinsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the PIS/COFINS calculation.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built from the completed call's results together with its status.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CalculoValoresPisCofinsResponse
            Get
                ' Same guard as the other Result getters: the error takes priority, then the
                ' cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns CalculoValoresPisCofinsResponse from element 0.
                Return CType(Me.results(0),CalculoValoresPisCofinsResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BuscarTerminaisCarregamentoAutorizadosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the authorized-loading-terminal search.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructor mirrors the others; only the Result type differs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As BuscaTerminaisCarregamentoAutorizadosResponse
            Get
                ' Throws before the cast if the search did not finish successfully.
                Me.RaiseExceptionIfNecessary
                ' Returns BuscaTerminaisCarregamentoAutorizadosResponse from element 0.
                Return CType(Me.results(0),BuscaTerminaisCarregamentoAutorizadosResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CadastrarRoteiroDetalhadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the detailed route registration.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' No checks on the array, so a length or type problem appears only on the first read of
        ''' Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As RotaDetalhadaResponse
            Get
                ' Throws first for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Returns RotaDetalhadaResponse; note this differs from the RoteiroResponse used
                ' by CadastrarRoteiroCompletedEventArgs.
                Return CType(Me.results(0),RotaDetalhadaResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ComprarPedagioPorPracasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the purchase made by toll plazas.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor pattern; the arguments carry the status that Result checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CompraValePedagioResponse
            Get
                ' Failed purchases throw here instead of returning a response.
                Me.RaiseExceptionIfNecessary
                ' Casts to CompraValePedagioResponse, the same type as the single-purchase
                ' completion.
                Return CType(Me.results(0),CompraValePedagioResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ObterCustoRotaPorPracasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results of the cost query by toll plazas.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array for the guarded Result getter.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ObtencaoCustoRotaPorPracaResponse
            Get
                ' Rethrows the recorded error or the cancellation before the cast.
                Me.RaiseExceptionIfNecessary
                ' Returns ObtencaoCustoRotaPorPracaResponse from element 0.
                Return CType(Me.results(0),ObtencaoCustoRotaPorPracaResponse)
            End Get
        End Property
    End Class
    
End Namespace
