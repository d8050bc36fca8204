''' <summary>
''' Checks Gestioni, the reader of the encrypted enable flag of each section, against the shared
''' database. Every section reads disabled, including the one the test adds; ItemList exposes the
''' decrypted flag as a column; and SetCodAbilitazione is rejected by the database. AddSection uses
''' INSERT OR IGNORE, so a section another test class already added is left as it is.
''' </summary>
<Collection("db")>
Public Class GestioniTests
    Private ReadOnly _db As StandIn

    Public Sub New(db As StandIn)
        _db = db
    End Sub

    <Fact>
    Public Sub EverySectionReadsDisabled()
        _db.AddSection(Gestioni.CodiciGestione.GestioneLotti)

        Using g As New Gestioni(_db.DB)
            ' The loop covers every CodiciGestione value, including ones with no row in Gestioni,
            ' so a missing section must also read False. The enum name labels any failure.
            For Each codice As Gestioni.CodiciGestione In [Enum].GetValues(GetType(Gestioni.CodiciGestione))
                Assert.False(g.GetCodAbilitazione(codice), codice.ToString())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ListsTheViewWithTheDecryptedFlag()
        _db.AddSection(Gestioni.CodiciGestione.GestioneLotti)
        Dim fields As String() = {Gestioni.TableField_Codice, Gestioni.TableField_DescrModulo, Gestioni.TableField_Ordinamento}

        Using g As New Gestioni(_db.DB)
            ' The row with Codice 140 is expected to have DescrModulo 'Nucleo' and Ordinamento 1.
            ' The decrypted flag column comes back even though it is not among the three requested
            ' fields.
            Dim dt As DataTable = g.ItemList(fields, "Codice = 140", "Codice")
            Assert.Equal(3, fields.Length)
            Dim row As DataRow = Assert.Single(dt.Rows.Cast(Of DataRow))
            Assert.Equal("Nucleo", row(Gestioni.TableField_DescrModulo).ToString())
            Assert.Equal(1, CInt(row(Gestioni.TableField_Ordinamento)))
            Assert.False(CBool(row(Gestioni.TableField_CodAbilitazioneEncoded)))

            ' Without arguments, all columns and rows are returned, and every row's decrypted flag
            ' must be False.
            dt = g.ItemList()
            Assert.True(dt.Columns.Contains(Gestioni.TableField_Descrizione))
            Assert.True(dt.Rows.Count >= 6)
            Assert.All(dt.Rows.Cast(Of DataRow), Sub(r) Assert.False(CBool(r(Gestioni.TableField_CodAbilitazioneEncoded))))
        End Using
    End Sub

    <Fact>
    Public Sub EnablingIsRefused()
        Using g As New Gestioni(_db.DB)
            ' The database refuses the write with an SqlException. A fresh instance then confirms
            ' that Articoli is still disabled.
            Assert.Throws(Of SqlException)(Sub() g.SetCodAbilitazione(Gestioni.CodiciGestione.Articoli, 1))
        End Using
        Using g As New Gestioni(_db.DB)
            Assert.False(g.GetCodAbilitazione(Gestioni.CodiciGestione.Articoli))
        End Using
    End Sub

End Class
