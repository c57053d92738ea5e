-- PROJEKT.BP3DB, the quantity constants of the projects: empty tables in Jet SQL, one statement per line
-- (the rest of the file's tables: PROJEKT.sql). Its place is the PROJEKT folder of AldeTra.INI. TabKons holds
-- the constants of a project ("@NAME" in a quantity line's RechenText stands for KonstWert), TabKonsUsed which
-- quantity line (UsedInIdMas of kind UsedInKenn, in the LV LVId) uses which constant.
CREATE TABLE [TabKons];
ALTER TABLE [TabKons] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [TabKons] ([ID]) WITH PRIMARY;
ALTER TABLE [TabKons] ADD [Konstante] Text(50);
ALTER TABLE [TabKons] ADD [ProjektId] Long;
ALTER TABLE [TabKons] ADD [KonstWert] Double;
ALTER TABLE [TabKons] ADD [Dimension] Text(20);
CREATE TABLE [TabKonsUsed];
ALTER TABLE [TabKonsUsed] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [TabKonsUsed] ([ID]) WITH PRIMARY;
ALTER TABLE [TabKonsUsed] ADD [Konstante] Text(50);
ALTER TABLE [TabKonsUsed] ADD [ProjektId] Long;
ALTER TABLE [TabKonsUsed] ADD [LVId] Long;
ALTER TABLE [TabKonsUsed] ADD [UsedInIdMas] Long;
ALTER TABLE [TabKonsUsed] ADD [UsedInKenn] Text(20);
