-- The booklet archive: sqlite3 'C:\PREGEO\ARCH\arch2.db' < arch2.sql
CREATE TABLE arch2 (IDLibretto INTEGER PRIMARY KEY, Anno TEXT, Protocollo TEXT, Nomedat TEXT, Stato TEXT, Natura TEXT,
  dat TEXT, agg TEXT, sur TEXT, Diagnostici TEXT, NomeFileEstrattoEMP TEXT, NomeFileEstrattoPNG TEXT, Datae TEXT,
  Versw TEXT, EstrattoAssociato TEXT, NatCalc TEXT);
CREATE TABLE Punti (IDLibretto INTEGER, Punto TEXT, x REAL, y REAL, q REAL);
CREATE TABLE Vettori (IDLibretto INTEGER);
