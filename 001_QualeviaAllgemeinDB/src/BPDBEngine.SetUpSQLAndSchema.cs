/*
 * Runs SQL over OLE DB connections, reads rows into hashtables keyed by upper-case column name,
 * runs non-query statements, builds Access-style tables, fields and indexes from DBFieldProp
 * descriptions, and quotes literals for SQL. Most methods that take a database name get a
 * connection and a VID from getConnection, pass the SQL through clsMistAusWrapper with that VID,
 * open the connection with OpenConnection, execute, and close it again; the WithConn variants use
 * the caller's connection and leave it open. The schema methods show a message box when DBMode is
 * not DBACCESS but then run anyway. Query failures show a message box only when bIstEntwicklungNET
 * is true; otherwise they yield an empty list or 0.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using OleDbStandIn;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;
using System.Windows.Forms;


namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        /// <summary>
        /// Copies each current property value of parDBObj into the matching DBFieldProp through
        /// reflection, looking the property up by the prop's Name. A prop whose name has no public
        /// property on the object makes GetProperty return null and the call throw. For BLOB props
        /// a value that is not a byte[] fails the cast.
        /// </summary>
        private static void fillValuesOfDBFieldPropsCol(Hashtable parCol, SingleDBObj parDBObj)
        {
            var typ = parDBObj.GetType();
            var tempEnumerator = parCol.Values.GetEnumerator();
            while ((tempEnumerator.MoveNext()))
            {
                var props = (DBFieldProp)tempEnumerator.Current;
                if ((props.IsBLOB))
                {
                    props.ValueBLOB = (byte[])typ.GetProperty(props.Name).GetValue(parDBObj, null);
                }
                else
                {
                    props.Value = typ.GetProperty(props.Name).GetValue(parDBObj, null);
                }
            }
        }
        /// <summary>
        /// Returns one Hashtable per result row, keyed by the upper-cased column name. When a row
        /// has two columns with the same name (as after a join), the first column's value is kept
        /// and later ones are dropped. Null database values are stored as they come from the
        /// reader. If the command fails, the list is empty, so callers cannot tell a failed query
        /// from one with no rows.
        /// </summary>
        public static List<Hashtable> SetUpSELECT(string parFullDatabaseName, string parSQL)
        {
            var outFieldHashCol = new List<Hashtable>();
            Hashtable fieldHash;
            var VID = 0;
            var myConn = getConnection(parFullDatabaseName, ref VID);
            // The SQL is rewritten for the server before the command is built, using the VID that
            // getConnection returned for this database.
            parSQL = new clsMistAusWrapper { VID = VID }.ModifySQLForServer(parSQL);
            var cmd = new OleDbStandIn.OleDbCommand(parSQL, myConn);
            OpenConnection(myConn);
            OleDbDataReader myReader;
            try
            {
                myReader = cmd.ExecuteReader();
            }

            catch (Exception ex)
            {
               
                // The error is shown only in development mode; otherwise it is dropped and the
                // method returns an empty list.
                if((FunktionenNET.bIstEntwicklungNET()))
                {
                    Interaction.MsgBox("SetUpSELECT ERROR beim Open der DB: " + parFullDatabaseName + " mit SQL: " + parSQL, MsgBoxStyle.OkOnly, "bIstEntwicklung");
                }
                myReader = null;
            }


            if (myReader != null)
            {
                while (myReader.Read())
                {
                    fieldHash = new Hashtable();
                    var loopTo = myReader.FieldCount - 1;
                    for (int fieldCounter = 0; fieldCounter <= loopTo; fieldCounter++)
                    {
                        var fieldName = myReader.GetName(fieldCounter).ToUpper();
                        if (!fieldHash.Contains(fieldName))
                        {
                            fieldHash.Add(fieldName, myReader[fieldCounter]);
                        }
                    }
                    outFieldHashCol.Add(fieldHash);
                }
            }
            // Closes the connection this method opened; the rows are already copied into the
            // hashtables, so the result does not depend on it.
            myConn.Close();
            return outFieldHashCol;
        }
        /// <summary>
        /// Same row-to-hashtable conversion as SetUpSELECT, but the caller supplies the connection
        /// and the VID used for the SQL rewrite. The connection is opened if needed and is not
        /// closed here, so the caller keeps ownership of it.
        /// </summary>
        public static List<Hashtable> SetUpSELECTWithConn(OleDbConnection parConnection, string parSQL, int parVID)
        {
            var outFieldHashCol = new List<Hashtable>();
            Hashtable fieldHash;
            var myConn = parConnection;
            parSQL = new clsMistAusWrapper { VID = parVID }.ModifySQLForServer(parSQL);
            var cmd = new OleDbCommand(parSQL, myConn);
            OpenConnection(myConn);
            OleDbDataReader myReader;
            try
            {
                myReader = cmd.ExecuteReader();
            }
            catch (Exception ex)
            {
         
                if ((FunktionenNET.bIstEntwicklungNET()))
                {
                    Interaction.MsgBox("SetUpSELECT ERROR beim Open der DB: " + myConn.Database + " mit SQL: " + parSQL, MsgBoxStyle.OkOnly, "bIstEntwicklung");
                }
                myReader = null;
            }

            if (myReader != null)
            {
                while (myReader.Read())
                {
                    fieldHash = new Hashtable();
                    var loopTo = myReader.FieldCount - 1;
                    for (int fieldCounter = 0; fieldCounter <= loopTo; fieldCounter++)
                    {
                        var fieldName = myReader.GetName(fieldCounter).ToUpper();
                        if (!fieldHash.Contains(fieldName))
                        {
                            fieldHash.Add(fieldName, myReader[fieldCounter]);
                        }
                    }
                    outFieldHashCol.Add(fieldHash);
                }
            }
            return outFieldHashCol;
        }
        /// <summary>
        /// Executes an INSERT, UPDATE, DELETE or DDL statement and returns the affected-row count
        /// from ExecuteNonQuery. Any failure while connecting, rewriting or executing leaves the
        /// result at 0.
        /// </summary>
        public static long SetUpNonSELECT(string parFullDatabaseName, string parSQL)
        {
            OleDbConnection myConn = null;
            var ret = default(long);
            try
            {
                var VID = 0;
                myConn = getConnection(parFullDatabaseName, ref VID);
                // Non-select statements go through ModifySQLForServerNONSelect with an empty
                // second argument rather than the select rewrite.
                parSQL = new clsMistAusWrapper { VID = VID }.ModifySQLForServerNONSelect(parSQL, "");
                var cmd = new OleDbCommand(parSQL, myConn);
                OpenConnection(myConn);
                ret = cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    // Only statements that begin with UPDATE or INSERT are reported; a failing
                    // DELETE or DDL statement, or one with leading spaces, stays silent even in
                    // development mode.
                    if(parSQL.ToUpper().StartsWith("UPDATE") |
                        parSQL.ToUpper().StartsWith("INSERT"))
                    {
                        Interaction.MsgBox("SetUpNonSELECT-Fehler vermutlich im SQL: '" + parSQL + "'\r\n" + ex.Message, MsgBoxStyle.Critical, null);
                    }
                    
                }
            }
            finally
            {
                myConn.Close();
            }
            return ret;
        }
        /// <summary>
        /// Caller-connection form of SetUpNonSELECT: same rewrite and error handling, returns 0 on
        /// failure, and leaves the connection open for the caller.
        /// </summary>
        public static long SetUpNonSELECTWithConn(OleDbConnection parConnection, string parSQL, int parVID)
        {
            var myConn = parConnection;
            long ret = 0L;
            try
            {
                parSQL = new clsMistAusWrapper { VID = parVID }.ModifySQLForServerNONSelect(parSQL, "");
                var cmd = new OleDbCommand(parSQL, myConn);
                OpenConnection(myConn);
                ret = cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                if (FunktionenNET.bIstEntwicklungNET())
                {
                    if (parSQL.ToUpper().StartsWith("UPDATE") | parSQL.ToUpper().StartsWith("INSERT"))
                    {
                        Interaction.MsgBox("SetUpNonSELECT-Fehler vermutlich im SQL: '" + parSQL + "'\r\n" + ex.Message, MsgBoxStyle.Critical, null);
                    }

                }
            }
            return ret;
        }

        /// <summary>
        /// Turns a value into an SQL string literal. NUL characters are removed first. In any mode
        /// above DBACCESS each single quote is doubled and the text is wrapped in single quotes:
        /// O'Neil becomes 'O''Neil'. In Access mode text without an apostrophe is wrapped in single
        /// quotes, and text with one is wrapped in double quotes instead, with any double quotes
        /// doubled: a'b"c becomes "a'b""c". A null argument throws at the first Replace.
        /// </summary>
        public static string QuoteForSql(string parFeldinhalt)
        {
            var FeldInhaltStr = parFeldinhalt;
            FeldInhaltStr = FeldInhaltStr.Replace("\0", "");
            string result;
            if ((DBMode > DBACCESS))
            {
                // The two Replace calls pass each quote through a two-character marker and then
                // turn the marker into a doubled quote, so every single quote ends up doubled.
                FeldInhaltStr = FeldInhaltStr.Replace("'", Conversions.ToString(Strings.Chr(158)) + "§");
                FeldInhaltStr = FeldInhaltStr.Replace(Conversions.ToString(Strings.Chr(158)) + "§", "''");
                result = "'" + FeldInhaltStr + "'";
            }


            else
            {
                if (FeldInhaltStr.Contains("'"))
                {
                    if (FeldInhaltStr.Contains("\""))
                    {
                        FeldInhaltStr = FeldInhaltStr.Replace("\"", Conversions.ToString(Strings.Chr(158)) + "§");
                        FeldInhaltStr = FeldInhaltStr.Replace(Conversions.ToString(Strings.Chr(158)) + "§", "\"\"");
                        result = "\"" + FeldInhaltStr + "\"";
                    }


                    else
                    {
                        result = "\"" + FeldInhaltStr + "\"";
                    }
                }

                else
                {
                    result = "'" + FeldInhaltStr + "'";
                }

            }
            return result;

        }
        /// <summary>
        /// Adds one column described by a DBFieldProp. Auto-increment columns get an AUTOINCREMENT
        /// column type and ignore the mapped type name. All other columns go to the eight-argument
        /// overload with no index and not unique. Errors from the ALTER statement are rethrown to
        /// the caller.
        /// </summary>
        public static void CreateField(string parFullDatabaseName, string parTablename, DBFieldProp parDBField)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("CreateField sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName +
                    " Tabelle: " + parTablename + " Field: " + parDBField.Name, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            // The type name is computed even for auto-increment fields, so an unsupported .NET
            // type still shows the conversion message box there.
            string TypeName = dotNetTypToDBTypeString(parDBField);
            string sql = "";
            if (parDBField.IsAutoIncrement)
            {
                sql = "ALTER TABLE [" + parTablename + "] ADD [" + parDBField.Name + "] AUTOINCREMENT ";
                OleDbConnection myConn = null;
                try
                {
                    var VID = 0;
                    myConn = getConnection(parFullDatabaseName, ref VID);
                    var cmd = new OleDbCommand(sql, myConn);
                    OpenConnection(myConn);
                    cmd.ExecuteNonQuery();
                }

                catch (Exception ex)
                {
                    throw;
                }
                finally
                {
                    myConn.Close();
                }
            }

            else
            {
                CreateField(parFullDatabaseName, parTablename, parDBField.Name, TypeName,
                    parDBField.DefaultValue, parDBField.IsRequired, false, false);
            }
        }
        /// <summary>
        /// Builds an Access table step by step. It creates it empty, then adds the primary-key
        /// columns, then the PrimaryKey index over them, then every other column, and last one
        /// unique index named SecondaryKey over all secondary-key columns. For Id and Nr as primary
        /// keys and Name as a secondary key the statements are CREATE INDEX PrimaryKey ON [T]
        /// ([Id],[Nr]) WITH PRIMARY; and CREATE UNIQUE INDEX [SecondaryKey] ON [T] ([Name]).
        /// </summary>
        public static void CreateTable(string parFullDatabaseName, string parTablename, ICollection parDBFieldCol)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("CreateTable sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName + 
                    " Tabellenname: " + parTablename, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            // A table without columns is created first, because every column, the primary key
            // included, is added afterwards with ALTER TABLE.
            string sql = "CREATE TABLE [" + parTablename + "]";
            OleDbConnection myConn = null;
            try
            {
                var VID = 0;
                myConn = getConnection(parFullDatabaseName, ref VID);
                var cmd = new OleDbCommand(sql, myConn);
                OpenConnection(myConn);
                cmd.ExecuteNonQuery();
            }

            catch (Exception ex)
            {
            }
            finally
            {
                // Errors from CREATE TABLE are swallowed, so an existing table does not stop the
                // method; the following CreateField calls rethrow their errors, though, and can
                // leave the table half built.
                myConn.Close();
            }
            string fields = "";
            // first we are setting up primary Key !!!
            // then the other CommonDBObj.FieldProps
            var tempEnumerator = parDBFieldCol.GetEnumerator();
            // Primary-key columns are added before the PrimaryKey index is created, since the
            // index can only refer to columns that already exist.
            while ((tempEnumerator.MoveNext()))

            {
                var dbField = (DBFieldProp)tempEnumerator.Current;
                if ((dbField.IsPrimeryKey))
                {
                    fields = fields + "[" + dbField.Name + "],";
                    CreateField(parFullDatabaseName, parTablename, dbField);
                }
            }
            if (fields != "")
            {
                // Removes the trailing comma, so "[Id],[Nr]," becomes "[Id],[Nr]".
                fields = fields.Substring(0, fields.Length - 1);
            }
            string sql2 = "CREATE INDEX PrimaryKey ON [" + parTablename + "] (" + fields + ") WITH PRIMARY;";
            // Errors from the primary-key index are swallowed like those from CREATE TABLE.
            try
            {
                var VID = 0;
                myConn = getConnection(parFullDatabaseName, ref VID);
                var cmd = new OleDbCommand(sql2, myConn);
                OpenConnection(myConn);
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
            }
            finally
            {
                myConn.Close();
            }
            string secondaryKeys = "";
            var tempEnumerator2 = parDBFieldCol.GetEnumerator();
            // Second pass over the same collection: adds every non-key column and collects the
            // secondary-key names in collection order.
            while ((tempEnumerator2.MoveNext()))
            {
                var dbField = (DBFieldProp)tempEnumerator2.Current;
                if (!(dbField.IsPrimeryKey))
                {
                    if ((dbField.IsSecondaryKey))
                    {
                        secondaryKeys = secondaryKeys + "[" + dbField.Name + "],";
                    }
                    CreateField(parFullDatabaseName, parTablename, dbField);
                }
            }
            if (secondaryKeys != "")
            {
                secondaryKeys = secondaryKeys.Substring(0, secondaryKeys.Length - 1);
            }
            // CreateIndex is called even when no secondary keys were found; the index statement
            // then has an empty column list, and CreateIndex swallows its error.
            CreateIndex(parFullDatabaseName, parTablename, secondaryKeys, "SecondaryKey", true);
        }
        /// <summary>
        /// Adds one column with ALTER TABLE ... ADD [name] type, plus NOT NULL when required and a
        /// DEFAULT clause when a default is given. Then it optionally creates an index on the
        /// column and writes the default into every existing row. Example: ("T", "Status",
        /// "Text(10)", "A", required) yields ALTER TABLE [T] ADD [Status] Text(10) NOT NULL DEFAULT
        /// 'A', followed by UPDATE [T] SET [Status] = 'A'.
        /// </summary>
        public static void CreateField(string parFullDatabaseName, string parTablename, string parFieldname, string parTypeName, object parDefaultValue, bool parIsRequired, bool parIndex, bool parUnique)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("CreateField sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName + " Tabelle: " + parTablename + " Field: " + parFieldname + " TypeName: " + parTypeName, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            string sql = "ALTER TABLE [" + parTablename + "] ADD [" + parFieldname + "] " + parTypeName + " ";
            // NOT NULL is left off only for the exact type text "Long Integer".
            // dotNetTypToDBTypeString produces "Long", so mapped integer fields do get NOT NULL
            // when required.
            if (parIsRequired & parTypeName != "Long Integer")
            {
                sql = sql + "NOT NULL ";
            }
            string defaultValueAsStr;
            if (parDefaultValue != null)
            {
                // Strings, chars and DateTime values are wrapped in single quotes; other values
                // are written with their ToString text.
                defaultValueAsStr = mitHochkomma(parDefaultValue) ? "'" + parDefaultValue.ToString() + "'" : parDefaultValue.ToString();
                sql = sql + "DEFAULT " + defaultValueAsStr;
            }
            OleDbConnection myConn = null;
            try
            {
                var VID = 0;
                myConn = getConnection(parFullDatabaseName, ref VID);
                var cmd = new OleDbCommand(sql, myConn);
                OpenConnection(myConn);
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                // Failures in the ALTER statement are rethrown after the finally block closes the
                // connection, so no index or backfill follows a failed column add.
                throw;
            }
            finally
            {
                myConn.Close();
            }
            if ((parIndex))
            {
                // The bracketed field name serves as both the index name and the column list for
                // CreateIndex.
                string indexName = "[" + parFieldname + "]";
                CreateIndex(parFullDatabaseName, parTablename, indexName, indexName, parUnique);
            }
            if (parDefaultValue != null)
            {
                string strToAdd;
                if (mitHochkomma(parDefaultValue))
                {
                    strToAdd = "'" + parDefaultValue.ToString() + "'";
                }

                else
                {
                    strToAdd = parDefaultValue.ToString();
                }
                // Sets the default value on all rows that already exist, so the new column is
                // filled there too. The UPDATE runs through SetUpNonSELECT, which reports failures
                // only in development mode.
                SetUpNonSELECT(parFullDatabaseName, "UPDATE [" + parTablename + "] SET [" + parFieldname + "] = " + strToAdd + " ");
            }
        }
        /// <summary>
        /// Decides by the runtime type name whether a default value needs quotes. Only String, Char
        /// and DateTime return true. Callers check for null before calling, since a null object
        /// would throw at GetType.
        /// </summary>
        private static bool mitHochkomma(object parObj)
        {
            bool result;
            string typeName = parObj.GetType().Name.ToUpper();
            if (typeName == "String".ToUpper() | typeName == "Char".ToUpper() | typeName == "DateTime".ToUpper())
            {
                result = true;
            }

            else
            {
                result = false;
            }
            return result;
        }
        /// <summary>
        /// Creates a plain or unique index. parFields goes into the statement as it is, so it must
        /// already be a bracketed, comma-separated column list, while parIdxName gets brackets
        /// added here. Any execution error, such as an index that already exists, is swallowed.
        /// </summary>
        public static void CreateIndex(string parFullDatabaseName, string parTablename, string parFields, string parIdxName, bool parUnique)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("CreateIndex sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName + " Tabelle: " + parTablename + " Fields: " + parFields, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            string sql = "";
            if (!parUnique)
            {
                sql = "CREATE INDEX [" + parIdxName + "] ON [" + parTablename + "] (" + parFields + ")";
            }

            else if (parUnique)
            {
                sql = "CREATE UNIQUE INDEX [" + parIdxName + "] ON [" + parTablename + "] (" + parFields + ")";
            }

            OleDbConnection myConn = null;
            try
            {
                var VID = 0;
                myConn = getConnection(parFullDatabaseName, ref VID);
                var cmd = new OleDbCommand(sql, myConn);
                OpenConnection(myConn);
                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
            }
            finally
            {
                myConn.Close();
            }
        }
        /// <summary>
        /// Checks whether a table exists by selecting from it: a successful ExecuteReader means
        /// true and any exception means false. getConnection and OpenConnection run outside the
        /// try, so a failure to connect propagates instead of returning false.
        /// </summary>
        public static bool TableExist(string parFullDatabaseName, string parTablename)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("TableExist sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName + 
                    " Tabelle: " + parTablename, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            bool functionReturnValue;
            OleDbConnection myConn = null;
            OleDbCommand cmd;
            OleDbDataReader myReader = null;
            var VID = 0;
            myConn = getConnection(parFullDatabaseName, ref VID);
            cmd = new OleDbCommand("SELECT * FROM [" + parTablename + "]", myConn);
            OpenConnection(myConn);
            try
            {
                myReader = cmd.ExecuteReader(CommandBehavior.SingleRow);
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                functionReturnValue = false;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
                if (myConn != null)
                    myConn.Close();
            }
            return functionReturnValue;
        }
        /// <summary>
        /// Checks for a column by reading the first row and indexing the reader by the column name.
        /// A missing column throws inside the try and gives false. For an empty table it returns
        /// true without checking the column, and the finally block still closes reader and
        /// connection.
        /// </summary>
        private static bool FieldExistAlt(string parFullDatabaseName, string parTablename, string parFieldname)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("FieldExistAlt sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName + " Tabelle: " + parTablename + " Fields: " + parFieldname, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            bool functionReturnValue;
            OleDbConnection myConn = null;
            OleDbCommand cmd;
            OleDbDataReader myReader = null;
            object value = null;
            var VID = 0;
            myConn = getConnection(parFullDatabaseName, ref VID);
            cmd = new OleDbCommand("SELECT * FROM [" + parTablename + "]", myConn);
            OpenConnection(myConn);
            try
            {
                myReader = cmd.ExecuteReader(CommandBehavior.SingleRow);
                if ((myReader.HasRows))
                {
                    myReader.Read();
                }

                else
                {
                    return true;
                }


                // Only the lookup matters here; the value itself is never used after this.
                value = myReader[parFieldname];
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                functionReturnValue = false;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
                if (myConn != null)
                    myConn.Close();
            }
            return functionReturnValue;
        }
        /// <summary>
        /// Checks for a column by selecting it directly, so a missing column fails when the
        /// statement is executed, even on an empty table. The column name is not bracketed here, so
        /// names with spaces or reserved words need brackets from the caller. Connection failures
        /// propagate as in TableExist.
        /// </summary>
        public static bool FieldExist(string parFullDatabaseName, string parTablename, string parFieldname)
        {
            if ((DBMode != DBACCESS))
            {
                Interaction.MsgBox("FieldExist sollte im SERVER-Mode nicht durchlaufen werden!!! DB: " + parFullDatabaseName + " Tabelle: " + parTablename + " Fields: " + parFieldname, MsgBoxStyle.SystemModal, "JONAS Bescheid geben");
            }
            bool functionReturnValue;
            OleDbConnection myConn = null;
            OleDbCommand cmd;
            OleDbDataReader myReader = null;
            var VID = 0;
            myConn = getConnection(parFullDatabaseName, ref VID);
            string sql = "SELECT " + parFieldname + " FROM [" + parTablename + "]";
            cmd = new OleDbCommand(sql, myConn);
            OpenConnection(myConn);
            try
            {
                myReader = cmd.ExecuteReader(CommandBehavior.SingleRow);
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                functionReturnValue = false;
            }
            finally
            {
                if (myReader != null)
                    myReader.Close();
                if (myConn != null)
                    myConn.Close();
            }
            return functionReturnValue;
        }
        /// <summary>
        /// Maps the .NET type of a field to a column type for the current DBMode, matching on the
        /// upper-cased Type.Name. Any DBMode other than DBACCESS and DBSERVER_MSSQL yields an empty
        /// string for every supported type. An unsupported type, which includes Nullable&lt;T&gt;
        /// because its Type.Name is "Nullable`1", shows a message box and returns an empty string.
        /// </summary>
        private static string dotNetTypToDBTypeString(DBFieldProp parDBFieldProp)
        {
            string result;
            string paraUpper = parDBFieldProp.Type.Name.ToUpper();
            if (paraUpper == "Boolean".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "YESNO";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "bit";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "DateTime".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "DateTime";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "datetime";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "Int32".ToUpper() | paraUpper == "Int64".ToUpper() | paraUpper == "UInt32".ToUpper() | paraUpper == "UInt64".ToUpper())
            {
                // Signed and unsigned 32- and 64-bit integers all map to the same type: Long in
                // Access and int on the server.
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "Long";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "int";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "Int16".ToUpper() | paraUpper == "UInt16".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "SMALLINT";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "smallint";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "String".ToUpper())
            {
                // A LenText of 0 or above 255 selects the unbounded text type; otherwise the
                // length goes into the type, so LenText 50 gives Text(50) in Access and
                // nvarchar(50) on the server.
                if (parDBFieldProp.LenText > 255L | parDBFieldProp.LenText == 0L)
                {
                    switch (DBMode)
                    {
                        case DBACCESS:
                        {
                            result = "Memo";
                            break;
                        }

                        case DBSERVER_MSSQL:
                        {
                            result = "ntext";
                            break;
                        }

                        default:
                        {
                            result = "";
                            break;
                        }
                    }
                }

                else
                {
                    switch (DBMode)
                    {
                        case DBACCESS:
                        {
                            result = "Text(" + Conversions.ToString(parDBFieldProp.LenText) + ")";
                            break;
                        }

                        case DBSERVER_MSSQL:
                        {
                            result = "nvarchar(" + Conversions.ToString(parDBFieldProp.LenText) + ")";
                            break;
                        }

                        default:
                        {
                            result = "";
                            break;
                        }
                    }
                }

            }


            else if (paraUpper == "Char".ToUpper())
            {
                // A char becomes a text column of length 1.
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "Text(" + Conversions.ToString(1) + ")";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "nvarchar(" + Conversions.ToString(1) + ")";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "Decimal".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "Currency";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "money";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "Single".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "Single";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "real";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }


            else if (paraUpper == "Double".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "Double";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "float";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }

            else if (paraUpper == "Byte".ToUpper() | paraUpper == "SByte".ToUpper())
            {
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "Byte";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "tinyint";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }

            else if (paraUpper == "Byte[]".ToUpper())
            {
                // Type.Name of a byte array is "Byte[]", which this branch matches after
                // upper-casing.
                switch (DBMode)
                {
                    case DBACCESS:
                    {
                        result = "OLEObject";
                        break;
                    }

                    case DBSERVER_MSSQL:
                    {
                        result = "image";
                        break;
                    }

                    default:
                    {
                        result = "";
                        break;
                    }
                }

            }

            else
            {
                Interaction.MsgBox("BPDBEngine: Typkonvertierung eines .Net Typs in einen korrespondierenden Datenbanktyp nicht möglich!", MsgBoxStyle.OkOnly);
                return "";
            }

            return result;
        }
        /// <summary>
        /// Builds a connection for server modes from serverConnectionString and returns null for
        /// any mode below DBSERVER_MSSQL. The comparison is case-insensitive because the connection
        /// string is upper-cased first.
        /// </summary>
        private static OleDbConnection getServerConnection()
        {
            OleDbConnection functionReturnValue;
            if (DBMode >= DBSERVER_MSSQL)
            {

                // If the connection string ends with an empty PWD= or PASSWORD= key, as tested
                // through ModBpIniNET.Right at the key's length, the value from BP_RPAIBNISERVER
                // is appended. The shared field itself is changed, so later calls no longer see
                // the empty key and do not append it again.
                if (ModBpIniNET.Right(Strings.UCase(serverConnectionString), Strings.Len("PWD=")) == "PWD=" | ModBpIniNET.Right(Strings.UCase(serverConnectionString), Strings.Len("PASSWORD=")) == "PASSWORD=")
                {
            
                    serverConnectionString = serverConnectionString + BP_RPAIBNISERVER();

                  
                }
                functionReturnValue = new OleDbConnection(serverConnectionString);
            }

            else
            {
                functionReturnValue = null;
            }
            return functionReturnValue;
        }
        /// <summary>
        /// Supplies the text that getServerConnection appends after an empty password key.
        /// </summary>
        private static string BP_RPAIBNISERVER()
        {
            return "<SERVER_PASSWORD>";
        }
        /// <summary>
        /// Joins the excluded field names with each name enclosed by commas. For A and B the loop
        /// gives ",A,,B,", and collapsing ",," then gives ",A,B,", so a search for ",NAME," matches
        /// only whole names. If the collection is null or empty, the result is an empty string.
        /// </summary>
        private static string getStrOfExcludedFieldsSepByKomma(SingleDBObj parDBObj)
        {
            string outStr = "";
            if (parDBObj.CollOfExcludedFieldNames != null)
            {
       
                var tempEnumerator = parDBObj.CollOfExcludedFieldNames.GetEnumerator();
                while ((tempEnumerator.MoveNext()))
                {
                    var fieldName = Conversions.ToString(tempEnumerator.Current);
                    outStr = outStr + "," + fieldName + ",";
           
                }
            }
            if (outStr.Contains(",,"))
            {
                outStr = outStr.Replace(",,", ",");
            }
            return outStr;
        }
        /// <summary>
        /// Same comma-enclosed joining as getStrOfExcludedFieldsSepByKomma, for the names to take:
        /// A and B give ",A,B,", and a null or empty collection gives an empty string.
        /// </summary>
        private static string getStrOfTakeFieldsSepByKomma(SingleDBObj parDBObj)
        {
            string outStr = "";
            if (parDBObj.CollOfTakeFieldNames != null)
            {
        
                var tempEnumerator = parDBObj.CollOfTakeFieldNames.GetEnumerator();
                while ((tempEnumerator.MoveNext()))
                {
                    var fieldName = Conversions.ToString(tempEnumerator.Current);
                    outStr = outStr + "," + fieldName + ",";
        
                }
            }
            if (outStr.Contains(",,"))
            {
                outStr = outStr.Replace(",,", ",");
            }
            return outStr;
        }
        /// <summary>
        /// Builds the column list of a SELECT from the field props and returns " * " when no filter
        /// applies. A non-empty exclusion list takes precedence, and the take list is then ignored.
        /// Names are compared upper-cased, so both collections must hold upper-case names to match.
        /// Columns appear in Hashtable enumeration order, not in any definition order.
        /// </summary>
        private static string getStrOfSQLFieldList(SingleDBObj parDBObj, Hashtable parDBFieldPropsCol)
        {
            string outStr = " * ";
            bool needsDoTakeFields = true;
            if (parDBObj.CollOfExcludedFieldNames != null && parDBObj.CollOfExcludedFieldNames.Count > 0)
            {
                needsDoTakeFields = false;
                outStr = "";
                var tempEnumerator = parDBFieldPropsCol.Values.GetEnumerator();
                while ((tempEnumerator.MoveNext()))
                {
                    string curFieldName = ((DBFieldProp)tempEnumerator.Current).Name;
                    // With props Id, Name and Memo and MEMO excluded, the result is " [Id], [Name]
                    // " in whichever order the hashtable yields them.
                    if (!parDBObj.CollOfExcludedFieldNames.Contains(curFieldName.ToUpper()))
                    {
                        outStr += "[" + curFieldName + "], ";
                    }
                }
                // If every field is excluded, the list falls back to " * ", which selects all
                // columns, excluded ones included.
                if (outStr == "")
                {
                    outStr = " * ";
                }
                else
                {
                    outStr = outStr.Substring(0, outStr.Length - ", ".Length);
                    outStr = " " + outStr + " ";
                }
            }
            // The take list applies only when no exclusion list was used; only props whose
            // upper-cased name appears in it are selected.
            if (needsDoTakeFields &&
            parDBObj.CollOfTakeFieldNames != null && parDBObj.CollOfTakeFieldNames.Count > 0)
            {
                outStr = "";
                var tempEnumerator = parDBFieldPropsCol.Values.GetEnumerator();
                while ((tempEnumerator.MoveNext()))
                {
                    string curFieldName = ((DBFieldProp)tempEnumerator.Current).Name;
                    if (parDBObj.CollOfTakeFieldNames.Contains(curFieldName.ToUpper()))
                    {
                        outStr += "[" + curFieldName + "], ";
                    }
                }
                // If no prop matches the take list, the result again falls back to " * ".
                if ((outStr == ""))
                {
                    outStr = " * ";
                }
                else
                {
                    // Cuts the last ", " and pads the list with spaces, so it can be placed
                    // directly between SELECT and FROM.
                    outStr = outStr.Substring(0, outStr.Length - ", ".Length);
                    outStr = " " + outStr + " ";
                }
            }
            return outStr;
        }
    }
}
