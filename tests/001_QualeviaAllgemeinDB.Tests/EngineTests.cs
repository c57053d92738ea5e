/*
 * Runs BPDBEngine against fresh, empty Access files. It covers raw Jet SQL through SetUpSELECT and
 * SetUpNonSELECT, the SingleDBObj cycle of Speichern, Laden, Clone and Loeschen, tables and
 * columns created on demand, an error from a failed load, bulk writes of Visual Basic Collections
 * and filtered result lists. It also covers reading the DB mode from AldeTra.INI. Each test makes
 * its own file through Database.NewFile, so no rows carry over between tests. The engine's mode is
 * static and is shared, which is why the last test reads a different mode only inside a separate
 * application domain.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using Microsoft.VisualBasic;
using Qualevia.Allgemein.DB;
using Xunit;

namespace QualeviaAllgemeinDB.Tests
{
    public class EngineTests
    {
        [Fact]
        public void SetUpSelectAndNonSelectRunJetSqlAndGiveRowsByUpperCaseNames()
        {
            string db = Database.NewFile();
            new Notiz { FullDatabaseName = db, Kennung = "N1", Text = "Angebot" }.Speichern();
            new Notiz { FullDatabaseName = db, Kennung = "N2", Text = "Brief" }.Speichern();

            // Only N2 has a Text that matches the Jet wildcard 'B*', so one changed row is
            // expected. The Jet date literal is month/day, which gives 24 December.
            long changed = BPDBEngine.SetUpNonSELECT(db, "UPDATE [Notizen] SET Erledigt = True, Aktualisierung = #12/24/2023 18:00:00# WHERE Text LIKE 'B*'");
            List<Hashtable> rows = BPDBEngine.SetUpSELECT(db, "SELECT Kennung, Erledigt, Aktualisierung FROM [Notizen] WHERE Erledigt = True AND Kennung = \"N2\"");

            Assert.Equal(1L, changed);
            Hashtable row = Assert.Single(rows);
            // Row hashtables are keyed by the column name in upper case, even though the query
            // writes Kennung.
            Assert.Equal("N2", row["KENNUNG"]);
            Assert.Equal(true, row["ERLEDIGT"]);
            Assert.Equal(new DateTime(2023, 12, 24, 18, 0, 0), row["AKTUALISIERUNG"]);
            // A missing table is not an exception here: a SELECT gives an empty list and a
            // non-SELECT reports 0 rows.
            Assert.Empty(BPDBEngine.SetUpSELECT(db, "SELECT Kennung FROM [Fehlt]"));
            Assert.Equal(0L, BPDBEngine.SetUpNonSELECT(db, "DELETE * FROM [Fehlt]"));
        }

        [Fact]
        public void SingleDBObjSavesLoadsClonesAndDeletesItsRow()
        {
            string db = Database.NewFile();
            new Notiz { FullDatabaseName = db, Kennung = "N1", Text = "Erste", Anzahl = 3, Erledigt = true, Betrag = 12.5m }.Speichern();

            // Only the file and the key are set, and Laden fills every other field from the row
            // with that Kennung.
            Notiz notiz = new Notiz { FullDatabaseName = db, Kennung = "N1" };
            notiz.Laden();
            Assert.Equal(0L, notiz.LastBaseClass_LadenError);
            Assert.Equal(("Erste", 3, true, 12.5m), (notiz.Text, notiz.Anzahl, notiz.Erledigt, notiz.Betrag));
            // The test never set Aktualisierung, so a value other than MinValue must have been
            // written by the engine during Speichern.
            Assert.NotEqual(DateTime.MinValue, notiz.Aktualisierung);

            notiz.Text = "Zweite";
            // Saving an object that already has a row updates that row: Exist still gives 1, and
            // the only row holds the new text.
            notiz.Speichern();
            Assert.Equal(1L, notiz.Exist());
            Assert.Equal("Zweite", BPDBEngine.SetUpSELECT(db, "SELECT Text FROM Notizen")[0]["TEXT"]);

            // The clone carries the key, the data and FullDatabaseName, so it could be saved or
            // loaded on its own.
            Notiz clone = (Notiz)notiz.Clone();
            Assert.Equal(("N1", "Zweite", db), (clone.Kennung, clone.Text, clone.FullDatabaseName));

            notiz.Loeschen();
            Assert.Equal(0L, notiz.Exist());
        }

        [Fact]
        public void LoadingARowThatIsNotThereClearsAKeyOfDigits()
        {
            string db = Database.NewFile();
            new Notiz { FullDatabaseName = db, Kennung = "N1", Text = "Alt" }.Speichern();

            // The key is made only of digits and matches no row. After Laden the key is expected
            // to be cleared to an empty string.
            Notiz notiz = new Notiz { FullDatabaseName = db, Kennung = "4711" };
            notiz.Laden();
            Assert.Equal("", notiz.Kennung);
        }

        [Fact]
        public void MissingTablesAndFieldsAreCreatedWhenAnObjectNeedsThem()
        {
            string db = Database.NewFile();
            // The table is created by the first Speichern and not before.
            Assert.False(BPDBEngine.TableExist(db, "Notizen"));
            new Notiz { FullDatabaseName = db, Kennung = "N1", Text = "Alt" }.Speichern();
            Assert.True(BPDBEngine.TableExist(db, "Notizen"));
            Assert.False(BPDBEngine.FieldExist(db, "Notizen", "Bemerkung"));

            // NotizMitBemerkung declares one field more than the existing table has. Laden is
            // expected to add the Bemerkung column and still read the old Text.
            NotizMitBemerkung neu = new NotizMitBemerkung { FullDatabaseName = db, Kennung = "N1" };
            neu.Laden();
            Assert.True(BPDBEngine.FieldExist(db, "Notizen", "Bemerkung"));
            Assert.Equal("Alt", neu.Text);
            neu.Bemerkung = "neu";
            neu.Speichern();

            NotizMitBemerkung wieder = new NotizMitBemerkung { FullDatabaseName = db, Kennung = "N1" };
            wieder.Laden();
            Assert.Equal("neu", wieder.Bemerkung);
            // The primary key that CreateTable sets keeps a second row with the same key out.
            Assert.Equal(0L, BPDBEngine.SetUpNonSELECT(db, "INSERT INTO Notizen (Kennung) VALUES ('N1')"));
        }

        [Fact]
        public void ALoadWhoseQueryFailsOnAnExistingTableReportsAnError()
        {
            string db = Database.NewFile();
            new Notiz { FullDatabaseName = db, Kennung = "N1", Text = "Alt" }.Speichern();

            // NotizMitNummer adds a key field that the table lacks, so the load query fails. That
            // failure shows exactly one message box, which MessageBoxes.Of closes and counts, and
            // the error code is kept on the object.
            NotizMitNummer notiz = new NotizMitNummer { FullDatabaseName = db, Kennung = "N1", Nummer = "7" };
            Assert.Single(MessageBoxes.Of(notiz.Laden_NoMsg));
            Assert.Equal(801L, notiz.LastBaseClass_LadenError);
        }

        [Fact]
        public void ResultListsFilterAndSortAndCollectionsAreWrittenInOneGo()
        {
            string db = Database.NewFile();
            // The Visual Basic Collection is 1-based, which is why its items are read as
            // positionen[1] to positionen[3] below.
            Collection positionen = new Collection();
            foreach (string nummer in new[] { "A1", "A2", "B1" })
            {
                positionen.Add(new Position { FullDatabaseName = db, Nummer = nummer, Menge = nummer == "A1" ? 1 : 2.5 });
            }
            // The ID field is auto-increment, and after the insert each object is expected to hold
            // its own new ID, giving three distinct values.
            BPDBEngine.InsertSingleDBObjColl(positionen, false);
            Assert.Equal(3, new HashSet<int> { ((Position)positionen[1]).ID, ((Position)positionen[2]).ID, ((Position)positionen[3]).ID }.Count);

            // Filter and sort are WHERE and ORDER BY fragments without their keywords. Here Menge
            // > 1 drops A1 (1) and keeps A2 and B1 (2.5), and DESC puts B1 first.
            List<SingleDBObj> list = BPDBEngine.GetObjectResultList(db, typeof(Position), "Menge > 1", "Nummer DESC");
            Assert.Equal(new[] { "B1", "A2" }, list.ConvertAll(p => ((Position)p).Nummer));
            Assert.Equal(3, BPDBEngine.GetObjectResultColl(db, typeof(Position), "", "").Count);
            List<Position> typed = BPDBEngine.GetTypedResultList<Position>(db, "Nummer LIKE 'A*'", "Nummer");
            Assert.Equal(new[] { "A1", "A2" }, typed.ConvertAll(p => p.Nummer));

            foreach (Position position in positionen)
            {
                position.Menge = 7;
            }
            // The update call returns the number of objects it wrote, here all three.
            Assert.Equal(3, BPDBEngine.UpdateSingleDBObjColl(positionen));
            Assert.Equal(3, BPDBEngine.GetTypedResultList<Position>(db, "Menge = 7", "").Count);

            // With both flags set, the rows are deleted and the passed Collection is emptied as
            // well.
            Assert.Equal(3, BPDBEngine.DeleteSingleDBObjColl(positionen, true, true));
            Assert.Equal(0, positionen.Count);
            Assert.Empty(BPDBEngine.GetTypedResultList<Position>(db, "", ""));
        }

        [Fact]
        public void GetDbModeComesFromAldeTraIni()
        {
            // The tests run in Access mode, the default AldeTra.INI beside them says so.
            Assert.Equal(BPDBEngine.DBACCESS, BPDBEngine.GETDBMode());

            // A second application domain starts the engine anew, with an ini that names the server.
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            // DB_Mode=2 is expected to select DBSERVER_MSSQL.
            File.WriteAllText(Path.Combine(folder, "AldeTra.INI"), "[Allg-Opts]\r\nDB_Mode=2\r\n");
            string iniFolder = Environment.GetEnvironmentVariable("ALDETRA_INI_DIR");
            // The engine is pointed at the new ini through ALDETRA_INI_DIR. The previous value is
            // kept and restored in the finally block, because the variable is process-wide.
            Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder);
            // The mode was already read into a static field in this domain. A new domain loads the
            // engine anew and reads the new ini, and copying SetupInformation lets it find the
            // same assemblies.
            AppDomain server = AppDomain.CreateDomain("Server", null, AppDomain.CurrentDomain.SetupInformation);
            try
            {
                // ReadDbMode runs inside the other domain and hands its result back through the
                // domain's data slot.
                server.DoCallBack(ReadDbMode);
                Assert.Equal(BPDBEngine.DBSERVER_MSSQL, server.GetData("DBMode"));
            }
            finally
            {
                // The domain is unloaded before the environment variable is restored.
                AppDomain.Unload(server);
                Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", iniFolder);
            }
        }

        private static void ReadDbMode()
        {
            AppDomain.CurrentDomain.SetData("DBMode", BPDBEngine.GETDBMode());
        }
    }
}
