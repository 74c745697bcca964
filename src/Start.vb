Imports System.Configuration

''' <summary>The start: opens the database, creates each worker once and runs their passes.</summary>
Module Start
    ''' <summary>
    ''' Settings are read once; one connection and one Commander are shared by every worker. A
    ''' non-numeric IDTerminal or Operador throws before any worker runs.
    ''' </summary>
    Sub Main()
        Dim settings = ConfigurationManager.AppSettings
        Dim db As New CentralDranolix.Net.Connection With {.Server = settings("Server"), .Database = settings("Database"), .uid = settings("uid"), .pwd = settings("pwd")}
        db.Open()
        Dim commander As New CentralDranolix.Net.Commander With {.Caminho = settings("Caminho"), .IDTerminal = CInt(settings("IDTerminal")), .Operador = CInt(settings("Operador"))}
        ' Workers are held as Object, so Processa is late-bound; AverbaATeM takes its two
        ' arguments in reverse order.
        Dim workers As New List(Of Object) From {
            New CIOT_Target(db, commander),
            New CIOT_ANTT(db, commander),
            New CIOT_NDD(db, commander),
            New ComprovanteEntrega(db, commander),
            New AverbaATeM(commander, db),
            New Lognex(db, commander),
            New SimFrete(db, commander),
            New MDFE(db, commander),
            New CIOT_eFrete(db, commander)
        }
        ' An exception from any Processa ends the loop and the program. The pause follows each
        ' full pass: 30 gives 30000 ms, and a missing setting gives no pause.
        Do
            For Each worker In workers
                worker.Processa()
            Next
            Threading.Thread.Sleep(1000 * CInt(settings("SegundosEntrePassadas")))
        Loop
    End Sub
End Module
