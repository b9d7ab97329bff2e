using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;
using Ixtelix.Core;
using Ixtelix.DataAdapter;

namespace Ixtelix.Data
{
    /// <summary>
    /// A table of entity rows. It loads on first use, by SQL built from the entity metadata and
    /// the data set's statements: the filter goes into the SQL when the entity filters on the
    /// server (else it applies in memory), and tables with CompanyNr or FinYearNr columns load the
    /// current company and year only. A list built from other rows (getList, filteredList, list)
    /// holds rows of another table. Adding, removing, saving and cancelling go through the rows.
    /// </summary>
    public abstract class DataTableObject<T> : ObservableCollection<T>, IDataTableObject, ITableOwner, IDisposable,
        IList<T>, ICollection<T>, IEnumerable<T>, IList, ICollection, IEnumerable, IReadOnlyList<T>, IReadOnlyCollection<T>
        where T : DataRowObject, new()
    {
        private object[] _dbArgs;
        private string _filter;
        private string _ownFilter;
        private string _sort;
        private bool _noLoadData;
        private bool _filterInMemory;
        private string _sqlSuffix;
        private bool _noCompanyFilter;
        private bool _isLoaded;
        private bool _readingList;
        private bool _bulkImport;
        private bool _suppressRowDelete;
        private DataTable _dataTable;
        private Dictionary<string, object> _newRowDefaults;
        private Func<IEnumerable<T>> _getList;
        private DataTableObject<T> _sourceList;
        private readonly List<T> _originalList = new List<T>();
        private readonly List<T> _deletedItems = new List<T>();
        private readonly Dictionary<DataRow, T> _rowMap = new Dictionary<DataRow, T>();
        private readonly Dictionary<string, object> _parentObjs = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The collection's property changes, open to any listener.</summary>
        public new event PropertyChangedEventHandler PropertyChanged
        {
            add { base.PropertyChanged += value; }
            remove { base.PropertyChanged -= value; }
        }

        public event EventHandler FilledOriginalList;
        public event EventHandler DataReloaded;
        public event AddingNewEventHandler AddingNew;
        public event EventHandler<SavingCancelEventArgs> BeforeSaving;
        public event EventHandler<SavingEventArgs> AfterSaving;

        #region Constructors

        /// <summary>A table whose load settings are given later through Init.</summary>
        protected DataTableObject()
        {
        }

        protected DataTableObject(object[] dbArgs, string filterExpression, string sort, bool noLoadData, bool filterInMemory)
        {
            Init(dbArgs, filterExpression, sort, noLoadData, filterInMemory, null, false);
        }

        /// <summary>A list of the rows getList returns from sourceList, built again when the source reloads.</summary>
        protected DataTableObject(Func<IEnumerable<T>> getList, string sort, DataTableObject<T> sourceList)
        {
            _getList = getList ?? throw new ArgumentNullException(nameof(getList));
            _sort = sort;
            SetSource(sourceList);
        }

        /// <summary>A list of given rows of sourceList.</summary>
        protected DataTableObject(IEnumerable<T> filteredList, string sort, DataTableObject<T> sourceList)
        {
            _sort = sort;
            SetSource(sourceList);
            SetList(filteredList);
        }

        [Obsolete]
        protected DataTableObject(IEnumerable<T> list) : this(list, (string)null)
        {
        }

        [Obsolete]
        protected DataTableObject(IEnumerable<T> list, string sort)
        {
            _sort = sort;
            SetList(list);
        }

        private void SetSource(DataTableObject<T> sourceList)
        {
            _sourceList = sourceList;
            if (sourceList != null) sourceList.FilledOriginalList += (s, e) => { if (_getList != null && !_readingList) { Load(); DataReloaded?.Invoke(this, EventArgs.Empty); } };
        }

        private void SetList(IEnumerable<T> list)
        {
            _isLoaded = true;
            _originalList.AddRange(list ?? Enumerable.Empty<T>());
            ApplyView();
        }

        /// <summary>
        /// Load settings: server arguments of the statement, filter, sort (Nothing: the entity's
        /// default sort), no loading until Requery, filter in memory even when the entity filters on
        /// the server, a named statement of the SQL resource instead of the default select, and no
        /// company and year restriction.
        /// </summary>
        protected void Init(object[] dbArgs, string filterExpression, string sort, bool noLoadData, bool filterInMemory, string sqlSuffix, bool noCompanyFilter)
        {
            _dbArgs = dbArgs;
            _filter = filterExpression;
            _ownFilter = filterExpression;
            _sort = sort;
            _noLoadData = noLoadData;
            _filterInMemory = filterInMemory;
            _sqlSuffix = sqlSuffix;
            _noCompanyFilter = noCompanyFilter;
            _isLoaded = false;
        }

        #endregion

        #region Overridables

        protected abstract object Connection { get; }

        protected abstract BaseDataSet DataSet { get; }

        internal virtual object ManagerObject => null;

        BaseDataSet ITableOwner.DataSet => DataSet;

        object ITableOwner.ManagerObject => ManagerObject;

        #endregion

        #region Loading

        private EntityClassMetadataAttribute Metadata =>
            (EntityClassMetadataAttribute)Attribute.GetCustomAttribute(GetType(), typeof(EntityClassMetadataAttribute)) ?? EntityInfo.Get(typeof(T)).ClassMetadata;

        private bool FiltersOnServer => _getList == null && _sourceList == null && !_filterInMemory && (Metadata?.FilteringOnServer ?? false);

        private void EnsureLoaded()
        {
            if (!_isLoaded) Load();
        }

        private DataTable EnsureDataTable()
        {
            if (_dataTable == null)
                _dataTable = BaseDataSet.NewTable(DataSet.GetTableSchema(typeof(T), new T().GetTableSchema()));
            return _dataTable;
        }

        private void Load()
        {
            _isLoaded = true;
            if (_getList != null)
            {
                // A source that loads while it is read here announces its rows; this read takes them.
                List<T> list;
                _readingList = true;
                try { list = (_getList() ?? Enumerable.Empty<T>()).ToList(); }
                finally { _readingList = false; }
                _originalList.Clear();
                _originalList.AddRange(list);
                ApplyView();
                FilledOriginalList?.Invoke(this, EventArgs.Empty);
                return;
            }
            if (_sourceList != null) return;

            BaseDataSet ds = DataSet;
            DataTable schema = ds.GetTableSchema(typeof(T), new T().GetTableSchema());
            DataTable table = BaseDataSet.NewTable(schema);
            if (!_noLoadData) ds.Load(table, BuildSelect(ds, schema), Connection);

            _dataTable = table;
            _rowMap.Clear();
            _originalList.Clear();
            _deletedItems.Clear();
            foreach (DataRow row in table.Rows)
            {
                var item = new T();
                item.Attach(this, row);
                _rowMap[row] = item;
                _originalList.Add(item);
            }
            ApplyView();
            FilledOriginalList?.Invoke(this, EventArgs.Empty);
        }

        private string BuildSelect(BaseDataSet ds, DataTable schema)
        {
            string dataTableName = typeof(T).GetDataTableName();
            string sql = string.IsNullOrWhiteSpace(_sqlSuffix)
                ? ds.GetStatement(dataTableName, SqlStringTypes.SelectAll, _dbArgs)
                : ds.GetStatement(dataTableName, _sqlSuffix, _dbArgs);
            bool named = sql != null;
            if (!named) sql = "SELECT * FROM " + BaseDataSet.Brackets(typeof(T).GetDBTableName());

            var where = new List<string>();
            if (FiltersOnServer && !string.IsNullOrWhiteSpace(_filter)) where.Add("(" + _filter + ")");
            if (!_noCompanyFilter)
            {
                if (IsStampColumn(schema, "CompanyNr")) where.Add(ds.GetStatement(dataTableName, SqlStringTypes.CompanyWhere, null));
                if (IsStampColumn(schema, "FinYearNr")) where.Add(ds.GetStatement(dataTableName, SqlStringTypes.FinYearWhere, null));
            }
            where.RemoveAll(string.IsNullOrWhiteSpace);
            if (where.Count == 0) return sql;
            string condition = string.Join(" AND ", where);
            return named ? "SELECT * FROM (" + sql + ") AS [q] WHERE " + condition : sql + " WHERE " + condition;
        }

        /// <summary>Company and year columns that the data set stamps on every row it stores.</summary>
        private static bool IsStampColumn(DataTable schema, string name)
        {
            DataColumn col = schema.Columns[name];
            return col != null && !col.Unique && !col.IgnoreAutoFill();
        }

        /// <summary>Shows the loaded rows that pass an in-memory filter, in the sort order.</summary>
        private void ApplyView()
        {
            IEnumerable<T> visible = _originalList;
            if (!FiltersOnServer && !string.IsNullOrWhiteSpace(_filter))
            {
                var matching = new HashSet<DataRow>(_originalList.Where(i => i.Row != null).Select(i => i.Row.Table).Distinct().SelectMany(t => t.Select(_filter)));
                visible = visible.Where(i => i.Row == null || matching.Contains(i.Row));
            }
            visible = SortItems(visible.ToList(), _sort ?? Metadata?.DefaultSort);
            Items.Clear();
            foreach (T item in visible) Items.Add(item);
            OnPropertyChanged(new PropertyChangedEventArgs("Count"));
            OnPropertyChanged(new PropertyChangedEventArgs("Item[]"));
            OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
        }

        /// <summary>Sorts by a DataView-style expression ("DateEnd DESC, Nr") over columns or properties.</summary>
        private static IEnumerable<T> SortItems(List<T> items, string sort)
        {
            if (string.IsNullOrWhiteSpace(sort) || items.Count < 2) return items;
            IOrderedEnumerable<T> ordered = null;
            foreach (string part in sort.Split(','))
            {
                string[] words = part.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (words.Length == 0) continue;
                string name = words[0].Trim('[', ']');
                bool desc = words.Length > 1 && words[1].Equals("DESC", StringComparison.OrdinalIgnoreCase);
                Func<T, object> key = item => SortValue(item, name);
                ordered = ordered == null
                    ? (desc ? items.OrderByDescending(key, SortComparer.Instance) : items.OrderBy(key, SortComparer.Instance))
                    : (desc ? ordered.ThenByDescending(key, SortComparer.Instance) : ordered.ThenBy(key, SortComparer.Instance));
            }
            return (IEnumerable<T>)ordered ?? items;
        }

        private static object SortValue(T item, string name)
        {
            if (item.Row != null && item.Row.Table.Columns.Contains(name)) return item.GetStoredValue(name);
            return typeof(T).GetProperty(name)?.GetValue(item);
        }

        private sealed class SortComparer : IComparer<object>
        {
            public static readonly SortComparer Instance = new SortComparer();

            public int Compare(object x, object y)
            {
                bool xNull = x == null || x is DBNull, yNull = y == null || y is DBNull;
                if (xNull || yNull) return xNull == yNull ? 0 : (xNull ? -1 : 1);
                if (x is string sx && y is string sy) return string.Compare(sx, sy, StringComparison.CurrentCultureIgnoreCase);
                return Comparer<object>.Default.Compare(x, y);
            }
        }

        /// <summary>
        /// Loads the rows that pass the filter (in the SQL when the entity filters on the server),
        /// in the sort order (Nothing: the default sort); also a table created without loading.
        /// Without a filter all rows load.
        /// </summary>
        public void Select(string filterExpression = null, string sort = null)
        {
            _filter = filterExpression;
            _sort = sort;
            _noLoadData = false;
            Load();
            if (_getList == null && _sourceList != null) ApplyView();
            OnPropertyChanged(nameof(Filter));
            OnPropertyChanged(nameof(Sort));
            DataReloaded?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Filters and sorts the loaded rows again (a list of other rows asks for them again).</summary>
        public void Refresh()
        {
            if (!_isLoaded) return;
            if (_getList != null) Load();
            else ApplyView();
        }

        /// <summary>Loads the table again; changes not saved are lost.</summary>
        public void Requery()
        {
            Requery(true);
        }

        /// <summary>Loads the table again; without force, a table not loaded yet only loads on its next use.</summary>
        public void Requery(bool force)
        {
            if (!force && !_isLoaded)
            {
                _noLoadData = false;
                return;
            }
            _noLoadData = false;
            if (_sourceList != null) _sourceList.Requery();
            else Load();
            DataReloaded?.Invoke(this, EventArgs.Empty);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Filter expression (DataView syntax, e.g. "[IsActive] = 1"); a change filters again, within
        /// the filter the table was created with (a child list keeps to its parent's rows).
        /// </summary>
        public string Filter
        {
            get => _filter;
            set
            {
                if (!string.IsNullOrWhiteSpace(_ownFilter) && value != _ownFilter)
                    value = string.IsNullOrWhiteSpace(value) ? _ownFilter : "(" + _ownFilter + ") AND (" + value + ")";
                if (string.Equals(_filter, value)) return;
                _filter = value;
                if (_isLoaded)
                {
                    if (FiltersOnServer) Requery();
                    else ApplyView();
                }
                OnPropertyChanged(nameof(Filter));
            }
        }

        /// <summary>Sort expression (e.g. "DateEnd DESC"); a change sorts again.</summary>
        public string Sort
        {
            get => _sort;
            set
            {
                if (string.Equals(_sort, value)) return;
                _sort = value;
                if (_isLoaded) ApplyView();
                OnPropertyChanged(nameof(Sort));
            }
        }

        /// <summary>All loaded rows, also those the in-memory filter hides.</summary>
        public ReadOnlyCollection<T> OriginalList
        {
            get
            {
                EnsureLoaded();
                return _originalList.AsReadOnly();
            }
        }

        public Type ItemType => typeof(T);

        /// <summary>The manager of the table (Nothing for a table without one).</summary>
        public object Manager => ManagerObject;

        public bool HasChanges => _isLoaded && (Items.Any(i => i != null && i.HasChanges) || _deletedItems.Any(i => i.IsDeleted));

        /// <summary>True when the last check of a row found errors.</summary>
        public bool HasErrors => _isLoaded && Items.Any(i => i != null && i.HasErrors);

        /// <summary>False: adding, removing and reloading announce no collection changes.</summary>
        public bool RaiseListChangedEvents { get; set; } = true;

        /// <summary>False: the table raises no PropertyChanged events.</summary>
        public bool RaiseChangeEvents { get; set; } = true;

        #endregion

        #region Parent objects

        /// <summary>The parent object of a child list; the name defaults to the calling property's name.</summary>
        protected TParent GetParentObj<TParent>([CallerMemberName] string name = null)
        {
            return _parentObjs.TryGetValue(name, out object obj) && obj is TParent typed ? typed : default(TParent);
        }

        protected object GetParentObj(string name)
        {
            return _parentObjs.TryGetValue(name, out object obj) ? obj : null;
        }

        protected void SetParentObj<TParent>(string name, TParent obj)
        {
            SetParentObj(name, (object)obj);
        }

        protected void SetParentObj(string name, object obj)
        {
            if (obj == null) _parentObjs.Remove(name);
            else _parentObjs[name] = obj;
        }

        #endregion

        #region Finding, adding, removing

        /// <summary>The first row whose column holds the value (compared in the value's type; text ignores case).</summary>
        public T FindItem(string fieldName, object value)
        {
            EnsureLoaded();
            if (value == null || value is DBNull) return null;
            DataColumn[] pk = _dataTable?.PrimaryKey;
            if (pk != null && pk.Length == 1 && string.Equals(pk[0].ColumnName, fieldName, StringComparison.OrdinalIgnoreCase))
            {
                object key;
                try { key = ValueConverter.ToColumn(value, pk[0]); }
                catch (Exception ex) when (ex is FormatException || ex is InvalidCastException) { return null; }
                if (key is DBNull) return null;
                DataRow row = _dataTable.Rows.Find(key);
                // A row not in this list's table may be a row another list of the table added.
                if (row == null) lock (BaseDataSet.AddedRowsLock) return DataSet?.AddedRows.OfType<T>().FirstOrDefault(i => ValueConverter.AreEqual(i.GetStoredValue(fieldName), key));
                return row != null && _rowMap.TryGetValue(row, out T found) && Items.Contains(found) ? found : null;
            }
            return Items.FirstOrDefault(i => i != null && ValueConverter.AreEqual(i.GetStoredValue(fieldName), value));
        }

        /// <summary>The row with the primary key value; Nothing when none has it.</summary>
        public T Find(object key)
        {
            EnsureLoaded();
            DataColumn[] pk = _dataTable?.PrimaryKey;
            string keyField = pk != null && pk.Length == 1 ? pk[0].ColumnName : EntityInfo.Get(typeof(T)).PrimaryKeys.FirstOrDefault() ?? "Key";
            return FindItem(keyField, key);
        }

        /// <summary>
        /// Adds a new row. AddingNew may hand in the object to add; new Guid keys are filled in.
        /// </summary>
        public T AddNew()
        {
            EnsureLoaded();
            var args = new AddingNewEventArgs();
            AddingNew?.Invoke(this, args);
            T item = args.NewObject as T ?? new T();
            if (_sourceList != null) _sourceList.Add(item);
            else AttachNew(item);
            Add(item);
            return item;
        }

        private void AttachNew(T item)
        {
            if (item.Owner != null) return;
            DataTable dt = EnsureDataTable();
            DataRow row = dt.NewRow();
            var defaults = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (var kvp in GetNewRowDefaults(dt))
            {
                object value = kvp.Value ?? DateTime.Now;
                row[kvp.Key] = ValueConverter.ToColumn(value, dt.Columns[kvp.Key]);
                defaults[kvp.Key] = row[kvp.Key];
            }
            item.NewRowDefaults = defaults;
            var info = EntityInfo.Get(typeof(T));
            foreach (DataColumn col in dt.PrimaryKey)
            {
                Type propType = info.GetProperty(typeof(T), col.ColumnName)?.PropertyType;
                if (col.DataType == typeof(Guid) || propType == typeof(Guid) || propType == typeof(Guid?))
                    row[col] = ValueConverter.ToColumn(Guid.NewGuid(), col);
            }
            item.Attach(this, row);
            dt.Rows.Add(row);
            lock (BaseDataSet.AddedRowsLock) DataSet?.AddedRows.Add(item);
            _rowMap[row] = item;
            _originalList.Add(item);
        }

        /// <summary>
        /// Values a new row starts with in the columns whose properties can't hold Nothing (so a
        /// flag never set is stored as False, not as NULL): the schema's default (.dbdf), else the
        /// type's own (False, 0). Nothing stands for now (getdate()); a date or Guid column without
        /// a default stays empty.
        /// </summary>
        private Dictionary<string, object> GetNewRowDefaults(DataTable dt)
        {
            if (_newRowDefaults != null) return _newRowDefaults;
            var result = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            Entity.DBShema.Table dbdfTable = DataSet?.DbdfVersion?.Tables.Find(typeof(T).GetDBTableName());
            foreach (var field in EntityInfo.Get(typeof(T)).ValueFields)
            {
                DataColumn col = dt.Columns[field.Key];
                if (col == null || col.AutoIncrement || dt.PrimaryKey.Contains(col)) continue;
                Entity.DBShema.Column dbCol = dbdfTable?.Columns.Find(col.ColumnName);
                Type type = field.Value;
                if (!string.IsNullOrWhiteSpace(dbCol?.DefaultValueExpression))
                {
                    if (type == typeof(DateTime) && dbCol.DefaultValueExpression.Trim('(', ')', ' ').Equals("getdate", StringComparison.OrdinalIgnoreCase))
                        result[col.ColumnName] = null;
                }
                else if (!string.IsNullOrWhiteSpace(dbCol?.DefaultValue))
                    result[col.ColumnName] = ValueConverter.ToType(dbCol.DefaultValue.Trim('(', ')', '\''), type);
                else if (type != typeof(DateTime) && type != typeof(Guid) && type != typeof(TimeSpan) && type != typeof(DateTimeOffset))
                    result[col.ColumnName] = Activator.CreateInstance(type);
            }
            return _newRowDefaults = result;
        }

        /// <summary>A row added to the list gets its own row in the table unless it already has one.</summary>
        protected override void InsertItem(int index, T item)
        {
            if (!_isLoaded)
            {
                EnsureLoaded();
                index = Items.Count;
            }
            if (item != null && item.Owner == null)
            {
                if (_sourceList != null) _sourceList.Add(item);
                else AttachNew(item);
                // A list built again while the row was attached already holds it.
                if (Items.Contains(item)) return;
                index = Math.Min(index, Items.Count);
            }
            InsertItemCore(index, item);
        }

        protected virtual void InsertItemCore(int index, T item)
        {
            // Giving a row its parent keys (039 tour stops) can build this list again with the row in it.
            if (Items.Contains(item)) return;
            base.InsertItem(Math.Min(index, Items.Count), item);
        }

        /// <summary>A row removed from the list is deleted; Save removes it from the database.</summary>
        protected override void RemoveItem(int index)
        {
            T item = Items[index];
            base.RemoveItem(index);
            if (_suppressRowDelete || item == null || item.IsDeleted) return;
            _suppressRowDelete = true;
            try
            {
                item.Delete();
                if (item.Owner != this && item.IsDeleted) _deletedItems.Add(item);
            }
            finally
            {
                _suppressRowDelete = false;
            }
        }

        /// <summary>Deletes all rows and saves.</summary>
        public bool DeleteAll()
        {
            EnsureLoaded();
            foreach (T item in Items.ToList()) item.Delete();
            return Save(false);
        }

        void ITableOwner.OnRowDeleted(DataRowObject row, bool wasNew)
        {
            var item = (T)row;
            if (!wasNew) _deletedItems.Add(item);
            else if (item.Row != null) _rowMap.Remove(item.Row);
            // A stored row deleted through any list's object of it leaves the added rows too.
            DataColumn[] pk = _dataTable?.PrimaryKey;
            lock (BaseDataSet.AddedRowsLock) DataSet?.AddedRows.RemoveWhere(i => i == item || !wasNew && pk?.Length == 1 && i is T && ValueConverter.AreEqual(i.GetStoredValue(pk[0].ColumnName), item.GetStoredValue(pk[0].ColumnName)));
            _originalList.Remove(item);
            int idx = Items.IndexOf(item);
            if (idx >= 0 && !_suppressRowDelete)
            {
                _suppressRowDelete = true;
                try { RemoveItem(idx); }
                finally { _suppressRowDelete = false; }
            }
        }

        void ITableOwner.OnRowCancelled(DataRowObject row, bool wasNew, bool wasDeleted)
        {
            var item = (T)row;
            if (wasNew)
            {
                lock (BaseDataSet.AddedRowsLock) DataSet?.AddedRows.Remove(item);
                _originalList.Remove(item);
                int idx = Items.IndexOf(item);
                if (idx >= 0)
                {
                    _suppressRowDelete = true;
                    try { RemoveItem(idx); }
                    finally { _suppressRowDelete = false; }
                }
            }
            else if (wasDeleted && _deletedItems.Remove(item))
            {
                _originalList.Add(item);
                base.InsertItem(Items.Count, item);
            }
        }

        /// <summary>Drops the loaded rows; the table loads again on its next use.</summary>
        void ITableOwner.ClearData(bool dispose)
        {
            if (_getList == null && _sourceList == null && _isLoaded)
            {
                _isLoaded = false;
                lock (BaseDataSet.AddedRowsLock) DataSet?.AddedRows.RemoveWhere(i => i.Owner == this);
                _originalList.Clear();
                _deletedItems.Clear();
                _rowMap.Clear();
                if (dispose) _dataTable?.Dispose();
                _dataTable = null;
                Items.Clear();
                OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            }
        }

        bool ITableOwner.HasChildChanges => _isLoaded && Items.Any(i => i != null && !i.IsDeleted && i.HasChildChanges);

        void ITableOwner.OnRowStored(DataRowObject row, bool wasDeleted)
        {
            if (!wasDeleted) return;
            _deletedItems.Remove((T)row);
            if (row.Row != null) _rowMap.Remove(row.Row);
        }

        #endregion

        #region Saving

        /// <summary>
        /// Saves the changes of all rows (added, changed, deleted), and of the child lists they
        /// have cached, in one transaction.
        /// </summary>
        public virtual bool Save(bool enableRefCollectionUpdater = false)
        {
            if (!HasChanges && !((ITableOwner)this).HasChildChanges) return true;
            var args = new SavingCancelEventArgs();
            BeforeSaving?.Invoke(this, args);
            if (args.Cancel) return false;
            _deletedItems.RemoveAll(i => !i.IsDeleted);
            bool ok = RowStore.Save(Items.Concat(_deletedItems).ToList());
            if (ok) AfterSaving?.Invoke(this, new SavingEventArgs());
            return ok;
        }

        /// <summary>Discards the changes of all rows.</summary>
        public virtual bool Cancel()
        {
            if (!_isLoaded) return true;
            foreach (T item in Items.Concat(_deletedItems).Where(i => i != null && i.HasChanges).ToList())
                item.Cancel();
            return true;
        }

        /// <summary>Marks every row changed and saves, so the saving hooks compute their columns again.</summary>
        public bool UpdateColumnsWithExpressionColumn()
        {
            EnsureLoaded();
            foreach (T item in Items)
                if (item.Row != null && item.Row.RowState == DataRowState.Unchanged) item.Row.SetModified();
            return Save(false);
        }

        /// <summary>Adding many rows: the list announces no single changes until EndBulkImport.</summary>
        public void BeginBulkImport()
        {
            EnsureLoaded();
            _bulkImport = true;
        }

        /// <summary>Ends a bulk import, announces the list anew and saves when asked to.</summary>
        public bool EndBulkImport(bool save)
        {
            _bulkImport = false;
            OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            return !save || Save(false);
        }

        protected override void OnCollectionChanged(NotifyCollectionChangedEventArgs e)
        {
            if (_bulkImport || !RaiseListChangedEvents) return;
            base.OnCollectionChanged(e);
        }

        protected override void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            if (RaiseChangeEvents) base.OnPropertyChanged(e);
        }

        public ErrorMsgDictionary GetRelErrorMsgs()
        {
            var result = new ErrorMsgDictionary();
            if (!_isLoaded) return result;
            foreach (T item in Items.Where(i => i != null && i.HasChanges).ToList()) result.AddRange(item.GetRelErrorMsgs());
            return result;
        }

        protected virtual void OnPropertyChanged(string propertyName)
        {
            OnPropertyChanged(new PropertyChangedEventArgs(propertyName));
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing) _dataTable?.Dispose();
        }

        #endregion

        #region List access (loads the table on first use)

        public new int Count
        {
            get
            {
                EnsureLoaded();
                return base.Count;
            }
        }

        public new T this[int index]
        {
            get
            {
                EnsureLoaded();
                return base[index];
            }
            set
            {
                EnsureLoaded();
                base[index] = value;
            }
        }

        public new IEnumerator<T> GetEnumerator()
        {
            EnsureLoaded();
            return base.GetEnumerator();
        }

        public new bool Contains(T item)
        {
            EnsureLoaded();
            return base.Contains(item);
        }

        public new int IndexOf(T item)
        {
            EnsureLoaded();
            return base.IndexOf(item);
        }

        public new void CopyTo(T[] array, int index)
        {
            EnsureLoaded();
            base.CopyTo(array, index);
        }

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();

        int ICollection.Count => Count;

        void ICollection.CopyTo(Array array, int index)
        {
            EnsureLoaded();
            ((ICollection)Items).CopyTo(array, index);
        }

        object IList.this[int index]
        {
            get => this[index];
            set => this[index] = (T)value;
        }

        bool IList.Contains(object value) => value is T item && Contains(item);

        int IList.IndexOf(object value) => value is T item ? IndexOf(item) : -1;

        IDataRowObject IDataTableObject.this[int index] => this[index];

        object IDataTableObject.FindItem(string fieldName, object value) => FindItem(fieldName, value);

        object IDataTableObject.AddNew() => AddNew();

        object IDataTableObject.Find(object key) => Find(key);

        #endregion
    }

    /// <summary>A table of entity rows that belong to a manager.</summary>
    public abstract class DataTableObject<T, TManager> : DataTableObject<T>
        where T : DataRowObject<TManager>, new()
    {
        private TManager _manager;

        protected DataTableObject(TManager manager, object[] dbArgs, string filterExpression, string sort, bool noLoadData, bool filterInMemory)
            : base(dbArgs, filterExpression, sort, noLoadData, filterInMemory)
        {
            _manager = manager;
        }

        /// <summary>A table whose load settings are given later through Init.</summary>
        protected DataTableObject(TManager manager)
        {
            _manager = manager;
        }

        protected DataTableObject(TManager manager, Func<IEnumerable<T>> getList, string sort, DataTableObject<T> sourceList)
            : base(getList, sort, sourceList)
        {
            _manager = manager;
        }

        protected DataTableObject(TManager manager, IEnumerable<T> filteredList, string sort, DataTableObject<T> sourceList)
            : base(filteredList, sort, sourceList)
        {
            _manager = manager;
        }

#pragma warning disable CS0612
        [Obsolete]
        protected DataTableObject(TManager manager, IEnumerable<T> list) : base(list)
        {
            _manager = manager;
        }

        [Obsolete]
        protected DataTableObject(TManager manager, IEnumerable<T> list, string sort) : base(list, sort)
        {
            _manager = manager;
        }
#pragma warning restore CS0612

        public new TManager Manager => _manager;

        internal override object ManagerObject => _manager;

        /// <summary>Load settings, see <see cref="DataTableObject{T}.Init"/>.</summary>
        protected void Init(TManager manager, object[] dbArgs, string filterExpression, string sort, bool noLoadData, bool filterInMemory, string sqlSuffix, bool noCompanyFilter)
        {
            _manager = manager;
            Init(dbArgs, filterExpression, sort, noLoadData, filterInMemory, sqlSuffix, noCompanyFilter);
        }
    }
}
