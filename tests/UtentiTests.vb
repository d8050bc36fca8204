''' <summary>
''' Tests Utenti against the shared database: adding, reading and updating users, the TimeStamp
''' check on updates, and CheckItem validation. NuovoUtente builds an unsaved Utente from SetDefault
''' with a name, a password and a note. Each test uses its own names, so GetItemID and the
''' uniqueness check are not disturbed by users from other tests.
''' </summary>
<Collection("db")>
Public Class UtentiTests
    Private ReadOnly _db As StandIn

    Public Sub New(db As StandIn)
        _db = db
    End Sub

    Private Shared Function NuovoUtente(Nome As String) As Utenti.Utente
        Dim u As New Utenti.Utente
        u.SetDefault()
        u.Nome = Nome
        u.Password = "Segreta1"
        u.Nota = "Cassa"
        Return u
    End Function

    <Fact>
    Public Sub AddsReadsAndUpdatesUsers()
        Using utenti As New Utenti(_db.DB)
            Dim u As Utenti.Utente = NuovoUtente("mario")
            utenti.AddItem(u)
            Assert.True(u.ID > 0)
            ' AddItem fills in the ID and an 8-byte TimeStamp, the size of a SQL Server
            ' rowversion.
            Assert.Equal(8, CType(u.TimeStamp, Byte()).Length)
            Dim stored As String = CStr(_db.Exec("SELECT Password FROM Utente WHERE IDUtente = @p0", u.ID))
            ' The stored Password differs from the plain text, yet GetItem returns 'Segreta1', so
            ' the value is transformed on write and turned back on read.
            Assert.NotEqual("Segreta1", stored)
            ' IDPVVisioneDati is stored as a '|'-separated string and read back as an array, here
            ' {"3", "5"}.
            _db.Exec("UPDATE Utente SET IDPVVisioneDati = '3|5' WHERE IDUtente = @p0", u.ID)

            Dim letto As Utenti.Utente = utenti.GetItem(u.ID)
            Assert.Equal("mario", letto.Nome)
            Assert.Equal("Segreta1", letto.Password)
            Assert.Equal("Cassa", letto.Nota)
            Assert.True(letto.Attivo)
            Assert.False(letto.IsAdmin)
            Assert.Equal({"3", "5"}, letto.IDPVVisioneDati)

            letto.IsAdmin = True
            letto.Password = "Nuova2"
            Dim prima As Object = letto.TimeStamp
            utenti.UpdItem(letto)
            ' UpdItem replaces the item's TimeStamp with the new one from the database, so the
            ' same item can be updated again.
            Assert.NotEqual(prima, letto.TimeStamp)
            Assert.True(utenti.GetItem(u.ID).IsAdmin)
            Assert.Equal("Nuova2", utenti.GetItem(u.ID).Password)

            Assert.Equal(u.ID, utenti.GetItemID("mario"))
            Assert.Equal(-1, utenti.GetItemID("nessuno"))
            Assert.Single(utenti.ItemList(Filter:="Nome = 'mario'").Rows.Cast(Of DataRow))

            ' A missing ID gives an item with ID -1 and an empty IDPVVisioneDati array rather than
            ' Nothing.
            Dim mancante As Utenti.Utente = utenti.GetItem(-7)
            Assert.Equal(-1, mancante.ID)
            Assert.Empty(mancante.IDPVVisioneDati)
        End Using
    End Sub

    <Fact>
    Public Sub StaleTimeStampChangesNothing()
        Using utenti As New Utenti(_db.DB)
            Dim u As Utenti.Utente = NuovoUtente("luigi")
            utenti.AddItem(u)
            Dim vecchio As Utenti.Utente = utenti.GetItem(u.ID)
            u.Nota = "Prima modifica"
            utenti.UpdItem(u)

            vecchio.Nota = "Seconda modifica"
            ' vecchio still carries the TimeStamp from before the first update, so its update is
            ' refused and the first edit remains.
            Assert.Throws(Of SqlException)(Sub() utenti.UpdItem(vecchio))
            Assert.Equal("Prima modifica", utenti.GetItem(u.ID).Nota)
        End Using
    End Sub

    <Fact>
    Public Sub ChecksUsers()
        Using utenti As New Utenti(_db.DB)
            Dim u As Utenti.Utente = NuovoUtente("Anna")
            utenti.AddItem(u)

            Assert.Equal(Utenti.CheckItemResult.OK, utenti.CheckItem(u))
            Dim altro As Utenti.Utente = NuovoUtente("ANNA")
            ' 'ANNA' clashes with the saved 'Anna', so the uniqueness check ignores case. u itself
            ' passed, so its own row does not count against it.
            Assert.Equal(Utenti.CheckItemResult.NomeNonUnivoco, utenti.CheckItem(altro))
            altro.Nome = " "
            ' A name of spaces only counts as missing.
            Assert.Equal(Utenti.CheckItemResult.NomeObbligatorio, utenti.CheckItem(altro))
            altro.Nome = "Bruno"
            altro.Password = String.Empty
            ' An empty password is reported once the name is valid and unique.
            Assert.Equal(Utenti.CheckItemResult.PasswordObbligatoria, utenti.CheckItem(altro))
        End Using
    End Sub

End Class
