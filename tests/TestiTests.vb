''' <summary>InfoComuni, LocStrings, LocGridStrings and Nazioni.</summary>
<Collection("db")>
Public Class TestiTests
    Private ReadOnly _db As StandIn
    Private Const Inglese As Configurazioni.CodLocalizzazione = Configurazioni.CodLocalizzazione.Inglese

    Public Sub New(db As StandIn)
        _db = db
    End Sub

    <Fact>
    Public Sub InfoComuniGivesDescriptions()
        ' The spaces in ' Uno ' and 'One ' check that the description getters trim, while the raw
        ' list keeps the stored text.
        _db.Exec("INSERT INTO InfoComuni (CodTipo, Codice, Descrizione) VALUES (50, 1, ' Uno '), (50, 2, 'Due')")
        _db.Exec("INSERT INTO InfoComuni_EN (CodTipo, Codice, Descrizione) VALUES (50, 1, 'One ')")

        ' Default reads the base InfoComuni table and Inglese reads InfoComuni_EN, as the
        ' TableName checks confirm.
        Using info As New InfoComuni(_db.DB, Configurazioni.CodLocalizzazione.Default)
            Assert.Equal("Uno", info.GetOnMemoriItemDescr(50, 1))
            Assert.Equal("Uno", info.GetItemDescr(50, 1))
            ' Codice 9 has no row, so both the in-memory lookup and the database lookup give
            ' String.Empty.
            Assert.Equal(String.Empty, info.GetOnMemoriItemDescr(50, 9))
            Assert.Equal(String.Empty, info.GetItemDescr(50, 9))
            Dim dt As DataTable = info.OnMemoryItemList("CodTipo = 50", "Codice DESC")
            Assert.Equal("InfoComuni", dt.TableName)
            ' OnMemoryItemList returns the stored, untrimmed descriptions, and 'Codice DESC' puts
            ' 2 before 1.
            Assert.Equal({"Due", " Uno "}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(InfoComuni.TableField_Descrizione).ToString()))
            Assert.Equal(2, info.ItemList(Filter:="CodTipo = 50").Rows.Count)
        End Using
        Using info As New InfoComuni(_db.DB, Inglese)
            Assert.Equal("One", info.GetOnMemoriItemDescr(50, 1))
            Assert.Equal("One", info.GetItemDescr(50, 1))
            Assert.Equal("InfoComuni_EN", info.OnMemoryItemList().TableName)
        End Using
    End Sub

    <Fact>
    Public Sub LocStringsGivesTextsAndLogsMissingOnes()
        ' The stored text has a leading space and a trailing marker. GetText is expected to trim
        ' and to turn each <CRLF> into vbCrLf. The Default lookup reads this key through
        ' LocStrings.MSG_CodCassaDel, so that constant must carry this key.
        _db.Exec("INSERT INTO LocStrings VALUES (90040000000006, ' Riga1<CRLF>Riga2<CRLF>')")
        _db.Exec("INSERT INTO LocStrings_EN VALUES (90040000000006, 'Line1')")
        Dim log As New StringWriter
        Dim stderr As TextWriter = Console.Error
        ' Console.Error is redirected so that the WARNING written for missing texts can be
        ' checked. The Finally block restores the original writer even when an assertion fails.
        Console.SetError(log)
        Try
            Dim testi As New LocStrings(_db.DB, Configurazioni.CodLocalizzazione.Default)
            Assert.Equal("LocStrings", testi.TableName)
            Assert.Equal("Riga1" & vbCrLf & "Riga2", testi.GetText(LocStrings.MSG_CodCassaDel))
            ' 12345 has no row, so GetText returns String.Empty and writes a WARNING.
            Assert.Equal(String.Empty, testi.GetText(12345))
            Assert.Contains("WARNING", log.ToString())
            ' After Dispose, even an existing key reads empty and warns. The log is cleared first
            ' so the second Contains sees only that call.
            testi.Dispose()
            log.GetStringBuilder().Clear()
            Assert.Equal(String.Empty, testi.GetText(LocStrings.MSG_CodCassaDel))
            Assert.Contains("WARNING", log.ToString())
        Finally
            Console.SetError(stderr)
        End Try
        Using testi As New LocStrings(_db.DB, Inglese)
            Assert.Equal("LocStrings_EN", testi.TableName)
            Assert.Equal("Line1", testi.GetText(90040000000006))
        End Using
    End Sub

    <Fact>
    Public Sub LocGridStringsGivesCaptions()
        _db.Exec("INSERT INTO LocGridStrings VALUES (850000000099, ' Nota ')")
        _db.Exec("INSERT INTO LocGridStrings_EN VALUES (850000000099, 'Note')")

        ' The same trimming and table choice as LocStrings apply to LocGridStrings: ' Nota ' reads
        ' as 'Nota', and Inglese switches to the _EN table.
        Using testi As New LocGridStrings(_db.DB, Configurazioni.CodLocalizzazione.Default)
            Assert.Equal("LocGridStrings", testi.TableName)
            Assert.Equal("Nota", testi.GetText(850000000099))
        End Using
        Using testi As New LocGridStrings(_db.DB, Inglese)
            Assert.Equal("LocGridStrings_EN", testi.TableName)
            Assert.Equal("Note", testi.GetText(850000000099))
        End Using
    End Sub

    <Fact>
    Public Sub NazioniFindsCountries()
        ' The insert and last_insert_rowid run in one batch, so Exec returns the new row's ID. The
        ' trailing space in 'Spagna ' checks that GetDescrizione trims.
        Dim id As Integer = CInt(_db.Exec("INSERT INTO Nazione (Descrizione, SiglaEstesa, Sigla) VALUES ('Spagna ', 'ESP', 'ES'); SELECT last_insert_rowid()"))

        Using nazioni As New Nazioni(_db.DB, Configurazioni.CodLocalizzazione.Default)
            Assert.Contains(nazioni.Elenco.Rows.Cast(Of DataRow), Function(r) r(Nazioni.TableField_Sigla).Equals("ES"))
            Assert.Equal(id, nazioni.GetItemID("ES"))
            ' An unknown Sigla gives -1, and an unknown ID gives String.Empty for both the
            ' description and the Sigla.
            Assert.Equal(-1, nazioni.GetItemID("XX"))
            Assert.Equal("Spagna", nazioni.GetDescrizione(id))
            Assert.Equal("ES", nazioni.GetSigla(id))
            Assert.Equal(String.Empty, nazioni.GetDescrizione(-5))
            Assert.Equal(String.Empty, nazioni.GetSigla(-5))
            ' Only SiglaEstesa is requested, so it is column 0 of the single row that matches.
            Assert.Equal("ESP", Assert.Single(nazioni.ItemList({Nazioni.TableField_SiglaEstesa}, "Sigla = 'ES'").Rows.Cast(Of DataRow))(0).ToString())
        End Using
    End Sub

End Class
