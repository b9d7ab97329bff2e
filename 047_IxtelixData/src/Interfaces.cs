using System;
using System.Collections;
using System.Collections.Generic;
using Ixtelix.Core;

namespace Ixtelix.Data
{
    /// <summary>A row object of a table.</summary>
    public interface IDataRowObject
    {
        BaseDataSet DataSet { get; }
        bool HasChanges { get; }
        bool IsNew { get; }
        bool IsDeleted { get; }
        bool IsEmptyRow { get; }
        bool Save(bool enableRefCollectionUpdater = false);
        bool Cancel();
        bool Delete();
        ErrorMsgDictionary GetRelErrorMsgs();
        Dictionary<string, object> GetPkValuesWithFldName();
    }

    /// <summary>A table of row objects.</summary>
    public interface IDataTableObject : IEnumerable
    {
        int Count { get; }
        IDataRowObject this[int index] { get; }
        bool HasChanges { get; }
        bool HasErrors { get; }
        Type ItemType { get; }
        string Filter { get; set; }
        string Sort { get; set; }
        bool Save(bool enableRefCollectionUpdater = false);
        bool Cancel();
        void Requery();
        /// <summary>The first row whose column holds the value; Nothing when none does.</summary>
        object FindItem(string fieldName, object value);
        /// <summary>The row with the primary key value; Nothing when none has it.</summary>
        object Find(object key);
        /// <summary>Adds a new row and returns it.</summary>
        object AddNew();
        ErrorMsgDictionary GetRelErrorMsgs();
    }
}
