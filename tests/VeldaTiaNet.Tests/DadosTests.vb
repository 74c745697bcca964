''' <summary>The data library stand-in: the T-SQL the workers send runs on PostgreSQL, and the
''' pending field list turns into the UPDATE and INSERT text they splice.</summary>
Public Class DadosTests
    Private ReadOnly db As Connection = Conectar()
    Private ReadOnly cmd As Commander = NovoCommander()

    ''' <summary>
    ''' Each test drops, recreates and reseeds both tables. TesteMov holds Controle 1, 2, 3 with
    ''' Chave A, B, C and Status 0, NULL, 1; TesteDoc holds Controle 1 and 2.
    ''' </summary>
    Public Sub New()
        db.Execute("DROP TABLE IF EXISTS cte.TesteDoc; DROP TABLE IF EXISTS geral.TesteMov")
        db.Execute("CREATE TABLE cte.TesteDoc (Controle float8, Texto text, DataAlt timestamp, OperadorAlt int)")
        db.Execute("CREATE TABLE geral.TesteMov (Controle float8, Chave text, Valor numeric, Quando timestamp, Status smallint, DataAlt timestamp, OperadorAlt int)")
        db.Execute("INSERT INTO geral.TesteMov (Controle, Chave, Status) VALUES (1, 'A', 0), (2, 'B', NULL), (3, 'C', 1)")
        db.Execute("INSERT INTO cte.TesteDoc (Controle) VALUES (1), (2)")
    End Sub

    <Fact>
    Public Sub TopIsNullAndDatabasePrefixesRunOnPostgreSQL()
        ' TOP 1 with descending Controle picks row 3, and both GERAL.dbo and GERAL.. must resolve
        ' to the geral schema.
        Assert.Equal("C", Valor(db, "SELECT TOP 1 Chave AS v FROM GERAL.dbo.TesteMov ORDER BY Controle DESC"))
        ' ISNULL maps row 2's NULL to 0, so rows 1 and 2 are counted.
        Assert.Equal(2, CInt(Valor(db, "SELECT COUNT(*) AS v FROM GERAL..TesteMov WHERE ISNULL(Status, 0) = 0")))
        ' The missing space in 2AND and the TOP 1 inside a string literal must pass through
        ' unchanged.
        Assert.Equal("B", Valor(db, "SELECT Chave AS v FROM TesteMov WHERE Controle = 2AND Chave <> 'TOP 1 x'"))
    End Sub

    <Fact>
    Public Sub OuterApplyKeepsRowsWithoutMatchAndTakesTheTopOne()
        Dim rs As New Recordset
        ' For M.Controle 1, 2 and 3, the latest TesteDoc at or below it is 1, 2 and 2; CTE.. must
        ' resolve to the cte schema.
        rs.Open("SELECT M.Chave, D.Controle AS Doc FROM TesteMov M OUTER APPLY (SELECT TOP 1 Controle FROM CTE..TesteDoc WHERE TesteDoc.Controle <= M.Controle ORDER BY Controle DESC) D ORDER BY M.Controle", db)
        Assert.Equal(3, rs.RecordCount)
        rs.MoveNext()
        ' The lowercase doc finds the Doc column, and AbsolutePosition is 1 after one MoveNext, so
        ' positions count from zero.
        Assert.Equal(2.0, rs.Fields("doc"))
        Assert.Equal(1, rs.AbsolutePosition)
    End Sub

    <Fact>
    Public Sub UpdateFromJoinAliasAndMissingRowForms()
        ' The join keeps only Chave B, so only TesteDoc Controle 2 gets j.
        db.Execute("UPDATE CTE..TesteDoc SET Texto = 'j' FROM CTE..TesteDoc AS TesteDoc INNER JOIN GERAL.dbo.TesteMov AS TesteMov ON TesteDoc.Controle = TesteMov.Controle WHERE TesteMov.Chave = 'B'")
        Assert.Equal("j", Valor(db, "SELECT Texto AS v FROM cte.TesteDoc WHERE Controle = 2"))
        ' The alias Doc is referred to as doc, so alias matching ignores case.
        db.Execute("UPDATE CTE..TesteDoc SET Texto = 'a' FROM CTE..TesteDoc AS Doc WHERE doc.Controle = 1")
        Assert.Equal("a", Valor(db, "SELECT Texto AS v FROM cte.TesteDoc WHERE Controle = 1"))
        ' Only TesteMov row 3 has no TesteDoc partner, so only C gets Status 2.
        db.Execute("update TesteMov set Status = 2 from TesteMov full outer join CTE..TesteDoc on TesteMov.controle = TesteDoc.controle where TesteDoc.controle is null and TesteMov.Controle > 0")
        Assert.Equal("C", Valor(db, "SELECT Chave AS v FROM TesteMov WHERE Status = 2"))
    End Sub

    <Fact>
    Public Sub DeclareBatchGivesEachInsertAFreshControle()
        Dim sql = "DECLARE @Controle FLOAT;" & vbCrLf
        For Each chave In {"X;1", "Y"}
            ' Each EXEC fills @Controle before its INSERT, and the semicolon inside 'X;1' must not
            ' split the statement.
            sql &= "EXEC RetornaIDTerminal 1, @Controle OUTPUT;" & vbCrLf & "INSERT INTO TesteMov (Controle, Chave) VALUES (@Controle, '" & chave & "');" & vbCrLf
        Next
        db.Execute(sql)
        ' Both new Controle values must be distinct and above the seeded 3.
        Assert.Equal(2, CInt(Valor(db, "SELECT COUNT(DISTINCT Controle) AS v FROM TesteMov WHERE Chave IN ('X;1', 'Y') AND Controle > 3")))
    End Sub

    <Fact>
    Public Sub TableInsertAndExecProcedure()
        Dim rs As New Recordset
        rs.Add("Chave", "N", Recordset.TP.Texto)
        ' The table form assigns Controle itself, so two identical inserts give two distinct
        ' values.
        db.Execute("TesteMov", rs, cmd.IDTerminal)
        db.Execute("TesteMov", rs, cmd.IDTerminal)
        Assert.Equal(2, CInt(Valor(db, "SELECT COUNT(DISTINCT Controle) AS v FROM TesteMov WHERE Chave = 'N'")))
        ' Comments between the arguments and the quoted '77' must still reach HistoricoPedido as
        ' ControleNota 77.
        db.Execute("EXEC GravaHistoricoPedido 1/*Operador*/, 1/*Terminal*/, '77'/*ControleNota*/, 5/*NovoStatus*/, 1, 'x', 0")
        Assert.Equal(5, CInt(Valor(db, "SELECT NovoStatus AS v FROM HistoricoPedido WHERE ControleNota = 77")))
    End Sub

    <Fact>
    Public Sub PendingFieldsBecomeSqlLiterals()
        Dim rs As New Recordset
        rs.Add("Chave", "velho")
        rs.Add("")
        rs.Add("Chave", "d'Ávila", Recordset.TP.tpString)
        rs.Add("Valor", "1500,75", Recordset.TP.Numero)
        rs.Add("Quando", "2024-05-01T10:00:00-03:00", Recordset.TP.DateTime)
        rs.Add("Status", DBNull.Value, Recordset.TP.Numero)
        ' The expected text has no Chave = 'velho', so only the pairs added after the empty Add
        ' appear. Quotes are doubled, the comma decimal becomes a point, the offset is dropped
        ' with the clock time kept, and DBNull becomes NULL.
        Assert.Equal("SET Chave = 'd''Ávila', Valor = 1500.75, Quando = '2024-05-01 10:00:00', Status = NULL", rs.Update(False))
        ' The alteration date and operator are added here, and the read-back expects operator 1.
        cmd.AtribuirDataOperador(rs)
        db.Execute("INSERT INTO TesteMov " & rs.Insert(False))
        rs.Open("SELECT * FROM TesteMov WHERE VALOR = 1500.75", db)
        Assert.Equal("d'Ávila", rs("chave"))
        Assert.Equal(New Date(2024, 5, 1, 10, 0, 0), rs!QUANDO)
        Assert.True(IsDBNull(rs.Fields("Status")))
        Assert.Equal(1, rs.Fields("OperadorAlt"))
    End Sub

    <Fact>
    Public Sub ValNullAndSettings()
        ' A null with the "**" default must act as zero in arithmetic, while a non-null value
        ' comes back as it is.
        Assert.Equal(1, cmd.ValNull(DBNull.Value, "**") + 1)
        Assert.Equal("7", cmd.ValNull("7", "**"))
        cmd.GravaEntradaPadrao("TesteChave", "x", db)
        ' After this second write with an empty value, reading the key back through ValNull must
        ' give 0 rather than x.
        cmd.GravaEntradaPadrao("TesteChave", "", db, 0)
        Assert.Equal(0, cmd.ValNull(cmd.BuscaEntradaPadrao("TesteChave", db), 0))
    End Sub
End Class
