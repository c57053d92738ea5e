// Stand-in for System.Data.OleDb.OleDbConnection with the Jet OLE DB provider: the Data Source of the
// connection string is one SQLite file at that path (Mono.Data.Sqlite). As with Jet, the file must
// exist; an empty file is an empty database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace OleDbStandIn
{
    public sealed class OleDbConnection : DbConnection
    {
        private string connectionString = "";
        private SqliteConnection sqlite;
        private readonly List<OleDbDataReader> readers = new List<OleDbDataReader>();
        private readonly Dictionary<string, string> attached = new Dictionary<string, string>();

        public OleDbConnection()
        {
        }

        public OleDbConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public override string ConnectionString
        {
            get { return connectionString; }
            set { connectionString = value ?? ""; }
        }

        /// <summary>The file named by "Data Source=", with backslashes as folder separators.</summary>
        public override string DataSource
        {
            get
            {
                Match source = Regex.Match(connectionString, @"(?:^|;)\s*Data Source\s*=\s*(""[^""]*""|[^;]*)", RegexOptions.IgnoreCase);
                return FilePath(source.Groups[1].Value.Trim().Trim('"'));
            }
        }

        public override string Database
        {
            get { return ""; }
        }

        public override string ServerVersion
        {
            get { return SqliteConnection.SQLiteVersion; }
        }

        public override ConnectionState State
        {
            get { return sqlite == null ? ConnectionState.Closed : ConnectionState.Open; }
        }

        public override void Open()
        {
            if (sqlite != null)
            {
                throw new InvalidOperationException("The connection is already open.");
            }
            string file = DataSource;
            if (file == "" || !File.Exists(file))
            {
                throw new FileNotFoundException("Could not find file '" + file + "'.", file);
            }
            SqliteConnection connection = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = file }.ToString());
            connection.Open();
            sqlite = connection;
        }

        /// <summary>Closes the readers still open on this connection too, as OLE DB does.</summary>
        public override void Close()
        {
            foreach (OleDbDataReader reader in readers.ToArray())
            {
                reader.Close();
            }
            attached.Clear();
            if (sqlite != null)
            {
                sqlite.Close();
                sqlite = null;
            }
        }

        public override void ChangeDatabase(string databaseName)
        {
            throw new NotSupportedException();
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            throw new NotSupportedException();
        }

        protected override DbCommand CreateDbCommand()
        {
            return new OleDbCommand("", this);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                Close();
            }
            base.Dispose(disposing);
        }

        internal SqliteConnection Sqlite
        {
            get
            {
                if (sqlite == null)
                {
                    throw new InvalidOperationException("The connection is not open.");
                }
                return sqlite;
            }
        }

        internal void Opened(OleDbDataReader reader)
        {
            readers.Add(reader);
        }

        internal void Closed(OleDbDataReader reader)
        {
            readers.Remove(reader);
        }

        /// <summary>The schema name under which the database of Jet's "IN 'file'" is attached.</summary>
        internal string Attach(string file)
        {
            file = FilePath(file);
            if (file == DataSource)
            {
                // The connection's own file: SQLite locks a file that one connection attaches twice.
                return "main";
            }
            string alias;
            if (!attached.TryGetValue(file, out alias))
            {
                if (!File.Exists(file))
                {
                    throw new FileNotFoundException("Could not find file '" + file + "'.", file);
                }
                alias = "jet" + (attached.Count + 1);
                using (SqliteCommand attach = Sqlite.CreateCommand())
                {
                    attach.CommandText = "ATTACH DATABASE @file AS " + alias;
                    attach.Parameters.AddWithValue("@file", file);
                    attach.ExecuteNonQuery();
                }
                attached.Add(file, alias);
            }
            return alias;
        }

        /// <summary>
        /// The file as it is spelled on disk: backslashes are folder separators, and a name that differs
        /// only in case from one on disk means that one, as on Windows (SQLite itself would open a new file).
        /// </summary>
        private static string FilePath(string file)
        {
            if (file.Trim() == "")
            {
                return "";
            }
            string path = Path.GetFullPath(file.Replace('\\', '/'));
            string onDisk = "/";
            foreach (string part in path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] entries = Directory.Exists(onDisk) ? Directory.GetFileSystemEntries(onDisk) : new string[0];
                string match = Array.Find(entries, entry => Path.GetFileName(entry) == part)
                    ?? Array.Find(entries, entry => string.Equals(Path.GetFileName(entry), part, StringComparison.OrdinalIgnoreCase));
                onDisk = match ?? Path.Combine(onDisk, part);
            }
            return onDisk;
        }
    }
}
