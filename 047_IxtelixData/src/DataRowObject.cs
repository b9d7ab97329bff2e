using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;
using Ixtelix.Core;

namespace Ixtelix.Data
{
    /// <summary>
    /// An entity row: its properties read and write the columns of a data row (GetRowValue,
    /// SetRowValue), it keeps its related objects and child lists (GetRelObject, SetRelObject),
    /// tracks its changes and saves, deletes and cancels them through its table's data set.
    /// A row created on its own keeps its values until a table takes it in (AddNew, Add).
    /// </summary>
    public abstract class DataRowObject : DataErrorInfo, IDataRowObject, INotifyPropertyChanged, INotifyPropertyChanging, IEditableObject, IDisposable
    {
        private DataRow _row;
        private Dictionary<string, object> _pending;
        private ITableOwner _table;
        private readonly Dictionary<string, object> _relObjects = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private bool _collectingErrors;
        private bool _checkingChildren;

        public event PropertyChangedEventHandler PropertyChanged;
        public event PropertyChangingEventHandler PropertyChanging;
        public event EventHandler<SavingCancelEventArgs> BeforeSaving;
        public event EventHandler<SavingEventArgs> AfterSaving;
        public event EventHandler<SavingCancelEventArgs> BeforeCancelling;
        public event EventHandler<SavingEventArgs> AfterCancelling;
        public event EventHandler<RelCollectionChangedEventArgs> RelCollectionChanged;

        protected DataRowObject()
        {
        }

        /// <summary>While True, saving skips SaveReferenceData and DeleteReferenceData of every row.</summary>
        public static bool NoUpdateReferenceData { get; set; }

        /// <summary>False: a property written calls neither OnPropertyChanging nor OnPropertyChanged, so the row's own change handling stays quiet and no events are raised.</summary>
        public bool RaiseChangeEvents { get; set; } = true;

        #region Row binding

        internal DataRow Row => _row;

        internal ITableOwner Owner => _table;

        /// <summary>The values a new row got in its table before anything was set (see DataTableObject.AddNew).</summary>
        internal Dictionary<string, object> NewRowDefaults { get; set; }

        /// <summary>
        /// Binds the object to its row in a table. Values set before (e.g. by the constructor) are
        /// written into a new row; a row read from the database keeps its stored values.
        /// </summary>
        internal void Attach(ITableOwner table, DataRow row)
        {
            _table = table;
            _row = row;
            if (_pending != null && row.RowState != DataRowState.Detached && row.RowState != DataRowState.Added) _pending = null;
            if (_pending != null)
            {
                foreach (var kvp in _pending)
                {
                    DataColumn col = row.Table.Columns[kvp.Key];
                    if (col != null) row[col] = ValueConverter.ToColumn(kvp.Value, col);
                }
                _pending = null;
            }
            SetManagerObject(table.ManagerObject);
        }

        internal virtual void SetManagerObject(object manager)
        {
        }

        /// <summary>Schema of the row's table; Nothing lets the data set read it from its resources or the database.</summary>
        protected virtual DataTable TableSchema => null;

        internal DataTable GetTableSchema() => TableSchema;

        /// <summary>The table holding this row; Nothing for a row not yet in a table.</summary>
        protected IDataTableObject MyCollection => _table as IDataTableObject;

        /// <summary>The data set of the table holding this row; Nothing for a row not yet in a table.</summary>
        public BaseDataSet DataSet => _table?.DataSet;

        #endregion

        #region Values

        internal object GetStoredValue(string fieldName)
        {
            if (_row == null)
                return _pending != null && _pending.TryGetValue(fieldName, out object v) ? v : null;
            DataColumn col = _row.Table.Columns[fieldName];
            if (col == null) return null;
            if (_row.RowState == DataRowState.Deleted)
                return _row.HasVersion(DataRowVersion.Original) ? _row[col, DataRowVersion.Original] : null;
            if (_row.RowState == DataRowState.Detached && !_row.HasVersion(DataRowVersion.Default))
                return null;
            return _row[col];
        }

        /// <summary>The column's value in the property's type; the type's default ("" for text) when it is empty.</summary>
        protected T GetRowValue<T>(string fieldName)
        {
            return GetRowValue(fieldName, typeof(T) == typeof(string) ? (T)(object)string.Empty : default(T));
        }

        /// <summary>The column's value in the property's type; defaultValue when it is empty.</summary>
        protected T GetRowValue<T>(string fieldName, T defaultValue)
        {
            return ValueConverter.To(GetStoredValue(fieldName), defaultValue);
        }

        /// <summary>
        /// Writes a column when the value differs (an empty Guid or "" on an empty column does not: it
        /// reads back the same, so the column stays NULL) and notifies the property of that name. A cached
        /// related object named by relPropertyName (the row the column refers to) is dropped and
        /// notified as well.
        /// </summary>
        protected virtual void SetRowValue<T>(string fieldName, T value, string relPropertyName = null)
        {
            object current = ValueConverter.ToType(GetStoredValue(fieldName), typeof(T));
            if (Equals(current, value) || (current == null && (value is Guid g && g == Guid.Empty || value is string s && s.Length == 0))) return;

            if (RaiseChangeEvents) OnPropertyChanging(fieldName);
            if (_row == null)
            {
                if (_pending == null) _pending = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                _pending[fieldName] = value;
            }
            else
            {
                DataColumn col = _row.Table.Columns[fieldName] ?? throw new ArgumentException(string.Format("Die Spalte \"{0}\" gibt es in der Tabelle \"{1}\" nicht.", fieldName, _row.Table.TableName), nameof(fieldName));
                _row[col] = ValueConverter.ToColumn(value, col);
            }
            if (!string.IsNullOrEmpty(relPropertyName))
            {
                RemoveRelObject(relPropertyName);
                if (RaiseChangeEvents) OnPropertyChanged(relPropertyName);
            }
            if (RaiseChangeEvents) OnPropertyChanged(fieldName);
        }

        /// <summary>
        /// Reads a binary column, e.g. a logo: from the database for a stored row, else the value
        /// set on the new row; Nothing when empty.
        /// </summary>
        public byte[] ReadBinaryData(string fieldName)
        {
            if (!IsStored) return GetStoredValue(fieldName) as byte[];
            var values = new List<object>();
            string where = KeyCondition(values);
            return DataSet.ExecuteWithParameters("SELECT " + BaseDataSet.Brackets(fieldName) + " FROM " + BaseDataSet.Brackets(GetType().GetDBTableName()) + " WHERE " + where, true, values.ToArray()) as byte[];
        }

        /// <summary>
        /// Writes a binary column (Nothing empties it): a stored row is written at once, in the
        /// running transaction, and stays unchanged; a new row stores it with its next Save.
        /// </summary>
        public bool WriteBinaryData(string fieldName, byte[] data)
        {
            if (!IsStored)
            {
                SetRowValue(fieldName, data);
                return true;
            }
            var values = new List<object> { data };
            string where = KeyCondition(values);
            DataSet.ExecuteWithParameters("UPDATE " + BaseDataSet.Brackets(GetType().GetDBTableName()) + " SET " + BaseDataSet.Brackets(fieldName) + " = {0} WHERE " + where, false, values.ToArray());
            DataColumn col = _row.Table.Columns[fieldName];
            if (col != null)
            {
                bool unchanged = _row.RowState == DataRowState.Unchanged && !_row.HasVersion(DataRowVersion.Proposed);
                _row[col] = (object)data ?? DBNull.Value;
                if (unchanged) _row.AcceptChanges();
            }
            return true;
        }

        /// <summary>True for a row that is in the database (loaded or saved, not deleted).</summary>
        private bool IsStored => _row != null && _table != null && (_row.RowState == DataRowState.Unchanged || _row.RowState == DataRowState.Modified);

        /// <summary>"[k] = {i}" for each key column of the row, its stored value added to values.</summary>
        private string KeyCondition(List<object> values)
        {
            DataColumn[] pk = _row.Table.PrimaryKey;
            if (pk.Length == 0) throw new InvalidOperationException(string.Format("Die Tabelle \"{0}\" hat keinen Primärschlüssel.", _row.Table.TableName));
            var parts = new List<string>();
            foreach (DataColumn col in pk)
            {
                values.Add(_row.HasVersion(DataRowVersion.Original) ? _row[col, DataRowVersion.Original] : _row[col]);
                parts.Add(BaseDataSet.Brackets(col.ColumnName) + " = {" + (values.Count - 1) + "}");
            }
            return string.Join(" AND ", parts);
        }

        /// <summary>
        /// VB callers compare rows with = and &lt;&gt;; that means the same row object, as Is does.
        /// </summary>
        public static bool operator ==(DataRowObject left, DataRowObject right) => ReferenceEquals(left, right);

        public static bool operator !=(DataRowObject left, DataRowObject right) => !ReferenceEquals(left, right);

        public override bool Equals(object obj) => ReferenceEquals(this, obj);

        public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);

        /// <summary>Primary key fields with their (original) values.</summary>
        public Dictionary<string, object> GetPkValuesWithFldName()
        {
            var result = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            IEnumerable<string> keys = _row != null && _row.Table.PrimaryKey.Length > 0
                ? _row.Table.PrimaryKey.Select(c => c.ColumnName)
                : EntityInfo.Get(GetType()).PrimaryKeys;
            foreach (string key in keys) result.Add(key, GetStoredValue(key));
            return result;
        }

        /// <summary>
        /// A new row of the given type with the values of this one, its manager and a new key (a Guid
        /// key at once, so rows added to the copy's child lists refer to it before a table takes it
        /// in, e.g. 079 CopyDocHdr; other keys when a table takes it in). Related objects and child
        /// lists are not copied.
        /// </summary>
        public T ShallowCopy<T>() where T : DataRowObject, new()
        {
            var copy = new T();
            CopyValuesTo(copy);
            return copy;
        }

        /// <summary>A new row of this row's type with its values but its key, see <see cref="ShallowCopy{T}"/>.</summary>
        public object ShallowCopy()
        {
            var copy = (DataRowObject)Activator.CreateInstance(GetType(), true);
            CopyValuesTo(copy);
            return copy;
        }

        private void CopyValuesTo(DataRowObject copy)
        {
            var keys = new HashSet<string>(GetPkValuesWithFldName().Keys, StringComparer.OrdinalIgnoreCase);
            IEnumerable<string> fields = _row != null
                ? _row.Table.Columns.Cast<DataColumn>().Select(c => c.ColumnName)
                : (IEnumerable<string>)_pending?.Keys ?? new string[0];
            copy._pending = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            if (_table != null) copy.SetManagerObject(_table.ManagerObject);
            var info = EntityInfo.Get(copy.GetType());
            foreach (string key in keys)
            {
                Type propType = info.GetProperty(copy.GetType(), key)?.PropertyType;
                if (propType == typeof(Guid) || propType == typeof(Guid?)) copy._pending[key] = Guid.NewGuid();
            }
            foreach (string field in fields.Where(f => !keys.Contains(f)).ToList())
            {
                object value = GetStoredValue(field);
                if (value != null && !(value is DBNull)) copy._pending[field] = value;
            }
        }

        #endregion

        #region Related objects

        /// <summary>A cached related object; the name defaults to the calling property's name.</summary>
        protected T GetRelObject<T>([CallerMemberName] string name = null)
        {
            return _relObjects.TryGetValue(name, out object obj) && obj is T typed ? typed : default(T);
        }

        protected object GetRelObject(string name)
        {
            return _relObjects.TryGetValue(name, out object obj) ? obj : null;
        }

        /// <summary>Caches a related object; changes of a cached collection are raised as RelCollectionChanged.</summary>
        protected void SetRelObject<T>(string name, T obj)
        {
            SetRelObject(name, (object)obj);
        }

        protected void SetRelObject(string name, object obj)
        {
            RemoveRelObject(name);
            if (obj == null) return;
            _relObjects[name] = obj;
            if (obj is INotifyCollectionChanged coll) coll.CollectionChanged += OnRelCollectionChanged;
        }

        /// <summary>Drops a cached related object; with dispose, a disposable one is disposed.</summary>
        protected void RemoveRelObject(string name, bool dispose = false)
        {
            if (_relObjects.TryGetValue(name, out object old))
            {
                if (old is INotifyCollectionChanged coll) coll.CollectionChanged -= OnRelCollectionChanged;
                _relObjects.Remove(name);
                if (dispose && old is IDisposable disposable) disposable.Dispose();
            }
        }

        /// <summary>The child lists cached with SetRelObject.</summary>
        internal List<IDataTableObject> ChildTables => _relObjects.Values.OfType<IDataTableObject>().ToList();

        /// <summary>True when a cached child list, or a child list of one of its rows, has changes.</summary>
        internal bool HasChildChanges
        {
            get
            {
                if (_checkingChildren) return false;
                _checkingChildren = true;
                try
                {
                    return ChildTables.Any(t => t.HasChanges || (t as ITableOwner)?.HasChildChanges == true);
                }
                finally
                {
                    _checkingChildren = false;
                }
            }
        }

        /// <summary>Drops all cached related objects and child lists; with dispose, disposable ones are disposed.</summary>
        public void ResetRelObjects(bool dispose = false)
        {
            foreach (string name in _relObjects.Keys.ToList()) RemoveRelObject(name, dispose);
        }

        private void OnRelCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            string name = _relObjects.FirstOrDefault(kvp => ReferenceEquals(kvp.Value, sender)).Key;
            if (name != null) RelCollectionChanged?.Invoke(this, new RelCollectionChangedEventArgs(name, e));
        }

        #endregion

        #region State

        /// <summary>True for a row not yet stored.</summary>
        public bool IsNew => _row == null || _row.RowState == DataRowState.Added;

        public bool IsDeleted => _row != null && _row.RowState == DataRowState.Deleted;

        public bool HasChanges
        {
            get
            {
                if (_row == null) return true;
                if (_row.RowState == DataRowState.Detached) return false;
                return _row.RowState != DataRowState.Unchanged || _row.HasVersion(DataRowVersion.Proposed);
            }
        }

        /// <summary>True while the row is new or has changes not yet saved.</summary>
        protected bool Editing => HasChanges;

        /// <summary>A new row with no value in any column but its keys.</summary>
        public bool IsEmptyRow
        {
            get
            {
                if (!IsNew) return false;
                var info = EntityInfo.Get(GetType());
                var keys = new HashSet<string>(info.Members.Where(m => m.IsPrimaryKey || m.IsForeignKey).Select(m => m.FieldName), StringComparer.OrdinalIgnoreCase);
                IEnumerable<KeyValuePair<string, object>> values = _row == null
                    ? (IEnumerable<KeyValuePair<string, object>>)_pending ?? new KeyValuePair<string, object>[0]
                    : _row.Table.Columns.Cast<DataColumn>().Select(c => new KeyValuePair<string, object>(c.ColumnName, _row[c]));
                return values.Where(kvp => !keys.Contains(kvp.Key))
                             .All(kvp => kvp.Value == null || kvp.Value is DBNull || (kvp.Value is string s && s.Length == 0)
                                         || (NewRowDefaults != null && NewRowDefaults.TryGetValue(kvp.Key, out object d) && Equals(d, kvp.Value)));
            }
        }

        #endregion

        #region Save, delete, cancel

        /// <summary>
        /// Stores the row's changes: BeforeSaving, then Validating (or DeleteReferenceData for a
        /// deleted row), the row itself and SaveReferenceData, and after them the changes of the
        /// child lists the row has cached (SetRelObject; tables only, never parent rows), all in
        /// one transaction. So a window that saves only its row also stores the links added to
        /// the row's lists (lead's decision). False when a handler cancels or a check fails, the
        /// children's too; the errors are in GetRelErrorMsgs.
        /// </summary>
        public virtual bool Save(bool enableRefCollectionUpdater = false)
        {
            if (!HasChanges && !HasChildChanges) return true;
            if (_table == null) throw new InvalidOperationException("Der Datensatz gehört zu keiner Tabelle und kann nicht gespeichert werden.");
            return RowStore.Save(new[] { this });
        }

        /// <summary>Marks the row deleted and takes it out of its table; Save removes it from the database.</summary>
        public virtual bool Delete()
        {
            if (IsDeleted) return true;
            if (_row == null)
            {
                _pending = null;
                return true;
            }
            bool wasNew = _row.RowState == DataRowState.Added;
            if (_row.HasVersion(DataRowVersion.Proposed)) _row.CancelEdit();
            _row.Delete();
            _table?.OnRowDeleted(this, wasNew);
            OnPropertyChanged(nameof(IsDeleted));
            return true;
        }

        /// <summary>Discards the changes since the last save; a new row leaves its table.</summary>
        public virtual bool Cancel()
        {
            var args = new SavingCancelEventArgs();
            BeforeCancelling?.Invoke(this, args);
            if (args.Cancel) return false;

            bool wasNew = IsNew;
            bool wasDeleted = IsDeleted;
            if (_row == null) _pending = null;
            else if (_row.RowState != DataRowState.Detached)
            {
                if (_row.HasVersion(DataRowVersion.Proposed)) _row.CancelEdit();
                _row.RejectChanges();
            }
            _table?.OnRowCancelled(this, wasNew, wasDeleted);
            foreach (string name in _relObjects.Where(kvp => !(kvp.Value is INotifyCollectionChanged)).Select(kvp => kvp.Key).ToList())
                RemoveRelObject(name);
            ClearErrors();
            OnPropertyChanged(string.Empty);
            OnAfterCancellingCore();
            return true;
        }

        protected virtual void OnAfterCancellingCore()
        {
            AfterCancelling?.Invoke(this, new SavingEventArgs());
        }

        protected virtual void OnBeforeSaving(SavingCancelEventArgs savingCancelEventArgs)
        {
            BeforeSaving?.Invoke(this, savingCancelEventArgs);
        }

        internal void RaiseBeforeSaving(SavingCancelEventArgs e) => OnBeforeSaving(e);

        internal void RaiseAfterSaving() => AfterSaving?.Invoke(this, new SavingEventArgs());

        internal bool RunValidating() => Validating();

        internal bool RunSaveReferenceData() => SaveReferenceData();

        internal bool RunDeleteReferenceData() => DeleteReferenceData();

        /// <summary>Stores dependent data after the row was stored.</summary>
        protected abstract bool SaveReferenceData();

        /// <summary>Removes dependent data before the row is deleted.</summary>
        protected abstract bool DeleteReferenceData();

        #endregion

        #region Errors

        /// <summary>An error of a field is also set on the column of the row.</summary>
        internal override void OnColumnError(string errorMessage, string fieldName)
        {
            if (_row != null && fieldName != null && _row.Table.Columns.Contains(fieldName) && _row.RowState != DataRowState.Deleted)
                _row.SetColumnError(fieldName, errorMessage);
        }

        internal override void ClearErrors()
        {
            base.ClearErrors();
            if (_row != null && _row.RowState != DataRowState.Detached) _row.ClearErrors();
        }

        internal override string GetPropertyName(string fieldName) => EntityInfo.Get(GetType()).GetProperty(GetType(), fieldName)?.Name ?? fieldName;

        /// <summary>
        /// Errors of this row (checked again when it has changes) and of its cached child lists.
        /// </summary>
        public ErrorMsgDictionary GetRelErrorMsgs()
        {
            var result = new ErrorMsgDictionary();
            if (_collectingErrors) return result;
            _collectingErrors = true;
            try
            {
                if (HasChanges && !IsDeleted)
                {
                    ClearErrors();
                    Validating();
                }
                foreach (var kvp in ErrorMsgs) result[GetType().Name + "." + kvp.Key] = kvp.Value;
                foreach (object rel in _relObjects.Values.ToList())
                {
                    if (rel is IDataTableObject table) result.AddRange(table.GetRelErrorMsgs());
                }
            }
            finally
            {
                _collectingErrors = false;
            }
            return result;
        }

        #endregion

        #region Editing and notification

        public virtual void BeginEdit()
        {
            if (_row != null && (_row.RowState == DataRowState.Added || _row.RowState == DataRowState.Modified || _row.RowState == DataRowState.Unchanged))
                _row.BeginEdit();
        }

        public virtual void EndEdit()
        {
            if (_row != null && _row.HasVersion(DataRowVersion.Proposed)) _row.EndEdit();
        }

        public virtual void CancelEdit()
        {
            if (_row != null && _row.HasVersion(DataRowVersion.Proposed)) _row.CancelEdit();
        }

        protected virtual void OnPropertyChanged(string propertyName)
        {
            if (RaiseChangeEvents) PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected virtual void OnPropertyChanging(string propertyName)
        {
            if (RaiseChangeEvents) PropertyChanging?.Invoke(this, new PropertyChangingEventArgs(propertyName));
        }

        #endregion

        /// <summary>Releases the cached related objects; the row's data stays.</summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
                foreach (string name in _relObjects.Keys.ToList()) RemoveRelObject(name);
        }
    }

    /// <summary>An entity row that knows the manager of its table.</summary>
    public abstract class DataRowObject<TManager> : DataRowObject
    {
        private TManager _manager;

        protected DataRowObject()
        {
        }

        public TManager Manager => _manager;

        internal override void SetManagerObject(object manager)
        {
            if (manager is TManager typed) _manager = typed;
        }
    }
}
