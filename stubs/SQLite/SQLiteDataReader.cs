// Stand-in for System.Data.SQLite SQLiteDataReader: it hands on to the Mono.Data.Sqlite reader.
using System.Collections;
using System.Data.Common;

namespace System.Data.SQLite
{
    /// <summary>The rows an SQLiteCommand returns, read forward only.</summary>
    public class SQLiteDataReader : DbDataReader
    {
        private readonly DbDataReader mInner;

        internal SQLiteDataReader(DbDataReader inner) { mInner = inner; }

        public override int Depth => mInner.Depth;
        public override int FieldCount => mInner.FieldCount;
        public override bool HasRows => mInner.HasRows;
        public override bool IsClosed => mInner.IsClosed;
        public override int RecordsAffected => mInner.RecordsAffected;
        public override object this[int ordinal] => mInner[ordinal];
        public override object this[string name] => mInner[name];

        public override bool Read() => mInner.Read();
        public override bool NextResult() => mInner.NextResult();
        public override void Close() => mInner.Close();
        public override DataTable GetSchemaTable() => mInner.GetSchemaTable();
        public override IEnumerator GetEnumerator() => new DbEnumerator(this);

        public override bool GetBoolean(int ordinal) => mInner.GetBoolean(ordinal);
        public override byte GetByte(int ordinal) => mInner.GetByte(ordinal);
        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) => mInner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        public override char GetChar(int ordinal) => mInner.GetChar(ordinal);
        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) => mInner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        public override string GetDataTypeName(int ordinal) => mInner.GetDataTypeName(ordinal);
        public override DateTime GetDateTime(int ordinal) => mInner.GetDateTime(ordinal);
        public override decimal GetDecimal(int ordinal) => mInner.GetDecimal(ordinal);
        public override double GetDouble(int ordinal) => mInner.GetDouble(ordinal);
        public override Type GetFieldType(int ordinal) => mInner.GetFieldType(ordinal);
        public override float GetFloat(int ordinal) => mInner.GetFloat(ordinal);
        public override Guid GetGuid(int ordinal) => mInner.GetGuid(ordinal);
        public override short GetInt16(int ordinal) => mInner.GetInt16(ordinal);
        public override int GetInt32(int ordinal) => mInner.GetInt32(ordinal);
        public override long GetInt64(int ordinal) => mInner.GetInt64(ordinal);
        public override string GetName(int ordinal) => mInner.GetName(ordinal);
        public override int GetOrdinal(string name) => mInner.GetOrdinal(name);
        public override string GetString(int ordinal) => mInner.GetString(ordinal);
        public override object GetValue(int ordinal) => mInner.GetValue(ordinal);
        public override int GetValues(object[] values) => mInner.GetValues(values);
        public override bool IsDBNull(int ordinal) => mInner.IsDBNull(ordinal);

        protected override void Dispose(bool disposing)
        {
            if (disposing) mInner.Dispose();
            base.Dispose(disposing);
        }
    }
}
