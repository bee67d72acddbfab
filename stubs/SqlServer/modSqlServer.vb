''' <summary>
''' Stand-in for SQL Server: SqlServer.exe port database.db serves the SQLite file on 127.0.0.1.
''' </summary>
Module modSqlServer
    Sub Main(ByVal strArgs() As String)
        Dim objServidor As New claSqlServer(CInt(strArgs(0)), strArgs(1))
        objServidor.Iniciar()
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
