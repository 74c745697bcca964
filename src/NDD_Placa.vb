''' <summary>
''' Holds a placa string, its rntrcTransportador and a nested NDD_CadastroVeiculo.
''' </summary>
Public Class NDD_Placa
    Public Property placa As String
    Public Property rntrcTransportador As String
    Public Property cadastro As NDD_CadastroVeiculo
End Class
