/*
 * Inserts, deletes and updates whole collections of SingleDBObj records over OleDb, with the first
 * element standing for the entire batch: its table, database, field properties, key layout and
 * exclude/take lists are used for every element. Insert and the batch update open an adapter on a
 * SELECT of that table and fill a DataTable. They copy each object's property values into rows via
 * getDBFieldPropsCol and fillValuesOfDBFieldPropsCol, then let the command builder's generated
 * commands write the rows back. Delete and the batch update build one WHERE condition covering all
 * objects: an IN list for a single key column, or OR-joined AND groups for compound keys. Problems
 * are reported through message boxes and negative return codes. UpdateSingleDBObjColl instead
 * calls Speichern on each object in turn.
 */
using System;
using System.Collections;
using System.Data;
using OleDbStandIn;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        // Methode: InsertSingleDBObjColl
        // Beschreibung: Fügt ein komplettes Array von SingleDBObj der zugehörigen View in die Datenbank ein
        public static int InsertSingleDBObjColl(Microsoft.VisualBasic.Collection parSingleDBObjColl, bool parDoNotReadAutoIncWert)
        {
            // Returns -1 for a null collection and -2 for an empty one; every later path,
            // including failures that are only shown in a message box, returns 0.
            if (parSingleDBObjColl == null)
            {
                return -1;
            }

            if (parSingleDBObjColl.Count == 0)
            {
                return -2;
            }

            // Microsoft.VisualBasic.Collection is one-based, so index 1 is the first element; its
            // settings are used for all objects, and other elements' own table names or field
            // lists are not consulted.
            SingleDBObj firstObj = (SingleDBObj)parSingleDBObjColl[1];
            Hashtable col = getDBFieldPropsCol(firstObj);
            ICollection coll = col.Values;
            string fieldList = getStrOfSQLFieldList(firstObj, col);
            // WHERE 0 = 1 matches no rows, so Fill loads only the column schema. The command
            // builder derives its INSERT from this SELECT, and the empty table then receives one
            // new row per object.
            string sql = "SELECT " + fieldList.Trim() + " FROM [" + firstObj.TabellenName + "] WHERE 0 = 1";
            // bFieldListGiven is true only when an explicit field list was built; with "*" the exclude
            // and take lists are not applied.
            bool bFieldListGiven = fieldList.Trim() != "*";
            // getConnection sets VID through ref; it feeds the server rewrite of the SQL and, on
            // MSSQL, the value written into any VID column.
            int VID = 0;

            OleDbConnection connection = getConnection(firstObj.FullDatabaseName, ref VID);
            // The SQL is rewritten before the command is built because the adapter and the command
            // builder are bound to this final text.
            sql = new clsMistAusWrapper { VID = VID }.ModifySQLForServer(sql);
            OleDbCommand command = new OleDbCommand(sql, connection);
            DataSet dataSet = new DataSet();
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(command);
            OleDbCommandBuilder oleDbCommandBuilder = new OleDbCommandBuilder(dataAdapter);
            // Bracket quoting makes the generated INSERT quote column names the same way the table
            // name is quoted in the SELECT.
            oleDbCommandBuilder.QuotePrefix = "[";
            oleDbCommandBuilder.QuoteSuffix = "]";
            // The connection stays open through the Update and the read-back of auto-increment
            // values, and is closed at the end only if it is still open.
            OpenConnection(connection);

            try
            {
                dataAdapter.Fill(dataSet);
            }
            catch (Exception e)
            {
                // Only in Access mode does a failed Fill trigger a check for the table; in server
                // mode the error is only shown.
                if (DBMode == DBACCESS)
                {
                    // Prüfen, ob Tabelle existiert
                    if (!TableExist(firstObj.FullDatabaseName, firstObj.TabellenName))
                    {
                        try
                        {
                            connection.Close();
                            // The table is created from the first object's field properties, then
                            // the whole insert is repeated recursively; this frame returns 0
                            // whatever that call does.
                            CreateTable(firstObj.FullDatabaseName, firstObj.TabellenName, coll);
                            InsertSingleDBObjColl(parSingleDBObjColl, parDoNotReadAutoIncWert);
                            return 0;
                        }
                        catch (Exception exception)
                        {
                            Microsoft.VisualBasic.Interaction.MsgBox(exception.ToString(), MsgBoxStyle.OkOnly, null);
                            Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.InsertSingleDBObjColl: Table '" + firstObj.TabellenName + "' von Datenbank '" + firstObj.FullDatabaseName + "' konnte nicht angelegt werden.", MsgBoxStyle.SystemModal, "ACCESS-Version");
                        }
                    }

                    // Reached when the table exists or could not be created; nothing is inserted
                    // and the method returns 0.
                    Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.InsertSingleDBObjColl: Tabelle'" + firstObj.TabellenName + "' von Datenbank '" + firstObj.FullDatabaseName + "' SQL '" + sql + "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!", MsgBoxStyle.SystemModal, "ACCESS-Version");
                }
                else
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.InsertSingleDBObjColl: Tabelle'" + firstObj.TabellenName + "' von Datenbank '" + firstObj.FullDatabaseName + "' SQL '" + sql + "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!", MsgBoxStyle.SystemModal, "SERVER-Version");
                }
                return 0;
            }

            DataTable dataTable = dataSet.Tables[0];
            Type type = firstObj.GetType();
            string sFieldName = "";
            string sAutoIncFieldName = "";
            // bFirst makes the property table be built only once, from the first object; its
            // DBFieldProp entries are refilled with each object's values before use.
            bool bFirst = true;
            Hashtable dbProps = null;

            try
            {
                // foreach casts each element to SingleDBObj, so an element of another type throws
                // InvalidCastException out of the method.
                foreach (SingleDBObj parSingleDBObj in parSingleDBObjColl)
                {
                    if (bFirst)
                    {
                        dbProps = getDBFieldPropsCol(parSingleDBObj);
                        bFirst = false;
                    }
                    // Overwrites the shared DBFieldProp entries with this object's values, so the
                    // inner loop always reads the current object's data.
                    fillValuesOfDBFieldPropsCol(dbProps, parSingleDBObj);
                    ICollection dbValues = dbProps.Values;
                    DataRow row = dataTable.NewRow();

                    // An exception here ends the column loop for this object without a message,
                    // but the partly filled row is still added below.
                    try
                    {
                        foreach (DBFieldProp dbProp in dbValues)
                        {
                            // sFieldName holds the current column name and is reused in the error
                            // message for a failed assignment.
                            sFieldName = dbProp.Name;
                            if (bFieldListGiven)
                            {
                                // A present exclude list takes precedence and the take list is
                                // then ignored; lookups use the upper-cased column name. For
                                // example, an exclude list holding "BEMERKUNG" skips a property
                                // named Bemerkung.
                                if (firstObj.CollOfExcludedFieldNames != null)
                                {
                                    if (!firstObj.CollOfExcludedFieldNames.Contains(sFieldName.ToUpper()))
                                    {
                                        // fährt fort
                                    }
                                    else
                                    {
                                        continue;
                                    }
                                }
                                else if (firstObj.CollOfTakeFieldNames != null && !firstObj.CollOfTakeFieldNames.Contains(sFieldName.ToUpper()))
                                {
                                    continue;
                                }
                            }

                            object value = dbProp.Value;
                            byte[] valueBLOB = dbProp.ValueBLOB;
                            // Auto-increment columns are never written; their name is remembered
                            // in sAutoIncFieldName so the generated keys can be read back after the update.
                            if (!dbProp.IsAutoIncrement)
                            {
                                // BLOB columns receive the byte array and never go through the
                                // type conversions below.
                                if (dbProp.IsBLOB)
                                {
                                    row[sFieldName] = valueBLOB;
                                }
                                else
                                {
                                    try
                                    {
                                        bool bNormal = true;
                                        // On MSSQL, VID columns, DateTime values and booleans are
                                        // handled specially; bNormal stays true for all other
                                        // values, which fall through to the general assignment.
                                        if (DBMode == DBSERVER_MSSQL)
                                        {
                                            // Any column named VID, compared case-insensitively,
                                            // receives the connection's VID rather than the
                                            // object's own value.
                                            if (sFieldName.ToUpper() == "VID".ToUpper())
                                            {
                                                row[sFieldName] = VID;
                                                bNormal = false;
                                            }
                                            else if (value != null && value.GetType().Equals(typeof(DateTime)))
                                            {
                                                // A DateTime in year 1, such as default(DateTime),
                                                // is not assigned, so the column stays DBNull in the
                                                // new row. The exception is AKTUALISIERUNG, which
                                                // gets the current time.
                                                if (((DateTime)value).Year == 1)
                                                {
                                                    if (sFieldName.ToUpper() == "AKTUALISIERUNG".ToUpper())
                                                    {
                                                        DateTime now = DateTime.Now;
                                                        row[sFieldName] = now;
                                                        // The current time is also written back to the
                                                        // object; GetProperty needs a property with exactly
                                                        // the column's name, and a failed lookup lands in
                                                        // the catch below.
                                                        type.GetProperty(sFieldName).SetValue(parSingleDBObj, now, null);
                                                    }
                                                    bNormal = false;
                                                }
                                            }
                                            else if (value != null && value.GetType().Equals(typeof(bool)))
                                            {
                                                // On MSSQL, true is stored as -1 and false as 0.
                                                if ((bool)value)
                                                {
                                                    row[sFieldName] = -1;
                                                }
                                                else
                                                {
                                                    row[sFieldName] = 0;
                                                }
                                                bNormal = false;
                                            }
                                        }

                                        // Any DateTime-valued AKTUALISIERUNG column reaching this
                                        // branch gets the current time, also written back to the
                                        // object; this includes an MSSQL date outside year 1.
                                        // Every other column gets the value unchanged.
                                        if (bNormal)
                                        {
                                            bool bAktualisierungGesetzt = false;
                                            if (sFieldName.ToUpper() == "AKTUALISIERUNG".ToUpper() && value != null && value.GetType().Equals(typeof(DateTime)))
                                            {
                                                DateTime now2 = DateTime.Now;
                                                row[sFieldName] = now2;
                                                type.GetProperty(sFieldName).SetValue(parSingleDBObj, now2, null);
                                                bAktualisierungGesetzt = true;
                                            }

                                            if (!bAktualisierungGesetzt)
                                            {
                                                row[sFieldName] = value;
                                            }
                                        }
                                    }
                                    catch (Exception e2)
                                    {
                                        // An assignment failure, for example a property with no
                                        // matching column, is shown only when bIstEntwicklungNET
                                        // returns true; otherwise that column is skipped silently
                                        // and the loop continues.
                                        if (FunktionenNET.bIstEntwicklungNET())
                                        {
                                            Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.InsertSingleDBObjColl -> Feld: '" + sFieldName + "' nicht in Tabelle: '" + parSingleDBObj.TabellenName + "' von Datenbank: '" + parSingleDBObj.FullDatabaseName + "' vorhanden oder Zuweisung von Wert: " + Microsoft.VisualBasic.Interaction.IIf(value == null, "Nothing", value) + " hat Exception ausgelöst!", MsgBoxStyle.OkOnly, null);
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // If several auto-increment columns exist, the last one seen is
                                // the one read back.
                                sAutoIncFieldName = sFieldName;
                            }
                        }
                    }
                    catch (Exception e3)
                    {
                    }

                    // Rows added with NewRow/Add are in state Added, so Update issues one INSERT
                    // per row.
                    dataTable.Rows.Add(row);
                }
            }
            finally
            {
            }

            // Daten in der DB speichern
            try
            {
                // Only DataException is caught and shown here; the finally block below runs in
                // either case.
                dataAdapter.Update(dataTable);
            }
            catch (DataException ex)
            {
                Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.InsertSingleDBObjColl: Fehler beim Update der SingleDBObjColl \r\n" + ex.Message, MsgBoxStyle.OkOnly, null);
            }
            finally
            {
                // The non-short-circuit & evaluates both operands. Read-back happens only when an
                // auto-increment column was seen and the caller did not ask to skip it.
                if ((sAutoIncFieldName != "" & !parDoNotReadAutoIncWert))
                {
                    try
                    {
                        foreach (SingleDBObj parSingleDBObj2 in parSingleDBObjColl)
                        {
                            Hashtable moreDbProps = getDBFieldPropsCol(parSingleDBObj2);
                            _ = moreDbProps.Values;
                            // getSQLSelectForOneRecord builds a SELECT that locates this object's
                            // stored record. When the result contains FalseWHEREClause, no usable
                            // condition exists and read-back stops for all remaining objects.
                            sql = getSQLSelectForOneRecord(parSingleDBObj2, moreDbProps);
                            if (sql.Contains(FalseWHEREClause))
                            {
                                Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.InsertSingleDBObjColl: Kann Autoincrementwert nicht bestimmen da kein Secondary Key in den SingleDBObjects", MsgBoxStyle.OkOnly, null);
                                break;
                            }
                            else
                            {
                                command = new OleDbCommand(sql, connection);
                                // Each query reuses the open connection; the first returned row's
                                // auto-increment value is copied into the object's property of the
                                // same name.
                                OleDbDataReader dataReader = command.ExecuteReader();
                                if (dataReader.Read())
                                {
                                    type.GetProperty(sAutoIncFieldName).SetValue(parSingleDBObj2, dataReader[sAutoIncFieldName], null);
                                }
                            }
                        }
                    }
                    finally
                    {
                    }
                }
            }

            if (connection.State == ConnectionState.Open)
            {
                connection.Close();
            }

            return 0;
        }

        // Methode: DeleteSingleDBObjColl
        // Beschreibung: Löscht ein komplettes Array von SingleDBObj der zugehörigen View in der Datenbank
        public static int DeleteSingleDBObjColl(Microsoft.VisualBasic.Collection parSingleDBObjColl, bool parPrimaryKeyIsFilledStrict, bool parDeleteFromCollection)
        {
            int result = 0;
            // Return codes: -1 null, -2 empty, -4 no key fields, -3 when the deleted count differs
            // from the collection size, otherwise the number of deleted rows.
            if (parSingleDBObjColl == null)
            {
                result = -1;
                return result;
            }

            if (parSingleDBObjColl.Count == 0)
            {
                result = -2;
                return result;
            }

            SingleDBObj firstObj = (SingleDBObj)parSingleDBObjColl[1];
            Type type = firstObj.GetType();
            Hashtable col = getDBFieldPropsCol(firstObj);
            _ = col.Values;
            string sqlWhere = "";
            Microsoft.VisualBasic.Collection collOfPrimeryKeyDBFieldProps = getCollOfPrimeryKeyDBFieldProps(col);
            // When parPrimaryKeyIsFilledStrict is false, the secondary key fields replace the
            // primary key fields for matching.
            if (!parPrimaryKeyIsFilledStrict)
            {
                collOfPrimeryKeyDBFieldProps = getCollOfSecondaryKeyDBFieldProps(col);
            }
            if (collOfPrimeryKeyDBFieldProps == null)
            {
                result = -4;
                return result;
            }
            if (collOfPrimeryKeyDBFieldProps.Count <= 0)
            {
                result = -4;
                return result;
            }

            // With a single key column, all key values form one IN list. For example, objects with
            // keys 5, 7 and 9 give " ID IN (5,7,9) " when the key is named ID.
            if (collOfPrimeryKeyDBFieldProps.Count == 1)
            {
                try
                {
                    foreach (SingleDBObj singleDBObj in parSingleDBObjColl)
                    {
                        try
                        {
                            foreach (DBFieldProp keyProp in collOfPrimeryKeyDBFieldProps)
                            {
                                // The key is read from the object by reflection; a null key value
                                // makes ToString throw, and nothing here catches that, so the
                                // exception reaches the caller.
                                keyProp.Value = type.GetProperty(keyProp.Name).GetValue(singleDBObj, null);
                                string sValue = "";
                                // mitHochkomma decides whether the value needs quoting; if it
                                // does, the string goes through QuoteForSql first.
                                if (mitHochkomma(keyProp.Value))
                                {
                                    sValue = QuoteForSql(keyProp.Value.ToString());
                                }
                                else
                                {
                                    sValue = keyProp.Value.ToString();
                                }
                                sqlWhere = sqlWhere + sValue + ",";
                            }
                        }
                        finally
                        {
                        }
                    }
                }
                finally
                {
                }

                if (sqlWhere.EndsWith(","))
                {
                    // Drops the trailing comma left by the loop.
                    sqlWhere = sqlWhere.Substring(0, sqlWhere.Length - 1);
                }
                // Index 1 is the only key field, since the one-based collection holds exactly one
                // entry in this branch.
                sqlWhere = " " + ((DBFieldProp)collOfPrimeryKeyDBFieldProps[1]).Name + " IN (" + sqlWhere + ") ";
            }
            else
            {
                // With compound keys, each object yields a parenthesised AND group and the groups
                // are joined with OR. For example, keys (A=1, B=2) and (A=3, B=4) give "(A = 1 AND
                // B = 2) OR (A = 3 AND B = 4)".
                try
                {
                    foreach (SingleDBObj singleDBObj in parSingleDBObjColl)
                    {
                        string sKeyCondition = "";
                        try
                        {
                            foreach (DBFieldProp keyProp in collOfPrimeryKeyDBFieldProps)
                            {
                                keyProp.Value = type.GetProperty(keyProp.Name).GetValue(singleDBObj, null);
                                string sValue = "";
                                if (mitHochkomma(keyProp.Value))
                                {
                                    sValue = QuoteForSql(keyProp.Value.ToString());
                                }
                                else
                                {
                                    sValue = keyProp.Value.ToString();
                                }
                                sKeyCondition = sKeyCondition + keyProp.Name + " = " + sValue + " AND ";
                            }
                        }
                        finally
                        {
                        }

                        if (sKeyCondition.EndsWith(" AND "))
                        {
                            // Removes the trailing " AND " so each group ends with its last
                            // condition.
                            sKeyCondition = sKeyCondition.Substring(0, sKeyCondition.Length - " AND ".Length);
                        }
                        sqlWhere = sqlWhere + "(" + sKeyCondition + ") OR ";
                    }
                }
                finally
                {
                }

                if (sqlWhere.EndsWith(" OR "))
                {
                    // Removes the trailing " OR " after the last group.
                    sqlWhere = sqlWhere.Substring(0, sqlWhere.Length - " OR ".Length);
                }
            }

            string SQL = "DELETE FROM [" + firstObj.TabellenName + "] WHERE " + sqlWhere;
            OleDbConnection connection = null;
            try
            {
                int VID = 0;
                connection = getConnection(firstObj.FullDatabaseName, ref VID);
                SQL = new clsMistAusWrapper { VID = VID }.ModifySQLForServerNONSelect(SQL, "");
                OleDbCommand command = new OleDbCommand(SQL, connection);
                OpenConnection(connection);
                // ExecuteNonQuery returns the number of rows the DELETE affected.
                result = command.ExecuteNonQuery();
            }
            catch (Exception exception)
            {
                // SQL errors are shown only in development mode; result stays 0 and then becomes
                // -3 in the finally block, since the collection is not empty here.
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine->DeleteSingleDBObjColl-Fehler vermutlich im SQL: '" + SQL + "'\r\n" + exception.Message, MsgBoxStyle.Critical, null);
                }
            }
            finally
            {
                if (connection != null)
                {
                    connection.Close();
                }

                // Any mismatch, including more rows deleted than objects given, turns the result
                // into -3; rows already deleted stay deleted.
                if (result != parSingleDBObjColl.Count)
                {
                    if (FunktionenNET.bIstEntwicklungNET())
                    {
                        Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine->DeleteSingleDBObjColl-Warning: parSingleDBObjColl.Count=" + parSingleDBObjColl.Count + " aber Deleted Records on DB=" + result, MsgBoxStyle.Critical | MsgBoxStyle.Question | MsgBoxStyle.SystemModal, "bIstEntwicklung");
                    }
                    result = -3;
                }
            }

            // The collection is cleared only when the deleted count equals its size, which, given
            // the -3 rule above, means the delete returned a full count.
            if (parDeleteFromCollection && result == parSingleDBObjColl.Count)
            {
                parSingleDBObjColl.Clear();
            }

            return result;
        }

        // Methode: UpdateSingleDBObjColl
        // Beschreibung: Updatet jedes Objekt der Collection
        public static int UpdateSingleDBObjColl(Microsoft.VisualBasic.Collection parSingleDBObjColl)
        {
            int result = 0;
            // Counts one per Speichern call without inspecting its outcome; a null collection
            // makes foreach throw.
            foreach (SingleDBObj parSingleDBObj in parSingleDBObjColl)
            {
                parSingleDBObj.Speichern();
                result++;
            }
            return result;
        }

        // Methode: UpdateSingleDBObjCollObsolete
        // Beschreibung: Updatet die Datensätze aller Objekte der Collection in einem Durchgang
        public static int UpdateSingleDBObjCollObsolete(Microsoft.VisualBasic.Collection parSingleDBObjColl, bool parPrimaryKeyIsFilledStrict)
        {
            // Same return codes as the delete method: -1 null, -2 empty, -4 no key fields, -3 when
            // not every fetched row found its object.
            if (parSingleDBObjColl == null)
            {
                return -1;
            }

            if (parSingleDBObjColl.Count == 0)
            {
                return -2;
            }

            SingleDBObj firstObj = (SingleDBObj)parSingleDBObjColl[1];
            Type type = firstObj.GetType();
            Hashtable dbProps = getDBFieldPropsCol(firstObj);
            // otherProps is used only to create a missing Access table.
            ICollection otherProps = dbProps.Values;
            string sqlWhere = "";
            Microsoft.VisualBasic.Collection collOfPrimeryKeyDBFieldProps = getCollOfPrimeryKeyDBFieldProps(dbProps);
            if (!parPrimaryKeyIsFilledStrict)
            {
                collOfPrimeryKeyDBFieldProps = getCollOfSecondaryKeyDBFieldProps(dbProps);
            }
            if (collOfPrimeryKeyDBFieldProps == null)
            {
                return -4;
            }
            if (collOfPrimeryKeyDBFieldProps.Count <= 0)
            {
                return -4;
            }

            int result = 0;
            // Builds the same IN list or OR-joined AND groups as the delete method, here used to
            // select the rows to rewrite.
            if (collOfPrimeryKeyDBFieldProps.Count == 1)
            {
                try
                {
                    foreach (SingleDBObj singleDBObj in parSingleDBObjColl)
                    {
                        try
                        {
                            foreach (DBFieldProp keyProp in collOfPrimeryKeyDBFieldProps)
                            {
                                keyProp.Value = type.GetProperty(keyProp.Name).GetValue(singleDBObj, null);
                                string sValue = "";
                                if (mitHochkomma(keyProp.Value))
                                {
                                    sValue = QuoteForSql(keyProp.Value.ToString());
                                }
                                else
                                {
                                    sValue = keyProp.Value.ToString();
                                }
                                sqlWhere = sqlWhere + sValue + ",";
                            }
                        }
                        finally
                        {
                        }
                    }
                }
                finally
                {
                }

                if (sqlWhere.EndsWith(","))
                {
                    sqlWhere = sqlWhere.Substring(0, sqlWhere.Length - 1);
                }

                sqlWhere = " " + ((DBFieldProp)collOfPrimeryKeyDBFieldProps[1]).Name + " IN (" + sqlWhere + ") ";
            }
            else
            {
                try
                {
                    foreach (SingleDBObj singleDBObj in parSingleDBObjColl)
                    {
                        string sKeyCondition = "";
                        try
                        {
                            foreach (DBFieldProp keyProp in collOfPrimeryKeyDBFieldProps)
                            {
                                keyProp.Value = type.GetProperty(keyProp.Name).GetValue(singleDBObj, null);
                                string sValue = "";
                                if (mitHochkomma(keyProp.Value))
                                {
                                    sValue = QuoteForSql(keyProp.Value.ToString());
                                }
                                else
                                {
                                    sValue = keyProp.Value.ToString();
                                }
                                sKeyCondition = sKeyCondition + keyProp.Name + " = " + sValue + " AND ";
                            }
                        }
                        finally
                        {
                        }
                        if (sKeyCondition.EndsWith(" AND "))
                        {
                            sKeyCondition = sKeyCondition.Substring(0, sKeyCondition.Length - " AND ".Length);
                        }
                        sqlWhere = sqlWhere + "(" + sKeyCondition + ") OR ";
                    }
                }
                finally
                {
                }

                if (sqlWhere.EndsWith(" OR "))
                {
                    sqlWhere = sqlWhere.Substring(0, sqlWhere.Length - " OR ".Length);
                }
            }

            // Takes the single-record SELECT for the first object, cuts it at its first " WHERE "
            // and appends the batch condition. For example, "SELECT ... FROM [T] WHERE ID = 5"
            // becomes "SELECT ... FROM [T] WHERE ID IN (5,7,9)". If " WHERE " is absent, IndexOf
            // gives -1 and Substring throws.
            string sql = getSQLSelectForOneRecord(firstObj, dbProps);
            int posWhere = sql.ToUpper().IndexOf(" WHERE ");
            sql = sql.Substring(0, posWhere);
            sql = sql + " WHERE " + sqlWhere;
            int VID = 0;
            OleDbConnection connection = getConnection(firstObj.FullDatabaseName, ref VID);
            sql = new clsMistAusWrapper { VID = VID }.ModifySQLForServer(sql);
            OleDbCommand command = new OleDbCommand(sql, connection);
            DataSet dataSet = new DataSet();
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(command);
            OleDbCommandBuilder oleDbCommandBuilder = new OleDbCommandBuilder(dataAdapter);
            oleDbCommandBuilder.QuotePrefix = "[";
            oleDbCommandBuilder.QuoteSuffix = "]";
            OpenConnection(connection);

            try
            {
                dataAdapter.Fill(dataSet);
            }
            catch (Exception exception)
            {
                if (DBMode == DBACCESS)
                {
                    // A missing Access table is created and the method returns 0 without updating
                    // anything; unlike the insert, nothing is retried.
                    if (!TableExist(firstObj.FullDatabaseName, firstObj.TabellenName))
                    {
                        try
                        {
                            connection.Close();
                            CreateTable(firstObj.FullDatabaseName, firstObj.TabellenName, otherProps);
                            return 0;
                        }
                        catch (Exception exception2)
                        {
                            Microsoft.VisualBasic.Interaction.MsgBox(exception2.ToString(), MsgBoxStyle.OkOnly, null);
                            Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.UpdateSingleDBObjColl: Table '" + firstObj.TabellenName + "' von Datenbank '" + firstObj.FullDatabaseName + "' konnte nicht angelegt werden.", MsgBoxStyle.SystemModal, "ACCESS-Version");
                        }
                    }

                    Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.UpdateSingleDBObjColl: Tabelle'" + firstObj.TabellenName + "' von Datenbank '" + firstObj.FullDatabaseName + "' SQL '" + sql + "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!", MsgBoxStyle.SystemModal, "ACCESS-Version");
                }
                else
                {
                    Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.UpdateSingleDBObjColl: Tabelle'" + firstObj.TabellenName + "' von Datenbank '" + firstObj.FullDatabaseName + "' SQL '" + sql + "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!", MsgBoxStyle.SystemModal, "SERVER-Version");
                }
                return 0;
            }

            DataTable dataTable = dataSet.Tables[0];
            string sFieldName = "";
            bool bFirst = true;
            Hashtable dbProps2 = null;

            try
            {
                // For each fetched row, a linear search over the collection finds the first object
                // whose key values match, so the work grows with rows times objects.
                foreach (DataRow row in dataTable.Rows)
                {
                    if (bFirst)
                    {
                        // The property table is built once from the first object and refilled for
                        // each candidate object.
                        dbProps2 = getDBFieldPropsCol(firstObj);
                        bFirst = false;
                    }
                    SingleDBObj singleDBObj = null;
                    bool bKeysMatch = true;
                    try
                    {
                        foreach (SingleDBObj parSingleDBObj in parSingleDBObjColl)
                        {
                            // Refilling per candidate makes the key values compared below belong
                            // to that object.
                            fillValuesOfDBFieldPropsCol(dbProps2, parSingleDBObj);
                            bKeysMatch = true;
                            try
                            {
                                foreach (DBFieldProp keyProp in collOfPrimeryKeyDBFieldProps)
                                {
                                    string name = keyProp.Name;
                                    object keyValue = null;
                                    try
                                    {
                                        foreach (DBFieldProp fieldProp in dbProps2.Values)
                                        {
                                            if (fieldProp.Name == name)
                                            {
                                                keyValue = fieldProp.Value;
                                                break;
                                            }
                                        }
                                    }
                                    finally
                                    {
                                    }

                                    // Keys are compared as strings, so 5 and "5" match and a
                                    // DBNull column compares as an empty string. A key field
                                    // missing from dbProps2 leaves keyValue null, and ToString
                                    // then throws.
                                    if (row[name].ToString() != keyValue.ToString())
                                    {
                                        bKeysMatch = false;
                                        break;
                                    }
                                }
                            }
                            finally
                            {
                            }

                            if (bKeysMatch)
                            {
                                singleDBObj = parSingleDBObj;
                                break;
                            }
                        }
                    }
                    finally
                    {
                    }

                    // result counts matched rows, not objects; a fetched row with no matching
                    // object is left unchanged.
                    if (singleDBObj != null)
                    {
                        result++;

                        // Refilling ensures dbProps2 holds the matched object's values before they
                        // are copied into the row.
                        fillValuesOfDBFieldPropsCol(dbProps2, singleDBObj);
                        ICollection dbValues = dbProps2.Values;
                        // Unlike the insert, an exclude list is used here only when it is
                        // non-empty, and a take list is consulted only when no non-empty exclude
                        // list exists.
                        bool bUseCollOfExcludedFieldNames = (object)firstObj.CollOfExcludedFieldNames != null;
                        if (bUseCollOfExcludedFieldNames)
                        {
                            bUseCollOfExcludedFieldNames = firstObj.CollOfExcludedFieldNames.Count > 0;
                        }
                        bool bUseCollOfTakeFieldNames = false;
                        if (!bUseCollOfExcludedFieldNames)
                        {
                            bUseCollOfTakeFieldNames = (object)firstObj.CollOfTakeFieldNames != null;
                            if (bUseCollOfTakeFieldNames)
                            {
                                bUseCollOfTakeFieldNames = firstObj.CollOfTakeFieldNames.Count > 0;
                            }
                        }

                        try
                        {
                            foreach (DBFieldProp fieldProp in dbValues)
                            {
                                try
                                {
                                    sFieldName = fieldProp.Name;
                                    if (bUseCollOfExcludedFieldNames && firstObj.CollOfExcludedFieldNames.Contains(sFieldName.ToUpper()))
                                    {
                                        continue;
                                    }
                                    if (bUseCollOfTakeFieldNames && !firstObj.CollOfTakeFieldNames.Contains(sFieldName.ToUpper()))
                                    {
                                        continue;
                                    }
                                    object value = fieldProp.Value;
                                    byte[] valueBLOB = fieldProp.ValueBLOB;
                                    // Auto-increment columns are skipped; key columns are written
                                    // with the same values they already hold.
                                    if (!fieldProp.IsAutoIncrement)
                                    {
                                        if (fieldProp.IsBLOB)
                                        {
                                            row[sFieldName] = valueBLOB;
                                        }
                                        else
                                        {
                                            row[sFieldName] = value;
                                        }
                                    }
                                }
                                catch (Exception exception3)
                                {
                                    // The first failing column ends the field loop for this row;
                                    // columns assigned before it keep their new values.
                                    break;
                                }
                            }
                        }
                        finally
                        {
                        }
                    }
                }
            }
            finally
            {
            }

            try
            {
                // Update sends one UPDATE for each row whose values changed.
                dataAdapter.Update(dataTable);
            }
            catch (DataException ex)
            {
                Microsoft.VisualBasic.Interaction.MsgBox("BPDBEngine.UpdateSingleDBObjColl: Fehler beim Update der SingleDBObjColl \r\n" + ex.Message, MsgBoxStyle.OkOnly, null);
            }

            if (connection.State == ConnectionState.Open)
            {
                connection.Close();
            }

            // -3 signals that at least one fetched row found no matching object; otherwise the
            // count of updated rows is returned.
            if (result != dataTable.Rows.Count)
            {
                result = -3;
            }

            return result;
        }
    }
}
