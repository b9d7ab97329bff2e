' Extends the dump reader so every table it holds is checked against a target database, each table
' being handed to the per-table update in DumpTableDatabaseExtensions.
Imports System.Data.Common
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Friend Module DumpReaderDatabaseExtensions

    <Extension()>
    Friend Sub UpdateTargetInfos(dataFile As DumpReader, dbInfo As DatabaseInfo)
        If dataFile Is Nothing Then
            Throw New ArgumentNullException(NameOf(dataFile))
        End If
        If dbInfo Is Nothing Then
            Throw New ArgumentNullException(NameOf(dbInfo))
        End If
        For Each tbl As DumpTable In dataFile.Tables
            DumpTableDatabaseExtensions.UpdateTargetInfos(tbl, dbInfo)
        Next
    End Sub

End Module
