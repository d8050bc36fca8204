''' <summary>
''' Exercises adding, reading, updating, listing, deleting, swapping and checking toolbar commands
''' through ToolbarComandi against the shared database. NuovoComando fills a Comando with a chosen
''' Posizione, and each test uses its own positions (200, 210-211, 220). Updates and deletes check
''' the item's TimeStamp: an item holding an outdated TimeStamp is refused with an SqlException and
''' the stored row stays unchanged.
''' </summary>
<Collection("db")>
Public Class ToolbarComandiTests
    Private ReadOnly _db As StandIn

    Public Sub New(db As StandIn)
        _db = db
    End Sub

    Private Shared Function NuovoComando(Posizione As Byte) As ToolbarComandi.Comando
        Dim c As New ToolbarComandi.Comando
        ' SetDefault runs first so that every field not assigned below still has a value before
        ' AddItem.
        c.SetDefault()
        c.Comando = "report.exe"
        c.Parametri = "/p"
        c.Descrizione = "Report " & Posizione
        c.StileEsecuzione = AppWinStyle.MaximizedFocus
        c.TempoAttesa = 30
        c.Posizione = Posizione
        c.FLOnlyAdmin = True
        Return c
    End Function

    <Fact>
    Public Sub AddsUpdatesListsAndDeletesCommands()
        Using comandi As New ToolbarComandi(_db.DB)
            Dim c As ToolbarComandi.Comando = NuovoComando(200)
            ' AddItem writes the generated ID and the TimeStamp back into c, and the copy from
            ' GetItem must carry the same TimeStamp.
            comandi.AddItem(c)
            Assert.True(c.ID > 0)

            Dim letto As ToolbarComandi.Comando = comandi.GetItem(c.ID)
            Assert.Equal("report.exe", letto.Comando)
            Assert.Equal(AppWinStyle.MaximizedFocus, letto.StileEsecuzione)
            Assert.Equal(30S, letto.TempoAttesa)
            Assert.Equal(CByte(200), letto.Posizione)
            Assert.True(letto.FLOnlyAdmin)
            Assert.Equal(c.TimeStamp, letto.TimeStamp)

            letto.Descrizione = "Stampa"
            letto.StileEsecuzione = AppWinStyle.Hide
            ' UpdItem refreshes letto's TimeStamp. That is why DelItem(letto) succeeds later,
            ' while c, still holding the TimeStamp from AddItem, is refused.
            comandi.UpdItem(letto)
            Assert.Equal("Stampa", comandi.GetItem(c.ID).Descrizione)

            Dim row As DataRow = Assert.Single(comandi.ItemList(Filter:="IDComando = " & c.ID).Rows.Cast(Of DataRow))
            ' The list carries a description column for StileEsecuzione, and Hide is expected to
            ' read 'Nascosto'.
            Assert.Equal("Nascosto", row(ToolbarComandi.TableField_DescrStileEsecuzione).ToString())

            Assert.Throws(Of SqlException)(Sub() comandi.DelItem(c))
            Assert.Equal("Stampa", comandi.GetItem(c.ID).Descrizione)
            Assert.Throws(Of SqlException)(Sub() comandi.UpdItem(c))
            Assert.Equal("Stampa", comandi.GetItem(c.ID).Descrizione)

            comandi.DelItem(letto)
            ' A deleted or missing ID gives an item whose ID is -1 instead of an exception.
            Assert.Equal(-1, comandi.GetItem(c.ID).ID)
        End Using
    End Sub

    <Fact>
    Public Sub SwapsPositions()
        Using comandi As New ToolbarComandi(_db.DB)
            Dim a As ToolbarComandi.Comando = NuovoComando(210)
            Dim b As ToolbarComandi.Comando = NuovoComando(211)
            comandi.AddItem(a)
            comandi.AddItem(b)

            ' CambiaPosizione takes two positions, not IDs, and swaps the rows that hold them.
            comandi.CambiaPosizione(210, 211)
            Assert.Equal(CByte(211), comandi.GetItem(a.ID).Posizione)
            Assert.Equal(CByte(210), comandi.GetItem(b.ID).Posizione)
        End Using
    End Sub

    <Fact>
    Public Sub ChecksCommands()
        Using comandi As New ToolbarComandi(_db.DB)
            Dim c As ToolbarComandi.Comando = NuovoComando(220)
            Assert.Equal(ToolbarComandi.CheckItemResult.OK, comandi.CheckItem(c))
            c.Comando = " "
            ' A Comando of spaces only counts as missing.
            Assert.Equal(ToolbarComandi.CheckItemResult.ComandoObbligatorio, comandi.CheckItem(c))
            c.Descrizione = String.Empty
            ' With both fields empty, DescrizioneObbligatoria is reported, so the description
            ' check comes before the command check.
            Assert.Equal(ToolbarComandi.CheckItemResult.DescrizioneObbligatoria, comandi.CheckItem(c))
        End Using
    End Sub

End Class
