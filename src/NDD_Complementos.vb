' NDD request and reply classes CIOT_NDD uses, with the members it sets and reads.
' The cancel and close replies have the shape of NDD_ResponseGerarCIOT {sucesso, guid, codigo, mensagem, erros};
' NDD_Origem and NDD_Destino are the ANTT Origem and Destino under the NDD names.

Public Class NDD_LatLong
    Public Property latitude As String
    Public Property longitude As String
End Class

Public Class NDD_ResponseToken
    Public Property access_token As String
    Public Property expires_in As String
End Class

Public Class NDD_RequestCancelamentoCIOT
    Public Property Cnpj As String
    Public Property codigoVerificador As String
    Public Property Ciot As String
    Public Property motivo As String
End Class

Public Class NDD_ResponseCancelamentoCIOT
    Inherits NDD_ResponseGerarCIOT
End Class

Public Class NDD_ResponseConsultaEncerramentoCIOT
    Inherits NDD_ResponseGerarCIOT
End Class

Public Class NDD_DadosCarga
    Public Property codigoSH As String
    Public Property PesoCarga As String
    Public Property CodigoTipoCarga As String
    Public Property PesoTotalCarga As String
End Class

Public Class NDD_RequestEncerramentoCIOT
    Public Property Cnpj As String
    Public Property Ciot As String
    Public Property CiotCodVerificador As String
    Public Property tipoCiot As Integer
    Public Property DadosCarga As New NDD_DadosCarga
End Class

Public Class NDD_RequestAlterarCIOT
    Public Property cnpj As String
    Public Property numeroCiot As String
    Public Property codigoVerificadorCiot As String
    Public Property motivo As String
    Public Property ValorFrete As String
    Public Property DataFimViagem As String
    Public Property OrigemDestino As New List(Of NDD_OrigemDestino)
    Public Property DadosCarga As New NDD_DadosCarga
End Class

Public Class NDD_OrigemDestino
    Public Property Origem As NDD_Origem
    Public Property Destino As NDD_Destino
End Class

Public Class NDD_Origem
    Inherits Origem
End Class

Public Class NDD_Destino
    Inherits Destino
End Class
