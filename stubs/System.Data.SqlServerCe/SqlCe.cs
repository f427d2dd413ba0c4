// Stand-in for System.Data.SqlServerCe (SQL Server Compact, Windows-only, not served): the called classes, each handing its work on to System.Data.SQLite.
using System.Data.Common;
using System.Data.SQLite;

namespace System.Data.SqlServerCe
{
    public class SqlCeConnection : DbConnection
    {
        internal readonly SQLiteConnection Inner;
        public SqlCeConnection() { Inner = new SQLiteConnection(); }
        public SqlCeConnection(string connectionString) { Inner = new SQLiteConnection(connectionString); }
        public override string ConnectionString { get => Inner.ConnectionString; set => Inner.ConnectionString = value; }
        public override string Database => Inner.Database;
        public override string DataSource => Inner.DataSource;
        public override string ServerVersion => Inner.ServerVersion;
        public override ConnectionState State => Inner.State;
        public override void ChangeDatabase(string databaseName) => Inner.ChangeDatabase(databaseName);
        public override void Close() => Inner.Close();
        public override void Open() => Inner.Open();
        public new SqlCeTransaction BeginTransaction() => new SqlCeTransaction(this, Inner.BeginTransaction());
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) => new SqlCeTransaction(this, Inner.BeginTransaction(isolationLevel));
        public new SqlCeCommand CreateCommand() => new SqlCeCommand(null, this);
        protected override DbCommand CreateDbCommand() => CreateCommand();
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    public enum CommitMode { Deferred, Immediate }

    public class SqlCeTransaction : DbTransaction
    {
        internal readonly SQLiteTransaction Inner;
        private readonly SqlCeConnection m_oConnection;
        internal SqlCeTransaction(SqlCeConnection connection, SQLiteTransaction inner) { m_oConnection = connection; Inner = inner; }
        protected override DbConnection DbConnection => m_oConnection;
        public override IsolationLevel IsolationLevel => Inner.IsolationLevel;
        public override void Commit() => Inner.Commit();
        /// <summary>SQLite writes every commit through at once.</summary>
        public void Commit(CommitMode mode) => Inner.Commit();
        public override void Rollback() => Inner.Rollback();
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    public class SqlCeCommand : DbCommand
    {
        internal readonly SQLiteCommand Inner = new SQLiteCommand();
        private SqlCeConnection m_oConnection;
        private SqlCeTransaction m_oTransaction;
        private readonly SqlCeParameterCollection m_oParameters;
        public SqlCeCommand() { m_oParameters = new SqlCeParameterCollection(Inner.Parameters); }
        public SqlCeCommand(string commandText) : this() { CommandText = commandText; }
        public SqlCeCommand(string commandText, SqlCeConnection connection) : this(commandText) { Connection = connection; }
        public SqlCeCommand(string commandText, SqlCeConnection connection, SqlCeTransaction transaction) : this(commandText, connection) { Transaction = transaction; }
        public override string CommandText { get => Inner.CommandText; set => Inner.CommandText = value; }
        public override int CommandTimeout { get => Inner.CommandTimeout; set => Inner.CommandTimeout = value; }
        public override CommandType CommandType { get => Inner.CommandType; set => Inner.CommandType = value; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get => Inner.UpdatedRowSource; set => Inner.UpdatedRowSource = value; }
        public new SqlCeConnection Connection { get => m_oConnection; set { m_oConnection = value; Inner.Connection = value?.Inner; } }
        protected override DbConnection DbConnection { get => Connection; set => Connection = (SqlCeConnection)value; }
        public new SqlCeTransaction Transaction { get => m_oTransaction; set { m_oTransaction = value; Inner.Transaction = value?.Inner; } }
        protected override DbTransaction DbTransaction { get => Transaction; set => Transaction = (SqlCeTransaction)value; }
        public new SqlCeParameterCollection Parameters => m_oParameters;
        protected override DbParameterCollection DbParameterCollection => m_oParameters;
        public override void Cancel() => Inner.Cancel();
        public override int ExecuteNonQuery() => Inner.ExecuteNonQuery();
        public override object ExecuteScalar() => Inner.ExecuteScalar();
        public new SqlCeDataReader ExecuteReader() => new SqlCeDataReader(Inner.ExecuteReader());
        public new SqlCeDataReader ExecuteReader(CommandBehavior behavior) => new SqlCeDataReader(Inner.ExecuteReader(behavior));
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => ExecuteReader(behavior);
        public override void Prepare() => Inner.Prepare();
        protected override DbParameter CreateDbParameter() => new SqlCeParameter();
        protected override void Dispose(bool disposing) { if (disposing) Inner.Dispose(); base.Dispose(disposing); }
    }

    /// <summary>A parameter of the SQLite command that carries it.</summary>
    public class SqlCeParameter : DbParameter
    {
        internal readonly SQLiteParameter Inner;
        public SqlCeParameter() { Inner = new SQLiteParameter(); }
        public SqlCeParameter(string name, object value) { Inner = new SQLiteParameter(name, value); }
        /// <summary>
        /// The type argument is dropped and SqlDbType stays at its default, while SQL Server
        /// Compact's constructor gives the parameter that type.
        /// </summary>
        public SqlCeParameter(string name, SqlDbType type) { Inner = new SQLiteParameter(name); }
        /// <summary>
        /// Setting this changes only this property, not DbType or the SQLite parameter; in SQL
        /// Server Compact, setting SqlDbType also sets the matching DbType.
        /// </summary>
        public SqlDbType SqlDbType { get; set; }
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

    public class SqlCeParameterCollection : DbParameterCollection
    {
        private readonly SQLiteParameterCollection m_oInner;
        private readonly Collections.Generic.List<SqlCeParameter> m_lItems = new Collections.Generic.List<SqlCeParameter>();
        internal SqlCeParameterCollection(SQLiteParameterCollection inner) { m_oInner = inner; }
        private static SqlCeParameter Cast(object value) => value as SqlCeParameter ?? throw new InvalidCastException();
        public override int Count => m_lItems.Count;
        public override object SyncRoot => m_lItems;
        public override int Add(object value) { m_oInner.Add(Cast(value).Inner); m_lItems.Add((SqlCeParameter)value); return m_lItems.Count - 1; }
        public SqlCeParameter AddWithValue(string name, object value) { var p = new SqlCeParameter(name, value); Add(p); return p; }
        public override void AddRange(Array values) { foreach (object v in values) Add(v); }
        public override void Clear() { m_oInner.Clear(); m_lItems.Clear(); }
        public override bool Contains(object value) => m_lItems.Contains(value as SqlCeParameter);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((Collections.ICollection)m_lItems).CopyTo(array, index);
        public override Collections.IEnumerator GetEnumerator() => m_lItems.GetEnumerator();
        public override int IndexOf(object value) => m_lItems.IndexOf(value as SqlCeParameter);
        public override int IndexOf(string parameterName) => m_lItems.FindIndex(p => p.ParameterName == parameterName);
        public override void Insert(int index, object value) { m_oInner.Insert(index, Cast(value).Inner); m_lItems.Insert(index, (SqlCeParameter)value); }
        public override void Remove(object value) { RemoveAt(IndexOf(value)); }
        public override void RemoveAt(int index) { m_oInner.RemoveAt(index); m_lItems.RemoveAt(index); }
        public override void RemoveAt(string parameterName) => RemoveAt(IndexOf(parameterName));
        protected override DbParameter GetParameter(int index) => m_lItems[index];
        protected override DbParameter GetParameter(string parameterName) => m_lItems[IndexOf(parameterName)];
        protected override void SetParameter(int index, DbParameter value) { RemoveAt(index); Insert(index, value); }
        protected override void SetParameter(string parameterName, DbParameter value) => SetParameter(IndexOf(parameterName), value);
    }

    public class SqlCeDataReader : DbDataReader
    {
        private readonly SQLiteDataReader m_oInner;
        internal SqlCeDataReader(SQLiteDataReader inner) { m_oInner = inner; }
        public override object this[int ordinal] => m_oInner[ordinal];
        public override object this[string name] => m_oInner[name];
        public override int Depth => m_oInner.Depth;
        public override int FieldCount => m_oInner.FieldCount;
        public override bool HasRows => m_oInner.HasRows;
        public override bool IsClosed => m_oInner.IsClosed;
        public override int RecordsAffected => m_oInner.RecordsAffected;
        public override bool GetBoolean(int ordinal) => m_oInner.GetBoolean(ordinal);
        public override byte GetByte(int ordinal) => m_oInner.GetByte(ordinal);
        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length) => m_oInner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        public override char GetChar(int ordinal) => m_oInner.GetChar(ordinal);
        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length) => m_oInner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length);
        public override string GetDataTypeName(int ordinal) => m_oInner.GetDataTypeName(ordinal);
        public override DateTime GetDateTime(int ordinal) => m_oInner.GetDateTime(ordinal);
        public override decimal GetDecimal(int ordinal) => m_oInner.GetDecimal(ordinal);
        public override double GetDouble(int ordinal) => m_oInner.GetDouble(ordinal);
        public override Collections.IEnumerator GetEnumerator() => m_oInner.GetEnumerator();
        public override Type GetFieldType(int ordinal) => m_oInner.GetFieldType(ordinal);
        public override float GetFloat(int ordinal) => m_oInner.GetFloat(ordinal);
        public override Guid GetGuid(int ordinal) => m_oInner.GetGuid(ordinal);
        public override short GetInt16(int ordinal) => m_oInner.GetInt16(ordinal);
        public override int GetInt32(int ordinal) => m_oInner.GetInt32(ordinal);
        public override long GetInt64(int ordinal) => m_oInner.GetInt64(ordinal);
        public override string GetName(int ordinal) => m_oInner.GetName(ordinal);
        public override int GetOrdinal(string name) => m_oInner.GetOrdinal(name);
        public override DataTable GetSchemaTable() => m_oInner.GetSchemaTable();
        public override string GetString(int ordinal) => m_oInner.GetString(ordinal);
        public override object GetValue(int ordinal) => m_oInner.GetValue(ordinal);
        public override int GetValues(object[] values) => m_oInner.GetValues(values);
        public override bool IsDBNull(int ordinal) => m_oInner.IsDBNull(ordinal);
        public override bool NextResult() => m_oInner.NextResult();
        public override bool Read() => m_oInner.Read();
        public override void Close() => m_oInner.Close();
    }

    public class SqlCeDataAdapter : DbDataAdapter
    {
        public SqlCeDataAdapter() { }
        public SqlCeDataAdapter(SqlCeCommand selectCommand) { SelectCommand = selectCommand; }
        public SqlCeDataAdapter(string selectCommandText, SqlCeConnection connection) { SelectCommand = new SqlCeCommand(selectCommandText, connection); }
    }

    /// <summary>Builds the insert, update and delete commands of an adapter in SQLite's syntax.</summary>
    public class SqlCeCommandBuilder : DbCommandBuilder
    {
        public SqlCeCommandBuilder() { QuotePrefix = "["; QuoteSuffix = "]"; }
        public SqlCeCommandBuilder(SqlCeDataAdapter adapter) : this() { DataAdapter = adapter; }
        /// <summary>
        /// Empty here, so parameters made by the builder keep no type taken from their columns; SQL
        /// Server Compact's builder sets each parameter's type from the schema row of its column.
        /// </summary>
        protected override void ApplyParameterInfo(DbParameter parameter, DataRow row, StatementType statementType, bool whereClause) { }
        protected override string GetParameterName(int parameterOrdinal) => "@p" + parameterOrdinal;
        protected override string GetParameterName(string parameterName) => "@" + parameterName;
        protected override string GetParameterPlaceholder(int parameterOrdinal) => "@p" + parameterOrdinal;
        /// <summary>
        /// No RowUpdating handler is attached, so Update on the adapter does not fill in missing
        /// insert, update or delete commands the way SQL Server Compact's builder does; those
        /// commands come only from GetInsertCommand, GetUpdateCommand and GetDeleteCommand, set on
        /// the adapter by the caller.
        /// </summary>
        protected override void SetRowUpdatingHandler(DbDataAdapter adapter) { }
    }

    /// <summary>The engine's file jobs: a SQLite file needs no creation step, and VACUUM compacts it.</summary>
    public class SqlCeEngine : IDisposable
    {
        public SqlCeEngine() { }
        public SqlCeEngine(string connectionString) { LocalConnectionString = connectionString; }
        public string LocalConnectionString { get; set; }

        public void CreateDatabase()
        {
            // Opening a SQLite connection creates the file when it is missing, and an existing
            // file opens without error; SQL Server Compact throws when the database file already
            // exists.
            using (var c = new SQLiteConnection(LocalConnectionString)) c.Open();
        }

        /// <summary>
        /// connectionString is ignored and the database named by LocalConnectionString is compacted
        /// in place; SQL Server Compact writes the compacted copy to the database that this
        /// argument names.
        /// </summary>
        public void Compact(string connectionString)
        {
            using (var c = new SQLiteConnection(LocalConnectionString))
            {
                c.Open();
                using (var cmd = new SQLiteCommand("VACUUM", c)) cmd.ExecuteNonQuery();
            }
        }

        public void Dispose() { }
    }
}
