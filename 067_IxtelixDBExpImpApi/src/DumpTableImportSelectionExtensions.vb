Option Strict On

''' <summary>
''' Resolves the dump-package table selection state for the import view model.
''' </summary>
Friend Module DumpTableImportSelectionExtensions

    ''' <summary>
    ''' Gets the persisted table selection for the dump table.
    ''' </summary>
    <Extension()>
    Friend Function GetImportSelection(dumpTable As DumpTable) As TableSelectionState
        If dumpTable Is Nothing Then Throw New ArgumentNullException(NameOf(dumpTable))
        ' This returns Nothing when the table has no dump reader, and also when Find has no
        ' selection for the table name.
        Return If(dumpTable.DumpReader Is Nothing, Nothing, dumpTable.DumpReader.TableSelections.Find(dumpTable.TableName))
    End Function

    ''' <summary>
    ''' Gets a value indicating whether the table layout comes from a parameter file.
    ''' </summary>
    <Extension()>
    Friend Function IsFromParameterFile(dumpTable As DumpTable) As Boolean
        Dim selection = GetImportSelection(dumpTable)
        ' A missing selection counts as not coming from a parameter file.
        Return Not selection Is Nothing AndAlso selection.Source = TableSelectionSource.ParameterFile
    End Function
End Module
