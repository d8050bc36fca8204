Imports TPPosConfigurazioni.Configurazioni
Imports TPCommonDB

Public Class Nazioni
    Implements IDisposable

    ''' <summary>
    ''' Opened by the constructor and kept open for the life of the instance. ItemList runs its
    ''' query on it, and Dispose closes it.
    ''' </summary>
    Private _DBConn As SqlClient.SqlConnection = Nothing

    ''' <summary>
    ''' The constructor loads this table once. GetItemID, GetDescrizione and GetSigla search only
    ''' this in-memory copy, so they do not see database changes made later until a new instance is
    ''' built.
    ''' </summary>
    Private _dtNazioni As DataTable = Nothing
    Private _strTableName As String = "Nazione"
    Public Const TableField_ID As String = "IDNazione"
    Public Const TableField_Descrizione As String = "Descrizione"
    Public Const TableField_SiglaEstesa As String = "SiglaEstesa"
    Public Const TableField_Sigla As String = "Sigla"
    Public Const TableField_Predefinito As String = "Predefinito"
    Public Const TableField_TimeStampCol As String = "TimeStampCol"

    Public ReadOnly Property Elenco() As DataTable
        Get
            Return Me._dtNazioni
        End Get
    End Property

    Public Function GetItemID(ByVal Sigla As String) As Integer
        ' The Sigla value is placed inside quotes exactly as given. When several rows share it,
        ' only the first row returned by Select is used, and no match leaves the result at -1.
        Dim dr() As DataRow = _dtNazioni.Select(TableField_Sigla & " = '" & Sigla & "'")
        Dim result As Integer = -1

        If dr.Length > 0 Then
            result = CInt(dr(0).Item(TableField_ID))
        End If

        Return result
    End Function

    ''' <summary>
    ''' The query text is built from the arguments. Empty or missing Fields select "*", and Filter
    ''' and Sort are appended as raw SQL. For example, Fields {"IDNazione","Sigla"} with Sort
    ''' "Descrizione" gives "SELECT IDNazione,Sigla FROM Nazione ORDER BY Descrizione".
    ''' </summary>
    Public Function ItemList(Optional ByVal Fields() As String = Nothing, Optional ByVal Filter As String = Nothing, Optional ByVal Sort As String = Nothing) _
       As DataTable
        Dim strSQL As String = "SELECT {0} FROM {1}"
        Dim msSQL As MSSQLServer
        Dim result As DataTable


        If (Fields Is Nothing) OrElse (Fields.Length.Equals(0)) Then
            strSQL = String.Format(strSQL, "*", _strTableName)
        Else
            strSQL = String.Format(strSQL, String.Join(",", Fields), _strTableName)
        End If

        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= " ORDER BY " & Sort

        msSQL = New MSSQLServer
        result = msSQL.GetDataTable(strSQL, _DBConn, TableField_ID, 360)
        msSQL = Nothing

        Return result
    End Function

    Public Function GetDescrizione(ByVal IDNazione As Integer) As String
        ' Rows.Find searches by the table's primary key and throws if the table has none; ItemList
        ' passes TableField_ID to GetDataTable when loading. An unknown ID returns an empty
        ' string, not Nothing.
        Dim dr As DataRow = Me._dtNazioni.Rows.Find(IDNazione)

        If dr Is Nothing Then
            Return String.Empty
        Else
            Return dr(TableField_Descrizione).ToString.Trim
        End If
    End Function

    Public Function GetSigla(ByVal IDNazione As Integer) As String
        Dim dr As DataRow = Me._dtNazioni.Rows.Find(IDNazione)

        If dr Is Nothing Then
            Return String.Empty
        Else
            Return dr(TableField_Sigla).ToString.Trim
        End If
    End Function

    Public Sub New(ByVal DBParams As MSSQLServer.DBParameters, ByVal CodLocalissazione As CodLocalizzazione)
        Dim ms As MSSQLServer

        ms = New MSSQLServer
        _DBConn = ms.OpenDBConn(DBParams, 400, 120)
        ms = Nothing

        ' If loading the list fails, the connection just opened is disposed before the exception
        ' is rethrown, because the caller gets no instance to Dispose.
        Try
            Me._dtNazioni = Me.ItemList()
        Catch
            Me._DBConn.Dispose()
            Throw
        End Try
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If _DBConn.State = ConnectionState.Open Then
                    Me._DBConn.Close()
                End If
                Me._DBConn.Dispose()
                Me._DBConn = Nothing

                ' After this, Elenco returns Nothing and the lookup methods have no table to
                ' search.
                If Not Me._dtNazioni Is Nothing Then
                    Me._dtNazioni.Dispose()
                    Me._dtNazioni = Nothing
                End If
            End If
        End If
        ' The flag is set even when disposing is False, so every later call does nothing.
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
