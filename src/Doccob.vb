''' <summary>
''' Doccob, CTes, NFes and Transportadora are plain data classes with no logic, forming a tree in
''' which a Doccob owns a list of CTes and each CTes owns a list of NFes. Constructors create these
''' lists empty, but transportadora stays Nothing until assigned.
''' </summary>
Public Class Doccob
    Public Property cnpjEmissorNfe As String
    Public Property serieFatura As String
    Public Property numeroFatura As String
    Public Property dataEmissao As String
    Public Property dataVencimento As String
    Public Property status As String
    ''' <summary>
    ''' valorCobranca is the only numeric field here; dates and document numbers are stored as text
    ''' in whatever format the caller writes.
    ''' </summary>
    Public Property valorCobranca As Decimal
    Public Property ctes As List(Of CTes)
    Public Property transportadora As Transportadora

    Public Sub New()
        Me.ctes = New List(Of CTes)
    End Sub

End Class

Public Class CTes
    Public Property numeroCte As String
    Public Property serieCte As String
    Public Property nfes As List(Of NFes)

    Public Sub New()
        Me.nfes = New List(Of NFes)
    End Sub

End Class

''' <summary>
''' NFes has no constructor, so both its strings start as Nothing.
''' </summary>
Public Class NFes
    Public Property numeroNfe As String
    Public Property serieNfe As String
End Class

Public Class Transportadora
    Public Property cnpj As String
    Public Property razaoSocial As String
End Class
