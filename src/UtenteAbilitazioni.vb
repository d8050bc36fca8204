' Loads one user's enablement settings per management section into an in-memory table keyed by
' section code, lets callers read and change them there, and writes changed rows back through an
' insert stored procedure. The constructor opens the connection that every call shares, and
' InitCacheAbilitazioniUtente must run before the methods that read or edit the table;
' GetFlagGestione alone falls back to querying the view when nothing is loaded. Edits leave rows
' Modified, and AddItems sends exactly those rows and then accepts them. Flags travel as one
' pipe-joined string, encoded in the database and held decoded in memory.
Imports TPCommonDB
Imports TPCommonDB.MSSQLServer
Imports System.Data.SqlClient
Imports TPPosConfigurazioni.Gestioni

Public Class UtenteAbilitazioni
    Implements IDisposable


#Region "Private Members"
    ''' <summary>
    ''' Opened once in the constructor and used by every query and stored procedure call until
    ''' Dispose.
    ''' </summary>
    Private _DBConn As SqlConnection = Nothing
    ''' <summary>
    ''' Nothing until InitCacheAbilitazioniUtente runs; GetFlagGestione checks for that, while
    ''' AddItems, GetCodAbilitazione, SetCodAbilitazione and SetFlagGestione use it directly.
    ''' </summary>
    Private _dtAbilitazioniUtente As DataTable = Nothing
#End Region

#Region "Costanti"
    Private Const TableName As String = "Utente_Abilitazioni"
    Private Const ViewName As String = "viewUtente_Abilitazioni"
    Public Const TableField_IDUtente As String = "IDUtente"
    Public Const TableField_IDGestione As String = "IDGestione"
    Public Const TableField_CodGestione As String = "CodGestione"
    Public Const TableField_CodAbilitazione As String = "CodAbilitazione"
    Public Const TableField_Flags As String = "Flags"
    Public Const TableField_TimeStampCol As String = "TimeStampCol"
    Public Const TableField_CodAbilitazioneEncoded As String = "CodAbilitazioneEncoded"
#End Region

#Region "Struttura dati"
    ''' <summary>
    ''' One row shaped for the insert procedure: Flags holds the pipe-separated parts one per
    ''' element, and TimeStamp the value read back after the call.
    ''' </summary>
    Public Structure UtenteAbilitazione
        Public IDUtente As Integer
        Public IDGestione As Integer
        Public Abilitazione As Boolean
        Public Flags() As String
        Public TimeStamp As Object

        ''' <summary>
        ''' -1 marks ids not yet set; Flags becomes an empty array so String.Join in AddItem yields
        ''' an empty string instead of failing on Nothing.
        ''' </summary>
        Public Sub SetDefault()
            IDUtente = -1
            IDGestione = -1
            Abilitazione = False
            Flags = {}
            TimeStamp = Nothing
        End Sub
    End Structure

#End Region

#Region "Aggiunte nuove abilitazioni"
    Public Sub AddItems()
        Dim dr As DataRow

        ' Only Modified rows are sent; rows left Unchanged by loading, by the defaulting in
        ' GetCodAbilitazione or by equal-value sets are skipped.
        For Each dr In Me._dtAbilitazioniUtente.Rows
            If dr.RowState = DataRowState.Modified Then
                Me.AddItem(Me.DataRow2Item(dr))
            End If
        Next
        ' Reached only after every row is sent, so a second call sends nothing; if AddItem throws,
        ' rows stay Modified and can be sent again.
        Me._dtAbilitazioniUtente.AcceptChanges()
    End Sub

    Public Sub AddItem(Item As UtenteAbilitazione)
        Dim mssql As New MSSQLServer
        Dim SP As New StoredProcedureProperty("uspInsUtenteAbilitazione", "@TimeStampCol")

        SP.ParametersName = {"@IDUtente",
                             "@IDGestione",
                             "@CodAbilitazione",
                             "@Flags",
                             "@TimeStampCol"}
        ' Values follow the order of ParametersName; Flags {"A","B"} become "A|B" before encoding,
        ' and Abilitazione is bound to @CodAbilitazione.
        SP.ParametersValue = {Item.IDUtente,
                              Item.IDGestione,
                              Item.Abilitazione,
                              TPCommon.Stringhe.Encode(String.Join("|", Item.Flags)),
                              Nothing}

        mssql.ExecStoredProcedure(SP, Me._DBConn, MSSQLServer.ReturnValueType.None, 360)
        mssql = Nothing

        Item.TimeStamp = SP.TimeStampFieldValue
    End Sub
#End Region

#Region "CacheBin"
    Public Sub InitCacheAbilitazioniUtente(IDUtente As Integer)
        Dim mssql As New MSSQLServer
        Dim SP As New StoredProcedureProperty("uspGetUtenteAbilitazioni")
        Dim dr As SqlClient.SqlDataReader
        Dim row As DataRow

        SP.ParametersName = {"@IDUtente"}
        SP.ParametersValue = {IDUtente}

        dr = CType(mssql.ExecStoredProcedure(SP, Me._DBConn, MSSQLServer.ReturnValueType.Recordset, 360), SqlDataReader)

        ' A fresh table replaces any earlier cache, so calling again reloads from the database and
        ' drops edits not yet sent by AddItems.
        Me._dtAbilitazioniUtente = New DataTable
        Me._dtAbilitazioniUtente.Load(dr)
        Me._dtAbilitazioniUtente.TableName = UtenteAbilitazioni.TableName
        ' Rows are looked up by the section code as its decimal number, as in
        ' CodiciGestione.ToString("D"), so a section with value 5 is found under "5".
        Me._dtAbilitazioniUtente.PrimaryKey = {Me._dtAbilitazioniUtente.Columns(TableField_CodGestione)}
        mssql = Nothing

        ' Columns loaded from a reader can arrive read-only; these two are written below and later
        ' by SetCodAbilitazione and SetFlagGestione.
        Me._dtAbilitazioniUtente.Columns(TableField_CodAbilitazioneEncoded).ReadOnly = False
        Me._dtAbilitazioniUtente.Columns(TableField_Flags).ReadOnly = False

        For Each row In Me._dtAbilitazioniUtente.Rows
            ' Decoding once here means every in-memory read and SetFlagGestione work on plain
            ' pipe-delimited text.
            row(TableField_Flags) = TPCommon.Stringhe.Decode(row(TableField_Flags).ToString)
        Next

        ' Without this, the decode above would leave every row Modified and AddItems would send
        ' all of them.
        Me._dtAbilitazioniUtente.AcceptChanges()
    End Sub

    Public Function GetCodAbilitazione(CodiceGestione As Gestioni.CodiciGestione) As Boolean
        Dim dr As DataRow

        dr = Me._dtAbilitazioniUtente.Rows.Find(CodiceGestione.ToString("D"))

        ' A section with no loaded row reads as not enabled.
        If dr Is Nothing Then
            Return False
        End If

        With dr
            If IsDBNull(.Item(TableField_CodAbilitazioneEncoded)) OrElse
                .Item(TableField_CodAbilitazioneEncoded) Is Nothing Then
                ' A missing value reads as False. Accepting an unchanged row keeps this default
                ' from being saved as a user change; a row already edited keeps its edits.
                Dim Modificata As Boolean = .RowState <> DataRowState.Unchanged
                .Item(TableField_CodAbilitazioneEncoded) = False
                If Not Modificata Then .AcceptChanges()

            End If

            Return CBool(.Item(TableField_CodAbilitazioneEncoded))

        End With
    End Function

    Public Sub SetCodAbilitazione(CodiceGestione As Gestioni.CodiciGestione, CodAbilitazione As Boolean)
        Dim dr As DataRow

        dr = Me._dtAbilitazioniUtente.Rows.Find(CodiceGestione.ToString("D"))

        ' An equal value, with a missing one read as False, leaves the row untouched, so it is
        ' not picked up by AddItems. The row for the section must already be loaded, or dr is Nothing.
        If Me.GetCodAbilitazione(CodiceGestione) = CodAbilitazione Then Exit Sub
        ' The change leaves the row Modified, so the next AddItems sends it.
        dr.Item(TableField_CodAbilitazioneEncoded) = CodAbilitazione

    End Sub

    Public Function GetFlagGestione(CodiceGestione As Gestioni.CodiciGestione, Index As Integer) As String
        Dim Flags() As String
        Dim Risultato As String
        Dim Value As Object

        Dim dr As DataRow
        ' With no cache the value comes straight from the view, still encoded, so it is decoded
        ' here and both branches hand decoded text to the lookup below.
        If Me._dtAbilitazioniUtente Is Nothing Then
            Dim mssql As New MSSQLServer
            Dim strSQL As String
            strSQL = String.Format("SELECT Flags FROM {0} WHERE {1} = '{2}'",
                                   ViewName,
                                   TableField_CodGestione,
                                   CodiceGestione.ToString("D"))
            Value = mssql.ExecuteScalar(strSQL, Me._DBConn)
            mssql = Nothing
            ' No matching row or a null column both give an empty flag list.
            If Value Is Nothing OrElse IsDBNull(Value) Then
                Flags = {}
            Else
                Flags = TPCommon.Stringhe.Decode(Value.ToString).Split("|"c)
            End If
        Else
            dr = Me._dtAbilitazioniUtente.Rows.Find(CodiceGestione.ToString("D"))
            If dr Is Nothing Then
                Flags = {}
            Else
                Flags = dr.Item(TableField_Flags).ToString.Split("|"c)
            End If
            dr = Nothing
        End If

        Risultato = String.Empty

        ' With flags "A|B|C", Index 1 gives "B" and Index 3 exceeds upper bound 2, giving an empty
        ' string; an empty array has upper bound -1, so every non-negative index gives an empty
        ' string.
        If Flags.GetUpperBound(0) >= Index Then
            Risultato = Flags(Index)
        End If

        Return Risultato
    End Function

    Public Sub SetFlagGestione(CodiceGestione As Gestioni.CodiciGestione,
                               Index As Integer,
                               Valore As String)
        Dim Flags() As String
        Dim drIns As DataRow

        ' The section's row must already be loaded; there is no Nothing check before it is used.
        drIns = Me._dtAbilitazioniUtente.Rows.Find(CodiceGestione.ToString("D"))

        Flags = drIns.Item(TableField_Flags).ToString.Split("|"c)

        ' With "A|B", Index 3 and Valore "X", the array grows to four elements, slot 2 stays
        ' Nothing and the join gives "A|B||X".
        If Index > Flags.GetUpperBound(0) Then
            ReDim Preserve Flags(Index)
        End If

        ' VB string comparison treats Nothing as equal to "", so writing "" to a newly added slot
        ' changes nothing and the row stays as it was.
        If Flags(Index) <> Valore Then
            Flags(Index) = Valore
            ' The row becomes Modified for AddItems; the text stays decoded until AddItem encodes
            ' it.
            drIns.Item(TableField_Flags) = String.Join("|", Flags)
        End If

    End Sub

    Public Function DataRow2Item(ItemRow As DataRow) As UtenteAbilitazione
        Dim Item As New UtenteAbilitazione

        Item.SetDefault()

        With ItemRow
            Item.IDUtente = CInt(.Item(TableField_IDUtente))
            Item.IDGestione = CInt(.Item(TableField_IDGestione))
            ' A null value counts as not enabled, matching GetCodAbilitazione.
            Item.Abilitazione = Not IsDBNull(.Item(TableField_CodAbilitazioneEncoded)) AndAlso CBool(.Item(TableField_CodAbilitazioneEncoded))
            ' An empty value splits into the one-element array {""}, which AddItem joins back to
            ' an empty string.
            Item.Flags = .Item(TableField_Flags).ToString.Trim.Split("|"c)
        End With

        Return Item

    End Function
#End Region

#Region "Costruttore"
    ''' <summary>
    ''' The connection stays open for the object's whole lifetime, so callers should dispose the
    ''' object when done.
    ''' </summary>
    Public Sub New(DBParams As DBParameters)
        Dim mssql As New MSSQLServer
        Me._DBConn = mssql.OpenDBConn(DBParams, 400, 120)
        mssql = Nothing
    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The connection is closed only if it is still open, and disposed either way.
                If Me._DBConn.State = ConnectionState.Open Then
                    Me._DBConn.Close()
                End If
                Me._DBConn.Dispose()
                Me._DBConn = Nothing
            End If
        End If
        ' Set even when disposing is False, so any later call does nothing.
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
