using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using Ixtelix.Core;

namespace Ixtelix.Data
{
    /// <summary>
    /// The errors of an object's last check (Validating), per field: SetColumnError records them,
    /// ErrorMsgs and IDataErrorInfo hand them out (e.g. to a grid).
    /// </summary>
    public abstract class DataErrorInfo : IDataErrorInfo
    {
        private readonly Dictionary<string, string> _errors = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The errors of the last check, per field, with the property they belong to.</summary>
        public ErrorMsgDictionary ErrorMsgs
        {
            get
            {
                var result = new ErrorMsgDictionary();
                PropertyDescriptorCollection props = TypeDescriptor.GetProperties(this);
                foreach (var kvp in _errors)
                    result[kvp.Key] = new ErrorMsg(GetType(), props[GetPropertyName(kvp.Key)], kvp.Value);
                return result;
            }
        }

        /// <summary>The errors of the last check, one a line.</summary>
        public string Error => string.Join(Environment.NewLine, _errors.Values);

        /// <summary>True when the last check found errors.</summary>
        public bool HasErrors => _errors.Count > 0;

        string IDataErrorInfo.this[string columnName]
        {
            get
            {
                if (_errors.TryGetValue(columnName, out string msg)) return msg;
                return _errors.Where(kvp => string.Equals(GetPropertyName(kvp.Key), columnName, StringComparison.OrdinalIgnoreCase)).Select(kvp => kvp.Value).FirstOrDefault();
            }
        }

        /// <summary>Records an error of a field.</summary>
        protected void SetColumnError(string errorMessage, string fieldName)
        {
            _errors[fieldName ?? string.Empty] = errorMessage;
            OnColumnError(errorMessage, fieldName);
        }

        internal virtual void OnColumnError(string errorMessage, string fieldName)
        {
        }

        internal virtual void ClearErrors()
        {
            _errors.Clear();
        }

        /// <summary>Name of the property showing a field (the field's own name here).</summary>
        internal virtual string GetPropertyName(string fieldName) => fieldName;

        /// <summary>Checks the object; failures are reported with SetColumnError.</summary>
        protected abstract bool Validating();
    }

    /// <summary>
    /// An object whose values are kept by name (GetData, SetData). Edits since the last EndEdit
    /// are undone by CancelEdit; EndEdit checks the object (Validating).
    /// </summary>
    public abstract class EditableObject : DataErrorInfo, IEditableObject, INotifyPropertyChanged
    {
        private Dictionary<string, object> _data = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        private Dictionary<string, object> _committed;

        public event PropertyChangedEventHandler PropertyChanged;

        protected EditableObject()
        {
        }

        /// <summary>The named value; defaultValue while it has none.</summary>
        protected T GetData<T>(string name, T defaultValue = default(T))
        {
            return _data.TryGetValue(name, out object value) && value != null ? (T)value : defaultValue;
        }

        /// <summary>Sets the named value and notifies the property of that name when it changed.</summary>
        protected void SetData<T>(string name, T value)
        {
            if (_data.TryGetValue(name, out object old) && Equals(old, value)) return;
            if (_committed == null) _committed = new Dictionary<string, object>(_data, StringComparer.OrdinalIgnoreCase);
            _data[name] = value;
            OnPropertyChanged(name);
        }

        public void BeginEdit()
        {
            if (_committed == null) _committed = new Dictionary<string, object>(_data, StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>Keeps the values and checks the object; the errors are in ErrorMsgs.</summary>
        public void EndEdit()
        {
            _committed = null;
            ClearErrors();
            Validating();
        }

        /// <summary>Restores the values of the last EndEdit.</summary>
        public void CancelEdit()
        {
            if (_committed == null) return;
            _data = _committed;
            _committed = null;
            OnPropertyChanged(string.Empty);
        }

        protected virtual void OnPropertyChanged([CallerMemberName] string propertyName = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
