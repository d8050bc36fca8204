''' <summary>
''' Tests UtenteAbilitazioni, the per-user permission cache. InitCacheAbilitazioniUtente loads one
''' user's rows, the Get and Set methods read and change the enable flag and the text flags by index
''' in memory, and AddItems writes the changed sections to Utente_Abilitazioni. The constructor adds
''' the two sections used here, and NuovoUtente creates a new user through Utenti, so each test
''' starts with no saved rows. Reads after AddItems go through a new instance, so they come from the
''' database.
''' </summary>
<Collection("db")>
Public Class UtenteAbilitazioniTests
    Private ReadOnly _db As StandIn
    Private Const Listini As Gestioni.CodiciGestione = Gestioni.CodiciGestione.GestPrzVendListinoForn
    Private Const Giacenze As Gestioni.CodiciGestione = Gestioni.CodiciGestione.GiacenzeArtPuntiVendita

    Public Sub New(db As StandIn)
        _db = db
        _db.AddSection(Listini)
        _db.AddSection(Giacenze)
    End Sub

    Private Function NuovoUtente(Nome As String) As Integer
        Using utenti As New Utenti(_db.DB)
            Dim u As New Utenti.Utente
            u.SetDefault()
            u.Nome = Nome
            u.Password = "x"
            utenti.AddItem(u)
            ' Only the ID that AddItem assigns is needed by the tests.
            Return u.ID
        End Using
    End Function

    <Fact>
    Public Sub SavesChangedPermissionsAndReadsThemBack()
        Dim id As Integer = NuovoUtente("permessi")
        Using ab As New UtenteAbilitazioni(_db.DB)
            ab.InitCacheAbilitazioniUtente(id)
            ' Before any Set, a section with no saved row reads disabled, and its flags read
            ' String.Empty.
            Assert.False(ab.GetCodAbilitazione(Listini))
            Assert.Equal(String.Empty, ab.GetFlagGestione(Listini, 0))
            ab.SetCodAbilitazione(Listini, True)
            ab.SetFlagGestione(Listini, 0, "a")
            ab.SetFlagGestione(Listini, 1, "b")
            ' Setting index 3 while index 2 is unset leaves 2 empty, and an index beyond any set
            ' one, such as 9, also reads String.Empty.
            ab.SetFlagGestione(Listini, 3, "x")
            Assert.Equal("b", ab.GetFlagGestione(Listini, 1))
            Assert.Equal(String.Empty, ab.GetFlagGestione(Listini, 2))
            Assert.Equal(String.Empty, ab.GetFlagGestione(Listini, 9))
            ab.AddItems()
        End Using

        ' Only the changed section was saved.
        Assert.Equal(1, CInt(_db.Exec("SELECT COUNT(*) FROM Utente_Abilitazioni WHERE IDUtente = @p0", id)))
        ' A new instance reloads from the database: Listini keeps its enable flag and its index 3,
        ' while Giacenze, never changed, reads disabled.
        Using ab As New UtenteAbilitazioni(_db.DB)
            ab.InitCacheAbilitazioniUtente(id)
            Assert.True(ab.GetCodAbilitazione(Listini))
            Assert.False(ab.GetCodAbilitazione(Giacenze))
            Assert.Equal("x", ab.GetFlagGestione(Listini, 3))
        End Using
    End Sub

    <Fact>
    Public Sub LoadsOneRowPerSection()
        Dim id As Integer = NuovoUtente("sezioni")
        Using ab As New UtenteAbilitazioni(_db.DB), g As New Gestioni(_db.DB)
            ab.InitCacheAbilitazioniUtente(id)
            ab.SetCodAbilitazione(Giacenze, True)
            ab.SetFlagGestione(Giacenze, 1, "r")
            ab.AddItems()

            ab.InitCacheAbilitazioniUtente(id)
            ' Every section listed by Gestioni must answer GetFlagGestione after the reload,
            ' including sections without a row for this user; index 5 was never set anywhere.
            For Each sezione As DataRow In g.ItemList().Rows
                Assert.Equal(String.Empty, ab.GetFlagGestione(CType(sezione(Gestioni.TableField_Codice), Gestioni.CodiciGestione), 5))
            Next
            Using conn As SqlConnection = New TPCommonDB.MSSQLServer().OpenDBConn(_db.DB, 10, 30)
                ' The view must hold exactly one row for this user, the Giacenze row just saved.
                ' DataRow2Item must map it to the user's ID with Abilitazione True.
                Dim vista As DataTable = New TPCommonDB.MSSQLServer().GetDataTable("SELECT * FROM viewUtente_Abilitazioni WHERE IDUtente = " & id, conn, Nothing, 30)
                Dim item As UtenteAbilitazioni.UtenteAbilitazione = ab.DataRow2Item(Assert.Single(vista.Rows.Cast(Of DataRow)))
                Assert.Equal(id, item.IDUtente)
                Assert.True(item.Abilitazione)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SectionsWithoutAUserRowReadAsDisabledAndKeepFlagEdits()
        Dim id As Integer = NuovoUtente("senza righe")
        Using ab As New UtenteAbilitazioni(_db.DB)
            ab.InitCacheAbilitazioniUtente(id)
            ' FatturaPA is not among the database's sections, so the cache has no row for it.
            Assert.Equal(String.Empty, ab.GetFlagGestione(Gestioni.CodiciGestione.FatturaPA, 0))
            ' A flag set on a section without a user row does not enable it, yet the edit is still
            ' kept and saved by AddItems.
            ab.SetFlagGestione(Listini, 0, "a")
            Assert.False(ab.GetCodAbilitazione(Listini))
            ab.SetFlagGestione(Giacenze, 0, "g")
            ' Disabling a section that already reads disabled must not drop the flag edit made
            ' before.
            ab.SetCodAbilitazione(Giacenze, False)
            ab.AddItems()
        End Using
        Using ab As New UtenteAbilitazioni(_db.DB)
            ab.InitCacheAbilitazioniUtente(id)
            Assert.Equal("a", ab.GetFlagGestione(Listini, 0))
            Assert.Equal("g", ab.GetFlagGestione(Giacenze, 0))
            Assert.False(ab.GetCodAbilitazione(Giacenze))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutCacheReadsFlagsFromTheView()
        Dim id As Integer = NuovoUtente("vista")
        Using ab As New UtenteAbilitazioni(_db.DB)
            ab.InitCacheAbilitazioniUtente(id)
            ab.SetFlagGestione(Listini, 0, "v")
            ab.AddItems()
        End Using
        ' Deleting the other users' Listini rows leaves this user's 'v' as the only Listini row,
        ' which the read without a loaded cache is expected to return.
        _db.Exec("DELETE FROM Utente_Abilitazioni WHERE IDUtente <> @p0 AND IDGestione = (SELECT IDGestione FROM Gestioni WHERE Codice = @p1)", id, CInt(Listini))
        Using ab As New UtenteAbilitazioni(_db.DB)
            Assert.Equal("v", ab.GetFlagGestione(Listini, 0))
        End Using
    End Sub

End Class
