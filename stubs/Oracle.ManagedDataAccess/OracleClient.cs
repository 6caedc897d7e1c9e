// A stand-in for Oracle's managed client (Oracle.ManagedDataAccess.Client, not served for net48 here).
// No Oracle server can be reached from this build: opening a connection fails with an OracleException as
// an unreachable listener does, so every command and adapter fails where the real client would
// reach the server.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleException : DbException
    {
        internal OracleException(int number, string message) : base(message, number)
        {
            Number = number;
        }

        public int Number { get; }
    }

    public sealed class OracleConnection : DbConnection
    {
        public OracleConnection() { }

        public OracleConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        public override string ConnectionString { get; set; }
        public override string Database => "";
        public override string DataSource => new DbConnectionStringBuilder { ConnectionString = ConnectionString ?? "" }.TryGetValue("Data Source", out var ds) ? ds.ToString() : "";
        public override string ServerVersion => throw new InvalidOperationException("Connection is not open.");
        /// <summary>
        /// State is always Closed, because Open never succeeds and Close has nothing to undo,
        /// unlike the real client, which reports Open after connecting.
        /// </summary>
        public override ConnectionState State => ConnectionState.Closed;

        /// <summary>
        /// Open throws whatever the connection string holds, while the real client connects to the
        /// listener named by Data Source. A DbDataAdapter.Fill on a closed connection opens it
        /// first, so adapters fail here with ORA-12541.
        /// </summary>
        public override void Open() =>
            throw new OracleException(12541, $"ORA-12541: Cannot connect. No listener for '{DataSource}' (no Oracle server can be reached from this stand-in client).");

        public override void Close() { }
        public override void ChangeDatabase(string databaseName) => throw new InvalidOperationException("Connection is not open.");
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) => throw new InvalidOperationException("Connection is not open.");
        public new OracleCommand CreateCommand() => new OracleCommand { Connection = this };
        protected override DbCommand CreateDbCommand() => CreateCommand();
    }

    public sealed class OracleCommand : DbCommand
    {
        public OracleCommand() { }

        public OracleCommand(string commandText, OracleConnection connection)
        {
            CommandText = commandText;
            Connection = connection;
        }

        public override string CommandText { get; set; }
        public bool BindByName { get; set; }
        public override int CommandTimeout { get; set; }
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        public new OracleConnection Connection { get; set; }
        public new OracleParameterCollection Parameters { get; } = new OracleParameterCollection();

        protected override DbConnection DbConnection
        {
            get => Connection;
            set => Connection = (OracleConnection)value;
        }

        protected override DbParameterCollection DbParameterCollection => Parameters;
        protected override DbTransaction DbTransaction { get; set; }

        public override void Cancel() { }
        public override void Prepare() => throw RequireOpen();
        protected override DbParameter CreateDbParameter() => new OracleParameter();
        /// <summary>
        /// Execution on a connection that is not open throws InvalidOperationException, as the real
        /// client does. Because no connection ever opens in this stub, every execute throws.
        /// </summary>
        public override int ExecuteNonQuery() => throw RequireOpen();
        public override object ExecuteScalar() => throw RequireOpen();
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) => throw RequireOpen();

        // The connection can never be open here, so a command has no server to run on.
        private Exception RequireOpen() =>
            Connection == null
                ? new InvalidOperationException("Connection property has not been initialized.")
                : (Exception)new InvalidOperationException("Connection must be open for this operation.");
    }

    public sealed class OracleDataAdapter : DbDataAdapter
    {
        public OracleDataAdapter(OracleCommand selectCommand)
        {
            SelectCommand = selectCommand;
        }

        public OracleDataAdapter(string selectCommandText, OracleConnection selectConnection)
            : this(new OracleCommand(selectCommandText, selectConnection)) { }
    }

    /// <summary>The Oracle column types a parameter is bound as.</summary>
    public enum OracleDbType { Varchar2, Date, Byte, Int16, Int32, Int64, Decimal, Double, Boolean }

    public sealed class OracleParameter : DbParameter
    {
        public OracleParameter() { }

        public OracleParameter(string parameterName, object obj)
        {
            ParameterName = parameterName;
            Value = obj;
        }

        public override DbType DbType { get; set; } = DbType.String;
        public OracleDbType OracleDbType { get; set; } = OracleDbType.Varchar2;
        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;
        public override bool IsNullable { get; set; }
        public override string ParameterName { get; set; }
        public override int Size { get; set; }
        public override string SourceColumn { get; set; }
        public override bool SourceColumnNullMapping { get; set; }
        public override object Value { get; set; }
        public override void ResetDbType() => DbType = DbType.String;
    }

    public sealed class OracleParameterCollection : DbParameterCollection
    {
        private readonly List<DbParameter> _items = new List<DbParameter>();

        public OracleParameter Add(OracleParameter parameter)
        {
            _items.Add(parameter);
            return parameter;
        }

        public override int Count => _items.Count;
        public override object SyncRoot => ((ICollection)_items).SyncRoot;
        public override int Add(object value) { _items.Add((DbParameter)value); return _items.Count - 1; }
        public override void AddRange(Array values) { foreach (var v in values) Add(v); }
        public override void Clear() => _items.Clear();
        public override bool Contains(object value) => _items.Contains((DbParameter)value);
        public override bool Contains(string value) => IndexOf(value) >= 0;
        public override void CopyTo(Array array, int index) => ((ICollection)_items).CopyTo(array, index);
        public override IEnumerator GetEnumerator() => _items.GetEnumerator();
        public override int IndexOf(object value) => _items.IndexOf((DbParameter)value);
        public override int IndexOf(string parameterName) => _items.FindIndex(p => p.ParameterName == parameterName);
        public override void Insert(int index, object value) => _items.Insert(index, (DbParameter)value);
        public override void Remove(object value) => _items.Remove((DbParameter)value);
        public override void RemoveAt(int index) => _items.RemoveAt(index);
        public override void RemoveAt(string parameterName) => _items.RemoveAt(IndexOf(parameterName));
        protected override DbParameter GetParameter(int index) => _items[index];
        protected override DbParameter GetParameter(string parameterName) => _items[IndexOf(parameterName)];
        protected override void SetParameter(int index, DbParameter value) => _items[index] = value;
        protected override void SetParameter(string parameterName, DbParameter value) => _items[IndexOf(parameterName)] = value;
    }
}
