' Checks dumped tables and columns against a target database schema and records the result on the
' dump objects. Primary key and identity flag are set directly on the table. Table existence, plus
' each column's existence, nullability and insert parameter name, go into the side table kept by
' TargetDatabaseState.
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info

Friend Module DumpTableDatabaseExtensions


    Friend Sub UpdateTargetInfos(dumpTable As DumpTable, dbInfo As DatabaseInfo)
        If dumpTable Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpTable))
        End If
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If

        TargetDatabaseState.SetExistsInTargetDatabase(dumpTable, dbInfo.ExistsTable(dumpTable.TableName))
        dumpTable.PrimaryKey = dbInfo.GetPrimaryKeys(dumpTable.TableName).ToPkColArray
        dumpTable.HasIdentity = dbInfo.HasIdentityColumn(dumpTable.TableName)

        For Each col As DumpColumn In dumpTable
            UpdateTargetInfo(col, dbInfo)
        Next

    End Sub

    Friend Sub UpdateTargetInfo(dumpColumn As DumpColumn, dbInfo As DatabaseInfo)
        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If
        Dim tablecolumn As ShemaColumn = dbInfo.GetColumn(dumpColumn.DumpTable.TableName, dumpColumn.ColumnName)
        ' A column missing from the target only has its existence flag cleared; nullability and
        ' parameter name keep their earlier values or defaults.
        If tablecolumn Is Nothing Then
            TargetDatabaseState.SetExistsInTargetDatabase(dumpColumn, False)
            Return
        End If
        TargetDatabaseState.SetExistsInTargetDatabase(dumpColumn, True)
        TargetDatabaseState.SetAllowsTargetNull(dumpColumn, tablecolumn.IsNullable)
        ' SQL gets named parameters from column name plus index, e.g. column Name at index 2 gives
        ' "@pName2"; other providers use the positional "?".
        If dbInfo.Provider = ProviderName.Sql Then
            TargetDatabaseState.SetTargetParameterName(dumpColumn, "@p" & dumpColumn.ColumnName & dumpColumn.Index.ToString)
        Else
            TargetDatabaseState.SetTargetParameterName(dumpColumn, "?")
        End If
    End Sub
End Module
