-- DATDRUCK.BP3DB, the print lists: here the catalogue of the data fields that the text editor (045) inserts,
-- in Jet SQL, one statement per line. Its place is the SYSTEM folder of AldeTra.INI. Print_Felder holds the
-- fields: Feld is the name shown in the text as [Feld], dbFeld the column that fills it (for the system
-- fields the value $DATUM$, $UHRZEIT$, $SEITENANZAHL$, $SEITENNUMMER$, $DATEINAME$), Format its format,
-- bereich_id its area. Bereich holds the areas: Kategorie 'adressen' fills from the address of the serial
-- letter (area 1, which "Adresse komplett" builds on), 'system' from the editor; an area whose fields come
-- from a chosen record (projekt, lvheader ...) names that record's area in auswahl_bereich_id, and that area
-- the Tabelle in Datenbank (a file in the folder Pfad of AldeTra.INI) with the columns DBFelder (captions
-- Felder) that find it.
CREATE TABLE [Bereich];
ALTER TABLE [Bereich] ADD [id] Long NOT NULL;
CREATE INDEX PrimaryKey ON [Bereich] ([id]) WITH PRIMARY;
ALTER TABLE [Bereich] ADD [Kategorie] Text(50);
ALTER TABLE [Bereich] ADD [Titel] Text(100);
ALTER TABLE [Bereich] ADD [auswahl_bereich_id] Long;
ALTER TABLE [Bereich] ADD [Sortierung] Long;
ALTER TABLE [Bereich] ADD [Pfad] Text(50);
ALTER TABLE [Bereich] ADD [Datenbank] Text(100);
ALTER TABLE [Bereich] ADD [Tabelle] Text(50);
ALTER TABLE [Bereich] ADD [DBFelder] Text(255);
ALTER TABLE [Bereich] ADD [Felder] Text(255);
CREATE TABLE [Print_Felder];
ALTER TABLE [Print_Felder] ADD [id] Long NOT NULL;
CREATE INDEX PrimaryKey ON [Print_Felder] ([id]) WITH PRIMARY;
ALTER TABLE [Print_Felder] ADD [Feld] Text(100);
ALTER TABLE [Print_Felder] ADD [heFeldname] Text(100);
ALTER TABLE [Print_Felder] ADD [dbFeld] Text(100);
ALTER TABLE [Print_Felder] ADD [bereich_id] Long;
ALTER TABLE [Print_Felder] ADD [Format] Text(50);
ALTER TABLE [Print_Felder] ADD [Sortierung] Long;
INSERT INTO [Bereich] ([id], [Kategorie], [Titel], [auswahl_bereich_id], [Sortierung]) VALUES (1, 'adressen', 'Adresse', 0, 1);
INSERT INTO [Bereich] ([id], [Kategorie], [Titel], [auswahl_bereich_id], [Sortierung]) VALUES (2, 'system', 'System', 0, 2);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (1, 'Adresse komplett', '', 1, 1);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (2, 'Bezeichnung', 'Bezeichnung', 1, 2);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (3, 'Name1', 'Name1', 1, 3);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (4, 'Name2', 'Name2', 1, 4);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (5, 'Strasse', 'Strasse', 1, 5);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (6, 'PLZ', 'PLZ', 1, 6);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (7, 'Ort', 'Ort', 1, 7);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (8, 'Ansprechpartner', 'SB_Name', 1, 8);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (9, 'Datum', '$DATUM$', 2, 9);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (10, 'Uhrzeit', '$UHRZEIT$', 2, 10);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (11, 'Seitenanzahl', '$SEITENANZAHL$', 2, 11);
INSERT INTO [Print_Felder] ([id], [Feld], [dbFeld], [bereich_id], [Sortierung]) VALUES (12, 'Dateiname', '$DATEINAME$', 2, 12);
