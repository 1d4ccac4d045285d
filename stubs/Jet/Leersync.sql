-- Schema von Leersync.icx, der leeren Vorlage der Arbeitsdatenbank Sync.icx (Stand-in für Jet:
-- eine SQLite-Datei). Der Build erzeugt daraus Leersync.icx neben der exe.
-- Datumsfelder sind Text im Format TT.MM.JJJJ, so wie das Programm sie schreibt und liest.

CREATE TABLE tbl_Version (Version TEXT);
INSERT INTO tbl_Version (Version) VALUES ('UNREGISTRIERT');

CREATE TABLE tbl_N_Abteilung (
    ID_Abteilung INTEGER PRIMARY KEY AUTOINCREMENT,
    Abt_Nr TEXT,
    Abteilung TEXT
);
-- ID 1 ist die Vorgabe von Find_ID für "keine Abteilung"; Abteilungen zählen ab 2
INSERT INTO sqlite_sequence (name, seq) VALUES ('tbl_N_Abteilung', 1);

CREATE TABLE tbl_Mitglied (
    ID_Mitglied INTEGER PRIMARY KEY AUTOINCREMENT,
    Mitgliedsnummer INTEGER UNIQUE,
    ID_Anrede INTEGER,
    Vorname TEXT,
    Nachname TEXT,
    Strasse TEXT,
    PLZ TEXT,
    Ort TEXT,
    Geburtsdatum TEXT,
    Telefon_Privat TEXT,
    Telefon_Dienstlich TEXT,
    Fax TEXT,
    Handy_1 TEXT,
    Email TEXT,
    Homepage TEXT,
    Austritt TEXT
);

CREATE TABLE tbl_In_Abteilung (ID_Mitglied INTEGER, ID_Abt_Nr INTEGER);
CREATE TABLE tbl_In_Abteilung_Temp (ID_Mitglied INTEGER, ID_Abt_Nr INTEGER);
