-- LBINHALT.BP3DB, the list of the performance areas (Leistungsbereiche, LB) that an address can be given
-- as a category: an empty one in Jet SQL, one statement per line. Its place is the LB folder of AldeTra.INI.
CREATE TABLE [LBTabelle];
ALTER TABLE [LBTabelle] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LBTabelle] ([ID]) WITH PRIMARY;
ALTER TABLE [LBTabelle] ADD [LBNummer] Text(10);
ALTER TABLE [LBTabelle] ADD [Bezeichnung] Text(100);
