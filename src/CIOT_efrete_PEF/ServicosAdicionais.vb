' Carries the outcome of asynchronous web service calls back to event handlers, with one
' completion-argument class per operation, all built the same way. The base
' AsyncCompletedEventArgs holds the error, the cancellation flag and the user state, while each
' class keeps the raw results array of the call. Reading Result first rethrows any stored error or
' cancellation, and only then casts element 0 of that array to the operation's response type. A
' handler that wants no exception should check Error and Cancelled before reading Result.
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System
Namespace CIOT_efrete_PEF

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterOperacaoTransporteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Raw return values of the call; Result reads only element 0, which holds the response object.
    ''' </summary>
    Private results() As Object

    ''' <summary>
    ''' Friend, so only code in this assembly can build one; exception and cancelled go to the base
    ''' class, which answers Error and Cancelled from them.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Keeps a reference to the caller's array, not a copy.
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As ObterOperacaoTransporteResponse
        Get
            ' Throws a TargetInvocationException wrapping Error if the call failed, otherwise
            ' InvalidOperationException if it was cancelled, before results is touched; a failed
            ' call with a Nothing results array therefore surfaces its real error rather than a
            ' NullReferenceException.
            Me.RaiseExceptionIfNecessary()
            ' A Nothing element yields Nothing; an element of any other type raises
            ' InvalidCastException.
            Return CType(Me.results(0),ObterOperacaoTransporteResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AbonarQuebraDeFreteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Same layout as the class above: element 0 of this array is the response.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Stored as given; not read again until Result is called.
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As AbonarQuebraDeFreteResponse
        Get
            ' Error is checked before cancellation, so a call that both failed and was cancelled
            ' reports the failure.
            Me.RaiseExceptionIfNecessary()
            ' Returns Nothing when the service answered with an empty element.
            Return CType(Me.results(0),AbonarQuebraDeFreteResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterTransacoesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds what the completed call produced; only the first slot is used.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As ObterTransacoesResponse
        Get
            ' Guard must stay ahead of the cast below, or a failed call would index a possibly
            ' empty array.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),ObterTransacoesResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterVinculoParaTransporteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Results array as delivered by the proxy's completion callback.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As ObterVinculoParaTransporteResponse
        Get
            ' Rethrows the stored error instead of returning a partial result.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),ObterVinculoParaTransporteResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Element 0 is the response; other elements, if any, are ignored.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteResponse
        Get
            ' Same guard-then-cast order as every other Result in this namespace.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),ObterCodigoIdentificacaoOperacaoTransportePorIdOperacaoClienteResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RegistrarQuantidadeDaMercadoriaNoDesembarqueCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Raw results of the call, kept until Result is read.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As RegistrarQuantidadeDaMercadoriaNoDesembarqueResponse
        Get
            ' Raises here rather than in the constructor, so handlers can still read Error,
            ' Cancelled and UserState without an exception.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),RegistrarQuantidadeDaMercadoriaNoDesembarqueResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RegistrarPagamentoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Only the first slot of this array is read.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As RegistrarPagamentoResponse
        Get
            ' Throws first on failure or cancellation.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),RegistrarPagamentoResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RegistrarPagamentoQuitacaoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Results array passed in by the completion callback.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As RegistrarPagamentoQuitacaoResponse
        Get
            ' Each read of Result repeats this check and throws again while the error is set.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),RegistrarPagamentoQuitacaoResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AlterarEntregaDocumentacaoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Element 0 carries the response.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As AlterarEntregaDocumentacaoResponse
        Get
            ' No result is handed out for a failed or cancelled call.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),AlterarEntregaDocumentacaoResponse)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9221.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AdicionarValeFreteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds the call's results; Result casts element 0.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    '''<remarks/>
    Public ReadOnly Property Result() As AdicionarValeFreteResponse
        Get
            ' Guard before the cast, as in the other completion classes.
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0),AdicionarValeFreteResponse)
        End Get
    End Property
End Class
End Namespace
