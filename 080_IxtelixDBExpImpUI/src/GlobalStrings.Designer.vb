Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
Public Class GlobalStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.DBExpImp.UI.GlobalStrings", GetType(GlobalStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Cancel.
    '''</summary>
    Public Shared ReadOnly Property BtnCancel() As String
        Get
            Return ResourceManager.GetString("BtnCancel", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import.
    '''</summary>
    Public Shared ReadOnly Property BtnImport() As String
        Get
            Return ResourceManager.GetString("BtnImport", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Cancellation requested before import execution started..
    '''</summary>
    Public Shared ReadOnly Property ErrImportCanceledBeforeStart() As String
        Get
            Return ResourceManager.GetString("ErrImportCanceledBeforeStart", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Database:.
    '''</summary>
    Public Shared ReadOnly Property lblDatabase() As String
        Get
            Return ResourceManager.GetString("lblDatabase", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Application Server:.
    '''</summary>
    Public Shared ReadOnly Property lblDBAppServerInfo() As String
        Get
            Return ResourceManager.GetString("lblDBAppServerInfo", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Dump:.
    '''</summary>
    Public Shared ReadOnly Property lblDump() As String
        Get
            Return ResourceManager.GetString("lblDump", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Export date:.
    '''</summary>
    Public Shared ReadOnly Property lblExportDate() As String
        Get
            Return ResourceManager.GetString("lblExportDate", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Do you want to continue with the import?.
    '''</summary>
    Public Shared ReadOnly Property lblImportConfirm() As String
        Get
            Return ResourceManager.GetString("lblImportConfirm", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import Strategy:.
    '''</summary>
    Public Shared ReadOnly Property lblImportStrategy() As String
        Get
            Return ResourceManager.GetString("lblImportStrategy", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Info.
    '''</summary>
    Public Shared ReadOnly Property lblInfo() As String
        Get
            Return ResourceManager.GetString("lblInfo", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Product:.
    '''</summary>
    Public Shared ReadOnly Property lblProduct() As String
        Get
            Return ResourceManager.GetString("lblProduct", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Product Version:.
    '''</summary>
    Public Shared ReadOnly Property lblProductVersion() As String
        Get
            Return ResourceManager.GetString("lblProductVersion", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Schema Version:.
    '''</summary>
    Public Shared ReadOnly Property lblSchemaVersion() As String
        Get
            Return ResourceManager.GetString("lblSchemaVersion", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Server:.
    '''</summary>
    Public Shared ReadOnly Property lblServer() As String
        Get
            Return ResourceManager.GetString("lblServer", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Selected target paths:.
    '''</summary>
    Public Shared ReadOnly Property lblTargetPaths() As String
        Get
            Return ResourceManager.GetString("lblTargetPaths", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Tenant:.
    '''</summary>
    Public Shared ReadOnly Property lblTenant() As String
        Get
            Return ResourceManager.GetString("lblTenant", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Warnings:.
    '''</summary>
    Public Shared ReadOnly Property lblWarnings() As String
        Get
            Return ResourceManager.GetString("lblWarnings", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Do you really want to cancel this operation?.
    '''</summary>
    Public Shared ReadOnly Property MsgConfirmCancel() As String
        Get
            Return ResourceManager.GetString("MsgConfirmCancel", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Add all imported rows to the target tables.
    '''</summary>
    Public Shared ReadOnly Property MsgImportAddAllRows() As String
        Get
            Return ResourceManager.GetString("MsgImportAddAllRows", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Review the selected target paths, choose an import strategy and confirm the import to continue..
    '''</summary>
    Public Shared ReadOnly Property MsgImportConfirmRequired() As String
        Get
            Return ResourceManager.GetString("MsgImportConfirmRequired", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Stop the import process if any conflict is detected.
    '''</summary>
    Public Shared ReadOnly Property MsgImportConflictAbort() As String
        Get
            Return ResourceManager.GetString("MsgImportConflictAbort", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Insert rows into the target tables if they do not exist, based on the primary key.
    '''</summary>
    Public Shared ReadOnly Property MsgImportInsertMissingRows() As String
        Get
            Return ResourceManager.GetString("MsgImportInsertMissingRows", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Keep existing rows into the target tables.
    '''</summary>
    Public Shared ReadOnly Property MsgImportKeepExistingRows() As String
        Get
            Return ResourceManager.GetString("MsgImportKeepExistingRows", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Target data of the selected target paths will be deleted before importing the dump..
    '''</summary>
    Public Shared ReadOnly Property MsgImportOverwriteDeletesTarget() As String
        Get
            Return ResourceManager.GetString("MsgImportOverwriteDeletesTarget", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Target data of the selected target paths will be replaced by the content of the dump..
    '''</summary>
    Public Shared ReadOnly Property MsgImportOverwriteReplacesData() As String
        Get
            Return ResourceManager.GetString("MsgImportOverwriteReplacesData", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Generate new values for the import conflict key columns.
    '''</summary>
    Public Shared ReadOnly Property MsgImportRegenerateKeys() As String
        Get
            Return ResourceManager.GetString("MsgImportRegenerateKeys", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to This import is not automatically reversible and must be considered undo not possible..
    '''</summary>
    Public Shared ReadOnly Property MsgImportUndoWarning() As String
        Get
            Return ResourceManager.GetString("MsgImportUndoWarning", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Write the imported rows into the target tables if they already exist, based on the primary key.
    '''</summary>
    Public Shared ReadOnly Property MsgImportUpdateRows() As String
        Get
            Return ResourceManager.GetString("MsgImportUpdateRows", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The operation was canceled.
    '''</summary>
    Public Shared ReadOnly Property MsgOperationCanceled() As String
        Get
            Return ResourceManager.GetString("MsgOperationCanceled", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The operation failed..
    '''</summary>
    Public Shared ReadOnly Property MsgOperationFailed() As String
        Get
            Return ResourceManager.GetString("MsgOperationFailed", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to The operation completed successfully..
    '''</summary>
    Public Shared ReadOnly Property MsgOperationSucceeded() As String
        Get
            Return ResourceManager.GetString("MsgOperationSucceeded", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Completing.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseCompleting() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseCompleting", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Creating archive.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseCreatingArchive() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseCreatingArchive", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Extracting archive.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseExtractingArchive() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseExtractingArchive", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Finalizing import.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseFinalizingImport() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseFinalizingImport", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Initializing.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseInitializing() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseInitializing", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Processing additional content.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseProcessingAdditionalContent() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseProcessingAdditionalContent", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Processing binary data.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseProcessingBinaryData() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseProcessingBinaryData", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Processing rows.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseProcessingRows() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseProcessingRows", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Processing tables.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseProcessingTables() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseProcessingTables", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Reading schema.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseReadingSchema() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseReadingSchema", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Validating.
    '''</summary>
    Public Shared ReadOnly Property ProgressPhaseValidating() As String
        Get
            Return ResourceManager.GetString("ProgressPhaseValidating", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Canceled.
    '''</summary>
    Public Shared ReadOnly Property ProgressStatusCanceled() As String
        Get
            Return ResourceManager.GetString("ProgressStatusCanceled", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Cancellation requested.
    '''</summary>
    Public Shared ReadOnly Property ProgressStatusCancellationRequested() As String
        Get
            Return ResourceManager.GetString("ProgressStatusCancellationRequested", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Completed.
    '''</summary>
    Public Shared ReadOnly Property ProgressStatusCompleted() As String
        Get
            Return ResourceManager.GetString("ProgressStatusCompleted", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Failed.
    '''</summary>
    Public Shared ReadOnly Property ProgressStatusFailed() As String
        Get
            Return ResourceManager.GetString("ProgressStatusFailed", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Running.
    '''</summary>
    Public Shared ReadOnly Property ProgressStatusRunning() As String
        Get
            Return ResourceManager.GetString("ProgressStatusRunning", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Confirm Cancellation.
    '''</summary>
    Public Shared ReadOnly Property TitleConfirmCancel() As String
        Get
            Return ResourceManager.GetString("TitleConfirmCancel", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Export.
    '''</summary>
    Public Shared ReadOnly Property TitleExport() As String
        Get
            Return ResourceManager.GetString("TitleExport", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Import.
    '''</summary>
    Public Shared ReadOnly Property TitleImport() As String
        Get
            Return ResourceManager.GetString("TitleImport", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Confirm Import.
    '''</summary>
    Public Shared ReadOnly Property TitleImportConfirmation() As String
        Get
            Return ResourceManager.GetString("TitleImportConfirmation", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Allow full checksum revalidation even if the logical dump checksum is trusted.
    '''</summary>
    Public Shared ReadOnly Property lblImportIntegrityAllowUntrusted() As String
        Get
            Return ResourceManager.GetString("lblImportIntegrityAllowUntrusted", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Allow the import to continue even if integrity validation detects violations.
    '''</summary>
    Public Shared ReadOnly Property lblImportIntegrityAllowViolations() As String
        Get
            Return ResourceManager.GetString("lblImportIntegrityAllowViolations", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Integrity:.
    '''</summary>
    Public Shared ReadOnly Property lblImportIntegrityCheck() As String
        Get
            Return ResourceManager.GetString("lblImportIntegrityCheck", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Revalidate the integrity of the dump content before running the import..
    '''</summary>
    Public Shared ReadOnly Property lblImportIntegrityRevalidate() As String
        Get
            Return ResourceManager.GetString("lblImportIntegrityRevalidate", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to canceled.
    '''</summary>
    Public Shared ReadOnly Property TitleSuffixCanceled() As String
        Get
            Return ResourceManager.GetString("TitleSuffixCanceled", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to completed.
    '''</summary>
    Public Shared ReadOnly Property TitleSuffixCompleted() As String
        Get
            Return ResourceManager.GetString("TitleSuffixCompleted", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to failed.
    '''</summary>
    Public Shared ReadOnly Property TitleSuffixFailed() As String
        Get
            Return ResourceManager.GetString("TitleSuffixFailed", resourceCulture)
        End Get
    End Property
End Class
