' Stand-in for the maker's data library (CentralDranolix.Net): the shared helpers and settings
' that the program's workers call through their Commander.
Public Class Commander
    Public Property Caminho As String
    Public Property IDTerminal As Integer
    Public Property Operador As Integer

    Public Sub New()
        Util.Current = Me
    End Sub

    ''' <summary>The default when the value is null or empty; the default "**" stands for 0.</summary>
    Public Function ValNull(ByVal value As Object, ByVal [default] As Object) As Object
        If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
            If TypeOf [default] Is String AndAlso CStr([default]) = "**" Then Return 0
            Return [default]
        End If
        Return value
    End Function

    ''' <summary>Appends the audit fields of the change to the pending list.</summary>
    Public Sub AtribuirDataOperador(ByVal rs As Recordset)
        rs.Add("DataAlt", Now, Recordset.TP.DateTime)
        rs.Add("OperadorAlt", Operador, Recordset.TP.Numero)
    End Sub

    Public Function SoNumeros(ByVal value As Object, Optional ByVal extra As String = "") As String
        Return Regex.Replace(If(value Is Nothing OrElse IsDBNull(value), "", value.ToString()), "[^0-9" & Regex.Escape(extra) & "]", "")
    End Function

    ''' <summary>The CPF or CNPJ without its mask.</summary>
    Public Function TrataMascaraDocumento(ByVal document As Object) As String
        Return SoNumeros(document)
    End Function

    ''' <summary>The stored setting of the key, or "" when there is none.</summary>
    Public Function BuscaEntradaPadrao(ByVal key As String, ByVal conn As Connection) As String
        Using cmd As New NpgsqlCommand("SELECT Dado FROM geral.ConfigRelatorio WHERE Chave = @k", conn.Cn)
            cmd.Parameters.AddWithValue("k", key)
            Return Convert.ToString(cmd.ExecuteScalar())
        End Using
    End Function

    Public Sub GravaEntradaPadrao(ByVal key As String, ByVal value As Object, ByVal conn As Connection, Optional ByVal x As Integer = 0)
        Using cmd As New NpgsqlCommand("INSERT INTO geral.ConfigRelatorio (Chave, Dado) VALUES (@k, @d) ON CONFLICT (Chave) DO UPDATE SET Dado = @d", conn.Cn)
            cmd.Parameters.AddWithValue("k", key)
            cmd.Parameters.AddWithValue("d", Convert.ToString(value))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Exclusao(ByVal table As String, ByVal where As String, ByVal conn As Connection, Optional ByVal db As String = "")
        conn.Execute("DELETE FROM " & If(db = "", "", db & "..") & table & where)
    End Sub

    ''' <summary>Records the PDF written for a document in Arquivo.</summary>
    Public Sub SalvaDOCEPDF(ByVal controle As Object, ByVal tipo As String, ByVal path As String, ByVal conn As Connection, ByVal commander As Commander)
        Using cmd As New NpgsqlCommand("INSERT INTO geral.Arquivo (Origem, Controle, Arquivo) VALUES (@o, @c, @a)", conn.Cn)
            cmd.Parameters.AddWithValue("o", tipo)
            cmd.Parameters.AddWithValue("c", Convert.ToDouble(controle))
            cmd.Parameters.AddWithValue("a", path)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
