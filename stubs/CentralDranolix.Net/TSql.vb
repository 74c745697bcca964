' Stand-in for the maker's data library (CentralDranolix.Net): translates the T-SQL constructs
' that the program sends (TOP, ISNULL, DB..T, OUTER APPLY, UPDATE ... FROM, EXEC) to PostgreSQL.
' Quoted literals are set aside first, so nothing inside them is touched.
Friend Module TSql

    Private Const Mark As Char = ChrW(1)

    Public Function Translate(ByVal sql As String) As String
        Dim literals As New List(Of String)
        Dim s = Protect(sql, literals)
        s = Regex.Replace(s, "\b(CRP0001|CTE|GERAL|NFE)(\.dbo\.|\.\.)", "$1.", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bISNULL\s*\(", "COALESCE(", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\b(\d+)(AND|OR)\b", "$1 $2", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "^\s*EXEC\s+(\w+)\s+(.*?)\s*;?\s*$", "SELECT $1($2)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        s = MoveTop(s)
        s = OuterApply(s)
        s = UpdateFrom(s)
        Return Restore(s, literals)
    End Function

    ''' <summary>Replaces each quoted literal by a mark and drops -- comments.</summary>
    Private Function Protect(ByVal sql As String, ByVal literals As List(Of String)) As String
        Return Regex.Replace(sql, "'(?:[^']|'')*'|--[^\r\n]*",
            Function(m)
                If m.Value.StartsWith("--") Then Return ""
                literals.Add(m.Value)
                Return Mark & (literals.Count - 1).ToString() & Mark
            End Function)
    End Function

    Private Function Restore(ByVal s As String, ByVal literals As List(Of String)) As String
        Return Regex.Replace(s, Mark & "(\d+)" & Mark, Function(m) literals(CInt(m.Groups(1).Value)))
    End Function

    ''' <summary>SELECT TOP n ... becomes SELECT ... LIMIT n at the end of the same level.</summary>
    Private Function MoveTop(ByVal s As String) As String
        Dim m = Regex.Match(s, "\bTOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        Do While m.Success
            Dim start = m.Index + m.Length
            Dim finish = ClosingParen(s, start)
            Do While finish > start AndAlso (Char.IsWhiteSpace(s(finish - 1)) OrElse s(finish - 1) = ";"c)
                finish -= 1
            Loop
            s = s.Substring(0, m.Index) & s.Substring(start, finish - start) & " LIMIT " & m.Groups(1).Value & s.Substring(finish)
            m = Regex.Match(s, "\bTOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
        Loop
        Return s
    End Function

    ''' <summary>The position of the parenthesis that closes the level open at start, or the end.</summary>
    Private Function ClosingParen(ByVal s As String, ByVal start As Integer) As Integer
        Dim depth = 0
        For i = start To s.Length - 1
            If s(i) = "("c Then depth += 1
            If s(i) = ")"c Then
                If depth = 0 Then Return i
                depth -= 1
            End If
        Next
        Return s.Length
    End Function

    ''' <summary>OUTER APPLY (...) alias becomes LEFT JOIN LATERAL (...) alias ON TRUE.</summary>
    Private Function OuterApply(ByVal s As String) As String
        Dim m = Regex.Match(s, "\bOUTER\s+APPLY\s*\(", RegexOptions.IgnoreCase)
        Do While m.Success
            Dim close = ClosingParen(s, m.Index + m.Length)
            Dim aliasName = Regex.Match(s.Substring(close + 1), "^\s*(AS\s+)?\w+")
            Dim after = close + 1 + aliasName.Length
            s = s.Substring(0, m.Index) & "LEFT JOIN LATERAL (" & s.Substring(m.Index + m.Length, after - m.Index - m.Length) & " ON TRUE" & s.Substring(after)
            m = Regex.Match(s, "\bOUTER\s+APPLY\s*\(", RegexOptions.IgnoreCase)
        Loop
        Return s
    End Function

    ''' <summary>The three UPDATE ... FROM forms the program sends.</summary>
    Private Function UpdateFrom(ByVal s As String) As String
        Dim m = Regex.Match(s, "^\s*UPDATE\s+(\S+)\s+(SET\s.*?)\s+FROM\s+(\S+)(?:\s+AS\s+(\w+))?\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If Not m.Success Then Return s
        Dim target = m.Groups(1).Value & If(m.Groups(4).Success, " AS " & m.Groups(4).Value, "")
        Dim rest = m.Groups(5).Value
        Dim join = Regex.Match(rest, "^INNER\s+JOIN\s+(.*?)\s+ON\s+(.*?)\s+WHERE\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If join.Success Then Return "UPDATE " & target & " " & m.Groups(2).Value & " FROM " & join.Groups(1).Value & " WHERE " & join.Groups(2).Value & " AND (" & join.Groups(3).Value & ")"
        join = Regex.Match(rest, "^FULL\s+OUTER\s+JOIN\s+(\S+)\s+ON\s+(.*?)\s+WHERE\s+\S+\s+IS\s+NULL\s+AND\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If join.Success Then Return "UPDATE " & target & " " & m.Groups(2).Value & " WHERE NOT EXISTS (SELECT 1 FROM " & join.Groups(1).Value & " WHERE " & join.Groups(2).Value & ") AND " & join.Groups(3).Value
        Return "UPDATE " & target & " " & m.Groups(2).Value & " " & rest
    End Function

    ''' <summary>Splits a batch on the semicolons outside literals.</summary>
    Public Function SplitStatements(ByVal sql As String) As List(Of String)
        Dim literals As New List(Of String)
        Return Protect(sql, literals).Split(";"c).Where(Function(p) p.Trim() <> "").Select(Function(p) Restore(p, literals)).ToList()
    End Function

    Public Function ReplaceVariables(ByVal sql As String, ByVal vars As Dictionary(Of String, String)) As String
        Dim literals As New List(Of String)
        Dim s = Regex.Replace(Protect(sql, literals), "@\w+", Function(m) If(vars.ContainsKey(m.Value), vars(m.Value), m.Value))
        Return Restore(s, literals)
    End Function
End Module
