-- DATDRUCK.BP3DB, the print lists: here the layouts that the print module (032, Druck.Net.exe) prints with,
-- in Jet SQL, one statement per line (ListHeader, the kinds of lists: DATDRUCK.Kopfzeilen.sql). Its place is
-- the SYSTEM folder of AldeTra.INI. Elemente holds the fields of a layout (ListId, as a job's ListNamenId or
-- Kopfzeile names it): ElemIsHeader 1 body, 2 page header, 3 footer; nr the field's number within its part;
-- Typ the field type (1 fixed text, 2 data, 3 picture, 4 long text (RTF), 8 line or frame, 9 text that may
-- run over pages, 10 number with levels, 11 system value, 13 picture); DataField the column of the job's
-- SQL that fills it, DataType its type (1 Yes/No, 8 date, 10 text, 12 memo); Gruppe the level that prints
-- it (-3 date, -4 page number in system values); Top, Left, Width, Heigth its place in millimetres (body
-- fields from the top of their record, header and footer fields from theirs); Align 0 right, else left;
-- Shape 1 frame, 3 horizontal, 4 vertical line; FillStyle 0 filled, 1 not; Farbe an OLE colour; BildInhalt
-- the picture of a picture field (PWidth, PHeight).
CREATE TABLE [Elemente];
ALTER TABLE [Elemente] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [Elemente] ([ID]) WITH PRIMARY;
ALTER TABLE [Elemente] ADD [ListId] Long NOT NULL;
ALTER TABLE [Elemente] ADD [ElemIsHeader] SmallInt NOT NULL DEFAULT 1;
ALTER TABLE [Elemente] ADD [nr] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Typ] SmallInt NOT NULL DEFAULT 1;
ALTER TABLE [Elemente] ADD [Gruppe] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Top] Single NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Left] Single NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Width] Single NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Heigth] Single NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Text] Text(255) NOT NULL DEFAULT "";
ALTER TABLE [Elemente] ADD [DataField] Text(100) NOT NULL DEFAULT "";
ALTER TABLE [Elemente] ADD [DataType] SmallInt NOT NULL DEFAULT 10;
ALTER TABLE [Elemente] ADD [Format] Text(50) NOT NULL DEFAULT "";
ALTER TABLE [Elemente] ADD [FontName] Text(50) NOT NULL DEFAULT "Arial";
ALTER TABLE [Elemente] ADD [Size] SmallInt NOT NULL DEFAULT 10;
ALTER TABLE [Elemente] ADD [Bold] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Italic] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Underline] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [StrikeThru] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Tag] Text(50) NOT NULL DEFAULT "";
ALTER TABLE [Elemente] ADD [Farbe] Long NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Align] SmallInt NOT NULL DEFAULT 1;
ALTER TABLE [Elemente] ADD [Collect] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Shape] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [Borderstyle] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [FillStyle] SmallInt NOT NULL DEFAULT 1;
ALTER TABLE [Elemente] ADD [BorderWidth] SmallInt NOT NULL DEFAULT 1;
ALTER TABLE [Elemente] ADD [PrintGruppExact] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [DruckNotNull] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [LookGrupAhead] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [FeldRefNr] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [IstSummenFeld] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [ForcePageBreak] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [KeineZeileWennLeer] SmallInt NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [PWidth] Long NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [PHeight] Long NOT NULL DEFAULT 0;
ALTER TABLE [Elemente] ADD [BildInhalt] OLEObject;
CREATE INDEX [ListId] ON [Elemente] ([ListId]);
