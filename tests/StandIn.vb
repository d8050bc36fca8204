''' <summary>
''' The SQL Server stand-in, started in-process on a free port with a fresh database file, shared by
''' every test class of the "db" collection.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Private ReadOnly _file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly _server As SqlServer.TdsServer
    Public ReadOnly DB As TPCommonDB.MSSQLServer.DBParameters

    Public Sub New()
        _server = New SqlServer.TdsServer(0, _file)
        DB = New TPCommonDB.MSSQLServer.DBParameters With {.Server = "127.0.0.1," & _server.Port, .Database = "TPPos", .User = "sa", .Password = "tppos"}
    End Sub

    ''' <summary>
    ''' Runs one statement with its values as @p0, @p1 and so on; gives the first column of the first row.
    ''' </summary>
    Public Function Exec(SQL As String, ParamArray Values As Object()) As Object
        Using conn As SqlConnection = New TPCommonDB.MSSQLServer().OpenDBConn(DB, 10, 30), cmd As New SqlCommand(SQL, conn)
            For i As Integer = 0 To Values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A section of the test's own, shipped disabled: an encrypted '0' under its own Codice.</summary>
    Public Sub AddSection(Codice As Gestioni.CodiciGestione)
        Exec("INSERT OR IGNORE INTO Gestioni (IDModulo, Codice, Descrizione, CodAbilitazione) VALUES (1, @p0, 'Test', ENCRYPTBYPASSPHRASE(CAST(@p0 AS NVARCHAR), '0'))", CInt(Codice))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SqlConnection.ClearAllPools()
        _server.Dispose()
        File.Delete(_file)
    End Sub

End Class

<CollectionDefinition("db")>
Public Class DBCollection
    Implements ICollectionFixture(Of StandIn)
End Class
