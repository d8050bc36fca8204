''' <summary>
''' Gives access to the Gestioni records and to a per-code enable flag stored encrypted in the
''' database. The constructor opens a connection that is kept until Dispose, and loads each Codice
''' with its decrypted flag into a Hashtable. GetCodAbilitazione then reads that Hashtable without
''' any further query. SetCodAbilitazione writes a flag through a stored procedure but leaves the
''' Hashtable untouched, so a new value shows up only in a fresh instance. ItemList queries the view
''' directly and appends the decrypted flag column in both of its branches.
''' </summary>
Public Class Gestioni : Implements IDisposable
    Private _DBConn As SqlClient.SqlConnection = Nothing

#Region "Database"
    Public Const TableName As String = "Gestioni"
    Public Const ViewName As String = "viewGestioni"
    Public Const TableField_ID As String = "IDGestione"
    Public Const TableField_IDModulo As String = "IDModulo"
    Public Const TableField_Codice As String = "Codice"
    Public Const TableField_Descrizione As String = "Descrizione"
    Public Const TableField_CodAbilitazioneEncoded As String = "CodAbilitazioneEncoded"
    Public Const TableField_DescrModulo As String = "DescrModulo"
    Public Const TableField_Ordinamento As String = "Ordinamento"
#End Region

#Region "Enumerazioni"
    ''' <summary>
    ''' GetCodAbilitazione uses these values as the Codice key of the enable-flag cache, so each
    ''' must equal the Codice stored for that record. The numbering has gaps, and members must keep
    ''' their numbers.
    ''' </summary>
    Public Enum CodiciGestione As Integer
        PuntiVendita = 1
        ClassificazioniMerceologiche = 2
        AliquoteIVA = 3
        GruppiArticolo = 4
        ClientiFatturazione = 5
        Produttori = 6
        Fornitori = 7
        SchemiPagamentoFornitore = 8
        FormePagamentoCassa = 9
        OperatoriCassa = 10
        RepartiCassa = 11
        BanchiBilancia = 12
        RepartiStatistici = 13
        CodiciBilanciaArticolo = 30
        LayoutEtichette = 40
        Articoli = 41
        ArticoliVerificare = 42
        ArticoliNonTrattati = 43
        UnisciArticoli = 44
        Offerte = 45
        InvioVariazioni = 46
        ArticoliFornitore = 47
        ImportArtExcel = 48
        InfoArtECommerce = 50
        HoReCa = 51
        Inventario = 60
        RettificheMagazzino = 61
        TrasferimentiMerci = 62
        OrdiniFornitore = 63
        OrdiniMultiFornitore = 64
        DocumentiAcquisto = 65
        ScadenzarioPagamentiFornitori = 66
        DocumentiVendita = 67
        OrdiniCliente = 68
        Produzione = 70
        ReportProduzione = 71
        RaccolteFidelity = 80
        AccumulatoriFidelity = 81
        CircuitiFidelity = 82
        ClientiFidelity = 83
        PremiFidelity = 84
        TessereFidelity = 85
        EtichetteScaffale = 100
        EtichetteProdotto = 101
        ReportAcquisto = 102
        ReportVendita = 103
        ReportMagazzino = 104
        ReportFidelity = 105
        ExportInfoScan = 120
        ExportVendArtMargine = 121
        ExportNielsen = 122
        GestioneLotti = 140
        GestPrzVendListinoForn = 150
        GiacenzeArtPuntiVendita = 151
        GestPrezziVend = 152
        FatturaPA = 201
    End Enum
    Public Enum Moduli As Integer
        Nucleo = 1
        GestioneBilance = 2
        Inventario = 3
        DocumentiAcquisto = 4
        DocumentiVendita = 5
        TrasferimentiMerci = 6
        RettificheMagazzino = 7
        Fidelity = 8
        Stampe = 9
        ECommerce = 10
        Produzione = 11
        Esportazioni = 12
        Articoli = 13
    End Enum
#End Region

    ''' <summary>
    ''' Passes the code and the raw flag byte to the stored procedure on the shared connection. The
    ''' decrypted cache loaded in the constructor is not refreshed, so GetCodAbilitazione on this
    ''' instance still returns the value read at construction.
    ''' </summary>
    Sub SetCodAbilitazione(Codice As Integer, CodAbilitazione As Byte)
        With New TPCommonDB.MSSQLServer
            .ExecStoredProcedure(New TPCommonDB.MSSQLServer.StoredProcedureProperty("uspSetCodAbilitazioneGestine", Nothing, Nothing) With { _
                                     .ParametersName = New String() {"@Codice", "@CodAbilitazione"}, _
                                     .ParametersValue = New Object() {Codice, CodAbilitazione}}, _
                                 _DBConn, TPCommonDB.MSSQLServer.ReturnValueType.Integer, 360)
        End With
    End Sub

    Private _dtAbilitazioniGestioni As Hashtable = Nothing
    Function GetCodAbilitazione(Codice As CodiciGestione) As Boolean
        ' Reads only the in-memory Hashtable. The key is the enum boxed as Integer, and Hashtable
        ' compares keys with Equals, so an entry is found only if the cached Codice keys are
        ' Integers too. A code with no entry yields Nothing, which converts to False.
        Return _dtAbilitazioniGestioni(CInt(Codice))
    End Function

    Function ItemList(Optional Fields() As String = Nothing, Optional Filter As String = Nothing, Optional Sort As String = Nothing) As DataTable
        Dim strSQL As String = "SELECT {0} FROM {1}"
        ' Decrypts CodAbilitazione using the record's own Codice as passphrase, keeps only the
        ' first character and casts it to BIT. For example, Codice 41 uses passphrase '41', and a
        ' decrypted '1' becomes 1. A failed decryption gives NULL.
        Dim strCodAbilitazioneEncoded As String = "CAST(CAST(DECRYPTBYPASSPHRASE(CAST(Codice AS VARCHAR(MAX)), CodAbilitazione) AS VARCHAR(1)) AS BIT) AS CodAbilitazioneEncoded"

        If Fields Is Nothing OrElse Fields.Length.Equals(0) Then
            strSQL = String.Format(strSQL, "*, " & strCodAbilitazioneEncoded, ViewName)
        Else
            ' ReDim Preserve builds a new, longer array and rebinds only the ByVal parameter, so
            ' the caller's array is not changed. With {"Codice","Descrizione"} the query becomes
            ' SELECT Codice,Descrizione,<flag expression> FROM viewGestioni.
            ReDim Preserve Fields(Fields.GetUpperBound(0) + 1)
            Fields(Fields.GetUpperBound(0)) = strCodAbilitazioneEncoded
            strSQL = String.Format(strSQL, String.Join(",", Fields), ViewName)
        End If

        ' Filter and Sort are inserted verbatim as SQL text, so they must use the view's column
        ' names and valid SQL syntax.
        If Not String.IsNullOrWhiteSpace(Filter) Then strSQL &= " WHERE " & Filter
        If Not String.IsNullOrWhiteSpace(Sort) Then strSQL &= " ORDER BY " & Sort

        With New TPCommonDB.MSSQLServer
            Return .GetDataTable(strSQL, _DBConn, TableField_ID, 360)
        End With
    End Function

#Region "Standard"
    Sub New(ByVal DBParams As TPCommonDB.MSSQLServer.DBParameters)
        With New TPCommonDB.MSSQLServer
            _DBConn = .OpenDBConn(DBParams, 400, 120)

            ' Uses the same decryption as ItemList, but reads from the base table, so the cache
            ' maps each Codice to its decrypted flag.
            Dim strCodAbilitazioneEncoded As String = "CAST(CAST(DECRYPTBYPASSPHRASE(CAST(Codice AS VARCHAR(MAX)), CodAbilitazione) AS VARCHAR(1)) AS BIT) AS CodAbilitazioneEncoded"
            Dim strSQL As String = String.Format("SELECT {0}, {1} FROM {2}", TableField_Codice, strCodAbilitazioneEncoded, TableName)
            _dtAbilitazioniGestioni = .GetHashTable(strSQL, TableField_Codice, TableField_CodAbilitazioneEncoded, _DBConn)
        End With
    End Sub

    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue turns repeated calls into no-ops. The connection is closed and released
        ' only when this is called with disposing True.
        If Not disposedValue Then
            If disposing Then
                If _DBConn.State = ConnectionState.Open Then
                    _DBConn.Close()
                End If
                _DBConn.Dispose()
                _DBConn = Nothing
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
