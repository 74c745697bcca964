''' <summary>
''' Holds cargo data whose string list, remetente and destinatario are created empty on
''' construction, so callers can fill them directly.
''' </summary>
Public Class NDD_Carga

    Public Property codigoSH As String
    Public Property quantidade As Decimal

    Public Property CodigoTipoCarga As Integer

    Public Property ContratantesCargaFrac As List(Of String)
    Public Property distanciaPercorrida As Decimal

    Public Property remetente As NDD_Remetente

    Public Property destinatario As NDD_Destinatario
    Public Property documentosOriginarios As List(Of NDD_DocumentosOriginarios)

    ''' <summary>
    ''' documentosOriginarios is not created here, so it stays Nothing until assigned.
    ''' </summary>
    Sub New()
        ' Each new instance gets its own list, so adding entries never affects other NDD_Carga
        ' objects.
        ContratantesCargaFrac = New List(Of String)
        remetente = New NDD_Remetente
        destinatario = New NDD_Destinatario
    End Sub
End Class
