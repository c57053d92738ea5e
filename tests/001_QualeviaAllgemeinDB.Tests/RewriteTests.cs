/*
 * Checks the server rewrite of Jet SQL by creating the engine's private nested clsMistAusWrapper
 * through reflection and calling its ModifySQLForServer. Rewrite sets the engine's static mode,
 * file name and temp flag, sets the wrapper's VID, and returns the result with runs of spaces
 * collapsed, so expectations need not match the rewrite's spacing. The expected strings show the
 * rules: keywords and names upper-cased outside single-quoted literals, VID columns and conditions
 * added per table, Jet functions and Yes/No words translated, a leading @ passing SQL through, and
 * name prefixes for temporary and structure files. The static fields are shared across the engine,
 * so every call resets mode and temp flag when it finishes.
 */
using System;
using System.Reflection;
using System.Text.RegularExpressions;
using Qualevia.Allgemein.DB;
using Xunit;

namespace QualeviaAllgemeinDB.Tests
{
    /// <summary>
    /// The server-mode rewrite that every BPDBEngine method applies to its SQL (the engine's private
    /// clsMistAusWrapper), run in server mode with the state that getConnection leaves for a file.
    /// </summary>
    public class RewriteTests
    {
        /// <summary>
        /// The VID of the file under test; every expected VID condition and INSERT value below
        /// reads 5.
        /// </summary>
        private const int Vid = 5;

        /// <summary>
        /// Rewrites with this VID are used where a test checks function translation or table
        /// prefixes without any VID additions.
        /// </summary>
        private const int NoVid = -66666;

        private static string Rewrite(string sql, int vid, long mode = BPDBEngine.DBSERVER_MSSQL, string file = "/Projekte/P1.BP3OB", bool temp = false)
        {
            // GETDBMode runs before the fields are overwritten, so that whatever it sets up is
            // already in place and cannot replace the values set below.
            BPDBEngine.GETDBMode();
            SetEngineField("DBMode", mode);
            SetEngineField("mvarName", file);
            SetEngineField("mvarIsTemp", temp);
            try
            {
                // The wrapper type is nested and not public, so it is found with NonPublic and
                // created with nonPublic set to true.
                Type wrapperType = typeof(BPDBEngine).GetNestedType("clsMistAusWrapper", BindingFlags.NonPublic);
                object wrapper = Activator.CreateInstance(wrapperType, true);
                wrapperType.GetProperty("VID").SetValue(wrapper, vid);
                string rewritten = (string)wrapperType.GetMethod("ModifySQLForServer").Invoke(wrapper, new object[] { sql });
                // Collapsing runs of spaces and trimming lets the expected strings use single
                // spaces, whatever padding the rewrite inserts.
                return Regex.Replace(rewritten, " +", " ").Trim();
            }
            finally
            {
                // Access mode and a false temp flag are restored even when the rewrite throws, so
                // later tests start from the default mode. The file name is not reset and is set
                // again on every call.
                SetEngineField("DBMode", BPDBEngine.DBACCESS);
                SetEngineField("mvarIsTemp", false);
            }
        }

        private static void SetEngineField(string name, object value)
        {
            // The engine's state lives in non-public static fields, so the value is set with a
            // null target.
            typeof(BPDBEngine).GetField(name, BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, value);
        }

        [Fact]
        public void SelectGetsTheVidColumnsAndConditionOfItsFile()
        {
            // The original WHERE is wrapped in parentheses and ANDed with PROJEKT.VID = 5. The
            // select list gains PROJEKT.VID AS PROJEKT_VID, and the literal 'p1' keeps its case
            // while everything else is upper-cased.
            Assert.Equal("SELECT ID, NAME, PROJEKT.VID AS PROJEKT_VID FROM PROJEKT WHERE (PRONR = 'p1') AND PROJEKT.VID = 5 ORDER BY NAME",
                Rewrite("SELECT ID, Name FROM Projekt WHERE ProNr = 'p1' ORDER BY Name", Vid));
            Assert.Equal("SELECT * FROM PROJEKT WHERE PROJEKT.VID = 5", Rewrite("SELECT * FROM Projekt", Vid));
            // With a plain GROUP BY, the added VID column is also appended to the group list. With
            // an aggregate in the select list, as in the next case, neither the column nor the
            // group entry is added, only the condition.
            Assert.Equal("SELECT KENNUNG, PREIS.VID AS PREIS_VID FROM PREIS WHERE PREIS.VID = 5 GROUP BY KENNUNG,PREIS.VID",
                Rewrite("SELECT Kennung FROM Preis GROUP BY Kennung", Vid));
            Assert.Equal("SELECT KENNUNG, SUM(BETRAG) AS S FROM PREIS WHERE PREIS.VID = 5 GROUP BY KENNUNG",
                Rewrite("SELECT Kennung, SUM(Betrag) AS S FROM Preis GROUP BY Kennung", Vid));
            // Tables of all files (-66666) get no VID.
            Assert.Equal("SELECT ID FROM LBTABELLE WHERE DBNAME = 'X'", Rewrite("SELECT ID FROM LbTabelle WHERE DBName = 'X'", NoVid));
        }

        [Fact]
        public void InsertUpdateAndDeleteKeepToTheVidOfTheirFile()
        {
            // INSERT gains a VID column with the value 5, UPDATE gains the VID condition, and
            // DELETE * becomes DELETE FROM with only the VID condition.
            Assert.Equal("INSERT INTO NOTIZ (KENNUNG, TEXT,VID) VALUES ('a', 'b',5)",
                Rewrite("INSERT INTO Notiz (Kennung, Text) VALUES ('a', 'b')", Vid));
            Assert.Equal("UPDATE NOTIZ SET TEXT = 'b' WHERE (KENNUNG = 'a') AND NOTIZ.VID = 5",
                Rewrite("UPDATE Notiz SET Text = 'b' WHERE Kennung = 'a'", Vid));
            Assert.Equal("DELETE FROM NOTIZ WHERE NOTIZ.VID = 5", Rewrite("DELETE * FROM Notiz", Vid));
        }

        [Fact]
        public void EveryJoinedTableGetsTheVidUnderItsAlias()
        {
            // Each aliased table gets its own VID column, named alias_VID, and its own condition,
            // using the alias rather than the table name.
            Assert.Equal("SELECT A.ID, B.NAME, A.VID AS A_VID, B.VID AS B_VID FROM LVHEADER A INNER JOIN PROJEKT B ON A.PROJEKTID = B.ID WHERE (B.PRONR = 'x') AND A.VID = 5 AND B.VID = 5",
                Rewrite("SELECT A.ID, B.Name FROM LVHeader A INNER JOIN Projekt B ON A.ProjektID = B.ID WHERE B.ProNr = 'x'", Vid));
            // A table list that names its tables again in the join gets each VID column once.
            Assert.StartsWith("SELECT NAME, PROJEKT.VID AS PROJEKT_VID, LVHEADER.VID AS LVHEADER_VID FROM PROJEKT INNER JOIN LVHEADER ON",
                Rewrite("SELECT Name FROM Projekt, LVHeader, Projekt INNER JOIN LVHeader ON Projekt.ID = LVHeader.ProjektID", Vid));
        }

        [Fact]
        public void SubSelectInGetsItsVidConditionButNoVidColumn()
        {
            // Each sub-select inside IN gets its own VID condition, but no VID column, since that
            // would break the IN comparison. The outer query gets both.
            Assert.Equal("SELECT NAME, PROJEKT.VID AS PROJEKT_VID FROM PROJEKT WHERE (ID IN (SELECT PROJEKTID FROM LVHEADER WHERE (LVNR = 'L1') AND LVHEADER.VID = 5 ) AND NOT ID IN (SELECT PROJEKTID FROM TABPRORB WHERE TABPRORB.VID = 5 )) AND PROJEKT.VID = 5 ORDER BY NAME",
                Rewrite("SELECT Name FROM Projekt WHERE ID IN (SELECT ProjektID FROM LVHeader WHERE LVNr = 'L1') AND NOT ID IN (SELECT ProjektID FROM TabProRb) ORDER BY Name", Vid));
        }

        [Fact]
        public void LiteralsStayAsWrittenWithTheKeywordsInThem()
        {
            // True becomes -1, while the single-quoted text keeps its case and its keywords
            // untouched.
            Assert.Equal("UPDATE NOTIZ SET TEXT = 'Where True from x' WHERE (ERLEDIGT = -1 AND KENNUNG = 'aB') AND NOTIZ.VID = 5",
                Rewrite("UPDATE Notiz SET Text = 'Where True from x' WHERE Erledigt = True AND Kennung = 'aB'", Vid));
            Assert.Equal("INSERT INTO NOTIZ (TEXT,VID) VALUES ('select x from y where z',5)",
                Rewrite("INSERT INTO Notiz (Text) VALUES ('select x from y where z')", Vid));
        }

        [Fact]
        public void SelectIntoInsertFromSelectAndHashSignsKeepTheirStatement()
        {
            // SELECT INTO keeps its INTO clause and still gets the VID column and condition.
            Assert.Equal("SELECT NAME, PROJEKT.VID AS PROJEKT_VID INTO KOPIE FROM PROJEKT WHERE (ID = 1) AND PROJEKT.VID = 5",
                Rewrite("SELECT Name INTO Kopie FROM Projekt WHERE ID = 1", Vid));
            // A statement that AnalyzeSQL cannot take apart is passed on as written.
            Assert.Equal("INSERT INTO Kopie SELECT * FROM Projekt", Rewrite("INSERT INTO Kopie SELECT * FROM Projekt", Vid));
            // The double-quoted value is upper-cased along with the rest, the single-quoted one
            // keeps its case, and the # inside the quotes is left as text.
            Assert.Equal("INSERT INTO NOTIZ (KENNUNG, TEXT,VID) VALUES (\"NR. #5\", 'b',5)",
                Rewrite("INSERT INTO Notiz (Kennung, Text) VALUES (\"Nr. #5\", 'b')", Vid));
        }

        [Fact]
        public void JetFunctionsAndYesNoBecomeTheServersWords()
        {
            // TRIM is expressed as LTRIM(RTRIM(...)) and NO becomes 0.
            Assert.Equal("SELECT LTRIM(NAME) AS A, RTRIM(NAME) AS B, LTRIM(RTRIM(NAME)) AS C FROM PROJEKT WHERE ERLEDIGT <> 0",
                Rewrite("SELECT LTRIM(Name) AS A, RTRIM(Name) AS B, TRIM(Name) AS C FROM Projekt WHERE Erledigt <> NO", NoVid));
            // MID without a length gets DATALENGTH of its argument as length, and STRING(3,'x') is
            // expanded into the literal 'xxx'.
            Assert.Equal("SELECT SUBSTRING(NAME, 2, DATALENGTH(NAME)) AS A, LTRIM(RTRIM(SUBSTRING(NAME, 2, 3))) AS B, 'xxx' AS C FROM PROJEKT",
                Rewrite("SELECT MID(Name, 2) AS A, TRIM(MID(Name, 2, 3)) AS B, STRING(3,'x') AS C FROM Projekt", NoVid));
            // IIF becomes a parenthesised CASE WHEN ... THEN ... ELSE ... END.
            Assert.Equal("SELECT (CASE WHEN LEN(NAME) > 3 THEN LEFT(NAME, 3) ELSE NAME END) AS A FROM PROJEKT",
                Rewrite("SELECT IIF(LEN(Name) > 3, LEFT(Name, 3), Name) AS A FROM Projekt", NoVid));
        }

        [Fact]
        public void AtMarkedSqlAndAccessSqlPassUnchanged()
        {
            // A leading @ is stripped and the rest passes with its case and without a VID. In
            // Access mode SQL is unchanged, apart from the @ also being stripped.
            Assert.Equal("SELECT * FROM BPFiles WHERE Dateiname = 'x'", Rewrite("@SELECT * FROM BPFiles WHERE Dateiname = 'x'", Vid));
            Assert.Equal("SELECT Text FROM Notiz", Rewrite("SELECT Text FROM Notiz", 0, BPDBEngine.DBACCESS));
            Assert.Equal("DROP TABLE Notiz", Rewrite("@DROP TABLE Notiz", 0, BPDBEngine.DBACCESS));
        }

        [Fact]
        public void TemporaryAndStructureTablesGetTheirPrefix()
        {
            // For a temporary file named ~BEC240101.TMP, every table name, including the qualified
            // ones, gets the prefix BEC240101_.
            Assert.Equal("SELECT BEC240101_PROJEKT.ID FROM BEC240101_PROJEKT WHERE BEC240101_PROJEKT.NAME = 'a'",
                Rewrite("SELECT Projekt.ID FROM Projekt WHERE Projekt.Name = 'a'", NoVid, file: "/tmp/~BEC240101.TMP", temp: true));

            // WinPfad gives the structure folder. A file LBSTRUK.BP3DB in that folder makes its
            // tables take the prefix TMP__LBSTRUK__.
            object[] strukturen = { "Strukturen", true };
            string folder = (string)typeof(BPDBEngine).Assembly.GetType("Qualevia.Allgemein.DB.ModBpIniNET").GetMethod("WinPfad", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, strukturen);
            Assert.Equal("SELECT * FROM TMP__LBSTRUK__TEXTE", Rewrite("SELECT * FROM Texte", NoVid, file: folder + "LBSTRUK.BP3DB"));
        }
    }
}
