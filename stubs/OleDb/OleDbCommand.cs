// Stand-in for System.Data.OleDb.OleDbCommand with the Jet OLE DB provider: the Jet SQL is translated
// (JetSql) and run on the connection's SQLite database; "?" parameters are bound by position.
using System;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace OleDbStandIn
{
    public sealed class OleDbCommand : DbCommand
    {
        private OleDbConnection connection;
        private readonly OleDbParameterCollection parameters = new OleDbParameterCollection();

        public OleDbCommand()
        {
            CommandText = "";
        }

        public OleDbCommand(string cmdText)
        {
            CommandText = cmdText;
        }

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            CommandText = cmdText;
            this.connection = connection;
        }

        public override string CommandText { get; set; }

        /// <summary>
        /// Defaults to 0 and is never applied in this stub, whereas OleDbCommand defaults to 30
        /// seconds.
        /// </summary>
        public override int CommandTimeout { get; set; }

        /// <summary>
        /// Defaults to 0, which is not a defined CommandType, and is never read here, whereas
        /// OleDbCommand defaults to CommandType.Text.
        /// </summary>
        public override CommandType CommandType { get; set; }

        public override bool DesignTimeVisible { get; set; }

        /// <summary>
        /// Defaults to None here, whereas OleDbCommand defaults to Both.
        /// </summary>
        public override UpdateRowSource UpdatedRowSource { get; set; }

        public new OleDbConnection Connection
        {
            get { return connection; }
            set { connection = value; }
        }

        public new OleDbParameterCollection Parameters
        {
            get { return parameters; }
        }

        protected override DbConnection DbConnection
        {
            get { return connection; }
            set { connection = (OleDbConnection)value; }
        }

        protected override DbParameterCollection DbParameterCollection
        {
            get { return parameters; }
        }

        protected override DbTransaction DbTransaction { get; set; }

        public new OleDbDataReader ExecuteReader()
        {
            return ExecuteReader(CommandBehavior.Default);
        }

        public new OleDbDataReader ExecuteReader(CommandBehavior behavior)
        {
            SqliteConnection sqlite = OpenConnection().Sqlite;
            JetSql.Statement statement = JetSql.Translate(CommandText, connection);
            SqliteCommand command = Translated(sqlite, statement.Sql, statement.ParameterCount);
            return new OleDbDataReader(command, command.ExecuteReader(behavior), connection, behavior);
        }

        public override int ExecuteNonQuery()
        {
            SqliteConnection sqlite = OpenConnection().Sqlite;
            if (JetSql.ExecuteDefinition(sqlite, CommandText))
            {
                return 0;
            }
            JetSql.Statement statement = JetSql.Translate(CommandText, connection);
            if (statement.IntoTable != null)
            {
                JetSql.CreateIntoTable(sqlite, statement, Translated(sqlite, statement.SelectSql, statement.ParameterCount));
            }
            else if (statement.InsertTable != null)
            {
                JetSql.NameInsertColumns(statement, Translated(sqlite, statement.SelectSql, statement.ParameterCount));
            }
            using (SqliteCommand command = Translated(sqlite, statement.Sql, statement.ParameterCount))
            {
                return command.ExecuteNonQuery();
            }
        }

        public override object ExecuteScalar()
        {
            using (OleDbDataReader reader = ExecuteReader(CommandBehavior.Default))
            {
                return reader.Read() ? reader.GetValue(0) : null;
            }
        }

        /// <summary>
        /// Does nothing in this stub, whereas OleDbCommand tries to cancel the command it is
        /// running.
        /// </summary>
        public override void Cancel()
        {
        }

        /// <summary>
        /// Does nothing in this stub, whereas OleDbCommand throws InvalidOperationException when
        /// Connection is not set or not open.
        /// </summary>
        public override void Prepare()
        {
        }

        protected override DbParameter CreateDbParameter()
        {
            return new OleDbParameter();
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            return ExecuteReader(behavior);
        }

        private OleDbConnection OpenConnection()
        {
            if (connection == null || connection.State != ConnectionState.Open)
            {
                throw new InvalidOperationException("The command needs an open and available connection.");
            }
            return connection;
        }

        /// <summary>The SQLite command for the statement, with the parameters bound in the order of the "?" marks.</summary>
        private SqliteCommand Translated(SqliteConnection sqlite, string sql, int parameterCount)
        {
            if (parameterCount > parameters.Count)
            {
                throw new InvalidOperationException("No value given for one or more required parameters.");
            }
            SqliteCommand command = sqlite.CreateCommand();
            command.CommandText = sql;
            for (int i = 0; i < parameterCount; i++)
            {
                command.Parameters.AddWithValue("@p" + (i + 1), JetSql.StoredValue(parameters[i].Value));
            }
            return command;
        }
    }
}
