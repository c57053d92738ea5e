/*
 * Loads the rows of one SingleDBObj-derived table into new objects, in three variants: a typed
 * List, a List of SingleDBObj, and a VisualBasic Collection. Each variant reads the field
 * descriptions from getDBFieldPropsCol and builds a SELECT from getStrOfSQLFieldList, the table
 * name and optional WHERE and ORDER BY text. It then lets ModifySQLForServer adjust that SQL using
 * the VID from getConnection, and opens a reader. Each row becomes a fresh instance whose
 * properties are set by reflection, field by field, with optional exclude or take lists filtering
 * which fields are read. In Access mode, a failing query leads to CreateTable and a missing column
 * leads to CreateField, each followed by a full restart of the same method; other failures show a
 * message box and usually return null.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        /// <summary>
        /// Returns one new parType instance per row, or null when the query or a schema repair
        /// fails, after showing a message box. Instances come from Activator.CreateInstance, so
        /// parType needs a public parameterless constructor. The two field lists are stored on the
        /// loaded objects, and when both are given, the exclude list takes precedence while
        /// loading.
        /// </summary>
        public static List<parType> GetTypedResultList<parType>(string parFullDatabaseName, string parWhere, string parOrderBy, Collection parCollOfExcludedFieldNames = null, Collection parCollOfTakeFieldNames = null) where parType : SingleDBObj
        {
            
            // Es wird hier eine Liste mit den typisierten INHALTEN zurückgegeben
            // Wer die Objekte erhalten will, muss über GetObjectResultList gehen!
            //
            // [parCollOfExcludedFieldNames] Liste von DB-Feldern, die NICHT geladen werden sollen (für Massenobjekte) - CollOfExcludedFieldNames kommt in jedes geladene Objekt (Als Infos...)
            // [parCollOfTakeFieldNames] Liste von DB-Feldern, die geladen werden sollen (der Rest bleibt default) - CollOfTakeFieldNames kommt in jedes geladene Objekt (Als Infos...)
            // Beide Parameter dürfen KEINE Spalten mit Primary Key enthalten!
            
            List<parType> f_Liste = new List<parType>();
            // f_Collection goes to getStrOfSQLFieldList, while its Values (f_FieldPropColl) drive
            // the per-row field loop and are passed to CreateTable when the table is missing.
            var f_Collection = getDBFieldPropsCol(typeof(parType));
            var f_FieldPropColl = f_Collection.Values;
            
            // Allgemeines Objekt
            SingleDBObj f_Obj = (SingleDBObj)Activator.CreateInstance(typeof(parType));
            // A second fresh instance is handed to getTableName; f_Obj is only used to carry the
            // two field lists into getStrOfSQLFieldList.
            var f_TableName = getTableName((SingleDBObj)Activator.CreateInstance(typeof(parType)));
            
            // Excluded und includedFields im DBObj merken
            f_Obj.CollOfExcludedFieldNames = parCollOfExcludedFieldNames;
            // Setting the lists before the call below is what lets getStrOfSQLFieldList see them,
            // since f_Obj is the only object it receives.
            f_Obj.CollOfTakeFieldNames = parCollOfTakeFieldNames;
            
            var f_SQLFields = getStrOfSQLFieldList(f_Obj, f_Collection);
            
            // If getStrOfSQLFieldList returns "ID, Name" and the table is Kunde, this yields
            // "SELECT ID, Name FROM [Kunde] ". The brackets quote the table name, and the trailing
            // space lets WHERE or ORDER BY be appended directly.
            string f_SQL = "SELECT " + f_SQLFields.Trim() + " FROM [" + f_TableName + "] ";

            // Strings.Trim treats null as an empty string, so a null or blank filter adds no WHERE
            // clause. The filter text is inserted as given, so it must already be valid SQL for
            // the target database, including its quoting.
            if (Strings.Trim(parWhere) != "")
            {
                f_SQL = f_SQL + "WHERE " + parWhere + " ";
            }

            // Example: parWhere "ID > 5" and parOrderBy "Name" give "SELECT ID, Name FROM [Kunde]
            // WHERE ID > 5 ORDER BY Name".
            if (Strings.Trim(parOrderBy) != "")
            {
                f_SQL = f_SQL + "ORDER BY " + parOrderBy;
            }

            int f_VID = 0;
            // getConnection fills f_VID by reference, so it must run before the SQL rewrite on the
            // next line, which depends on that value.
            var f_Connection = getConnection(parFullDatabaseName, ref f_VID);
            // The finished SQL is passed through ModifySQLForServer on a wrapper set to this VID,
            // and only the returned text is executed; the caller's WHERE and ORDER BY fragments
            // therefore go through the rewrite as well.
            f_SQL = (new clsMistAusWrapper() { VID = f_VID }).ModifySQLForServer(f_SQL);

            OleDbStandIn.OleDbCommand f_Command = new OleDbStandIn.OleDbCommand(f_SQL, f_Connection);
            // The connection is opened only after the command exists. The success path closes it
            // after the loop, and the repair paths close it before retrying.
            OpenConnection(f_Connection);
            
            OleDbStandIn.OleDbDataReader f_Reader;
            // Any exception from ExecuteReader is swallowed and turned into a null reader, so the
            // branch below decides what the failure means and the caller never sees the exception.
            try
            {
                f_Reader = f_Command.ExecuteReader();
            }
            catch (Exception)
            {
                f_Reader = null;
            }
            
            // A null reader is handled according to the schema state. In Access mode, a missing
            // table is created and the whole method runs again. If the table exists, or in server
            // mode, the method shows a message box and returns null.
            if (f_Reader is null)
            {
                // Kommt bei eigentlich genullten Klassen zum Anlegen von neuen Tabellen schon beim ersten GetTypedResultList()
                
                var f_Obj1 = (parType)Activator.CreateInstance(typeof(parType));
                // DBMode decides whether self-repair is attempted; only DBACCESS mode creates
                // tables here.
                if (DBMode == DBACCESS)
                {
                    // Hier muss nun die Tabelle (in Access) angelegt werden
                    // Wenn nullte Zeile in TypedResult genutzt, darf DB nicht gelocked sein!
                    
                    // Vorhandene Datenbank
                    // Prüfen, ob Tabelle in der Datenbank fehlt, dann Tabelle anlegen
                    if (!TableExist(parFullDatabaseName, f_Obj1.TabellenName))
                    {
                        // The connection is closed before CreateTable runs, and the retry opens a
                        // new one through getConnection. An exception from CreateTable, or one
                        // escaping the restarted call, lands in the catch below.
                        try
                        {
                            f_Connection.Close();

                            CreateTable(parFullDatabaseName, f_Obj1.TabellenName, f_FieldPropColl);
                            // The retry passes null for both field lists, so the rows returned
                            // after a table creation are filtered by neither list, and their
                            // objects carry neither list.
                            return GetTypedResultList<parType>(parFullDatabaseName, parWhere, parOrderBy, null, null);

                            // Hier fangen Nachher restliche Indexer ab!
                            // Wird mittlerweile in den getObject... und getTyped... Methoden abgefangen
                        }
                        catch (Exception f_Ex)
                        {

                            // The full exception text is shown first, then a summary naming the
                            // table and database; the method returns null rather than rethrowing.
                            Interaction.MsgBox(f_Ex.ToString(), MsgBoxStyle.OkOnly, null);
                            _ = Interaction.MsgBox("BPDBEngine.GetTypedResultList: Table '" +
                                f_Obj1.TabellenName +
                                "' von Datenbank '" +
                                parFullDatabaseName +
                                "' konnte nicht angelegt werden.",
                                MsgBoxStyle.SystemModal, "ACCESS-Version");
                            return null;
                        }
                    }
                    else
                    {
                        // The table exists, so the failure is not a missing table. The message
                        // includes the final SQL text as rewritten by ModifySQLForServer, and null
                        // is returned.
                        _ = Interaction.MsgBox("BPDBEngine.GetTypedResultList: Tabelle'" +
                            f_Obj1.TabellenName +
                            "' von Datenbank '" +
                            parFullDatabaseName +
                            "' SQL '" +
                            f_SQL +
                            "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!",
                            MsgBoxStyle.SystemModal, "ACCESS-Version");
                        return null;
                    }
                }
                else
                {
                    // In this branch, server mode creates nothing: the failing SQL is reported and
                    // null is returned.
                    _ = Interaction.MsgBox("BPDBEngine.GetObjectResultList: Tabelle'" +
                        f_Obj1.TabellenName +
                        "' von Datenbank '" +
                        parFullDatabaseName +
                        "' SQL '" +
                        f_SQL +
                        "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!",
                        MsgBoxStyle.SystemModal, "SERVER-Version");
                    return null;
                }
            }
            
            string f_Name;

            object f_Value;

            byte[] f_BuffByte;

            // f_Led limits the development-only assignment message to the first failure of the
            // whole call, rather than one per row or field.
            bool f_Led = true;
            // An empty result skips this loop, and the method returns an empty list, not null.
            while (f_Reader.Read())
            {
                // A fresh instance is made per row. FullDatabaseName and the field lists are set
                // on it before any column is read, so a row whose columns all fail to load still
                // carries that information when it is added.
                var f_RowObj = (parType)Activator.CreateInstance(typeof(parType));
                f_RowObj.FullDatabaseName = parFullDatabaseName;

                f_RowObj.CollOfExcludedFieldNames = parCollOfExcludedFieldNames;
                f_RowObj.CollOfTakeFieldNames = parCollOfTakeFieldNames;

                // Fields are visited in the order of the field descriptions, and each one is
                // fetched from the reader by its name.
                foreach (DBFieldProp prop in f_FieldPropColl)
                {
                    // This outer try covers the column lookup, the BLOB cast and any failure
                    // escaping the inner conversion handler. Its catch is where a column missing
                    // from the table is detected.
                    try
                    {
                        f_Name = prop.Name;
                        
                        // Nicht einzulesende Felder ausfiltern
                        if (parCollOfExcludedFieldNames != null)
                        {
                            // Schon gesetztes TakeFieldNames-Collection löschen
                            parCollOfTakeFieldNames = null;
                            
                            // Exclusion entries are looked up as collection keys using the
                            // uppercased field name. Clearing parCollOfTakeFieldNames just above
                            // makes an exclude list win over a take list.
                            if (parCollOfExcludedFieldNames.Contains(f_Name.ToUpper()))
                            {
                                continue;
                            }
                        }

                        if (parCollOfTakeFieldNames != null)
                        {
                            // With only a take list, each field whose uppercased name is not a key
                            // in it is skipped and keeps the value the fresh instance was
                            // constructed with.
                            if (!parCollOfTakeFieldNames.Contains(f_Name.ToUpper()))
                            {
                                continue;
                            }
                        }

                        // NULL-Felder ignorieren bei Zuweisung (passiert z.B. bei Textbremse)
                        // Somit wird meine Überprüfung par. hier nicht umgangen
                        if (!Information.IsDBNull(RuntimeHelpers.GetObjectValue(f_Reader[f_Name])))
                        {
                            // BLOB-Type von Feldern berücksichtigen
                            
                            if (prop.IsBLOB)
                            {
                                // This is reached only for non-null values; a DBNull column leaves
                                // the property at its constructed default. BLOB fields are cast
                                // straight to byte[] and set without conversion, and a value that
                                // is not a byte array makes the cast throw into the outer catch.
                                f_BuffByte = (byte[])f_Reader[f_Name];
                                // GetProperty looks the property up by field name. If the type has
                                // no such public property, the lookup returns null and SetValue
                                // throws, which lands in the outer catch.
                                typeof(parType).GetProperty(f_Name).SetValue(f_RowObj, f_BuffByte);
                            }
                            else
                            {
                                // Non-BLOB values go through the inner try so that a type mismatch
                                // can be retried as SMALLINT before the outer handler sees it.
                                f_Value = RuntimeHelpers.GetObjectValue(f_Reader[f_Name]);
                                
                                try
                                {
                                    // f_bConvLogicalDone stays true unless the bit conversion
                                    // below has already set the property. It gates the plain
                                    // assignment so the value is not set twice.
                                    bool f_bConvLogicalDone = true;

                                    // [bit]-Type muss bei Serververbindung auf [bool!] convertiert werden, sonst knallts!!!
                                    if (DBMode == DBSERVER_MSSQL)
                                    {
                                        // This applies only in DBSERVER_MSSQL mode, and only to
                                        // fields that dotNetTypToDBTypeString maps to bit; the
                                        // comparison is case-insensitive because both sides are
                                        // uppercased.
                                        if (dotNetTypToDBTypeString(prop).ToUpper() == "bit".ToUpper())
                                        {
                                            // Any non-zero value counts as true: 1 and -1 both
                                            // give true, and 0 gives false. Conversions.ToInteger
                                            // also accepts a boolean, so a bool from the provider
                                            // maps the same way.
                                            if (Conversions.ToInteger(f_Value) != 0)
                                            {
                                                typeof(parType).GetProperty(f_Name).SetValue(f_RowObj, true);
                                            }
                                            else
                                            {
                                                typeof(parType).GetProperty(f_Name).SetValue(f_RowObj, false);
                                            }

                                            f_bConvLogicalDone = false;
                                        }
                                    }

                                    if (f_bConvLogicalDone)
                                    {
                                        // All other values are set unchanged, so the property type
                                        // must match what the provider returns; a mismatch throws
                                        // into the catch below.
                                        typeof(parType).GetProperty(f_Name).SetValue(f_RowObj, RuntimeHelpers.GetObjectValue(f_Value));
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Recovery covers one case only: the field maps to SMALLINT
                                    // and the provider returned an int. Example: int 12 becomes
                                    // short 12 and is set. An int outside the short range, such as
                                    // 40000, makes ToShort throw, and that exception escapes to
                                    // the outer catch. Any other mismatch leaves the property at
                                    // its default.
                                    if (dotNetTypToDBTypeString(prop).ToUpper() == "SMALLINT".ToUpper() && f_Value.GetType().Equals(typeof(int)))
                                    {
                                        typeof(parType).GetProperty(f_Name).SetValue(f_RowObj, Conversions.ToShort(f_Value));
                                    }

                                    // The development message appears even after a successful
                                    // SMALLINT recovery. The non-short-circuit & calls
                                    // bIstEntwicklungNET on every failure, and clearing f_Led
                                    // keeps this to at most one message per call.
                                    if (FunktionenNET.bIstEntwicklungNET() & f_Led)
                                    {
                                        f_Led = false;
                                        _ = Interaction.MsgBox("Im GetTypedResultList() ist ein Zuweisungsfehler aufgetreten!!! Database: " +
                                            f_RowObj.FullDatabaseName +
                                            " Tabelle: " +
                                            f_RowObj.TabellenName +
                                            " Feld: " +
                                            f_Name +
                                            " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein!\r\n" +
                                            ex.Message,
                                            MsgBoxStyle.Information, "Nur in Entwicklung");
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Bei Tabellenänderungen (DBBase) werden einfach die
                        // Felder angelegt und der SQL erneut über die Routine aufgerufen
                        if (DBMode == DBACCESS)
                        {
                            // Nur bei IndexOutOfRange fehlt das Feld, sonst Fehler melden
                            if (!(ex is IndexOutOfRangeException))
                            {
                                // In Access mode, any error other than IndexOutOfRangeException
                                // ends the whole load: after the message, reader and connection
                                // are closed and null is returned, and rows already read are
                                // dropped.
                                _ = Interaction.MsgBox("BPDBEngine.GetTypedResultList: Fehler in Tabelle'" +
                                    f_RowObj.TabellenName +
                                    "' von Datenbank '" +
                                    parFullDatabaseName +
                                    "' Fehlermeldung: " +
                                    ex.ToString(),
                                    MsgBoxStyle.SystemModal, "ACCESS-Version");
                                f_Reader.Close();
                                f_Connection.Close();
                                return null;
                            }
                            try
                            {
                                // Reader and connection are closed before CreateField changes the
                                // table, and the retry starts over from the SELECT. Rows collected
                                // so far are discarded, because the restarted call builds a new
                                // list.
                                f_Reader.Close();
                                f_Connection.Close();

                                // Each restart adds one missing column, so a table lacking two
                                // declared fields is read three times: the first two runs each
                                // stop at a missing column, and the third completes.
                                CreateField(parFullDatabaseName, f_TableName, prop);
                                // As with the table repair, null is passed for both field lists on
                                // the retry.
                                return GetTypedResultList<parType>(parFullDatabaseName, parWhere, parOrderBy, null, null);
                            }
                            catch (Exception f_Ex)
                            {

                                // If CreateField or the restarted call throws, the exception and a
                                // summary are shown and null is returned.
                                Interaction.MsgBox(f_Ex.ToString(), MsgBoxStyle.OkOnly, null);
                                _ = Interaction.MsgBox("BPDBEngine.GetTypedResultList: Field '" +
                                    prop.Name +
                                    "' konnte in Table '" +
                                    f_RowObj.TabellenName +
                                    "' von Datenbank '" +
                                    f_RowObj.FullDatabaseName +
                                    "' nicht angelegt werden.",
                                    MsgBoxStyle.SystemModal, "GetObjectResultList");
                                return null;
                            }
                        }
                        else
                        {
                            // In server mode the error is only reported. The loop continues with
                            // the next field, and the row is still added with this property at its
                            // default. There is no f_Led guard here, so each failing field of each
                            // row shows its own message box.
                            _ = Interaction.MsgBox("Im Laden() ist ein Zuweisungsfehler aufgetreten!!! Database: " +
                                f_RowObj.FullDatabaseName +
                                " Tabelle: " +
                                f_RowObj.TabellenName +
                                " Feld: " +
                                prop.Name +
                                " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein! Oder das Feld fehlt in der Tabelle!\r\n" +
                                ex.Message,
                                MsgBoxStyle.Information, "BPDBEngine -> Laden -> Error");
                        }
                    }
                }
                
                // Rows are added in reader order, so parOrderBy alone determines the list order;
                // without it, the order is whatever the database returns.
                f_Liste.Add(f_RowObj);
            }

            // The success path closes the connection after the last row has been read.
            f_Connection.Close();
            
            return f_Liste;
        }

        /// <summary>
        /// Does the same loading as GetTypedResultList, but takes the type at run time, so callers
        /// holding only a Type can load rows; the entries must be cast back from SingleDBObj.
        /// parType must derive from SingleDBObj and have a public parameterless constructor,
        /// otherwise the casts after Activator.CreateInstance throw before any SQL is built.
        /// </summary>
        public static List<SingleDBObj> GetObjectResultList(string parFullDatabaseName, Type parType, string parWhere, string parOrderBy, Collection parCollOfExcludedFieldNames = null, Collection parCollOfTakeFieldNames = null)
        {
            
            // Es wird hier eine Liste mit den OBJEKTEN zurückgegeben
            // zu den Objekten gehören natürlich untergeordnet die Inhalte!
            //
            // [parCollOfExcludedFieldNames] Liste von DB-Feldern, die NICHT geladen werden sollen (für Massenobjekte) - CollOfExcludedFieldNames kommt in jedes geladene Objekt (Als Infos...)
            // [parCollOfTakeFieldNames] Liste von DB-Feldern, die geladen werden sollen (der Rest bleibt default) - CollOfTakeFieldNames kommt in jedes geladene Objekt (Als Infos...)
            // Beide Parameter dürfen KEINE Spalten mit Primary Key enthalten!
            
            List<SingleDBObj> f_Liste = new List<SingleDBObj>();
            // f_Collection feeds the SELECT field list; f_FieldPropColl is both the source of the
            // per-row loop and the column set passed to CreateTable.
            var f_Collection = getDBFieldPropsCol(parType);
            var f_FieldPropColl = f_Collection.Values;
            
            // Allgemeines Objekt
            SingleDBObj f_Obj = (SingleDBObj)Activator.CreateInstance(parType);
            // As in the typed variant, a separate instance supplies the table name, while f_Obj
            // carries the field lists into getStrOfSQLFieldList.
            var f_TableName = getTableName((SingleDBObj)Activator.CreateInstance(parType));
            
            // Excluded und includedFields im DBObj merken
            f_Obj.CollOfExcludedFieldNames = parCollOfExcludedFieldNames;
            f_Obj.CollOfTakeFieldNames = parCollOfTakeFieldNames;
            
            var f_SQLFields = getStrOfSQLFieldList(f_Obj, f_Collection);
            
            // Built as in the typed variant: the bracketed table name, then optional WHERE and
            // ORDER BY text appended verbatim.
            string f_SQL = "SELECT " + f_SQLFields.Trim() + " FROM [" + f_TableName + "] ";

            // A blank parWhere such as "  " trims to empty and is omitted. A value such as " ID =
            // 3 " is appended untrimmed, giving "WHERE  ID = 3  ".
            if (Strings.Trim(parWhere) != "")
            {
                f_SQL = f_SQL + "WHERE " + parWhere + " ";
            }

            if (Strings.Trim(parOrderBy) != "")
            {
                f_SQL = f_SQL + "ORDER BY " + parOrderBy;
            }
            
            int f_VID = 0;
            var f_Connection = getConnection(parFullDatabaseName, ref f_VID);
            // The rewrite must follow getConnection, since f_VID is only known after that call.
            f_SQL = (new clsMistAusWrapper() { VID = f_VID }).ModifySQLForServer(f_SQL);

            OleDbStandIn.OleDbCommand f_Command = new OleDbStandIn.OleDbCommand(f_SQL, f_Connection);
            OpenConnection(f_Connection);
            
            OleDbStandIn.OleDbDataReader f_Reader;
            // A failed ExecuteReader is not distinguished by cause here; the null reader is
            // interpreted below with the help of TableExist.
            try
            {
                f_Reader = f_Command.ExecuteReader();
            }
            catch (Exception)
            {
                f_Reader = null;
            }
            
            if (f_Reader is null)
            {
                // Kommt bei eigentlich genullten Klassen zum Anlegen von neuen Tabellen schon beim ersten GetTypedResultList()
                
                var innerObj = (SingleDBObj)Activator.CreateInstance(parType);
                // The repair in this branch matches GetTypedResultList: only Access mode creates a
                // missing table and restarts.
                if (DBMode == DBACCESS)
                {
                    // Hier muss nun die Tabelle (in Access) angelegt werden
                    // Wenn nullte Zeile in TypedResult genutzt, darf DB nicht gelocked sein!
                    
                    // Vorhandene Datenbank
                    // Prüfen, ob Tabelle in der Datenbank fehlt, dann Tabelle anlegen
                    if (!TableExist(parFullDatabaseName, innerObj.TabellenName))
                    {
                        
                        
                        try
                        {
                            f_Connection.Close();
                            
                            CreateTable(parFullDatabaseName, innerObj.TabellenName, f_FieldPropColl);
                            
                            // Recursing into GetObjectResultList keeps the result type, and the
                            // restart drops both field lists by passing null.
                            return GetObjectResultList(parFullDatabaseName, parType, parWhere, parOrderBy, null, null);
                            
                            // Hier fangen Nachher restliche Indexer ab!
                            // Wird in den getObject... und getTyped... Methoden abgefangen
                        }
                        catch (Exception f_Ex)
                        {

                            // If CreateTable, or anything thrown out of the restarted call, fails
                            // inside this try, both messages are shown and null is returned.
                            Interaction.MsgBox(f_Ex.ToString(), MsgBoxStyle.OkOnly, null);
                            _ = Interaction.MsgBox("BPDBEngine.GetObjectResultList: Table '" +
                                innerObj.TabellenName +
                                "' von Datenbank '" +
                                parFullDatabaseName +
                                "' konnte nicht angelegt werden.",
                                MsgBoxStyle.SystemModal, "ACCESS-Version");
                            return null;
                        }
                    }
                    else
                    {
                        // A failing query on an existing table is not repaired; the rewritten SQL
                        // is included in the message for diagnosis.
                        _ = Interaction.MsgBox("BPDBEngine.GetObjectResultList: Tabelle'" +
                            innerObj.TabellenName +
                            "' von Datenbank '" +
                            parFullDatabaseName +
                            "' SQL '" +
                            f_SQL +
                            "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!",
                            MsgBoxStyle.SystemModal, "ACCESS-Version");
                        return null;
                    }
                }
                else
                {
                    // Server databases get no automatic table creation, so any query failure ends
                    // here with null.
                    _ = Interaction.MsgBox("BPDBEngine.GetObjectResultList: Tabelle'" +
                        innerObj.TabellenName +
                        "' von Datenbank '" +
                        parFullDatabaseName +
                        "' SQL '" +
                        f_SQL +
                        "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!",
                        MsgBoxStyle.SystemModal, "SERVER-Version");
                    return null;
                }
            }
            
            string f_Name;

            object f_Value;

            byte[] f_BuffByte;
            // f_Led is per call: a recursion after a repair starts with a fresh flag, so the
            // development message can appear once more after each restart.
            bool f_Led = true;
            // Each Read advances one row; with no rows, the method returns an empty list.
            while (f_Reader.Read())
            {
                // Unlike the typed variant, the instance is known only as SingleDBObj at compile
                // time, but its properties are still found on its real type through
                // parType.GetProperty.
                var f_RowObj = (SingleDBObj)Activator.CreateInstance(parType);
                f_RowObj.FullDatabaseName = parFullDatabaseName;
                
                f_RowObj.CollOfExcludedFieldNames = parCollOfExcludedFieldNames;
                f_RowObj.CollOfTakeFieldNames = parCollOfTakeFieldNames;
                
                foreach (DBFieldProp prop in f_FieldPropColl)
                {
                    try
                    {
                        f_Name = prop.Name;
                        
                        // Nicht einzulesende Felder ausfiltern
                        if (parCollOfExcludedFieldNames != null)
                        {
                            // Schon gesetztes TakeFieldNames-Collection löschen
                            parCollOfTakeFieldNames = null;
                            
                            // Excluded names are matched by collection key on the uppercased
                            // property name. Clearing the take list first means an exclusion list
                            // overrides any take list from here on.
                            if (parCollOfExcludedFieldNames.Contains(f_Name.ToUpper()))
                            {
                                continue;
                            }
                        }

                        if (parCollOfTakeFieldNames != null)
                        {
                            // A take list restricts loading to its keys; skipped fields are never
                            // read from the reader.
                            if (!parCollOfTakeFieldNames.Contains(f_Name.ToUpper()))
                            {
                                continue;
                            }
                        }

                        // NULL-Felder ignorieren bei Zuweisung (passiert z.B. bei Textbremse)
                        // Somit wird meine Überprüfung par. hier nicht umgangen
                        if (!Information.IsDBNull(RuntimeHelpers.GetObjectValue(f_Reader[f_Name])))
                        {
                            // BLOB-Type von Feldern berücksichtigen, keine GIF-Wegkonvertierung notwendig!
                            
                            if (prop.IsBLOB)
                            {
                                // BLOB columns skip all conversions, and the raw byte array is
                                // assigned as is.
                                f_BuffByte = (byte[])f_Reader[f_Name];
                                parType.GetProperty(f_Name).SetValue(f_RowObj, f_BuffByte);
                            }
                            else
                            {
                                // The value is fetched again by column name after the DBNull test;
                                // the SMALLINT recovery in the catch below also uses it.
                                f_Value = RuntimeHelpers.GetObjectValue(f_Reader[f_Name]);
                                
                                try
                                {
                                    bool f_bConvLogicalDone = true;

                                    // [bit]-Type muss bei Serververbindung auf [bool!] convertiert werden, sonst knallts!!!
                                    if (DBMode == DBSERVER_MSSQL)
                                    {
                                        // The bit check applies only in DBSERVER_MSSQL mode; in
                                        // Access mode, boolean fields go through the plain
                                        // assignment.
                                        if (dotNetTypToDBTypeString(prop).ToUpper() == "bit".ToUpper())
                                        {
                                            // Example: a stored 1 sets true, and 0 sets false; any
                                            // non-zero number counts as true.
                                            if (Conversions.ToInteger(f_Value) != 0)
                                            {
                                                parType.GetProperty(f_Name).SetValue(f_RowObj, true);
                                            }
                                            else
                                            {
                                                parType.GetProperty(f_Name).SetValue(f_RowObj, false);
                                            }

                                            f_bConvLogicalDone = false;
                                        }
                                    }

                                    // If the bit path has already assigned the property, this is
                                    // skipped. Otherwise the value goes in unchanged, and a type
                                    // mismatch throws.
                                    if (f_bConvLogicalDone)
                                    {
                                        parType.GetProperty(f_Name).SetValue(f_RowObj, RuntimeHelpers.GetObjectValue(f_Value));
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // This is the same SMALLINT fallback as in the typed variant:
                                    // an int from the reader is narrowed with ToShort when the
                                    // field maps to SMALLINT, and every other mismatch leaves the
                                    // default.
                                    if (dotNetTypToDBTypeString(prop).ToUpper() == "SMALLINT".ToUpper() && f_Value.GetType().Equals(typeof(int)))
                                    {
                                        parType.GetProperty(f_Name).SetValue(f_RowObj, Conversions.ToShort(f_Value));
                                    }

                                    // The development hint appears at most once per call, and only
                                    // while FunktionenNET.bIstEntwicklungNET() returns true.
                                    if (FunktionenNET.bIstEntwicklungNET() & f_Led)
                                    {
                                        f_Led = false;
                                        _ = Interaction.MsgBox("Im GetObjektResultList() ist ein Zuweisungsfehler aufgetreten!!! Database: " +
                                            f_RowObj.FullDatabaseName +
                                            " Tabelle: " +
                                            f_RowObj.TabellenName +
                                            " Feld: " +
                                            f_Name +
                                            " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein!\r\n" +
                                            ex.Message,
                                            MsgBoxStyle.Information, "Nur in Entwicklung");
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Bei Tabellenänderungen (DBBase) werden einfach die
                        // Felder angelegt und der SQL erneut über die Routine aufgerufen
                        if (DBMode == DBACCESS)
                        {
                            // F3.04.25: Bei Field-Exceptions die Exception auf
                            // IndexOutOfRange prüfen, dann Felder hinzufügen
                            if (ex is IndexOutOfRangeException)
                            {
                                // This variant checks for IndexOutOfRangeException first and
                                // treats it as a column missing from the table. Reader and
                                // connection are closed, CreateField adds the column described by
                                // prop, and the method restarts with both field lists null.
                                try
                                {
                                    f_Reader.Close();
                                    f_Connection.Close();

                                    CreateField(parFullDatabaseName, f_TableName, prop);
                                    return GetObjectResultList(parFullDatabaseName, parType, parWhere, parOrderBy, null, null);
                                }
                                catch (Exception f_Ex)
                                {

                                    // If adding the column or the restart fails, the exception and
                                    // a summary are shown and null is returned.
                                    Interaction.MsgBox(f_Ex.ToString(), MsgBoxStyle.OkOnly, null);
                                    _ = Interaction.MsgBox("BPDBEngine.GetObjectResultList: Field '" +
                                        prop.Name +
                                        "' konnte in Table '" +
                                        f_RowObj.TabellenName +
                                        "' von Datenbank '" +
                                        f_RowObj.FullDatabaseName +
                                        "' nicht angelegt werden.",
                                        MsgBoxStyle.SystemModal, "GetObjectResultList");
                                    return null;
                                }
                            }
                            else
                            {
                                // Any other error in Access mode is reported with the full
                                // exception text and ends the load with null, dropping the rows
                                // read so far.
                                _ = Interaction.MsgBox("BPDBEngine.GetObjectResultList: Fehler in Tabelle'" +
                                    f_RowObj.TabellenName +
                                    "' von Datenbank '" +
                                    parFullDatabaseName +
                                    "' Fehlermeldung: " +
                                    ex.ToString(),
                                    MsgBoxStyle.SystemModal, "ACCESS-Version");
                                return null;
                            }
                        }
                        else
                        {
                            // Outside Access mode, a field error is only reported, and the row is
                            // kept with that property at its default. This message has no
                            // once-per-call guard.
                            _ = Interaction.MsgBox("Im Laden() ist ein Zuweisungsfehler aufgetreten!!! Database: " +
                                f_RowObj.FullDatabaseName +
                                " Tabelle: " +
                                f_RowObj.TabellenName +
                                " Feld: " +
                                prop.Name +
                                " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein! Oder das Feld fehlt in der Tabelle!\r\n" +
                                ex.Message,
                                MsgBoxStyle.Information, "BPDBEngine -> Laden -> Error");
                        }
                    }
                }
                
                // The row is added even if some of its fields failed in server mode.
                f_Liste.Add(f_RowObj);
            }

            // The connection is closed after all rows have been turned into objects.
            f_Connection.Close();
            
            return f_Liste;
        }

        /// <summary>
        /// Does the same loading as GetObjectResultList, but puts the rows into a
        /// Microsoft.VisualBasic.Collection, which is 1-based and indexed by position because no
        /// keys are given when adding. Returns null on the same failures, and an empty Collection
        /// when no row matches.
        /// </summary>
        public static Collection GetObjectResultColl(string parFullDatabaseName, Type parType, string parWhere, string parOrderBy, Collection parCollOfExcludedFieldNames = null, Collection parCollOfTakeFieldNames = null)
        {
            
            // Es wird hier wie gehabt eine Liste mit den OBJEKTEN zurückgegeben
            // zu den Objekten gehören natürlich untergeordnet die Inhalte!
            //
            // [parCollOfExcludedFieldNames] Liste von DB-Feldern, die NICHT geladen werden sollen (für Massenobjekte) - CollOfExcludedFieldNames kommt in jedes geladene Objekt (Als Infos...)
            // [parCollOfTakeFieldNames] Liste von DB-Feldern, die geladen werden sollen (der Rest bleibt default) - CollOfTakeFieldNames kommt in jedes geladene Objekt (Als Infos...)
            // Beide Parameter dürfen KEINE Spalten mit Primary Key enthalten!
            
            var f_Liste = new Collection(); // Liste
            // These are the field descriptions of parType; their Values decide which properties
            // each row tries to fill, in that collection's order.
            var f_Collection = getDBFieldPropsCol(parType);
            var f_FieldPropColl = f_Collection.Values;
            
            // Allgemeines Objekt
            var f_Obj = (SingleDBObj)Activator.CreateInstance(parType);
            // getTableName receives its own fresh instance, and f_Obj only carries the two field
            // lists.
            var f_TableName = getTableName((SingleDBObj)Activator.CreateInstance(parType));
            
            // Excluded und includedFields im DBObj merken
            f_Obj.CollOfExcludedFieldNames = parCollOfExcludedFieldNames;
            f_Obj.CollOfTakeFieldNames = parCollOfTakeFieldNames;
            
            // getStrOfSQLFieldList sees the lists through f_Obj, which is why they are assigned
            // just above it.
            var f_SQLFields = getStrOfSQLFieldList(f_Obj, f_Collection);

            // Example: if getStrOfSQLFieldList returns "ID, Nr" for table Artikel, parWhere is
            // empty and parOrderBy is "Nr", the result is "SELECT ID, Nr FROM [Artikel] ORDER BY
            // Nr".
            string f_SQL = "SELECT " + f_SQLFields.Trim() + " FROM [" + f_TableName + "] ";
            
            if (Strings.Trim(parWhere) != "")
            {
                f_SQL = f_SQL + "WHERE " + parWhere + " ";
            }

            if (Strings.Trim(parOrderBy) != "")
            {
                f_SQL = f_SQL + "ORDER BY " + parOrderBy;
            }
            
            int f_VID = 0;
            var f_Connection = getConnection(parFullDatabaseName, ref f_VID);
            // ModifySQLForServer receives the SQL after WHERE and ORDER BY have been appended, so
            // the caller's fragments pass through it too.
            f_SQL = (new clsMistAusWrapper() { VID = f_VID }).ModifySQLForServer(f_SQL);
            
            OleDbStandIn.OleDbCommand f_Command = new OleDbStandIn.OleDbCommand(f_SQL, f_Connection);
            // The connection is opened after the command is created; both share f_Connection.
            OpenConnection(f_Connection);

            OleDbStandIn.OleDbDataReader f_Reader;
            // An exception from ExecuteReader is replaced by a null reader, which is interpreted
            // below.
            try
            {
                f_Reader = f_Command.ExecuteReader();
            }
            catch (Exception)
            {
                f_Reader = null;
            }
            
            if (f_Reader is null)
            {
                // A fresh instance is created only to read TabellenName for TableExist and
                // CreateTable.
                var obj = (SingleDBObj)Activator.CreateInstance(parType);
                if (DBMode == DBACCESS)
                {
                    // Hier muss nun die Tabelle (in Access) angelegt werden
                    // Wenn nullte Zeile in TypedResult genutzt, darf DB nicht gelocked sein!
                    
                    // Vorhandene Datenbank
                    // Prüfen, ob Tabelle in der Datenbank fehlt, dann Tabelle anlegen
                    if (!TableExist(parFullDatabaseName, obj.TabellenName))
                    {
                        // The connection is closed first, then CreateTable builds the table from
                        // the field descriptions, then the method restarts. Any exception from the
                        // creation, or from the restarted call itself, lands in the catch below.
                        try
                        {
                            f_Connection.Close();

                            CreateTable(parFullDatabaseName, obj.TabellenName, f_FieldPropColl);
                            return GetObjectResultColl(parFullDatabaseName, parType, parWhere, parOrderBy, null, null);

                            // Hier fangen Nachher restliche Indexer ab!
                            // Wird in den getObject... und getTyped... Methoden abgefangen
                        }
                        catch (Exception f_Ex)
                        {

                            Interaction.MsgBox(f_Ex.ToString(), MsgBoxStyle.OkOnly, null);
                            _ = Interaction.MsgBox("BPDBEngine.GetObjectResultColl: Table '" +
                                obj.TabellenName +
                                "' von Datenbank '" +
                                parFullDatabaseName +
                                "' konnte nicht angelegt werden.",
                                MsgBoxStyle.SystemModal, "ACCESS-Version");
                            return null;
                        }
                    }
                    else
                    {
                        // A query failure on an existing table is only reported, with the
                        // rewritten SQL, and null is returned.
                        _ = Interaction.MsgBox("BPDBEngine.GetObjectResultColl: Tabelle'" +
                            obj.TabellenName +
                            "' von Datenbank '" +
                            parFullDatabaseName +
                            "' SQL '" +
                            f_SQL +
                            "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!",
                            MsgBoxStyle.SystemModal, "ACCESS-Version");
                        return null;
                    }
                }
                else
                {
                    // Server databases are not repaired; null is returned after the message.
                    _ = Interaction.MsgBox("BPDBEngine.GetObjectResultColl: Tabelle'" +
                        obj.TabellenName +
                        "' von Datenbank '" +
                        parFullDatabaseName +
                        "' SQL '" +
                        f_SQL +
                        "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!",
                        MsgBoxStyle.SystemModal, "SERVER-Version");
                    return null;
                }
            }
            
            string f_Name;

            object f_Value;

            byte[] f_BuffByte;
            
            // Für Debugzwecke
            bool f_Led = true;
            // If there are no rows, f_Liste stays an empty Collection.
            while (f_Reader.Read())
            {
                // One instance is created per row through the parameterless constructor, so fields
                // that are not set keep whatever defaults that constructor gives.
                var f_RowObj = (SingleDBObj)Activator.CreateInstance(parType);
                f_RowObj.FullDatabaseName = parFullDatabaseName;
                
                f_RowObj.CollOfExcludedFieldNames = parCollOfExcludedFieldNames;
                f_RowObj.CollOfTakeFieldNames = parCollOfTakeFieldNames;
                
                // Objekt zuweisen (aus der Datenbank auslesen)
                // Assigning Object(out of the Database)
                foreach (DBFieldProp prop in f_FieldPropColl)
                {
                    try
                    {
                        f_Name = prop.Name;
                        
                        // Nicht einzulesende Felder ausfiltern
                        if (parCollOfExcludedFieldNames != null)
                        {
                            // Schon gesetztes TakeFieldNames-Collection löschen
                            parCollOfTakeFieldNames = null;
                            
                            // Exclusion lookups use the uppercased field name as the collection
                            // key. The take list was cleared just before, so exclusions take
                            // priority.
                            if (parCollOfExcludedFieldNames.Contains(f_Name.ToUpper()))
                            {
                                continue;
                            }
                        }

                        if (parCollOfTakeFieldNames != null)
                        {
                            // Fields not listed as keys in the take list are neither read nor
                            // assigned.
                            if (!parCollOfTakeFieldNames.Contains(f_Name.ToUpper()))
                            {
                                continue;
                            }
                        }
                        
                        // NULL-Felder ignorieren bei Zuweisung (passiert z.B. bei Textbremse)
                        // Somit wird meine Überprüfung par. hier nicht umgangen
                        if (!Information.IsDBNull(RuntimeHelpers.GetObjectValue(f_Reader[f_Name])))
                        {
                            // BLOB-Type von Feldern berücksichtigen, keine GIF-Wegkonvertierung notwendig!
                            
                            if (prop.IsBLOB)
                            {
                                // A non-null BLOB is assigned as the raw byte array; a value that
                                // is not a byte[] makes this cast throw into the outer catch.
                                f_BuffByte = (byte[])f_Reader[f_Name];
                                parType.GetProperty(f_Name).SetValue(f_RowObj, f_BuffByte);
                            }
                            else
                            {
                                f_Value = RuntimeHelpers.GetObjectValue(f_Reader[f_Name]);
                                
                                try
                                {
                                    bool f_bConvLogicalDone = true;

                                    // [bit]-Type muss bei Serververbindung auf [bool!] convertiert werden, sonst knallts!!!
                                    if (DBMode == DBSERVER_MSSQL)
                                    {
                                        // In server mode, fields that dotNetTypToDBTypeString maps
                                        // to bit are converted, so the property receives true or
                                        // false rather than having the value assigned directly.
                                        if (dotNetTypToDBTypeString(prop).ToUpper() == "bit".ToUpper())
                                        {
                                            // Example: 0 gives false, while 1 or 255 give true.
                                            if (Conversions.ToInteger(f_Value) != 0)
                                            {
                                                parType.GetProperty(f_Name).SetValue(f_RowObj, true);
                                            }
                                            else
                                            {
                                                parType.GetProperty(f_Name).SetValue(f_RowObj, false);
                                            }

                                            f_bConvLogicalDone = false;
                                        }
                                    }

                                    // This is the plain assignment for every field that the bit
                                    // case did not handle.
                                    if (f_bConvLogicalDone)
                                    {
                                        parType.GetProperty(f_Name).SetValue(f_RowObj, RuntimeHelpers.GetObjectValue(f_Value));
                                    }
                                }
                                catch (Exception ex)
                                {

                                    // Only an int value for a SMALLINT field is retried here,
                                    // narrowed with Conversions.ToShort. That call throws for
                                    // values outside -32768 to 32767, which sends the error to the
                                    // outer catch.
                                    if (dotNetTypToDBTypeString(prop).ToUpper() == "SMALLINT".ToUpper() && f_Value.GetType().Equals(typeof(int)))
                                    {
                                        parType.GetProperty(f_Name).SetValue(f_RowObj, Conversions.ToShort(f_Value));
                                    }

                                    // Zum Aufspüren, von Fehlern in den Feldinhalten!!!
                                    if (FunktionenNET.bIstEntwicklungNET() & f_Led)
                                    {
                                        // Clearing the flag on the first hint keeps later failures
                                        // in the same call silent.
                                        f_Led = false;
                                        _ = Interaction.MsgBox("Im GetObjektResultColl() ist ein Zuweisungsfehler aufgetreten!!! Database: " +
                                            f_RowObj.FullDatabaseName +
                                            " Tabelle: " +
                                            f_RowObj.TabellenName +
                                            " Feld: " +
                                            f_Name +
                                            " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein!\r\n" +
                                            ex.Message,
                                            MsgBoxStyle.Information, "Nur in Entwicklung");
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {

                        // Bei Tabellenänderungen (DBBase) werden einfach die
                        // Felder angelegt und der SQL erneut über die Routine aufgerufen
                        if (DBMode == DBACCESS)
                        {
                            // Nur bei IndexOutOfRange fehlt das Feld, sonst Fehler melden
                            if (!(ex is IndexOutOfRangeException))
                            {
                                // Errors other than a missing column stop the load: the message is
                                // shown, reader and connection are closed, and null is returned.
                                _ = Interaction.MsgBox("BPDBEngine.GetObjectResultColl: Fehler in Tabelle'" +
                                    f_RowObj.TabellenName +
                                    "' von Datenbank '" +
                                    parFullDatabaseName +
                                    "' Fehlermeldung: " +
                                    ex.ToString(),
                                    MsgBoxStyle.SystemModal, "ACCESS-Version");
                                f_Reader.Close();
                                f_Connection.Close();
                                return null;
                            }
                            try
                            {
                                // A missing column is added with CreateField after reader and
                                // connection are closed. The method then reloads from the start
                                // with both field lists null, discarding the rows already
                                // collected.
                                f_Reader.Close();
                                f_Connection.Close();

                                CreateField(parFullDatabaseName, f_TableName, prop);
                                return GetObjectResultColl(parFullDatabaseName, parType, parWhere, parOrderBy, null, null);
                            }
                            catch (Exception f_Ex)
                            {

                                // If the column cannot be added, or the restart throws, both
                                // messages are shown and null is returned.
                                Interaction.MsgBox(f_Ex.ToString(), MsgBoxStyle.OkOnly, null);
                                _ = Interaction.MsgBox("BPDBEngine.GetObjectResultColl: Field '" +
                                    prop.Name +
                                    "' konnte in Table '" +
                                    f_RowObj.TabellenName +
                                    "' von Datenbank '" +
                                    f_RowObj.FullDatabaseName +
                                    "' nicht angelegt werden.",
                                    MsgBoxStyle.OkOnly, null);
                                return null;
                            }
                        }
                        else
                        {
                            // In server mode, a field error costs only that property, and loading
                            // continues with the next field and row.
                            _ = Interaction.MsgBox("Im Laden() ist ein Zuweisungsfehler aufgetreten!!! Database: " +
                                f_RowObj.FullDatabaseName +
                                " Tabelle: " +
                                f_RowObj.TabellenName +
                                " Feld: " +
                                prop.Name +
                                " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein! Oder das Feld fehlt in der Tabelle!\r\n" +
                                ex.Message,
                                MsgBoxStyle.Information, "BPDBEngine -> Laden -> Error");
                        }
                    }
                }
                
                // Entries are added without a key, so they are reached by 1-based position in
                // reader order.
                f_Liste.Add( f_RowObj);
            }

            // The connection is closed once every row has been read and added.
            f_Connection.Close();
            
            return f_Liste;
        }
    }
}
