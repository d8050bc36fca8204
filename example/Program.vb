''' <summary>
''' Reads settings, texts, countries, users and toolbar commands from the database at host,port.
''' </summary>
Module Program

    Sub Main(args As String())
        ' Only args(0) is read, so with no argument the index throws IndexOutOfRangeException
        ' before any object is built.
        Dim db As New TPCommonDB.MSSQLServer.DBParameters With {
            .Server = args(0), .Database = "TPPos", .User = "sa", .Password = "tppos"}

        ' Each Using block disposes its object at End Using, so the five readers are opened and
        ' released one after another and are never open together.
        Using conf As New Configurazioni(db)
            Console.WriteLine("SMTP server: {0}:{1}", conf.GetConfValString(Configurazioni.TipoConf.Generiche, Configurazioni.Generiche_SMTPServer),
                              conf.GetConfValInt32(Configurazioni.TipoConf.Generiche, Configurazioni.Generiche_SMTPServerPort))
            Console.WriteLine("Rows per page: {0}", conf.GetConfValInt16(Configurazioni.TipoConf.Articoli, Configurazioni.Articoli_ElencoMaxPageRows))
        End Using

        Using testi As New LocStrings(db, Configurazioni.CodLocalizzazione.Inglese)
            Console.WriteLine("Text 1 ({0}): {1}", testi.TableName, testi.GetText(LocStrings.Generiche_MSG_ImportTerm))
        End Using

        Using nazioni As New Nazioni(db, Configurazioni.CodLocalizzazione.Default)
            For Each row As DataRow In nazioni.Elenco.Rows
                Console.WriteLine("Country: {0} {1}", row(Nazioni.TableField_Sigla), row(Nazioni.TableField_Descrizione))
            Next
        End Using

        Using utenti As New Utenti(db)
            For Each row As DataRow In utenti.ItemList().Rows
                ' ItemList supplies only the rows, so each user is read again through GetItem by
                ' its ID column, with one GetItem call per row.
                Dim utente As Utenti.Utente = utenti.GetItem(CInt(row(Utenti.TableField_ID)))
                Console.WriteLine("User: {0} (admin: {1}, points of sale: {2})", utente.Nome, utente.IsAdmin, String.Join(",", utente.IDPVVisioneDati))
            Next
        End Using

        Using comandi As New ToolbarComandi(db)
            ' Sort is passed by name with the position field, which leaves ItemList's other
            ' optional parameters at their defaults.
            For Each row As DataRow In comandi.ItemList(Sort:=ToolbarComandi.TableField_Posizione).Rows
                Console.WriteLine("Command {0}: {1} ({2}, {3})", row(ToolbarComandi.TableField_Posizione), row(ToolbarComandi.TableField_Descrizione),
                                  row(ToolbarComandi.TableField_Comando), row(ToolbarComandi.TableField_DescrStileEsecuzione))
            Next
        End Using
    End Sub

End Module
