Option Strict On

Imports System.IO

''' <summary>
''' Describes all inputs for a single export.
''' </summary>
Public NotInheritable Class ExportRequest
    ''' <summary>
    ''' Gets or sets the connection details.
    ''' </summary>
    Public Property Connection As DbConnectionRequest

    ''' <summary>
    ''' Backward-compatible alias for <see cref="OutputFilePath"/>.
    ''' </summary>
    Friend Property ArchivePath As String

    ''' <summary>
    ''' Gets or sets the data package file that should be created.
    ''' </summary>
    Public Property OutputFilePath As String

    ''' <summary>
    ''' Gets or sets a value indicating whether the archive metadata still contains an old line-encryption attribute.
    ''' </summary>
    Friend Property HasLegacyLineEncryption As Boolean

    ''' <summary>
    ''' Gets or sets the archive encryption settings.
    ''' </summary>
    Public Property Encryption As EncryptionRequest

    ''' <summary>
    ''' Gets or sets the dump header metadata written next to the archive as FMD.
    ''' </summary>
    Public Property Header As DumpHeaderRequest

    ''' <summary>
    ''' Gets or sets integrity check handling for exports.
    ''' </summary>
    Public Property IntegrityCheck As ExportIntegrityCheckOptions

    ''' <summary>
    ''' Gets the additional files and directories that should be included with the archive.
    ''' </summary>
    Public ReadOnly Property AdditionalContents As New List(Of AdditionalContent)

    ''' <summary>
    ''' Gets the tables that should be exported explicitly.
    ''' </summary>
    Public ReadOnly Property Tables As New List(Of TableInfo)

    ''' <summary>
    ''' Gets or sets the temporary working directory used during staging.
    ''' </summary>
    Friend Property WorkingDirectory As String

    ''' <summary>
    ''' Throws InvalidOperationException at the first rule that fails. It also fills in
    ''' OutputFilePath or ArchivePath from the other, so read those paths only after this has
    ''' run.
    ''' </summary>
    Friend Sub Validate()
        ' This check comes before Connection.Validate, which would otherwise fail with a
        ' NullReferenceException instead of this message.
        If Connection Is Nothing Then
            Throw New InvalidOperationException(GlobalStrings.ErrDatabaseConnectionMissing)
        End If

        Connection.Validate()

        ' A blank OutputFilePath takes the Friend alias ArchivePath, then a blank ArchivePath
        ' takes OutputFilePath. If both are set and differ, neither changes and only
        ' OutputFilePath is checked.
        If String.IsNullOrWhiteSpace(OutputFilePath) AndAlso Not String.IsNullOrWhiteSpace(ArchivePath) Then
            OutputFilePath = ArchivePath
        End If

        If String.IsNullOrWhiteSpace(ArchivePath) AndAlso Not String.IsNullOrWhiteSpace(OutputFilePath) Then
            ArchivePath = OutputFilePath
        End If

        If String.IsNullOrWhiteSpace(OutputFilePath) Then
            Throw New InvalidOperationException(GlobalStrings.ErrExportTargetMissing)
        End If

        ' Unlike an import, an export must have header metadata, and it has no load strategy
        ' to check.
        If Header Is Nothing Then
            Throw New InvalidOperationException(GlobalStrings.ErrDumpHeaderMissing)
        End If

        RequestValidation.ValidateEncryption(Encryption)
        RequestValidation.ValidateTables(Tables)
        RequestValidation.ValidateAdditionalContentForExport(AdditionalContents)
    End Sub
End Class
