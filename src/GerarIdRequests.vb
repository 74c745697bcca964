''' <summary>
''' Carries a single CpfCnpj string as a request payload.
''' </summary>
Public Class GerarIdRequests

    Public Property CpfCnpj As String

End Class
