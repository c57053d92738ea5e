-- PROJEKT.BP3DB, the splitting table that every project file holds: an empty one in Jet SQL, one statement
-- per line (the rest of the file's tables: PROJEKT.sql; the table classes add the tables and columns they
-- miss). Its place is the PROJEKT folder of AldeTra.INI. TabSplit holds the split hierarchies of the
-- projects, up to four levels (Hier1Nr to Hier4Nr, together HierNrGes) per project and split type (SplitKZ),
-- each row named after a cost group (KatSchl) of a catalogue (KatName).
CREATE TABLE [TabSplit];
ALTER TABLE [TabSplit] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [TabSplit] ([Id]) WITH PRIMARY;
ALTER TABLE [TabSplit] ADD [Hier1Nr] Text(5);
ALTER TABLE [TabSplit] ADD [Hier2Nr] Text(5);
ALTER TABLE [TabSplit] ADD [Hier3Nr] Text(5);
ALTER TABLE [TabSplit] ADD [Hier4Nr] Text(5);
ALTER TABLE [TabSplit] ADD [Bezeichnung] Text(150);
ALTER TABLE [TabSplit] ADD [SplitKZ] Text(1);
ALTER TABLE [TabSplit] ADD [HierNrGes] Text(25);
ALTER TABLE [TabSplit] ADD [StrukHKZ] Text(1);
ALTER TABLE [TabSplit] ADD [Summe] Double;
ALTER TABLE [TabSplit] ADD [ProjektId] Long;
ALTER TABLE [TabSplit] ADD [Aktualisierung] DateTime;
ALTER TABLE [TabSplit] ADD [LastUser] Long;
ALTER TABLE [TabSplit] ADD [KatName] Text(20);
ALTER TABLE [TabSplit] ADD [KatSchl] Text(100);
