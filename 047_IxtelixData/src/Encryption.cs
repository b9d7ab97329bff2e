/*
 * Declares abstract row and table bases, each in a plain form and in a form tied to a manager
 * type, that add no members of their own. Every constructor passes its arguments unchanged to the
 * matching DataRowObject or DataTableObject constructor. The generic constraints tie each table
 * base to its row base, so its rows must derive from the matching row class.
 */
using System;
using System.Collections.Generic;

namespace Ixtelix.Data.Encryption
{
    /// <summary>Base of rows whose table schema the subclass supplies (TableSchema).</summary>
    public abstract class DataRowObjectEncryption : DataRowObject
    {
        /// <summary>
        /// Protected and empty, so only subclasses can create rows, and the base constructor does
        /// all of the setup.
        /// </summary>
        protected DataRowObjectEncryption()
        {
        }
    }

    /// <summary>Base of manager rows whose table schema the subclass supplies (TableSchema).</summary>
    public abstract class DataRowObjectEncryption<TManager> : DataRowObject<TManager>
    {
        protected DataRowObjectEncryption()
        {
        }
    }

    /// <summary>Table of <see cref="DataRowObjectEncryption"/> rows.</summary>
    public abstract class DataTableObjectEncryption<T> : DataTableObject<T> where T : DataRowObjectEncryption, new()
    {
        /// <summary>
        /// The new() constraint requires T to have a public parameterless constructor. The load
        /// arguments (database arguments, filter, sort and the two flags) pass through without
        /// checks.
        /// </summary>
        protected DataTableObjectEncryption(object[] dbArgs, string filterExpression, string sort, bool noLoadData, bool filterInMemory)
            : base(dbArgs, filterExpression, sort, noLoadData, filterInMemory)
        {
        }

        /// <summary>
        /// The view overloads hand over a deferred list or an already filtered list, together with
        /// the source table.
        /// </summary>
        protected DataTableObjectEncryption(Func<IEnumerable<T>> getList, string sort, DataTableObject<T> sourceList)
            : base(getList, sort, sourceList)
        {
        }

        protected DataTableObjectEncryption(IEnumerable<T> filteredList, string sort, DataTableObject<T> sourceList)
            : base(filteredList, sort, sourceList)
        {
        }

#pragma warning disable CS0612
        [Obsolete]
        protected DataTableObjectEncryption(IEnumerable<T> list) : base(list)
        {
        }

        [Obsolete]
        protected DataTableObjectEncryption(IEnumerable<T> list, string sort) : base(list, sort)
        {
        }
#pragma warning restore CS0612
    }

    /// <summary>Table of <see cref="DataRowObjectEncryption{TManager}"/> rows.</summary>
    public abstract class DataTableObjectEncryption<T, TManager> : DataTableObject<T, TManager> where T : DataRowObjectEncryption<TManager>, new()
    {
        /// <summary>
        /// Matches the plain table base, with the manager passed first to each base constructor.
        /// </summary>
        protected DataTableObjectEncryption(TManager manager, object[] dbArgs, string filterExpression, string sort, bool noLoadData, bool filterInMemory)
            : base(manager, dbArgs, filterExpression, sort, noLoadData, filterInMemory)
        {
        }

        protected DataTableObjectEncryption(TManager manager) : base(manager)
        {
        }

        protected DataTableObjectEncryption(TManager manager, Func<IEnumerable<T>> getList, string sort, DataTableObject<T> sourceList)
            : base(manager, getList, sort, sourceList)
        {
        }

        protected DataTableObjectEncryption(TManager manager, IEnumerable<T> filteredList, string sort, DataTableObject<T> sourceList)
            : base(manager, filteredList, sort, sourceList)
        {
        }

#pragma warning disable CS0612
        [Obsolete]
        protected DataTableObjectEncryption(TManager manager, IEnumerable<T> list) : base(manager, list)
        {
        }

        [Obsolete]
        protected DataTableObjectEncryption(TManager manager, IEnumerable<T> list, string sort) : base(manager, list, sort)
        {
        }
#pragma warning restore CS0612
    }
}
