// Stand-in for System.Data.SqlServerCe (SQL Server Compact): SqlCeConnection, SqlCeCommand, SqlCeParameter,
// SqlCeDataReader, SqlCeDataAdapter, SqlCeTransaction and SqlCeEngine over the SQLite stand-in. The database
// file is an SQLite file; the few SQL Server Compact forms the callers write are turned into SQLite's.
using System.Data.Common;
using System.Data.SQLite;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    /// <summary>A connection to a database file ("Data Source=file[;Mode=Read]").</summary>
    public class SqlCeConnection : SQLiteConnection
    {
        public SqlCeConnection() { }
        public SqlCeConnection(string connectionString) : base(connectionString) { }

        /// <summary>Keeps the file; "Mode=Read..." (other than "Read Write") opens it read-only. Other keys have no SQLite meaning.</summary>
        internal override string SqliteConnectionString(string connectionString)
        {
            var ce = new DbConnectionStringBuilder { ConnectionString = connectionString };
            var b = new DbConnectionStringBuilder();
            if (ce.TryGetValue("Data Source", out var file)) b["Data Source"] = file;
            if (ce.TryGetValue("Mode", out var mode) && mode.ToString().StartsWith("Read", StringComparison.OrdinalIgnoreCase)
                && !mode.ToString().Equals("Read Write", StringComparison.OrdinalIgnoreCase))
                b["Read Only"] = "True";
            return base.SqliteConnectionString(b.ConnectionString);
        }

        public new SqlCeCommand CreateCommand() => (SqlCeCommand)CreateDbCommand();
        protected override DbCommand CreateDbCommand() => new SqlCeCommand(null, this);

        public new SqlCeTransaction BeginTransaction() => (SqlCeTransaction)base.BeginTransaction();
        internal override SQLiteTransaction NewTransaction(SqliteTransaction inner) => new SqlCeTransaction(this, inner);
    }

    /// <summary>A transaction on a SqlCeConnection.</summary>
    public class SqlCeTransaction : SQLiteTransaction
    {
        internal SqlCeTransaction(SqlCeConnection connection, SqliteTransaction inner) : base(connection, inner) { }

        public new SqlCeConnection Connection => (SqlCeConnection)base.Connection;
    }

    /// <summary>An SQL statement run on a SqlCeConnection.</summary>
    public class SqlCeCommand : SQLiteCommand
    {
        public SqlCeCommand() { }
        public SqlCeCommand(string commandText, SqlCeConnection connection) : base(commandText, connection) { }

        public new SqlCeConnection Connection { get => (SqlCeConnection)base.Connection; set => base.Connection = value; }
        public new SqlCeTransaction Transaction { get => (SqlCeTransaction)base.Transaction; set => base.Transaction = value; }

        public new SqlCeParameter CreateParameter() => (SqlCeParameter)CreateDbParameter();
        internal override SQLiteParameter NewParameter() => new SqlCeParameter();

        public new SqlCeDataReader ExecuteReader() => (SqlCeDataReader)base.ExecuteReader();
        internal override SQLiteDataReader NewReader(DbDataReader inner) => new SqlCeDataReader(inner);

        // INFORMATION_SCHEMA.COLUMNS as SQLite can give it: one row per column of each table, the length
        // taken from the declared type ("nvarchar(4000)" gives 4000).
        private const string InformationSchemaColumns =
            "(SELECT m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.type AS DATA_TYPE, " +
            "CASE WHEN p.[notnull] THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, p.dflt_value AS COLUMN_DEFAULT, " +
            "CASE WHEN instr(p.type, '(') > 0 THEN CAST(substr(p.type, instr(p.type, '(') + 1) AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH " +
            "FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type = 'table')";

        private static readonly Regex IdentityRx = new Regex(@"@@IDENTITY\b", RegexOptions.IgnoreCase);
        private static readonly Regex ColumnsRx = new Regex(@"\bINFORMATION_SCHEMA\s*\.\s*COLUMNS\b", RegexOptions.IgnoreCase);
        private static readonly Regex AlterColumnRx = new Regex(@"^\s*ALTER\s+TABLE\s+\S+\s+ALTER\s+COLUMN\s", RegexOptions.IgnoreCase);

        /// <summary>
        /// SQL Server Compact forms in SQLite terms: @@IDENTITY is the last inserted row id, INFORMATION_SCHEMA.COLUMNS
        /// comes from the table catalogue. "ALTER TABLE ... ALTER COLUMN" (a column's type or length) has nothing to
        /// change in SQLite, whose columns take values of any type and length, so it runs as an empty statement.
        /// </summary>
        internal override string SqliteText(string commandText)
        {
            if (AlterColumnRx.IsMatch(commandText)) return "SELECT 0 WHERE 0";
            commandText = IdentityRx.Replace(commandText, "last_insert_rowid()");
            return ColumnsRx.Replace(commandText, InformationSchemaColumns);
        }
    }

    /// <summary>A parameter of a SqlCeCommand; its SqlDbType sets the matching DbType.</summary>
    public class SqlCeParameter : SQLiteParameter
    {
        private SqlDbType mSqlDbType = SqlDbType.NVarChar;

        public SqlCeParameter() { }

        public SqlCeParameter(string parameterName, SqlDbType dbType, int size, ParameterDirection direction, bool isNullable,
                              byte precision, byte scale, string sourceColumn, DataRowVersion sourceVersion, object value)
        {
            ParameterName = parameterName;
            SqlDbType = dbType;
            Size = size;
            Direction = direction;
            IsNullable = isNullable;
            SourceColumn = sourceColumn;
            SourceVersion = sourceVersion;
            Value = value;
        }

        public SqlDbType SqlDbType
        {
            get => mSqlDbType;
            set
            {
                mSqlDbType = value;
                DbType = ToDbType(value);
            }
        }

        private static DbType ToDbType(SqlDbType t)
        {
            switch (t)
            {
                case SqlDbType.BigInt: return DbType.Int64;
                case SqlDbType.Int: return DbType.Int32;
                case SqlDbType.SmallInt: return DbType.Int16;
                case SqlDbType.TinyInt: return DbType.Byte;
                case SqlDbType.Bit: return DbType.Boolean;
                case SqlDbType.Float: return DbType.Double;
                case SqlDbType.Real: return DbType.Single;
                case SqlDbType.Decimal:
                case SqlDbType.Money: return DbType.Decimal;
                case SqlDbType.DateTime: return DbType.DateTime;
                case SqlDbType.UniqueIdentifier: return DbType.Guid;
                case SqlDbType.Binary:
                case SqlDbType.VarBinary:
                case SqlDbType.Image:
                case SqlDbType.Timestamp: return DbType.Binary;
                default: return DbType.String;
            }
        }
    }

    /// <summary>The rows a SqlCeCommand returns.</summary>
    public class SqlCeDataReader : SQLiteDataReader
    {
        internal SqlCeDataReader(DbDataReader inner) : base(inner) { }
    }

    /// <summary>Fills DataTables from the database and writes their changes back.</summary>
    public class SqlCeDataAdapter : SQLiteDataAdapter
    {
        public SqlCeDataAdapter() { }
        public SqlCeDataAdapter(SqlCeCommand selectCommand) : base(selectCommand) { }

        public new SqlCeCommand SelectCommand { get => (SqlCeCommand)base.SelectCommand; set => base.SelectCommand = value; }
        public new SqlCeCommand InsertCommand { get => (SqlCeCommand)base.InsertCommand; set => base.InsertCommand = value; }
        public new SqlCeCommand UpdateCommand { get => (SqlCeCommand)base.UpdateCommand; set => base.UpdateCommand = value; }
        public new SqlCeCommand DeleteCommand { get => (SqlCeCommand)base.DeleteCommand; set => base.DeleteCommand = value; }
    }

    /// <summary>Creates the database file a connection string names.</summary>
    public class SqlCeEngine : IDisposable
    {
        public SqlCeEngine(string connectionString) { LocalConnectionString = connectionString; }

        public string LocalConnectionString { get; set; }

        /// <summary>Creates an empty database; an existing file is an error.</summary>
        public void CreateDatabase()
        {
            using (var c = new SqlCeConnection(LocalConnectionString))
            {
                var file = new SqliteConnectionStringBuilder(c.Inner.ConnectionString).DataSource;
                if (IO.File.Exists(file)) throw new InvalidOperationException("The database file already exists: " + file);
                c.Open();
                c.Close();
            }
        }

        public void Dispose() { }
    }
}
