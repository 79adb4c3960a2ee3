// Stand-in for System.Data.SQLite SQLiteCommand, SQLiteParameter and SQLiteParameterCollection: they hand on to
// Mono.Data.Sqlite.
using System.Collections;
using System.Collections.Generic;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SQLite
{
    /// <summary>An SQL statement (or several, separated by ';') run on an SQLiteConnection.</summary>
    public class SQLiteCommand : DbCommand
    {
        private readonly SqliteCommand mInner = new SqliteCommand();
        private readonly SQLiteParameterCollection mParameters = new SQLiteParameterCollection();
        private SQLiteConnection mConnection;
        private SQLiteTransaction mTransaction;

        public SQLiteCommand() { }
        public SQLiteCommand(string commandText, SQLiteConnection connection)
        {
            CommandText = commandText;
            mConnection = connection;
        }

        public override string CommandText { get; set; }
        public override int CommandTimeout { get => mInner.CommandTimeout; set => mInner.CommandTimeout = value; }
        /// <summary>
        /// Any value can be set here, and only running the command (in Prepared) throws for a value
        /// other than Text; System.Data.SQLite instead throws NotSupportedException as soon as such
        /// a value is set.
        /// </summary>
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; } = true;
        public override UpdateRowSource UpdatedRowSource { get; set; } = UpdateRowSource.None;

        public new SQLiteConnection Connection { get => mConnection; set => mConnection = value; }
        protected override DbConnection DbConnection { get => mConnection; set => mConnection = (SQLiteConnection)value; }

        public new SQLiteTransaction Transaction { get => mTransaction; set => mTransaction = value; }
        protected override DbTransaction DbTransaction { get => mTransaction; set => mTransaction = (SQLiteTransaction)value; }

        public new SQLiteParameterCollection Parameters => mParameters;
        protected override DbParameterCollection DbParameterCollection => mParameters;

        public new SQLiteParameter CreateParameter() => (SQLiteParameter)CreateDbParameter();
        protected override DbParameter CreateDbParameter() => NewParameter();
        internal virtual SQLiteParameter NewParameter() => new SQLiteParameter();

        /// <summary>The statement as SQLite is to run it (a dialect the caller writes is turned into SQLite's here).</summary>
        internal virtual string SqliteText(string commandText) => commandText;

        /// <summary>Hands the command's state on to the Mono command before it runs.</summary>
        private SqliteCommand Prepared()
        {
            if (CommandType != CommandType.Text)
                throw new NotSupportedException("SQLite runs only text commands.");
            var conn = mConnection?.Inner;
            if (!ReferenceEquals(mInner.Connection, conn)) mInner.Connection = conn;
            mInner.Transaction = mTransaction?.Inner;
            var text = SqliteText(CommandText ?? "");
            if (mInner.CommandText != text) mInner.CommandText = text;
            mInner.Parameters.Clear();
            foreach (SQLiteParameter p in mParameters) mInner.Parameters.Add(p.Inner);
            return mInner;
        }

        public override int ExecuteNonQuery() => Prepared().ExecuteNonQuery();
        public override object ExecuteScalar() => Prepared().ExecuteScalar();
        public new SQLiteDataReader ExecuteReader() => (SQLiteDataReader)ExecuteDbDataReader(CommandBehavior.Default);
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => NewReader(Prepared().ExecuteReader(behavior));
        internal virtual SQLiteDataReader NewReader(DbDataReader inner) => new SQLiteDataReader(inner);

        public override void Prepare() { }
        public override void Cancel() => mInner.Cancel();

        protected override void Dispose(bool disposing)
        {
            if (disposing) mInner.Dispose();
            base.Dispose(disposing);
        }
    }

    /// <summary>A named parameter ("@Name") of an SQLiteCommand.</summary>
    public class SQLiteParameter : DbParameter
    {
        internal readonly SqliteParameter Inner = new SqliteParameter();

        public SQLiteParameter() { }
        public SQLiteParameter(string parameterName, object value)
        {
            ParameterName = parameterName;
            Value = value;
        }

        public override DbType DbType { get => Inner.DbType; set => Inner.DbType = value; }
        public override ParameterDirection Direction { get => Inner.Direction; set => Inner.Direction = value; }
        public override bool IsNullable { get => Inner.IsNullable; set => Inner.IsNullable = value; }
        public override string ParameterName { get => Inner.ParameterName; set => Inner.ParameterName = value; }
        public override int Size { get => Inner.Size; set => Inner.Size = value; }
        public override string SourceColumn { get => Inner.SourceColumn; set => Inner.SourceColumn = value; }
        public override bool SourceColumnNullMapping { get => Inner.SourceColumnNullMapping; set => Inner.SourceColumnNullMapping = value; }
        public override DataRowVersion SourceVersion { get => Inner.SourceVersion; set => Inner.SourceVersion = value; }
        public override object Value { get => Inner.Value; set => Inner.Value = value; }
        public override void ResetDbType() => Inner.ResetDbType();
    }

    /// <summary>The parameters of an SQLiteCommand, by position or by name.</summary>
    public class SQLiteParameterCollection : DbParameterCollection
    {
        private readonly List<SQLiteParameter> mList = new List<SQLiteParameter>();

        public SQLiteParameter Add(SQLiteParameter parameter)
        {
            mList.Add(parameter);
            return parameter;
        }

        public SQLiteParameter AddWithValue(string parameterName, object value) => Add(new SQLiteParameter(parameterName, value));

        public new SQLiteParameter this[int index] { get => mList[index]; set => mList[index] = value; }
        public new SQLiteParameter this[string parameterName] { get => mList[IndexOf(parameterName)]; set => mList[IndexOf(parameterName)] = value; }

        public override int Add(object value) { mList.Add((SQLiteParameter)value); return mList.Count - 1; }
        public override void AddRange(Array values) { foreach (var v in values) Add(v); }
        public override void Clear() => mList.Clear();
        public override bool Contains(object value) => mList.Contains(value as SQLiteParameter);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((ICollection)mList).CopyTo(array, index);
        public override int Count => mList.Count;
        public override IEnumerator GetEnumerator() => mList.GetEnumerator();
        public override int IndexOf(object value) => mList.IndexOf(value as SQLiteParameter);
        public override int IndexOf(string parameterName) =>
            mList.FindIndex(p => string.Equals(Bare(p.ParameterName), Bare(parameterName), StringComparison.OrdinalIgnoreCase));
        public override void Insert(int index, object value) => mList.Insert(index, (SQLiteParameter)value);
        public override bool IsFixedSize => false;
        public override bool IsReadOnly => false;
        public override bool IsSynchronized => false;
        public override void Remove(object value) => mList.Remove(value as SQLiteParameter);
        public override void RemoveAt(int index) => mList.RemoveAt(index);
        public override void RemoveAt(string parameterName) => mList.RemoveAt(IndexOf(parameterName));
        public override object SyncRoot => mList;
        protected override DbParameter GetParameter(int index) => mList[index];
        protected override DbParameter GetParameter(string parameterName) => this[parameterName];
        protected override void SetParameter(int index, DbParameter value) => mList[index] = (SQLiteParameter)value;
        protected override void SetParameter(string parameterName, DbParameter value) => this[parameterName] = (SQLiteParameter)value;

        private static string Bare(string name) => (name ?? "").TrimStart('@', ':', '$');
    }
}
