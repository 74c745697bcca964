' Stand-in for the maker's data library (CentralDranolix.Net): a buffered result set and the
' pending field list that the program turns into UPDATE and INSERT text.
Public Class Recordset

    Public Enum TP
        Auto = 0
        Padrao = 0
        Numero = 1
        NUMERIC = 1
        tpNumeric = 1
        TPN = 1
        Int = 1
        [Integer] = 1
        adInteger = 1
        db_int = 1
        cInteger = 1
        Valor = 1
        tpAutoInc = 1
        [Text] = 2
        Texto = 2
        tpString = 2
        [String] = 2
        adVarChar = 2
        VARCHAR = 2
        adChar = 2
        db_varchar = 2
        tpS = 2
        Descrever = 2
        DateTime = 3
        Data = 3
        tpDate = 3
        tpData = 3
        tpDateTime = 3
        tpD = 3
        DataHora = 3
        DateN = 3
        adDBTimeStamp = 3
        MEMO = 4
        tpMemo = 4
        LongText = 4
        LargeText = 4
        TPX = 4
        BM = 4
        Literal = 5
    End Enum

    Public Const TP_INTEGER As TP = TP.Numero
    Public Const TP_STRINGVALUE As TP = TP.Texto
    Public Const TP_DATE As TP = TP.DateTime
    Public Const TP_OTHER As TP = TP.Literal

    Public Enum RecordsetState
        Closed = 0
        Open = 1
    End Enum

    Private fNames As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    Private fRows As New List(Of Object())
    Private fPosition As Integer
    Private fPending As New List(Of KeyValuePair(Of String, String))

    Public Property State As RecordsetState

    Public Sub Open(ByVal sql As String, ByVal conn As Connection, Optional ByVal b As Boolean = False, Optional ByVal i1 As Integer = 0, Optional ByVal i2 As Integer = 0, Optional ByVal i3 As Integer = 0, Optional ByVal s As String = "")
        fNames.Clear()
        fRows.Clear()
        fPosition = 0
        Using cmd As New NpgsqlCommand(TSql.Translate(sql), conn.Cn)
            Using reader = cmd.ExecuteReader()
                For i = 0 To reader.FieldCount - 1
                    If Not fNames.ContainsKey(reader.GetName(i)) Then fNames.Add(reader.GetName(i), i)
                Next
                Do While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    fRows.Add(row)
                Loop
            End Using
        End Using
        State = RecordsetState.Open
    End Sub

    Public Sub Open(ByVal conn As Connection, ByVal sql As String)
        Open(sql, conn)
    End Sub

    Public Sub Close()
        fRows.Clear()
        State = RecordsetState.Closed
    End Sub

    Public ReadOnly Property Fields(ByVal name As String) As Object
        Get
            If EOF Then Throw New InvalidOperationException("BOF or EOF is True: there is no current row (" & name & ")")
            If Not fNames.ContainsKey(name) Then Throw New IndexOutOfRangeException("Field not found: " & name)
            Return fRows(fPosition)(fNames(name))
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return Fields(name)
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean
        Get
            Return fPosition >= fRows.Count
        End Get
    End Property

    Public ReadOnly Property RecordCount As Integer
        Get
            Return fRows.Count
        End Get
    End Property

    Public ReadOnly Property AbsolutePosition As Integer
        Get
            Return fPosition
        End Get
    End Property

    Public Sub MoveNext()
        fPosition += 1
    End Sub

    Public Sub MoveFirst()
        fPosition = 0
    End Sub

    ''' <summary>Adds a field to the pending list; an empty name clears the list.</summary>
    Public Sub Add(Optional ByVal name As String = "", Optional ByVal value As Object = Nothing, Optional ByVal kind As TP = TP.Auto)
        If name = "" Then
            Clear()
            Return
        End If
        fPending.RemoveAll(Function(p) String.Equals(p.Key, name, StringComparison.OrdinalIgnoreCase))
        fPending.Add(New KeyValuePair(Of String, String)(name, SqlLiteral(value, kind)))
    End Sub

    Public Sub Clear()
        fPending.Clear()
    End Sub

    ''' <summary>The pending fields as "SET c1 = v1, c2 = v2".</summary>
    Public Function Update(Optional ByVal b As Boolean = False) As String
        Return "SET " & String.Join(", ", fPending.Select(Function(p) p.Key & " = " & p.Value))
    End Function

    ''' <summary>The pending fields as "(c1, c2) VALUES (v1, v2)".</summary>
    Public Function Insert(Optional ByVal b As Boolean = False) As String
        Return "(" & String.Join(", ", fPending.Select(Function(p) p.Key)) & ") VALUES (" & String.Join(", ", fPending.Select(Function(p) p.Value)) & ")"
    End Function

    Friend Function Insert(ByVal b As Boolean, ByVal controle As Double) As String
        Return "(Controle, " & Insert(b).Substring(1).Replace(") VALUES (", ") VALUES (" & controle.ToString(CultureInfo.InvariantCulture) & ", ")
    End Function

    Friend Shared Function SqlLiteral(ByVal value As Object, ByVal kind As TP) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return "NULL"
        If kind = TP.Literal Then Return value.ToString()
        If kind = TP.Auto Then
            If TypeOf value Is String Then
                kind = TP.Texto
            ElseIf TypeOf value Is Date OrElse TypeOf value Is DateTimeOffset Then
                kind = TP.DateTime
            Else
                kind = TP.Numero
            End If
        End If
        If TypeOf value Is Boolean Then value = If(CBool(value), 1, 0)
        Select Case kind
            Case TP.Numero
                Dim text = Convert.ToString(value, CultureInfo.InvariantCulture).Trim()
                If TypeOf value IsNot String OrElse text.StartsWith("@") Then Return text
                If text = "" Then Return "NULL"
                Dim number As Double
                If Double.TryParse(text.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return text.Replace(",", ".")
                Return Quote(text)
            Case TP.DateTime
                Dim moment As DateTimeOffset
                If TypeOf value Is Date Then Return Quote(CDate(value).ToString("yyyy-MM-dd HH:mm:ss"))
                If TypeOf value Is DateTimeOffset Then Return Quote(CType(value, DateTimeOffset).ToString("yyyy-MM-dd HH:mm:ss"))
                Dim text = value.ToString().Trim()
                If text = "" Then Return "NULL"
                If text.Contains("T") AndAlso DateTimeOffset.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, moment) Then Return Quote(moment.ToString("yyyy-MM-dd HH:mm:ss"))
                Dim local As Date
                If Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, local) Then Return Quote(local.ToString("yyyy-MM-dd HH:mm:ss"))
                Return Quote(text)
            Case Else
                If TypeOf value Is Date Then Return Quote(CDate(value).ToString("yyyy-MM-dd HH:mm:ss"))
                Return Quote(Convert.ToString(value, CultureInfo.InvariantCulture))
        End Select
    End Function

    Private Shared Function Quote(ByVal text As String) As String
        Return "'" & text.Replace("'", "''") & "'"
    End Function
End Class
