''' <summary>
''' Carries an operation identifier and a cancellation reason as a plain request payload.
''' </summary>
Public Class CancelamentoOperacaoTransporteRequests

    Public Property CodigoIdentificacaoOperacao As String

    Public Property MotivoCancelamento As String

End Class
