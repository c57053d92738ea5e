-- The print job file that the host hands to the print module (032, Druck.Net.exe) as its first parameter: any
-- .BP3DB file with the table Druckbeschreibung, in Jet SQL, one statement per line, beside the tables that
-- the jobs' SQL strings read. Each row is one list to print, in turn: ListTyp its kind (ListHeader of
-- DATDRUCK.BP3DB; 'LV-LISTE' may carry a table of contents, bMitInhalt, with the layout InhaltID, at the
-- front (InhaltPosition 0) or the end (1)); SQLString the query on the job file; ListNamenId its layout
-- (Elemente.ListId) and Kopfzeile the letterhead layout laid over it; Ueberschrift the title; PDFDatei the
-- name the exports offer; StartSeitenNummer the page number before the first page; bIsLandscape landscape;
-- DruckDatum the date printed (empty: today, one blank: none); ProjektID and AdressID the project
-- (PROJEKT.BP3DB) and address (ADRESSEN.BP3DB) that system fields print.
CREATE TABLE [Druckbeschreibung];
ALTER TABLE [Druckbeschreibung] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Druckbeschreibung] ([ID]) WITH PRIMARY;
ALTER TABLE [Druckbeschreibung] ADD [ListTyp] Text(20) NOT NULL;
ALTER TABLE [Druckbeschreibung] ADD [SQLString] Memo NOT NULL;
ALTER TABLE [Druckbeschreibung] ADD [ListNamenId] Long NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [Kopfzeile] Long NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [Ueberschrift] Text(255) NOT NULL DEFAULT "";
ALTER TABLE [Druckbeschreibung] ADD [Deckblatt] Text(255) NOT NULL DEFAULT "";
ALTER TABLE [Druckbeschreibung] ADD [bMitInhalt] YesNo NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [InhaltID] Long NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [InhaltPosition] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [bNumInhalt] YesNo NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [DruckDatum] Text(20) NOT NULL DEFAULT "";
ALTER TABLE [Druckbeschreibung] ADD [LetzteSeite] Text(20);
ALTER TABLE [Druckbeschreibung] ADD [StartSeitenNummer] SmallInt;
ALTER TABLE [Druckbeschreibung] ADD [NeueSeitenNummer] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Druckbeschreibung] ADD [AlteListeDrucken] YesNo;
ALTER TABLE [Druckbeschreibung] ADD [bIsLandscape] YesNo;
ALTER TABLE [Druckbeschreibung] ADD [loeschNachDruck] YesNo;
ALTER TABLE [Druckbeschreibung] ADD [IsEasy] YesNo;
ALTER TABLE [Druckbeschreibung] ADD [EinheitWaehrung] Text(20);
ALTER TABLE [Druckbeschreibung] ADD [PDFDatei] Text(255);
ALTER TABLE [Druckbeschreibung] ADD [StartAktion] SmallInt;
ALTER TABLE [Druckbeschreibung] ADD [AllgMeterText] Text(100);
ALTER TABLE [Druckbeschreibung] ADD [AnzRecs] Long;
ALTER TABLE [Druckbeschreibung] ADD [ProjektID] Long;
ALTER TABLE [Druckbeschreibung] ADD [AdressID] Long;
