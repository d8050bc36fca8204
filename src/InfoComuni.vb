''' <summary>
''' Supplies descriptions keyed by a type code and a code, read from a table whose name gets the _EN
''' suffix for English localization. The constructor opens a connection kept until Dispose, and
''' caches the identifier, type, code and description columns of every row in a DataTable.
''' OnMemoryItemList and GetOnMemoriItemDescr answer from that cache. ItemList and GetItemDescr
''' query the database on each call, so they see changes made after construction.
''' </summary>
Public Class InfoComuni : Implements IDisposable
    Private _DBConn As SqlClient.SqlConnection = Nothing
    Private _dtInfoComuni As DataTable = Nothing
    Private _strTableName As String = "InfoComuni"

#Region "Database"
    Public Const TableField_ID As String = "IDInfoComune"
    Public Const TableField_Codice As String = "Codice"
    Public Const TableField_Descrizione As String = "Descrizione"
    Public Const TableField_CodTipo As String = "CodTipo"
#End Region

#Region "Metodi Caricamento da MEMORIA"
    Function OnMemoryItemList(Optional Filter As String = Nothing, Optional Sort As String = Nothing) As DataTable
        ' Clone copies only the schema and ImportRow copies each row, so the caller gets an
        ' independent table and edits to it never reach the cache. Filter and Sort use DataTable
        ' expression syntax, and a Nothing filter returns every row.
        Dim dt As DataTable = _dtInfoComuni.Clone
        dt.TableName = _strTableName

        For Each dr As DataRow In _dtInfoComuni.Select(Filter, Sort)
            dt.ImportRow(dr)
        Next

        Return dt
    End Function
#End Region

#Region "Metodi Lettura da DATABASE"
    ''' <summary>
    ''' Fields, Filter and Sort are inserted verbatim into the SQL text, and no fields means all
    ''' columns.
    ''' </summary>
    Function ItemList(Optional Fields() As String = Nothing, Optional Filter As String = Nothing, Optional Sort As String = Nothing) As DataTable
        Dim strSQL As String = "SELECT {0} FROM {1}"

        If Fields Is Nothing OrElse Fields.Length.Equals(0) Then
            strSQL = String.Format(strSQL, "*", _strTableName)
        Else
            strSQL = String.Format(strSQL, String.Join(",", Fields), _strTableName)
        End If

        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= " ORDER BY " & Sort

        With New TPCommonDB.MSSQLServer
            Return .GetDataTable(strSQL, _DBConn, TableField_ID, 360)
        End With
    End Function

    Function GetOnMemoriItemDescr(CodTipo As Short, Codice As Short) As String
        ' For CodTipo 2 and Codice 5 the filter is "CodTipo = 2 AND Codice = 5". Only the first
        ' matching row is used, and no match gives an empty string.
        Dim strFilter As String = TableField_CodTipo & " = " & CodTipo & " AND " & TableField_Codice & " = " & Codice
        Dim drInfoComune As DataRow() = _dtInfoComuni.Select(strFilter)
        Dim strDescrizione As String = String.Empty

        If drInfoComune.Length > 0 Then
            strDescrizione = drInfoComune(0)(TableField_Descrizione).ToString.Trim
        End If

        Return strDescrizione
    End Function

    Function GetItemDescr(CodTipo As Short, Codice As Short) As String
        Dim strDescrizione As String = String.Empty

        With New TPCommonDB.MSSQLServer
            ' Runs the same lookup against the database. A missing row (Nothing) and a NULL
            ' description both give an empty string. The column names are written literally here
            ' rather than taken from the TableField constants.
            Dim objScalar = .ExecuteScalar(String.Format("SELECT TOP 1 Descrizione FROM {0} WHERE CodTipo = {1} AND Codice = {2}", _strTableName, CodTipo, Codice), _DBConn)
            If Not objScalar Is Nothing AndAlso Not IsDBNull(objScalar) Then strDescrizione = objScalar.ToString.Trim
        End With

        Return strDescrizione
    End Function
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

        ' If loading fails, the connection is released before rethrowing, because the caller never
        ' receives an object to dispose.
        Try
            _dtInfoComuni = ItemList({TableField_ID, TableField_CodTipo, TableField_Codice, TableField_Descrizione})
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

                ' The cached table is disposed too, so the in-memory methods cannot be used after
                ' Dispose.
                If Not _dtInfoComuni Is Nothing Then
                    _dtInfoComuni.Dispose()
                    _dtInfoComuni = Nothing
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
