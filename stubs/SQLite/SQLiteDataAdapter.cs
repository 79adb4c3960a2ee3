// Stand-in for System.Data.SQLite SQLiteDataAdapter and SQLiteCommandBuilder: ADO.NET's DbDataAdapter and
// DbCommandBuilder over the SQLiteCommand stand-in.
using System.Data.Common;

namespace System.Data.SQLite
{
    /// <summary>Fills DataTables from SQLite and writes their changes back through its four commands.</summary>
    public class SQLiteDataAdapter : DbDataAdapter
    {
        private static readonly object RowUpdatingKey = new object();
        private static readonly object RowUpdatedKey = new object();

        public SQLiteDataAdapter() { }
        public SQLiteDataAdapter(SQLiteCommand selectCommand) { SelectCommand = selectCommand; }

        public new SQLiteCommand SelectCommand { get => (SQLiteCommand)base.SelectCommand; set => base.SelectCommand = value; }
        public new SQLiteCommand InsertCommand { get => (SQLiteCommand)base.InsertCommand; set => base.InsertCommand = value; }
        public new SQLiteCommand UpdateCommand { get => (SQLiteCommand)base.UpdateCommand; set => base.UpdateCommand = value; }
        public new SQLiteCommand DeleteCommand { get => (SQLiteCommand)base.DeleteCommand; set => base.DeleteCommand = value; }

        /// <summary>Raised before a changed row is written.</summary>
        public event EventHandler<RowUpdatingEventArgs> RowUpdating
        {
            add => Events.AddHandler(RowUpdatingKey, value);
            remove => Events.RemoveHandler(RowUpdatingKey, value);
        }

        /// <summary>Raised after a changed row is written.</summary>
        public event EventHandler<RowUpdatedEventArgs> RowUpdated
        {
            add => Events.AddHandler(RowUpdatedKey, value);
            remove => Events.RemoveHandler(RowUpdatedKey, value);
        }

        protected override void OnRowUpdating(RowUpdatingEventArgs value) =>
            (Events[RowUpdatingKey] as EventHandler<RowUpdatingEventArgs>)?.Invoke(this, value);

        protected override void OnRowUpdated(RowUpdatedEventArgs value) =>
            (Events[RowUpdatedKey] as EventHandler<RowUpdatedEventArgs>)?.Invoke(this, value);
    }

    /// <summary>Makes the INSERT, UPDATE and DELETE commands of an SQLiteDataAdapter from its SELECT command.</summary>
    public class SQLiteCommandBuilder : DbCommandBuilder
    {
        public SQLiteCommandBuilder() : this(null) { }

        public SQLiteCommandBuilder(SQLiteDataAdapter adapter)
        {
            QuotePrefix = "[";
            QuoteSuffix = "]";
            DataAdapter = adapter;
        }

        public new SQLiteDataAdapter DataAdapter { get => (SQLiteDataAdapter)base.DataAdapter; set => base.DataAdapter = value; }

        protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause)
        {
            if (row[SchemaTableColumn.ProviderType] is int providerType) parameter.DbType = (DbType)providerType;
        }

        protected override string GetParameterName(int parameterOrdinal) => "@param" + parameterOrdinal;
        protected override string GetParameterName(string parameterName) => "@" + parameterName;
        protected override string GetParameterPlaceholder(int parameterOrdinal) => "@param" + parameterOrdinal;

        private void OnRowUpdating(object sender, RowUpdatingEventArgs e) => RowUpdatingHandler(e);

        protected override void SetRowUpdatingHandler(DbDataAdapter adapter)
        {
            var sqliteAdapter = (SQLiteDataAdapter)adapter;
            if (adapter == base.DataAdapter) sqliteAdapter.RowUpdating -= OnRowUpdating;
            else sqliteAdapter.RowUpdating += OnRowUpdating;
        }
    }
}
