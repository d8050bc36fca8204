Imports TPCommonDB
Imports TPPosConfigurazioni.Configurazioni

Public Class ToolbarComandi
    Implements IDisposable

    ''' <summary>
    ''' Opened by the constructor and shared by every query and stored-procedure call of the
    ''' instance until Dispose closes it.
    ''' </summary>
    Dim _DBConn As SqlClient.SqlConnection = Nothing

    Public Const TableName As String = "TPPos_ToolbarComandi"
    Public Const ViewName As String = "viewTPPos_ToolbarComandi"
    Public Const TableField_ID As String = "IDComando"
    Public Const TableField_Comando As String = "Comando"
    Public Const TableField_Parametri As String = "Parametri"
    Public Const TableField_StileEsecuzione As String = "StileEsecuzione"
    Public Const TableField_TempoAttesa As String = "TempoAttesa"
    Public Const TableField_Posizione As String = "Posizione"
    Public Const TableField_Descrizione As String = "Descrizione"
    Public Const TableField_ToolTip As String = "ToolTip"
    Public Const TableField_Icona As String = "Icona"
    Public Const TableField_FLAttivo As String = "FLAttivo"
    Public Const TableField_FLAttendiTermine As String = "FLAttendiTermine"
    Public Const TableField_WaitMsg As String = "WaitMsg"
    Public Const TableField_FLOnlyAdmin As String = "FLOnlyAdmin"
    Public Const TableField_TimeStampCol As String = "TimeStampCol"
    Public Const TableField_DescrStileEsecuzione As String = "DescrStileEsecuzione"

    Public Const CaptionField_Comando As String = "Comando"
    Public Const CaptionField_Parametri As String = "Parametri"
    ''' <summary>
    ''' vbNewLine splits this caption over two lines. CaptionField_FLAttendiTermine is built the
    ''' same way.
    ''' </summary>
    Public Const CaptionField_TempoAttesa As String = "Tempo" & vbNewLine & "Attesa"
    Public Const CaptionField_Descrizione As String = "Descrizione"
    Public Const CaptionField_FLAttivo As String = "Attivo"
    Public Const CaptionField_FLAttendiTermine As String = "Attendi" & vbNewLine & "Termine"
    Public Const CaptionField_DescrStileEsecuzione As String = "Stile Esecuzione"

    ''' <summary>
    ''' Holds one toolbar command as read by GetItem and written by AddItem, UpdItem and DelItem.
    ''' TimeStamp holds the row's TimeStampCol value, which UpdItem and DelItem send back.
    ''' </summary>
    Public Structure Comando
        Public ID As Integer
        Public Comando As String
        Public Parametri As String
        Public StileEsecuzione As AppWinStyle
        Public TempoAttesa As Short
        Public Posizione As Byte
        Public Descrizione As String
        Public ToolTip As String
        Public Icona As String
        Public FLAttivo As Boolean
        Public FLAttendiTermine As Boolean
        Public WaitMsg As String
        Public FLOnlyAdmin As Boolean

        Public TimeStamp As Object

        ''' <summary>
        ''' These are the values for a command with no row yet; ID -1 marks it as unsaved. GetItem
        ''' returns the same values when the ID is not found.
        ''' </summary>
        Public Sub SetDefault()
            Me.ID = -1
            Me.Comando = String.Empty
            Me.Parametri = String.Empty
            Me.StileEsecuzione = AppWinStyle.NormalFocus
            Me.TempoAttesa = 0
            Me.Posizione = 1
            Me.Descrizione = String.Empty
            Me.ToolTip = String.Empty
            Me.Icona = String.Empty
            Me.FLAttivo = True
            Me.FLAttendiTermine = True
            Me.WaitMsg = String.Empty
            Me.FLOnlyAdmin = False

            Me.TimeStamp = Nothing
        End Sub
    End Structure

    Public Function GetItem(ByVal IDComando As Integer) As Comando
        ' GetItem reads the base table, not the view that ItemList uses.
        Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE IDComando = {1}", TableName, IDComando)
        Dim dr As SqlClient.SqlDataReader
        Dim result As Comando
        Dim msSQL As MSSQLServer

        msSQL = New MSSQLServer
        dr = msSQL.ExecuteReader(strSQL, Me._DBConn, CommandBehavior.SingleResult, 360)

        result = New Comando
        ' Defaults are set before reading, so when no row matches, the caller gets ID -1 and can
        ' tell the command was not found.
        result.SetDefault()

        If dr.Read Then
            result.ID = CInt(dr.Item(TableField_ID))
            result.Comando = dr.Item(TableField_Comando).ToString
            result.Parametri = dr.Item(TableField_Parametri).ToString
            ' The stored number is converted to Short and then cast to AppWinStyle, so 1 gives
            ' NormalFocus. A NULL in any of the converted columns makes its conversion throw
            ' InvalidCastException.
            result.StileEsecuzione = CType(CShort(dr.Item(TableField_StileEsecuzione)), AppWinStyle)
            result.TempoAttesa = CShort(dr.Item(TableField_TempoAttesa))
            ' CByte throws OverflowException when the stored position is outside 0 to 255.
            result.Posizione = CByte(dr.Item(TableField_Posizione))
            result.Descrizione = dr.Item(TableField_Descrizione).ToString
            result.ToolTip = dr.Item(TableField_ToolTip).ToString
            result.Icona = dr.Item(TableField_Icona).ToString
            result.FLAttivo = CBool(dr.Item(TableField_FLAttivo))
            result.FLAttendiTermine = CBool(dr.Item(TableField_FLAttendiTermine))
            result.WaitMsg = dr.Item(TableField_WaitMsg).ToString
            result.FLOnlyAdmin = CBool(dr.Item(TableField_FLOnlyAdmin))

            result.TimeStamp = dr.Item(TableField_TimeStampCol)
        End If

        ' The reader is closed before returning because a SqlConnection allows only one open
        ' reader at a time unless multiple active result sets are enabled, and every method reuses
        ' _DBConn.
        dr.Close()
        dr = Nothing

        msSQL = Nothing

        Return result
    End Function

    ''' <summary>
    ''' Item is ByRef because Comando is a structure; the ID and timestamp read back after the call
    ''' must reach the caller's copy.
    ''' </summary>
    Public Sub AddItem(ByRef Item As Comando)
        ' The second and third arguments name the parameters whose values are read back, after
        ' execution, as TimeStampFieldValue and IDFieldValue.
        Dim msSP As New MSSQLServer.StoredProcedureProperty("uspInsTPPosToolbarComando", "@TimeStampCol", "@IDComando")
        Dim msSQL As MSSQLServer


        ' Names and values are paired by position, so both arrays must keep the same length and
        ' order. A new field must go in at the same index in each array.
        msSP.ParametersName = New String() {"@Comando", "@Parametri", "@StileEsecuzione", _
                                            "@TempoAttesa", "@Posizione", "@Descrizione", "@ToolTip", _
                                            "@Icona", "@FLAttivo", "@FLAttendiTermine", _
                                            TableField_FLOnlyAdmin, "@WaitMsg", "@TimeStampCol", _
                                            "@IDComando"}

        ' ToString("D") sends the enum as its decimal number, so NormalFocus is sent as "1". The
        ' last two entries are the values given to @TimeStampCol and @IDComando, which are read
        ' back below.
        msSP.ParametersValue = New Object() {Item.Comando, Item.Parametri, Item.StileEsecuzione.ToString("D"), _
                                             Item.TempoAttesa, Item.Posizione, Item.Descrizione, Item.ToolTip, _
                                             Item.Icona, Item.FLAttivo, Item.FLAttendiTermine, _
                                             Item.FLOnlyAdmin, Item.WaitMsg, Nothing, _
                                             -1}

        msSQL = New MSSQLServer
        msSQL.ExecStoredProcedure(msSP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        msSQL = Nothing

        Item.ID = CType(msSP.IDFieldValue, Integer)
        Item.TimeStamp = msSP.TimeStampFieldValue
    End Sub

    Public Sub UpdItem(ByRef Item As ToolbarComandi.Comando)
        ' No ID parameter is named because the ID is already known; only the new timestamp is read
        ' back.
        Dim msSP As New MSSQLServer.StoredProcedureProperty("uspUpdTPPosToolbarComando", "@TimeStampCol", Nothing)
        Dim msSQL As MSSQLServer


        msSP.ParametersName = New String() {"@IDComando", "@Comando", "@Parametri", "@StileEsecuzione", _
                                            "@TempoAttesa", "@Posizione", "@Descrizione", "@ToolTip", _
                                            "@Icona", "@FLAttivo", "@FLAttendiTermine", _
                                            TableField_FLOnlyAdmin, "@WaitMsg", _
                                            "@OriginalTimeStampCol", "@TimeStampCol"}

        ' Item.TimeStamp, the value the caller last read or saved, goes as @OriginalTimeStampCol
        ' next to the ID.
        msSP.ParametersValue = New Object() {Item.ID, Item.Comando, Item.Parametri, Item.StileEsecuzione.ToString("D"), _
                                             Item.TempoAttesa, Item.Posizione, Item.Descrizione, Item.ToolTip, _
                                             Item.Icona, Item.FLAttivo, Item.FLAttendiTermine, _
                                             Item.FLOnlyAdmin, Item.WaitMsg, _
                                             Item.TimeStamp, Nothing}

        msSQL = New MSSQLServer
        msSQL.ExecStoredProcedure(msSP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        msSQL = Nothing

        ' The caller's copy gets the new timestamp, so a later UpdItem or DelItem on the same Item
        ' sends the current value. An older copy of the structure still holds the previous one.
        Item.TimeStamp = msSP.TimeStampFieldValue
    End Sub

    Public Sub DelItem(ByRef Item As ToolbarComandi.Comando)
        Dim msSP As New MSSQLServer.StoredProcedureProperty("uspDelTPPosToolbarComando", Nothing, Nothing)
        Dim msSQL As MSSQLServer

        msSP.ParametersName = New String() {"@IDComando", "@TimeStampCol"}

        ' The ID and the timestamp held by the item are sent, so Item should come from GetItem or
        ' from an earlier AddItem or UpdItem.
        msSP.ParametersValue = New Object() {Item.ID, Item.TimeStamp}

        msSQL = New MSSQLServer
        msSQL.ExecStoredProcedure(msSP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        msSQL = Nothing
    End Sub

    Public Function ItemList(Optional ByVal Fields() As String = Nothing, Optional ByVal Filter As String = Nothing, Optional ByVal Sort As String = Nothing) _
     As DataTable
        Dim strSQL As String = "SELECT {0} FROM {1}"
        Dim msSQL As MSSQLServer
        Dim result As DataTable


        ' Reads from ViewName instead of TableName and passes Nothing instead of a key column to
        ' GetDataTable. Missing or empty Fields select "*", and Filter and Sort are appended as
        ' raw SQL.
        If (Fields Is Nothing) OrElse (Fields.Length.Equals(0)) Then
            strSQL = String.Format(strSQL, "*", ViewName)
        Else
            strSQL = String.Format(strSQL, String.Join(",", Fields), ViewName)
        End If

        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= " ORDER BY " & Sort

        msSQL = New MSSQLServer
        result = msSQL.GetDataTable(strSQL, _DBConn, Nothing, 360)
        msSQL = Nothing

        Return result
    End Function

    ''' <summary>
    ''' The stored procedure receives the two positions and nothing is read back. Both are Bytes, so
    ''' only values from 0 to 255 can be passed.
    ''' </summary>
    Public Sub CambiaPosizione(ByVal PosizionePartenza As Byte, ByVal PosizioneDestinazione As Byte)
        Dim msSP As New MSSQLServer.StoredProcedureProperty("uspTPPosToolbarComandoCambiaPosizione", Nothing, Nothing)
        Dim msSQL As MSSQLServer

        msSP.ParametersName = New String() {"@PosizionePartenza", "@PosizioneDestinazione"}
        msSP.ParametersValue = New Object() {PosizionePartenza, PosizioneDestinazione}

        msSQL = New MSSQLServer
        msSQL.ExecStoredProcedure(msSP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        msSQL = Nothing
    End Sub

    Public Enum CheckItemResult As Integer
        OK
        DescrizioneObbligatoria
        ComandoObbligatorio
    End Enum
    ''' <summary>
    ''' Checks run in order and the first failure is returned, so an item with both Descrizione and
    ''' Comando blank gives DescrizioneObbligatoria. Whitespace-only text counts as blank, and Item
    ''' is not changed.
    ''' </summary>
    Public Function CheckItem(ByRef Item As ToolbarComandi.Comando) As CheckItemResult
        If String.IsNullOrWhiteSpace(Item.Descrizione) Then
            Return CheckItemResult.DescrizioneObbligatoria
        End If
        If String.IsNullOrWhiteSpace(Item.Comando) Then
            Return CheckItemResult.ComandoObbligatorio
        End If

        Return CheckItemResult.OK
    End Function

    ''' <summary>
    ''' The connection stays open for the whole life of the instance; only Dispose closes it.
    ''' </summary>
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
                ' The connection is closed only if open, then disposed and cleared. disposedValue
                ' makes a second Dispose do nothing.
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
