// Stand-in for the outside database wrapper component bp_Databasewrapper, a DAO-like layer over
// the suite's Access files, which are SQLite files through the Jet stand-in here: the engine
// opens a database (the file must exist and open) and compacts one into a new file (a copy that
// SQLite then rebuilds); an open database can be closed. A record set is only named in the
// signatures of the interop parts 031 and 033.
namespace bp_Databasewrapper
{
    using System;
    using System.IO;
    using OleDbStandIn;

    /// <summary>
    /// An open database file.
    /// </summary>
    public interface Database
    {
        string name { get; }

        void Close_it();
    }

    /// <summary>
    /// A set of records read from an open database.
    /// </summary>
    public interface RecordSet
    {
    }

    public interface DBEngine
    {
        Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null);

        void CompactDatabase(string SrcName, string DstName, object DstLocale = null, object Options = null, object SrcLocale = null);

        /// <summary>
        /// Lets the engine finish pending work and free read locks; nothing is pending here.
        /// </summary>
        void Idle(object Action = null);
    }

    public class DBEngineClass : DBEngine
    {
        public Database OpenDatabase(string Name, object Options = null, object ReadOnly = null, object Connect = null)
        {
            if (!File.Exists(Name)) throw new FileNotFoundException("Datei nicht gefunden", Name);
            return new DatabaseClass(Name);
        }

        public void CompactDatabase(string SrcName, string DstName, object DstLocale = null, object Options = null, object SrcLocale = null)
        {
            if (File.Exists(DstName)) throw new IOException("Die Zieldatei ist schon vorhanden: " + DstName);
            File.Copy(SrcName, DstName);
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DstName))
            {
                connection.Open();
                new OleDbCommand("VACUUM", connection).ExecuteNonQuery();
            }
        }

        public void Idle(object Action = null)
        {
        }
    }

    internal sealed class DatabaseClass : Database
    {
        private OleDbConnection connection;

        internal DatabaseClass(string fileName)
        {
            name = fileName;
            connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + fileName);
            connection.Open();
        }

        public string name { get; }

        public void Close_it()
        {
            connection?.Dispose();
            connection = null;
        }
    }
}
