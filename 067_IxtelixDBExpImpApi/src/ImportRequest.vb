Option Strict On

Imports System.IO

''' <summary>
''' Describes all inputs for a single import.
''' </summary>
Public NotInheritable Class ImportRequest
    ''' <summary>
    ''' Gets or sets the connection details.
    ''' </summary>
    Public Property Connection As DbConnectionRequest

    ''' <summary>
    ''' Backward-compatible alias for <see cref="InputFilePath"/>.
    ''' </summary>
    Friend Property ArchivePath As String

    ''' <summary>
    ''' Gets or sets the archive that should be imported.
    ''' </summary>
    Public Property InputFilePath As String

    ''' <summary>
    ''' Gets or sets the import strategy.
    ''' </summary>
    Public Property LoadType As LoadType

    ''' <summary>
    ''' Gets or sets a value indicating whether missing database tables should be skipped.
    ''' </summary>
    Public Property SkipMissingTables As Boolean

    ''' <summary>
    ''' Gets or sets a value indicating whether the archive still contains an old line-encryption attribute.
    ''' </summary>
    Friend Property HasLegacyLineEncryption As Boolean

    ''' <summary>
    ''' Gets or sets the archive encryption settings.
    ''' </summary>
    Public Property Encryption As EncryptionRequest

    ''' <summary>
    ''' Gets or sets integrity check handling for imports.
    ''' </summary>
    Public Property IntegrityCheck As ImportIntegrityCheckOptions

    ''' <summary>
    ''' Gets the additional files and directories that should be imported separately.
    ''' </summary>
    Public ReadOnly Property AdditionalContents As New List(Of AdditionalContent)

    ''' <summary>
    ''' Gets the tables that should be imported explicitly.
    ''' </summary>
    Public ReadOnly Property Tables As New List(Of TableInfo)

    ''' <summary>
    ''' Gets the referential cleanup rules that should run before importing dependent table data.
    ''' </summary>
    Public ReadOnly Property ReferentialCleanups As New List(Of ReferentialCleanupRule)

    ''' <summary>
    ''' Gets or sets the temporary working directory used during staging.
    ''' </summary>
    Friend Property WorkingDirectory As String

    Public Sub New()
        Me.LoadType = Ixtelix.DBExpImp.Api.LoadType.Overwrite
    End Sub

    ''' <summary>
    ''' Throws InvalidOperationException at the first rule that fails. It also fills in
    ''' InputFilePath or ArchivePath from the other, so read those paths only after this has
    ''' run.
    ''' </summary>
    Friend Sub Validate()
        ' This check comes before Connection.Validate, which would otherwise fail with a
        ' NullReferenceException instead of this message.
        If Connection Is Nothing Then
            Throw New InvalidOperationException(GlobalStrings.ErrDatabaseConnectionMissing)
        End If

        Connection.Validate()

        ' A blank InputFilePath takes the Friend alias ArchivePath, and then a blank
        ' ArchivePath takes InputFilePath. Either one is enough, and afterwards both hold the
        ' same value. If both are set and differ, neither is overwritten and only
        ' InputFilePath is checked below.
        If String.IsNullOrWhiteSpace(InputFilePath) AndAlso Not String.IsNullOrWhiteSpace(ArchivePath) Then
            InputFilePath = ArchivePath
        End If

        If String.IsNullOrWhiteSpace(ArchivePath) AndAlso Not String.IsNullOrWhiteSpace(InputFilePath) Then
            ArchivePath = InputFilePath
        End If

        If String.IsNullOrWhiteSpace(InputFilePath) Then
            Throw New InvalidOperationException(GlobalStrings.ErrImportArchiveMissing)
        End If

        ' Any integer can be cast to LoadType, so undefined values are rejected here. The
        ' constructor default of Overwrite always passes.
        If Not [Enum].IsDefined(GetType(LoadType), Me.LoadType) Then
            Throw New InvalidOperationException(GlobalStrings.ErrImportStrategyInvalid)
        End If

        RequestValidation.ValidateEncryption(Encryption)
        RequestValidation.ValidateTables(Tables)
        RequestValidation.ValidateAdditionalContentForImport(AdditionalContents)
        RequestValidation.ValidateReferentialCleanups(ReferentialCleanups)
    End Sub
End Class
