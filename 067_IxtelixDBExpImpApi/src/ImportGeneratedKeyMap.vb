' Keeps a per-reader map from a table's old primary key value to a newly generated key. The map is
' attached to the DumpReader through a ConditionalWeakTable, so it is created on first use and
' lives only as long as that reader is referenced. Lookups and additions build the same composite
' key from table name, key column name and old key.
Imports System.Runtime.CompilerServices

Friend Module ImportGeneratedKeyMap

    ''' <summary>
    ''' Entries are keyed weakly on the reader, so nothing clears the maps explicitly; dropping the
    ''' reader releases its dictionary.
    ''' </summary>
    Private ReadOnly generatedKeysByReader As New ConditionalWeakTable(Of DumpReader, Dictionary(Of String, String))

    Friend Function GetGeneratedKey(dumpReader As DumpReader, tableName As String, keyColumnName As String, oldKey As String) As String
        If dumpReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpReader))

        ' Throws KeyNotFoundException when no mapping exists, so callers that may miss should use
        ' TryGetGeneratedKey.
        Return GetGeneratedKeys(dumpReader)(CreateMapKey(tableName, keyColumnName, oldKey))
    End Function

    Friend Function TryGetGeneratedKey(dumpReader As DumpReader, tableName As String, keyColumnName As String, oldKey As String, ByRef newKey As String) As Boolean
        If dumpReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpReader))

        Return GetGeneratedKeys(dumpReader).TryGetValue(CreateMapKey(tableName, keyColumnName, oldKey), newKey)
    End Function

    Friend Sub AddGeneratedKey(dumpReader As DumpReader,
                               tableName As String,
                               keyColumnName As String,
                               oldKey As String,
                               newKey As String)
        If dumpReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpReader))
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentException(GlobalStrings.ErrTableNameIsEmpty, NameOf(tableName))
        If String.IsNullOrWhiteSpace(keyColumnName) Then Throw New ArgumentException(GlobalStrings.ErrKeyColumnNameIsEmpty, NameOf(keyColumnName))
        If String.IsNullOrWhiteSpace(oldKey) Then Throw New ArgumentException(GlobalStrings.ErrOldKeyIsEmpty, NameOf(oldKey))
        If String.IsNullOrWhiteSpace(newKey) Then Throw New ArgumentException(GlobalStrings.ErrNewKeyIsEmpty, NameOf(newKey))

        Dim generatedKeys As Dictionary(Of String, String) = GetGeneratedKeys(dumpReader)
        Dim mapKey As String = CreateMapKey(tableName, keyColumnName, oldKey)
        Dim existingKey As String = Nothing
        ' Adding the same mapping again is allowed. A different new key for the same old key
        ' throws, and the new keys are compared ordinally and case-sensitively.
        If generatedKeys.TryGetValue(mapKey, existingKey) Then
            If Not String.Equals(existingKey, newKey, StringComparison.Ordinal) Then
                Throw New InvalidOperationException(
                    String.Format(GlobalStrings.ErrAmbiguousKeyMapping,
                                  tableName,
                                  keyColumnName,
                                  oldKey,
                                  existingKey,
                                  newKey))
            End If
        Else
            generatedKeys.Add(mapKey, newKey)
        End If
    End Sub

    Private Function GetGeneratedKeys(dumpReader As DumpReader) As Dictionary(Of String, String)
        ' Each reader gets its own case-insensitive dictionary, created lazily on first access.
        Return generatedKeysByReader.GetValue(dumpReader, Function(ignoredReader) New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
    End Function

    Private Function CreateMapKey(tableName As String, keyColumnName As String, oldKey As String) As String
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentException(GlobalStrings.ErrTableNameIsEmpty, NameOf(tableName))
        If String.IsNullOrWhiteSpace(keyColumnName) Then Throw New ArgumentException(GlobalStrings.ErrKeyColumnNameIsEmpty, NameOf(keyColumnName))
        If String.IsNullOrWhiteSpace(oldKey) Then Throw New ArgumentException(GlobalStrings.ErrOldKeyIsEmpty, NameOf(oldKey))

        ' Table and column names are trimmed and oldKey is not, so ("Orders ", "Id", "a1") and
        ' ("orders", "ID", "A1") give the same key, while " a1" gives a different one.
        Return String.Join(ChrW(30), tableName.Trim, keyColumnName.Trim, oldKey)
    End Function

End Module
