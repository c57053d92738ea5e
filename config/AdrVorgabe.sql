-- AdrVorgabe.BP3DB, the catalogue of address categories: an empty one in Jet SQL, one statement per line.
-- Its place is the SYSTEM folder of AldeTra.INI. A main category is a row with an empty UnterKat, each of
-- its sub categories one more row; LB categories stand under the main category LB.
CREATE TABLE [Kategorien];
ALTER TABLE [Kategorien] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Kategorien] ([ID]) WITH PRIMARY;
ALTER TABLE [Kategorien] ADD [HauptKat] Text(50);
ALTER TABLE [Kategorien] ADD [UnterKat] Text(50);
ALTER TABLE [Kategorien] ADD [Aktualisierung] DateTime;
