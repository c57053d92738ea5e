/*
 * Loads one record of a SingleDBObj into its properties by reflection, deletes that record, counts
 * matching records, resets the properties to initial values and copies such an object. Each
 * database method takes field metadata from getDBFieldPropsCol and a single-record SELECT from
 * getSQLSelectForOneRecord. The reading and deleting methods then get a connection plus a VID,
 * which clsMistAusWrapper uses to rewrite the SQL for the server. Laden reports through
 * LastBaseClass_LadenError codes (800 open failed, 801 query or table failed, 998 field created,
 * 999 assignment mismatch) and message boxes instead of throwing. In DBACCESS mode it creates
 * missing tables and fields and loads again by calling itself.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Data;
using OleDbStandIn;
using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        /// <summary>
        /// Fills the properties of parDBObj from the one record its key selects;
        /// parMsgIfNoRecordFound only decides whether an empty result shows a message, and callers
        /// read the outcome from LastBaseClass_LadenError after return.
        /// </summary>
        public static void Laden(SingleDBObj parDBObj, bool parMsgIfNoRecordFound)
        {
            // Reset first so that a code left from an earlier call is not read as this call's
            // result; every recursive call after CreateTable or CreateField resets it again, so
            // 998 set just before such a recursion is replaced by the recursion's own outcome.
            parDBObj.LastBaseClass_LadenError = 0;
            // The Values of this hashtable are used twice below: as the list of fields to assign
            // and as the column definitions for CreateTable.
            Hashtable tmpDBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parDBObj);
            ICollection tmpDBFieldPropVals = tmpDBFieldPropsCol.Values;
            string tmpSQL = BPDBEngine.getSQLSelectForOneRecord(parDBObj, tmpDBFieldPropsCol);
            int iVID = 0;
            // getConnection fills iVID through the ref parameter; the wrapper needs it to decide
            // how to rewrite the SQL.
            OleDbConnection tmpConn = BPDBEngine.getConnection(parDBObj.FullDatabaseName, ref iVID);
            clsMistAusWrapper ocMSWrapper = new clsMistAusWrapper();
            ocMSWrapper.VID = iVID;
            // The rewrite has to happen before CommandText is set, otherwise the command would run
            // the unrewritten SQL.
            tmpSQL = ocMSWrapper.ModifySQLForServer(tmpSQL);
            OleDbCommand tmpCommand = new OleDbCommand();
            tmpCommand.CommandText = tmpSQL;
            tmpCommand.Connection = tmpConn;
            try
            {
                // A failed open ends the call with code 800 and no message; no property is
                // touched.
                BPDBEngine.OpenConnection(tmpConn);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                parDBObj.LastBaseClass_LadenError = 800;
                ProjectData.ClearProjectError();
                return;
            }
            OleDbDataReader tmpReader;
            try
            {
                // Any failure of the query, not only a missing table, lands in the catch below.
                tmpReader = tmpCommand.ExecuteReader();
            }
            catch (Exception exception2)
            {
                ProjectData.SetProjectError(exception2);
                // A null reader is the only signal for a failed query. The branch below treats it
                // as a missing table in DBMode 1 and recreates the table; a query that still
                // fails leaves 801.
                tmpReader = null;
                ProjectData.ClearProjectError();
            }
            if (tmpReader == null)
            {
                // The connection is closed before any repair, and a recursive Laden opens its own.
                tmpConn.Close();
                // Only DBACCESS mode tries to repair the schema; every other mode reports the
                // failed SQL and sets 801.
                if (BPDBEngine.DBMode == DBACCESS)
                {
                    // Only a table that does not exist is created, from all field definitions, and
                    // then loaded again; if the table exists the query failed for another reason
                    // and 801 is set.
                    if (!BPDBEngine.TableExist(parDBObj.FullDatabaseName, parDBObj.TabellenName))
                    {
                        try
                        {
                            BPDBEngine.CreateTable(parDBObj.FullDatabaseName, parDBObj.TabellenName, tmpDBFieldPropVals);
                            // The recursive call decides the final LastBaseClass_LadenError; if
                            // CreateTable or this call throws, the catch reports it and sets 801.
                            BPDBEngine.Laden(parDBObj, parMsgIfNoRecordFound);
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            Interaction.MsgBox(ex.ToString());
                            Interaction.MsgBox("BPDBEngine.Laden: Tabelle '" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "' konnte nicht angelegt werden.");
                            parDBObj.LastBaseClass_LadenError = 801;
                            ProjectData.ClearProjectError();
                            return;
                        }
                    }
                    else
                    {
                        Interaction.MsgBox("BPDBEngine.Laden: Tabelle'" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "' SQL '" + tmpSQL + "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!");
                        parDBObj.LastBaseClass_LadenError = 801;
                    }
                }
                else
                {
                    Interaction.MsgBox("BPDBEngine.Laden: Tabelle'" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "' SQL '" + tmpSQL + "' fehlgeschlagen! Hier sollte Exception ausgelöst werden!!!");
                    parDBObj.LastBaseClass_LadenError = 801;
                }
            }
            else
            {
                // Turns true after the first row has been assigned; a second row then shows a
                // message and stops the loop, so only the first row's values remain in the object.
                bool datensaetzeVorhanden = false;
                if (tmpReader.HasRows)
                {
                    Type tmpDBObjType = parDBObj.GetType();
                    // The exclusion list wins: the take list is only consulted when the exclusion
                    // list is null or empty. With excluded {"NAME"} and take {"ID"}, every field
                    // except NAME is loaded.
                    bool bUseCollOfExcludedFieldNames = parDBObj.CollOfExcludedFieldNames != null;
                    if (bUseCollOfExcludedFieldNames)
                    {
                        bUseCollOfExcludedFieldNames = parDBObj.CollOfExcludedFieldNames.Count > 0;
                    }
                    bool bUseCollOfTakeFieldNames = false;
                    if (!bUseCollOfExcludedFieldNames)
                    {
                        bUseCollOfTakeFieldNames = parDBObj.CollOfTakeFieldNames != null;
                        if (bUseCollOfTakeFieldNames)
                        {
                            bUseCollOfTakeFieldNames = parDBObj.CollOfTakeFieldNames.Count > 0;
                        }
                    }
                    while (tmpReader.Read())
                    {
                        if (datensaetzeVorhanden)
                        {
                            Interaction.MsgBox("BPDBEngine.Laden() -> Mehrere Datensätze gefunden '" + tmpSQL + "'");
                            break;
                        }
                        foreach (DBFieldProp tmpDBFieldProp in tmpDBFieldPropVals)
                        {
                            string sFieldName;
                            try
                            {
                                // Names are compared upper-cased, so both lists only match when
                                // they hold upper-case entries.
                                sFieldName = tmpDBFieldProp.Name;
                                // hat Collection of excludedFieldNames Server seine Personalisierung schon gemacht
                                if (bUseCollOfExcludedFieldNames && parDBObj.CollOfExcludedFieldNames.Contains(sFieldName.ToUpper()))
                                {
                                    continue;
                                }
                                if (bUseCollOfTakeFieldNames && !parDBObj.CollOfTakeFieldNames.Contains(sFieldName.ToUpper()))
                                {
                                    continue;
                                }
                                if (tmpDBFieldProp.IsBLOB)
                                {
                                    // A DBNull in a BLOB column becomes the initial value for the
                                    // field's type name, cast to byte[].
                                    byte[] abValue = Information.IsDBNull(tmpReader[sFieldName]) ? (byte[])BPDBEngine.getInitialValue(tmpDBFieldProp.Type.Name) : (byte[])tmpReader[sFieldName];
                                    tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, abValue, null);
                                }
                                else
                                {
                                    // DBNull is replaced by getInitialValue for the field's
                                    // declared type name, so the property gets a default and not
                                    // DBNull.
                                    object oValue = Information.IsDBNull(tmpReader[sFieldName]) ? RuntimeHelpers.GetObjectValue(BPDBEngine.getInitialValue(tmpDBFieldProp.Type.Name)) : RuntimeHelpers.GetObjectValue(tmpReader[sFieldName]);
                                    try
                                    {
                                        bool bNormal = true;
                                        // nur in Access werden die meist mit 0 und 1 gefüllten int Felder als bit dargestellt
                                        // in Server können da alle vorkommen wegen BP_SPez_LV_der_Blatts, die das in Server gehaltene Array vorher umsetzen
                                        if (BPDBEngine.DBMode == DBSERVER_MSSQL && Operators.CompareString(BPDBEngine.dotNetTypToDBTypeString(tmpDBFieldProp).ToUpper(), "bit".ToUpper(), false) == 0)
                                        {
                                            if (Conversions.ToInteger(RuntimeHelpers.GetObjectValue(oValue)) != 0)
                                            {
                                                tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, true, null);
                                            }
                                            else
                                            {
                                                tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, false, null);
                                            }
                                            bNormal = false;
                                        }
                                        if (bNormal)
                                        {
                                            // All other fields are assigned exactly as the reader
                                            // returned them, so the property type has to match the
                                            // column type.
                                            tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, RuntimeHelpers.GetObjectValue(oValue), null);
                                        }
                                    }
                                    catch (ArgumentException ex)
                                    {
                                        ProjectData.SetProjectError(ex);
                                        short sValue;
                                        if (Operators.CompareString(BPDBEngine.dotNetTypToDBTypeString(tmpDBFieldProp).ToUpper(), "SMALLINT".ToUpper(), false) == 0 && oValue.GetType().Equals(typeof(int)))
                                        {
                                            sValue = Conversions.ToShort(oValue);
                                            tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, sValue, null);
                                        }
                                        parDBObj.LastBaseClass_LadenError = 999;
                                        // The mismatch message is shown only in development;
                                        // elsewhere only the 999 code records it.
                                        if (FunktionenNET.bIstEntwicklungNET())
                                        {
                                            Interaction.MsgBox("Im Laden() ist ein Zuweisungsfehler aufgetreten!!! Database: " + parDBObj.FullDatabaseName + " Tabelle: " + parDBObj.TabellenName + " Feld: " + sFieldName + " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein!\r\n" + ex.Message, MsgBoxStyle.Information, "Nur in Entwicklung");
                                        }
                                        ProjectData.ClearProjectError();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                // Only a missing field (IndexOutOfRange) is created; any other error is reported below.
                                if (BPDBEngine.DBMode == DBACCESS && ex is IndexOutOfRangeException)
                                {
                                    try
                                    {
                                        // Reader and connection are closed before the table is
                                        // altered, and the return after the recursive Laden leaves
                                        // the remaining fields to that new load.
                                        tmpReader.Close();
                                        tmpConn.Close();
                                        parDBObj.LastBaseClass_LadenError = 998;
                                        BPDBEngine.CreateField(parDBObj.FullDatabaseName, parDBObj.TabellenName, tmpDBFieldProp);
                                        BPDBEngine.Laden(parDBObj, parMsgIfNoRecordFound);
                                        ProjectData.ClearProjectError();
                                        return;
                                    }
                                    catch (Exception ex2)
                                    {
                                        // A failure of CreateField or of the reload shows two
                                        // messages and ends the call.
                                        ProjectData.SetProjectError(ex2);
                                        Interaction.MsgBox(ex2.ToString());
                                        Interaction.MsgBox("BPDBEngine.Laden: Field '" + tmpDBFieldProp.Name + "' konnte in Table '" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "' nicht angelegt werden.");
                                        ProjectData.ClearProjectError();
                                        return;
                                    }
                                }
                                else
                                {
                                    // Any other error shows a message and the loop goes on with
                                    // the next field, so one bad field does not stop the others.
                                    Interaction.MsgBox("Im Laden() ist ein Zuweisungsfehler aufgetreten!!! Database: " + parDBObj.FullDatabaseName + " Tabelle: " + parDBObj.TabellenName + " Feld: " + tmpDBFieldProp.Name + " Vermutlich stimmen Datenbanktyp und BaseKlassenPropertyTyp nicht überein! Oder das Feld fehlt in der Tabelle!\r\n" + ex.Message, MsgBoxStyle.Information, "BPDBEngine -> Laden -> Error");
                                }
                                ProjectData.ClearProjectError();
                            }
                        }
                        // Set only after every field of the row has been handled, so the check at
                        // the top of the loop fires on the second row.
                        datensaetzeVorhanden = true;
                    }
                }
                else
                {
                    // No record matched the key: this branch resets the key fields and, in Access,
                    // adds missing columns without loading anything.
                    if (parMsgIfNoRecordFound)
                    {
                        Interaction.MsgBox("BPDBEngine.Laden() -> Kein Datensatz gefunden '" + tmpSQL + "'");
                    }
                    tmpReader.GetSchemaTable();
                    Type tmpDBObjType = parDBObj.GetType();
                    foreach (DBFieldProp tmpDBFieldProp in tmpDBFieldPropVals)
                    {
                        // Only key fields are reset; non-key properties keep whatever values the
                        // object already had.
                        if (tmpDBFieldProp.IsPrimeryKey)
                        {
                            // da kein Datensatz gefunden wurde muss aus Sicherheitsgründen (5.6.10) - wegen Auskommentieren von SchlüsselFeldern innerhalb von Ableitungen, bei der Neuanlage der Schlüssel auf 0 bzw "" gesetzt werden
                            if (tmpDBObjType.GetProperty(tmpDBFieldProp.Name).PropertyType != typeof(string) && Versioned.IsNumeric(RuntimeHelpers.GetObjectValue(tmpDBObjType.GetProperty(tmpDBFieldProp.Name).GetValue(parDBObj, null))))
                            {
                                tmpDBObjType.GetProperty(tmpDBFieldProp.Name).SetValue(parDBObj, Convert.ChangeType(0, tmpDBObjType.GetProperty(tmpDBFieldProp.Name).PropertyType), null);
                            }
                            else
                            {
                                tmpDBObjType.GetProperty(tmpDBFieldProp.Name).SetValue(parDBObj, "", null);
                            }
                        }
                        else if (BPDBEngine.DBMode == DBACCESS)
                        {
                            try
                            {
                                // FieldExist is called for each non-key field; a missing column is
                                // added after reader and connection are closed, and 998 stays set
                                // because no reload follows.
                                if (!BPDBEngine.FieldExist(parDBObj.FullDatabaseName, parDBObj.TabellenName, tmpDBFieldProp.Name))
                                {
                                    try
                                    {
                                        tmpReader.Close();
                                        tmpConn.Close();
                                        parDBObj.LastBaseClass_LadenError = 998;
                                        BPDBEngine.CreateField(parDBObj.FullDatabaseName, parDBObj.TabellenName, tmpDBFieldProp);
                                    }
                                    catch (Exception ex)
                                    {
                                        // A failed CreateField shows a system-modal message, and
                                        // the loop goes on with the next field.
                                        ProjectData.SetProjectError(ex);
                                        Interaction.MsgBox(ex.ToString());
                                        Interaction.MsgBox("BPDBEngine.Laden: Field '" + tmpDBFieldProp.Name + "' konnte in Table '" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "' nicht angelegt werden.", MsgBoxStyle.SystemModal, "Laden");
                                        ProjectData.ClearProjectError();
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);
                                // Errors from the existence check only break into the debugger in
                                // design mode; otherwise they are ignored.
                                if (modDebug.IsDesignNET())
                                {
                                    Debugger.Break();
                                }
                                ProjectData.ClearProjectError();
                            }
                        }
                        else if (FunktionenNET.bIstEntwicklungNET())
                        {
                            // Outside Access the message appears only in development, and the
                            // break ends the loop at the first non-key field in the enumeration.
                            Interaction.MsgBox("BPDBEngine.Laden: Table '" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "' no Record Found!", MsgBoxStyle.SystemModal, "Nur in Entwicklung");
                            break;
                        }
                    }
                }
                tmpConn.Close();
            }
        }

        /// <summary>
        /// Resets every database field property of parDBObj to getInitialValue for the property's
        /// own .NET type name, the way Laden does for DBNull values; a field that fails shows a
        /// message and the next one is still processed.
        /// </summary>
        public static void ClearDBFields(SingleDBObj parDBObj)
        {
            ICollection tmpDBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parDBObj).Values;
            Type prop = parDBObj.GetType();

            foreach (DBFieldProp tmpDBFieldProp in tmpDBFieldPropsCol)
            {
                string Fieldname = "";
                object valueToSet = null;
                try
                {
                    Fieldname = tmpDBFieldProp.Name;
                    // The type name is taken from the reflected property, not from
                    // DBFieldProp.Type as in Laden, so the default always matches the property
                    // actually being set.
                    valueToSet = RuntimeHelpers.GetObjectValue(BPDBEngine.getInitialValue(prop.GetProperty(Fieldname).PropertyType.Name));
                    prop.GetProperty(Fieldname).SetValue(parDBObj, RuntimeHelpers.GetObjectValue(valueToSet), null);
                }
                catch (Exception exception6)
                {
                    ProjectData.SetProjectError(exception6);
                    Interaction.MsgBox("ClearDBFields: Fehler beim Initialisieren des Properties: '" + Fieldname + "' der Klasse: '" + prop.Name + "' mit Wert: " + Convert.ToString(valueToSet));
                    ProjectData.ClearProjectError();
                }
            }
        }

        /// <summary>
        /// fragt ab, wie viele Datensätze in der Tabelle gefunden werden.
        /// Bei einem Fehler wird 0 zurückgegeben.
        /// </summary>
        public static long Exist(SingleDBObj parDBObj)
        {
            // Stays 0 unless the count query succeeds, so 0 covers both "no record" and "query
            // failed".
            long ExistRühC = 0;

            Hashtable tmpDBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parDBObj);
            string strSQL = BPDBEngine.getSQLSelectForOneRecord(parDBObj, tmpDBFieldPropsCol);
            // Everything before " FROM " is replaced, so "SELECT A, B FROM T WHERE ID = 5" becomes
            // "SELECT COUNT(*) AS ANZRec FROM T WHERE ID = 5"; the SQL must contain " FROM " with
            // a space on each side.
            strSQL = "SELECT COUNT(*) AS ANZRec" + strSQL.Substring(strSQL.IndexOf(" FROM "));

            try
            {
                // Reads the first row of the result and looks up the column by its upper-cased
                // alias; any failure on the way, including an empty result, yields 0.
                ExistRühC = Conversions.ToLong(BPDBEngine.SetUpSELECT(parDBObj.FullDatabaseName, strSQL)[0]["ANZRec".ToUpper()]);
            }
            catch (Exception ex1)
            {
                ProjectData.SetProjectError(ex1);
                ExistRühC = 0;
                ProjectData.ClearProjectError();
            }
            return ExistRühC;
        }

        /// <summary>
        /// Loads the key-selected record through a DataSet instead of a reader. Unlike Laden it
        /// sets no error code, creates no tables or fields, and lets failures to open or fill reach
        /// the caller.
        /// </summary>
        private static void LadenMitDataSet(SingleDBObj parDBObj)
        {
            Hashtable tmpDBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parDBObj);
            string tmpSQL = BPDBEngine.getSQLSelectForOneRecord(parDBObj, tmpDBFieldPropsCol);
            int iVID = 0;
            OleDbConnection tmpConn = BPDBEngine.getConnection(parDBObj.FullDatabaseName, ref iVID);
            clsMistAusWrapper ocMSWrapper = new clsMistAusWrapper();
            ocMSWrapper.VID = iVID;
            tmpSQL = ocMSWrapper.ModifySQLForServer(tmpSQL);
            OleDbCommand tmpCommand = new OleDbCommand();
            tmpCommand.CommandText = tmpSQL;
            tmpCommand.Connection = tmpConn;
            BPDBEngine.OpenConnection(tmpConn);
            DataSet DSet = new DataSet();
            // Fill runs the rewritten SELECT; its result is the first table of the DataSet.
            new OleDbDataAdapter(tmpCommand).Fill(DSet);
            DataTable tmpTable = DSet.Tables[0];

            // Same precedence as in Laden: the take list only counts when the exclusion list is
            // null or empty.
            bool bUseCollOfExcludedFieldNames = parDBObj.CollOfExcludedFieldNames != null;
            if (bUseCollOfExcludedFieldNames)
            {
                bUseCollOfExcludedFieldNames = parDBObj.CollOfExcludedFieldNames.Count > 0;
            }
            bool bUseCollOfTakeFieldNames = false;
            if (!bUseCollOfExcludedFieldNames)
            {
                bUseCollOfTakeFieldNames = parDBObj.CollOfTakeFieldNames != null;
                if (bUseCollOfTakeFieldNames)
                {
                    bUseCollOfTakeFieldNames = parDBObj.CollOfTakeFieldNames.Count > 0;
                }
            }

            // Only exactly one row is assigned; zero or several rows leave every property
            // unchanged.
            if (tmpTable.Rows.Count == 1)
            {
                DataRow tmpRow = tmpTable.Rows[0];
                Type tmpDBObjType = parDBObj.GetType();
                foreach (DBFieldProp tmpDBFieldProp in tmpDBFieldPropsCol.Values)
                {
                    try
                    {
                        string sFieldName = tmpDBFieldProp.Name;

                        // hat Collection of excludedFieldNames Server seine Personalisierung schon gemacht
                        if (bUseCollOfExcludedFieldNames && parDBObj.CollOfExcludedFieldNames.Contains(sFieldName.ToUpper()))
                        {
                            continue;
                        }
                        if (bUseCollOfTakeFieldNames && !parDBObj.CollOfTakeFieldNames.Contains(sFieldName.ToUpper()))
                        {
                            continue;
                        }

                        // DBNull columns are skipped, so the property keeps its previous value
                        // instead of receiving an initial value as in Laden.
                        if (!Information.IsDBNull(tmpRow[sFieldName]))
                        {
                            if (tmpDBFieldProp.IsBLOB)
                            {
                                byte[] abValue = (byte[])tmpRow[sFieldName];
                                tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, abValue, null);
                            }
                            else
                            {
                                object oValue = RuntimeHelpers.GetObjectValue(tmpRow[sFieldName]);
                                tmpDBObjType.GetProperty(sFieldName).SetValue(parDBObj, RuntimeHelpers.GetObjectValue(oValue), null);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any error for a field, such as a column missing from the row, shows two
                        // messages, and the next field is still processed.
                        ProjectData.SetProjectError(ex);
                        string dbaType = BPDBEngine.dotNetTypToDBTypeString(tmpDBFieldProp);
                        Interaction.MsgBox(ex.ToString());
                        Interaction.MsgBox("BPDBEngine.Laden: Field '" + tmpDBFieldProp.Name + "' nicht in Table '" + parDBObj.TabellenName + "' von Datenbank '" + parDBObj.FullDatabaseName + "'");
                        ProjectData.ClearProjectError();
                        continue;
                    }

                }
            }
            tmpConn.Close();
        }

        /// <summary>
        /// Deletes the record that the object's key selects: the SELECT fills a DataTable, the row
        /// is marked deleted, and the adapter writes the delete back through commands the
        /// OleDbCommandBuilder derives from that SELECT.
        /// </summary>
        public static void Loeschen(SingleDBObj parDBObj)
        {
            Hashtable tmpDBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parDBObj);
            string tmpSQL = BPDBEngine.getSQLSelectForOneRecord(parDBObj, tmpDBFieldPropsCol);
            int iVID = 0;
            OleDbConnection tmpConn = BPDBEngine.getConnection(parDBObj.FullDatabaseName, ref iVID);
            clsMistAusWrapper ocMSWrapper = new clsMistAusWrapper();
            ocMSWrapper.VID = iVID;
            tmpSQL = ocMSWrapper.ModifySQLForServer(tmpSQL);
            OleDbCommand tmpCommand = new OleDbCommand();
            tmpCommand.CommandText = tmpSQL;
            tmpCommand.Connection = tmpConn;
            DataSet DSet = new DataSet();
            OleDbDataAdapter ad = new OleDbDataAdapter(tmpCommand);
            OleDbCommandBuilder cmdBuilder = new OleDbCommandBuilder(ad);
            // Square brackets quote table and column names in the generated commands, so names
            // with spaces or reserved words still work.
            cmdBuilder.QuotePrefix = "[";
            cmdBuilder.QuoteSuffix = "]";

            // Runs before the connection is opened and the adapter is filled.
            Workaround_ADO_mit_ACCESS(cmdBuilder, tmpCommand, parDBObj.TabellenName);

            BPDBEngine.OpenConnection(tmpConn);
            ad.Fill(DSet);
            // FillSchema adds the source schema, including key columns, to the table that Fill
            // created.
            ad.FillSchema(DSet, SchemaType.Source);

            DataTable tmpTable = DSet.Tables[0];
            Type tmpDBObjType = parDBObj.GetType();

            // Only a single matching row is deleted; zero or several rows leave the table
            // untouched.
            if (tmpTable.Rows.Count == 1)
            {
                tmpTable.Rows[0].Delete();

                // Have to call ADO.NET Update method to update the dataset source.
                try
                {
                    // Update sends the pending deletion to the database; only DataException and
                    // its subclasses are swallowed here, and other exceptions reach the caller.
                    ad.Update(tmpTable);
                }
                catch (DataException ex1)
                {
                    ProjectData.SetProjectError(ex1);
                    ProjectData.ClearProjectError();
                }

            }
            tmpConn.Close();
        }

        /// <summary>
        /// Creates a new object of the same runtime type through its parameterless constructor and
        /// copies the field lists, the database name and every database field value into it.
        /// </summary>
        public static SingleDBObj Clone(SingleDBObj parSDBOBJ)
        {
            Type prop = parSDBOBJ.GetType();
            SingleDBObj DBObjClone = (SingleDBObj)Activator.CreateInstance(prop);
            // The values are copied from the DBFieldProp entries built for parSDBOBJ, not read
            // again from its properties.
            Hashtable tmpDBFieldPropsCol = BPDBEngine.getDBFieldPropsCol(parSDBOBJ);
            DBObjClone.CollOfExcludedFieldNames = parSDBOBJ.CollOfExcludedFieldNames;
            DBObjClone.CollOfTakeFieldNames = parSDBOBJ.CollOfTakeFieldNames;
            DBObjClone.FullDatabaseName = parSDBOBJ.FullDatabaseName;

            foreach (DBFieldProp DBFieldProp in tmpDBFieldPropsCol.Values)
            {
                string fieldName = DBFieldProp.Name;
                object objValue = DBFieldProp.Value;
                byte[] abValue = DBFieldProp.ValueBLOB;
                // BLOB fields are copied from ValueBLOB and all others from Value, matching how
                // Laden separates the two kinds.
                if (DBFieldProp.IsBLOB)
                {
                    prop.GetProperty(fieldName).SetValue(DBObjClone, abValue, null);
                }
                else
                {
                    prop.GetProperty(fieldName).SetValue(DBObjClone, RuntimeHelpers.GetObjectValue(objValue), null);
                }
            }
            return DBObjClone;
        }

    }
}
