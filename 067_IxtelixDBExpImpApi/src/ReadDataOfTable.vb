Imports System.Data.Common

Friend Module ReadDataOfTable

    ''' <summary>
    ''' Reads the data of a table into a DbDataReader.
    ''' </summary>
    ''' <param name="databaseContext">The database context that executes the query.</param>
    ''' <param name="table">The source table.</param>
    ''' <returns>A <see cref="DbDataReader"/> over the rows of the table.</returns>
    Public Function GetDataOfTableToDbDataReader(databaseContext As DbExpImpDatabaseContext, table As TableSelectionState) As DbDataReader
        ' SELECT * returns columns in the table's own definition order, not in dump column
        ' order.
        Dim query = $"SELECT * FROM {DatabaseQueryFormatting.GetTableClause(table)}"
        ' CType throws InvalidCastException if the context returns a reader of another type.
        Return CType(databaseContext.ExecuteReader(query), DbDataReader)
    End Function

End Module
