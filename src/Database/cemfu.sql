-- cemfu: schema of the program's database, with the seed rows it needs to start and to log in.
-- SQL Server dialect; the SQL Server stand-in (stubs/SqlServer) runs it on a missing database.
-- Every object has a GUID key (uniqueidentifier) and one Statistiche row with the same GUID.
-- Dates are datetime, flags bit, long texts ntext, files image.

-- Aziende, progetti, macchine

CREATE TABLE Societa (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    RagioneSociale nvarchar(255) NULL,
    Indirizzo nvarchar(255) NULL,
    CAP nvarchar(10) NULL,
    Citta nvarchar(100) NULL,
    Provincia nvarchar(50) NULL,
    Nazione nvarchar(50) NULL,
    Tel nvarchar(50) NULL,
    Fax nvarchar(50) NULL,
    Email nvarchar(100) NULL,
    Web nvarchar(100) NULL,
    PIVA nvarchar(50) NULL,
    Logo image NULL
);

CREATE TABLE Azienda (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(50) NULL,
    RagioneSociale nvarchar(255) NULL,
    Indirizzo nvarchar(255) NULL,
    CAP nvarchar(10) NULL,
    Citta nvarchar(100) NULL,
    Provincia nvarchar(50) NULL,
    Nazione nvarchar(50) NULL,
    Tel nvarchar(50) NULL,
    Fax nvarchar(50) NULL,
    Email nvarchar(100) NULL,
    Web nvarchar(100) NULL,
    PIVA nvarchar(50) NULL,
    Stato nvarchar(3) NULL,
    Note ntext NULL
);

CREATE TABLE AziendaLogo (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    Logo image NULL
);

CREATE TABLE Progetto (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Azienda uniqueidentifier NULL,
    CI nvarchar(50) NULL,
    DS ntext NULL,
    Stato nvarchar(3) NULL,
    flLinea bit NULL,
    dtInizio datetime NULL,
    dtFine datetime NULL,
    dtScadenza datetime NULL
);

CREATE TABLE Macchina (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Progetto uniqueidentifier NULL,
    GUIDP_Macchina uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    DS ntext NULL,
    Tipo nvarchar(100) NULL,
    TipoProdotto nvarchar(100) NULL,
    Stato nvarchar(3) NULL,
    Matricola nvarchar(50) NULL,
    Revisione nvarchar(20) NULL,
    dtRevisione datetime NULL,
    Anno int NULL,
    Marchio nvarchar(100) NULL,
    Uso ntext NULL,
    flLinea bit NULL,
    GUIDDirettiva uniqueidentifier NULL
);

-- Fascicolo tecnico: un albero per macchina (nested set NodoSX/NodoDX)

CREATE TABLE FascicoloTecnico (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Macchina uniqueidentifier NULL,
    Tipo nvarchar(3) NULL,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL,
    Stato nvarchar(3) NULL,
    Revisione nvarchar(20) NULL,
    NodoSX int NULL,
    NodoDX int NULL,
    Localizzazione nvarchar(10) NULL
);

-- documenti del fascicolo: stesso GUID del loro nodo FascicoloTecnico; le righe figlie hanno GUIDP_DOC

CREATE TABLE docFTAS (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Norma uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL
);

CREATE TABLE docFTASScheda (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_DOC uniqueidentifier NULL,
    GUIDP_Requisito uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    DS ntext NULL,
    Stato nvarchar(3) NULL,
    Ordine int NULL
);

CREATE TABLE docFTASSchedaVR (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_DOC uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    DS ntext NULL,
    Rischio int NULL,
    Ordine int NULL
);

CREATE TABLE relVRCartello (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_VR uniqueidentifier NULL,
    GUIDP_Cartello uniqueidentifier NULL
);

CREATE TABLE relVRPericolo (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_VR uniqueidentifier NULL,
    GUIDP_Pericolo uniqueidentifier NULL
);

CREATE TABLE relVRRequisito (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_VR uniqueidentifier NULL,
    GUIDP_Requisito uniqueidentifier NULL
);

CREATE TABLE docFTDC (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL,
    dtDichiarazione datetime NULL
);

CREATE TABLE docFTDF (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL
);

CREATE TABLE docFTMC (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL
);

CREATE TABLE docFTMCDato (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_DOC uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    DS ntext NULL,
    Valore ntext NULL,
    Ordine int NULL
);

CREATE TABLE docFTEsterno (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_DOC uniqueidentifier NULL,
    GUIDP_BLOB uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    DS ntext NULL
);

-- Norme, check list (Tipo = 'CKL') e requisiti

CREATE TABLE NormaTipo (
    CI nvarchar(3) NOT NULL PRIMARY KEY,
    DS nvarchar(255) NULL,
    DSs nvarchar(50) NULL
);

CREATE TABLE Norma (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL,
    Area nvarchar(100) NULL,
    Tipo nvarchar(3) NULL,
    TipoCheckList nvarchar(100) NULL,
    SYS bit NULL
);

CREATE TABLE Requisito (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Norma uniqueidentifier NULL,
    CI nvarchar(100) NULL,
    Titolo nvarchar(255) NULL,
    DS ntext NULL,
    NodoSX int NULL,
    NodoDX int NULL
);

CREATE TABLE relMacchinaNorma (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Macchina uniqueidentifier NULL,
    GUIDP_Norma uniqueidentifier NULL
);

CREATE TABLE norPericolo (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(100) NULL,
    DS ntext NULL,
    Tipo nvarchar(3) NULL,
    Immagine image NULL
);

CREATE TABLE norCartello (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(100) NULL,
    DS ntext NULL,
    Tipo nvarchar(3) NULL,
    Immagine image NULL
);

-- File e allegati dei testi RTF

CREATE TABLE fraBLOB (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(255) NULL,
    DS ntext NULL,
    Estensione nvarchar(10) NULL,
    Dati image NULL
);

CREATE TABLE relRTFAllegato (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_RTF uniqueidentifier NULL,
    GUIDP_BLOB uniqueidentifier NULL
);

-- Statistiche: una riga per oggetto, stesso GUID dell'oggetto

CREATE TABLE Statistiche (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    Tabella nvarchar(50) NULL,
    dtCreazione datetime NULL,
    dtModifica datetime NULL,
    UtenteCreazioneCI nvarchar(50) NULL,
    UtenteModificaCI nvarchar(50) NULL,
    ContatoreModifiche int NULL,
    ContatoreImportazioni int NULL,
    ContatoreEsportazioni int NULL
);

-- Utenti e autorizzazioni.
-- Utente.CI e' il login; Password e' l'hash SHA-256 della password in esadecimale minuscolo.
-- Ruolo (enRuoliUtente): 0 Nothing, 1 Guest, 2 Operator, 3 Administrator, 4 Programmer, 5 Root.
-- UtenteAutorizzazione: il valore (0 Mai .. 255 Sempre) dell'autorizzazione ID per l'utente,
-- per tutti gli oggetti (GUIDOggetto NULL) o per un oggetto solo.
-- fraAutorizzazione: la libreria delle autorizzazioni (ID, descrizione, valore predefinito).
-- fraGlobalGUID: i GUID noti per nome (BaseApp.GlobalGUID).

CREATE TABLE Utente (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    CI nvarchar(50) NULL,
    DS nvarchar(255) NULL,
    Password nvarchar(64) NULL,
    PasswordNULL nvarchar(50) NULL,
    Ruolo int NULL,
    Email nvarchar(100) NULL
);

CREATE TABLE fraAutorizzazione (
    ID int NOT NULL PRIMARY KEY,
    CI nvarchar(50) NULL,
    DS nvarchar(255) NULL,
    Valore int NULL
);

CREATE TABLE UtenteAutorizzazione (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Utente uniqueidentifier NULL,
    ID int NULL,
    GUIDOggetto uniqueidentifier NULL,
    Valore int NULL
);

CREATE TABLE UtenteConfigurazione (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    GUIDP_Utente uniqueidentifier NULL,
    ID int NULL,
    Dato nvarchar(255) NULL,
    Valore ntext NULL
);

CREATE TABLE fraGlobalGUID (
    CI nvarchar(50) NOT NULL PRIMARY KEY,
    GUID uniqueidentifier NULL
);

CREATE TABLE fraEventLog (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    dtEvento datetime NULL,
    ID int NULL,
    Livello int NULL,
    DS ntext NULL,
    UtenteCI nvarchar(50) NULL
);

-- Modelli di testo (Strumenti > Modelli di testo)
CREATE TABLE Modelli (
    GUID uniqueidentifier NOT NULL PRIMARY KEY,
    Nome nvarchar(100) NULL,
    Testo ntext NULL
);
GO

-- Viste

CREATE VIEW ArchivioView AS
SELECT Azienda.GUID AS AziendaGUID, Azienda.RagioneSociale, Progetto.GUID AS ProgettoGUID, Progetto.CI AS ProgettoCI,
       Macchina.GUID AS MacchinaGUID, Macchina.CI AS MacchinaCI
FROM Azienda LEFT JOIN Progetto ON Progetto.GUIDP_Azienda = Azienda.GUID
     LEFT JOIN Macchina ON Macchina.GUIDP_Progetto = Progetto.GUID
GO

CREATE VIEW MacchinaProgettoView AS
SELECT Macchina.GUID, Macchina.GUIDP_Progetto, Macchina.CI, Macchina.DS, Macchina.Tipo, Macchina.Matricola, Macchina.Stato,
       Macchina.flLinea, Progetto.CI AS ProgettoCI, Azienda.GUID AS AziendaGUID, Azienda.RagioneSociale
FROM Macchina LEFT JOIN Progetto ON Macchina.GUIDP_Progetto = Progetto.GUID
     LEFT JOIN Azienda ON Progetto.GUIDP_Azienda = Azienda.GUID
GO

CREATE VIEW FTRelazioniView AS
SELECT FascicoloTecnico.GUID, FascicoloTecnico.NodoSX, FascicoloTecnico.NodoDX, Macchina.GUID AS GUIDMacchina,
       Macchina.GUIDP_Macchina AS GUIDLinea, Progetto.GUID AS GUIDProgetto, Progetto.GUIDP_Azienda AS GUIDAzienda
FROM FascicoloTecnico LEFT JOIN Macchina ON FascicoloTecnico.GUIDP_Macchina = Macchina.GUID
     LEFT JOIN Progetto ON Macchina.GUIDP_Progetto = Progetto.GUID
GO

CREATE VIEW ReportHeaderViewer AS
SELECT Macchina.GUID, Macchina.CI, Macchina.Tipo, Macchina.Matricola, Macchina.Anno, Macchina.Marchio,
       Progetto.CI AS ProgettoCI, Azienda.RagioneSociale, Azienda.Indirizzo, Azienda.CAP, Azienda.Citta, Azienda.Nazione
FROM Macchina LEFT JOIN Progetto ON Macchina.GUIDP_Progetto = Progetto.GUID
     LEFT JOIN Azienda ON Progetto.GUIDP_Azienda = Azienda.GUID
GO

-- Righe iniziali: l'utente di sistema (configurazione comune, non accede), l'amministratore
-- (login admin, password admin), la societa' e i GUID globali "Admin" e "Societa".

INSERT INTO Utente (GUID, CI, DS, Password, PasswordNULL, Ruolo, Email)
VALUES ('00000000-0000-0000-0000-000000000001', N'SYSTEM', N'Sistema', NULL, NULL, 0, NULL);
INSERT INTO Utente (GUID, CI, DS, Password, PasswordNULL, Ruolo, Email)
VALUES ('6f0a3c52-1d4e-4b7a-9c21-5e8d7b2a4f10', N'admin', N'Amministratore',
        '8c6976e5b5410415bde908bd4dee15dfb167a9c873fc4bb8a81f6f2ab448a918', NULL, 3, NULL);
INSERT INTO Societa (GUID, RagioneSociale) VALUES ('3b9e1f74-8a25-4c6d-b0e3-2f7a91c4d856', N'');
INSERT INTO fraGlobalGUID (CI, GUID) VALUES (N'Admin', '6f0a3c52-1d4e-4b7a-9c21-5e8d7b2a4f10');
INSERT INTO fraGlobalGUID (CI, GUID) VALUES (N'Societa', '3b9e1f74-8a25-4c6d-b0e3-2f7a91c4d856');
-- la direttiva in vigore (Direttiva) e la precedente 98/37/CE: diverse, le sezioni nuove hanno i codici "2"
INSERT INTO fraGlobalGUID (CI, GUID) VALUES (N'Direttiva', 'd2f4a9c1-6b3e-4f70-8a15-c9e2b7d04a61');
INSERT INTO fraGlobalGUID (CI, GUID) VALUES (N'98/37/CE', '5a8c3e17-0d92-4b6f-a4e1-7f3b9c26d850');
INSERT INTO Statistiche (GUID, Tabella, dtCreazione, dtModifica, UtenteCreazioneCI, UtenteModificaCI, ContatoreModifiche, ContatoreImportazioni, ContatoreEsportazioni)
VALUES ('00000000-0000-0000-0000-000000000001', N'Utente', GETDATE(), GETDATE(), N'SYSTEM', N'SYSTEM', 0, 0, 0);
INSERT INTO Statistiche (GUID, Tabella, dtCreazione, dtModifica, UtenteCreazioneCI, UtenteModificaCI, ContatoreModifiche, ContatoreImportazioni, ContatoreEsportazioni)
VALUES ('6f0a3c52-1d4e-4b7a-9c21-5e8d7b2a4f10', N'Utente', GETDATE(), GETDATE(), N'SYSTEM', N'SYSTEM', 0, 0, 0);
INSERT INTO Statistiche (GUID, Tabella, dtCreazione, dtModifica, UtenteCreazioneCI, UtenteModificaCI, ContatoreModifiche, ContatoreImportazioni, ContatoreEsportazioni)
VALUES ('3b9e1f74-8a25-4c6d-b0e3-2f7a91c4d856', N'Societa', GETDATE(), GETDATE(), N'SYSTEM', N'SYSTEM', 0, 0, 0);
GO

-- La libreria delle autorizzazioni: i comandi che le chiedono (valore predefinito 0: Mai, salvo l'amministratore).
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (145, N'BAK', N'Salvataggio del database', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (155, N'RST', N'Ripristino del database', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (1100, N'EDITPRO', N'Modifica dei progetti', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (2655, N'EXPMAC', N'Esportazione delle macchine', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (2665, N'EXPNOR', N'Esportazione delle norme', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (2755, N'IMPMAC', N'Importazione delle macchine', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (2765, N'IMPNOR', N'Importazione delle norme', 0);
INSERT INTO fraAutorizzazione (ID, CI, DS, Valore) VALUES (12975, N'RACC', N'Esportazione e importazione delle raccolte', 0);
GO
