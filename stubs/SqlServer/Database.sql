-- Stands in for SQL Server: the database that TPPosConfigurazioni reads, in SQLite. Database.vb runs
-- this script when the database file is missing. TimeStampCol acts as a rowversion: a new 8-byte
-- value on each insert and update. Stored procedures are kept in StoredProcedure as SQLite statements
-- with @parameters; a result whose columns are named @parameter gives the output parameters.

CREATE TABLE Configurazioni (IDConf INTEGER PRIMARY KEY, CodTipo INT NOT NULL, Codice VARCHAR(10) NOT NULL,
    Descrizione NVARCHAR, DescrEstesa NVARCHAR, Valore NVARCHAR, ValoreNum BIGINT NOT NULL DEFAULT 0, ValoreBinary VARBINARY,
    TimeStampCol ROWVERSION DEFAULT (randomblob(8)), UNIQUE (CodTipo, Codice));

CREATE TABLE Modulo (IDModulo INTEGER PRIMARY KEY, Descrizione NVARCHAR, Ordinamento INT);
CREATE TABLE Gestioni (IDGestione INTEGER PRIMARY KEY, IDModulo INT REFERENCES Modulo, Codice INT NOT NULL UNIQUE,
    Descrizione NVARCHAR, CodAbilitazione VARBINARY, TimeStampCol ROWVERSION DEFAULT (randomblob(8)));
CREATE VIEW viewGestioni AS SELECT g.IDGestione, g.IDModulo, g.Codice, g.Descrizione, g.CodAbilitazione,
    m.Descrizione AS DescrModulo, m.Ordinamento FROM Gestioni g JOIN Modulo m ON m.IDModulo = g.IDModulo;

CREATE TABLE InfoComuni (IDInfoComune INTEGER PRIMARY KEY, CodTipo SMALLINT, Codice SMALLINT, Descrizione NVARCHAR);
CREATE TABLE InfoComuni_EN (IDInfoComune INTEGER PRIMARY KEY, CodTipo SMALLINT, Codice SMALLINT, Descrizione NVARCHAR);
CREATE TABLE LocGridStrings (Codice BIGINT PRIMARY KEY, Testo NVARCHAR);
CREATE TABLE LocGridStrings_EN (Codice BIGINT PRIMARY KEY, Testo NVARCHAR);
CREATE TABLE LocStrings (Codice BIGINT PRIMARY KEY, Testo NVARCHAR);
CREATE TABLE LocStrings_EN (Codice BIGINT PRIMARY KEY, Testo NVARCHAR);

CREATE TABLE Nazione (IDNazione INTEGER PRIMARY KEY, Descrizione NVARCHAR, SiglaEstesa NVARCHAR, Sigla NVARCHAR, Predefinito BIT NOT NULL DEFAULT 0,
    TimeStampCol ROWVERSION DEFAULT (randomblob(8)));

CREATE TABLE TPPos_ToolbarComandi (IDComando INTEGER PRIMARY KEY, Comando NVARCHAR, Parametri NVARCHAR, StileEsecuzione SMALLINT,
    TempoAttesa SMALLINT, Posizione TINYINT, Descrizione NVARCHAR, ToolTip NVARCHAR, Icona NVARCHAR, FLAttivo BIT, FLAttendiTermine BIT,
    WaitMsg NVARCHAR, FLOnlyAdmin BIT, TimeStampCol ROWVERSION DEFAULT (randomblob(8)));
CREATE VIEW viewTPPos_ToolbarComandi AS SELECT *, CASE StileEsecuzione WHEN 0 THEN 'Nascosto' WHEN 1 THEN 'Normale'
    WHEN 2 THEN 'Ridotto a icona' WHEN 3 THEN 'Ingrandito' WHEN 4 THEN 'Normale senza attivazione'
    WHEN 6 THEN 'Ridotto a icona senza attivazione' END AS DescrStileEsecuzione FROM TPPos_ToolbarComandi;

CREATE TABLE Utente (IDUtente INTEGER PRIMARY KEY, Nome NVARCHAR COLLATE NOCASE NOT NULL, Password NVARCHAR, FLAttivo BIT,
    FLIsAdmin BIT, FLShowToolbarComandi BIT, IDPVVisioneDati NVARCHAR, Nota NVARCHAR, TimeStampCol ROWVERSION DEFAULT (randomblob(8)));
CREATE TABLE Utente_Abilitazioni (IDUtente INT NOT NULL REFERENCES Utente, IDGestione INT NOT NULL REFERENCES Gestioni,
    CodAbilitazione BIT, Flags NVARCHAR, TimeStampCol ROWVERSION DEFAULT (randomblob(8)), PRIMARY KEY (IDUtente, IDGestione));
CREATE VIEW viewUtente_Abilitazioni AS SELECT ua.IDUtente, ua.IDGestione, g.Codice AS CodGestione,
    ua.CodAbilitazione AS CodAbilitazioneEncoded, ua.Flags, ua.TimeStampCol
    FROM Utente_Abilitazioni ua JOIN Gestioni g ON g.IDGestione = ua.IDGestione;

CREATE TRIGGER ConfigurazioniTimeStamp AFTER UPDATE ON Configurazioni BEGIN
    UPDATE Configurazioni SET TimeStampCol = randomblob(8) WHERE rowid = NEW.rowid; END;
CREATE TRIGGER GestioniTimeStamp AFTER UPDATE ON Gestioni BEGIN
    UPDATE Gestioni SET TimeStampCol = randomblob(8) WHERE rowid = NEW.rowid; END;
CREATE TRIGGER NazioneTimeStamp AFTER UPDATE ON Nazione BEGIN
    UPDATE Nazione SET TimeStampCol = randomblob(8) WHERE rowid = NEW.rowid; END;
CREATE TRIGGER ToolbarComandiTimeStamp AFTER UPDATE ON TPPos_ToolbarComandi BEGIN
    UPDATE TPPos_ToolbarComandi SET TimeStampCol = randomblob(8) WHERE rowid = NEW.rowid; END;
CREATE TRIGGER UtenteTimeStamp AFTER UPDATE ON Utente BEGIN
    UPDATE Utente SET TimeStampCol = randomblob(8) WHERE rowid = NEW.rowid; END;
CREATE TRIGGER UtenteAbilitazioniTimeStamp AFTER UPDATE ON Utente_Abilitazioni BEGIN
    UPDATE Utente_Abilitazioni SET TimeStampCol = randomblob(8) WHERE rowid = NEW.rowid; END;

CREATE TABLE StoredProcedure (Name NVARCHAR PRIMARY KEY COLLATE NOCASE, Body NVARCHAR NOT NULL);

INSERT INTO StoredProcedure VALUES ('uspInsUtente', '
    INSERT INTO Utente (Nome, Password, FLAttivo, FLIsAdmin, FLShowToolbarComandi, Nota)
        VALUES (@Nome, @Password, @FLAttivo, @FLIsAdmin, @FLShowToolbarComandi, @Nota);
    SELECT IDUtente AS "@IDUtente", TimeStampCol AS "@TimeStampCol" FROM Utente WHERE IDUtente = last_insert_rowid();');

INSERT INTO StoredProcedure VALUES ('uspUpdUtente', '
    SELECT RAISERROR(''The user was changed or deleted by another user.'')
        WHERE NOT EXISTS (SELECT 1 FROM Utente WHERE IDUtente = @IDUtente AND TimeStampCol = @OriginalTimeStampCol);
    UPDATE Utente SET Nome = @Nome, Password = @Password, FLAttivo = @FLAttivo, FLIsAdmin = @FLIsAdmin,
        FLShowToolbarComandi = @FLShowToolbarComandi, Nota = @Nota WHERE IDUtente = @IDUtente;
    SELECT TimeStampCol AS "@TimeStampCol" FROM Utente WHERE IDUtente = @IDUtente;');

INSERT INTO StoredProcedure VALUES ('uspInsTPPosToolbarComando', '
    INSERT INTO TPPos_ToolbarComandi (Comando, Parametri, StileEsecuzione, TempoAttesa, Posizione, Descrizione, ToolTip,
        Icona, FLAttivo, FLAttendiTermine, FLOnlyAdmin, WaitMsg)
        VALUES (@Comando, @Parametri, @StileEsecuzione, @TempoAttesa, @Posizione, @Descrizione, @ToolTip,
        @Icona, @FLAttivo, @FLAttendiTermine, @FLOnlyAdmin, @WaitMsg);
    SELECT IDComando AS "@IDComando", TimeStampCol AS "@TimeStampCol" FROM TPPos_ToolbarComandi WHERE IDComando = last_insert_rowid();');

INSERT INTO StoredProcedure VALUES ('uspUpdTPPosToolbarComando', '
    SELECT RAISERROR(''The command was changed or deleted by another user.'')
        WHERE NOT EXISTS (SELECT 1 FROM TPPos_ToolbarComandi WHERE IDComando = @IDComando AND TimeStampCol = @OriginalTimeStampCol);
    UPDATE TPPos_ToolbarComandi SET Comando = @Comando, Parametri = @Parametri, StileEsecuzione = @StileEsecuzione,
        TempoAttesa = @TempoAttesa, Posizione = @Posizione, Descrizione = @Descrizione, ToolTip = @ToolTip, Icona = @Icona,
        FLAttivo = @FLAttivo, FLAttendiTermine = @FLAttendiTermine, FLOnlyAdmin = @FLOnlyAdmin, WaitMsg = @WaitMsg
        WHERE IDComando = @IDComando;
    SELECT TimeStampCol AS "@TimeStampCol" FROM TPPos_ToolbarComandi WHERE IDComando = @IDComando;');

INSERT INTO StoredProcedure VALUES ('uspDelTPPosToolbarComando', '
    SELECT RAISERROR(''The command was changed or deleted by another user.'')
        WHERE NOT EXISTS (SELECT 1 FROM TPPos_ToolbarComandi WHERE IDComando = @IDComando AND TimeStampCol = @TimeStampCol);
    DELETE FROM TPPos_ToolbarComandi WHERE IDComando = @IDComando;');

INSERT INTO StoredProcedure VALUES ('uspTPPosToolbarComandoCambiaPosizione', '
    UPDATE TPPos_ToolbarComandi SET Posizione = CASE Posizione WHEN @PosizionePartenza THEN @PosizioneDestinazione ELSE @PosizionePartenza END
        WHERE Posizione IN (@PosizionePartenza, @PosizioneDestinazione);');

INSERT INTO StoredProcedure VALUES ('uspInsUtenteAbilitazione', '
    INSERT INTO Utente_Abilitazioni (IDUtente, IDGestione, CodAbilitazione, Flags) VALUES (@IDUtente, @IDGestione, @CodAbilitazione, @Flags)
        ON CONFLICT (IDUtente, IDGestione) DO UPDATE SET CodAbilitazione = excluded.CodAbilitazione, Flags = excluded.Flags;
    SELECT TimeStampCol AS "@TimeStampCol" FROM Utente_Abilitazioni WHERE IDUtente = @IDUtente AND IDGestione = @IDGestione;');

INSERT INTO StoredProcedure VALUES ('uspGetUtenteAbilitazioni', '
    SELECT @IDUtente AS IDUtente, g.IDGestione, g.Codice AS CodGestione, ua.CodAbilitazione AS CodAbilitazioneEncoded,
        ua.Flags, ua.TimeStampCol
        FROM Gestioni g LEFT JOIN Utente_Abilitazioni ua ON ua.IDGestione = g.IDGestione AND ua.IDUtente = @IDUtente
        ORDER BY g.Codice;');

-- Gestioni's enable code is a licence check: a licence server's stand-in always refuses.
INSERT INTO StoredProcedure VALUES ('uspSetCodAbilitazioneGestine', '
    SELECT RAISERROR(''Sections are enabled only by the licence server.'');');

-- A few rows a table.
INSERT INTO Configurazioni (CodTipo, Codice, Descrizione, Valore, ValoreNum) VALUES
    (0, '2', 'Localizzazione', '', 0),
    (0, '3', 'Server SMTP', 'smtp.example.com', 0),
    (0, '4', 'Porta server SMTP', '', 25),
    (40, '10', 'Righe per pagina elenco articoli', '', 50);
INSERT INTO Configurazioni (CodTipo, Codice, Descrizione, ValoreBinary) VALUES
    (0, '6', 'Password server SMTP', ENCRYPTBYPASSPHRASE('<PASSPHRASE>', 'smtp-secret'));

INSERT INTO Modulo VALUES (1, 'Nucleo', 1), (4, 'Documenti acquisto', 2), (5, 'Documenti vendita', 3);
INSERT INTO Gestioni (IDGestione, IDModulo, Codice, Descrizione) VALUES
    (1, 1, 1, 'Punti vendita'), (2, 1, 7, 'Fornitori'), (3, 1, 41, 'Articoli'),
    (4, 4, 65, 'Documenti acquisto'), (5, 5, 67, 'Documenti vendita');
-- Every section ships disabled: an encrypted '0' under its own Codice.
UPDATE Gestioni SET CodAbilitazione = ENCRYPTBYPASSPHRASE(CAST(Codice AS TEXT), '0');

INSERT INTO InfoComuni (CodTipo, Codice, Descrizione) VALUES (1, 1, 'Pezzi '), (1, 2, 'Chilogrammi');
INSERT INTO InfoComuni_EN (CodTipo, Codice, Descrizione) VALUES (1, 1, 'Pieces'), (1, 2, 'Kilograms');
INSERT INTO LocStrings VALUES (1, 'Importazione terminata'), (90040000000001, 'Operazione completata.<CRLF>Continuare?');
INSERT INTO LocStrings_EN VALUES (1, 'Import completed'), (90040000000001, 'Operation completed.<CRLF>Continue?');
INSERT INTO LocGridStrings VALUES (850000000001, 'Nota importazione documento');
INSERT INTO LocGridStrings_EN VALUES (850000000001, 'Document import note');
INSERT INTO Nazione (Descrizione, SiglaEstesa, Sigla, Predefinito) VALUES
    ('Italia', 'ITA', 'IT', 1), ('Francia', 'FRA', 'FR', 0), ('Germania', 'DEU', 'DE', 0);
INSERT INTO Utente (Nome, Password, FLAttivo, FLIsAdmin, FLShowToolbarComandi, IDPVVisioneDati, Nota) VALUES
    ('admin', 'YWRtaW4=', 1, 1, 1, '1|2', 'Amministratore');
INSERT INTO TPPos_ToolbarComandi (Comando, Parametri, StileEsecuzione, TempoAttesa, Posizione, Descrizione, ToolTip,
    Icona, FLAttivo, FLAttendiTermine, FLOnlyAdmin, WaitMsg) VALUES
    ('notepad', '', 1, 0, 1, 'Blocco note', 'Apre il blocco note', '', 1, 0, 0, ''),
    ('backup.cmd', '/all', 0, 60, 2, 'Backup', 'Copia di sicurezza del database', '', 1, 1, 1, 'Backup in corso...');
