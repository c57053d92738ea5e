-- LANGUAGE2.BP3DB, the language database: an empty one in Jet SQL, one statement per line. Its place is
-- the SYSTEM folder of AldeTra.INI ([Datei Verzeichnisse] SYSTEM), its name [Programm Version] TransFile.
-- Original is a text as clsLanguage looks it up (no "&", no final ":" or "!", no outer blanks, umlauts
-- written out); Uebersetzt2 to Uebersetzt4 are that text in the languages 2 to 4 of [Programm Version]
-- Sprache. Ausgaben holds the texts set in code (Trt), Beschriftung the captions of forms (TransForm);
-- a text found in neither table is added to one of them.
CREATE TABLE [Ausgaben];
ALTER TABLE [Ausgaben] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Ausgaben] ([ID]) WITH PRIMARY;
ALTER TABLE [Ausgaben] ADD [Original] Text(254) NOT NULL;
ALTER TABLE [Ausgaben] ADD [Uebersetzt2] Text(254);
ALTER TABLE [Ausgaben] ADD [ApplicationName] Text(50);
ALTER TABLE [Ausgaben] ADD [Aktualisierung] DateTime;
ALTER TABLE [Ausgaben] ADD [Uebersetzt3] Text(254);
ALTER TABLE [Ausgaben] ADD [Uebersetzt4] Text(254);
CREATE UNIQUE INDEX [SecondaryKey] ON [Ausgaben] ([Original]);
CREATE TABLE [Beschriftung];
ALTER TABLE [Beschriftung] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Beschriftung] ([ID]) WITH PRIMARY;
ALTER TABLE [Beschriftung] ADD [Original] Text(254) NOT NULL;
ALTER TABLE [Beschriftung] ADD [FormName] Text(30);
ALTER TABLE [Beschriftung] ADD [ApplicationName] Text(30);
ALTER TABLE [Beschriftung] ADD [Uebersetzt2] Text(254);
ALTER TABLE [Beschriftung] ADD [Aktualisierung] DateTime;
ALTER TABLE [Beschriftung] ADD [Uebersetzt3] Text(254);
ALTER TABLE [Beschriftung] ADD [Uebersetzt4] Text(254);
CREATE UNIQUE INDEX [SecondaryKey] ON [Beschriftung] ([Original]);
