Imports TPCommonDB
Imports TPCommon

Public Class Utenti
    Implements IDisposable

    ''' <summary>
    ''' Opened by the constructor and reused by every method of the instance until Dispose closes
    ''' it.
    ''' </summary>
    Dim _DBConn As SqlClient.SqlConnection = Nothing

    Public Const TableName As String = "Utente"
    Public Const TableField_ID As String = "IDUtente"
    Public Const TableField_Nome As String = "Nome"
    Public Const TableField_Password As String = "Password"
    Public Const TableField_FLAttivo As String = "FLAttivo"
    Public Const TableField_FLIsAdmin As String = "FLIsAdmin"
    Public Const TableField_FLShowToolbarComandi As String = "FLShowToolbarComandi"
    Public Const TableField_IDPVVisioneDati As String = "IDPVVisioneDati"
    Public Const TableField_Nota As String = "Nota"
    Public Const TableField_TimeStampCol As String = "TimeStampCol"

    Public Const CaptionField_Nome As String = "Nome"
    Public Const CaptionField_FLAttivo As String = "Attivo"
    Public Const CaptionField_FLIsAdmin As String = "Admin"
    Public Const CaptionField_Nota As String = "Nota"

    ''' <summary>
    ''' Holds one user as read by GetItem and written by AddItem and UpdItem. IDPVVisioneDati holds
    ''' the pieces of a '|'-separated column, and TimeStamp holds the row's TimeStampCol value.
    ''' </summary>
    Public Structure Utente
        Public ID As Integer
        Public Nome As String
        Public Password As String
        Public Attivo As Boolean
        Public IsAdmin As Boolean
        Public ShowToolbarComandi As Boolean
        Public IDPVVisioneDati() As String
        Public Nota As String

        Public TimeStamp As Object

        Public Sub SetDefault()
            Me.ID = -1
            Me.Nome = String.Empty
            Me.Password = String.Empty
            Me.Attivo = True
            Me.IsAdmin = False
            Me.ShowToolbarComandi = True
            ' This is an empty array rather than Nothing, so code can loop over IDPVVisioneDati
            ' even when the column is blank.
            Me.IDPVVisioneDati = New String() {}
            Me.Nota = String.Empty

            Me.TimeStamp = Nothing
        End Sub
    End Structure

    ''' <summary>
    ''' Returns True when no other user has the same trimmed name. An ItemID of -1 means a new user,
    ''' so every row is counted; otherwise the user's own row is excluded, so saving an existing
    ''' user under its current name passes.
    ''' </summary>
    Private Function CheckUniqueItemCod(ByVal Nome As String, ByVal ItemID As Integer) As Boolean
        Dim strSQL As String
        Dim msSQL As MSSQLServer
        Dim result As Boolean

        If (ItemID.Equals(-1)) Then
            ' Single quotes are doubled and the name is trimmed, so "ab'c " becomes 'ab''c' in the
            ' query.
            strSQL = String.Format("SELECT COUNT(*) FROM {0} WHERE Nome = '{1}'", TableName, Nome.Trim.Replace("'", "''"))
        Else
            strSQL = String.Format("SELECT COUNT(*) FROM {0} WHERE IDUtente <> {1} AND Nome = '{2}'", TableName, ItemID, Nome.Trim.Replace("'", "''"))
        End If

        msSQL = New MSSQLServer
        result = (CInt(msSQL.ExecuteScalar(strSQL, Me._DBConn)) = 0)
        msSQL = Nothing

        Return result
    End Function

    Public Function GetItemID(ByVal Nome As String) As Integer
        Dim result As Integer = -1
        Dim Obj As Object
        Dim strSQL As String
        Dim msSQL As MSSQLServer

        ' The name is trimmed and its quotes doubled as in CheckUniqueItemCod. If names are
        ' duplicated, the single value ExecuteScalar returns is used.
        strSQL = String.Format("SELECT IDUtente FROM {0} WHERE Nome = '{1}'", TableName, Nome.Trim.Replace("'", "''"))
        msSQL = New MSSQLServer
        Obj = msSQL.ExecuteScalar(strSQL, Me._DBConn)
        msSQL = Nothing

        ' When no row matches, ExecuteScalar yields Nothing and the result stays -1.
        If Not (Obj Is Nothing) Then result = CInt(Obj)

        Return result
    End Function

    Public Function GetItem(ByVal IDUtente As Integer) As Utente
        Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IDUtente = {1}", TableName, IDUtente)
        Dim dr As SqlClient.SqlDataReader
        Dim result As Utente
        Dim msSQL As MSSQLServer

        msSQL = New MSSQLServer
        dr = msSQL.ExecuteReader(strSQL, Me._DBConn, CommandBehavior.SingleResult, 360)

        result = New Utente
        ' Defaults are set before reading, so an unknown ID returns ID -1 and an empty
        ' IDPVVisioneDati array.
        result.SetDefault()

        If dr.Read Then
            Dim IDs As String

            result.ID = CInt(dr.Item(TableField_ID))
            result.Nome = dr.Item(TableField_Nome).ToString
            ' The stored value passes through Stringhe.Decode, and AddItem and UpdItem apply
            ' Stringhe.Encode before writing, so Item.Password holds the unencoded form on both
            ' paths.
            result.Password = Stringhe.Decode(dr.Item(TableField_Password).ToString)
            result.Attivo = CBool(dr.Item(TableField_FLAttivo))
            result.IsAdmin = CBool(dr.Item(TableField_FLIsAdmin))
            result.ShowToolbarComandi = CBool(dr.Item(TableField_FLShowToolbarComandi))

            ' ToString turns a NULL column into an empty string. Only non-empty text is split, so
            ' "3|7" gives {"3","7"}.
            IDs = dr.Item(TableField_IDPVVisioneDati).ToString.Trim
            If Not String.IsNullOrEmpty(IDs) Then result.IDPVVisioneDati = IDs.Split(New Char() {"|"c})

            result.Nota = dr.Item(TableField_Nota).ToString

            result.TimeStamp = dr.Item(TableField_TimeStampCol)
        End If

        ' The reader is closed before returning, since the shared connection can have only one
        ' open reader at a time unless multiple active result sets are enabled.
        dr.Close()
        dr = Nothing

        msSQL = Nothing

        Return result
    End Function

    Public Sub AddItem(ByRef Item As Utente)
        ' ByRef lets the new ID and timestamp, read back through the parameters named here, reach
        ' the caller's copy of the structure. The names and values below are paired by position.
        Dim msSP As New MSSQLServer.StoredProcedureProperty("uspInsUtente", "@TimeStampCol", "@IDUtente")
        Dim msSQL As MSSQLServer

        msSP.ParametersName = New String() {"@Nome", "@Password", "@FLAttivo", "@FLIsAdmin", "@FLShowToolbarComandi", "@Nota", _
                                            "@TimeStampCol", "@IDUtente"}

        msSP.ParametersValue = New Object() {Item.Nome, Stringhe.Encode(Item.Password), Item.Attivo, Item.IsAdmin, Item.ShowToolbarComandi, Item.Nota, _
                                             Nothing, -1}

        msSQL = New MSSQLServer
        msSQL.ExecStoredProcedure(msSP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        msSQL = Nothing

        Item.ID = CType(msSP.IDFieldValue, Integer)
        Item.TimeStamp = msSP.TimeStampFieldValue
    End Sub

    Public Sub UpdItem(ByRef Item As Utente)
        Dim msSP As New MSSQLServer.StoredProcedureProperty("uspUpdUtente", "@TimeStampCol", Nothing)
        Dim msSQL As MSSQLServer

        msSP.ParametersName = New String() {"@IDUtente", "@Nome", "@Password", "@FLAttivo", "@FLIsAdmin", "@FLShowToolbarComandi", "@Nota", _
                                            "@OriginalTimeStampCol", "@TimeStampCol"}

        ' Item.TimeStamp goes as @OriginalTimeStampCol, and the new value is read back into
        ' Item.TimeStamp afterwards. The refreshed structure must be kept for the next update.
        msSP.ParametersValue = New Object() {Item.ID, Item.Nome, Stringhe.Encode(Item.Password), Item.Attivo, Item.IsAdmin, Item.ShowToolbarComandi, Item.Nota, _
                                             Item.TimeStamp, Nothing}

        msSQL = New MSSQLServer
        msSQL.ExecStoredProcedure(msSP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        msSQL = Nothing

        Item.TimeStamp = msSP.TimeStampFieldValue
    End Sub

    Public Function ItemList(Optional ByVal Fields() As String = Nothing, Optional ByVal Filter As String = Nothing, Optional ByVal Sort As String = Nothing) _
     As DataTable
        Dim strSQL As String = "SELECT {0} FROM {1}"
        Dim msSQL As MSSQLServer
        Dim result As DataTable


        ' Missing or empty Fields select every column, and Filter and Sort are appended as raw
        ' SQL. TableField_ID is passed to GetDataTable as the key column.
        If (Fields Is Nothing) OrElse (Fields.Length.Equals(0)) Then
            strSQL = String.Format(strSQL, "*", TableName)
        Else
            strSQL = String.Format(strSQL, String.Join(",", Fields), TableName)
        End If

        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= " ORDER BY " & Sort

        msSQL = New MSSQLServer
        result = msSQL.GetDataTable(strSQL, _DBConn, TableField_ID, 360)
        msSQL = Nothing

        Return result
    End Function

    Public Enum CheckItemResult As Integer
        OK
        NomeObbligatorio
        PasswordObbligatoria
        NomeNonUnivoco
    End Enum
    ''' <summary>
    ''' Checks run in order and the first failure is returned, so the uniqueness query runs only
    ''' when name and password are both present. For example, a blank password with a duplicate name
    ''' gives PasswordObbligatoria.
    ''' </summary>
    Public Function CheckItem(ByRef Item As Utente) As CheckItemResult
        If String.IsNullOrWhiteSpace(Item.Nome) Then
            Return CheckItemResult.NomeObbligatorio
        End If
        If String.IsNullOrWhiteSpace(Item.Password) Then
            Return CheckItemResult.PasswordObbligatoria
        End If
        If Not Me.CheckUniqueItemCod(Item.Nome, Item.ID) Then
            Return CheckItemResult.NomeNonUnivoco
        End If

        Return CheckItemResult.OK
    End Function

    Public Sub New(ByVal DBParams As MSSQLServer.DBParameters)
        Dim ms As MSSQLServer

        ms = New MSSQLServer
        Me._DBConn = ms.OpenDBConn(DBParams, 400, 120)
        ms = Nothing
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The connection is closed only if open, then disposed and cleared; the flag below
                ' makes repeated calls do nothing.
                If Me._DBConn.State = ConnectionState.Open Then
                    Me._DBConn.Close()
                End If
                Me._DBConn.Dispose()
                Me._DBConn = Nothing
            End If
        End If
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
