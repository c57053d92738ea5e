-- The quantity tables (Massen) of an item file, an LV (.BP3LV) or cost estimate (.BP3KS) among others:
-- empty ones in Jet SQL, one statement per line, with the fields that the quantity library (BPMassen)
-- reads in its own SQL; the table classes (cBaseTabMassen, cBaseTabMasHead ...) add the ones they miss.
-- TabMasHead is the quantity head of an item (KennVon: LV, KSDETAIL, KSPARAM ...; IdVon: its ID) with the
-- sum and its rounding, TabMassen its lines (MasZl: the line number, MasAdr: the line's address, which
-- "#A<address>" in a RechenText names), TabMasFormel the formulas of the lines, TabMasInfo the last address
-- given in the file, one row per file extension (DBExtension).
CREATE TABLE [TabMasHead];
ALTER TABLE [TabMasHead] ADD [IdMasHead] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [TabMasHead] ([IdMasHead]) WITH PRIMARY;
ALTER TABLE [TabMasHead] ADD [KennVon] Text(20);
ALTER TABLE [TabMasHead] ADD [IdVon] Long;
ALTER TABLE [TabMasHead] ADD [Rundung] Text(5);
ALTER TABLE [TabMasHead] ADD [MasSumme] Double;
CREATE TABLE [TabMassen];
ALTER TABLE [TabMassen] ADD [IdMas] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [TabMassen] ([IdMas]) WITH PRIMARY;
ALTER TABLE [TabMassen] ADD [KennVon] Text(20);
ALTER TABLE [TabMassen] ADD [IdVon] Long;
ALTER TABLE [TabMassen] ADD [MasZl] Long;
ALTER TABLE [TabMassen] ADD [MasAdr] Text(12);
ALTER TABLE [TabMassen] ADD [ZlSum] Double;
ALTER TABLE [TabMassen] ADD [ZlFaktor] Double;
ALTER TABLE [TabMassen] ADD [KZ] Text(50);
ALTER TABLE [TabMassen] ADD [RechenText] Memo;
ALTER TABLE [TabMassen] ADD [IdFormel1] Long;
CREATE TABLE [TabMasFormel];
ALTER TABLE [TabMasFormel] ADD [IdFormel] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [TabMasFormel] ([IdFormel]) WITH PRIMARY;
CREATE TABLE [TabMasInfo];
ALTER TABLE [TabMasInfo] ADD [MaxAdrNr] Text(12);
ALTER TABLE [TabMasInfo] ADD [MaxREBAdrProLV] Text(6);
ALTER TABLE [TabMasInfo] ADD [DBExtension] Text(10);
