-- <ProNr>.BP3OB, the object data of a project (orders and payments): an empty one in Jet SQL, one statement
-- per line. Its place is the OBJEKT folder of AldeTra.INI, one file for each project number; the empty one
-- is STRUKTUREN\OBJEKT.BP3OB. tblAuftrag holds the orders (number, sub-number, name, the contractor's
-- search name), tblZahlung the payments of an order (IdAufZahl; sKZAZ the kind, nAZNr the number). A table
-- class that loads a row adds the fields that it lacks itself.
CREATE TABLE [tblAuftrag];
ALTER TABLE [tblAuftrag] ADD [IDAuf] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [tblAuftrag] ([IDAuf]) WITH PRIMARY;
ALTER TABLE [tblAuftrag] ADD [sAufNr] Text(8);
ALTER TABLE [tblAuftrag] ADD [nUntNr] SmallInt;
ALTER TABLE [tblAuftrag] ADD [sAufBez] Text(50);
ALTER TABLE [tblAuftrag] ADD [sSuchname] Text(25);
CREATE TABLE [tblZahlung];
ALTER TABLE [tblZahlung] ADD [lIDZahl] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [tblZahlung] ([lIDZahl]) WITH PRIMARY;
ALTER TABLE [tblZahlung] ADD [IdAufZahl] Long;
ALTER TABLE [tblZahlung] ADD [sKZAZ] Text(2);
ALTER TABLE [tblZahlung] ADD [nAZNr] SmallInt;
ALTER TABLE [tblZahlung] ADD [sAZBez] Text(50);
