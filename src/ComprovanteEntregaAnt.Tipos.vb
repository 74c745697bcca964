' Declares two value holders inside ComprovanteEntregaAnt: an enumeration naming CTe service kinds
' and a record describing one service endpoint. Neither type carries logic.
Imports System.Xml.Serialization
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.Services.Protocols
Imports System.Web

Partial Public Class ComprovanteEntregaAnt

    ''' <summary>
    ''' Members take implicit values 0 to 7 in declaration order, so inserting or reordering entries
    ''' changes any stored numeric value.
    ''' </summary>
    Public Enum CTe_TipoLink
        CTeRecepcao
        CTeRetRecepcao
        CTeRecepcaoEvento
        CTeConsulta
        CTeStatusServico
        CTeInutilizar
        CTeRecepcaoOS
        CTeDistribuicaoDFe
    End Enum

    Public Class NFeServer

        Public Property Server As String
        Public Property UF As String
        Public Property ID As String
        Public Property Versao As String
        Public Property Modelo As String
        Public Property Ambiente As String
        Public Property URL As String
        Public Property Classe As String

    End Class

End Class
