using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;

namespace Ixtelix.Data
{
    /// <summary>
    /// Use of a field on the screens, as the &lt;fielduse=…&gt; tag of each property's description
    /// names it: edit, view, hidden, mand, dd (drop-down list) and ddt (drop-down of text blocks).
    /// </summary>
    public enum Usage
    {
        None = 0,
        Edit,
        View,
        Hidden,
        Mandatory,
        DropDown,
        DropDownText
    }

    /// <summary>
    /// Maps an entity (row or table class) to its database table.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = true, AllowMultiple = false)]
    public sealed class EntityClassMetadataAttribute : Attribute
    {
        /// <summary>Name of the table in the database, e.g. tblCompanies.</summary>
        public string TableName { get; set; }

        /// <summary>Name of the data table (key of the schema and SQL resources), e.g. Companies.</summary>
        public string DataTableName { get; set; }

        /// <summary>How updates and deletes find their row; OverwriteChanges matches by key only.</summary>
        public ConflictOption ConflictOption { get; set; } = ConflictOption.OverwriteChanges;

        /// <summary>True: a table's filter goes into the SQL; False: all rows load and the filter applies in memory.</summary>
        public bool FilteringOnServer { get; set; }

        /// <summary>Sort used when a table is created without one, e.g. "DateEnd DESC".</summary>
        public string DefaultSort { get; set; }
    }

    /// <summary>
    /// Maps a property to its column.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, Inherited = true, AllowMultiple = false)]
    public sealed class EntityMemberMetadataAttribute : Attribute
    {
        public string FieldName { get; set; }
        public Usage Usage { get; set; }
        public bool NoSearch { get; set; }
        public bool NoFilter { get; set; }
        public int MaxLength { get; set; }
        public bool IsPrimaryKey { get; set; }
        public bool IsUnique { get; set; }
        public bool IsForeignKey { get; set; }
        public string PkTableName { get; set; }
        public string PkFieldName { get; set; }
        public string Format { get; set; }
        public bool IsRtfText { get; set; }
    }

    /// <summary>
    /// Says whether the rows of an entity may be edited directly in a grid.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = true, AllowMultiple = false)]
    public sealed class GridEditableAttribute : Attribute
    {
        public GridEditableAttribute(bool allowGridEditable)
        {
            AllowGridEditable = allowGridEditable;
        }

        public bool AllowGridEditable { get; }
    }

    /// <summary>
    /// Table names of entity types, read from their <see cref="EntityClassMetadataAttribute"/>.
    /// </summary>
    public static class EntityTypeExtensions
    {
        /// <summary>Data table name (schema and SQL resource key); the type name when the type has no metadata.</summary>
        public static string GetDataTableName(this Type type)
        {
            if (type == null) throw new ArgumentNullException(nameof(type));
            var attr = EntityInfo.Get(type).ClassMetadata;
            return string.IsNullOrWhiteSpace(attr?.DataTableName) ? type.Name : attr.DataTableName;
        }

        /// <summary>Database table name; the data table name when no TableName is given.</summary>
        public static string GetDBTableName(this Type type)
        {
            if (type == null) throw new ArgumentNullException(nameof(type));
            var attr = EntityInfo.Get(type).ClassMetadata;
            return string.IsNullOrWhiteSpace(attr?.TableName) ? type.GetDataTableName() : attr.TableName;
        }

        /// <summary>Default sort of an entity (row or table type); Nothing when it names none.</summary>
        public static string GetDefaultSort(this Type type)
        {
            if (type == null) throw new ArgumentNullException(nameof(type));
            return EntityInfo.Get(type).ClassMetadata?.DefaultSort;
        }
    }

    /// <summary>
    /// Metadata of one entity type, read once by reflection.
    /// </summary>
    internal sealed class EntityInfo
    {
        private static readonly ConcurrentDictionary<Type, EntityInfo> cache = new ConcurrentDictionary<Type, EntityInfo>();

        public EntityClassMetadataAttribute ClassMetadata { get; private set; }

        /// <summary>Column fields with their property (the first property naming each field).</summary>
        public Dictionary<string, PropertyInfo> Fields { get; } = new Dictionary<string, PropertyInfo>(StringComparer.OrdinalIgnoreCase);

        public List<EntityMemberMetadataAttribute> Members { get; } = new List<EntityMemberMetadataAttribute>();

        public string[] PrimaryKeys { get; private set; }

        public static EntityInfo Get(Type type) => cache.GetOrAdd(type, t => new EntityInfo(t));

        private EntityInfo(Type type)
        {
            ClassMetadata = type.GetCustomAttributes(typeof(EntityClassMetadataAttribute), true).OfType<EntityClassMetadataAttribute>().FirstOrDefault();
            foreach (var prop in type.GetProperties(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
            {
                var meta = prop.GetCustomAttributes(typeof(EntityMemberMetadataAttribute), true).OfType<EntityMemberMetadataAttribute>().FirstOrDefault();
                if (meta == null || string.IsNullOrWhiteSpace(meta.FieldName)) continue;
                Members.Add(meta);
                if (!Fields.ContainsKey(meta.FieldName)) Fields.Add(meta.FieldName, prop);
                bool notNullable = prop.PropertyType.IsValueType && Nullable.GetUnderlyingType(prop.PropertyType) == null;
                if (!ValueFields.ContainsKey(meta.FieldName)) ValueFields.Add(meta.FieldName, notNullable ? prop.PropertyType : null);
                else if (!notNullable || ValueFields[meta.FieldName] != prop.PropertyType) ValueFields[meta.FieldName] = null;
            }
            PrimaryKeys = Members.Where(m => m.IsPrimaryKey).Select(m => m.FieldName).Distinct(StringComparer.OrdinalIgnoreCase).ToArray();
            foreach (string field in ValueFields.Where(kvp => kvp.Value == null).Select(kvp => kvp.Key).ToList()) ValueFields.Remove(field);
        }

        /// <summary>Fields whose properties are all of one value type that can't hold Nothing, with that type.</summary>
        public Dictionary<string, Type> ValueFields { get; } = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase);

        public bool IsUnique(string fieldName) => Members.Any(m => m.IsUnique && string.Equals(m.FieldName, fieldName, StringComparison.OrdinalIgnoreCase));

        /// <summary>The property shown for a field: the one whose metadata names it, else the one of that name.</summary>
        public PropertyInfo GetProperty(Type type, string fieldName)
        {
            if (Fields.TryGetValue(fieldName, out var prop)) return prop;
            return type.GetProperty(fieldName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.IgnoreCase);
        }
    }
}
