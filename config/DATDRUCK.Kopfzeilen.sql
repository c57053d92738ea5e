-- DATDRUCK.BP3DB, the print lists: here only what the text editor (045) reads, the letterheads, in Jet SQL,
-- one statement per line. Its place is the SYSTEM folder of AldeTra.INI. ListHeader holds the kinds of print
-- lists, ListNamen the lists of a kind (ListId); the lists of the kind 'Kopfzeilen' are the letterheads that
-- the editor offers and has rendered into a header or footer image.
CREATE TABLE [ListHeader];
ALTER TABLE [ListHeader] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [ListHeader] ([ID]) WITH PRIMARY;
ALTER TABLE [ListHeader] ADD [ListTyp] Text(20) NOT NULL;
ALTER TABLE [ListHeader] ADD [Beschreibung] Text(50);
ALTER TABLE [ListHeader] ADD [AnzeigenbeiAuswahl] SmallInt;
ALTER TABLE [ListHeader] ADD [Version] Single;
CREATE UNIQUE INDEX [SecondaryKey] ON [ListHeader] ([ListTyp]);
CREATE TABLE [ListNamen];
ALTER TABLE [ListNamen] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [ListNamen] ([Id]) WITH PRIMARY;
ALTER TABLE [ListNamen] ADD [ListName] Text(60) NOT NULL;
ALTER TABLE [ListNamen] ADD [Beschreibung] Text(255);
ALTER TABLE [ListNamen] ADD [IstVorlage] SmallInt;
ALTER TABLE [ListNamen] ADD [ListId] Long NOT NULL;
ALTER TABLE [ListNamen] ADD [locked] SmallInt;
ALTER TABLE [ListNamen] ADD [IstSystem] SmallInt;
ALTER TABLE [ListNamen] ADD [SQLString] Memo;
CREATE UNIQUE INDEX [SecondaryKey] ON [ListNamen] ([ListId], [ListName]);
INSERT INTO [ListHeader] ([ListTyp], [Beschreibung], [AnzeigenbeiAuswahl]) VALUES ('Kopfzeilen', 'Kopfzeilen', -1);
