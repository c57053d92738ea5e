-- AVAPRESET.BP3DB, the presets of AVA: here its text modules, an empty one in Jet SQL, one statement per line.
-- Its place is the SYSTEM folder of AldeTra.INI. Textbausteine holds the text modules of the text editor
-- (045): Kurztext names one, Langtext is its text as RTF; Kurzkennung is the word that F12 replaces by it,
-- Tastenkennung the key that inserts it ("SHIFT+F1" to "SHIFT+F12"); Modulart 1 marks a module of letters.
CREATE TABLE [Textbausteine];
ALTER TABLE [Textbausteine] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Textbausteine] ([ID]) WITH PRIMARY;
ALTER TABLE [Textbausteine] ADD [Kurztext] Text(255);
ALTER TABLE [Textbausteine] ADD [Langtext] OLEObject;
ALTER TABLE [Textbausteine] ADD [Aktualisierung] DateTime;
ALTER TABLE [Textbausteine] ADD [LastUser] Long;
ALTER TABLE [Textbausteine] ADD [Modulart] SmallInt;
ALTER TABLE [Textbausteine] ADD [Kurzkennung] Text(10);
ALTER TABLE [Textbausteine] ADD [Tastenkennung] Text(10);
