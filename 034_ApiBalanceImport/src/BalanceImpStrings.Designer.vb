Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class BalanceImpStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.Balance.Import.BalanceImpStrings", GetType(BalanceImpStrings).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property CalcStatusAverageWeight() As String
        Get
            Return ResourceManager.GetString("CalcStatusAverageWeight", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CalcStatusNormal() As String
        Get
            Return ResourceManager.GetString("CalcStatusNormal", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CalcStatusSum() As String
        Get
            Return ResourceManager.GetString("CalcStatusSum", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property CreateProgressTextCountOfCounts() As String
        Get
            Return ResourceManager.GetString("CreateProgressTextCountOfCounts", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExColMappingIsEmpty() As String
        Get
            Return ResourceManager.GetString("ExColMappingIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExColNameFromMappingNotFound() As String
        Get
            Return ResourceManager.GetString("ExColNameFromMappingNotFound", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExColNameIsNotAProperty() As String
        Get
            Return ResourceManager.GetString("ExColNameIsNotAProperty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExCombiningIsNotAllowed() As String
        Get
            Return ResourceManager.GetString("ExCombiningIsNotAllowed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExCopyFileFailed() As String
        Get
            Return ResourceManager.GetString("ExCopyFileFailed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExDateConvertingError() As String
        Get
            Return ResourceManager.GetString("ExDateConvertingError", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExErrorFindCont() As String
        Get
            Return ResourceManager.GetString("ExErrorFindCont", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExErrorIdentifyingTheFile() As String
        Get
            Return ResourceManager.GetString("ExErrorIdentifyingTheFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExErrorReadingFile() As String
        Get
            Return ResourceManager.GetString("ExErrorReadingFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExErrorSaveTempDataInDB() As String
        Get
            Return ResourceManager.GetString("ExErrorSaveTempDataInDB", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExFileNotFound() As String
        Get
            Return ResourceManager.GetString("ExFileNotFound", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExInvalidColCount() As String
        Get
            Return ResourceManager.GetString("ExInvalidColCount", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExMissingFilepath() As String
        Get
            Return ResourceManager.GetString("ExMissingFilepath", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExNoPath() As String
        Get
            Return ResourceManager.GetString("ExNoPath", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExRecordIsEmpty() As String
        Get
            Return ResourceManager.GetString("ExRecordIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExRecordMappingError() As String
        Get
            Return ResourceManager.GetString("ExRecordMappingError", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExRenameFileFailed() As String
        Get
            Return ResourceManager.GetString("ExRenameFileFailed", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExSingleConvertingError() As String
        Get
            Return ResourceManager.GetString("ExSingleConvertingError", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExTempFileIsNotOpen() As String
        Get
            Return ResourceManager.GetString("ExTempFileIsNotOpen", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExTempFileNotInitialized() As String
        Get
            Return ResourceManager.GetString("ExTempFileNotInitialized", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExTempRecordIsEmpty() As String
        Get
            Return ResourceManager.GetString("ExTempRecordIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExTextLineIsEmpty() As String
        Get
            Return ResourceManager.GetString("ExTextLineIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExValueCanNotConvert2Date() As String
        Get
            Return ResourceManager.GetString("ExValueCanNotConvert2Date", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ExWriteRecordToTempFile() As String
        Get
            Return ResourceManager.GetString("ExWriteRecordToTempFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogCanceledInvRun() As String
        Get
            Return ResourceManager.GetString("LogCanceledInvRun", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogCancelInvRun() As String
        Get
            Return ResourceManager.GetString("LogCancelInvRun", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogCheckFileOnly() As String
        Get
            Return ResourceManager.GetString("LogCheckFileOnly", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogContainerFound() As String
        Get
            Return ResourceManager.GetString("LogContainerFound", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogContainerNotFound() As String
        Get
            Return ResourceManager.GetString("LogContainerNotFound", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogContainerSetCalcAverageWeight() As String
        Get
            Return ResourceManager.GetString("LogContainerSetCalcAverageWeight", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogContainerSetDefaultWeight() As String
        Get
            Return ResourceManager.GetString("LogContainerSetDefaultWeight", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogContainerWeightNotCalculated() As String
        Get
            Return ResourceManager.GetString("LogContainerWeightNotCalculated", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogContHasZeroWeight() As String
        Get
            Return ResourceManager.GetString("LogContHasZeroWeight", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogCopyFileSuccessfully() As String
        Get
            Return ResourceManager.GetString("LogCopyFileSuccessfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionCountOfInvalidLines() As String
        Get
            Return ResourceManager.GetString("LogDescriptionCountOfInvalidLines", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionCountOfValidLines() As String
        Get
            Return ResourceManager.GetString("LogDescriptionCountOfValidLines", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionEndTime() As String
        Get
            Return ResourceManager.GetString("LogDescriptionEndTime", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionFile() As String
        Get
            Return ResourceManager.GetString("LogDescriptionFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionFirstCont() As String
        Get
            Return ResourceManager.GetString("LogDescriptionFirstCont", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionLastCont() As String
        Get
            Return ResourceManager.GetString("LogDescriptionLastCont", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDescriptionStartTime() As String
        Get
            Return ResourceManager.GetString("LogDescriptionStartTime", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogDoubleWeighingFound() As String
        Get
            Return ResourceManager.GetString("LogDoubleWeighingFound", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogEndOfImport() As String
        Get
            Return ResourceManager.GetString("LogEndOfImport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogEndReadFile() As String
        Get
            Return ResourceManager.GetString("LogEndReadFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogEndStoreToDB() As String
        Get
            Return ResourceManager.GetString("LogEndStoreToDB", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogFileIsEmpty() As String
        Get
            Return ResourceManager.GetString("LogFileIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogFirstLineFromFile() As String
        Get
            Return ResourceManager.GetString("LogFirstLineFromFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogFirstRecordFromFile() As String
        Get
            Return ResourceManager.GetString("LogFirstRecordFromFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogImportFilePath() As String
        Get
            Return ResourceManager.GetString("LogImportFilePath", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogLastLineFromFile() As String
        Get
            Return ResourceManager.GetString("LogLastLineFromFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogLastRecordFromFile() As String
        Get
            Return ResourceManager.GetString("LogLastRecordFromFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogMaximumWeightExceeded() As String
        Get
            Return ResourceManager.GetString("LogMaximumWeightExceeded", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogMoreThanOneChipNumber() As String
        Get
            Return ResourceManager.GetString("LogMoreThanOneChipNumber", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogNotValidImportFile() As String
        Get
            Return ResourceManager.GetString("LogNotValidImportFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogNumberOfRecordsLoaded() As String
        Get
            Return ResourceManager.GetString("LogNumberOfRecordsLoaded", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogNumberOfRecordsRead() As String
        Get
            Return ResourceManager.GetString("LogNumberOfRecordsRead", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogObjIdIsEmpty() As String
        Get
            Return ResourceManager.GetString("LogObjIdIsEmpty", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogProcessTime() As String
        Get
            Return ResourceManager.GetString("LogProcessTime", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogRecordNotImported() As String
        Get
            Return ResourceManager.GetString("LogRecordNotImported", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogRenameFileSuccessfully() As String
        Get
            Return ResourceManager.GetString("LogRenameFileSuccessfully", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogSaveCountOfExists() As String
        Get
            Return ResourceManager.GetString("LogSaveCountOfExists", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogSaveCountOfSkipped() As String
        Get
            Return ResourceManager.GetString("LogSaveCountOfSkipped", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogSaveCountOfSuccess() As String
        Get
            Return ResourceManager.GetString("LogSaveCountOfSuccess", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogStartImport() As String
        Get
            Return ResourceManager.GetString("LogStartImport", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogStartReadFile() As String
        Get
            Return ResourceManager.GetString("LogStartReadFile", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogStartStoreToDB() As String
        Get
            Return ResourceManager.GetString("LogStartStoreToDB", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property LogSysParamInfo() As String
        Get
            Return ResourceManager.GetString("LogSysParamInfo", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ProgAverageWeightCalculation() As String
        Get
            Return ResourceManager.GetString("ProgAverageWeightCalculation", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ProgEndReading() As String
        Get
            Return ResourceManager.GetString("ProgEndReading", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ProgStartReading() As String
        Get
            Return ResourceManager.GetString("ProgStartReading", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ProgTextStoreData() As String
        Get
            Return ResourceManager.GetString("ProgTextStoreData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SkippedContainerNotActiveWasteData() As String
        Get
            Return ResourceManager.GetString("SkippedContainerNotActiveWasteData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SkippedDeletedWastedData() As String
        Get
            Return ResourceManager.GetString("SkippedDeletedWastedData", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property SkippedZeroWasteData() As String
        Get
            Return ResourceManager.GetString("SkippedZeroWasteData", resourceCulture)
        End Get
    End Property
End Class
