// Stand-in for System.Data.OleDb and the Access database engine behind it, which Mono does not
// implement ("OleDb is not implemented"). Only the OleDb classes and members the Cashier calls.
// Each call is handed on to SQLite through Mono's Mono.Data.Sqlite: the "Data Source" of the
// connection string names the database file (Project2.accdb is then an SQLite file), and the
// positional ? markers are bound in the order the parameters are added, as OleDb binds them.
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public sealed class OleDbConnection : DbConnection
    {
        internal readonly SqliteConnection inner = new SqliteConnection();
        string connectionString;

        public OleDbConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public override string ConnectionString
        {
            get { return connectionString; }
            set
            {
                connectionString = value;
                DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = value };
                // As with Access, a database file that is not there is an error, not a new file.
                inner.ConnectionString = "Data Source=" + builder["Data Source"] + ";FailIfMissing=True";
            }
        }

        public override string Database { get { return inner.Database; } }
        public override string DataSource { get { return inner.DataSource; } }
        public override string ServerVersion { get { return inner.ServerVersion; } }
        public override ConnectionState State { get { return inner.State; } }
        public override void ChangeDatabase(string databaseName) { inner.ChangeDatabase(databaseName); }
        public override void Open() { inner.Open(); }
        public override void Close() { inner.Close(); }
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) { return inner.BeginTransaction(isolationLevel); }
        protected override DbCommand CreateDbCommand() { return new OleDbCommand("", this); }
    }

    public sealed class OleDbCommand : DbCommand
    {
        readonly SqliteCommand inner = new SqliteCommand();
        readonly OleDbParameterCollection parameters;
        OleDbConnection connection;

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            parameters = new OleDbParameterCollection(inner.Parameters);
            CommandText = cmdText;
            this.connection = connection;
        }

        public new OleDbParameterCollection Parameters { get { return parameters; } }

        public override string CommandText { get; set; }
        public override int CommandTimeout { get; set; }
        public override CommandType CommandType { get; set; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }

        protected override DbConnection DbConnection
        {
            get { return connection; }
            set { connection = (OleDbConnection)value; }
        }

        protected override DbParameterCollection DbParameterCollection { get { return inner.Parameters; } }
        protected override DbTransaction DbTransaction { get; set; }

        SqliteCommand Ready()
        {
            inner.Connection = connection == null ? null : connection.inner;
            inner.CommandText = CommandText;
            return inner;
        }

        public override int ExecuteNonQuery() { return Ready().ExecuteNonQuery(); }
        public override object ExecuteScalar() { return Ready().ExecuteScalar(); }
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return Ready().ExecuteReader(behavior); }
        public override void Prepare() { }
        public override void Cancel() { inner.Cancel(); }
        protected override DbParameter CreateDbParameter() { return inner.CreateParameter(); }
    }

    /// <summary>
    /// The parameters of one command. As in OleDb, names play no part: the n-th parameter added
    /// fills the n-th ? marker.
    /// </summary>
    public sealed class OleDbParameterCollection
    {
        readonly SqliteParameterCollection inner;

        internal OleDbParameterCollection(SqliteParameterCollection inner) { this.inner = inner; }

        /// <summary>Date is the one type the Cashier names.</summary>
        public OleDbParameter Add(string parameterName, OleDbType oleDbType)
        {
            SqliteParameter p = new SqliteParameter(DbType.DateTime);
            inner.Add(p);
            return new OleDbParameter(p);
        }

        public void AddWithValue(string parameterName, object value)
        {
            inner.Add(new SqliteParameter { Value = value });
        }
    }

    public sealed class OleDbParameter
    {
        readonly SqliteParameter inner;

        internal OleDbParameter(SqliteParameter inner) { this.inner = inner; }

        public object Value { set { inner.Value = value; } }
    }

    public enum OleDbType
    {
        Date = 7,
    }

    public sealed class OleDbDataAdapter : DbDataAdapter
    {
        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
        {
            base.SelectCommand = new OleDbCommand(selectCommandText, selectConnection);
        }

        public new OleDbCommand SelectCommand
        {
            get { return (OleDbCommand)base.SelectCommand; }
        }
    }
}
