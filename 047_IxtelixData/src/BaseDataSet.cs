using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Resources;
using Ixtelix.Core;
using Ixtelix.Data.Core;
using Ixtelix.Data.Info;
using Ixtelix.Entity.DBShema;

namespace Ixtelix.Data
{
    /// <summary>
    /// Connection, transaction, SQL statements and table schemas of one database. A subclass
    /// supplies the provider adapters (LoadFromTable, StoreTable, Execute*), its SQL and schema
    /// resources and the stamping of rows before they are stored (PrepareRowItems).
    /// </summary>
    public abstract class BaseDataSet : INotifyPropertyChanged, INotifyPropertyChanging
    {
        private readonly object _lock = new object();
        private readonly Dictionary<string, DataTable> _schemas = new Dictionary<string, DataTable>(StringComparer.OrdinalIgnoreCase);
        private ProviderName _providerName;
        private string _connectionString;
        private DbConnection _connection;
        private DbTransaction _transaction;
        private int _transactionLevel;
        private bool _transactionOpenedConnection;
        private string _dbdfFilePath;
        private DBVersion _dbdfVersion;
        private SysDBInfo _sysDBInfo;

        public event PropertyChangedEventHandler PropertyChanged;
        public event PropertyChangingEventHandler PropertyChanging;

        /// <summary>Raised by DestroyDS: the managers drop their cached tables.</summary>
        internal event EventHandler Destroyed;

        protected BaseDataSet()
        {
        }

        #region Connection

        public ProviderName ProviderName => _providerName;

        public string ConnectionString => _connectionString;

        public DbConnection Connection => _connection;

        /// <summary>The running transaction, or Nothing.</summary>
        public DbTransaction Transaction => _transaction;

        internal void SetConnection(ProviderName providerName, string connectionString)
        {
            lock (_lock)
            {
                if (_transaction != null) throw new InvalidOperationException("Die Verbindung kann während einer Transaktion nicht gewechselt werden.");
                _connection?.Dispose();
                _sysDBInfo?.Dispose();
                _sysDBInfo = null;
                OnPropertyChanging(nameof(ConnectionString));
                _providerName = providerName;
                _connectionString = connectionString;
                _connection = DbProviderExtensions.CreateDbConnection(providerName, connectionString);
                OnPropertyChanged(nameof(ConnectionString));
            }
            DestroyDS();
        }

        /// <summary>
        /// The database's info table (application versions, imported files), on the data set's
        /// provider and connection string.
        /// </summary>
        public SysDBInfo SysDBInfo => _sysDBInfo ?? (_sysDBInfo = new SysDBInfo(_providerName, _connectionString));

        private DbConnection GetOpenableConnection()
        {
            return _connection ?? throw new InvalidOperationException("Es wurde keine Datenbankverbindung gesetzt (SetConnection).");
        }

        #endregion

        #region Schema definition file

        /// <summary>Path of the schema definition file (.dbdf); setting it drops the loaded schema version.</summary>
        public string DbdfFilePath
        {
            get => _dbdfFilePath;
            set
            {
                if (string.Equals(_dbdfFilePath, value)) return;
                _dbdfFilePath = value;
                _dbdfVersion = null;
                OnPropertyChanged(nameof(DbdfFilePath));
            }
        }

        /// <summary>The latest version of the schema definition, read from DbdfFilePath on first use.</summary>
        public DBVersion DbdfVersion
        {
            get
            {
                if (_dbdfVersion is null && !string.IsNullOrWhiteSpace(_dbdfFilePath) && File.Exists(_dbdfFilePath))
                    _dbdfVersion = ReadDbdf(_dbdfFilePath);
                return _dbdfVersion;
            }
        }

        /// <summary>Reads the schema definition from the bytes of a resource.</summary>
        public void LoadDbdfFromResx(byte[] dbdfData)
        {
            if (dbdfData == null) throw new ArgumentNullException(nameof(dbdfData));
            string tempFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".dbdf");
            try
            {
                File.WriteAllBytes(tempFile, dbdfData);
                _dbdfVersion = ReadDbdf(tempFile);
            }
            finally
            {
                if (File.Exists(tempFile)) File.Delete(tempFile);
            }
        }

        private static DBVersion ReadDbdf(string path)
        {
            var dbdf = new DBDefinitionFile(path);
            DBVersion last = dbdf.Versions.OrderBy(v => v.Number).LastOrDefault();
            return last?.get_View(true);
        }

        #endregion

        #region Transactions

        /// <summary>
        /// Starts a transaction on the connection, which then stays open until it ends. Nested calls
        /// join the running transaction; only the outermost commit commits.
        /// </summary>
        public void BeginTransaction()
        {
            lock (_lock)
            {
                if (_transaction != null)
                {
                    _transactionLevel++;
                    return;
                }
                DbConnection conn = GetOpenableConnection();
                _transactionOpenedConnection = conn.State != ConnectionState.Open;
                if (_transactionOpenedConnection) conn.Open();
                _transaction = conn.BeginTransaction();
                _transactionLevel = 1;
            }
        }

        public void CommitTransaction()
        {
            lock (_lock)
            {
                if (_transaction == null) return;
                if (--_transactionLevel > 0) return;
                try { _transaction.Commit(); }
                finally { EndTransaction(); }
            }
        }

        /// <summary>Rolls back the whole running transaction, also from a nested level.</summary>
        public void RollbackTransaction()
        {
            lock (_lock)
            {
                if (_transaction == null) return;
                try { _transaction.Rollback(); }
                finally { EndTransaction(); }
            }
        }

        private void EndTransaction()
        {
            _transaction.Dispose();
            _transaction = null;
            _transactionLevel = 0;
            if (_transactionOpenedConnection) _connection.Close();
            _transactionOpenedConnection = false;
        }

        #endregion

        #region Provider adapters (implemented by the data set)

        protected abstract ResourceManager RMSqlStrings { get; }

        protected abstract ResourceManager RMTableSchemas { get; }

        protected abstract DataTable LoadFromTable(DataTable dt, string sql, object conn, object tx, MissingSchemaAction missingSchemaAction, bool acceptChanges);

        protected abstract DataSet LoadFromTable(DataSet ds, string tableName, string sql, object conn, object tx, MissingSchemaAction missingSchemaAction, bool acceptChanges);

        protected abstract bool StoreTable(DataTable dataTable, string sql, ConflictOption conflictOption, object conn, object tx, int sourceIdx);

        protected abstract int ExecuteNonQuery(string sqlStr, object conn, object tx, int commandTimeout);

        protected abstract object ExecuteScalar(string sqlStr, object conn, object tx, int commandTimeout);

        /// <summary>Called with the rows about to be inserted or updated, before they are stored.</summary>
        protected virtual void PrepareRowItems(DataTable table, DataRow[] dataRows)
        {
        }

        #endregion

        #region Public execution

        /// <summary>Loads the result of a statement into the table (a new one when Nothing).</summary>
        public DataTable LoadFromTable(DataTable dt, string sql, MissingSchemaAction missingSchemaAction, bool acceptChanges)
        {
            return LoadFromTable(dt ?? new DataTable(), sql, GetOpenableConnection(), _transaction, missingSchemaAction, acceptChanges);
        }

        public int ExecuteNonQuery(string sql, int commandTimeout)
        {
            return ExecuteNonQuery(sql, GetOpenableConnection(), _transaction, commandTimeout);
        }

        public object ExecuteScalar(string sql, int commandTimeout)
        {
            return ExecuteScalar(sql, GetOpenableConnection(), _transaction, commandTimeout);
        }

        /// <summary>
        /// Runs a query in the running transaction. When the connection was closed, closing the
        /// reader closes it again. The command is disposed at once (the reader keeps its statement),
        /// not left to the finalizer, which would free an ODBC statement in the midst of another.
        /// </summary>
        public DbDataReader ExecuteReader(string sql, int commandTimeout)
        {
            DbConnection conn = GetOpenableConnection();
            bool opened = conn.State != ConnectionState.Open;
            if (opened) conn.Open();
            using (DbCommand cmd = conn.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.CommandTimeout = commandTimeout;
                cmd.Transaction = _transaction;
                return cmd.ExecuteReader(opened ? CommandBehavior.CloseConnection : CommandBehavior.Default);
            }
        }

        /// <summary>
        /// Runs a statement in the running transaction with the values as parameters; {0}, {1}, …
        /// in the statement mark them. A binary value (or Nothing) is passed as binary.
        /// </summary>
        internal object ExecuteWithParameters(string sqlFormat, bool scalar, params object[] values)
        {
            DbConnection conn = GetOpenableConnection();
            bool opened = conn.State != ConnectionState.Open;
            if (opened) conn.Open();
            try
            {
                using (DbCommand cmd = conn.CreateCommand())
                {
                    var markers = new object[values.Length];
                    for (int i = 0; i < values.Length; i++)
                    {
                        DbParameter p = cmd.CreateParameter();
                        p.ParameterName = "@p" + i;
                        if (values[i] == null || values[i] is byte[]) p.DbType = DbType.Binary;
                        p.Value = values[i] ?? DBNull.Value;
                        cmd.Parameters.Add(p);
                        markers[i] = _providerName == ProviderName.Sql ? p.ParameterName : "?";
                    }
                    cmd.CommandText = string.Format(CultureInfo.InvariantCulture, sqlFormat, markers);
                    cmd.Transaction = _transaction;
                    return scalar ? cmd.ExecuteScalar() : cmd.ExecuteNonQuery();
                }
            }
            finally
            {
                if (opened) conn.Close();
            }
        }

        #endregion

        #region SQL statements

        /// <summary>
        /// Statement of a table by type from the SQL resource (key "table_type"), formatted with the
        /// arguments. Without a resource entry, CompanyWhere and FinYearWhere compare the column with
        /// argument 0 and 1 (when given) and the other types give Nothing.
        /// </summary>
        protected virtual string GetSqlStatment(string tableName, SqlStringTypes type, object[] args)
        {
            string format = GetSqlResource(tableName + "_" + type);
            if (format == null)
            {
                int argCount = args?.Length ?? 0;
                if (type == SqlStringTypes.CompanyWhere && argCount >= 1) format = "[CompanyNr] = {0}";
                else if (type == SqlStringTypes.FinYearWhere && argCount >= 2) format = "[FinYearNr] = {1}";
                else return null;
            }
            return FormatSql(format, args);
        }

        /// <summary>Named statement of a table from the SQL resource (key "table_suffix"), formatted with the arguments.</summary>
        protected virtual string GetSqlStatment(string tableName, string customSuffix, object[] args)
        {
            string key = tableName + "_" + customSuffix;
            string format = GetSqlResource(key) ?? throw new InvalidOperationException(string.Format("Das SQL-Statement \"{0}\" wurde nicht gefunden.", key));
            return FormatSql(format, args);
        }

        private string GetSqlResource(string key)
        {
            try
            {
                return RMSqlStrings?.GetString(key, CultureInfo.InvariantCulture);
            }
            catch (MissingManifestResourceException)
            {
                return null;
            }
        }

        /// <summary>Each argument becomes an SQL literal of its own type before it is put in.</summary>
        private static string FormatSql(string format, object[] args)
        {
            if (args == null || args.Length == 0) return format;
            object[] literals = args.Select(a => (object)SqlSringHelper.SqlGetValueString(a, a?.GetType())).ToArray();
            return string.Format(CultureInfo.InvariantCulture, format, literals);
        }

        internal DataTable Load(DataTable dt, string sql, object conn)
        {
            return LoadFromTable(dt, sql, conn ?? GetOpenableConnection(), _transaction, MissingSchemaAction.Add, true);
        }

        internal string GetStatement(string tableName, SqlStringTypes type, object[] args) => GetSqlStatment(tableName, type, args);

        internal string GetStatement(string tableName, string customSuffix, object[] args) => GetSqlStatment(tableName, customSuffix, args);

        #endregion

        #region Tables

        /// <summary>Rows a list added, saved or not, until deleted: each list of their table finds them by key.</summary>
        internal readonly HashSet<DataRowObject> AddedRows = new HashSet<DataRowObject>();

        /// <summary>Held while AddedRows is read or changed: 035 DBLogger adds its detail rows on a thread of its own.</summary>
        internal static readonly object AddedRowsLock = new object();

        /// <summary>
        /// Empty table with the columns of an entity's table: the row type's own schema, else the
        /// entry of the schema resource, else the columns the database returns. Keys and unique
        /// columns come from the entity's metadata. Cached per table until DestroyDS.
        /// </summary>
        internal DataTable GetTableSchema(Type rowType, DataTable rowSchema)
        {
            string dbTableName = rowType.GetDBTableName();
            lock (_schemas)
            {
                if (_schemas.TryGetValue(dbTableName, out DataTable cached)) return cached;
            }
            DataTable schema = rowSchema?.Clone();
            if (schema == null)
            {
                string xsd = null;
                try { xsd = RMTableSchemas?.GetString(rowType.GetDataTableName(), CultureInfo.InvariantCulture); }
                catch (MissingManifestResourceException) { }
                if (!string.IsNullOrWhiteSpace(xsd))
                {
                    schema = new DataTable(dbTableName) { Locale = CultureInfo.InvariantCulture };
                    using (var reader = new StringReader(xsd)) schema.ReadXmlSchema(reader);
                }
            }
            if (schema == null)
            {
                schema = LoadFromTable(new DataTable(dbTableName) { Locale = CultureInfo.InvariantCulture },
                    "SELECT * FROM " + Brackets(dbTableName) + " WHERE 1 = 0", MissingSchemaAction.Add, true);
            }
            ApplyMetadata(schema, EntityInfo.Get(rowType));
            lock (_schemas) _schemas[dbTableName] = schema;
            return schema;
        }

        private static void ApplyMetadata(DataTable schema, EntityInfo info)
        {
            if (schema.PrimaryKey.Length == 0)
            {
                string[] keys = info.PrimaryKeys.Length > 0 ? info.PrimaryKeys : new[] { "Key" };
                DataColumn[] pk = keys.Select(k => schema.Columns[k]).ToArray();
                if (pk.All(c => c != null)) schema.PrimaryKey = pk;
            }
            var holder = new DataSet { EnforceConstraints = false };
            holder.Tables.Add(schema);
            foreach (DataColumn col in schema.Columns)
            {
                if (info.IsUnique(col.ColumnName) && !col.Unique && !schema.PrimaryKey.Contains(col)) col.Unique = true;
            }
            holder.Tables.Remove(schema);
        }

        /// <summary>A copy of a table schema that may hold rows breaking its unique columns (e.g. one CompanyNr per year).</summary>
        internal static DataTable NewTable(DataTable schema)
        {
            DataTable table = schema.Clone();
            new DataSet { EnforceConstraints = false }.Tables.Add(table);
            return table;
        }

        /// <summary>
        /// Stores the changes of the rows (inserted, changed or deleted) of one table, after
        /// PrepareRowItems stamped the inserted and changed ones. The caller accepts them.
        /// </summary>
        internal bool StoreRows(DataTable table, IList<DataRow> rows, string dbTableName, ConflictOption conflictOption)
        {
            if (rows.Count == 0) return true;
            DataRow[] prepared = rows.Where(r => r.RowState == DataRowState.Added || r.RowState == DataRowState.Modified).ToArray();
            PrepareRowItems(table, prepared);
            DataTable changes = NewTable(table);
            foreach (DataRow row in rows) changes.ImportRow(row);
            return StoreTable(changes, "SELECT * FROM " + Brackets(dbTableName), conflictOption, GetOpenableConnection(), _transaction, -1);
        }

        internal static string Brackets(string name) => "[" + name + "]";

        /// <summary>Drops the cached table schemas; managers on this data set drop their tables.</summary>
        protected void DestroyDS()
        {
            ClearSchemas();
            Destroyed?.Invoke(this, EventArgs.Empty);
        }

        internal void ClearSchemas()
        {
            lock (_schemas) _schemas.Clear();
        }

        #endregion

        #region Property notification

        protected virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected virtual void OnPropertyChanging(string propertyName)
        {
            PropertyChanging?.Invoke(this, new PropertyChangingEventArgs(propertyName));
        }

        /// <summary>Notifies the named properties, or every property when no name is given.</summary>
        protected void OnPropertyChanged(params string[] propertyNames)
        {
            foreach (string name in propertyNames.DefaultIfEmpty(string.Empty)) OnPropertyChanged(name);
        }

        protected void OnPropertyChanging(params string[] propertyNames)
        {
            foreach (string name in propertyNames.DefaultIfEmpty(string.Empty)) OnPropertyChanging(name);
        }

        #endregion
    }
}
