''' <summary>
''' Classes in this file are plain data holders with no logic. An Autenticacao carries login
''' credentials plus a list of NotaFiscal, and each NotaFiscal owns lists of DocumentoTransporte and
''' Ocorrencia. Their constructors create these lists empty so items can be added at once. Retorno
''' has no constructor, so its lists start as Nothing.
''' </summary>
Public Class Autenticacao
    Public Property login As String
    Public Property senha As String
    Public Property notas As List(Of NotaFiscal)

    Public Sub New()
        Me.notas = New List(Of NotaFiscal)
    End Sub

End Class

Public Class NotaFiscal
    Public Property cnpjPagador As String
    Public Property cnpjEmitente As String
    Public Property nfSerie As String
    Public Property nfNum As String
    Public Property nfChave As String
    Public Property nfPrevEntrega As String
    Public Property nfDataAgendamento As String
    Public Property nfEntrega As String
    Public Property comprovanteEntrega As String
    ''' <summary>
    ''' Both lists are created by the constructor below, so they start empty rather than Nothing,
    ''' unless a caller later assigns Nothing.
    ''' </summary>
    Public Property docsTransporte As List(Of DocumentoTransporte)
    Public Property ocorrencias As List(Of Ocorrencia)

    Public Sub New()
        Me.docsTransporte = New List(Of DocumentoTransporte)
        Me.ocorrencias = New List(Of Ocorrencia)
    End Sub

End Class

Public Class DocumentoTransporte
    Public Property docTranspEmitenteCnpj As String
    Public Property docTranspSerie As String
    Public Property docTranspNumero As String
    Public Property docTranspChave As String
    Public Property docTranspEmissao As String
End Class

Public Class Ocorrencia
    Public Property ocorrenciaCodigo As String
    Public Property ocorrenciaDescricao As String
    Public Property ocorrenciaData As String
    Public Property ocorrenciaDataDigitacao As String
    ''' <summary>
    ''' docTranspChave repeats the key field of DocumentoTransporte, but nothing here enforces that
    ''' it matches any entry in docsTransporte.
    ''' </summary>
    Public Property docTranspChave As String
End Class

Public Class Retorno
    ''' <summary>
    ''' status is an Integer, so it reads 0 until set.
    ''' </summary>
    Public Property status As Integer
    Public Property mensagem As String
    ''' <summary>
    ''' Without a constructor, both lists stay Nothing until assigned, so calling Add on them first
    ''' throws a NullReferenceException.
    ''' </summary>
    Public Property notasProcessadas As List(Of String)
    Public Property ocorrenciasRegistradas As List(Of String)

End Class
