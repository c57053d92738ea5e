-- PROJEKT.BP3DB, the projects as the address filters read them: an empty one in Jet SQL, one statement per
-- line. Its place is the PROJEKT folder of AldeTra.INI. Projekt names the client (AdrBauherr), ProjAdr the
-- addresses of a project (with LVID > 0 a contractor of one of its LVs), LVAdr the bidders of the LVs
-- (VergabeDatum set: the LV was awarded to that address).
CREATE TABLE [Projekt];
ALTER TABLE [Projekt] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Projekt] ([ID]) WITH PRIMARY;
ALTER TABLE [Projekt] ADD [ProNr] Text(20);
ALTER TABLE [Projekt] ADD [ProBez] Text(100);
ALTER TABLE [Projekt] ADD [AdrBauherr] Long;
CREATE TABLE [ProjAdr];
ALTER TABLE [ProjAdr] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [ProjAdr] ([ID]) WITH PRIMARY;
ALTER TABLE [ProjAdr] ADD [ProjID] Long;
ALTER TABLE [ProjAdr] ADD [AdrID] Long;
ALTER TABLE [ProjAdr] ADD [LVID] Long;
ALTER TABLE [ProjAdr] ADD [AdrTyp] Text(50);
CREATE TABLE [LVAdr];
ALTER TABLE [LVAdr] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LVAdr] ([ID]) WITH PRIMARY;
ALTER TABLE [LVAdr] ADD [LVID] Long;
ALTER TABLE [LVAdr] ADD [AdrID] Long;
ALTER TABLE [LVAdr] ADD [VergabeDatum] DateTime;
-- The project tree (054) and the structure picker (056) read more of it: Projektverwaltung is the structure
-- of the projects ("Projektorganisation", the root with ParentKey 0; LfdNr orders the nodes of a parent),
-- Projekt.StrukturId the node of a project, ProVers.Vers_ArchivID the archive node that the trees leave out,
-- BKBNet the cost estimates of a project, LVHeader its bills of quantities (LVs), TabProRb its room books,
-- TBPROJOBJ its object data (the orders and payments in OBJEKT\<ProNr>.BP3OB). Projekt.Projektstatus
-- False marks a closed project, Gesichert a student's one. A table class that loads a row adds the
-- fields that it lacks itself.
ALTER TABLE [Projekt] ADD [StrukturId] Long;
ALTER TABLE [Projekt] ADD [Projektstatus] YesNo;
ALTER TABLE [Projekt] ADD [Gesichert] YesNo;
ALTER TABLE [Projekt] ADD [IsRVProj] YesNo;
CREATE TABLE [Projektverwaltung];
ALTER TABLE [Projektverwaltung] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Projektverwaltung] ([ID]) WITH PRIMARY;
ALTER TABLE [Projektverwaltung] ADD [StrukturBez] Text(100);
ALTER TABLE [Projektverwaltung] ADD [ParentKey] Long;
ALTER TABLE [Projektverwaltung] ADD [LfdNr] Double;
ALTER TABLE [Projektverwaltung] ADD [StrukturTiefe] SmallInt;
ALTER TABLE [Projektverwaltung] ADD [ProjektVorhanden] YesNo;
ALTER TABLE [Projektverwaltung] ADD [Aktualisierung] DateTime;
ALTER TABLE [Projektverwaltung] ADD [LastUser] Long;
CREATE TABLE [ProVers];
ALTER TABLE [ProVers] ADD [Vers_ArchivID] Long;
CREATE TABLE [BKBNet];
ALTER TABLE [BKBNet] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [BKBNet] ([ID]) WITH PRIMARY;
ALTER TABLE [BKBNet] ADD [ProjektID] Long;
ALTER TABLE [BKBNet] ADD [NachLBoderDIN] Text(20);
ALTER TABLE [BKBNet] ADD [bVergl] SmallInt;
ALTER TABLE [BKBNet] ADD [LfdNr] Double;
ALTER TABLE [BKBNet] ADD [Bezeichnung] Text(255);
ALTER TABLE [BKBNet] ADD [AktiveSchaetzung] YesNo;
ALTER TABLE [BKBNet] ADD [Phase] Long;
CREATE TABLE [LVHeader];
ALTER TABLE [LVHeader] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LVHeader] ([ID]) WITH PRIMARY;
ALTER TABLE [LVHeader] ADD [ProjektID] Long;
ALTER TABLE [LVHeader] ADD [LVNr] Text(30);
ALTER TABLE [LVHeader] ADD [LVBezeichnung] Text(60);
ALTER TABLE [LVHeader] ADD [LVStatus] SmallInt;
ALTER TABLE [LVHeader] ADD [RP_SZ] Long;
ALTER TABLE [LVHeader] ADD [ProKosTyp] SmallInt;
CREATE TABLE [TabProRb];
ALTER TABLE [TabProRb] ADD [ProjektID] Long;
CREATE TABLE [TBPROJOBJ];
ALTER TABLE [TBPROJOBJ] ADD [LIDPROJ] Long;
