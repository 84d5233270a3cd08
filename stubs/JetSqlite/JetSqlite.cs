// Stand-in for the Access/Jet 4.0 database engine (Windows-only, reached through OleDb): an ADO.NET
// provider over SQLite (Mono.Data.Sqlite and the system libsqlite3) that runs the program's Jet SQL.
using System;
using System.Collections;
using System.Data;
using System.Data.Common;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace JetSqlite
{
    public sealed class JetSqliteFactory : DbProviderFactory
    {
        public static readonly JetSqliteFactory Instance = new JetSqliteFactory();
        public override DbConnection CreateConnection() => new JetConnection();
        public override DbCommand CreateCommand() => new JetCommand();
        public override DbParameter CreateParameter() => new SqliteParameter();
        public override DbDataAdapter CreateDataAdapter() => new JetDataAdapter();
        public override DbCommandBuilder CreateCommandBuilder() => new JetCommandBuilder();
    }

    /// <summary>Opens the file named by Data Source in a Jet connection string as a SQLite database.</summary>
    public sealed class JetConnection : DbConnection
    {
        static JetConnection() { JetFunctions.Register(); }
        internal readonly SqliteConnection Inner = new SqliteConnection();
        private string _connectionString, _dataSource;

        public override string ConnectionString
        {
            get => _connectionString;
            set
            {
                // Only Data Source is used; every other key is ignored here, Provider and any Jet
                // database password included, while OleDb picks the engine by Provider.
                _connectionString = value;
                var b = new DbConnectionStringBuilder { ConnectionString = value };
                _dataSource = (string)b["Data Source"];
                string file = System.IO.Path.DirectorySeparatorChar == '/' ? _dataSource.Replace('\\', '/') : _dataSource;
                Inner.ConnectionString = new DbConnectionStringBuilder { { "Data Source", file }, { "FailIfMissing", "True" } }.ConnectionString;
            }
        }
        public override string DataSource => _dataSource;
        public override string Database => Inner.Database;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;
        public override void Open() => Inner.Open();
        public override void Close() => Inner.Close();
        public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);
        protected override DbTransaction BeginDbTransaction(IsolationLevel level) => Inner.BeginTransaction(level);
        protected override DbCommand CreateDbCommand() => new JetCommand { Connection = this };
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>Runs Jet SQL: the text is rewritten for SQLite when it executes; values come back as Jet types.</summary>
    public sealed class JetCommand : DbCommand
    {
        private readonly SqliteCommand _inner = new SqliteCommand();
        private JetConnection _connection;

        public override string CommandText { get; set; }
        public override int CommandTimeout { get => _inner.CommandTimeout; set => _inner.CommandTimeout = value; }
        public override CommandType CommandType { get => _inner.CommandType; set => _inner.CommandType = value; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; } = UpdateRowSource.Both;
        protected override DbConnection DbConnection
        {
            get => _connection;
            set { _connection = (JetConnection)value; _inner.Connection = _connection?.Inner; }
        }
        protected override DbParameterCollection DbParameterCollection => _inner.Parameters;
        protected override DbTransaction DbTransaction { get => _inner.Transaction; set => _inner.Transaction = (SqliteTransaction)value; }
        public override void Cancel() => _inner.Cancel();
        /// <summary>
        /// This does nothing here; OleDbCommand.Prepare prepares the command on the data source.
        /// </summary>
        public override void Prepare() { }
        protected override DbParameter CreateDbParameter() => new SqliteParameter();

        private SqliteCommand Inner()
        {
            _inner.CommandText = JetSql.Rewrite(CommandText);
            return _inner;
        }
        public override int ExecuteNonQuery() => Inner().ExecuteNonQuery();
        public override object ExecuteScalar() => JetDataReader.Jet(Inner().ExecuteScalar());
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => new JetDataReader(Inner().ExecuteReader(behavior));
        protected override void Dispose(bool disposing) { if (disposing) _inner.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>Jet has no 64-bit integers: SQLite's Int64 (AutoNumber keys, counts) comes back as Int32.</summary>
    public sealed class JetDataReader : DbDataReader
    {
        private readonly DbDataReader _r;
        public JetDataReader(DbDataReader reader) { _r = reader; }
        internal static object Jet(object v) => v is long l ? (object)checked((int)l) : v;
        private static Type Jet(Type t) => t == typeof(long) ? typeof(int) : t;

        public override DataTable GetSchemaTable()
        {
            DataTable t = _r.GetSchemaTable();
            foreach (DataRow row in t.Rows)
            {
                row["DataType"] = Jet((Type)row["DataType"]);
                row["BaseCatalogName"] = row["BaseSchemaName"] = DBNull.Value;
            }
            return t;
        }
        public override Type GetFieldType(int i) => Jet(_r.GetFieldType(i));
        public override object GetValue(int i) => Jet(_r.GetValue(i));
        public override int GetValues(object[] values)
        {
            int n = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < n; i++) values[i] = GetValue(i);
            return n;
        }
        public override object this[int i] => GetValue(i);
        public override object this[string name] => GetValue(GetOrdinal(name));
        public override int GetInt32(int i) => Convert.ToInt32(_r.GetValue(i));
        public override int Depth => _r.Depth;
        public override int FieldCount => _r.FieldCount;
        public override bool HasRows => _r.HasRows;
        public override bool IsClosed => _r.IsClosed;
        public override int RecordsAffected => _r.RecordsAffected;
        public override void Close() => _r.Close();
        public override bool GetBoolean(int i) => _r.GetBoolean(i);
        public override byte GetByte(int i) => _r.GetByte(i);
        public override long GetBytes(int i, long o, byte[] b, int bo, int n) => _r.GetBytes(i, o, b, bo, n);
        public override char GetChar(int i) => _r.GetChar(i);
        public override long GetChars(int i, long o, char[] b, int bo, int n) => _r.GetChars(i, o, b, bo, n);
        public override string GetDataTypeName(int i) => _r.GetDataTypeName(i);
        public override DateTime GetDateTime(int i) => _r.GetDateTime(i);
        public override decimal GetDecimal(int i) => _r.GetDecimal(i);
        public override double GetDouble(int i) => _r.GetDouble(i);
        public override IEnumerator GetEnumerator() => new DbEnumerator(this);
        public override float GetFloat(int i) => _r.GetFloat(i);
        public override Guid GetGuid(int i) => _r.GetGuid(i);
        public override short GetInt16(int i) => _r.GetInt16(i);
        public override long GetInt64(int i) => _r.GetInt64(i);
        public override string GetName(int i) => _r.GetName(i);
        public override int GetOrdinal(string name) => _r.GetOrdinal(name);
        public override string GetString(int i) => _r.GetString(i);
        public override bool IsDBNull(int i) => _r.IsDBNull(i);
        public override bool NextResult() => _r.NextResult();
        public override bool Read() => _r.Read();
    }

    /// <summary>After each insert the new AutoNumber is read back into the row, as the program's own OleDb-only handlers do.</summary>
    public sealed class JetDataAdapter : DbDataAdapter
    {
        private static readonly Regex InsertInto = new Regex(@"^INSERT INTO (\S+)", RegexOptions.IgnoreCase);
        public event EventHandler<RowUpdatingEventArgs> RowUpdating;
        protected override void OnRowUpdating(RowUpdatingEventArgs e) => RowUpdating?.Invoke(this, e);

        protected override DataTable FillSchema(DataTable table, SchemaType type, IDbCommand command, CommandBehavior behavior)
        {
            DataTable t = base.FillSchema(table, type, command, behavior);
            // New rows count down from -1, so no placeholder key clashes with one read back below.
            foreach (DataColumn c in t.Columns) if (c.AutoIncrement) c.AutoIncrementSeed = c.AutoIncrementStep = -1;
            return t;
        }

        protected override void OnRowUpdated(RowUpdatedEventArgs e)
        {
            if (e.StatementType != StatementType.Insert || e.Status != UpdateStatus.Continue) return;
            using (IDbCommand cmd = e.Command.Connection.CreateCommand())
            {
                // SQLite names "rowid" after the table's INTEGER PRIMARY KEY column, the AutoNumber key.
                cmd.CommandText = "SELECT rowid FROM " + InsertInto.Match(e.Command.CommandText).Groups[1].Value + " WHERE rowid = last_insert_rowid()";
                using (IDataReader r = cmd.ExecuteReader())
                {
                    DataColumn col = r.Read() ? e.Row.Table.Columns[r.GetName(0)] : null;
                    if (col == null) return;
                    bool readOnly = col.ReadOnly;
                    col.ReadOnly = false;
                    e.Row[col] = r.GetValue(0);
                    col.ReadOnly = readOnly;
                }
            }
        }
    }

    public sealed class JetCommandBuilder : DbCommandBuilder
    {
        public JetCommandBuilder() { QuotePrefix = "["; QuoteSuffix = "]"; }
        // Parameters are reused for other columns from row to row, so each takes its column's type anew.
        protected override void ApplyParameterInfo(DbParameter p, DataRow row, StatementType type, bool whereClause) => p.DbType = (DbType)row["ProviderType"];
        protected override string GetParameterName(int i) => "@p" + i;
        protected override string GetParameterName(string name) => "@" + name;
        protected override string GetParameterPlaceholder(int i) => "@p" + i;
        private void Handler(object sender, RowUpdatingEventArgs e) => RowUpdatingHandler(e);
        protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
        {
            if (adapter == DataAdapter) ((JetDataAdapter)adapter).RowUpdating -= Handler;
            else ((JetDataAdapter)adapter).RowUpdating += Handler;
        }
    }

    /// <summary>Rewrites, outside string literals, only the Jet SQL that SQLite lacks.</summary>
    public static class JetSql
    {
        private const RegexOptions I = RegexOptions.IgnoreCase;
        /// <summary>
        /// LIMIT cuts at exactly n rows, while Jet's TOP n also returns rows tied with the last one
        /// under ORDER BY.
        /// </summary>
        private static readonly Regex Top = new Regex(@"^\s*SELECT\s+TOP\s+(\d+)\s+", I);
        private static readonly Regex Literal = new Regex("('(?:[^']|'')*')");
        private static readonly Regex Date = new Regex(@"#(\d{1,2})/(\d{1,2})/(\d{1,4})(?:\s+(\d{1,2}):(\d{1,2}):(\d{1,2}))?#");
        /// <summary>
        /// Jet's &amp; treats a Null operand as an empty string, but SQLite's || gives NULL if
        /// either side is NULL, so concatenating a Null column yields NULL here.
        /// </summary>
        private static readonly (Regex, string)[] Rules =
        {
            (new Regex(@"\bDELETE\s+\*\s+FROM\b", I), "DELETE FROM"),
            (new Regex(@"\bALike\b", I), "LIKE"),
            (new Regex(@"\bLeft\s*\(", I), "jetleft("),
            (new Regex("&"), "||"),
            (new Regex(@"\bFormat\$\s*\(", I), "format("),
            (new Regex(@"@@IDENTITY\b", I), "last_insert_rowid()"),
        };

        public static string Rewrite(string sql)
        {
            Match top = Top.Match(sql);
            if (top.Success) sql = "SELECT " + sql.Substring(top.Length).TrimEnd().TrimEnd(';') + " LIMIT " + top.Groups[1].Value;
            string[] parts = Literal.Split(sql);
            for (int i = 0; i < parts.Length; i += 2)
            {
                parts[i] = Date.Replace(parts[i], m => new DateTime(Y(m.Groups[3]), int.Parse(m.Groups[1].Value), int.Parse(m.Groups[2].Value),
                    N(m.Groups[4]), N(m.Groups[5]), N(m.Groups[6])).ToString("\\'yyyy-MM-dd HH:mm:ss\\'"));
                foreach (var (regex, replacement) in Rules) parts[i] = regex.Replace(parts[i], replacement);
            }
            return string.Concat(parts);
        }
        private static int N(Group g) => g.Success ? int.Parse(g.Value) : 0;
        // A one- or two-digit year is Jet's 1930-2029 window (#1/1/1# is 1 January 2001).
        private static int Y(Group g) => int.Parse(g.Value) + (g.Length > 2 ? 0 : int.Parse(g.Value) < 30 ? 2000 : 1900);
    }
}
