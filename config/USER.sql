-- USER.BP3DB, the user administration: an empty one in Jet SQL, one statement per line. Its place is the
-- LIZENZ folder of AldeTra.INI; STRUKTUREN\USERSTRUK.BP3DB is the same empty database, from which the
-- login makes a missing USER.BP3DB. [User] holds the users (the password RC2-encrypted and hex-encoded,
-- CryptStr the integrity hash), BenutzerGrp the groups (Einzelgruppe: the one-user group of a user; the
-- groups SUPERUSERS and SUPERREADERS make super users and readers), LNK_User_BenutzerGrp the members,
-- RechtModul the module rights as a tree (ParentId, LfdNr), LNK_BenutzerGrp_RechtModul the module rights
-- of the groups, LNK_BenutzerGrp_RechtDatei the object rights of the groups (Typ and Kuerzel of the object:
-- ST structure id, PR project number, LV, KS ...), RechtDatei the switch of the user administration (a row
-- switches it off), Vererbung the switch by which new objects inherit the rights of their parent.
CREATE TABLE [User];
ALTER TABLE [User] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [User] ([Id]) WITH PRIMARY;
ALTER TABLE [User] ADD [UserName] Text(50);
ALTER TABLE [User] ADD [VollName] Text(100);
ALTER TABLE [User] ADD [Beschreibung] Text(255);
ALTER TABLE [User] ADD [Password] Text(255);
ALTER TABLE [User] ADD [CryptStr] Text(50);
ALTER TABLE [User] ADD [BenutzerArt] Long;
CREATE TABLE [BenutzerGrp];
ALTER TABLE [BenutzerGrp] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [BenutzerGrp] ([Id]) WITH PRIMARY;
ALTER TABLE [BenutzerGrp] ADD [Name] Text(50);
ALTER TABLE [BenutzerGrp] ADD [Beschreibung] Text(255);
ALTER TABLE [BenutzerGrp] ADD [Einzelgruppe] YesNo;
CREATE TABLE [LNK_User_BenutzerGrp];
ALTER TABLE [LNK_User_BenutzerGrp] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LNK_User_BenutzerGrp] ([Id]) WITH PRIMARY;
ALTER TABLE [LNK_User_BenutzerGrp] ADD [UserId] Long;
ALTER TABLE [LNK_User_BenutzerGrp] ADD [BenutzerGrpId] Long;
ALTER TABLE [LNK_User_BenutzerGrp] ADD [CryptStr] Text(50);
CREATE TABLE [RechtModul];
ALTER TABLE [RechtModul] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [RechtModul] ([Id]) WITH PRIMARY;
ALTER TABLE [RechtModul] ADD [Kuerzel] Text(50);
ALTER TABLE [RechtModul] ADD [Bez] Text(255);
ALTER TABLE [RechtModul] ADD [ParentId] Long;
ALTER TABLE [RechtModul] ADD [LfdNr] Long;
CREATE TABLE [LNK_BenutzerGrp_RechtModul];
ALTER TABLE [LNK_BenutzerGrp_RechtModul] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LNK_BenutzerGrp_RechtModul] ([Id]) WITH PRIMARY;
ALTER TABLE [LNK_BenutzerGrp_RechtModul] ADD [BenutzerGrpId] Long;
ALTER TABLE [LNK_BenutzerGrp_RechtModul] ADD [RechtModulId] Long;
ALTER TABLE [LNK_BenutzerGrp_RechtModul] ADD [CryptStr] Text(50);
CREATE TABLE [LNK_BenutzerGrp_RechtDatei];
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LNK_BenutzerGrp_RechtDatei] ([Id]) WITH PRIMARY;
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [BenutzerGrpId] Long;
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [Typ] Text(10);
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [Kuerzel] Text(255);
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [Lesen] YesNo;
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [Schreiben] YesNo;
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [Besitzer] YesNo;
ALTER TABLE [LNK_BenutzerGrp_RechtDatei] ADD [CryptStr] Text(50);
CREATE TABLE [RechtDatei];
ALTER TABLE [RechtDatei] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [RechtDatei] ([Id]) WITH PRIMARY;
ALTER TABLE [RechtDatei] ADD [DateiTyp] Text(10);
ALTER TABLE [RechtDatei] ADD [DateiName] Text(255);
CREATE TABLE [Vererbung];
ALTER TABLE [Vererbung] ADD [IstAn] YesNo;
