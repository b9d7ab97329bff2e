/*
 * Connects a data set and caches the tables and helper managers built on it. SetConnection first
 * tests the connection, can then run the external migration tool, and only after both succeed
 * switches the data set, calls Init and raises ConnectionStringChanged. Switching the data set
 * raises its Destroyed event, which this manager handles by dropping its cached collections, so
 * Init and later calls start with empty caches. Cached collections that report changes have them
 * passed on as RelCollectionChanged, carrying the key they are cached under.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using Ixtelix.Data.Core;
using Ixtelix.Entity.DBShema;

namespace Ixtelix.Data
{
    /// <summary>
    /// Base of the managers: the connection of their data set (with schema migration), and the
    /// caches of their tables (collections) and of other managers.
    /// </summary>
    public abstract class BaseManager<TDataSet> : INotifyPropertyChanged, INotifyPropertyChanging
        where TDataSet : BaseDataSet
    {
        private readonly TDataSet _ds;
        /// <summary>
        /// Keys ignore case, so "Invoice" and "invoice" name the same cached collection; the same
        /// holds for _managers.
        /// </summary>
        private readonly Dictionary<string, object> _collections = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, object> _managers = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public event PropertyChangedEventHandler PropertyChanged;
        public event PropertyChangingEventHandler PropertyChanging;
        public event EventHandler<RelCollectionChangedEventArgs> RelCollectionChanged;
        public event EventHandler<ConnectionStringEventArgs> ConnectionStringChanged;

        protected BaseManager(TDataSet ds)
        {
            _ds = ds ?? throw new ArgumentNullException(nameof(ds));
            // When the data set drops its schemas (DestroyDS, e.g. on a new connection), every
            // cached table is removed without being disposed and loads again on next use.
            _ds.Destroyed += (s, e) => ResetCollections(false);
        }

        protected TDataSet DS => _ds;

        public ProviderName ProviderName => _ds.ProviderName;

        public string ConnectionString => _ds.ConnectionString;

        #region Connection

        /// <summary>
        /// Connects the data set. With options, the migration tool (DBMigration.exe beside the
        /// program) first brings the database to the schema version. False when the database
        /// cannot be reached or the migration fails.
        /// </summary>
        public bool SetConnection(ProviderName provider, string connectionString, DBMigrationOptions options)
        {
            Exception connException = null;
            // A failed test logs the message and returns before the data set is touched, so the
            // previous connection stays in place.
            if (!DbProviderExtensions.TestConnection(provider, connectionString, ref connException))
            {
                Trace.WriteLine("SetConnection: " + connException?.Message);
                return false;
            }
            // Migration runs before the switch; if it fails, the data set keeps its old connection
            // as well.
            if (options != null && !RunMigration(provider, connectionString, options)) return false;
            // Throws while a transaction runs on the data set; otherwise its Destroyed event
            // clears this manager's collections before Init is called.
            _ds.SetConnection(provider, connectionString);
            Init();
            OnConnectionStringChanged(new ConnectionStringEventArgs(provider, connectionString));
            return true;
        }

        /// <summary>Runs after the data set is connected.</summary>
        protected virtual void Init()
        {
        }

        protected virtual void OnConnectionStringChanged(ConnectionStringEventArgs e)
        {
            ConnectionStringChanged?.Invoke(this, e);
        }

        /// <summary>
        /// Starts the migration tool and waits for it. Exit codes: 0 migrated, 1 already current;
        /// 2 cancelled, 3 database newer than the schema, -1 error.
        /// </summary>
        private static bool RunMigration(ProviderName provider, string connectionString, DBMigrationOptions options)
        {
            // Falls back to this assembly's folder when there is no entry assembly; the tool and
            // its working directory both come from that folder.
            string programDir = Path.GetDirectoryName((Assembly.GetEntryAssembly() ?? typeof(BaseManager<TDataSet>).Assembly).Location);
            string exe = Path.Combine(programDir, "DBMigration.exe");
            string tempDir = null;
            string dbdfPath = options.DBShemaFilePath;
            try
            {
                // Bytes take precedence over DBShemaFilePath; they go to a fresh temp folder that
                // the finally block deletes with everything in it.
                if (options.DBShemaFileData != null)
                {
                    tempDir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
                    Directory.CreateDirectory(tempDir);
                    dbdfPath = Path.Combine(tempDir, "DBShema.dbdf");
                    File.WriteAllBytes(dbdfPath, options.DBShemaFileData);
                }
                // This exception is not caught here, so it leaves SetConnection instead of making
                // it return false.
                if (string.IsNullOrWhiteSpace(dbdfPath) || !File.Exists(dbdfPath))
                    throw new FileNotFoundException("Die Schemadatei für die DB-Migration wurde nicht gefunden.", dbdfPath);

                // Provider and connection string each go in one quoted argument, so spaces and
                // semicolons in the connection string reach the tool intact.
                var args = new List<string> { Quote(dbdfPath), Quote("-provider:" + provider), Quote("-conn:" + connectionString) };
                if (!string.IsNullOrWhiteSpace(options.LogDirPath)) args.Add(Quote("-log:" + options.LogDirPath));
                if (options.RelNoCheck) args.Add("-relnocheck");
                if (options.NoRelations) args.Add("-norel");
                if (options.Silent) args.Add("-silent");

                var start = new ProcessStartInfo(exe, string.Join(" ", args)) { UseShellExecute = false, WorkingDirectory = programDir };
                int exitCode;
                using (Process process = Process.Start(start))
                {
                    // Waits without a timeout, so SetConnection blocks for as long as the tool
                    // runs.
                    process.WaitForExit();
                    exitCode = process.ExitCode;
                }
                // Exit codes 0 and 1 both count as success; 3 gets its own log message and any
                // other code the generic one, and all of them return false.
                if (exitCode != 0 && exitCode != 1)
                {
                    Trace.WriteLine(exitCode == 3
                        ? "SetConnection: Die Datenbank ist neuer als das Schema (DB-Migration Exit-Code 3)."
                        : "SetConnection: DB-Migration fehlgeschlagen (Exit-Code " + exitCode + ").");
                    return false;
                }
                // Records the highest version number in the schema file, so callers can read it
                // from the options after a successful call.
                options.ShemaVersionNr = new DBDefinitionFile(dbdfPath).Versions.Max(v => v.Number);
                return true;
            }
            finally
            {
                if (tempDir != null && Directory.Exists(tempDir)) Directory.Delete(tempDir, true);
            }
        }

        /// <summary>
        /// Escapes inner quotes with a backslash: a"b becomes "a\"b".
        /// </summary>
        private static string Quote(string arg) => "\"" + arg.Replace("\"", "\\\"") + "\"";

        #endregion

        #region Collections and managers

        protected object GetCollection(string key)
        {
            return _collections.TryGetValue(key, out object obj) ? obj : null;
        }

        protected T GetCollection<T>(string key)
        {
            // A missing key and a value of another type both give default(T).
            return GetCollection(key) is T typed ? typed : default(T);
        }

        /// <summary>Caches a table; its changes are raised as RelCollectionChanged with the key.</summary>
        protected void SetCollection(string key, object collection)
        {
            // An earlier collection under the key is unsubscribed but not disposed; passing null
            // only removes it.
            RemoveCollection(key, false);
            if (collection == null) return;
            _collections[key] = collection;
            // Only collections that notify changes lead to RelCollectionChanged.
            if (collection is INotifyCollectionChanged coll) coll.CollectionChanged += OnCollectionChanged;
        }

        protected void SetCollection<T>(string key, T collection)
        {
            SetCollection(key, (object)collection);
        }

        protected void RemoveCollection(string key, bool dispose)
        {
            if (!_collections.TryGetValue(key, out object old)) return;
            _collections.Remove(key);
            if (old is INotifyCollectionChanged coll) coll.CollectionChanged -= OnCollectionChanged;
            if (dispose && old is IDisposable disposable) disposable.Dispose();
        }

        /// <summary>Empties the cached tables and the data set's table schemas; the tables load again on next use.</summary>
        protected void ClearAllDataTables(bool dispose)
        {
            // Schemas are cleared first so that tables filling again read their schema anew; the
            // entries stay cached, and only those implementing ITableOwner are emptied.
            _ds.ClearSchemas();
            foreach (object table in _collections.Values.ToList())
                (table as ITableOwner)?.ClearData(dispose);
        }

        /// <summary>Drops all cached tables; they load again on next use.</summary>
        public void ResetCollections(bool dispose)
        {
            // Keys are copied because RemoveCollection changes the dictionary while it is being
            // walked.
            foreach (string key in _collections.Keys.ToList()) RemoveCollection(key, dispose);
        }

        private void OnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Looks up the key by reference with a linear scan; a collection cached under two keys
            // reports only the first key found.
            string key = _collections.FirstOrDefault(kvp => ReferenceEquals(kvp.Value, sender)).Key;
            if (key != null) RelCollectionChanged?.Invoke(this, new RelCollectionChangedEventArgs(key, e));
        }

        protected T GetManager<T>(string key)
        {
            return _managers.TryGetValue(key, out object obj) && obj is T typed ? typed : default(T);
        }

        protected void SetManager(string key, object manager)
        {
            // Null removes the entry, so a later GetManager gives default(T).
            if (manager == null) _managers.Remove(key);
            else _managers[key] = manager;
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

        #endregion
    }
}
