-- LBINHALT.BP3DB, the list of the performance areas (Leistungsbereiche, LB) that an address can be given
-- as a category: an empty one in Jet SQL, one statement per line. Its place is the LB folder of AldeTra.INI.
CREATE TABLE [LBTabelle];
ALTER TABLE [LBTabelle] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LBTabelle] ([ID]) WITH PRIMARY;
ALTER TABLE [LBTabelle] ADD [LBNummer] Text(10);
ALTER TABLE [LBTabelle] ADD [Bezeichnung] Text(100);
-- The MDI import (058) finds an LB by its file name DBName (<LBNummer>_<TextQuelle>, the file LB\<DBName>.BP3LB)
-- and keeps its text source, currency and whether it was imported; the subgroups and subtitles of its LBs are
-- in Untertitel (LB_ID: the LBTabelle row), which the import's table class makes on its first write.
ALTER TABLE [LBTabelle] ADD [DBName] Text(8);
ALTER TABLE [LBTabelle] ADD [TextQuelle] Text(3);
ALTER TABLE [LBTabelle] ADD [LbWaehrung] Text(4);
ALTER TABLE [LBTabelle] ADD [bImportiert] YesNo;
ALTER TABLE [LBTabelle] ADD [Aktualisierung] DateTime;
