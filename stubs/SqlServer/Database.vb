''' <summary>
''' Stands in for SQL Server: one client's SQLite connection to the stand-in's database. It creates the
''' database from Database.sql when the file is missing, turns the T-SQL that the library sends into
''' SQLite, and runs each request in a transaction of its own.
''' </summary>
Public Class Database
    Implements IDisposable

    ''' <summary>One result set, read whole, with the TDS type of each column.</summary>
    Public Class ResultSet
        Public Names As New List(Of String)
        Public Types As New List(Of TdsType)
        Public Rows As New List(Of Object())
    End Class

    Private ReadOnly _conn As SqliteConnection

    Public Sub New(File As String)
        Dim isNew As Boolean = Not IO.File.Exists(File)
        _conn = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = File, .Pooling = False}.ToString())
        _conn.Open()
        _conn.CreateFunction(Of Object, Object, Byte())("ENCRYPTBYPASSPHRASE", AddressOf EncryptByPassPhrase)
        _conn.CreateFunction(Of Object, Object, Byte())("DECRYPTBYPASSPHRASE", AddressOf DecryptByPassPhrase)
        _conn.CreateFunction(Of String, Object)("RAISERROR", AddressOf RaiseError)
        If isNew Then
            Using s As New StreamReader(GetType(Database).Assembly.GetManifestResourceStream("Database.sql")), cmd As SqliteCommand = _conn.CreateCommand()
                cmd.CommandText = s.ReadToEnd()
                cmd.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The text of a stored procedure: SQLite statements with @parameters, kept in the StoredProcedure table.
    ''' </summary>
    Public Function ProcedureBody(Name As String) As String
        Using cmd As SqliteCommand = _conn.CreateCommand()
            cmd.CommandText = "SELECT Body FROM StoredProcedure WHERE Name = @Name"
            cmd.Parameters.AddWithValue("@Name", Name)
            Dim body As Object = cmd.ExecuteScalar()
            If body Is Nothing Then Throw New InvalidOperationException("Could not find stored procedure '" & Name & "'.")
            Return CStr(body)
        End Using
    End Function

    ''' <summary>
    ''' Runs the statements with their parameters; all of them take effect or, on an error, none.
    ''' </summary>
    Public Function Run(SQL As String, Parameters As IEnumerable(Of KeyValuePair(Of String, Object)), ByRef RecordsAffected As Integer) As List(Of ResultSet)
        Dim results As New List(Of ResultSet)
        Using tx As SqliteTransaction = _conn.BeginTransaction(), cmd As SqliteCommand = _conn.CreateCommand()
            cmd.Transaction = tx
            cmd.CommandText = Translate(SQL)
            For Each p In Parameters
                cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value))
            Next
            Using r As SqliteDataReader = cmd.ExecuteReader()
                Do
                    If r.FieldCount > 0 Then results.Add(ReadResult(r))
                Loop While r.NextResult()
                RecordsAffected = Math.Max(r.RecordsAffected, 0)
            End Using
            tx.Commit()
        End Using
        Return results
    End Function

    Private Shared Function ReadResult(r As SqliteDataReader) As ResultSet
        Dim rs As New ResultSet
        Dim declared(r.FieldCount - 1) As String
        For i As Integer = 0 To r.FieldCount - 1
            rs.Names.Add(r.GetName(i))
            Try
                declared(i) = r.GetDataTypeName(i)
            Catch ex As InvalidOperationException
                declared(i) = Nothing
            End Try
        Next
        While r.Read()
            Dim row(r.FieldCount - 1) As Object
            r.GetValues(row)
            rs.Rows.Add(row)
        End While
        For i As Integer = 0 To r.FieldCount - 1
            Dim c As Integer = i
            rs.Types.Add(TdsType.ForColumn(declared(i), rs.Rows.Select(Function(row) row(c))))
        Next
        Return rs
    End Function

    ''' <summary>
    ''' The T-SQL that the library's own statements use: SELECT TOP n and VARCHAR(MAX).
    ''' </summary>
    Public Shared Function Translate(SQL As String) As String
        SQL = Regex.Replace(SQL, "VARCHAR\s*\(\s*MAX\s*\)", "TEXT", RegexOptions.IgnoreCase)
        Dim top As Match = Regex.Match(SQL, "^\s*SELECT\s+TOP\s+(\d+)\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If top.Success Then SQL = "SELECT " & top.Groups(2).Value & " LIMIT " & top.Groups(1).Value
        Return SQL
    End Function

#Region "Functions"
    Private Shared Function RaiseError(Message As String) As Object
        Throw New InvalidOperationException(Message)
    End Function

    Private Shared Function Bytes(Value As Object) As Byte()
        If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return Nothing
        Return If(TryCast(Value, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>The AES key of a passphrase; Nothing for NULL.</summary>
    Private Shared Function Key(PassPhrase As Object) As Byte()
        Dim pass As Byte() = Bytes(PassPhrase)
        Return If(pass Is Nothing, Nothing, SHA256.HashData(pass))
    End Function

    ''' <summary>
    ''' AES-GCM under the SHA-256 of the passphrase: nonce (12 bytes), tag (16), cipher text.
    ''' </summary>
    Private Shared Function EncryptByPassPhrase(PassPhrase As Object, Value As Object) As Byte()
        Dim plain As Byte() = Bytes(Value)
        Dim aesKey As Byte() = Key(PassPhrase)
        If plain Is Nothing OrElse aesKey Is Nothing Then Return Nothing
        Dim result(28 + plain.Length - 1) As Byte
        RandomNumberGenerator.Fill(result.AsSpan(0, 12))
        Using aes As New AesGcm(aesKey, 16)
            aes.Encrypt(result.AsSpan(0, 12), plain, result.AsSpan(28), result.AsSpan(12, 16))
        End Using
        Return result
    End Function

    ''' <summary>
    ''' NULL when the value is NULL or was not encrypted under this passphrase.
    ''' </summary>
    Private Shared Function DecryptByPassPhrase(PassPhrase As Object, Value As Object) As Byte()
        Dim data As Byte() = Bytes(Value)
        Dim aesKey As Byte() = Key(PassPhrase)
        If data Is Nothing OrElse data.Length < 28 OrElse aesKey Is Nothing Then Return Nothing
        Dim plain(data.Length - 28 - 1) As Byte
        Try
            Using aes As New AesGcm(aesKey, 16)
                aes.Decrypt(data.AsSpan(0, 12), data.AsSpan(28), data.AsSpan(12, 16), plain)
            End Using
        Catch ex As AuthenticationTagMismatchException
            Return Nothing
        End Try
        Return plain
    End Function
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _conn.Dispose()
    End Sub

End Class
