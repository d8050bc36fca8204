''' <summary>
''' Exercises the Configurazioni settings reader and writer against the database shared by the "db"
''' collection. Each test inserts its own rows through Add or raw SQL, then opens a Configurazioni
''' on _db.DB and checks typed getters, defaults, overflow, keys per tipo, listing and updates.
''' Every test uses its own Codice values (101-104, 111-119, 121-122, 131, 141-142, 151-154), so
''' rows one test leaves in the shared database do not disturb another. ChangesAreWrittenAndReadBack
''' repeats its checks in a second instance, so values are seen after a reload and not only from the
''' instance that wrote them.
''' </summary>
<Collection("db")>
Public Class ConfigurazioniTests
    Private ReadOnly _db As StandIn
    Private Const Tipo As Configurazioni.TipoConf = Configurazioni.TipoConf.TPTouch

    Public Sub New(db As StandIn)
        _db = db
    End Sub

    ''' <summary>
    ''' INSERT OR REPLACE turns a clash with an existing row into a replacement instead of an error.
    ''' Descrizione is always 'Test', which ReadsEachKindOfSetting reads back through GetItemFromDT.
    ''' </summary>
    Private Sub Add(Codice As String, Valore As String, ValoreNum As Long, Optional CodTipo As Configurazioni.TipoConf = Tipo)
        _db.Exec("INSERT OR REPLACE INTO Configurazioni (CodTipo, Codice, Descrizione, Valore, ValoreNum) VALUES (@p0, @p1, 'Test', @p2, @p3)", CInt(CodTipo), Codice, Valore, ValoreNum)
    End Sub

    <Fact>
    Public Sub ReadsEachKindOfSetting()
        ' The padded text shows that GetConfValString trims: '  Negozio  ' is expected back as
        ' 'Negozio'.
        Add("101", "  Negozio  ", 0)
        Add("102", "", 1250)
        Add("103", "", 1)
        ' The binary setting is stored encrypted with ENCRYPTBYPASSPHRASE, and GetConfValBinary is
        ' expected to decrypt it to 'segreto'. The second test shows that the passphrase here has
        ' to be the one Configurazioni decrypts with.
        _db.Exec("INSERT INTO Configurazioni (CodTipo, Codice, ValoreBinary) VALUES (@p0, '104', ENCRYPTBYPASSPHRASE('<PASSPHRASE>', 'segreto'))", CInt(Tipo))

        Using conf As New Configurazioni(_db.DB)
            Assert.Equal("Negozio", conf.GetConfValString(Tipo, "101"))
            Assert.Equal(1250L, conf.GetConfValInt64(Tipo, "102"))
            Assert.Equal(1250, conf.GetConfValInt32(Tipo, "102"))
            Assert.Equal(1250S, conf.GetConfValInt16(Tipo, "102"))
            ' The same ValoreNum 1250 reads as 12.5 with the default scale, which is 1250 / 100,
            ' and as 1.25 with scale 3, which is 1250 / 10^3.
            Assert.Equal(12.5D, conf.GetConfValDecimal(Tipo, "102"))
            Assert.Equal(1.25D, conf.GetConfValDecimal(Tipo, "102", 3))
            Assert.Equal(CByte(1), conf.GetConfValByte(Tipo, "103"))
            ' ValoreNum 1 reads True; the next test shows that ValoreNum 2 reads False.
            Assert.True(conf.GetConfBoolean(Tipo, "103"))
            Assert.Equal("segreto", conf.GetConfValBinary(Tipo, "104"))
            Dim item As Configurazioni.Configurazione = conf.GetItemFromDT(Tipo, "101")
            ' ID is generated by the database, so only that it is positive is checked.
            Assert.True(item.ID > 0)
            Assert.Equal(Tipo, item.CodTipo)
            Assert.Equal("Test", item.Descrizione)
        End Using
    End Sub

    <Fact>
    Public Sub MissingOrUnreadableSettingsGiveDefaults()
        Add("111", "", 2)
        _db.Exec("INSERT INTO Configurazioni (CodTipo, Codice, ValoreBinary) VALUES (@p0, '112', ENCRYPTBYPASSPHRASE('altra', 'segreto'))", CInt(Tipo))

        Using conf As New Configurazioni(_db.DB)
            ' A missing Codice gives an item whose ID is -1 rather than an exception, and each
            ' typed getter falls back to 0 or String.Empty.
            Assert.Equal(-1L, conf.GetItemFromDT(Tipo, "119").ID)
            Assert.Equal(0, conf.GetConfValInt32(Tipo, "119"))
            Assert.Equal(String.Empty, conf.GetConfValString(Tipo, "119"))
            Assert.Equal(String.Empty, conf.GetConfValBinary(Tipo, "119"))
            ' The optional default of GetConfBoolean is used only when the row is missing; without
            ' it, a missing row reads False.
            Assert.True(conf.GetConfBoolean(Tipo, "119", True))
            Assert.False(conf.GetConfBoolean(Tipo, "119"))
            ' Only ValoreNum 1 reads True, and a row that exists ignores the default.
            Assert.False(conf.GetConfBoolean(Tipo, "111", True))
            ' A value encrypted under another passphrase reads empty.
            Assert.Equal(String.Empty, conf.GetConfValBinary(Tipo, "112"))
        End Using
    End Sub

    <Fact>
    Public Sub ValuesOutOfRangeThrowOverflow()
        Add("121", "", 40000)
        Add("122", "", -1)

        Using conf As New Configurazioni(_db.DB)
            ' 40000 is above Int16's 32767 and Byte's 255, and -1 is below Byte's 0, so the
            ' narrowing getters must throw OverflowException instead of truncating.
            Assert.Throws(Of OverflowException)(Function() conf.GetConfValInt16(Tipo, "121"))
            Assert.Throws(Of OverflowException)(Function() conf.GetConfValByte(Tipo, "121"))
            Assert.Throws(Of OverflowException)(Function() conf.GetConfValByte(Tipo, "122"))
        End Using
    End Sub

    <Fact>
    Public Sub SameCodiceUnderTwoTipoConfAreTwoSettings()
        Add("131", "touch", 0)
        ' Both inserts survive INSERT OR REPLACE, so the row is keyed on CodTipo together with
        ' Codice; a key on Codice alone would let the second insert replace the first.
        Add("131", "server", 0, Configurazioni.TipoConf.ServerCMD)

        Using conf As New Configurazioni(_db.DB)
            Assert.Equal("touch", conf.GetConfValString(Tipo, "131"))
            Assert.Equal("server", conf.GetConfValString(Configurazioni.TipoConf.ServerCMD, "131"))
        End Using
    End Sub

    <Fact>
    Public Sub ListsSettingsWithFilterAndSort()
        Add("141", "b", 0)
        Add("142", "a", 0)

        Using conf As New Configurazioni(_db.DB)
            ' The filter and sort are passed as raw expressions over the table's columns. The
            ' CodTipo literal has to equal CInt(Tipo), the value Add wrote, or the two rows would
            ' not be listed. Sorting by Valore puts 'a' (142) before 'b' (141), the reverse of
            ' insertion order.
            Dim dt As DataTable = conf.ItemList("CodTipo = 9000 AND Codice IN ('141', '142')", "Valore")
            Assert.Equal({"142", "141"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("Codice").ToString()))
        End Using
    End Sub

    <Fact>
    Public Sub ChangesAreWrittenAndReadBack()
        Add("151", "vecchio", 7)
        Add("152", "", 0)
        Add("153", "", 1)
        Add("154", "", 0)

        Using conf As New Configurazioni(_db.DB)
            ' Besides trimming, writing a string resets the row's ValoreNum, so the 7 stored by
            ' Add reads back as 0.
            conf.UpdConfString(Tipo, "151", "  nuovo  ")
            conf.UpdConfNumeric(Tipo, "152", 99)
            ' Writing False stores ValoreNum 0, which the reload below reads both as a number and
            ' as a Boolean that ignores the True default.
            conf.UpdConfBoolean(Tipo, "153", False)
            ' UpdItem writes Valore and ValoreNum together, in contrast to the single-value Upd
            ' methods above.
            conf.UpdItem(Tipo, "154", "testo", 5)
            Assert.Equal("nuovo", conf.GetConfValString(Tipo, "151"))
            Assert.Equal(0L, conf.GetConfValInt64(Tipo, "151"))
            Assert.Equal(99L, conf.GetConfValInt64(Tipo, "152"))
        End Using

        ' The new instance re-reads the database, which shows that every update above was saved
        ' and not only cached in the first instance.
        Using conf As New Configurazioni(_db.DB)
            Assert.Equal("nuovo", conf.GetConfValString(Tipo, "151"))
            Assert.Equal(0L, conf.GetConfValInt64(Tipo, "151"))
            Assert.Equal(99L, conf.GetConfValInt64(Tipo, "152"))
            Assert.Equal(0L, conf.GetConfValInt64(Tipo, "153"))
            Assert.False(conf.GetConfBoolean(Tipo, "153", True))
            Assert.Equal("testo", conf.GetConfValString(Tipo, "154"))
            Assert.Equal(5L, conf.GetConfValInt64(Tipo, "154"))
        End Using
    End Sub

End Class
