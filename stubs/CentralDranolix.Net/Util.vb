' Stand-in for the maker's data library (CentralDranolix.Net): the helpers some files call
' unqualified, answered by the Commander the program created last.
Public Module Util
    Friend Current As Commander

    Public ReadOnly Property Caminho As String
        Get
            Return Current.Caminho
        End Get
    End Property

    Public Function ValNull(ByVal value As Object, ByVal [default] As Object) As Object
        Return Current.ValNull(value, [default])
    End Function

    Public Function SoNumeros(ByVal value As Object, Optional ByVal extra As String = "") As String
        Return Current.SoNumeros(value, extra)
    End Function

    Public Sub AtribuirDataOperador(ByVal rs As Recordset)
        Current.AtribuirDataOperador(rs)
    End Sub

    Public Sub Exclusao(ByVal table As String, ByVal where As String, ByVal conn As Connection, Optional ByVal db As String = "")
        Current.Exclusao(table, where, conn, db)
    End Sub
End Module

Public Module Assinatura
End Module
