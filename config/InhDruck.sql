-- InhDruck.bp3db, the template of the table of contents that the print module (032, Druck.Net.exe) copies for
-- a job whose list asks for one (bMitInhalt), in Jet SQL, one statement per line. Its place is the STRUKTUREN
-- folder of AldeTra.INI. tblInhalt holds one entry a row: sKenn its kind (H1 to H5: the level), sHierNT,
-- sHierNN and sHierNB title, number and designation of the level, sDeckblatt and sZus a cover sheet or a
-- summary, sLV and sLVBez the bill of quantities, sSeite the page and sSeitenanzahl the page count.
CREATE TABLE [tblInhalt];
ALTER TABLE [tblInhalt] ADD [Id] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [tblInhalt] ([Id]) WITH PRIMARY;
ALTER TABLE [tblInhalt] ADD [sKenn] Text(2);
ALTER TABLE [tblInhalt] ADD [sHier1T] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier1N] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier1B] Text(100);
ALTER TABLE [tblInhalt] ADD [sHier2T] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier2N] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier2B] Text(100);
ALTER TABLE [tblInhalt] ADD [sHier3T] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier3N] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier3B] Text(100);
ALTER TABLE [tblInhalt] ADD [sHier4T] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier4N] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier4B] Text(100);
ALTER TABLE [tblInhalt] ADD [sHier5T] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier5N] Text(50);
ALTER TABLE [tblInhalt] ADD [sHier5B] Text(100);
ALTER TABLE [tblInhalt] ADD [sDeckblatt] Text(50);
ALTER TABLE [tblInhalt] ADD [sZus] Text(50);
ALTER TABLE [tblInhalt] ADD [sSeite] Text(50);
ALTER TABLE [tblInhalt] ADD [sSeiteD] Text(50);
ALTER TABLE [tblInhalt] ADD [sSeiteZ] Text(50);
ALTER TABLE [tblInhalt] ADD [sLV] Text(50);
ALTER TABLE [tblInhalt] ADD [sLVBez] Text(200);
ALTER TABLE [tblInhalt] ADD [sSeitenanzahl] Text(50);
