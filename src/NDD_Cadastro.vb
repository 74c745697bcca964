' Holds registration data for a person or company: name, phone, email, integer type, state
' registration, address, individual data and a list of company data entries. The phone setter
' normalizes input, and the constructor starts dadosPJ as an empty list.
Option Compare Text

Public Class NDD_Cadastro
    Property nomeRazao As String

    Private _telefone As String
    Public Property telefone As String
        Get
            Return _telefone
        End Get
        Set(value As String)
            ' Strips dashes, spaces and parentheses, then keeps at most the last 11 characters, so
            ' "+55 (11) 98765-4321" becomes "+5511987654321" and then "11987654321".
            _telefone = Right(Trim(Replace(Replace(Replace(Replace(value, "-", ""), " ", ""), "(", ""), ")", "")), 11)
        End Set
    End Property


    Public Property email As String

    Public Property tipo As Integer

    Property inscEstadual As String
    Property atividadePrincipal As String
    Property formaConstituicao As String
    Property dataConstituicao As String

    Public Property endereco As NDD_Endereco

    Public Property dadosPF As NDD_DadosPF

    Public Property dadosPJ As List(Of NDD_DadosPJ)

    ''' <summary>
    ''' Because dadosPJ starts empty, callers can add entries without a null check.
    ''' </summary>
    Sub New()
        dadosPJ = New List(Of NDD_DadosPJ)
    End Sub

End Class
