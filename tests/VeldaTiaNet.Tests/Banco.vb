Imports System.Configuration

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The database and Commander the tests run the workers with, as the start makes them.
''' VELDATIA_DB and VELDATIA_CAMINHO override the configured database and folder.</summary>
Public Module Banco
    ' Read once: on Mono, the first SOAP proxy call installs System.Web's configuration, and AppSettings reads come back empty after it.
    Private ReadOnly Configurado As New Specialized.NameValueCollection(ConfigurationManager.AppSettings)

    Public Function Setting(ByVal key As String) As String
        Return If(Environment.GetEnvironmentVariable("VELDATIA_" & If(key = "Database", "DB", key.ToUpper())), Configurado(key))
    End Function

    Public Function Conectar() As Connection
        Dim db As New Connection With {.Server = Setting("Server"), .Database = Setting("Database"), .uid = Setting("uid"), .pwd = Setting("pwd")}
        db.Open()
        Return db
    End Function

    Public Function NovoCommander() As Commander
        Return New Commander With {.Caminho = Setting("Caminho"), .IDTerminal = 1, .Operador = 1}
    End Function

    ''' <summary>The column v of the first row of the query, or Nothing.</summary>
    Public Function Valor(ByVal db As Connection, ByVal sql As String) As Object
        Dim rs As New Recordset
        rs.Open(sql, db)
        Return If(rs.EOF, Nothing, rs.Fields("v"))
    End Function
End Module
