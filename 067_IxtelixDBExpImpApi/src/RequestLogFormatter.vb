' Builds multi-line, indented text snapshots of export and import requests for logging.
' FormatExport and FormatImport each write a heading and then call a fixed sequence of Append
' helpers, which all write into one shared StringBuilder. Every scalar goes through AppendValue
' and FormatValue, so nulls, blank strings, dates and numbers are rendered the same way
' everywhere. Collections are listed with a count followed by one entry per item. Encryption is
' reduced to an on/off flag, and each snapshot ends with a line saying that sensitive values were
' left out.
Imports System.Data.Common
Imports System.Text

Friend NotInheritable Class RequestLogFormatter
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sections are written in call order, so reordering these calls reorders the log. TrimEnd
    ''' strips the newline left by the final AppendLine.
    ''' </summary>
    Friend Shared Function FormatExport(ByVal request As ExportRequest) As String
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))

        Dim s As New StringBuilder

        s.AppendLine(GlobalStrings.MsgExportRequestSnapshot)
        AppendConnection(s, request.Connection)
        AppendValue(s, NameOf(request.OutputFilePath), request.OutputFilePath)
        AppendValue(s, NameOf(request.ArchivePath), request.ArchivePath)
        AppendValue(s, NameOf(request.WorkingDirectory), request.WorkingDirectory)
        AppendValue(s, NameOf(request.HasLegacyLineEncryption), request.HasLegacyLineEncryption)
        AppendEncryption(s, request.Encryption)
        AppendHeader(s, request.Header)
        AppendExportIntegrityCheck(s, request.IntegrityCheck)
        AppendTables(s, request.Tables)
        AppendAdditionalContents(s, request.AdditionalContents)
        AppendSensitiveValuesOmitted(s)

        Return s.ToString.TrimEnd()
    End Function

    ''' <summary>
    ''' Mirrors FormatExport but adds the import-only fields (load type, missing-table handling and
    ''' referential cleanups) and uses the import integrity options, which have different flags.
    ''' </summary>
    Friend Shared Function FormatImport(ByVal request As ImportRequest) As String
        If request Is Nothing Then Throw New ArgumentNullException(NameOf(request))

        Dim s As New StringBuilder

        s.AppendLine(GlobalStrings.MsgImportRequestSnapshot)
        AppendConnection(s, request.Connection)
        AppendValue(s, NameOf(request.InputFilePath), request.InputFilePath)
        AppendValue(s, NameOf(request.ArchivePath), request.ArchivePath)
        AppendValue(s, NameOf(request.WorkingDirectory), request.WorkingDirectory)
        AppendValue(s, NameOf(request.LoadType), request.LoadType)
        AppendValue(s, NameOf(request.SkipMissingTables), request.SkipMissingTables)
        AppendValue(s, NameOf(request.HasLegacyLineEncryption), request.HasLegacyLineEncryption)
        AppendEncryption(s, request.Encryption)
        AppendImportIntegrityCheck(s, request.IntegrityCheck)
        AppendTables(s, request.Tables)
        AppendAdditionalContents(s, request.AdditionalContents)
        AppendReferentialCleanups(s, request.ReferentialCleanups)
        AppendSensitiveValuesOmitted(s)

        Return s.ToString.TrimEnd()
    End Function

    ''' <summary>
    ''' A missing request still writes the four identity keys as "&lt;null&gt;" so the block keeps
    ''' the same shape, but ConnectionState is written only when a request exists. A request whose
    ''' Connection is Nothing gets "&lt;null&gt;" from each helper.
    ''' </summary>
    Private Shared Sub AppendConnection(ByVal text As StringBuilder, ByVal connectionRequest As DbConnectionRequest)
        Dim connection As DbConnection

        text.AppendLine("  Connection:")
        If connectionRequest Is Nothing Then
            AppendValue(text, NameOf(connectionRequest.DbType), Nothing, 4)
            AppendValue(text, NameOf(connectionRequest.Provider), Nothing, 4)
            AppendValue(text, "ServerName", Nothing, 4)
            AppendValue(text, "DatabaseName", Nothing, 4)
            Return
        End If

        connection = connectionRequest.Connection
        AppendValue(text, NameOf(connectionRequest.DbType), connectionRequest.DbType, 4)
        AppendValue(text, NameOf(connectionRequest.Provider), connectionRequest.Provider, 4)
        AppendValue(text, "ServerName", GetConnectionDataSource(connection), 4)
        AppendValue(text, "DatabaseName", GetConnectionDatabase(connection), 4)
        AppendValue(text, "ConnectionState", GetConnectionState(connection), 4)
    End Sub

    ''' <summary>
    ''' Only whether an encryption request exists is logged, never its contents, so no key material
    ''' reaches the text.
    ''' </summary>
    Private Shared Sub AppendEncryption(ByVal text As StringBuilder, ByVal encryption As EncryptionRequest)
        text.AppendLine("  Encryption:")
        AppendValue(text, "Enabled", encryption IsNot Nothing, 4)
    End Sub

    ''' <summary>
    ''' With no header, a single "Configured: False" line stands in for the ten fields.
    ''' </summary>
    Private Shared Sub AppendHeader(ByVal text As StringBuilder, ByVal header As DumpHeaderRequest)
        text.AppendLine("  Header:")
        If header Is Nothing Then
            AppendValue(text, "Configured", False, 4)
            Return
        End If

        AppendValue(text, NameOf(header.OptionCode), header.OptionCode, 4)
        AppendValue(text, NameOf(header.CompanyNumber), header.CompanyNumber, 4)
        AppendValue(text, NameOf(header.BusinessYearNumber), header.BusinessYearNumber, 4)
        AppendValue(text, NameOf(header.CompanyName), header.CompanyName, 4)
        AppendValue(text, NameOf(header.OptionCodeInfo), header.OptionCodeInfo, 4)
        AppendValue(text, NameOf(header.DatabaseSchemaVersion), header.DatabaseSchemaVersion, 4)
        AppendValue(text, NameOf(header.ApplicationVersion), header.ApplicationVersion, 4)
        AppendValue(text, NameOf(header.ProductId), header.ProductId, 4)
        AppendValue(text, NameOf(header.ProductName), header.ProductName, 4)
        AppendValue(text, NameOf(header.ExportDate), header.ExportDate, 4)
    End Sub

    Private Shared Sub AppendExportIntegrityCheck(ByVal text As StringBuilder, ByVal options As ExportIntegrityCheckOptions)
        text.AppendLine("  IntegrityCheck:")
        If options Is Nothing Then
            AppendValue(text, "Configured", False, 4)
            Return
        End If

        AppendValue(text, NameOf(options.CheckForeignKeyTrust), options.CheckForeignKeyTrust, 4)
        AppendValue(text, NameOf(options.CheckDisabledForeignKeys), options.CheckDisabledForeignKeys, 4)
        AppendValue(text, NameOf(options.CheckExistingForeignKeyViolations), options.CheckExistingForeignKeyViolations, 4)
        AppendValue(text, NameOf(options.TreatWarningsAsErrors), options.TreatWarningsAsErrors, 4)
    End Sub

    Private Shared Sub AppendImportIntegrityCheck(ByVal text As StringBuilder, ByVal options As ImportIntegrityCheckOptions)
        text.AppendLine("  IntegrityCheck:")
        If options Is Nothing Then
            AppendValue(text, "Configured", False, 4)
            Return
        End If

        AppendValue(text, NameOf(options.AllowUntrustedConstraints), options.AllowUntrustedConstraints, 4)
        AppendValue(text, NameOf(options.AllowImportWithReferentialViolations), options.AllowImportWithReferentialViolations, 4)
        AppendValue(text, NameOf(options.RevalidateConstraintsAfterImport), options.RevalidateConstraintsAfterImport, 4)
    End Sub

    ''' <summary>
    ''' A null sequence logs "Count: 0", the same as an empty one. ToList enumerates the source
    ''' once, so the count and the listed entries always agree.
    ''' </summary>
    Private Shared Sub AppendTables(ByVal text As StringBuilder, ByVal tables As IEnumerable(Of TableInfo))
        text.AppendLine("  Tables:")
        If tables Is Nothing Then
            AppendValue(text, "Count", 0, 4)
            Return
        End If

        Dim items As List(Of TableInfo)

        items = tables.ToList
        AppendValue(text, "Count", items.Count, 4)
        For Each item As TableInfo In items
            If item Is Nothing Then
                text.AppendLine("    - <null>")
            Else
                ' Table entries put the name on the dash line and their details at indent 6. A
                ' WHERE clause is reported only as configured or not, never as its text.
                text.AppendLine($"    - TableName: {FormatValue(item.TableName)}")
                AppendValue(text, "WhereConditionConfigured", Not String.IsNullOrWhiteSpace(item.WhereCondition), 6)
                AppendValue(text, "ImportValueCount", item.ImportValues.Count, 6)
                ' Column names are joined only when there is at least one override, e.g. two
                ' values give "ImportValueColumns: ColA, ColB".
                If item.ImportValues.Count > 0 Then
                    AppendValue(text, "ImportValueColumns", String.Join(", ", item.ImportValues.Select(Function(value) value.ColumnName)), 6)
                End If
            End If
        Next
    End Sub

    Private Shared Sub AppendAdditionalContents(ByVal text As StringBuilder, ByVal contents As IEnumerable(Of AdditionalContent))
        text.AppendLine("  AdditionalContents:")
        If contents Is Nothing Then
            AppendValue(text, "Count", 0, 4)
            Return
        End If

        Dim items As List(Of AdditionalContent)

        items = contents.ToList
        AppendValue(text, "Count", items.Count, 4)
        For Each item As AdditionalContent In items
            If item Is Nothing Then
                text.AppendLine("    - <null>")
            Else
                ' A bare dash opens each entry, and its fields follow at indent 6.
                text.AppendLine("    -")
                AppendValue(text, NameOf(item.SourcePath), item.SourcePath, 6)
                AppendValue(text, NameOf(item.ArchivePath), item.ArchivePath, 6)
                AppendValue(text, NameOf(item.RootArchiveDirectory), item.RootArchiveDirectory, 6)
                AppendValue(text, NameOf(item.TargetPath), item.TargetPath, 6)
                AppendValue(text, NameOf(item.IncludeSubdirectories), item.IncludeSubdirectories, 6)
                AppendValue(text, NameOf(item.OverwriteExisting), item.OverwriteExisting, 6)
            End If
        Next
    End Sub

    Private Shared Sub AppendReferentialCleanups(ByVal text As StringBuilder, ByVal rules As IEnumerable(Of ReferentialCleanupRule))
        text.AppendLine("  ReferentialCleanups:")
        If rules Is Nothing Then
            AppendValue(text, "Count", 0, 4)
            Return
        End If

        Dim items As List(Of ReferentialCleanupRule)

        items = rules.ToList
        AppendValue(text, "Count", items.Count, 4)
        For Each item As ReferentialCleanupRule In items
            If item Is Nothing Then
                text.AppendLine("    - <null>")
            Else
                text.AppendLine("    -")
                AppendValue(text, NameOf(item.ChildTableName), item.ChildTableName, 6)
                AppendValue(text, NameOf(item.ChildColumnName), item.ChildColumnName, 6)
                AppendValue(text, NameOf(item.ParentTableName), item.ParentTableName, 6)
                AppendValue(text, NameOf(item.ParentColumnName), item.ParentColumnName, 6)
                AppendValue(text, NameOf(item.CleanupMode), item.CleanupMode, 6)
            End If
        Next
    End Sub

    Private Shared Sub AppendSensitiveValuesOmitted(ByVal text As StringBuilder)
        text.AppendLine("  " & GlobalStrings.MsgRequestSensitiveValuesOmitted)
    End Sub

    ''' <summary>
    ''' Indentation defaults to 2 for request-level fields, while sections use 4 and list items use
    ''' 6. For example, name "Count" with value 3 at indent 4 gives "    Count: 3".
    ''' </summary>
    Private Shared Sub AppendValue(ByVal text As StringBuilder, ByVal name As String, ByVal value As Object, Optional ByVal indent As Integer = 2)
        text.AppendLine($"{New String(" "c, indent)}{name}: {FormatValue(value)}")
    End Sub

    ''' <summary>
    ''' Null becomes "&lt;null&gt;" and a blank or whitespace-only string becomes "&lt;empty&gt;".
    ''' Dates use the round-trip "O" pattern, and everything else is formatted with the invariant
    ''' culture, so 1.5 logs as "1.5" whatever the machine's locale.
    ''' </summary>
    Private Shared Function FormatValue(ByVal value As Object) As String
        If value Is Nothing Then
            Return "<null>"
        ElseIf TypeOf value Is String AndAlso String.IsNullOrWhiteSpace(CStr(value)) Then
            Return "<empty>"
        ElseIf TypeOf value Is Date Then
            Return CDate(value).ToString("O")
        End If

        Return Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reading the property can throw InvalidOperationException. In that case the snapshot shows
    ''' "&lt;unavailable&gt;" instead of failing the whole log.
    ''' </summary>
    Private Shared Function GetConnectionDataSource(ByVal connection As System.Data.Common.DbConnection) As String
        If connection Is Nothing Then Return Nothing

        Try
            Return connection.DataSource
        Catch ex As InvalidOperationException
            Return "<unavailable>"
        End Try
    End Function

    Private Shared Function GetConnectionDatabase(ByVal connection As System.Data.Common.DbConnection) As String
        If connection Is Nothing Then Return Nothing

        Try
            Return connection.Database
        Catch ex As InvalidOperationException
            Return "<unavailable>"
        End Try
    End Function

    ''' <summary>
    ''' If the state cannot be read, it is reported as Closed rather than "&lt;unavailable&gt;".
    ''' </summary>
    Private Shared Function GetConnectionState(ByVal connection As System.Data.Common.DbConnection) As String
        If connection Is Nothing Then Return Nothing

        Try
            Return connection.State.ToString
        Catch ex As InvalidOperationException
            Return ConnectionState.Closed.ToString
        End Try
    End Function
End Class
