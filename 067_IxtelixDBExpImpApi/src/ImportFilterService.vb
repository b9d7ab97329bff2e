''' <summary>
''' Writes a reduced copy of the data dump that holds only the selected tables, next to the
''' extracted dump in the import directory. The dump is read line by line and decrypted when the
''' request uses legacy line encryption. The first character of each line decides what happens to
''' it. The end and header lines are always kept. A table line switches the "allowed" state, and its
''' field, value and autoincrement lines follow that state. Kept lines are written in their original
''' text, re-encrypted when needed, and the run fails if any selected table never appeared.
''' </summary>
Friend NotInheritable Class ImportFilterService

    Private Sub New()
        'do nothing
    End Sub

    Friend Shared Sub CreateFilteredDataDump(request As ImportRequest,
                                             importDirectory As String,
                                             tableInfos As TableSelectionStateCollection,
                                             reportTable As Action(Of String, Integer, Integer))
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))
        If String.IsNullOrWhiteSpace(importDirectory) Then Throw New ArgumentException(GlobalStrings.ErrFilePathIsEmpty, NameOf(importDirectory))
        If tableInfos Is Nothing Then Throw New ArgumentNullException(NameOf(tableInfos))

        Dim tableNameList As List(Of String) = DbExpImpTextConversion.ConvertTableSelectionToListString(tableInfos)
        ' Table names are matched case-insensitively, so "Orders" in the selection matches
        ' "ORDERS" in the dump.
        Dim tableSelection As New HashSet(Of String)(tableNameList, StringComparer.OrdinalIgnoreCase)

        Dim processTables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim filterLines As New List(Of String)
        Dim isAllowedTable As Boolean
        Dim processedTables As Integer

        Dim dmpReader As IO.StreamReader = DumpExtractedFiles.OpenDataDumpReader(importDirectory, False)
        Dim isLegacyDump As Boolean
        Using dmpReader
            Do While dmpReader.Peek <> -1
                Dim strLine As String = DecryptIfNeeded(dmpReader.ReadLine, request.HasLegacyLineEncryption)
                ' Blank lines are dropped before strLine.First, which would throw on an empty
                ' string.
                If String.IsNullOrEmpty(strLine) Then Continue Do

                Select Case strLine.First
                    Case "#"c
                        'end
                        filterLines.Add(EncryptIfNeeded(strLine, request.HasLegacyLineEncryption))
                    Case "O"c
                        'file header
                        isLegacyDump = DumpHeaderParser.IsLegacy(DumpLineParser.Parse(strLine, 0, False, Nothing).Values)
                        filterLines.Add(EncryptIfNeeded(strLine, request.HasLegacyLineEncryption))
                    Case "T"c
                        'new table
                        Dim line = DumpLineParser.Parse(strLine, 0, False, Nothing)
                        ' Normalization only affects how the table name is read; the stored line
                        ' stays as read.
                        If isLegacyDump Then line = LegacyDumpLineNormalizer.Normalize(line)
                        Dim tableName As String = DumpFormat.GetTableName(line.Values)
                        isAllowedTable = tableSelection.Contains(tableName)
                        ' A table outside the selection leaves isAllowedTable False, so its
                        ' following F, V and X lines are dropped too.
                        If Not isAllowedTable Then Continue Do

                        processedTables += 1
                        processTables.Add(tableName)
                        ' Reports the table name, how many table lines have been kept so far, and
                        ' the number of selected tables. A table appearing twice is counted twice.
                        reportTable?.Invoke(tableName, processedTables, tableSelection.Count)

                        filterLines.Add(EncryptIfNeeded(strLine, request.HasLegacyLineEncryption))
                    Case "F"c, "V"c, "X"c
                        'autoincrement values, fields headers and values
                        If isAllowedTable Then filterLines.Add(EncryptIfNeeded(strLine, request.HasLegacyLineEncryption))
                End Select
            Loop
        End Using

        ' Only the first missing table is named in the exception.
        Dim missingTables() As String = tableSelection.Where(Function(tableName) Not processTables.Contains(tableName)).ToArray
        If missingTables.Length > 0 Then
            Throw New DumpFormatException(String.Format(GlobalStrings.ErrDumpDoesNotContainRequestedTable,
                                                         missingTables(0)),
                                          0,
                                          missingTables(0),
                                          ControlChars.NullChar)
        End If

        ' The filtered file is written only after every selected table was found, so a failed
        ' filter leaves no new file.
        FileSystemHelper.CreateDirectory(importDirectory)
        IO.File.WriteAllLines(IO.Path.Combine(importDirectory, "data_dmp_filter.txt"), filterLines)
    End Sub

    Private Shared Function DecryptIfNeeded(value As String, hasLegacyLineEncryption As Boolean) As String
        If Not hasLegacyLineEncryption Then Return value

        Return DecryptData.DecryptLine(value)
    End Function

    Private Shared Function EncryptIfNeeded(value As String, hasLegacyLineEncryption As Boolean) As String
        If Not hasLegacyLineEncryption Then Return value

        Return New EncryptData().bh(value, False)
    End Function

End Class
