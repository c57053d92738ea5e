-- BKB_IDX.BP3DB, the construction price index by quarter: an empty one in Jet SQL, one statement per line.
-- Its place is the SYSTEM folder of AldeTra.INI. One row per year (JAHR, four digits) with the index of
-- each quarter (Q1 to Q4); a price moves from one quarter to another by the ratio of their indexes.
CREATE TABLE [BKB_IDX];
ALTER TABLE [BKB_IDX] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [BKB_IDX] ([ID]) WITH PRIMARY;
ALTER TABLE [BKB_IDX] ADD [JAHR] Text(4);
ALTER TABLE [BKB_IDX] ADD [Q1] Double;
ALTER TABLE [BKB_IDX] ADD [Q2] Double;
ALTER TABLE [BKB_IDX] ADD [Q3] Double;
ALTER TABLE [BKB_IDX] ADD [Q4] Double;
CREATE UNIQUE INDEX [SecondaryKey] ON [BKB_IDX] ([JAHR]);
