/*
 * Builds and runs the SQL that keeps file data on a database server: it deletes backups and file
 * rows, drops temporary BEC tables, copies structure tables and checks whether the server can be
 * opened. Text values go through SqlText and composed table names go through SqlName before they
 * are spliced into SQL for SetUpSELECT and SetUpNonSELECT; Server_UnserKill_4SQL also uses
 * parameterised OleDb commands. GetTables_4SQL and GetTablesRef_4SQL turn a file's extension into
 * the tables to touch. AddWhereToMassenSQL and sWhereSQL add a WHERE filter to SQL on the tables
 * that several kinds of file share. Exceptions are caught and shown only when bIstEntwicklungNET
 * is true.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using OleDbStandIn;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

#pragma warning disable

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        /// <summary>
        /// Doubles each single quote so the value can sit inside a '...' SQL literal, e.g. a'b
        /// becomes a''b. Null comes back as null, which string concatenation then treats as empty.
        /// </summary>
        private static string SqlText(string value)
        {
            if (value == null)
            {
                return value;
            }

            return value.Replace("'", "''");
        }

        /// <summary>
        /// Wraps the name in brackets and doubles any "]" so that a composed table name stays one
        /// bracketed identifier, e.g. x]y becomes [x]]y]. Null gives "[]".
        /// </summary>
        private static string SqlName(string value)
        {
            return "[" + (value ?? "").Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Deletes a backup's Vorlagen row of type parTyp and its rows in every SAV table that
        /// SavTables lists for that type. The result is true only when the Vorlagen delete reports
        /// at least one row; the SAV deletes do not change it. In Access mode or on an exception it
        /// returns false or the value reached so far.
        /// </summary>
        public static bool Server_SicherungLoeschen(string parTyp, string parSicherungsName)
        {
            bool deleted = false;
            try
            {

                if (GETDBMode() == DBACCESS)
                {
                    return false;
                }

                string strSql;

                // A "*" in the name becomes the SQL "%" wildcard, and Filename is then matched
                // with LIKE, e.g. Sich* gives LIKE 'Sich%'.
                if (Strings.InStr(parSicherungsName, "*", CompareMethod.Binary) > 0)
                {
                    parSicherungsName = Strings.Replace(parSicherungsName, "*", "%");
                    strSql = "@DELETE FROM Vorlagen WHERE Filename LIKE '" + SqlText(parSicherungsName) + "' AND Typ = '" + SqlText(parTyp) + "'";
                    deleted = SetUpNonSELECT("DUMMY.BP3DB", strSql) > 0L;
                    strSql = "SELECT * FROM SavTables WHERE Kennung = '" + SqlText(parTyp) + "'";
                    List<Hashtable> savTables = SetUpSELECT("DUMMY.BP3DB", strSql);

                    if (savTables.Count > 0)
                    {
                        foreach (Hashtable savTable in savTables)
                        {
                            // Each backup table is named SAV, then the type, then "__", then
                            // TabName; type LV with TabName Preis gives [SAVLV__Preis]. The row is
                            // read under the upper-case column name as its key.
                            strSql = "@DELETE FROM " + SqlName("SAV" + parTyp + "__" + savTable["TabName".ToUpper()].ToString()) + " WHERE SicherungsName LIKE '" + SqlText(parSicherungsName) + "'";
                            SetUpNonSELECT("DUMMY.BP3DB", strSql);
                        }
                    }
                }
                else
                {
                    // Without a "*" the Vorlagen row must match the name exactly, while the SAV
                    // tables below are still matched with LIKE.
                    strSql = "@DELETE FROM Vorlagen WHERE Filename = '" + SqlText(parSicherungsName) + "' AND Typ = '" + SqlText(parTyp) + "'";
                    deleted = SetUpNonSELECT("DUMMY.BP3DB", strSql) > 0L;
                    strSql = "SELECT * FROM SavTables where Kennung = '" + SqlText(parTyp) + "'";
                    List<Hashtable> savTables = SetUpSELECT("DUMMY.BP3DB", strSql);

                    if (savTables.Count > 0)
                    {
                        foreach (Hashtable savTable in savTables)
                        {
                            strSql = "@DELETE FROM " + SqlName("SAV" + parTyp + "__" + savTable["TabName".ToUpper()].ToString()) + " WHERE SicherungsName LIKE '" + SqlText(parSicherungsName) + "'";
                            SetUpNonSELECT("DUMMY.BP3DB", strSql);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is recorded for the Visual Basic Err object and then cleared at
                // once, so the error goes no further than the optional message box.
                ProjectData.SetProjectError(ex);
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    Interaction.MsgBox("BPDBEngine -> Server_SicherungLoeschen fehlgeschlagen: " + ex.Message, MsgBoxStyle.SystemModal, "Server_SicherungLoeschen");
                }

                ProjectData.ClearProjectError();
            }

            return deleted;
        }

        /// <summary>
        /// Maps the file's extension, compared in upper case, to a SavTables Kennung: LV for
        /// .bp3lv, LB for .bp3lb and "" for anything else, including a name without an extension. A
        /// non-empty result makes Server_UnserKill_4SQL read its table list from SavTables.
        /// </summary>
        private static string GetTablesRef_4SQL(string parDatei)
        {
            string extension = Path.GetExtension(parDatei);
            if (extension.StartsWith("."))
            {
                extension = extension.Substring(1);
            }

            string result;
            string dotExtension = "." + Strings.UCase(extension);
            if (Operators.CompareString(dotExtension, ".BP3LV", false) == 0)
            {
                result = "LV";
            }
            else if (Operators.CompareString(dotExtension, ".BP3LB", false) == 0)
            {
                result = "LB";
            }
            else
            {
                result = "";
            }

            return result;
        }

        /// <summary>
        /// Returns a ";"-terminated list of the tables that hold one kind of file, chosen by
        /// extension. For ATX, ETX and TEXTE kinds it returns "" and instead sets parKenn4bpFiles
        /// to the BPFiles Dateityp. An unknown extension gives "" and leaves parKenn4bpFiles as it
        /// was, with a message box in development mode.
        /// </summary>
        private static string GetTables_4SQL(string parDatei, ref string parKenn4bpFiles)
        {
            var baseName = "";
            var tablenamesString = "";
            var baseNameInUcase = "";
            baseName = Path.GetFileNameWithoutExtension(parDatei);
            string extension = Path.GetExtension(parDatei);
            if (extension.StartsWith("."))
            {
                extension = extension.Substring(1);
            }

            string extensionUpper = extension.ToUpper();
            if (Operators.CompareString(extensionUpper, "BP3LV", false) == 0)
            {
                // Every list ends with ";"; Server_UnserKill_4SQL splits on it and drops the empty
                // last piece.
                tablenamesString = "Abschlag;AbschlagZus;AufmassBlatt;Bieter;LV;LV_Preisteile;Notiz;Preis;PreisRP;Rahmenvertrag;TabMasFormel;TabMasHead;TabMasInfo;TabMassen;ZeitDoku;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3AT", false) == 0)
            {
                parKenn4bpFiles = "ATX";
            }
            else if (Operators.CompareString(extensionUpper, "BP3ET", false) == 0)
            {
                parKenn4bpFiles = "ETX";
            }
            else if (Operators.CompareString(extensionUpper, "BP3BR", false) == 0 | Operators.CompareString(extensionUpper, "DOC", false) == 0 | Operators.CompareString(extensionUpper, "PDF", false) == 0)
            {
                parKenn4bpFiles = "TEXTE";
            }
            else if (Operators.CompareString(extensionUpper, "BP3OB", false) == 0)
            {
                tablenamesString = "tblAbz;tblAufAdr;tblAuftrag;tblBank;tblBelast;tblBTAKS;tblBTDin06;tblBTDin81;tblBTDin93;tblBTLB;tblBTZahlAKS;tblBTZahlDIN06;tblBTZahlDIN81;tblBTZahlDIN93;tblBTZahlLB;tblEinbehalte;tblKTAuf;tblLeistMeld;tblLimit;tblNachtrag;tblQuickHeader;tblRechWeg;tblZahlAktiv;tblZahlung;tblZahlungKT;tblZusatzkosten;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3RB", false) == 0)
            {
                tablenamesString = "AufmassBlatt;Rb;RbFl;RbLbs;RbPos;TabMasFormel;TabMasHead;TabMasInfo;ZeitDoku;TabMassen;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3LB", false) == 0)
            {
                tablenamesString = "Texte;PreisNamen;Preise;LBInfo;LB_Preisteile;einfuegefelder;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3EK", false) == 0)
            {
                tablenamesString = "Elprj_Header;Kalk_Ele;TabMasFormel;TabMasHead;TabMasInfo;TabMassen;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3KS", false) == 0)
            {
                tablenamesString = "Aufmassblatt;BKBNetDetail;BKBNetKenngroessen;TabMasFormel;TabMasHead;TabMasInfo;TabMassen;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3KO", false) == 0 | Operators.CompareString(extensionUpper, "BP3AB", false) == 0)
            {
                // BP3KO and BP3AB share this one list.
                tablenamesString = "NachAKS;NachAKS_Flaechen;NachAKS_Original;NachDIN06;NachDIN06_Flaechen;NachDIN06_Original;NachDin81;NachDin81_Flaechen;NachDin81_Original;NachDin93;NachDin93_Flaechen;NachDin93_Original;NachLB;NachLB_Flaechen;NachLB_Original;TabMasFormel;TabMasHead;TabMasInfo;TabMassen;";
            }
            else if (Operators.CompareString(extensionUpper, "BP3DB", false) == 0)
            {
                // For BP3DB the base name picks the list; only LBINHALT and ELKAT have one, and
                // any other name gives "" with no Kenn.
                baseNameInUcase = Strings.UCase(baseName);
                if (Operators.CompareString(baseNameInUcase, "LBINHALT", false) == 0)
                {
                    tablenamesString = "Untertitel;LBTabelle;CAD_Verweis;";
                }
                else if (Operators.CompareString(baseNameInUcase, "ELKAT", false) == 0)
                {
                    tablenamesString = "Ele_Hierarchie;Ele_Inhalte;Elkat_Elemente;Elkat_Header;LB_Bezeichnungen;";
                }
            }
            else if (FunktionenNET.bIstEntwicklungNET())
            {
                Interaction.MsgBox("BPDBEngine - GetTables_4SQL (noch nicht implementiert): " + parDatei, MsgBoxStyle.SystemModal, "bIstEntwicklungNET");
            }

            return tablenamesString;
        }

        /// <summary>
        /// Searches the upper-cased SQL for table names as substrings. TabMassen or TabMasHead get
        /// a KennVon filter, and AufmassBlatt or TabMasInfo get a DBExtension filter; the first
        /// group wins when both appear. All other SQL comes back unchanged.
        /// </summary>
        public static string AddWhereToMassenSQL(string parDbName, string parSQL)
        {
            string returnSQL;
            if (Strings.InStr(Strings.UCase(parSQL), "TABMASSEN", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(parSQL), "TABMASHEAD", CompareMethod.Binary) > 0)
            {
                returnSQL = AddKennvon2MassenSQL(parDbName, parSQL);
            }
            else if (Strings.InStr(Strings.UCase(parSQL), "AUFMASSBLATT", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(parSQL), "TABMASINFO", CompareMethod.Binary) > 0)
            {
                returnSQL = AddDBExtension2MassenSQL(parDbName, parSQL);
            }
            else
            {
                returnSQL = parSQL;
            }

            return returnSQL;
        }

        /// <summary>
        /// The filter compares DBExtension with the database file's extension, upper-cased and
        /// prefixed with a dot, e.g. c:\x\a.bp3rb gives WHERE DBExtension = '.BP3RB'. With no
        /// extension, Path.GetExtension gives "", Left("",1) is not ".", and the value becomes '.'.
        /// </summary>
        private static string AddDBExtension2MassenSQL(string parDbName, string parSQL)
        {
            string whereDazu = "";
            if (Strings.InStr(Strings.UCase(parSQL), "AUFMASSBLATT", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(parSQL), "TABMASINFO", CompareMethod.Binary) > 0)
            {
                string extension = Path.GetExtension(parDbName);
                extension = Strings.UCase(Strings.Trim(extension));
                if (Operators.CompareString(ModBpIniNET.Left(extension, 1), ".", false) != 0)
                {
                    extension = "." + extension;
                }

                whereDazu = "WHERE DBExtension = '" + extension + "' ";
            }

            return sWhereSQL(parSQL, whereDazu);
        }

        /// <summary>
        /// Picks the allowed KennVon values from the file's extension. When both TabMassen and
        /// TabMasHead appear, the filter names the column of each table so that a join stays
        /// unambiguous. Extensions other than .BP3LV, .BP3RB, .BP3EK and .BP3KS leave the filter
        /// empty, so sWhereSQL returns the SQL unchanged.
        /// </summary>
        private static string AddKennvon2MassenSQL(string parDbName, string parSQL)
        {
            string wheredazu = "";
            if (Strings.InStr(Strings.UCase(parSQL), "TABMASSEN", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(parSQL), "TABMASHEAD", CompareMethod.Binary) > 0)
            {
                bool bBeideTabellen;
                if (Strings.InStr(Strings.UCase(parSQL), "TABMASSEN", CompareMethod.Binary) > 0 & Strings.InStr(Strings.UCase(parSQL), "TABMASHEAD", CompareMethod.Binary) > 0)
                {
                    bBeideTabellen = true;
                }
                else
                {
                    bBeideTabellen = false;
                }
                // Takes the last six characters, the length of ".BP3LV", so a.bp3ek gives .BP3EK.
                string extension = Strings.UCase(ModBpIniNET.Right(parDbName, Strings.Len(".BP3LV")));
                if (Operators.CompareString(extension, ".BP3LV", false) != 0)
                {
                    if (Operators.CompareString(extension, ".BP3RB", false) == 0)
                    {
                        wheredazu = " WHERE (KennVon = 'RB_F' OR KennVon = 'RB_P') ";
                        if (bBeideTabellen)
                        {
                            wheredazu = " WHERE (TabMasHead.KennVon = 'RB_F' OR TabMasHead.KennVon = 'RB_P') AND ";
                            wheredazu += "(TabMassen.KennVon = 'RB_F' OR TabMassen.KennVon = 'RB_P')";
                        }
                    }
                    else if (Operators.CompareString(extension, ".BP3EK", false) == 0)
                    {
                        wheredazu = " WHERE (KennVon = 'EKM' OR KennVon = 'EKF') ";
                        if (bBeideTabellen)
                        {
                            wheredazu = " WHERE (TabMasHead.KennVon = 'EKM' OR TabMasHead.KennVon = 'EKF') AND ";
                            wheredazu += "(TabMassen.KennVon = 'EKM' OR TabMassen.KennVon = 'EKF')";
                        }
                    }
                    else if (Operators.CompareString(extension, ".BP3KS", false) == 0)
                    {
                        wheredazu = " WHERE (KennVon = 'KSDETAIL' OR KennVon = 'KSPARAM') ";
                        if (bBeideTabellen)
                        {
                            wheredazu = " WHERE (TabMasHead.KennVon = 'KSDETAIL' OR TabMasHead.KennVon = 'KSPARAM') AND ";
                            wheredazu += "(TabMassen.KennVon = 'KSDETAIL' OR TabMassen.KennVon = 'KSPARAM')";
                        }
                    }
                }
                else
                {
                    // This else branch is the .BP3LV case, because the test above is negated.
                    wheredazu = " WHERE (KennVon = 'LV' OR KennVon = 'RP' OR KennVon = 'RPA') ";
                    if (bBeideTabellen)
                    {
                        wheredazu = " WHERE (TabMasHead.KennVon = 'LV' OR TabMasHead.KennVon = 'RP' OR TabMasHead.KennVon = 'RPA') AND ";
                        wheredazu += "(TabMassen.KennVon = 'LV' OR TabMassen.KennVon = 'RP' OR TabMassen.KennVon = 'RPA')";
                    }
                }
            }

            return sWhereSQL(parSQL, wheredazu);
        }

        /// <summary>
        /// Puts a filter in front of any trailing GROUP BY and ORDER BY. An empty filter returns
        /// the SQL; empty SQL returns the filter itself. Example: SELECT * FROM TabMassen ORDER BY
        /// Nr with the RB filter gives SELECT * FROM TabMassen WHERE (KENNVON = 'RB_F' OR KENNVON =
        /// 'RB_P') ORDER BY NR, apart from extra spaces.
        /// </summary>
        private static string sWhereSQL(string parSQL, string parWhereDazu)
        {
            string returnSQL;
            var newSQL = "";
            if (Operators.CompareString(parWhereDazu, "", false) == 0)
            {
                newSQL = parSQL;
                returnSQL = newSQL;
            }
            else if (Operators.CompareString(parSQL, "", false) == 0)
            {
                newSQL = parWhereDazu;
                returnSQL = newSQL;
            }
            else
            {
                // The result is treated as the text after " ORDER BY " at the end, because exactly
                // that many characters are cut from the end of parSQL. It is taken from the
                // upper-cased copy, so the ORDER BY clause comes back upper-case while the head
                // keeps its case.
                string orderByPart = FunktionenNET.ParseStringRueck(0, Strings.UCase(parSQL), " ORDER BY ", true, false);
                string lastgroupbystring;
                if (Operators.CompareString(orderByPart, "", false) != 0)
                {
                    orderByPart = " ORDER BY " + orderByPart;
                    lastgroupbystring = Strings.Mid(parSQL, 1, checked(Strings.Len(parSQL) - Strings.Len(orderByPart)));
                }
                else
                {
                    lastgroupbystring = parSQL;
                }

                // GROUP BY is split off from what remains after ORDER BY was removed, so the two
                // clauses are put back in their original order.
                string groupByPart = FunktionenNET.ParseStringRueck(0, Strings.UCase(lastgroupbystring), " GROUP BY ", true, false);
                if (Operators.CompareString(groupByPart, "", false) != 0)
                {
                    groupByPart = " GROUP BY " + groupByPart;
                    lastgroupbystring = Strings.Mid(lastgroupbystring, 1, checked(Strings.Len(lastgroupbystring) - Strings.Len(groupByPart)));
                }

                // Only the text after "WHERE " in the filter is kept, upper-cased. A leading AND
                // is then dropped so that joining with " AND " or " WHERE " never gives two
                // connectives.
                string wherein = FunktionenNET.ParseStringRueck(0, Strings.UCase(parWhereDazu), "WHERE ", false, false);
                if (Operators.CompareString(Strings.UCase(ModBpIniNET.Left(Strings.LTrim(wherein), 3)), "AND", false) == 0)
                {
                    wherein = Strings.Mid(Strings.LTrim(wherein), 4);
                }

                // A leading space lets a WHERE at the very start still match " WHERE ". A match
                // decides whether the filter is joined with AND or gets its own WHERE.
                if (Strings.InStr(" " + Strings.UCase(lastgroupbystring), " WHERE ", CompareMethod.Binary) > 0)
                {
                    newSQL = lastgroupbystring + " AND " + wherein + " " + groupByPart + orderByPart;
                }
                else
                {
                    newSQL = lastgroupbystring + " WHERE " + wherein + " " + groupByPart + orderByPart;
                }

                returnSQL = newSQL;
            }

            return returnSQL;
        }

        /// <summary>
        /// Drops every table whose name starts with BEC and whose characters four to nine are
        /// numeric, and returns how many DROP commands were sent. It does not check the database
        /// mode. On an exception it returns the count reached so far.
        /// </summary>
        public static int Server_UnserKill_Absolutly_All_TempTables()
        {
            int returnAnzahl = 0;
            string tableList = "";
            string tableName = "";
            string mySQL = "";
            try
            {
                mySQL = "@SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'BEC%'";
                List<Hashtable> record = SetUpSELECT("DUMMY.BP3DB", mySQL);
                foreach (Hashtable hashTable in record)
                {
                    tableName = hashTable["TABLE_NAME".ToUpper()].ToString();
                    // The LIKE pattern is matched again here in upper case before the numeric
                    // test.
                    if (Operators.CompareString(ModBpIniNET.Left(Strings.UCase(tableName), 3), "BEC", false) == 0)
                    {
                        // Mid does not throw on short names: a name shorter than four characters
                        // gives "", which IsNumeric rejects.
                        if (Versioned.IsNumeric(Strings.Mid(tableName, 4, 6)))
                        {
                            tableList = tableList + tableName + ",";
                        }
                    }
                }

                if (Operators.CompareString(tableList, "", false) == 0)
                {
                    return returnAnzahl;
                }

                if (tableList.EndsWith(","))
                {
                    tableList = tableList.Substring(0, checked(tableList.Length - 1));
                }

                string[] tables = tableList.Split(',');
                for (int i = 0; i < tables.Length; i++)
                {
                    string table = tables[i];
                    mySQL = "@DROP TABLE " + table;
                    SetUpNonSELECT("DUMMY.BP3DB", mySQL);
                    returnAnzahl = checked(returnAnzahl + 1);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    Interaction.MsgBox("BPDBEngine -> Server_UnserKill_Absolutly_All_TempTables: " + ex.Message, MsgBoxStyle.SystemModal, "Server_UnserKill_TempTables bIstEntwicklung");
                }

                ProjectData.ClearProjectError();
            }

            return returnAnzahl;
        }

        /// <summary>
        /// Given a file name, it drops the BEC tables named after that file followed by "_". Given
        /// BP_LEICHEN, it drops each BEC table whose six characters after BEC sort below a yyMMdd
        /// cutoff. It returns true once at least one DROP has been sent; it returns false when
        /// nothing matched or an error occurred.
        /// </summary>
        public static bool Server_UnserKill_TempTables(string parFileName)
        {
            string tableList = "";
            string tableName = "";
            int num = 0;
            string mySQL = "";
            string strEineName = "";
            string saveDate = "";
            bool returnOK = false;
            try
            {
                strEineName = parFileName;
                if (Operators.CompareString(strEineName, "BP_LEICHEN", false) != 0)
                {
                    // The name loses its directory, its extension and then its first character,
                    // e.g. d:\w\Xabc.bp3lv becomes abc. Tables then match when they start with
                    // ABC_ in any case, and num is 4.
                    strEineName = Path.GetFileName(strEineName.Trim());
                    num = Path.GetExtension(strEineName).Length;
                    strEineName = strEineName.Substring(0, checked(strEineName.Length - num));
                    strEineName = strEineName.Substring(1);
                }

                mySQL = "@SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'BEC%'";
                List<Hashtable> record = SetUpSELECT("DUMMY.BP3DB", mySQL);
                num = checked(strEineName.Length + 1);
                DateTime today;
                // HH:mm is zero-padded, so the text comparison orders by time. After 21:00 the
                // cutoff is yesterday's yyMMdd, otherwise it is today's.
                if (Operators.CompareString(Strings.Format(DateTime.Now, "HH:mm"), "21:00", false) > 0)
                {
                    today = DateTime.Today;
                    saveDate = Strings.Format(today.AddDays(-1.0), "yyMMdd");
                }
                else
                {
                    saveDate = Strings.Format(DateTime.Today, "yyMMdd");
                }

                foreach (Hashtable hashTable in record)
                {
                    tableName = hashTable["TABLE_NAME".ToUpper()].ToString();
                    if (Operators.CompareString(strEineName, "BP_LEICHEN", false) != 0)
                    {
                        if (Operators.CompareString(Strings.UCase(strEineName) + "_", ModBpIniNET.Left(Strings.UCase(tableName), num), false) == 0)
                        {
                            tableList = tableList + tableName + ",";
                        }
                    }
                    else if (Operators.CompareString(ModBpIniNET.Left(Strings.UCase(tableName), 3), "BEC", false) == 0 && Operators.CompareString(Strings.Mid(tableName, 4, 6), saveDate, false) < 0)
                    {
                        tableList = tableList + tableName + ",";
                    }
                }

                if (Operators.CompareString(tableList, "", false) == 0)
                {
                    return returnOK;
                }

                if (tableList.EndsWith(","))
                {
                    tableList = tableList.Substring(0, checked(tableList.Length - 1));
                }

                string[] tables = tableList.Split(',');
                for (int i = 0; i < tables.Length; i++)
                {
                    string table = tables[i];
                    mySQL = "@DROP TABLE " + table;
                    SetUpNonSELECT("DUMMY.BP3DB", mySQL);
                    returnOK = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    Interaction.MsgBox("BPDBEngine -> Server_UnserKill_TempTables: " + ex.Message, MsgBoxStyle.SystemModal, "Server_UnserKill_TempTables bIstEntwicklung");
                }

                // An error after some tables were already dropped still reports false.
                returnOK = false;
                ProjectData.ClearProjectError();
            }

            return returnOK;
        }

        /// <summary>
        /// Deletes a file that the server database holds: its rows in the tables of its kind of file
        /// (the tables that Server_UFileCopy_4SQL copies), or its BPFiles entry. False in Access mode
        /// and for a kind of file that the server does not hold, which the caller then deletes on
        /// disk.
        /// </summary>
        public static bool Server_UnserKill_4SQL(string parDatei)
        {
            bool bReturn = false;
            OleDbConnection conn = null;
            try
            {
                if (GETDBMode() == DBACCESS)
                {
                    return false;
                }
                string strKenn4bpFiles = "";
                string strTO = GetTables_4SQL(parDatei, ref strKenn4bpFiles);
                List<string> tables = new List<string>();
                // BPFiles and SavTables hold all files (no VID), so these commands need no rewrite.
                int iVID = 0;
                conn = getConnection("DUMMY.BP3DB", ref iVID);
                OpenConnection(conn);
                // With no table list, only kinds that GetTables_4SQL gave a Dateityp are removed
                // from BPFiles, by the bare file name. The result is true only when a row was
                // deleted; other kinds return false.
                if (Operators.CompareString(strTO, "", false) == 0)
                {
                    if (Operators.CompareString(strKenn4bpFiles, "", false) != 0)
                    {
                        OleDbCommand cmd = new OleDbCommand("DELETE FROM BPFiles WHERE Dateiname = ? AND Dateityp = ?", conn);
                        cmd.Parameters.AddWithValue("?", FunktionenNET.OhnePfad(parDatei, false));
                        cmd.Parameters.AddWithValue("?", strKenn4bpFiles);
                        bReturn = cmd.ExecuteNonQuery() > 0;
                    }
                    return bReturn;
                }
                if (Operators.CompareString(GetTablesRef_4SQL(parDatei), "", false) == 0)
                {
                    // The list ends with ";", so the empty last piece is left out.
                    string[] arrTR = Strings.Split(strTO, ";");
                    for (int lngi = 0; lngi <= Information.UBound(arrTR, 1) - 1; lngi++)
                    {
                        tables.Add(arrTR[lngi]);
                    }
                }
                else
                {
                    // For .bp3lv and .bp3lb the table list comes from SavTables rows under the
                    // Kennung instead of the fixed list.
                    OleDbCommand cmd = new OleDbCommand("SELECT TabName FROM SavTables WHERE Kennung = ?", conn);
                    cmd.Parameters.AddWithValue("?", GetTablesRef_4SQL(parDatei));
                    OleDbDataReader reader = cmd.ExecuteReader();
                    while (reader.Read())
                    {
                        tables.Add(reader["TabName"].ToString());
                    }
                    reader.Close();
                }
                // The shared connection is closed before the deletes, because they go through
                // SetUpNonSELECT with parDatei rather than through conn.
                conn.Close();

                // The rewrite adds the file's VID to each DELETE, so only the file's rows go.
                foreach (string table in tables)
                {
                    SetUpNonSELECT(parDatei, AddWhereToMassenSQL(parDatei, "DELETE * FROM " + table));
                    // True after each delete is sent, whatever row count it reports. A throw
                    // partway leaves the earlier tables deleted and returns false.
                    bReturn = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    Interaction.MsgBox("BPDBEngine -> Server_UnserKill_4SQL: " + ex.Message, MsgBoxStyle.SystemModal, "Server_UnserKill_4SQL bIstEntwicklung");
                }

                bReturn = false;
                ProjectData.ClearProjectError();
            }
            finally
            {
                if (conn != null)
                {
                    conn.Close();
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Copies each structure table listed for the source in Temp_Files into a new table with
        /// SELECT INTO. Source Std, target ~abc and Tablename LV give [abc_LV] from [TMP__Std__LV].
        /// It returns true even when Temp_Files lists nothing. It returns false in Access mode or
        /// on an exception, and any copies already made stay.
        /// </summary>
        public static bool Server_CopyStruk(string parQuellStrukName, string parZielFileName)
        {
            try
            {
                if (GETDBMode() == DBACCESS)
                {
                    return false;
                }

                // A "~" anywhere in the name makes Mid drop the name's first character.
                if (Strings.InStr(parZielFileName, "~", CompareMethod.Binary) > 0)
                {
                    parZielFileName = Strings.Mid(parZielFileName, 2);
                }

                string mySQL = "@SELECT Tablename FROM Temp_Files WHERE Filename = '" + SqlText(parQuellStrukName) + "'";
                List<Hashtable> collection = SetUpSELECT("DUMMY.BP3DB", mySQL);


                if (collection.Count > 0)
                {
                    foreach (Hashtable hashTable in collection)
                    {
                        mySQL = "@SELECT *  INTO " + SqlName(parZielFileName + "_" + hashTable["Tablename".ToUpper()].ToString()) + " FROM " + SqlName("TMP__" + parQuellStrukName + "__" + hashTable["Tablename".ToUpper()].ToString());
                        SetUpNonSELECT("DUMMY.BP3DB", mySQL);
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    Interaction.MsgBox("BPDBEngine -> Server_CopyStruk fehlgeschlagen: " + ex.Message, MsgBoxStyle.SystemModal, "Server_CopyStruk bIstEntwicklung");
                }

                ProjectData.ClearProjectError();
            }

            return false;
        }

        /// <summary>
        /// Opens and closes one connection to test the server. Only ExceptionOpenConnectionFailed
        /// maps to false; other exceptions reach the caller. Access mode, read from DBMode rather
        /// than GETDBMode, returns true without trying.
        /// </summary>
        public static bool IsServerReachable()
        {
            if (DBMode == DBACCESS)
            {
                return true;
            }

            int iVID = 0;
            OleDbConnection connection = getConnection("DUMMY.BP3DB", ref iVID);
            try
            {
                OpenConnection(connection);
            }
            catch (ExceptionOpenConnectionFailed ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
                return false;
            }
            finally
            {
                // The state check keeps a connection that never opened from being closed.
                if (connection.State == ConnectionState.Open)
                {
                    connection.Close();
                }
            }

            return true;
        }

        private partial class clsMistAusWrapper
        {
            /// <summary>
            /// Backs the VID property and starts at 0 in the constructor.
            /// </summary>
            private int locVID_IN;

            public clsMistAusWrapper()
            {
                this.locVID_IN = 0;
            }

            public int VID
            {
                get
                {
                    return this.locVID_IN;
                }
                set
                {
                    this.locVID_IN = value;
                }
            }

            /// <summary>
            /// Splits on single quotes; even-indexed pieces lie outside literals and are
            /// upper-cased, odd ones are kept, and the quotes are put back. A doubled quote gives
            /// an empty piece and keeps the parity, e.g. x 'a''b' y becomes X 'a''b' Y.
            /// </summary>
            private string SmartUcase(string s)
            {
                string result;
                if (Strings.InStr(s, "'", CompareMethod.Binary) > 0)
                {
                    string[] teile = Strings.Split(s, "'");
                    var strSmartOut = "";
                    int nLast = Information.UBound(teile, 1);
                    for (int i = 0; i <= nLast; i = checked(i + 1))
                    {
                        if (i > 0)
                        {
                            strSmartOut += "'";
                        }

                        if (i % 2 != 0)
                        {
                            strSmartOut += teile[i];
                        }
                        else
                        {
                            strSmartOut += Strings.UCase(teile[i]);
                        }
                    }

                    result = strSmartOut;
                }
                else
                {
                    result = Strings.UCase(s);
                }

                return result;
            }

            /// <summary>
            /// Uses the same quote split as SmartUcase and collapses double spaces only outside
            /// literals. The replace runs twice, so runs of up to four spaces become one and five
            /// spaces become two.
            /// </summary>
            private string SmartTrim(string s)
            {
                string result;
                if (Strings.InStr(s, "'", CompareMethod.Binary) > 0)
                {
                    string[] teile = Strings.Split(s, "'");
                    var strSmartOut = "";
                    int nLast = Information.UBound(teile, 1);
                    for (int i = 0; i <= nLast; i = checked(i + 1))
                    {
                        if (i > 0)
                        {
                            strSmartOut += "'";
                        }

                        if (i % 2 != 0)
                        {
                            strSmartOut += teile[i];
                        }
                        else
                        {
                            strSmartOut += Strings.Replace(Strings.Replace(teile[i], "  ", " "), "  ", " ");
                        }
                    }

                    result = strSmartOut;
                }
                else
                {
                    result = Strings.Replace(Strings.Replace(s, "  ", " "), "  ", " ");
                }

                return result;
            }
        }
    }
}
