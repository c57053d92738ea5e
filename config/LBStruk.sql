-- STRUKTUREN\LBStruk.bp3lb, the empty LB file (Leistungsbuch, a library of master texts) from which the
-- MDI import (058) makes each new LB\<LB number>_<text source>.BP3LB: in Jet SQL, one statement per line. It
-- holds the LB's header row LBInfo (name, version, currency, the names of the seven price parts, the source CD
-- and the note); the import's table classes make the other tables on their first write: TEXTE (the headings
-- and positions; Key: the position number), Preise (their prices per price column), PreisNamen (the names of
-- the price columns) and LB_Preisteile (the parts of a price: material, labour, equipment).
CREATE TABLE [LBInfo];
ALTER TABLE [LBInfo] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [LBInfo] ([ID]) WITH PRIMARY;
ALTER TABLE [LBInfo] ADD [LBBezeichnung] Text(255);
ALTER TABLE [LBInfo] ADD [Version] Text(10);
ALTER TABLE [LBInfo] ADD [AnlageDatum] DateTime;
ALTER TABLE [LBInfo] ADD [MitAKS] SmallInt;
ALTER TABLE [LBInfo] ADD [PreisSpalte] SmallInt;
ALTER TABLE [LBInfo] ADD [SatzlockKZ] SmallInt;
ALTER TABLE [LBInfo] ADD [LbWaehrung] Text(10);
ALTER TABLE [LBInfo] ADD [Preis1Bez] Text(50);
ALTER TABLE [LBInfo] ADD [Preis2Bez] Text(50);
ALTER TABLE [LBInfo] ADD [Preis3Bez] Text(50);
ALTER TABLE [LBInfo] ADD [Preis4Bez] Text(50);
ALTER TABLE [LBInfo] ADD [Preis5Bez] Text(50);
ALTER TABLE [LBInfo] ADD [Preis6Bez] Text(50);
ALTER TABLE [LBInfo] ADD [Preis7Bez] Text(50);
ALTER TABLE [LBInfo] ADD [CDInfo] Text(255);
ALTER TABLE [LBInfo] ADD [Hinweistext] OLEObject;
ALTER TABLE [LBInfo] ADD [Aktualisierung] DateTime;
