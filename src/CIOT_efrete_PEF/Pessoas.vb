Imports System.Xml.Serialization

Namespace CIOT_efrete_PEF
''' <summary>
''' The parties of an operation that the request and OperacaoTransporte carry besides Contratante.
''' All of their members come from Pessoa.
''' </summary>
<Serializable(), XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
Partial Public Class Destinatario
    Inherits Pessoa
End Class

<Serializable(), XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
Partial Public Class Subcontratante
    Inherits Pessoa
End Class

<Serializable(), XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
Partial Public Class Consignatario
    Inherits Pessoa
End Class

<Serializable(), XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
Partial Public Class TomadorServico
    Inherits Pessoa
End Class

''' <summary>A party's address, in the shared efrete/objects namespace as Telefones.</summary>
<Serializable(), XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/objects")>
Partial Public Class Endereco
    Public Property Bairro As String
    Public Property Rua As String
    Public Property Numero As String
    Public Property Complemento As String
    Public Property CEP As String
    Public Property CodigoMunicipio As Integer
End Class

''' <summary>Named on Request's XmlInclude list; no operation of PefService sends it.</summary>
<Serializable(), XmlType(Namespace:="http://schemas.ipc.adm.br/efrete/pef/objects")>
Public Class AdicionarDadosBancariosRequest
    Inherits Request
End Class
End Namespace
