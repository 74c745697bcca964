' Stand-in for the maker's data library (CentralDranolix.Net), which cannot be had here:
' a connection that hands the program's T-SQL to PostgreSQL through Npgsql.
Public Class Connection
    Public Property Server As String
    Public Property Database As String
    Public Property uid As String
    Public Property pwd As String

    Friend Cn As NpgsqlConnection

    Public Sub Open()
        Cn = New NpgsqlConnection(String.Format("Host={0};Database={1};Username={2};Password={3};Search Path=geral;Pooling=false", Server, Database, uid, pwd))
        Cn.Open()
    End Sub

    ''' <summary>Runs a statement; the one DECLARE batch runs statement by statement with its variables.</summary>
    Public Function Execute(ByVal sql As String) As Integer
        If Not Regex.IsMatch(sql, "^\s*DECLARE\s", RegexOptions.IgnoreCase) Then Return Run(TSql.Translate(sql))
        Dim vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim count = 0
        For Each part In TSql.SplitStatements(sql)
            Dim m = Regex.Match(part, "^\s*DECLARE\s+(@\w+)", RegexOptions.IgnoreCase)
            If m.Success Then
                vars(m.Groups(1).Value) = "NULL"
                Continue For
            End If
            m = Regex.Match(part, "^\s*EXEC\s+(\w+)\s+(.*?),\s*(@\w+)\s+OUTPUT\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then
                Using cmd As New NpgsqlCommand("SELECT " & m.Groups(1).Value & "(" & m.Groups(2).Value & ")", Cn)
                    vars(m.Groups(3).Value) = Convert.ToString(cmd.ExecuteScalar(), CultureInfo.InvariantCulture)
                End Using
                Continue For
            End If
            count += Run(TSql.Translate(TSql.ReplaceVariables(part, vars)))
        Next
        Return count
    End Function

    ''' <summary>Inserts the pending fields of rs as a new row of the table, with a fresh Controle.</summary>
    Public Function Execute(ByVal table As String, ByVal rs As Recordset, ByVal terminal As Integer, Optional ByVal db As String = "", Optional ByVal b As Boolean = False) As Integer
        If db <> "" Then table = db & ".." & table
        Using cmd As New NpgsqlCommand("SELECT RetornaIDTerminal(@t)", Cn)
            cmd.Parameters.AddWithValue("t", terminal)
            Dim controle = Convert.ToDouble(cmd.ExecuteScalar())
            Return Execute("INSERT INTO " & table & " " & rs.Insert(False, controle))
        End Using
    End Function

    Private Function Run(ByVal sql As String) As Integer
        Using cmd As New NpgsqlCommand(sql, Cn)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function
End Class
