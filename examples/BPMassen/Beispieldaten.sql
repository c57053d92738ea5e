-- Sample rows for the quantity example, in Jet SQL, one statement per line; each "-- FILE" line names the
-- database of the statements below it (made empty from the schemas named after it).
-- Beispiel.BP3LV Massen.sql
INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES ('LV', 1, '2', 42.5)
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 1, 1, '1', 10, 1, '2,5*4')
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 1, 2, '2', 20, 1, '#A1*2')
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 1, 3, '3', 7.5, 1, '@HOEHE*3')
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 1, 4, '4', 5, 1, '#A9+1')
INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES ('LV', 3, '2', 4)
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 3, 1, '9', 4, 1, '2*2')
INSERT INTO TabMasInfo (MaxAdrNr, DBExtension) VALUES ('9', '.BP3LV')
-- Beispiel.BP3KS Massen.sql KS.sql
INSERT INTO BKBNetDetail (ID, KoID, MengeKZ) VALUES (1, 7, True)
INSERT INTO BKBNetDetail (ID, KoID, MengeKZ) VALUES (2, 7, False)
INSERT INTO BKBNetDetail (ID, KoID, MengeKZ) VALUES (3, 8, True)
INSERT INTO BKBNetKenngroessen (ID, KoID, KoKenngroessenKuerzel, MengeKZ) VALUES (4, 7, 'BGF', True)
INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES ('KSDETAIL', 1, '2', 12)
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('KSDETAIL', 1, 1, '1', 12, 1, '3*4')
INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES ('KSDETAIL', 3, '2', 8)
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('KSDETAIL', 3, 1, '2', 8, 1, '2*4')
INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES ('KSPARAM', 4, '0', 250)
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('KSPARAM', 4, 1, '3', 250, 1, '10*25')
-- Ziel.BP3LV Massen.sql
INSERT INTO TabMasHead (KennVon, IdVon, Rundung, MasSumme) VALUES ('LV', 5, '1', 0.04)
INSERT INTO TabMassen (KennVon, IdVon, MasZl, MasAdr, ZlSum, ZlFaktor, RechenText) VALUES ('LV', 5, 1, '1', 0.04, 1, '0,2*0,2')
INSERT INTO TabMasInfo (MaxAdrNr, DBExtension) VALUES ('1', '.BP3LV')
-- PROJEKT.BP3DB PROJEKT.TabKons.sql
INSERT INTO TabKons (Konstante, ProjektId, KonstWert, Dimension) VALUES ('HOEHE', 1, 2.5, 'm')
