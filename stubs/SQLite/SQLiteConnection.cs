// Stand-in for System.Data.SQLite SQLiteConnection and SQLiteTransaction: they hand on to Mono.Data.Sqlite.
using System.Data.Common;
using System.Runtime.CompilerServices;
using Mono.Data.Sqlite;

[assembly: InternalsVisibleTo("System.Data.SqlServerCe")]

namespace System.Data.SQLite
{
    /// <summary>A connection to an SQLite database file ("Data Source=file; Version=3;").</summary>
    public class SQLiteConnection : DbConnection
    {
        internal readonly SqliteConnection Inner = new SqliteConnection();

        public SQLiteConnection() : this(null) { }

        public SQLiteConnection(string connectionString)
        {
            Inner.StateChange += (s, e) => OnStateChange(e);
            if (connectionString != null) ConnectionString = connectionString;
        }

        private string mConnectionString;

        public override string ConnectionString
        {
            get => mConnectionString;
            set
            {
                mConnectionString = value;
                Inner.ConnectionString = SqliteConnectionString(value);
            }
        }

        /// <summary>
        /// The connection string as Mono.Data.Sqlite takes it. The file path goes to the native library
        /// as it stands, so Windows separators in it become this system's.
        /// </summary>
        internal virtual string SqliteConnectionString(string connectionString)
        {
            var b = new DbConnectionStringBuilder { ConnectionString = connectionString };
            if (IO.Path.DirectorySeparatorChar == '/' && b.TryGetValue("Data Source", out var file))
                b["Data Source"] = file.ToString().Replace('\\', '/');
            return b.ConnectionString;
        }

        public override string Database => Inner.Database;
        public override string DataSource => Inner.DataSource;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;

        public override void Open() => Inner.Open();
        public override void Close() => Inner.Close();
        public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);

        public new SQLiteTransaction BeginTransaction() => (SQLiteTransaction)base.BeginTransaction();

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) =>
            NewTransaction(isolationLevel == IsolationLevel.Unspecified ? Inner.BeginTransaction() : Inner.BeginTransaction(isolationLevel));

        internal virtual SQLiteTransaction NewTransaction(SqliteTransaction inner) => new SQLiteTransaction(this, inner);

        public new SQLiteCommand CreateCommand() => (SQLiteCommand)CreateDbCommand();

        protected override DbCommand CreateDbCommand() => new SQLiteCommand(null, this);

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>A transaction on an SQLiteConnection.</summary>
    public class SQLiteTransaction : DbTransaction
    {
        internal readonly SqliteTransaction Inner;
        private readonly SQLiteConnection mConnection;

        internal SQLiteTransaction(SQLiteConnection connection, SqliteTransaction inner)
        {
            mConnection = connection;
            Inner = inner;
        }

        public new SQLiteConnection Connection => mConnection;
        protected override DbConnection DbConnection => mConnection;
        public override IsolationLevel IsolationLevel => Inner.IsolationLevel;

        public override void Commit() => Inner.Commit();
        public override void Rollback() => Inner.Rollback();

        protected override void Dispose(bool disposing)
        {
            if (disposing) Inner.Dispose();
            base.Dispose(disposing);
        }
    }
}
