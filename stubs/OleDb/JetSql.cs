// Stand-in for the Jet SQL dialect of the Jet OLE DB provider, on SQLite: the translation of the Jet
// SQL that the suite sends, and the Jet column types. Covered (only what the suite's SQL uses):
// - "..." text literals, #m/d/yyyy hh:nn:ss# and #hh:nn:ss# date literals, True (-1) and False (0);
// - * and ? wildcards in the pattern after LIKE, DELETE * FROM and DELETE table.* FROM, "?" parameters;
// - SELECT ... INTO table (the table is made from the columns of the SELECT) and Jet's IN 'file' after
//   a table name (the file is attached to the connection); INSERT INTO table SELECT ... without a field
//   list fills the fields named as the SELECT's columns;
// - CREATE TABLE without fields, ALTER TABLE ... ADD field type [NOT NULL] [DEFAULT x],
//   ADD field AUTOINCREMENT (COUNTER), CREATE [UNIQUE] INDEX ... ON table (fields) [WITH PRIMARY];
//   ALTER TABLE ... DROP COLUMN and DROP TABLE are SQLite's own;
// - [table.field] and the outer query's table.field of a subselect in FROM that has no alias.
// [Bracketed] names, joins and the aggregate functions are SQLite's own too. Text compares without
// regard to case, as in Jet (COLLATE NOCASE). A date is kept as text "yyyy-MM-dd HH:mm:ss" (a time
// alone on Jet's day zero, 1899-12-30), True as -1.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace OleDbStandIn
{
    internal static class JetSql
    {
        /// <summary>A Jet statement in SQLite's words; ParameterCount "?" marks became @p1, @p2 ...</summary>
        internal sealed class Statement
        {
            public string Sql;
            public int ParameterCount;
            /// <summary>For SELECT ... INTO: the new table, and the SELECT without its INTO part.</summary>
            public string IntoTable;
            public string SelectSql;
            /// <summary>For INSERT INTO table SELECT ... without a field list: the table (the SELECT is in SelectSql).</summary>
            public string InsertTable;
        }

        /// <summary>SQLite has no table without columns: CREATE TABLE without fields gets this one, which the first added field replaces.</summary>
        private const string NoFieldsColumn = "OleDbStandIn_ohne_Felder";

        private const string Name = @"(\[[^\]]+\]|\w+)";

        private static readonly Regex DateLiteral = new Regex(@"\G#[0-9/:.\- APMapm]+#");

        internal static Statement Translate(string jet, OleDbConnection connection)
        {
            List<string> tokens = Tokens(jet);
            List<string> output = new List<string>();
            Statement statement = new Statement();
            for (int i = 0; i < tokens.Count; i++)
            {
                string token = tokens[i];
                string upper = token.ToUpperInvariant();
                int next;
                if (token[0] == '"')
                {
                    output.Add(Quoted(Unquoted(token)));
                }
                else if (token[0] == '#' && token.Length > 1)
                {
                    output.Add(Quoted(DateText(JetDate(token.Trim('#')))));
                }
                else if (token == "?")
                {
                    statement.ParameterCount++;
                    output.Add("@p" + statement.ParameterCount);
                }
                else if (token[0] == '[' && token.IndexOf('.') > 0)
                {
                    // Jet reads [table.field] as [table].[field]: its names hold no dots.
                    output.Add("[" + Bare(token).Replace(".", "].[") + "]");
                }
                else if (upper == "TRUE" || upper == "FALSE")
                {
                    output.Add(upper == "TRUE" ? "-1" : "0");
                }
                else if (upper == "IN" && NextIs(tokens, i, IsText, out next))
                {
                    // "table IN 'file'": the table of another database file.
                    int table = LastToken(output);
                    output[table] = connection.Attach(Unquoted(tokens[next])) + "." + output[table];
                    i = next;
                }
                else if (upper == "LIKE" && NextIs(tokens, i, IsText, out next))
                {
                    output.Add(token + " " + Quoted(Unquoted(tokens[next]).Replace('*', '%').Replace('?', '_')));
                    i = next;
                }
                else if (upper == "DELETE" && NextIs(tokens, i, t => t == "*", out next))
                {
                    output.Add(token);
                    i = next;
                }
                else if (upper == "DELETE" && NextIs(tokens, i, t => t != "*", out next) && NextIs(tokens, next, t => t == ".", out int dot)
                    && NextIs(tokens, dot, t => t == "*", out int star))
                {
                    // DELETE table.* FROM table
                    output.Add(token);
                    i = star;
                }
                else
                {
                    output.Add(token);
                }
            }
            NameSubselects(output);
            int into = IntoIndex(output);
            if (into >= 0)
            {
                int target = into;
                NextIs(output, into, t => true, out target);
                statement.IntoTable = output[target];
                output.RemoveRange(into, target - into + 1);
                statement.SelectSql = string.Concat(output);
                statement.Sql = "INSERT INTO " + statement.IntoTable + " " + statement.SelectSql;
            }
            else
            {
                statement.Sql = string.Concat(output);
                int insert, intoWord, table, select;
                if (NextIs(output, -1, t => t.ToUpperInvariant() == "INSERT", out insert) && NextIs(output, insert, t => t.ToUpperInvariant() == "INTO", out intoWord)
                    && NextIs(output, intoWord, t => true, out table) && NextIs(output, table, t => t.ToUpperInvariant() == "SELECT", out select))
                {
                    statement.InsertTable = output[table];
                    statement.SelectSql = string.Concat(output.GetRange(select, output.Count - select));
                }
            }
            return statement;
        }

        /// <summary>
        /// Jet fills the fields of the same names as the SELECT's columns when an INSERT INTO ... SELECT
        /// names no fields: the statement gets that field list (probe: the SELECT alone).
        /// </summary>
        internal static void NameInsertColumns(Statement statement, SqliteCommand probe)
        {
            List<string> columns = new List<string>();
            using (probe)
            using (SqliteDataReader reader = probe.ExecuteReader(CommandBehavior.SchemaOnly))
            {
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    columns.Add("[" + reader.GetName(i) + "]");
                }
            }
            statement.Sql = "INSERT INTO " + statement.InsertTable + " (" + string.Join(", ", columns) + ") " + statement.SelectSql;
        }

        /// <summary>Creates the table of a SELECT ... INTO with the names and types of the SELECT's columns (probe: the SELECT alone).</summary>
        internal static void CreateIntoTable(SqliteConnection sqlite, Statement statement, SqliteCommand probe)
        {
            List<string> columns = new List<string>();
            using (probe)
            using (SqliteDataReader reader = probe.ExecuteReader(CommandBehavior.SchemaOnly))
            {
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    string type = reader.GetDataTypeName(i) ?? "";
                    bool counter;
                    columns.Add(ColumnDefinition(reader.GetName(i), IsCounter(type) ? "LONG" : type, out counter));
                }
            }
            Execute(sqlite, "CREATE TABLE " + statement.IntoTable + " (" + string.Join(", ", columns) + ")");
        }

        /// <summary>Runs Jet's CREATE TABLE, ALTER TABLE ... ADD and CREATE INDEX; false for any other statement.</summary>
        internal static bool ExecuteDefinition(SqliteConnection sqlite, string jet)
        {
            string sql = jet.Trim().TrimEnd(';').Trim();
            RegexOptions options = RegexOptions.IgnoreCase | RegexOptions.Singleline;
            Match match = Regex.Match(sql, @"^CREATE\s+TABLE\s+" + Name + "$", options);
            if (match.Success)
            {
                Execute(sqlite, "CREATE TABLE [" + Bare(match.Groups[1].Value) + "] ([" + NoFieldsColumn + "] LONG)");
                return true;
            }
            match = Regex.Match(sql, @"^ALTER\s+TABLE\s+" + Name + @"\s+ADD\s+(?:COLUMN\s+)?" + Name + @"\s+(.+)$", options);
            if (match.Success)
            {
                string table = Bare(match.Groups[1].Value);
                string column = Bare(match.Groups[2].Value);
                bool counter;
                Rebuild(sqlite, table, ColumnDefinition(column, match.Groups[3].Value, out counter), null);
                if (counter)
                {
                    // Jet numbers the rows already there, and each new row gets the next number.
                    Execute(sqlite, "UPDATE [" + table + "] SET [" + column + "] = rowid");
                    Execute(sqlite, "CREATE TRIGGER [" + table + "_" + column + "_Counter] AFTER INSERT ON [" + table + "] WHEN NEW.[" + column + "] IS NULL BEGIN "
                        + "UPDATE [" + table + "] SET [" + column + "] = (SELECT IFNULL(MAX([" + column + "]), 0) + 1 FROM [" + table + "]) WHERE rowid = NEW.rowid; END");
                }
                return true;
            }
            match = Regex.Match(sql, @"^CREATE\s+(UNIQUE\s+)?INDEX\s+" + Name + @"\s+ON\s+" + Name + @"\s*\((.*)\)\s*(WITH\s+PRIMARY)?$", options);
            if (match.Success)
            {
                string table = Bare(match.Groups[3].Value);
                if (match.Groups[5].Success)
                {
                    Rebuild(sqlite, table, null, match.Groups[4].Value);
                }
                else
                {
                    // Jet's index names belong to their table, SQLite's to the database.
                    Execute(sqlite, "CREATE " + match.Groups[1].Value + "INDEX [" + table + "_" + Bare(match.Groups[2].Value) + "] ON [" + table + "] (" + match.Groups[4].Value + ")");
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// SQLite's ALTER TABLE adds no primary key and no NOT NULL field without default, so the table is
        /// made anew: its fields, plus the added one, with the given primary key (else the one it has),
        /// its rows, indexes and triggers.
        /// </summary>
        private static void Rebuild(SqliteConnection sqlite, string table, string addedColumn, string primaryKey)
        {
            List<string> definitions = new List<string>();
            List<string> columns = new List<string>();
            SortedList<long, string> keys = new SortedList<long, string>();
            bool exists = false;
            using (SqliteCommand info = sqlite.CreateCommand())
            {
                info.CommandText = "PRAGMA table_info([" + table + "])";
                using (SqliteDataReader reader = info.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        exists = true;
                        string column = reader.GetString(1);
                        if (column == NoFieldsColumn)
                        {
                            continue;
                        }
                        string type = reader.IsDBNull(2) ? "" : reader.GetString(2);
                        bool counter;
                        definitions.Add(ColumnDefinition(column, type + (reader.GetInt64(3) != 0 ? " NOT NULL" : "")
                            + (reader.IsDBNull(4) ? "" : " DEFAULT " + reader.GetString(4)), out counter));
                        columns.Add("[" + column + "]");
                        if (reader.GetInt64(5) > 0)
                        {
                            keys.Add(reader.GetInt64(5), "[" + column + "]");
                        }
                    }
                }
            }
            if (!exists)
            {
                throw new InvalidOperationException("The table '" + table + "' does not exist.");
            }
            if (addedColumn != null)
            {
                definitions.Add(addedColumn);
            }
            primaryKey = primaryKey ?? string.Join(", ", keys.Values);
            if (primaryKey != "")
            {
                definitions.Add("PRIMARY KEY (" + primaryKey + ")");
            }
            List<string> dependents = new List<string>();
            using (SqliteCommand schema = sqlite.CreateCommand())
            {
                schema.CommandText = "SELECT sql FROM sqlite_master WHERE type IN ('index', 'trigger') AND sql IS NOT NULL AND tbl_name = @table COLLATE NOCASE";
                schema.Parameters.AddWithValue("@table", table);
                using (SqliteDataReader reader = schema.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        dependents.Add(reader.GetString(0));
                    }
                }
            }
            Execute(sqlite, "BEGIN");
            try
            {
                Execute(sqlite, "CREATE TABLE [OleDbStandIn_neu] (" + string.Join(", ", definitions) + ")");
                if (columns.Count > 0)
                {
                    Execute(sqlite, "INSERT INTO [OleDbStandIn_neu] (" + string.Join(", ", columns) + ") SELECT " + string.Join(", ", columns) + " FROM [" + table + "]");
                }
                Execute(sqlite, "DROP TABLE [" + table + "]");
                Execute(sqlite, "ALTER TABLE [OleDbStandIn_neu] RENAME TO [" + table + "]");
                foreach (string dependent in dependents)
                {
                    Execute(sqlite, dependent);
                }
                Execute(sqlite, "COMMIT");
            }
            catch
            {
                Execute(sqlite, "ROLLBACK");
                throw;
            }
        }

        /// <summary>"[name] type rest" with the type in the words that this stand-in keeps (see ClrType).</summary>
        private static string ColumnDefinition(string column, string jetType, out bool counter)
        {
            Match match = Regex.Match(jetType.Trim(), @"^(\w+)(\s*\(\s*\d+\s*\))?(.*)$", RegexOptions.Singleline);
            string type = match.Groups[1].Value.ToUpperInvariant();
            string size = match.Groups[2].Value;
            counter = type == "AUTOINCREMENT" || type == "COUNTER";
            if (counter)
            {
                type = "COUNTER";
            }
            else if (type == "TEXT")
            {
                type = "TEXT" + (size == "" ? "(255)" : size) + " COLLATE NOCASE";
            }
            else if (type == "MEMO" || type == "LONGTEXT")
            {
                type = "LONGTEXT COLLATE NOCASE";
            }
            else
            {
                type += size;
            }
            return ("[" + column + "] " + type + match.Groups[3].Value).TrimEnd();
        }

        /// <summary>The .NET type that Jet gives a column of this declared type; other columns keep SQLite's, with Jet's Int32 for integers.</summary>
        internal static Type ClrType(string declaredType, Type sqliteType)
        {
            string type = (declaredType ?? "").ToUpperInvariant();
            int end = type.IndexOfAny(new[] { '(', ' ' });
            switch (end < 0 ? type : type.Substring(0, end))
            {
                case "TEXT":
                case "LONGTEXT":
                    return typeof(string);
                case "LONG":
                case "COUNTER":
                    return typeof(int);
                case "SMALLINT":
                    return typeof(short);
                case "BYTE":
                    return typeof(byte);
                case "YESNO":
                    return typeof(bool);
                case "CURRENCY":
                    return typeof(decimal);
                case "SINGLE":
                    return typeof(float);
                case "DOUBLE":
                    return typeof(double);
                case "DATETIME":
                    return typeof(DateTime);
                case "OLEOBJECT":
                    return typeof(byte[]);
            }
            return sqliteType == null || sqliteType == typeof(long) ? typeof(int) : sqliteType;
        }

        internal static bool IsCounter(string declaredType)
        {
            return (declaredType ?? "").ToUpperInvariant() == "COUNTER";
        }

        /// <summary>A parameter value as SQLite keeps it for Jet: True -1, dates as text, Currency as a number.</summary>
        internal static object StoredValue(object value)
        {
            if (value == null)
            {
                return DBNull.Value;
            }
            if (value is bool)
            {
                return (bool)value ? -1L : 0L;
            }
            if (value is DateTime)
            {
                return DateText((DateTime)value);
            }
            if (value is decimal)
            {
                return (double)(decimal)value;
            }
            if (value is char)
            {
                return value.ToString();
            }
            return value;
        }

        private static string DateText(DateTime value)
        {
            return value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }

        /// <summary>Jet reads #...# in the American order (month/day/year); a time alone is on day zero.</summary>
        private static DateTime JetDate(string text)
        {
            DateTime value = DateTime.Parse(text, CultureInfo.InvariantCulture);
            return text.IndexOfAny(new[] { '/', '-', '.' }) < 0 ? new DateTime(1899, 12, 30) + value.TimeOfDay : value;
        }

        private static List<string> Tokens(string sql)
        {
            List<string> tokens = new List<string>();
            int i = 0;
            while (i < sql.Length)
            {
                char c = sql[i];
                int start = i++;
                if (c == '\'' || c == '"')
                {
                    // A doubled quote stands for one inside the literal.
                    while (i < sql.Length && (sql[i] != c || (i + 1 < sql.Length && sql[i + 1] == c)))
                    {
                        i += sql[i] == c ? 2 : 1;
                    }
                    i = Math.Min(i + 1, sql.Length);
                }
                else if (c == '[')
                {
                    int end = sql.IndexOf(']', i);
                    i = end < 0 ? sql.Length : end + 1;
                }
                else if (c == '#' && DateLiteral.IsMatch(sql, start))
                {
                    i = start + DateLiteral.Match(sql, start).Length;
                }
                else if (char.IsWhiteSpace(c))
                {
                    while (i < sql.Length && char.IsWhiteSpace(sql[i]))
                    {
                        i++;
                    }
                }
                else if (char.IsLetterOrDigit(c) || c == '_')
                {
                    while (i < sql.Length && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_'))
                    {
                        i++;
                    }
                }
                tokens.Add(sql.Substring(start, i - start));
            }
            return tokens;
        }

        private static bool IsText(string token)
        {
            return token[0] == '\'' || token[0] == '"';
        }

        /// <summary>Whether the next token after i that is not white space fits; next is its index.</summary>
        private static bool NextIs(List<string> tokens, int i, Func<string, bool> fits, out int next)
        {
            next = i + 1;
            while (next < tokens.Count && string.IsNullOrWhiteSpace(tokens[next]))
            {
                next++;
            }
            return next < tokens.Count && fits(tokens[next]);
        }

        private static int LastToken(List<string> tokens)
        {
            int last = tokens.Count - 1;
            while (last > 0 && string.IsNullOrWhiteSpace(tokens[last]))
            {
                last--;
            }
            return last;
        }

        /// <summary>
        /// Jet lets a query name a table of a subselect in its FROM that has no alias, as in
        /// "SELECT COUNT(ADR.ID) FROM (SELECT ADR.ID FROM ADR WHERE ...)"; SQLite knows such a subselect
        /// only by an alias: it gets the name of the subselect's table that the query outside it names.
        /// </summary>
        private static void NameSubselects(List<string> tokens)
        {
            string[] notAnAlias = { "WHERE", "GROUP", "ORDER", "HAVING", "INNER", "LEFT", "RIGHT", "JOIN", "UNION", "ON" };
            for (int from = 0; from < tokens.Count; from++)
            {
                int open, select;
                if (tokens[from].ToUpperInvariant() != "FROM" || !NextIs(tokens, from, t => t == "(", out open)
                    || !NextIs(tokens, open, t => t.ToUpperInvariant() == "SELECT", out select))
                {
                    continue;
                }
                int close = open, depth = 0;
                do
                {
                    depth += tokens[close] == "(" ? 1 : tokens[close] == ")" ? -1 : 0;
                } while (depth > 0 && ++close < tokens.Count);
                int after;
                if (close >= tokens.Count || (NextIs(tokens, close, t => t[0] == '[' || char.IsLetter(t[0]), out after)
                    && Array.IndexOf(notAnAlias, tokens[after].ToUpperInvariant()) < 0))
                {
                    continue;
                }
                HashSet<string> inside = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                for (int i = open + 1; i < close; i++)
                {
                    inside.Add(Bare(tokens[i]));
                }
                for (int i = 0; i + 1 < tokens.Count; i++)
                {
                    if ((i < open || i > close) && tokens[i + 1] == "." && inside.Contains(Bare(tokens[i])))
                    {
                        tokens.Insert(close + 1, " AS " + tokens[i]);
                        break;
                    }
                }
            }
        }

        /// <summary>The INTO of "SELECT ... INTO table ... FROM", outside parentheses; else -1.</summary>
        private static int IntoIndex(List<string> tokens)
        {
            int first;
            if (!NextIs(tokens, -1, t => t.ToUpperInvariant() == "SELECT", out first))
            {
                return -1;
            }
            int depth = 0;
            for (int i = first + 1; i < tokens.Count; i++)
            {
                string upper = tokens[i].ToUpperInvariant();
                depth += upper == "(" ? 1 : upper == ")" ? -1 : 0;
                if (depth == 0 && upper == "INTO")
                {
                    return i;
                }
                if (depth == 0 && upper == "FROM")
                {
                    break;
                }
            }
            return -1;
        }

        private static string Unquoted(string token)
        {
            char quote = token[0];
            return token.Substring(1, token.Length - 2).Replace(new string(quote, 2), quote.ToString());
        }

        private static string Quoted(string text)
        {
            return "'" + text.Replace("'", "''") + "'";
        }

        private static string Bare(string name)
        {
            return name.TrimStart('[').TrimEnd(']');
        }

        private static void Execute(SqliteConnection sqlite, string sql)
        {
            using (SqliteCommand command = sqlite.CreateCommand())
            {
                command.CommandText = sql;
                command.ExecuteNonQuery();
            }
        }
    }
}
