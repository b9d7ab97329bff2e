using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Ixtelix.Data
{
    /// <summary>The table side that a row object reports to.</summary>
    internal interface ITableOwner
    {
        BaseDataSet DataSet { get; }
        object ManagerObject { get; }
        void OnRowDeleted(DataRowObject row, bool wasNew);
        void OnRowCancelled(DataRowObject row, bool wasNew, bool wasDeleted);
        void OnRowStored(DataRowObject row, bool wasDeleted);
        void ClearData(bool dispose);
        bool HasChildChanges { get; }
    }

    /// <summary>Saving of a set of rows, shared by rows and tables.</summary>
    internal static class RowStore
    {
        /// <summary>Rows whose save is running; a save they start again (e.g. through a child) leaves them out.</summary>
        [ThreadStatic]
        private static HashSet<DataRowObject> _saving;

        /// <summary>
        /// Runs the hooks of every changed row (BeforeSaving; Validating, which refuses a row it
        /// leaves with a column error, or DeleteReferenceData),
        /// stores the rows per table, runs SaveReferenceData and saves the rows' cached child
        /// lists, all in one transaction. The rows are accepted once the transaction is committed.
        /// </summary>
        public static bool Save(IEnumerable<DataRowObject> rows)
        {
            if (_saving == null) _saving = new HashSet<DataRowObject>();
            List<DataRowObject> all = rows.Where(r => r != null && r.Owner != null && !_saving.Contains(r)).Distinct().ToList();
            List<DataRowObject> changed = all.Where(r => r.HasChanges).ToList();
            List<DataRowObject> parents = all.Where(r => !r.IsDeleted && r.HasChildChanges).ToList();
            if (changed.Count == 0 && parents.Count == 0) return true;

            foreach (DataRowObject row in changed)
            {
                row.EndEdit();
                var args = new SavingCancelEventArgs();
                row.RaiseBeforeSaving(args);
                if (args.Cancel) return false;
            }
            bool valid = true;
            foreach (DataRowObject row in changed.Where(r => !r.IsDeleted))
            {
                row.ClearErrors();
                if (!row.RunValidating() || row.HasErrors) valid = false;
            }
            if (!valid) return false;

            BaseDataSet ds = (changed.FirstOrDefault() ?? parents[0]).DataSet;
            var deleted = changed.Where(r => r.IsDeleted).ToList();
            var running = changed.Union(parents).Where(r => _saving.Add(r)).ToList();
            ds.BeginTransaction();
            try
            {
                if (!DataRowObject.NoUpdateReferenceData && deleted.Any(r => !r.RunDeleteReferenceData()))
                {
                    ds.RollbackTransaction();
                    return false;
                }
                foreach (var group in changed.Where(r => r.Row.RowState != DataRowState.Detached && r.Row.RowState != DataRowState.Unchanged).GroupBy(r => r.Row.Table))
                {
                    Type type = group.First().GetType();
                    var meta = EntityInfo.Get(type).ClassMetadata;
                    if (!ds.StoreRows(group.Key, group.Select(r => r.Row).ToList(), type.GetDBTableName(), meta?.ConflictOption ?? ConflictOption.OverwriteChanges))
                    {
                        ds.RollbackTransaction();
                        return false;
                    }
                }
                if (!DataRowObject.NoUpdateReferenceData && changed.Where(r => !deleted.Contains(r)).Any(r => !r.RunSaveReferenceData()))
                {
                    ds.RollbackTransaction();
                    return false;
                }
                if (changed.Union(parents).Where(r => !deleted.Contains(r)).SelectMany(r => r.ChildTables).Any(t => !t.Save(false)))
                {
                    ds.RollbackTransaction();
                    return false;
                }
                ds.CommitTransaction();
            }
            catch
            {
                ds.RollbackTransaction();
                throw;
            }
            finally
            {
                foreach (DataRowObject row in running) _saving.Remove(row);
            }

            foreach (DataRowObject row in changed)
            {
                bool wasDeleted = deleted.Contains(row);
                if (row.Row.RowState != DataRowState.Detached) row.Row.AcceptChanges();
                row.Owner.OnRowStored(row, wasDeleted);
                row.RaiseAfterSaving();
            }
            return true;
        }
    }
}
