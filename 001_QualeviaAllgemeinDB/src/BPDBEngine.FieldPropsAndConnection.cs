/*
 * Builds single-record SELECT statements from properties marked with IsDBFieldAttribute, turns a
 * database file name into a connection and a numeric ID, and provides small helpers that process
 * SQL text. Field data flows in steps: getDBFieldPropsCol(Type) reads the attributes into
 * DBFieldProp entries, getDBFieldPropsCol(SingleDBObj) fills in the object's current values, and
 * getSQLSelectForOneRecord builds the WHERE clause from the key fields among them. getConnection
 * clears the shared static query-building fields and, in server mode, runs its ID lookup on the
 * shared GlobalConnection. The string helpers split on single quotes or parentheses, so they can
 * handle quoted literals and nested subqueries.
 */
using System;
using System.Collections;
using System.Data;
using System.Collections.Generic;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using OleDbStandIn;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        #region Flat File DB Functions
        /// <summary>
        /// Builds a SELECT over the field list from getStrOfSQLFieldList, filtered by either the
        /// primary-key or the secondary-key fields. Their Value entries must already be filled, as
        /// getDBFieldPropsCol(SingleDBObj) does. Primary keys are used only while every primary key
        /// seen has a usable value. Otherwise secondary keys are used, and with neither,
        /// FalseWHEREClause is appended.
        /// </summary>
        private static string getSQLSelectForOneRecord(SingleDBObj parDBObj, Hashtable parDBFieldPropsCol)
        {
            var DBFieldPropsCollection = parDBFieldPropsCol;
            string TableName = getTableName(parDBObj);
            string FieldListWithoutBLOBs = getStrOfSQLFieldList(parDBObj, parDBFieldPropsCol);
            string sSQL = "SELECT " + FieldListWithoutBLOBs + " FROM [" + TableName + "] WHERE ";
            string sqlWherePrimary = "";
            string sqlWhereSecondary = "";

            bool useWherePrimary = true;
            bool useWhereSecondary = true;

            foreach (DBFieldProp DBFieldPropsCollectionItem in DBFieldPropsCollection.Values)
            {
                // Stops scanning once both key sets are ruled out. Hashtable order is unspecified,
                // so how many conditions were collected first can vary, but a disabled set is
                // never used anyway.
                if (!useWherePrimary & !useWhereSecondary) break;

                if (DBFieldPropsCollectionItem.IsPrimeryKey & useWherePrimary)
                {
                    // One primary key without a value rules out the primary filter for the whole
                    // record, even if other primary keys already added conditions.
                    if (Information.IsNothing(DBFieldPropsCollectionItem.Value))
                    {
                        useWherePrimary = false;
                    }
                    else if (!hasInitialValue(DBFieldPropsCollectionItem.Value))
                    {
                        // "replacements for decimal/money values (incorrect comma/point replacements)"
                        string valueWithoutLocaleProblems = DBFieldPropsCollectionItem.Value.ToString();
                        // Non-string values reach SQL through ToString, which may use a comma as
                        // decimal separator. Swapping commas for points turns 12,5 into 12.5,
                        // while string values keep their commas.
                        if (Operators.CompareString(DBFieldPropsCollectionItem.Type.Name.ToUpper(), "String".ToUpper(), false) != 0)
                        {
                            valueWithoutLocaleProblems = valueWithoutLocaleProblems.Replace(',', '.');
                        }

                        // Example: table Artikel with decimal key Preis = 12,5 gives
                        // "[Artikel].[Preis] = 12.5 AND ". Only String-typed values are passed on
                        // quoted by QuoteForSql. Interaction.IIf evaluates both arguments, so
                        // QuoteForSql is also called for other types. Each condition ends in " AND
                        // ", which is cut off at the end.
                        sqlWherePrimary = sqlWherePrimary + "[" + TableName + "].[" + DBFieldPropsCollectionItem.Name + "] = " + Interaction.IIf(Operators.CompareString(DBFieldPropsCollectionItem.Type.Name.ToUpper(), "String".ToUpper(), false) == 0, QuoteForSql(valueWithoutLocaleProblems), valueWithoutLocaleProblems) + " AND ";
                    }
                    else
                    {
                        // When hasInitialValue reports true for a primary key value, the primary
                        // filter is dropped just as for null.
                        useWherePrimary = false;
                    }
                }

                // Secondary keys never disable their own filter: a missing value becomes an IS
                // NULL test instead.
                if (DBFieldPropsCollectionItem.IsSecondaryKey & useWhereSecondary)
                {
                    if (!Information.IsNothing(DBFieldPropsCollectionItem.Value))
                    {
                        // "replacements for decimal/money values (incorrect comma/point replacements)"
                        string valueWithoutLocaleProblems = DBFieldPropsCollectionItem.Value.ToString();
                        if (Operators.CompareString(DBFieldPropsCollectionItem.Type.Name.ToUpper(), "String".ToUpper(), false) != 0)
                        {
                            valueWithoutLocaleProblems = valueWithoutLocaleProblems.Replace(',', '.');
                        }

                        sqlWhereSecondary = sqlWhereSecondary + "[" + TableName + "].[" + DBFieldPropsCollectionItem.Name + "] = " + Interaction.IIf(Operators.CompareString(DBFieldPropsCollectionItem.Type.Name.ToUpper(), "String".ToUpper(), false) == 0, QuoteForSql(valueWithoutLocaleProblems), valueWithoutLocaleProblems) + " AND ";
                    }
                    else
                    {
                        // Uses IS NULL because in SQL a comparison "= NULL" never matches a row.
                        sqlWhereSecondary = sqlWhereSecondary + "[" + TableName + "].[" + DBFieldPropsCollectionItem.Name + "] IS NULL  AND ";
                    }
                }
            }

            // Nothing collected at all means no usable key, so the query is given
            // FalseWHEREClause.
            if (Operators.CompareString(sqlWherePrimary, "", false) == 0 & Operators.CompareString(sqlWhereSecondary, "", false) == 0)
            {
                sSQL = sSQL + FalseWHEREClause;
            }
            else if (useWherePrimary & Operators.CompareString(sqlWherePrimary, "", false) != 0)
            {
                sSQL = sSQL + sqlWherePrimary;
            }
            else if (useWhereSecondary & Operators.CompareString(sqlWhereSecondary, "", false) != 0)
            {
                sSQL = sSQL + sqlWhereSecondary;
            }
            else
            {
                sSQL = sSQL + FalseWHEREClause;
            }
            sSQL = sSQL.Trim();
            // Removes the "AND" left after the last condition: "... = 5 AND " is trimmed to "... =
            // 5 AND", cut to "... = 5 " and trimmed again.
            if (sSQL.EndsWith("AND"))
            {
                sSQL = sSQL.Substring(0, checked(sSQL.Length - "AND".Length));
            }
            sSQL = sSQL.Trim();
            return sSQL;
        }


        /// <summary>
        /// Returns null rather than an empty Collection when no field is a primary key, so callers
        /// must test for null. Keys are the upper-cased field names, so two names differing only in
        /// case would make Collection.Add throw.
        /// </summary>
        private static Collection getCollOfPrimeryKeyDBFieldProps(Hashtable parDBFieldPropsCol)
        {
            Collection parDBFieldPropsColNew = null;

            foreach (DBFieldProp DBFieldProp in parDBFieldPropsCol.Values)
            {
                if (DBFieldProp.IsPrimeryKey)
                {
                    if (parDBFieldPropsColNew == null)
                    {
                        parDBFieldPropsColNew = new Collection();
                    }
                    parDBFieldPropsColNew.Add(DBFieldProp, DBFieldProp.Name.ToUpper());
                }
            }

            return parDBFieldPropsColNew;
        }

        /// <summary>
        /// Same as the primary-key version, for fields flagged IsSecondaryKey; it also returns null
        /// when there are none.
        /// </summary>
        private static Collection getCollOfSecondaryKeyDBFieldProps(Hashtable parDBFieldPropsCol)
        {
            Collection parDBFieldPropsColNew = null;

            foreach (DBFieldProp DBFieldProp in parDBFieldPropsCol.Values)
            {
                if (DBFieldProp.IsSecondaryKey)
                {
                    if (parDBFieldPropsColNew == null)
                    {
                        parDBFieldPropsColNew = new Collection();
                    }
                    parDBFieldPropsColNew.Add(DBFieldProp, DBFieldProp.Name.ToUpper());
                }
            }

            return parDBFieldPropsColNew;
        }

        /// <summary>
        /// The table name comes from the object's TabellenName property, not from its type name.
        /// </summary>
        private static string getTableName(SingleDBObj parDBObj)
        {
            return parDBObj.TabellenName;
        }

        /// <summary>
        /// Builds a fresh set of field descriptions from the object's type, then copies each
        /// property's current value into it by reflection. Because the descriptions are created
        /// anew on every call, values from one object never carry over to another.
        /// </summary>
        private static Hashtable getDBFieldPropsCol(SingleDBObj parDBObj)
        {
            Hashtable parDBFieldPropsCol;

            var objType = parDBObj.GetType();

            //----------------
            //GET CollOFPROPs:
            //Hier holt kann sich das Objekt seine eigenen Properties holen!!!

            parDBFieldPropsCol = getDBFieldPropsCol(parDBObj.GetType());
            foreach (DBFieldProp DBFieldProp in parDBFieldPropsCol.Values)
            {
                if (DBFieldProp.IsBLOB)
                {
                    // BLOB fields go to ValueBLOB, so their property value must be a byte array or
                    // null, otherwise the cast throws.
                    DBFieldProp.ValueBLOB = (byte[])objType.GetProperty(DBFieldProp.Name).GetValue(parDBObj);
                }
                else
                {
                    DBFieldProp.Value = objType.GetProperty(DBFieldProp.Name).GetValue(parDBObj);
                }
            }

            return parDBFieldPropsCol;
        }

        /// <summary>
        /// Scans the type's public properties and creates one DBFieldProp per IsDBFieldAttribute
        /// found, inherited ones included. It copies the attribute's flags, foreign-key,
        /// text-length and default settings plus the property's type and name. Value stays null
        /// until the object overload fills it. The property name is the hashtable key.
        /// </summary>
        private static Hashtable getDBFieldPropsCol(Type parDBObjType)
        {
            Hashtable functionReturnValue = new Hashtable();

            var myPropertyInfos = parDBObjType.GetProperties();

            for (int i = 0, loopTo = myPropertyInfos.Length - 1; i <= loopTo; i++)
            {
                var PropertyInfo1 = myPropertyInfos[i];
                var myAttributes = PropertyInfo1.GetCustomAttributes(typeof(IsDBFieldAttribute), true);

                for (int j = 0, loopTo1 = myAttributes.Length - 1; j <= loopTo1; j++)
                {
                    var IsDBFieldAttribute = (IsDBFieldAttribute)myAttributes[j];

                    var DBFieldProp = new DBFieldProp
                    {
                        IsDBFieldAttr = true,
                        IsPrimeryKey = IsDBFieldAttribute.IsPrimeryKey,
                        IsSecondaryKey = IsDBFieldAttribute.IsSecondaryKey,
                        IsAutoIncrement = IsDBFieldAttribute.IsAutoIncrement,
                        IsRequired = IsDBFieldAttribute.IsRequired,
                        IsForeignKey = IsDBFieldAttribute.IsForeignKey,
                        IsBLOB = IsDBFieldAttribute.IsBLOB,
                        TableNameFK = IsDBFieldAttribute.TableNameFK,
                        FieldNameFK = IsDBFieldAttribute.FieldNameFK,
                        LenText = IsDBFieldAttribute.LenText,
                        DefaultValue = IsDBFieldAttribute.DefaultValue,
                        Value = null,
                        Type = PropertyInfo1.PropertyType,
                        Name = PropertyInfo1.Name
                    };

                    // If a property carried the attribute twice, the same key would be added
                    // twice, and Hashtable.Add throws ArgumentException on a duplicate key.
                    functionReturnValue.Add(DBFieldProp.Name, DBFieldProp);
                }
            }

            return functionReturnValue;
        }
        #endregion

        #region Database functions
        /// <summary>
        /// Resolves a database file name into a connection, with an ID passed back through parVID.
        /// In server mode (DBMode at or above DBSERVER_MSSQL) it returns the shared
        /// GlobalConnection and looks the ID up from the file's extension and base name. Otherwise
        /// it builds a new connection to the Access file and sets parVID to 0.
        /// </summary>
        public static OleDbConnection getConnection(string parDBName, ref int parVID)
        {
            OleDbConnection functionReturnValue = null;

            if (DBMode >= DBSERVER_MSSQL)
            {
                // These shared static fields hold the state of the query-building code. Each
                // server-mode call clears them, so a connection request also discards any query
                // partly built in them.
                mvarFelder = "";
                mvarTabellen = "";
                mvarBedingungen = "";
                mvarSortierung = "";
                mvarGruppierung = "";
                mvarWerte = "";
                mvarIntoTabellen = "";
                mvarInDatenbank = "";
                mvarJoins = "";
                mvarOutFelder = "";
                mvarOutTabellen = "";
                mvarOutBedingungen = "";
                mvarOutSortierung = "";
                mvarOutGruppierung = "";
                mvarOutWerte = "";
                mvarOutIntoTabellen = "";
                mvarOutInDatenbank = "";
                mvarOutJoins = "";
                mvarUsedVIDs = "";
                mvarOutInDatenbankVID = "";
                mvarName = "";
                mvarIsTemp = false;
                mvarIsStruktur = false;
                mvarTyp = 0L;
                sAlterTableName = "";
                sCols = "";
                sFirstTable = "";
                nowrap = false;
                Literals = null;

                bool exists = false;
                string DBExtension = "";
                string sSQL = "";
                bool toStructure = false;
                string baseName = "";
                List<string> sqlParams = new List<string>();
                mvarName = parDBName;
                mvarIsTemp = false;

                // pfad is the part of parDBName in front of what OhnePfad(parDBName, false)
                // returns. baseName is OhnePfad(parDBName, true).
                string pfad = ModBpIniNET.Left(parDBName, checked(Strings.Len(parDBName) - Strings.Len(FunktionenNET.OhnePfad(parDBName, false))));
                baseName = FunktionenNET.OhnePfad(parDBName, true);
                toStructure = false;

                string skey = pfad.ToUpper();
                string pfadName = "Strukturen";
                bool pfadFlag = false;
                // The file counts as a structure file when its prefix equals, ignoring case, the
                // folder that WinPfad returns for "Strukturen". Structure files skip the ID lookup
                // for several extensions.
                if (Operators.CompareString(skey, ModBpIniNET.WinPfad(ref pfadName, ref pfadFlag).ToUpper(), false) == 0)
                {
                    toStructure = true;
                }

                // DBExtension is the text after baseName plus one separator character. If
                // OhnePfad(..., false) gives "P100.BP3OB" and baseName is "P100", it is "BP3OB".
                DBExtension = Strings.Mid(FunktionenNET.OhnePfad(parDBName, false), checked(Strings.Len(baseName) + 2));
                skey = "." + Strings.UCase(DBExtension);
                // Each extension selects a lookup query with positional '?' parameters. An empty
                // sSQL means no ID is looked up.
                switch (skey) {
                    case ".BP3LB":
                        if (!toStructure)
                        {
                            sSQL = "SELECT ID FROM LbTabelle WHERE DBName=?";
                            sqlParams.Add(Strings.UCase(baseName));
                        }
                        break;
                    case ".BP3LV":
                        if (!toStructure)
                        {
                            // The name must contain "__". The part before the first "__" yields
                            // proj and the part after it yields lv. They are added in the order of
                            // LVNr=? then ProNr=?, because OleDb binds parameters by position, not
                            // by name.
                            string proj = FunktionenNET.OhnePfad(ModBpIniNET.Left(parDBName, checked(Strings.InStr(parDBName, "__", CompareMethod.Binary) - 1)), false);
                            string lv = FunktionenNET.OhnePfad(Strings.Mid(parDBName, checked(Strings.InStr(parDBName, "__", CompareMethod.Binary) + Strings.Len("__"))), true);
                            sSQL = "SELECT LVHeader.ID AS ID FROM LVHeader, Projekt WHERE LVNr=? AND ProNr=? AND LVHeader.ProjektID = Projekt.Id";
                            sqlParams.Add(lv);
                            sqlParams.Add(proj);
                        }
                        break;
                    case ".BP3DB":
                            sSQL = "";
                        break;
                    case ".BP3OB":
                        // These base names, and any structure file, get no project ID lookup.
                        if (Operators.CompareString(Strings.UCase(baseName), "OBJFIN", false) == 0 | Operators.CompareString(Strings.UCase(baseName), "OBJKTOINH", false) == 0 | Operators.CompareString(Strings.UCase(baseName), "OPTIONEN", false) == 0 | Operators.CompareString(Strings.UCase(baseName), "OBJBEM", false) == 0 | toStructure)
                        {
                            sSQL = "";
                        }
                        else
                        {
                                sSQL = "SELECT ID FROM Projekt WHERE ProNr=?";
                                sqlParams.Add(baseName);
                        }
                        break;
                    // .TMP marks a temporary database, which is resolved further down by searching
                    // for its tables instead of an ID.
                    case ".TMP":
                            sSQL = "";
                            mvarIsTemp = true;
                        break;
                    case ".BP3RB":
                        if (Operators.CompareString(Strings.UCase(baseName), "RB_ALLG", false) == 0 | Operators.CompareString(Strings.UCase(baseName), "RB_DBDRU", false) == 0)
                        {
                            sSQL = "";
                        }
                        else
                        {
                                sSQL = "SELECT ID FROM Projekt WHERE ProNr=?";
                                sqlParams.Add(baseName);
                        }
                        break;
                    case ".BP3DN":
                            sSQL = "SELECT ID FROM Inhalt WHERE DatanormNr=?";
                            sqlParams.Add(baseName);
                        break;
                    default:
                {
                            if (Operators.CompareString(FunktionenNET.OhnePfad(parDBName, false).ToUpper(), "DATDRUCK.BP3DB".ToUpper(), false) == 0)
                            {
                                sSQL = "";
                            }
                            else if (Strings.InStr(Strings.UCase(".vor;"), Strings.UCase(DBExtension), CompareMethod.Binary) > 0)
                            {
                                sSQL = "SELECT ID*(-1) AS ID FROM Vorlagen WHERE FileName=?";
                                sqlParams.Add(Strings.UCase(baseName) + "." + Strings.UCase(DBExtension));
                            }
                            else
                            {
                                sSQL = "SELECT ID FROM Projekt WHERE ProNr=?";
                                sqlParams.Add(baseName);
                            }

                            break;
                        }
                }

                if (Operators.CompareString(sSQL, "", false) != 0)
                {
                    OleDbConnection Conn;
                    OleDbCommand Cmd;
                    OleDbDataReader RS = null;

                    // Uses the shared connection and opens it only when it is not already open.
                    Conn = GlobalConnection;
                    Cmd = new OleDbCommand(sSQL, Conn);
                    foreach (string sqlParam in sqlParams)
                    {
                        // A null parameter value is sent as an empty string.
                        Cmd.Parameters.AddWithValue("?", sqlParam ?? "");
                    }
                    if (Conn.State != ConnectionState.Open)
                    {
                        Conn.Open();
                    }

                    try
                    {
                        // Only the first row is read. When there is no row, reading ID throws and
                        // the catch sets parVID to 0, as it does for any other database error.
                        RS = Cmd.ExecuteReader(CommandBehavior.SingleRow);
                        RS.Read();
                        parVID = Conversions.ToInteger(RS["ID"]);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        parVID = 0;
                        ProjectData.ClearProjectError();
                    }
                    finally
                    {
                        if ((RS != null))
                        {
                            RS.Close();
                        }
                        // The shared GlobalConnection is closed here even if it was open before
                        // the call, and it is returned below in that closed state, so callers must
                        // open it.
                        if ((Conn != null))
                        {
                            Conn.Close();
                        }
                    }
                }
                else if (mvarIsTemp)
                {
                    // For temp files the base name loses its first character. Only tables whose
                    // names start with BEC are listed, and one matches when it starts with that
                    // base name plus "_". For example, base name BEC7 matches table BEC7_Daten.
                    baseName = Strings.Mid(FunktionenNET.OhnePfad(Strings.Trim(parDBName), true), 2);

                    string sSQLTables = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'BEC%'";
                    OleDbConnection ConnTables;
                    OleDbCommand CmdTables;
                    OleDbDataReader RSTables = null;

                    ConnTables = GlobalConnection;
                    CmdTables = new OleDbCommand(sSQLTables, ConnTables);
                    if (ConnTables.State != ConnectionState.Open)
                    {
                        ConnTables.Open();
                    }

                    exists = false;
                    try
                    {
                        RSTables = CmdTables.ExecuteReader(CommandBehavior.Default);
                        if (RSTables.HasRows)
                        {
                            while (RSTables.Read())
                            {
                                DBExtension = RSTables["TABLE_NAME"].ToString();
                                if (Operators.CompareString(Strings.UCase(baseName) + "_", ModBpIniNET.Left(Strings.UCase(DBExtension), checked(Strings.Len(baseName) + 1)), false) == 0)
                                {
                                    exists = true;
                                    break;
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        exists = false;
                        ProjectData.ClearProjectError();
                    }
                    finally
                    {
                        if ((RSTables != null))
                        {
                            RSTables.Close();
                        }
                        if ((ConnTables != null))
                        {
                            ConnTables.Close();
                        }
                    }

                    if (exists)
                    {
                        // A matching temp table gives parVID -66666, the same value as names that
                        // need no query. No match gives parVID 0 and a null connection.
                        parVID = -66666;
                    }
                    else
                    {
                        parVID = 0;
                        return null;
                    }
                }
                else
                {
                    // Names with no lookup query that are not temp files get -66666 without
                    // touching the database.
                    parVID = -66666;
                }

                functionReturnValue = GlobalConnection;
            }
            else
            {
                parVID = 0;
                try
                {
                    // The ACTUAL_ACCESS_DB_NAME placeholder in accessConnectionString is replaced
                    // by the file name. The connection is not opened here. If it cannot be
                    // created, a message box is shown and null is returned.
                    functionReturnValue = new OleDbConnection(accessConnectionString.Replace("ACTUAL_ACCESS_DB_NAME", parDBName));
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Interaction.MsgBox("Datenbank nicht vorhanden!!!\r\n\"" + parDBName + "\"\r\n" + ex.Message, MsgBoxStyle.Critical, "BPDBEngine -> getConnection");
                    functionReturnValue = null;
                    ProjectData.ClearProjectError();
                }
            }

            return functionReturnValue;
        }
        #endregion

        /// <summary>
        /// Upper-cases SQL text while leaving single-quoted literals alone. Splitting on ' puts
        /// text outside quotes at even indexes and quoted text at odd ones. Example: "where
        /// a='abc'" splits into "where a=", "abc" and "", and becomes "WHERE A='abc'".
        /// </summary>
        private static string SmartUcase(string s)
        {
            string functionReturnValue;
            if (Strings.InStr(s, "'", CompareMethod.Binary) > 0)
            {
                string[] einzelTeil = Strings.Split(s, "'");
                string sNewStr = "";
                for (int i = 0, loopTo = Information.UBound(einzelTeil, 1); i <= loopTo; i++)
                {
                    if (i > 0)
                    {
                        // Puts back the quote that Split removed between each pair of parts.
                        sNewStr = sNewStr + @"'";
                    }

                    if (i % 2 != 0)
                    {
                        sNewStr = sNewStr + einzelTeil[i];
                    }
                    else
                    {
                        sNewStr = sNewStr + Strings.UCase(einzelTeil[i]);
                    }
                }

                functionReturnValue = sNewStr;
            }
            else
            {
                functionReturnValue = Strings.UCase(s);
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Uses the same quote-aware split as SmartUcase. Outside quotes, two passes replace double
        /// spaces with single ones, so a run of up to four spaces shrinks to one (four to two to
        /// one). Quoted literals keep their spacing.
        /// </summary>
        private static string SmartTrim(string s)
        {
            string functionReturnValue;
            if (Strings.InStr(s, "'", CompareMethod.Binary) > 0)
            {
                string[] einzelTeil = Strings.Split(s, "'");
                string sNewStr = "";
                for (int i = 0, loopTo = Information.UBound(einzelTeil, 1); i <= loopTo; i++)
                {
                    if (i > 0)
                    {
                        sNewStr = sNewStr + @"'";
                    }

                    if (i % 2 != 0)
                    {
                        sNewStr = sNewStr + einzelTeil[i];
                    }
                    else
                    {
                        sNewStr = sNewStr + Strings.Replace(Strings.Replace(einzelTeil[i], "  ", " ", 1, -1, CompareMethod.Binary), "  ", " ", 1, -1, CompareMethod.Binary);
                    }
                }
                functionReturnValue = sNewStr;
            }
            else
            {
                functionReturnValue = Strings.UCase(s);
            }

            return functionReturnValue;
        }

        /// <summary>
        /// In C#, | binds tighter than &amp;&amp;, so the test reads: the text contains "(" and,
        /// upper-cased, contains MIN, MAX, SUM or COUNT followed by "(" either directly or after
        /// one space. Matching is by substring. Example: "COUNT(*) AS n" gives true and "Name,
        /// Preis" gives false.
        /// </summary>
        private static bool isAggregate(string sqlFelder)
        {
            bool functionReturnValue = false;
            if (Strings.InStr(sqlFelder, "(", CompareMethod.Binary) > 0 && Strings.InStr(Strings.UCase(sqlFelder), "MIN(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "MAX(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "SUM(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "COUNT(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "MIN (", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "MAX (", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "SUM (", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "COUNT (", CompareMethod.Binary) > 0)
            {
                functionReturnValue = true;
            }
            
            return functionReturnValue;
        }

        /// <summary>
        /// adds something like " ,1000 as _VID"
        /// </summary>
        /// <param name="sql_teil"></param>
        /// <param name="VID"></param>
        /// <param name="modus">
        /// 0 = AS _VID
        /// 1 = = _VID
        /// 2 = sonst nichts bloß rückgabe ohne sql_teil zu ändern
        /// </param>
        /// <returns></returns>
        private static string extract_tablenames_and_append_vid(string sql_teil, long vid, int modus)
        {
            string functionReturnValue;
            string joinStr = "";
            string[] tableList;
            string newTableList = "";
            int loopStart = 0;

            // Without a comma, a two-slot array holds the text in slot 1 and the loop starts at 1,
            // so exactly one entry is processed. With commas, each piece goes to seziere_join
            // untrimmed, spaces included.
            if (Strings.InStr(sql_teil, ",", CompareMethod.Binary) > 0)
            {
                tableList = Strings.Split(sql_teil, ",");
            }
            else
            {
                tableList = new string[2];
                tableList[1] = sql_teil;
                loopStart = 1;
            }

            for (int i = loopStart, loopTo = Information.UBound(tableList, 1); i <= loopTo; i++)
            {
                var struktoken = tableList[i];

                // The pieces returned by seziere_join are concatenated, and the separator after
                // the last one is cut off below.
                joinStr += seziere_join(tableList[i], vid, modus);
                if (modus == 1)
                {
                    newTableList += tableList[i];
                    if (i != Information.UBound(tableList, 1))
                    {
                        newTableList += ",";
                    }
                }
                tableList[i] = struktoken;
            }

            // remove trailing "," or " AND "
            if (modus < 2)
            {
                // Cuts the last two characters for modus 0 and 1, and the last four for modus 2.
                if (Operators.CompareString(joinStr, "", false) != 0)
                {
                    joinStr = ModBpIniNET.Left(joinStr, checked(Strings.Len(joinStr) - 2));
                }
            }
            else
            {
                if (Operators.CompareString(joinStr, "", false) != 0)
                {
                    joinStr = ModBpIniNET.Left(joinStr, checked(Strings.Len(joinStr) - 4));
                }
            }

            if (modus == 1)  // evtl. Strukturtabellen ohne _VID Benennung 
            {
                sql_teil = newTableList;
            }

            // Only the joined pieces from seziere_join are returned.
            functionReturnValue = joinStr;
            return functionReturnValue;
        }

        /// <summary>
        /// Returns the first table name from a FROM list. With a comma, it is the trimmed text
        /// before the first comma. With only spaces, leading "(" and spaces are dropped and the
        /// text up to the next space is taken, so "(Projekt p" gives "Projekt". Otherwise it is the
        /// whole trimmed string.
        /// </summary>
        private static string sGetFirstTableName(string sTabellenStr)
        {
            string functionReturnValue;
            string teil;
            string teil2;

            if (Strings.InStr(sTabellenStr, ",", CompareMethod.Binary) > 0)
            {
                teil = Strings.Trim(ModBpIniNET.Left(sTabellenStr, checked(Strings.InStr(sTabellenStr, ",", CompareMethod.Binary) - 1)));
            }
            else if (Strings.InStr(sTabellenStr, " ", CompareMethod.Binary) > 0)
            {
                teil2 = sTabellenStr;
                while (Operators.CompareString(ModBpIniNET.Left(teil2, 1), "(", false) == 0 | Operators.CompareString(ModBpIniNET.Left(teil2, 1), " ", false) == 0)
                {
                    teil2 = Strings.Mid(teil2, 2);
                }
                teil = Strings.Trim(ModBpIniNET.Left(teil2, checked(Strings.InStr(teil2, " ", CompareMethod.Binary) - 1)));
            }
            else
            {
                teil = Strings.Trim(sTabellenStr);
            }

            functionReturnValue = teil;
            return functionReturnValue;
        }

        /// <summary>
        /// Splits a statement at its first "IN (SELECT " (ignoring case) into the left part up to
        /// "IN (", the subquery, and the rest starting with the subquery's closing ")". Any
        /// exception is swallowed, leaving the ref outputs as they were at that point.
        /// </summary>
        private static void split_sql(string sSQL, ref string sSQLOuterLeft, ref string sSQLInner, ref string sSQLOuterRight)
        {
            ProjectData.ClearProjectError();

            try
            {
                string sSQLInner2;
                long openP;
                checked
                {
                    // Adding 3 to the position of "I" makes the left part end with "IN (" and the
                    // inner part start at "SELECT".
                    int pos1 = Strings.InStr(Strings.UCase(sSQL), "IN (SELECT ", CompareMethod.Binary) + 3;
                    sSQLOuterLeft = ModBpIniNET.Left(sSQL, pos1);
                    sSQLInner2 = Strings.Mid(sSQL, pos1 + 1);
                    sSQLInner = sSQLInner2;
                    openP = 1L;

                    // Counts parentheses until the one closing the subquery is consumed. Trace for
                    // "... IN (SELECT ID FROM B WHERE Y IN (1,2)) ORDER BY X": "(" gives 2, ")"
                    // gives 1, ")" gives 0, leaving " ORDER BY X".
                    while (openP > 0)
                    {
                        int pos2a, pos2b;

                        pos2a = Strings.InStr(sSQLInner2, "(", CompareMethod.Binary);
                        pos2b = Strings.InStr(sSQLInner2, ")", CompareMethod.Binary);

                        if (pos2a > 0 & pos2a < pos2b)
                        {
                            openP += 1L;
                            sSQLInner2 = Strings.Mid(sSQLInner2, pos2a + 1);
                        }
                        else
                        {
                            openP -= 1L;
                            sSQLInner2 = Strings.Mid(sSQLInner2, pos2b + 1);
                        }
                    }

                    // In the example, the right part becomes ") ORDER BY X". The inner part is cut
                    // by that rest plus one character, which gives "SELECT ID FROM B WHERE Y IN
                    // (1,2)".
                    sSQLOuterRight = ")" + ModBpIniNET.Left(sSQLInner2, Strings.Len(sSQLInner2));
                    sSQLInner = ModBpIniNET.Left(sSQLInner, Strings.Len(sSQLInner) - Strings.Len(sSQLInner2) - 1);
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
        }

    }
}
