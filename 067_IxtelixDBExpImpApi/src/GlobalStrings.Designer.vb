<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"), System.Diagnostics.DebuggerNonUserCodeAttribute()>
Friend Class GlobalStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Sub New()
        MyBase.New
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.DBExpImp.Api.GlobalStrings", GetType(GlobalStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property DumpFormatExceptionDetails() As String
        Get
            Return ResourceManager.GetString("DumpFormatExceptionDetails", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property DumpFormatNoTable() As String
        Get
            Return ResourceManager.GetString("DumpFormatNoTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalContentArchivePathMissing() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalContentArchivePathMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalContentDoesNotExist() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalContentDoesNotExist", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalContentListContainsEmptyEntry() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalContentListContainsEmptyEntry", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalContentReservedBinaryDataCollision() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalContentReservedBinaryDataCollision", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalContentReservedDumpFileCollision() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalContentReservedDumpFileCollision", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalExportContentSourcePathMissing() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalExportContentSourcePathMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAdditionalImportContentTargetPathMissing() As String
        Get
            Return ResourceManager.GetString("ErrAdditionalImportContentTargetPathMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAmbiguousKeyMapping() As String
        Get
            Return ResourceManager.GetString("ErrAmbiguousKeyMapping", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAmbiguousRowDetection() As String
        Get
            Return ResourceManager.GetString("ErrAmbiguousRowDetection", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrArchivePathIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrArchivePathIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrArchivePathsMustRemainRelative() As String
        Get
            Return ResourceManager.GetString("ErrArchivePathsMustRemainRelative", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrArchiveRootDirectoriesMustRemainRelative() As String
        Get
            Return ResourceManager.GetString("ErrArchiveRootDirectoriesMustRemainRelative", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrArraySizeMustMatchCurrentCount() As String
        Get
            Return ResourceManager.GetString("ErrArraySizeMustMatchCurrentCount", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrAuxDataTypeCouldNotBeResolved() As String
        Get
            Return ResourceManager.GetString("ErrAuxDataTypeCouldNotBeResolved", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrBinaryDataReferenceMustBeFileName() As String
        Get
            Return ResourceManager.GetString("ErrBinaryDataReferenceMustBeFileName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrBinaryDataReferenceMustPointToBinFile() As String
        Get
            Return ResourceManager.GetString("ErrBinaryDataReferenceMustPointToBinFile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrCipherTextLengthInvalid() As String
        Get
            Return ResourceManager.GetString("ErrCipherTextLengthInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrColumnAlreadyAdded() As String
        Get
            Return ResourceManager.GetString("ErrColumnAlreadyAdded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrConvertFieldToDate() As String
        Get
            Return ResourceManager.GetString("ErrConvertFieldToDate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrConvertFieldToInteger() As String
        Get
            Return ResourceManager.GetString("ErrConvertFieldToInteger", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDatabaseCommitFailedUnknownTargetState() As String
        Get
            Return ResourceManager.GetString("ErrDatabaseCommitFailedUnknownTargetState", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDatabaseConnectionMissing() As String
        Get
            Return ResourceManager.GetString("ErrDatabaseConnectionMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDatabaseProviderMissing() As String
        Get
            Return ResourceManager.GetString("ErrDatabaseProviderMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDatabaseTypeMissing() As String
        Get
            Return ResourceManager.GetString("ErrDatabaseTypeMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDataTypeErrorOnBulkImport() As String
        Get
            Return ResourceManager.GetString("ErrDataTypeErrorOnBulkImport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDirectoryNotFound() As String
        Get
            Return ResourceManager.GetString("ErrDirectoryNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpAuthenticationFailed() As String
        Get
            Return ResourceManager.GetString("ErrDumpAuthenticationFailed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainerLengthInvalid() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainerLengthInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainerSignatureInvalid() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainerSignatureInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainerVersionUnsupported() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainerVersionUnsupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainsInvalidTableLine() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainsInvalidTableLine", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainsMultipleHeaders() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainsMultipleHeaders", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainsNoHeader() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainsNoHeader", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpContainsUnknownLineType() As String
        Get
            Return ResourceManager.GetString("ErrDumpContainsUnknownLineType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpDoesNotContainRequestedTable() As String
        Get
            Return ResourceManager.GetString("ErrDumpDoesNotContainRequestedTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpFileMissing() As String
        Get
            Return ResourceManager.GetString("ErrDumpFileMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrDumpFileNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpFilePathMissing() As String
        Get
            Return ResourceManager.GetString("ErrDumpFilePathMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpFilePathValueMissing() As String
        Get
            Return ResourceManager.GetString("ErrDumpFilePathValueMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpHeaderCouldNotBeRead() As String
        Get
            Return ResourceManager.GetString("ErrDumpHeaderCouldNotBeRead", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpHeaderMissing() As String
        Get
            Return ResourceManager.GetString("ErrDumpHeaderMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpLineCouldNotBeRead() As String
        Get
            Return ResourceManager.GetString("ErrDumpLineCouldNotBeRead", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpLineMissingLineType() As String
        Get
            Return ResourceManager.GetString("ErrDumpLineMissingLineType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpLineMissingTrailingSeparator() As String
        Get
            Return ResourceManager.GetString("ErrDumpLineMissingTrailingSeparator", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpLineUnknownLineType() As String
        Get
            Return ResourceManager.GetString("ErrDumpLineUnknownLineType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpMustContainExactlyOneDataDump() As String
        Get
            Return ResourceManager.GetString("ErrDumpMustContainExactlyOneDataDump", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrDumpMustNotContainTableNamesMoreThanOnce() As String
        Get
            Return ResourceManager.GetString("ErrDumpMustNotContainTableNamesMoreThanOnce", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrEncryptedDumpContainerIncomplete() As String
        Get
            Return ResourceManager.GetString("ErrEncryptedDumpContainerIncomplete", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrEncryptedDumpNotFound() As String
        Get
            Return ResourceManager.GetString("ErrEncryptedDumpNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrEncryptedDumpRequiresEncryptionRequest() As String
        Get
            Return ResourceManager.GetString("ErrEncryptedDumpRequiresEncryptionRequest", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrEncryptionAlgorithmUnsupported() As String
        Get
            Return ResourceManager.GetString("ErrEncryptionAlgorithmUnsupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrEncryptionPasswordIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrEncryptionPasswordIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrExportIntegrityProblemsFound() As String
        Get
            Return ResourceManager.GetString("ErrExportIntegrityProblemsFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrExportTargetMissing() As String
        Get
            Return ResourceManager.GetString("ErrExportTargetMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrExportUnsuccessful() As String
        Get
            Return ResourceManager.GetString("ErrExportUnsuccessful", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrFileNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrFilePathIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrFilePathIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrFirstRelevantDumpLineIsNoHeader() As String
        Get
            Return ResourceManager.GetString("ErrFirstRelevantDumpLineIsNoHeader", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportArchiveMissing() As String
        Get
            Return ResourceManager.GetString("ErrImportArchiveMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportIntegrityProviderNotSupported() As String
        Get
            Return ResourceManager.GetString("ErrImportIntegrityProviderNotSupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportIntegrityRevalidationProviderNotSupported() As String
        Get
            Return ResourceManager.GetString("ErrImportIntegrityRevalidationProviderNotSupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportRunContextNotOpened() As String
        Get
            Return ResourceManager.GetString("ErrImportRunContextNotOpened", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportStrategyInvalid() As String
        Get
            Return ResourceManager.GetString("ErrImportStrategyInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportUnsuccessful() As String
        Get
            Return ResourceManager.GetString("ErrImportUnsuccessful", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueCannotConvert() As String
        Get
            Return ResourceManager.GetString("ErrImportValueCannotConvert", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueColumnAddedMultipleTimes() As String
        Get
            Return ResourceManager.GetString("ErrImportValueColumnAddedMultipleTimes", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueColumnMissingInDump() As String
        Get
            Return ResourceManager.GetString("ErrImportValueColumnMissingInDump", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueColumnMissingInTarget() As String
        Get
            Return ResourceManager.GetString("ErrImportValueColumnMissingInTarget", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueColumnNameIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrImportValueColumnNameIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueForColumnMustNotBeEmpty() As String
        Get
            Return ResourceManager.GetString("ErrImportValueForColumnMustNotBeEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrImportValueListContainsEmptyEntry() As String
        Get
            Return ResourceManager.GetString("ErrImportValueListContainsEmptyEntry", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrIndexMustNotBeNegative() As String
        Get
            Return ResourceManager.GetString("ErrIndexMustNotBeNegative", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrInvalidArraySize() As String
        Get
            Return ResourceManager.GetString("ErrInvalidArraySize", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrInvalidAtDataType() As String
        Get
            Return ResourceManager.GetString("ErrInvalidAtDataType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrInvalidDumpData() As String
        Get
            Return ResourceManager.GetString("ErrInvalidDumpData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrIvLengthInvalid() As String
        Get
            Return ResourceManager.GetString("ErrIvLengthInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrKdfAlgorithmUnsupported() As String
        Get
            Return ResourceManager.GetString("ErrKdfAlgorithmUnsupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrKeyColumnNameIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrKeyColumnNameIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrLastTableBlockWithoutFields() As String
        Get
            Return ResourceManager.GetString("ErrLastTableBlockWithoutFields", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrLastTableBlockWithoutTypes() As String
        Get
            Return ResourceManager.GetString("ErrLastTableBlockWithoutTypes", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrLineOutsideTableBlock() As String
        Get
            Return ResourceManager.GetString("ErrLineOutsideTableBlock", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrMacAlgorithmUnsupported() As String
        Get
            Return ResourceManager.GetString("ErrMacAlgorithmUnsupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrMissingForeignKeyParentRow() As String
        Get
            Return ResourceManager.GetString("ErrMissingForeignKeyParentRow", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNewDumpsMustNotContainDataStatus() As String
        Get
            Return ResourceManager.GetString("ErrNewDumpsMustNotContainDataStatus", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNewDumpsMustNotContainDataStatusLiteral() As String
        Get
            Return ResourceManager.GetString("ErrNewDumpsMustNotContainDataStatusLiteral", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNewKeyIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrNewKeyIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNoDataRowRead() As String
        Get
            Return ResourceManager.GetString("ErrNoDataRowRead", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNoExportTableSelected() As String
        Get
            Return ResourceManager.GetString("ErrNoExportTableSelected", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNoImportableTargetColumnsForTable() As String
        Get
            Return ResourceManager.GetString("ErrNoImportableTargetColumnsForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNoMatchColumnsForTable() As String
        Get
            Return ResourceManager.GetString("ErrNoMatchColumnsForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNoRowDetectionForTable() As String
        Get
            Return ResourceManager.GetString("ErrNoRowDetectionForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrNoSinglePrimaryKeyForTable() As String
        Get
            Return ResourceManager.GetString("ErrNoSinglePrimaryKeyForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrOldKeyIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrOldKeyIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrPbkdf2IterationsInvalid() As String
        Get
            Return ResourceManager.GetString("ErrPbkdf2IterationsInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrPreviousTableBlockWithoutTypes() As String
        Get
            Return ResourceManager.GetString("ErrPreviousTableBlockWithoutTypes", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrProviderMissing() As String
        Get
            Return ResourceManager.GetString("ErrProviderMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrQueryIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrQueryIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrReferencedBinaryDataFileMissing() As String
        Get
            Return ResourceManager.GetString("ErrReferencedBinaryDataFileMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrReferencedBinaryDataFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrReferencedBinaryDataFileNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrSaltLengthInvalid() As String
        Get
            Return ResourceManager.GetString("ErrSaltLengthInvalid", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableHasNoPrimaryKeyForKeyMapping() As String
        Get
            Return ResourceManager.GetString("ErrTableHasNoPrimaryKeyForKeyMapping", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableLineMissingValidTableName() As String
        Get
            Return ResourceManager.GetString("ErrTableLineMissingValidTableName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableListContainsEmptyEntry() As String
        Get
            Return ResourceManager.GetString("ErrTableListContainsEmptyEntry", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableMissingInTargetDatabase() As String
        Get
            Return ResourceManager.GetString("ErrTableMissingInTargetDatabase", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableNameIsEmpty() As String
        Get
            Return ResourceManager.GetString("ErrTableNameIsEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableNamesContainsInvalidLineStructure() As String
        Get
            Return ResourceManager.GetString("ErrTableNamesContainsInvalidLineStructure", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableNamesContainsNoTableName() As String
        Get
            Return ResourceManager.GetString("ErrTableNamesContainsNoTableName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTableNamesContainsTableMultipleTimes() As String
        Get
            Return ResourceManager.GetString("ErrTableNamesContainsTableMultipleTimes", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrTypeLineBeforeFieldLine() As String
        Get
            Return ResourceManager.GetString("ErrTypeLineBeforeFieldLine", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrUnknownTypeCodeInColumn() As String
        Get
            Return ResourceManager.GetString("ErrUnknownTypeCodeInColumn", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrUnsupportedImportMode() As String
        Get
            Return ResourceManager.GetString("ErrUnsupportedImportMode", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrValueCountDoesNotMatchFieldCount() As String
        Get
            Return ResourceManager.GetString("ErrValueCountDoesNotMatchFieldCount", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrValueLineBeforeTypeLine() As String
        Get
            Return ResourceManager.GetString("ErrValueLineBeforeTypeLine", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrWhereConditionMustNotStartWithWhere() As String
        Get
            Return ResourceManager.GetString("ErrWhereConditionMustNotStartWithWhere", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveCannotExtractIntoOwnInputPath() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveCannotExtractIntoOwnInputPath", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveDuplicatePath() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveDuplicatePath", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveEmptyEntryPath() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveEmptyEntryPath", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveEntryPathTooLong() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveEntryPathTooLong", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveInvalidAbsoluteEntryPath() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveInvalidAbsoluteEntryPath", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveMustContainExactlyOneDataDump() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveMustContainExactlyOneDataDump", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveMustNotContainTableNamesMoreThanOnce() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveMustNotContainTableNamesMoreThanOnce", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchivePathSegmentTooLong() As String
        Get
            Return ResourceManager.GetString("ErrZipArchivePathSegmentTooLong", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveReservedWindowsFileName() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveReservedWindowsFileName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipArchiveUnsafeEntryPath() As String
        Get
            Return ResourceManager.GetString("ErrZipArchiveUnsafeEntryPath", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipEntryCompressionRatioExceeded() As String
        Get
            Return ResourceManager.GetString("ErrZipEntryCompressionRatioExceeded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipEntryExtractedSizeExceeded() As String
        Get
            Return ResourceManager.GetString("ErrZipEntryExtractedSizeExceeded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ErrZipFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrZipFileNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogDumpDataLineRemoved() As String
        Get
            Return ResourceManager.GetString("LogDumpDataLineRemoved", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogRunIdFormat() As String
        Get
            Return ResourceManager.GetString("LogRunIdFormat", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogRunIdLineFormat() As String
        Get
            Return ResourceManager.GetString("LogRunIdLineFormat", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSqlStatementRemoved() As String
        Get
            Return ResourceManager.GetString("LogSqlStatementRemoved", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWithoutRunId() As String
        Get
            Return ResourceManager.GetString("LogWithoutRunId", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentCanceledAfterCommit() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentCanceledAfterCommit", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentCopyCompleted() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentCopyCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentCopyStarted() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentCopyStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentFileCopied() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentFileCopied", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentFileReplaced() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentFileReplaced", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentFileSkipped() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentFileSkipped", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAdditionalContentPublishAfterCommitFailed() As String
        Get
            Return ResourceManager.GetString("MsgAdditionalContentPublishAfterCommitFailed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgAllTablesSelectedForExport() As String
        Get
            Return ResourceManager.GetString("MsgAllTablesSelectedForExport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgBinaryDataFileNotReferenced() As String
        Get
            Return ResourceManager.GetString("MsgBinaryDataFileNotReferenced", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgCheckForeignKeyStatementCreated() As String
        Get
            Return ResourceManager.GetString("MsgCheckForeignKeyStatementCreated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgCopyDirectory() As String
        Get
            Return ResourceManager.GetString("MsgCopyDirectory", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgCopyFile() As String
        Get
            Return ResourceManager.GetString("MsgCopyFile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgCyclicForeignKeyDependency() As String
        Get
            Return ResourceManager.GetString("MsgCyclicForeignKeyDependency", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDatabaseFull() As String
        Get
            Return ResourceManager.GetString("MsgDatabaseFull", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDataImported() As String
        Get
            Return ResourceManager.GetString("MsgDataImported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDataIsBeingImported() As String
        Get
            Return ResourceManager.GetString("MsgDataIsBeingImported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDeletedRowsFromTable() As String
        Get
            Return ResourceManager.GetString("MsgDeletedRowsFromTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDeletingExistingData() As String
        Get
            Return ResourceManager.GetString("MsgDeletingExistingData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDeletingRowsFromTable() As String
        Get
            Return ResourceManager.GetString("MsgDeletingRowsFromTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDisableRelations() As String
        Get
            Return ResourceManager.GetString("MsgDisableRelations", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDumpHeaderReadFailedPassedThrough() As String
        Get
            Return ResourceManager.GetString("MsgDumpHeaderReadFailedPassedThrough", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgDumpLineReadFailedPassedThrough() As String
        Get
            Return ResourceManager.GetString("MsgDumpLineReadFailedPassedThrough", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgEnableRelations() As String
        Get
            Return ResourceManager.GetString("MsgEnableRelations", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgEncryptedDumpLineCouldNotBeRead() As String
        Get
            Return ResourceManager.GetString("MsgEncryptedDumpLineCouldNotBeRead", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExistingDataDeleted() As String
        Get
            Return ResourceManager.GetString("MsgExistingDataDeleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExistingRowSkippedForAddIfMissing() As String
        Get
            Return ResourceManager.GetString("MsgExistingRowSkippedForAddIfMissing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExport() As String
        Get
            Return ResourceManager.GetString("MsgExport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportAdditionalContentCopyCompleted() As String
        Get
            Return ResourceManager.GetString("MsgExportAdditionalContentCopyCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportAdditionalContentCopyStarted() As String
        Get
            Return ResourceManager.GetString("MsgExportAdditionalContentCopyStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportArchiveCreated() As String
        Get
            Return ResourceManager.GetString("MsgExportArchiveCreated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportArchiveCreationStarted() As String
        Get
            Return ResourceManager.GetString("MsgExportArchiveCreationStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportCanceled() As String
        Get
            Return ResourceManager.GetString("MsgExportCanceled", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportCompleted() As String
        Get
            Return ResourceManager.GetString("MsgExportCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExported() As String
        Get
            Return ResourceManager.GetString("MsgExported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportedTable() As String
        Get
            Return ResourceManager.GetString("MsgExportedTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportingTable() As String
        Get
            Return ResourceManager.GetString("MsgExportingTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportIntegrityCheckStarted() As String
        Get
            Return ResourceManager.GetString("MsgExportIntegrityCheckStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportIntegrityForeignKeyDisabled() As String
        Get
            Return ResourceManager.GetString("MsgExportIntegrityForeignKeyDisabled", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportIntegrityForeignKeyNotTrusted() As String
        Get
            Return ResourceManager.GetString("MsgExportIntegrityForeignKeyNotTrusted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportIntegrityForeignKeyViolation() As String
        Get
            Return ResourceManager.GetString("MsgExportIntegrityForeignKeyViolation", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportIntegrityProviderNotFullySupported() As String
        Get
            Return ResourceManager.GetString("MsgExportIntegrityProviderNotFullySupported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportRequestSnapshot() As String
        Get
            Return ResourceManager.GetString("MsgExportRequestSnapshot", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportScope() As String
        Get
            Return ResourceManager.GetString("MsgExportScope", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportSelectedTables() As String
        Get
            Return ResourceManager.GetString("MsgExportSelectedTables", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportStarted() As String
        Get
            Return ResourceManager.GetString("MsgExportStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportSucceeded() As String
        Get
            Return ResourceManager.GetString("MsgExportSucceeded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgExportTempDirectoryDeleteFailed() As String
        Get
            Return ResourceManager.GetString("MsgExportTempDirectoryDeleteFailed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgFinalizeImport() As String
        Get
            Return ResourceManager.GetString("MsgFinalizeImport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgFinishAsyncTaskExport() As String
        Get
            Return ResourceManager.GetString("MsgFinishAsyncTaskExport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportArchiveExtractionCompleted() As String
        Get
            Return ResourceManager.GetString("MsgImportArchiveExtractionCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportArchiveExtractionStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportArchiveExtractionStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportCanceled() As String
        Get
            Return ResourceManager.GetString("MsgImportCanceled", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportDataForTable() As String
        Get
            Return ResourceManager.GetString("MsgImportDataForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportDumpStructureReadCompleted() As String
        Get
            Return ResourceManager.GetString("MsgImportDumpStructureReadCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportDumpStructureReadStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportDumpStructureReadStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImported() As String
        Get
            Return ResourceManager.GetString("MsgImported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityCheckStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityCheckStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityForeignKeyRevalidated() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityForeignKeyRevalidated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityRevalidationStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityRevalidationStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityTargetForeignKeyDisabled() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityTargetForeignKeyDisabled", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityTargetForeignKeyDisabledTolerated() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityTargetForeignKeyDisabledTolerated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityTargetForeignKeyNotTrusted() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityTargetForeignKeyNotTrusted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportIntegrityTargetForeignKeyNotTrustedTolerated() As String
        Get
            Return ResourceManager.GetString("MsgImportIntegrityTargetForeignKeyNotTrustedTolerated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportPreparingData() As String
        Get
            Return ResourceManager.GetString("MsgImportPreparingData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportRequestSnapshot() As String
        Get
            Return ResourceManager.GetString("MsgImportRequestSnapshot", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportStartedAt() As String
        Get
            Return ResourceManager.GetString("MsgImportStartedAt", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportSucceeded() As String
        Get
            Return ResourceManager.GetString("MsgImportSucceeded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportTableOrderValidationCompleted() As String
        Get
            Return ResourceManager.GetString("MsgImportTableOrderValidationCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportTableOrderValidationStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportTableOrderValidationStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportTargetSchemaMappingCompleted() As String
        Get
            Return ResourceManager.GetString("MsgImportTargetSchemaMappingCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportTargetSchemaMappingStarted() As String
        Get
            Return ResourceManager.GetString("MsgImportTargetSchemaMappingStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportTempDirectoryDeleteFailed() As String
        Get
            Return ResourceManager.GetString("MsgImportTempDirectoryDeleteFailed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportUnsuccessful() As String
        Get
            Return ResourceManager.GetString("MsgImportUnsuccessful", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgImportValueCouldNotBeAssignedToColumn() As String
        Get
            Return ResourceManager.GetString("MsgImportValueCouldNotBeAssignedToColumn", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgInvalidDumpLinePassedThrough() As String
        Get
            Return ResourceManager.GetString("MsgInvalidDumpLinePassedThrough", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgLoadingKeys() As String
        Get
            Return ResourceManager.GetString("MsgLoadingKeys", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgNoRowsToImportForTable() As String
        Get
            Return ResourceManager.GetString("MsgNoRowsToImportForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgNoUpdatableColumnsForTable() As String
        Get
            Return ResourceManager.GetString("MsgNoUpdatableColumnsForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgOpenInterfaceImport() As String
        Get
            Return ResourceManager.GetString("MsgOpenInterfaceImport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgOverwriteExistingData() As String
        Get
            Return ResourceManager.GetString("MsgOverwriteExistingData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgPathExport() As String
        Get
            Return ResourceManager.GetString("MsgPathExport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgPathImport() As String
        Get
            Return ResourceManager.GetString("MsgPathImport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgPrepareKeysForTable() As String
        Get
            Return ResourceManager.GetString("MsgPrepareKeysForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgProviderDoesNotSupportTransactions() As String
        Get
            Return ResourceManager.GetString("MsgProviderDoesNotSupportTransactions", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgRelation() As String
        Get
            Return ResourceManager.GetString("MsgRelation", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgRelationsCouldNotBeReenabledAfterFailedImport() As String
        Get
            Return ResourceManager.GetString("MsgRelationsCouldNotBeReenabledAfterFailedImport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgRequestSensitiveValuesOmitted() As String
        Get
            Return ResourceManager.GetString("MsgRequestSensitiveValuesOmitted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgRollbackFailedAfterImportFailure() As String
        Get
            Return ResourceManager.GetString("MsgRollbackFailedAfterImportFailure", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgRowsImported() As String
        Get
            Return ResourceManager.GetString("MsgRowsImported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgRunReferentialCleanup() As String
        Get
            Return ResourceManager.GetString("MsgRunReferentialCleanup", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgSkippedDataImportForTable() As String
        Get
            Return ResourceManager.GetString("MsgSkippedDataImportForTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgStartingAsyncTaskExport() As String
        Get
            Return ResourceManager.GetString("MsgStartingAsyncTaskExport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgStartingAsyncTaskImport() As String
        Get
            Return ResourceManager.GetString("MsgStartingAsyncTaskImport", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgTableUsesHeuristicRowDetection() As String
        Get
            Return ResourceManager.GetString("MsgTableUsesHeuristicRowDetection", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgTempDirectoryDeleteCompleted() As String
        Get
            Return ResourceManager.GetString("MsgTempDirectoryDeleteCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgTempDirectoryDeleteStarted() As String
        Get
            Return ResourceManager.GetString("MsgTempDirectoryDeleteStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgTimeout() As String
        Get
            Return ResourceManager.GetString("MsgTimeout", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgTotalTime() As String
        Get
            Return ResourceManager.GetString("MsgTotalTime", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgUnknownAdditionalArchiveContentIgnored() As String
        Get
            Return ResourceManager.GetString("MsgUnknownAdditionalArchiveContentIgnored", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgValidateForeignKeyParents() As String
        Get
            Return ResourceManager.GetString("MsgValidateForeignKeyParents", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressAdditionalFilesExported() As String
        Get
            Return ResourceManager.GetString("ProgressAdditionalFilesExported", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressDeleteDataFromTable() As String
        Get
            Return ResourceManager.GetString("ProgressDeleteDataFromTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressDeleteTempFiles() As String
        Get
            Return ResourceManager.GetString("ProgressDeleteTempFiles", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressExportCompleted() As String
        Get
            Return ResourceManager.GetString("ProgressExportCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressExportRow() As String
        Get
            Return ResourceManager.GetString("ProgressExportRow", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressExportStarted() As String
        Get
            Return ResourceManager.GetString("ProgressExportStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressExportTable() As String
        Get
            Return ResourceManager.GetString("ProgressExportTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportCompleted() As String
        Get
            Return ResourceManager.GetString("ProgressImportCompleted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportDataIntoTable() As String
        Get
            Return ResourceManager.GetString("ProgressImportDataIntoTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportFinalizingDetail() As String
        Get
            Return ResourceManager.GetString("ProgressImportFinalizingDetail", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportFinalizingOverall() As String
        Get
            Return ResourceManager.GetString("ProgressImportFinalizingOverall", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportPreparingData() As String
        Get
            Return ResourceManager.GetString("ProgressImportPreparingData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportRow() As String
        Get
            Return ResourceManager.GetString("ProgressImportRow", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportRowShort() As String
        Get
            Return ResourceManager.GetString("ProgressImportRowShort", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportStarted() As String
        Get
            Return ResourceManager.GetString("ProgressImportStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressImportTable() As String
        Get
            Return ResourceManager.GetString("ProgressImportTable", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressRecordProcessed() As String
        Get
            Return ResourceManager.GetString("ProgressRecordProcessed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressSetupKeys() As String
        Get
            Return ResourceManager.GetString("ProgressSetupKeys", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ProgressWaitForKeySetup() As String
        Get
            Return ResourceManager.GetString("ProgressWaitForKeySetup", resourceCulture)
        End Get
    End Property
End Class
