using System;
using System.Collections.Specialized;
using Ixtelix.Data.Core;

namespace Ixtelix.Data
{
    /// <summary>Kinds of statements a data set looks up in its SQL resource per table.</summary>
    public enum SqlStringTypes
    {
        /// <summary>Loads a table; arguments are the table's dbArgs.</summary>
        SelectAll,
        /// <summary>Condition on the primary key of a table.</summary>
        PkWhere,
        /// <summary>Condition restricting a table to the current company.</summary>
        CompanyWhere,
        /// <summary>Condition restricting a table to the current financial year.</summary>
        FinYearWhere
    }

    /// <summary>Arguments of the events after saving or cancelling.</summary>
    public class SavingEventArgs : EventArgs
    {
    }

    /// <summary>Arguments of the events before saving or cancelling; Cancel stops it.</summary>
    public class SavingCancelEventArgs : SavingEventArgs
    {
        public bool Cancel { get; set; }
    }

    /// <summary>A cached related collection of a row or a manager changed.</summary>
    public class RelCollectionChangedEventArgs : EventArgs
    {
        public RelCollectionChangedEventArgs(string propertyName, NotifyCollectionChangedEventArgs e)
        {
            PropertyName = propertyName;
            NotifyCollectionChangedEventArgs = e;
        }

        /// <summary>Name under which the collection is cached.</summary>
        public string PropertyName { get; }

        public NotifyCollectionChangedEventArgs NotifyCollectionChangedEventArgs { get; }
    }

    /// <summary>The connection of a manager changed.</summary>
    public class ConnectionStringEventArgs : EventArgs
    {
        public ConnectionStringEventArgs(ProviderName providerName, string connectionString)
        {
            ProviderName = providerName;
            ConnectionString = connectionString;
        }

        public ProviderName ProviderName { get; }
        public string ConnectionString { get; }
    }

    /// <summary>
    /// Asks <see cref="BaseManager{TDataSet}.SetConnection"/> to bring the database schema up to date
    /// with the migration tool before connecting.
    /// </summary>
    public class DBMigrationOptions
    {
        /// <summary>Schema definition file (.dbdf); used when DBShemaFileData is not given.</summary>
        public string DBShemaFilePath { get; set; }

        /// <summary>Schema definition file as bytes (e.g. from resources).</summary>
        public byte[] DBShemaFileData { get; set; }

        /// <summary>Folder (or .log file) for the migration log.</summary>
        public string LogDirPath { get; set; }

        /// <summary>Relations are created without checking existing data.</summary>
        public bool RelNoCheck { get; set; }

        /// <summary>No relations are created.</summary>
        public bool NoRelations { get; set; }

        /// <summary>The tool asks nothing and shows nothing.</summary>
        public bool Silent { get; set; }

        /// <summary>Version of the schema file after a migration ran; -1 before.</summary>
        public int ShemaVersionNr { get; set; } = -1;
    }

    /// <summary>
    /// Names a list of codes by the API assembly and type that hold it (e.g. "Api.Invoice.DocumentParameter",
    /// "PriceCode"); screens keep one per code list as a resource.
    /// </summary>
    public class SpecifiedCodesEventArgs : EventArgs
    {
        public string ApiAssemblyName { get; set; }

        public string ApiTypeName { get; set; }
    }
}
