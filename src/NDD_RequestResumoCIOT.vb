''' <summary>
''' Identifies a CIOT by its ciot, numero and serie strings.
''' </summary>
Public Class NDD_RequestResumoCIOT
    Public Property ciot As String
    Public Property numero As String
    Public Property serie As String
End Class
