Option Strict On
Option Explicit On

Imports System


<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class MobileSyncStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
        MyBase.New()
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.MobileSync.MobileSyncStrings", GetType(MobileSyncStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
    '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Public Shared ReadOnly Property ConstArchiveFolderName() As String
        Get
            Return ResourceManager.GetString("ConstArchiveFolderName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ConstInputFolderName() As String
        Get
            Return ResourceManager.GetString("ConstInputFolderName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ConstOutputFolderName() As String
        Get
            Return ResourceManager.GetString("ConstOutputFolderName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ConstRestoredFileLable() As String
        Get
            Return ResourceManager.GetString("ConstRestoredFileLable", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ConstTempRootFolderName() As String
        Get
            Return ResourceManager.GetString("ConstTempRootFolderName", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrCopyFromDev() As String
        Get
            Return ResourceManager.GetString("ErrCopyFromDev", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrDestFolderNotFound() As String
        Get
            Return ResourceManager.GetString("ErrDestFolderNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrDevNotEmpty() As String
        Get
            Return ResourceManager.GetString("ErrDevNotEmpty", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrDirectoryNotFound() As String
        Get
            Return ResourceManager.GetString("ErrDirectoryNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrDirectoryPathNotExist() As String
        Get
            Return ResourceManager.GetString("ErrDirectoryPathNotExist", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrExportFileNotCreated() As String
        Get
            Return ResourceManager.GetString("ErrExportFileNotCreated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrExternalDriveNotFound() As String
        Get
            Return ResourceManager.GetString("ErrExternalDriveNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFileExists() As String
        Get
            Return ResourceManager.GetString("ErrFileExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFileNotArchivated() As String
        Get
            Return ResourceManager.GetString("ErrFileNotArchivated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFileNotCopied() As String
        Get
            Return ResourceManager.GetString("ErrFileNotCopied", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrFileNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFileNotImported() As String
        Get
            Return ResourceManager.GetString("ErrFileNotImported", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFilePathNotExist() As String
        Get
            Return ResourceManager.GetString("ErrFilePathNotExist", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrFilePathNotFound() As String
        Get
            Return ResourceManager.GetString("ErrFilePathNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrInExternalDriveLib() As String
        Get
            Return ResourceManager.GetString("ErrInExternalDriveLib", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrMobileImportNoDeviceFound() As String
        Get
            Return ResourceManager.GetString("ErrMobileImportNoDeviceFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrNoDirectoryPath() As String
        Get
            Return ResourceManager.GetString("ErrNoDirectoryPath", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrNoPropNamesExists() As String
        Get
            Return ResourceManager.GetString("ErrNoPropNamesExists", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrNoTargetPropertiesSpecified() As String
        Get
            Return ResourceManager.GetString("ErrNoTargetPropertiesSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrorText() As String
        Get
            Return ResourceManager.GetString("ErrorText", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrPropNotFoundInSourceList() As String
        Get
            Return ResourceManager.GetString("ErrPropNotFoundInSourceList", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrSrcFileNotFound() As String
        Get
            Return ResourceManager.GetString("ErrSrcFileNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property ErrUnknownUpdateMode() As String
        Get
            Return ResourceManager.GetString("ErrUnknownUpdateMode", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCanceled() As String
        Get
            Return ResourceManager.GetString("LogCanceled", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataAddData() As String
        Get
            Return ResourceManager.GetString("LogCopyDataAddData", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataAddressNotFound() As String
        Get
            Return ResourceManager.GetString("LogCopyDataAddressNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataAddressSkiped() As String
        Get
            Return ResourceManager.GetString("LogCopyDataAddressSkiped", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataAddressUpdateCont() As String
        Get
            Return ResourceManager.GetString("LogCopyDataAddressUpdateCont", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataAutonumberColumn() As String
        Get
            Return ResourceManager.GetString("LogCopyDataAutonumberColumn", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCopyPropertyValuesEnd() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCopyPropertyValuesEnd", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCopyPropertyValuesStart() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCopyPropertyValuesStart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCopyRowsEnd() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCopyRowsEnd", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCopyRowsStart() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCopyRowsStart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfRowsAdded() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfRowsAdded", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfRowsCopied() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfRowsCopied", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfRowsSkipped() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfRowsSkipped", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfRowsUpdated() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfRowsUpdated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfSameProperties() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfSameProperties", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfSuccessfullyCopied() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfSuccessfullyCopied", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataCountOfValuesNotCopied() As String
        Get
            Return ResourceManager.GetString("LogCopyDataCountOfValuesNotCopied", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataFailed() As String
        Get
            Return ResourceManager.GetString("LogCopyDataFailed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataFindSameProperties() As String
        Get
            Return ResourceManager.GetString("LogCopyDataFindSameProperties", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataFromTo() As String
        Get
            Return ResourceManager.GetString("LogCopyDataFromTo", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNewRowCreated() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNewRowCreated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoAdditionalProperties() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoAdditionalProperties", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoDatePropFoundInDestinationObj() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoDatePropFoundInDestinationObj", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoDatePropFoundInSourceObj() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoDatePropFoundInSourceObj", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoKeyPropFound() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoKeyPropFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoRowFoundWithKey() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoRowFoundWithKey", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoRowsAdded() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoRowsAdded", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoRowsCopied() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoRowsCopied", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoRowsSkipped() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoRowsSkipped", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoRowsUpdated() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoRowsUpdated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNotAllPropsFoundInTargetObj() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNotAllPropsFoundInTargetObj", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataNoTargetPropSpecified() As String
        Get
            Return ResourceManager.GetString("LogCopyDataNoTargetPropSpecified", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropertyIsNotOfTypeDate() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropertyIsNotOfTypeDate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropertyNotChanged() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropertyNotChanged", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropertyNotFound() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropertyNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropIsReadonly() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropIsReadonly", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropNotFound() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropNotFoundNotUpdated() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropNotFoundNotUpdated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropsNotFoundInTargetObj() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropsNotFoundInTargetObj", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataPropValueInfo() As String
        Get
            Return ResourceManager.GetString("LogCopyDataPropValueInfo", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataRowSkipped() As String
        Get
            Return ResourceManager.GetString("LogCopyDataRowSkipped", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataSaveData() As String
        Get
            Return ResourceManager.GetString("LogCopyDataSaveData", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataSetAdditionalPropertiesEnd() As String
        Get
            Return ResourceManager.GetString("LogCopyDataSetAdditionalPropertiesEnd", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataSetAdditionalPropertiesStart() As String
        Get
            Return ResourceManager.GetString("LogCopyDataSetAdditionalPropertiesStart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataSuccessfully() As String
        Get
            Return ResourceManager.GetString("LogCopyDataSuccessfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataTourNotFound() As String
        Get
            Return ResourceManager.GetString("LogCopyDataTourNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataUpdateContainer() As String
        Get
            Return ResourceManager.GetString("LogCopyDataUpdateContainer", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataUpdateDataFromTo() As String
        Get
            Return ResourceManager.GetString("LogCopyDataUpdateDataFromTo", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataUpdateRowsEnd() As String
        Get
            Return ResourceManager.GetString("LogCopyDataUpdateRowsEnd", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataUpdateRowsStart() As String
        Get
            Return ResourceManager.GetString("LogCopyDataUpdateRowsStart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataValueAdded() As String
        Get
            Return ResourceManager.GetString("LogCopyDataValueAdded", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataValueRemoved() As String
        Get
            Return ResourceManager.GetString("LogCopyDataValueRemoved", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogCopyDataValueReplaced() As String
        Get
            Return ResourceManager.GetString("LogCopyDataValueReplaced", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogEndTime() As String
        Get
            Return ResourceManager.GetString("LogEndTime", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogExpDeviceInfoAfter() As String
        Get
            Return ResourceManager.GetString("LogExpDeviceInfoAfter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogExpDeviceInfoBefore() As String
        Get
            Return ResourceManager.GetString("LogExpDeviceInfoBefore", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogExpFilePath() As String
        Get
            Return ResourceManager.GetString("LogExpFilePath", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogFailed() As String
        Get
            Return ResourceManager.GetString("LogFailed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogImpDeviceInfoAfter() As String
        Get
            Return ResourceManager.GetString("LogImpDeviceInfoAfter", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogImpDeviceInfoBefore() As String
        Get
            Return ResourceManager.GetString("LogImpDeviceInfoBefore", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogImpFilePath() As String
        Get
            Return ResourceManager.GetString("LogImpFilePath", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogImpNoData() As String
        Get
            Return ResourceManager.GetString("LogImpNoData", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogImpRollbackPerformed() As String
        Get
            Return ResourceManager.GetString("LogImpRollbackPerformed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogProtDescTakeMobileProtocol() As String
        Get
            Return ResourceManager.GetString("LogProtDescTakeMobileProtocol", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogProtTitleMobileProtocol() As String
        Get
            Return ResourceManager.GetString("LogProtTitleMobileProtocol", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogProtTitleTransfer() As String
        Get
            Return ResourceManager.GetString("LogProtTitleTransfer", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogProtTitleTransferSpecific() As String
        Get
            Return ResourceManager.GetString("LogProtTitleTransferSpecific", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogStartTime() As String
        Get
            Return ResourceManager.GetString("LogStartTime", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property LogSuccesfully() As String
        Get
            Return ResourceManager.GetString("LogSuccesfully", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgCopyFromDev() As String
        Get
            Return ResourceManager.GetString("MsgCopyFromDev", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgCountHandled() As String
        Get
            Return ResourceManager.GetString("MsgCountHandled", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgCountInProcess() As String
        Get
            Return ResourceManager.GetString("MsgCountInProcess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgCreateExportFile() As String
        Get
            Return ResourceManager.GetString("MsgCreateExportFile", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgFileArchivated() As String
        Get
            Return ResourceManager.GetString("MsgFileArchivated", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgFileDeleted() As String
        Get
            Return ResourceManager.GetString("MsgFileDeleted", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgFileImported() As String
        Get
            Return ResourceManager.GetString("MsgFileImported", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgFileNotDeleted() As String
        Get
            Return ResourceManager.GetString("MsgFileNotDeleted", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportAnswerNoImportCanceled() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportAnswerNoImportCanceled", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportAnswerYesImportAgain() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportAnswerYesImportAgain", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportAnswerYesImportContinue() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportAnswerYesImportContinue", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportNoDataFound() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportNoDataFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportReallyTakeOverDataAgain() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportReallyTakeOverDataAgain", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportTitle() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportTourNotFinished() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportTourNotFinished", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgMobileImportWarningDataImportAgain() As String
        Get
            Return ResourceManager.GetString("MsgMobileImportWarningDataImportAgain", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgNoDevNameInImportFile() As String
        Get
            Return ResourceManager.GetString("MsgNoDevNameInImportFile", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgNoFilesOnDevice() As String
        Get
            Return ResourceManager.GetString("MsgNoFilesOnDevice", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSelectDb3File() As String
        Get
            Return ResourceManager.GetString("MsgSelectDb3File", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgStepArchivate() As String
        Get
            Return ResourceManager.GetString("MsgStepArchivate", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgStepCopyToDev() As String
        Get
            Return ResourceManager.GetString("MsgStepCopyToDev", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgStepDelete() As String
        Get
            Return ResourceManager.GetString("MsgStepDelete", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgStepImport() As String
        Get
            Return ResourceManager.GetString("MsgStepImport", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSuccessCopyFromDev() As String
        Get
            Return ResourceManager.GetString("MsgSuccessCopyFromDev", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSuccessCopyToDev() As String
        Get
            Return ResourceManager.GetString("MsgSuccessCopyToDev", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSuccessInExport() As String
        Get
            Return ResourceManager.GetString("MsgSuccessInExport", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TreeRootName() As String
        Get
            Return ResourceManager.GetString("TreeRootName", resourceCulture)
        End Get
    End Property
End Class
