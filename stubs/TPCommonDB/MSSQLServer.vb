''' <summary>
''' Stand-in for the maker's TPCommonDB.MSSQLServer: the members that TPPosConfigurazioni calls, doing
''' their work through System.Data.SqlClient.
''' </summary>
Public Class MSSQLServer

    ''' <summary>
    ''' What a connection needs, filled by the caller. Server is "host,port".
    ''' </summary>
    Public Class DBParameters
        Public Server As String
        Public Database As String
        Public User As String
        Public Password As String
    End Class

    Public Enum ReturnValueType
        None
        [Integer]
        Recordset
    End Enum

    ''' <summary>
    ''' A stored procedure call. The parameters named TimeStampParam and IDParam are outputs (an 8-byte
    ''' rowversion and an Integer id), whose values come back in TimeStampFieldValue and IDFieldValue.
    ''' </summary>
    Public Class StoredProcedureProperty
        Public Name As String
        Public TimeStampParam As String
        Public IDParam As String
        Public Property ParametersName As String()
        Public Property ParametersValue As Object()
        Public Property IDFieldValue As Object
        Public Property TimeStampFieldValue As Object

        Public Sub New(Name As String, Optional TimeStampParam As String = Nothing, Optional IDParam As String = Nothing)
            Me.Name = Name
            Me.TimeStampParam = TimeStampParam
            Me.IDParam = IDParam
        End Sub
    End Class

    Public Function OpenDBConn(DBParams As DBParameters, MaxPoolSize As Integer, ConnectTimeout As Integer) As SqlConnection
        Dim csb As New SqlConnectionStringBuilder With {
            .DataSource = DBParams.Server,
            .InitialCatalog = DBParams.Database,
            .UserID = DBParams.User,
            .Password = DBParams.Password,
            .Encrypt = False,
            .MaxPoolSize = MaxPoolSize,
            .ConnectTimeout = ConnectTimeout}
        Dim conn As New SqlConnection(csb.ConnectionString)
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Key is one column name, an array of names or Nothing; it becomes the table's PrimaryKey.
    ''' </summary>
    Public Function GetDataTable(SQL As String, Conn As SqlConnection, Key As Object, Timeout As Integer) As DataTable
        Dim dt As New DataTable
        Using cmd As New SqlCommand(SQL, Conn) With {.CommandTimeout = Timeout}, da As New SqlDataAdapter(cmd)
            da.Fill(dt)
        End Using
        If Key IsNot Nothing Then
            Dim keys As String() = If(TypeOf Key Is String, {CStr(Key)}, CType(Key, String()))
            dt.PrimaryKey = Array.ConvertAll(keys, Function(k) dt.Columns(k))
        End If
        Return dt
    End Function

    Public Function GetHashTable(SQL As String, KeyField As String, ValueField As String, Conn As SqlConnection) As Hashtable
        Dim ht As New Hashtable
        Using cmd As New SqlCommand(SQL, Conn), dr As SqlDataReader = cmd.ExecuteReader()
            While dr.Read()
                ht(dr(KeyField)) = dr(ValueField)
            End While
        End Using
        Return ht
    End Function

    Public Function ExecuteScalar(SQL As String, Conn As SqlConnection) As Object
        Using cmd As New SqlCommand(SQL, Conn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Function ExecuteReader(SQL As String, Conn As SqlConnection, Behavior As CommandBehavior, Timeout As Integer) As SqlDataReader
        Using cmd As New SqlCommand(SQL, Conn) With {.CommandTimeout = Timeout}
            Return cmd.ExecuteReader(Behavior)
        End Using
    End Function

    ''' <summary>
    ''' Gives the procedure's return value (Integer), its open SqlDataReader (Recordset) or Nothing.
    ''' </summary>
    Public Function ExecStoredProcedure(SP As StoredProcedureProperty, Conn As SqlConnection, ReturnType As ReturnValueType, Timeout As Integer) As Object
        Using cmd As New SqlCommand(SP.Name, Conn) With {.CommandType = CommandType.StoredProcedure, .CommandTimeout = Timeout}
            Dim ts As SqlParameter = Nothing, id As SqlParameter = Nothing
            For i As Integer = 0 To If(SP.ParametersName?.Length, 0) - 1
                Dim p As SqlParameter = cmd.Parameters.AddWithValue(SP.ParametersName(i), If(SP.ParametersValue(i), DBNull.Value))
                If String.Equals(p.ParameterName, SP.TimeStampParam, StringComparison.OrdinalIgnoreCase) Then
                    p.SqlDbType = SqlDbType.Timestamp
                    p.Direction = ParameterDirection.Output
                    ts = p
                ElseIf String.Equals(p.ParameterName, SP.IDParam, StringComparison.OrdinalIgnoreCase) Then
                    p.SqlDbType = SqlDbType.Int
                    p.Direction = ParameterDirection.InputOutput
                    id = p
                End If
            Next
            Dim ret As SqlParameter = cmd.Parameters.Add("@RETURN_VALUE", SqlDbType.Int)
            ret.Direction = ParameterDirection.ReturnValue

            If ReturnType = ReturnValueType.Recordset Then Return cmd.ExecuteReader()
            cmd.ExecuteNonQuery()
            If ts IsNot Nothing Then SP.TimeStampFieldValue = ts.Value
            If id IsNot Nothing Then SP.IDFieldValue = id.Value
            Return If(ReturnType = ReturnValueType.Integer, ret.Value, Nothing)
        End Using
    End Function

End Class
