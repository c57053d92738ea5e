/*
 * Copies one file between disk and a BPFiles database table through an OLE DB connection, keyed by
 * the file's bare name and a caller-supplied type. Callers set the five properties, then call
 * DoIt, which reads them once and branches on Direction. "TOSQL" reads the whole file and inserts
 * or updates its row. "FROMSQL" reads the first matching row's blob and writes it to DateiName.
 * Problems are reported to the user in message boxes rather than thrown or returned.
 */
using System;
using System.Data;
using OleDbStandIn;
using Microsoft.VisualBasic;

namespace Qualevia.Allgemein.BPFilesVonNachSQLDLL
{
    /// <summary>
    /// Holds the settings for one transfer; DoIt works on these values and keeps no other state
    /// between calls.
    /// </summary>
    public class clsBPFilesVonNachSQLDLL
    {
        /// <summary>
        /// DoIt compares this case-sensitively against exactly "TOSQL" and "FROMSQL"; any other
        /// value, including the empty default, makes DoIt do nothing.
        /// </summary>
        private string mvarDirection;
        private string mvarConnectionString;
        private string mvarDateiName;
        private string mvarDateiTyp;
        /// <summary>
        /// Only the FROMSQL branch reads this flag, to skip the overwrite prompt.
        /// </summary>
        private bool mvarOverwrite;

        public clsBPFilesVonNachSQLDLL()
        {
            mvarDirection = "";
            mvarConnectionString = "";
            mvarDateiName = "";
            mvarDateiTyp = "";
            mvarOverwrite = false;
        }

        public string Direction
        {
            get { return mvarDirection; }
            set { mvarDirection = value; }
        }

        public string ConnectionString
        {
            get { return mvarConnectionString; }
            set { mvarConnectionString = value; }
        }

        public string DateiName
        {
            get { return mvarDateiName; }
            set { mvarDateiName = value; }
        }

        public string DateiTyp
        {
            get { return mvarDateiTyp; }
            set { mvarDateiTyp = value; }
        }

        public bool Overwrite
        {
            get { return mvarOverwrite; }
            set { mvarOverwrite = value; }
        }

        /// <summary>
        /// Used as the title of every message box DoIt shows.
        /// </summary>
        private static string AssemblyName
        {
            get { return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name; }
        }

        /// <summary>
        /// Returns 0 on every path, so the outcome can be seen only through the messages shown and
        /// the file or row written.
        /// </summary>
        public int DoIt()
        {
            int ROK = 0;

            string mDirection;
            string mConnectionString;
            string mDateiName;
            string mDateiTyp;
            bool mOverwrite;

            mDirection = mvarDirection;
            mConnectionString = mvarConnectionString;
            // When the string ends with an empty password key, a fixed password text is appended.
            // ToUpper makes "…;pwd=" match as well, and "…;PWD=;" does not match.
            if (mConnectionString.ToUpper().EndsWith("PWD="))
            {
                mConnectionString = mConnectionString + "DB_PASSWORD_PLACEHOLDER";
            }
            mDateiName = mvarDateiName;
            mDateiTyp = mvarDateiTyp;
            mOverwrite = mvarOverwrite;

            if (mDirection == "TOSQL")
            {
                if (System.IO.File.Exists(mDateiName))
                {
                    System.IO.FileStream fsrc = new System.IO.FileStream(mDateiName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
                    // The checked cast throws OverflowException for files larger than int.MaxValue
                    // bytes, before any database work.
                    byte[] data = new byte[checked((int)fsrc.Length)];

                    // Relies on a single Read call to fill the whole buffer with the file's bytes.
                    fsrc.Read(data, 0, checked((int)fsrc.Length));
                    fsrc.Close();

                    bool Err = false;
                    OleDbConnection sqlServerConn = null;
                    // Only constructing the connection is guarded; errors from the query or update
                    // later on are not caught here.
                    try
                    {
                        sqlServerConn = new OleDbConnection(mConnectionString);
                    }
                    catch (Exception)
                    {
                        Err = true;
                    }
                    if (Err == true)
                    {
                        Interaction.MsgBox("Es konnte KEINE Verbindung mit folgendem Connectionstring hergestellt werden: '" + mConnectionString + "'", MsgBoxStyle.Information, AssemblyName);
                        return ROK;
                    }

                    string mName;
                    // The directory is dropped, so "C:\a\b.pdf" and "D:\x\b.pdf" both map to the
                    // row named "b.pdf".
                    mName = System.IO.Path.GetFileName(mDateiName);

                    string sql;
                    // The ? markers are positional, so the two AddWithValue calls below must stay
                    // in this order: name first, then type.
                    sql = "SELECT ID, Dateiname, Dateityp, DateiBLOB FROM BPFiles ";
                    sql = sql + "WHERE Dateiname = ? ";
                    sql = sql + "AND Dateityp = ? ";

                    OleDbCommand cmd = new OleDbCommand(sql, sqlServerConn);
                    cmd.Parameters.AddWithValue("@Dateiname", mName ?? "");
                    cmd.Parameters.AddWithValue("@Dateityp", mDateiTyp ?? "");
                    DataSet ds = new DataSet();
                    OleDbDataAdapter da = new OleDbDataAdapter(cmd);
                    // The builder derives the insert and update commands that da.Update needs from
                    // this select; without it, Update has no command for changed or added rows.
                    OleDbCommandBuilder cb = new OleDbCommandBuilder(da);
                    da.Fill(ds);
                    DataTable dt = ds.Tables[0];
                    DataRow datarow;
                    // If several rows share the name and type, only the first returned row gets
                    // the new bytes.
                    if (dt.Rows.Count >= 1)
                    {
                        datarow = dt.Rows[0];
                        datarow["DateiBLOB"] = data;
                    }
                    else
                    {
                        datarow = dt.NewRow();
                        datarow["Dateiname"] = mName;
                        datarow["Dateityp"] = mDateiTyp;
                        datarow["DateiBLOB"] = data;
                        dt.Rows.Add(datarow);
                    }

                    // Sends the single modified or added row back to the table.
                    da.Update(dt);
                    sqlServerConn.Close();
                }
                else
                {
                    Interaction.MsgBox("File: '" + mDateiName + "' not exist!!!", MsgBoxStyle.Information, AssemblyName);
                    return ROK;
                }
            }

            if (mDirection == "FROMSQL")
            {
                // With Overwrite true an existing file is replaced silently; otherwise answering
                // No leaves it untouched and returns.
                if (mOverwrite == false)
                {
                    if (System.IO.File.Exists(mDateiName))
                    {
                        MsgBoxResult Answer = Interaction.MsgBox("File " + mDateiName + " already exists! Overwrite?", MsgBoxStyle.YesNo | MsgBoxStyle.Question, AssemblyName);
                        if (Answer == MsgBoxResult.No) return ROK;
                    }
                }

                string mName;
                // The lookup key is the bare file name, but the blob is written to the full
                // DateiName path.
                mName = System.IO.Path.GetFileName(mDateiName);

                string sql;
                sql = "SELECT ID, Dateiname, Dateityp, DateiBLOB FROM BPFiles ";
                sql = sql + "WHERE Dateiname = ? ";
                sql = sql + "AND Dateityp = ? ";

                OleDbConnection sqlServerConn = null;
                OleDbCommand cmd;
                OleDbDataReader drReader;
                bool Err = false;
                try
                {
                    sqlServerConn = new OleDbConnection(mConnectionString);
                }
                catch (Exception)
                {
                    Err = true;
                }
                if (Err == true)
                {
                    Interaction.MsgBox("Es konnte KEINE Verbindung mit folgendem Connectionstring hergestellt werden: '" + mConnectionString + "'", MsgBoxStyle.Information, AssemblyName);
                    return ROK;
                }
                else
                {
                    cmd = new OleDbCommand(sql, sqlServerConn);
                    cmd.Parameters.AddWithValue("@Dateiname", mName ?? "");
                    cmd.Parameters.AddWithValue("@Dateityp", mDateiTyp ?? "");
                    // The data reader needs an open connection, unlike the adapter used in the
                    // TOSQL branch.
                    if (sqlServerConn.State != ConnectionState.Open) sqlServerConn.Open();
                    try
                    {
                        drReader = cmd.ExecuteReader();
                    }
                    catch (Exception)
                    {
                        drReader = null;
                    }
                    // The message shows the SQL text with its ? markers, not the name and type
                    // values that were searched for.
                    if (drReader == null)
                    {
                        Interaction.MsgBox("Fehler beim ausführen des SQLs: '" + sql + "'", MsgBoxStyle.Critical, AssemblyName);
                    }
                    else
                    {
                        //** Check of the SQL Query had any rows in the resultset or not
                        byte[] data;
                        data = null;
                        if (drReader.HasRows)
                        {
                            // Only the first matching row's blob is taken.
                            while (drReader.Read())
                            {
                                data = (byte[])drReader["DateiBLOB"];
                                //** this code only read the first row -- hence the break after the first row.
                                break;
                            }
                            // Deleting a missing file does not throw, so this also covers the case
                            // where no file exists yet.
                            System.IO.File.Delete(mDateiName);
                            System.IO.FileStream fsrc = new System.IO.FileStream(mDateiName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write);
                            fsrc.Write(data, 0, data.Length);
                            fsrc.Close();
                        }
                        else
                        {
                            //** display a message to tell the resultset was empty
                            Interaction.MsgBox(mName + " not exist in Server-DB!", MsgBoxStyle.OkOnly, AssemblyName);
                        }
                        // The reader is closed before the connection.
                        drReader.Close();
                    }
                    sqlServerConn.Close();
                }
            }

            return ROK;
        }
    }
}
