''' <summary>
''' Loads localized text strings into a Hashtable mapping Codice to Testo, from a table whose name
''' gets the _EN suffix for English. The constructor opens a connection and fills the cache once.
''' GetText reads only that cache, while ItemList rereads the table on each call.
''' </summary>
Public Class LocGridStrings : Implements IDisposable
    Private _DBConn As SqlClient.SqlConnection = Nothing
    Private _dtLocGridStrings As Hashtable = Nothing

    Private _strTableName As String = "LocGridStrings"
    ReadOnly Property TableName As String
        Get
            Return _strTableName
        End Get
    End Property

#Region "Database"
    Public Const TableField_Codice As String = "Codice"
    Public Const TableField_Testo As String = "Testo"
#End Region

#Region "Metodi Lettura da DATABASE"
    ''' <summary>
    ''' The result is a Hashtable, which keeps no order, so Sort has no visible effect on the
    ''' returned entries. Filter is inserted verbatim as SQL text.
    ''' </summary>
    Function ItemList(Optional Filter As String = Nothing, Optional Sort As String = Nothing) As Hashtable
        Dim strSQL As String = String.Format("SELECT * FROM {0}", _strTableName)

        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= " ORDER BY " & Sort

        With New TPCommonDB.MSSQLServer
            Return .GetHashTable(strSQL, TableField_Codice, TableField_Testo, _DBConn)
        End With
    End Function
#End Region

#Region "Metodi di accesso"
    Function GetText(Codice As Long) As String
        ' The lookup key is boxed as Long, and Hashtable compares keys with Equals, so it matches
        ' only cached keys of the same type. The text is trimmed of surrounding spaces.
        Dim strTesto As String = _dtLocGridStrings(Codice).ToString.Trim
        If String.IsNullOrEmpty(strTesto) Then strTesto = String.Empty
        Return strTesto
    End Function
#End Region

#Region "Costanti"
    ''' <summary>
    ''' This code exceeds the Integer range, which is why GetText takes a Long key.
    ''' </summary>
    Public Const DocVend_RigaNotaImportDoc As Long = 850000000001
#End Region

#Region "Standard"
    Sub New(ByVal DBParams As TPCommonDB.MSSQLServer.DBParameters, CodLocalissazione As Configurazioni.CodLocalizzazione)
        Select Case CodLocalissazione
            Case Configurazioni.CodLocalizzazione.Inglese
                _strTableName &= "_EN"
        End Select

        With New TPCommonDB.MSSQLServer
            _DBConn = .OpenDBConn(DBParams, 400, 120)
        End With

        ' On a failed load the connection is released before the exception is rethrown, since no
        ' instance reaches the caller.
        Try
            _dtLocGridStrings = ItemList
        Catch
            _DBConn.Dispose()
            Throw
        End Try
    End Sub

    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If _DBConn.State = ConnectionState.Open Then
                    _DBConn.Close()
                End If
                _DBConn.Dispose()
                _DBConn = Nothing

                ' Only the reference is dropped, so GetText cannot be used after Dispose.
                If Not _dtLocGridStrings Is Nothing Then
                    _dtLocGridStrings = Nothing
                End If
            End If
        End If
        disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
