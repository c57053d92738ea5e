// Stand-in for System.Data.OleDb.OleDbDataReader with the Jet OLE DB provider: reads the SQLite
// result and gives each column the .NET type that Jet gives its column type (Long -> Int32,
// YesNo -> Boolean, Currency -> Decimal ...; see JetSql.ClrType). The rows are read when the command runs and
// the SQLite statement is closed at once: a Jet reader holds no lock, so a reader left open (or never closed)
// does not keep other connections of the program from writing to the file, as an open SQLite statement would.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using Mono.Data.Sqlite;

namespace OleDbStandIn
{
    public sealed class OleDbDataReader : DbDataReader
    {
        private readonly SqliteCommand command;
        private readonly CommandBehavior behavior;
        private readonly OleDbConnection connection;
        private readonly Type[] types;
        private readonly string[] names;
        private readonly string[] typeNames;
        private readonly List<object[]> rows = new List<object[]>();
        private readonly int recordsAffected;
        private int current = -1;
        private bool closed;

        internal OleDbDataReader(SqliteCommand command, SqliteDataReader reader, OleDbConnection connection, CommandBehavior behavior)
        {
            this.command = command;
            this.behavior = behavior;
            this.connection = connection;
            using (reader)
            {
                types = new Type[reader.FieldCount];
                names = new string[reader.FieldCount];
                typeNames = new string[reader.FieldCount];
                for (int i = 0; i < types.Length; i++)
                {
                    types[i] = JetSql.ClrType(reader.GetDataTypeName(i), reader.GetFieldType(i));
                    names[i] = reader.GetName(i);
                    typeNames[i] = reader.GetDataTypeName(i);
                }
                while (reader.Read())
                {
                    object[] row = new object[types.Length];
                    for (int i = 0; i < row.Length; i++)
                    {
                        try
                        {
                            row[i] = reader.GetValue(i);
                        }
                        catch (Exception e)
                        {
                            // A value that SQLite cannot give fails when it is read, as before.
                            row[i] = e;
                        }
                    }
                    rows.Add(row);
                }
                recordsAffected = reader.RecordsAffected;
            }
            connection.Opened(this);
        }

        /// <summary>The value of the column in the current row as SQLite gives it.</summary>
        private object Raw(int ordinal)
        {
            if (closed || current < 0 || current >= rows.Count)
            {
                throw new InvalidOperationException("No current row.");
            }
            object value = rows[current][ordinal];
            Exception failure = value as Exception;
            if (failure != null)
            {
                throw failure;
            }
            return value;
        }

        public override int Depth
        {
            get { return 0; }
        }

        public override int FieldCount
        {
            get { return types.Length; }
        }

        public override bool HasRows
        {
            get { return rows.Count > 0; }
        }

        public override bool IsClosed
        {
            get { return closed; }
        }

        public override int RecordsAffected
        {
            get { return recordsAffected; }
        }

        public override object this[int ordinal]
        {
            get { return GetValue(ordinal); }
        }

        public override object this[string name]
        {
            get { return GetValue(GetOrdinal(name)); }
        }

        public override bool Read()
        {
            // Read on a closed reader returns false in this stub, whereas OleDbDataReader throws
            // InvalidOperationException.
            if (closed || current >= rows.Count)
            {
                return false;
            }
            current++;
            return current < rows.Count;
        }

        public override bool NextResult()
        {
            return false;
        }

        public override void Close()
        {
            if (!closed)
            {
                closed = true;
                command.Dispose();
            }
            connection.Closed(this);
        }

        /// <summary>The columns of the result, from the statement run again for its schema only.</summary>
        public override DataTable GetSchemaTable()
        {
            DataTable schema;
            using (SqliteDataReader reader = command.ExecuteReader(behavior | CommandBehavior.SchemaOnly))
            {
                schema = reader.GetSchemaTable();
            }
            foreach (DataRow column in schema.Rows)
            {
                string declared = column["DataTypeName"] as string;
                column["DataType"] = JetSql.ClrType(declared, column["DataType"] as Type);
                if (JetSql.IsCounter(declared))
                {
                    column["IsAutoIncrement"] = true;
                }
            }
            return schema;
        }

        public override string GetName(int ordinal)
        {
            return names[ordinal];
        }

        public override int GetOrdinal(string name)
        {
            int ordinal = Array.IndexOf(names, name);
            if (ordinal < 0)
            {
                ordinal = Array.FindIndex(names, n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase));
            }
            if (ordinal < 0)
            {
                throw new IndexOutOfRangeException(name);
            }
            return ordinal;
        }

        public override Type GetFieldType(int ordinal)
        {
            return types[ordinal];
        }

        public override string GetDataTypeName(int ordinal)
        {
            return typeNames[ordinal];
        }

        public override object GetValue(int ordinal)
        {
            object value = Raw(ordinal);
            Type type = types[ordinal];
            if (value is DBNull || value.GetType() == type)
            {
                return value;
            }
            if (type == typeof(bool))
            {
                return Convert.ToInt64(value, CultureInfo.InvariantCulture) != 0;
            }
            if (type == typeof(int) && value is long && ((long)value < int.MinValue || (long)value > int.MaxValue))
            {
                return value;
            }
            return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }

        public override int GetValues(object[] values)
        {
            int count = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < count; i++)
            {
                values[i] = GetValue(i);
            }
            return count;
        }

        public override bool IsDBNull(int ordinal)
        {
            return Raw(ordinal) is DBNull;
        }

        /// <summary>
        /// Unlike OleDbDataReader, whose typed getters perform no conversion and throw
        /// InvalidCastException when the column holds another type, these getters pass the value
        /// through Convert. For example, GetInt32 on a Double column holding 2.5 returns 2 here
        /// instead of failing.
        /// </summary>
        public override bool GetBoolean(int ordinal)
        {
            return Convert.ToBoolean(GetValue(ordinal));
        }

        public override byte GetByte(int ordinal)
        {
            return Convert.ToByte(GetValue(ordinal));
        }

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            // A value that is not a byte array is copied as an empty array here, so the call
            // returns 0 instead of the InvalidCastException that OleDbDataReader throws for a
            // column that is not binary.
            return Copy(Raw(ordinal) as byte[] ?? new byte[0], dataOffset, buffer, bufferOffset, length);
        }

        public override char GetChar(int ordinal)
        {
            return Convert.ToChar(GetValue(ordinal));
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            return Copy(Convert.ToString(Raw(ordinal), CultureInfo.InvariantCulture).ToCharArray(), dataOffset, buffer, bufferOffset, length);
        }

        public override DateTime GetDateTime(int ordinal)
        {
            return Convert.ToDateTime(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override decimal GetDecimal(int ordinal)
        {
            return Convert.ToDecimal(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override double GetDouble(int ordinal)
        {
            return Convert.ToDouble(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override float GetFloat(int ordinal)
        {
            return Convert.ToSingle(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override Guid GetGuid(int ordinal)
        {
            object value = Raw(ordinal);
            return value is Guid ? (Guid)value : new Guid(Convert.ToString(value, CultureInfo.InvariantCulture));
        }

        public override short GetInt16(int ordinal)
        {
            return Convert.ToInt16(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override int GetInt32(int ordinal)
        {
            return Convert.ToInt32(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override long GetInt64(int ordinal)
        {
            return Convert.ToInt64(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        public override string GetString(int ordinal)
        {
            return Convert.ToString(GetValue(ordinal), CultureInfo.InvariantCulture);
        }

        /// <summary>Copies a part of the value as a stream read does; without a buffer, the value's length.</summary>
        private static long Copy<T>(T[] value, long dataOffset, T[] buffer, int bufferOffset, int length)
        {
            if (buffer == null)
            {
                return value.Length;
            }
            int count = (int)Math.Max(0, Math.Min(length, value.Length - dataOffset));
            Array.Copy(value, dataOffset, buffer, bufferOffset, count);
            return count;
        }

        public override IEnumerator GetEnumerator()
        {
            return new DbEnumerator(this);
        }
    }
}
