-- A cost estimate file (.BP3KS), the part that the quantity library (BPMassen) reads besides the quantity
-- tables of Massen.sql: empty tables in Jet SQL, one statement per line. BKBNetDetail holds the items of the
-- estimate KoID, BKBNetKenngroessen its parameters (KoKenngroessenKuerzel); MengeKZ marks the ones whose
-- quantity comes from a quantity list.
CREATE TABLE [BKBNetDetail];
ALTER TABLE [BKBNetDetail] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [BKBNetDetail] ([ID]) WITH PRIMARY;
ALTER TABLE [BKBNetDetail] ADD [KoID] Long;
ALTER TABLE [BKBNetDetail] ADD [MengeKZ] YesNo;
CREATE TABLE [BKBNetKenngroessen];
ALTER TABLE [BKBNetKenngroessen] ADD [ID] AUTOINCREMENT;
CREATE INDEX PrimaryKey ON [BKBNetKenngroessen] ([ID]) WITH PRIMARY;
ALTER TABLE [BKBNetKenngroessen] ADD [KoID] Long;
ALTER TABLE [BKBNetKenngroessen] ADD [KoKenngroessenKuerzel] Text(20);
ALTER TABLE [BKBNetKenngroessen] ADD [MengeKZ] YesNo;
