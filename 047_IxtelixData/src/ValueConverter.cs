using System;
using System.Data;
using System.Globalization;

namespace Ixtelix.Data
{
    /// <summary>
    /// Converts stored values to property types and back. Providers hand back the same column in
    /// different .NET types (e.g. a uniqueidentifier as Guid or as String, a bit as Boolean or as a
    /// number), so every value read is converted to the type asked for.
    /// </summary>
    internal static class ValueConverter
    {
        /// <summary>Converts a value to the type; Nothing and DBNull give null.</summary>
        public static object ToType(object value, Type type)
        {
            if (value == null || value is DBNull) return null;
            Type target = Nullable.GetUnderlyingType(type) ?? type;
            if (target == typeof(object) || target.IsInstanceOfType(value)) return value;

            if (target == typeof(Guid))
            {
                if (value is byte[] bytes) return new Guid(bytes);
                string text = Convert.ToString(value, CultureInfo.InvariantCulture);
                return string.IsNullOrWhiteSpace(text) ? null : (object)Guid.Parse(text);
            }
            if (target.IsEnum)
            {
                if (value is string name) return Enum.Parse(target, name, true);
                return Enum.ToObject(target, Convert.ChangeType(value, Enum.GetUnderlyingType(target), CultureInfo.InvariantCulture));
            }
            if (target == typeof(bool) && value is string flag)
            {
                if (bool.TryParse(flag, out bool b)) return b;
                return Convert.ToInt64(flag, CultureInfo.InvariantCulture) != 0;
            }
            if (target == typeof(string))
            {
                if (value is byte[]) return null;
                return Convert.ToString(value, CultureInfo.InvariantCulture);
            }
            if (target == typeof(TimeSpan))
            {
                if (value is DateTime time) return time.TimeOfDay;
                if (value is string span) return TimeSpan.Parse(span, CultureInfo.InvariantCulture);
            }
            if (target == typeof(DateTime) && value is TimeSpan ts) return DateTime.MinValue.Add(ts);
            if (target == typeof(byte[])) return value as byte[];
            return Convert.ChangeType(value, target, CultureInfo.InvariantCulture);
        }

        /// <summary>Typed value with a default for Nothing and DBNull.</summary>
        public static T To<T>(object value, T defaultValue)
        {
            object result = ToType(value, typeof(T));
            return result == null ? defaultValue : (T)result;
        }

        /// <summary>
        /// Value to store in a column: Nothing gives DBNull, and an empty Guid in a column that
        /// allows nulls is stored as DBNull, the way it reads back.
        /// </summary>
        public static object ToColumn(object value, DataColumn column)
        {
            if (value == null || value is DBNull) return DBNull.Value;
            if (value is Guid g && g == Guid.Empty && column.AllowDBNull) return DBNull.Value;
            if (value is Guid guid && column.DataType == typeof(string)) return guid.ToString();
            return ToType(value, column.DataType) ?? DBNull.Value;
        }

        /// <summary>Compares a stored value with a given one in the given value's type; strings ignore case.</summary>
        public static bool AreEqual(object stored, object value)
        {
            if (value == null || value is DBNull) return stored == null || stored is DBNull;
            if (stored == null || stored is DBNull) return false;
            object converted;
            try { converted = ToType(stored, value.GetType()); }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException) { return false; }
            if (converted is string s) return string.Equals(s, (string)value, StringComparison.OrdinalIgnoreCase);
            return Equals(converted, value);
        }
    }
}
