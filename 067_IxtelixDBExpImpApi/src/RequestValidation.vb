' Checks the parts of export and import requests and throws InvalidOperationException at the first
' broken rule. The messages come mostly from GlobalStrings, with some German texts written inline.
' Each Friend Sub treats a Nothing argument as nothing to check. Table validation first checks
' load types across entries sharing a name, then checks each entry and its import values. Both
' additional-content checks share ValidateArchivePath, which keeps archive paths relative and away
' from the BinaryData folder and the data_dmp.txt, data_sta.txt and table_names.txt names at the
' archive root.
Imports System.IO

Friend NotInheritable Class RequestValidation
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Nothing passes; a non-null encryption request needs a password that is not blank, and
    ''' whitespace-only counts as blank.
    ''' </summary>
    Friend Shared Sub ValidateEncryption(ByVal encryption As EncryptionRequest)
        If encryption IsNot Nothing AndAlso String.IsNullOrWhiteSpace(encryption.Password) Then
            Throw New InvalidOperationException(GlobalStrings.ErrEncryptionPasswordIsEmpty)
        End If
    End Sub

    Friend Shared Sub ValidateTables(ByVal tables As IEnumerable(Of TableInfo))
        If tables Is Nothing Then
            Exit Sub
        End If

        ' The list is enumerated here and again below, so it must be re-enumerable. Because null
        ' entries are skipped in this pass, a load-type conflict is reported before a null entry
        ' anywhere in the list.
        ValidateTableLoadTypes(tables)

        For Each table In tables
            If table Is Nothing Then
                Throw New InvalidOperationException(GlobalStrings.ErrTableListContainsEmptyEntry)
            End If

            If String.IsNullOrWhiteSpace(table.TableName) Then
                Throw New InvalidOperationException(GlobalStrings.ErrTableNameIsEmpty)
            End If

            ' The condition must be given without its keyword: " where Id = 1" is rejected, while
            ' "Wherever = 1" passes because only "WHERE " or the bare word match.
            If StartsWithWhere(table.WhereCondition) Then
                Throw New InvalidOperationException(GlobalStrings.ErrWhereConditionMustNotStartWithWhere)
            End If

            ' A missing load type is allowed; a value cast from an integer that is not a LoadType
            ' member is rejected.
            If table.LoadType.HasValue AndAlso Not [Enum].IsDefined(GetType(LoadType), table.LoadType.Value) Then
                Throw New InvalidOperationException(GlobalStrings.ErrImportStrategyInvalid)
            End If

            ValidateImportValues(table)
        Next
    End Sub

    ''' <summary>
    ''' Export content needs a valid archive path and a SourcePath that exists on the file system,
    ''' as a file or a directory, at validation time.
    ''' </summary>
    Friend Shared Sub ValidateAdditionalContentForExport(ByVal contents As IEnumerable(Of AdditionalContent))
        If contents Is Nothing Then
            Exit Sub
        End If

        For Each content In contents
            ValidateArchivePath(content)

            If String.IsNullOrWhiteSpace(content.SourcePath) Then
                Throw New InvalidOperationException(GlobalStrings.ErrAdditionalExportContentSourcePathMissing)
            End If

            If Not File.Exists(content.SourcePath) AndAlso Not Directory.Exists(content.SourcePath) Then
                Throw New InvalidOperationException(GlobalStrings.ErrAdditionalContentDoesNotExist)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Import content needs only a valid archive path and a non-blank TargetPath; no file system
    ''' check is made.
    ''' </summary>
    Friend Shared Sub ValidateAdditionalContentForImport(ByVal contents As IEnumerable(Of AdditionalContent))
        If contents Is Nothing Then
            Exit Sub
        End If

        For Each content In contents
            ValidateArchivePath(content)

            If String.IsNullOrWhiteSpace(content.TargetPath) Then
                Throw New InvalidOperationException(GlobalStrings.ErrAdditionalImportContentTargetPathMissing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every rule needs all four table and column names non-blank and a CleanupMode that is a
    ''' defined ReferentialCleanupMode member.
    ''' </summary>
    Friend Shared Sub ValidateReferentialCleanups(ByVal rules As IEnumerable(Of ReferentialCleanupRule))
        If rules Is Nothing Then
            Exit Sub
        End If

        For Each rule In rules
            If rule Is Nothing Then
                Throw New InvalidOperationException("Die Liste der referenziellen Bereinigungsregeln enthält einen leeren Eintrag.")
            End If

            If String.IsNullOrWhiteSpace(rule.ChildTableName) Then
                Throw New InvalidOperationException("Die Child-Tabelle der referenziellen Bereinigungsregel fehlt.")
            End If

            If String.IsNullOrWhiteSpace(rule.ChildColumnName) Then
                Throw New InvalidOperationException("Die Child-Spalte der referenziellen Bereinigungsregel fehlt.")
            End If

            If String.IsNullOrWhiteSpace(rule.ParentTableName) Then
                Throw New InvalidOperationException("Die Parent-Tabelle der referenziellen Bereinigungsregel fehlt.")
            End If

            If String.IsNullOrWhiteSpace(rule.ParentColumnName) Then
                Throw New InvalidOperationException("Die Parent-Spalte der referenziellen Bereinigungsregel fehlt.")
            End If

            If Not [Enum].IsDefined(GetType(ReferentialCleanupMode), rule.CleanupMode) Then
                Throw New InvalidOperationException("Der Modus der referenziellen Bereinigungsregel ist ungültig.")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first entry for a name fixes its load type; later entries for that name must match
    ''' exactly. With case-insensitive keys, "Orders" with no load type followed by "ORDERS" with a
    ''' value throws. Two entries that both have no load type are equal under Nullable.Equals and
    ''' pass.
    ''' </summary>
    Private Shared Sub ValidateTableLoadTypes(ByVal tables As IEnumerable(Of TableInfo))
        Dim knownLoadTypes As New Dictionary(Of String, LoadType?)(StringComparer.OrdinalIgnoreCase)

        For Each table In tables
            If table Is Nothing OrElse String.IsNullOrWhiteSpace(table.TableName) Then
                Continue For
            End If

            Dim existingLoadType As LoadType?
            ' VB loop-body locals keep their value across iterations unless assigned, so it is
            ' reset each pass; TryGetValue overwrites it anyway.
            existingLoadType = Nothing

            If knownLoadTypes.TryGetValue(table.TableName, existingLoadType) Then
                If Not Nullable.Equals(existingLoadType, table.LoadType) Then
                    Throw New InvalidOperationException($"Die Tabelle {table.TableName} enthält widersprüchliche LoadType-Angaben.")
                End If
            Else
                knownLoadTypes.Add(table.TableName, table.LoadType)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Column names must be unique within one table, ignoring case: "Amount" and "AMOUNT" collide
    ''' because HashSet.Add returns False for the second.
    ''' </summary>
    Private Shared Sub ValidateImportValues(ByVal table As TableInfo)
        Dim columnNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        For Each [value] In table.ImportValues
            If [value] Is Nothing Then
                Throw New InvalidOperationException(GlobalStrings.ErrImportValueListContainsEmptyEntry)
            End If

            If String.IsNullOrWhiteSpace([value].ColumnName) Then
                Throw New InvalidOperationException(GlobalStrings.ErrImportValueColumnNameIsEmpty)
            End If

            If Not columnNames.Add([value].ColumnName) Then
                Throw New InvalidOperationException(
                    String.Format(GlobalStrings.ErrImportValueColumnAddedMultipleTimes, [value].ColumnName))
            End If
        Next
    End Sub

    Private Shared Sub ValidateArchivePath(ByVal content As AdditionalContent)
        If content Is Nothing Then
            Throw New InvalidOperationException(GlobalStrings.ErrAdditionalContentListContainsEmptyEntry)
        End If

        If String.IsNullOrWhiteSpace(content.ArchivePath) Then
            Throw New InvalidOperationException(GlobalStrings.ErrAdditionalContentArchivePathMissing)
        End If

        ' Any occurrence of two dots is rejected, so a name such as "file..txt" fails as well as a
        ' "..\x" path.
        If Path.IsPathRooted(content.ArchivePath) OrElse content.ArchivePath.Contains("..") Then
            Throw New InvalidOperationException(GlobalStrings.ErrArchivePathsMustRemainRelative)
        End If

        ' The root directory is optional; when it is given, the same rooted-path and ".." rules
        ' apply to it.
        If Not String.IsNullOrWhiteSpace(content.RootArchiveDirectory) AndAlso
           (Path.IsPathRooted(content.RootArchiveDirectory) OrElse content.RootArchiveDirectory.Contains("..")) Then
            Throw New InvalidOperationException(GlobalStrings.ErrArchiveRootDirectoriesMustRemainRelative)
        End If

        Dim normalizedRootArchiveDirectory As String
        Dim normalizedArchivePath As String
        Dim effectiveArchivePath As String
        Dim rootSegment As String

        normalizedRootArchiveDirectory = NormalizeArchivePath(content.RootArchiveDirectory)
        normalizedArchivePath = NormalizeArchivePath(content.ArchivePath)
        ' Example: root "docs/" and path "/BinaryData/x" normalize to "docs" and "BinaryData\x",
        ' giving "docs\BinaryData\x" with root segment "docs", which passes; without the root, the
        ' segment "BinaryData" is rejected below.
        effectiveArchivePath = If(String.IsNullOrWhiteSpace(normalizedRootArchiveDirectory), normalizedArchivePath, $"{normalizedRootArchiveDirectory}\{normalizedArchivePath}")
        ' Split always returns at least one element, but it can be whitespace: " /a.txt"
        ' normalizes to " \a.txt", whose first segment " " fails the next check.
        rootSegment = effectiveArchivePath.Split("\"c).FirstOrDefault()

        If String.IsNullOrWhiteSpace(rootSegment) Then
            Throw New InvalidOperationException(GlobalStrings.ErrAdditionalContentArchivePathMissing)
        End If

        If String.Equals(rootSegment, "BinaryData", StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidOperationException(GlobalStrings.ErrAdditionalContentReservedBinaryDataCollision)
        End If

        ' Only single-segment paths are compared with the reserved file names: "data_dmp.txt"
        ' alone is rejected, while "sub\data_dmp.txt", or the same name under root "docs", passes.
        If effectiveArchivePath.IndexOf("\"c) < 0 AndAlso IsReservedRootFileName(rootSegment) Then
            Throw New InvalidOperationException(GlobalStrings.ErrAdditionalContentReservedDumpFileCollision)
        End If
    End Sub

    ''' <summary>
    ''' Turns forward slashes into backslashes and strips leading and trailing backslashes, so
    ''' "/a/b/" becomes "a\b". Inner doubled separators stay: "a//b" becomes "a\\b". Blank input
    ''' gives an empty string.
    ''' </summary>
    Private Shared Function NormalizeArchivePath(ByVal archivePath As String) As String
        If String.IsNullOrWhiteSpace(archivePath) Then
            Return String.Empty
        End If

        Return archivePath.Replace("/"c, "\"c).Trim("\"c)
    End Function

    ''' <summary>
    ''' The comparison ignores case, so "DATA_DMP.TXT" also counts as reserved.
    ''' </summary>
    Private Shared Function IsReservedRootFileName(ByVal fileName As String) As Boolean
        Return String.Equals(fileName, "data_dmp.txt", StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(fileName, "data_sta.txt", StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(fileName, "table_names.txt", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' After leading whitespace is dropped, this matches either "WHERE" followed by a space or the
    ''' bare word alone, ignoring case; a blank condition is never a match.
    ''' </summary>
    Private Shared Function StartsWithWhere(ByVal whereCondition As String) As Boolean
        If String.IsNullOrWhiteSpace(whereCondition) Then
            Return False
        End If

        Return whereCondition.TrimStart().StartsWith("WHERE ", StringComparison.OrdinalIgnoreCase) OrElse
               whereCondition.TrimStart().Equals("WHERE", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
