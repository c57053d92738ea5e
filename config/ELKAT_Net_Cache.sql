-- ELKAT_Net_Cache.BP3DB, the binary cache of the whole element catalogue: an empty one in Jet SQL, one
-- statement per line. Its place is the ELEMENTE folder of AldeTra.INI; STRUKTUREN\ELKAT_Net_Cache_Struktur.bp3db
-- is the same empty database. Row ID 1 holds the serialized catalogue and the time it was written.
CREATE TABLE [ElementKatalog_Cache];
ALTER TABLE [ElementKatalog_Cache] ADD [ID] Long NOT NULL;
CREATE INDEX PrimaryKey ON [ElementKatalog_Cache] ([ID]) WITH PRIMARY;
ALTER TABLE [ElementKatalog_Cache] ADD [Cache] OLEObject;
ALTER TABLE [ElementKatalog_Cache] ADD [Aktualisierung] DateTime;
