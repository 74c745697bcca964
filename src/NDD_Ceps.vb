Public Class NDD_Ceps
    ''' <summary>
    ''' Kept as text, so any leading zero in the postal code is kept.
    ''' </summary>
    Public Property cep As String
End Class
