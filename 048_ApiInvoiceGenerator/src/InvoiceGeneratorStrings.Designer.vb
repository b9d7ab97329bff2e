Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
Friend Class InvoiceGeneratorStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Api.Invoice.Generator.InvoiceGeneratorStrings", GetType(InvoiceGeneratorStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property ArgExNoDate() As String
        Get
            Return ResourceManager.GetString("ArgExNoDate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ArgExNoObjItemFound() As String
        Get
            Return ResourceManager.GetString("ArgExNoObjItemFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CreateProgressTextCountOfCounts() As String
        Get
            Return ResourceManager.GetString("CreateProgressTextCountOfCounts", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CreateProgressTextCountOfInvoices() As String
        Get
            Return ResourceManager.GetString("CreateProgressTextCountOfInvoices", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExceptionErrorClosingInvRun() As String
        Get
            Return ResourceManager.GetString("ExceptionErrorClosingInvRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExceptionErrorDeletingInvoiceRun() As String
        Get
            Return ResourceManager.GetString("ExceptionErrorDeletingInvoiceRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExceptionErrorLoadingCleaningData() As String
        Get
            Return ResourceManager.GetString("ExceptionErrorLoadingCleaningData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExceptionErrorLoadingWeighingData() As String
        Get
            Return ResourceManager.GetString("ExceptionErrorLoadingWeighingData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property ExceptionErrorReOpenInvRun() As String
        Get
            Return ResourceManager.GetString("ExceptionErrorReOpenInvRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvOpExAddressManagerNotFound() As String
        Get
            Return ResourceManager.GetString("InvOpExAddressManagerNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvOpExNoDockingPriceListFound() As String
        Get
            Return ResourceManager.GetString("InvOpExNoDockingPriceListFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvOpExNoRecyclePriceListFound() As String
        Get
            Return ResourceManager.GetString("InvOpExNoRecyclePriceListFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvOpExNoWastePriceListFound() As String
        Get
            Return ResourceManager.GetString("InvOpExNoWastePriceListFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamAddressInfo() As String
        Get
            Return ResourceManager.GetString("InvRunParamAddressInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamAreaInfo() As String
        Get
            Return ResourceManager.GetString("InvRunParamAreaInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamDateFrom() As String
        Get
            Return ResourceManager.GetString("InvRunParamDateFrom", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamDateTo() As String
        Get
            Return ResourceManager.GetString("InvRunParamDateTo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamDocParamName() As String
        Get
            Return ResourceManager.GetString("InvRunParamDocParamName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParametersUsed() As String
        Get
            Return ResourceManager.GetString("InvRunParametersUsed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamInvoiceRunNr() As String
        Get
            Return ResourceManager.GetString("InvRunParamInvoiceRunNr", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamInvoiceRunType() As String
        Get
            Return ResourceManager.GetString("InvRunParamInvoiceRunType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamObjectItemInfo() As String
        Get
            Return ResourceManager.GetString("InvRunParamObjectItemInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamTourInfo() As String
        Get
            Return ResourceManager.GetString("InvRunParamTourInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamValueDate() As String
        Get
            Return ResourceManager.GetString("InvRunParamValueDate", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property InvRunParamWasteTypeInfo() As String
        Get
            Return ResourceManager.GetString("InvRunParamWasteTypeInfo", resourceCulture)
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

    Friend Shared ReadOnly Property LogCreateDocDetailDocking() As String
        Get
            Return ResourceManager.GetString("LogCreateDocDetailDocking", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogCreateDocDetailEmpty() As String
        Get
            Return ResourceManager.GetString("LogCreateDocDetailEmpty", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogCreateDocDetailInstFee() As String
        Get
            Return ResourceManager.GetString("LogCreateDocDetailInstFee", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogCreateDocDetailObjItm() As String
        Get
            Return ResourceManager.GetString("LogCreateDocDetailObjItm", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogCreateDocDetailTitle() As String
        Get
            Return ResourceManager.GetString("LogCreateDocDetailTitle", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogCreateDocDetailTotal() As String
        Get
            Return ResourceManager.GetString("LogCreateDocDetailTotal", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogDocDetailCreatedSuccess() As String
        Get
            Return ResourceManager.GetString("LogDocDetailCreatedSuccess", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogEmailSendingInitiatedBy() As String
        Get
            Return ResourceManager.GetString("LogEmailSendingInitiatedBy", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogEnded() As String
        Get
            Return ResourceManager.GetString("LogEnded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorAddressKeyNotFound() As String
        Get
            Return ResourceManager.GetString("LogErrorAddressKeyNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorAllDataClosed() As String
        Get
            Return ResourceManager.GetString("LogErrorAllDataClosed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorCanNotSetInvoiceNr() As String
        Get
            Return ResourceManager.GetString("LogErrorCanNotSetInvoiceNr", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorCreateDocDetail() As String
        Get
            Return ResourceManager.GetString("LogErrorCreateDocDetail", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorCreateInvoice() As String
        Get
            Return ResourceManager.GetString("LogErrorCreateInvoice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorDataEntryNoAdrFound() As String
        Get
            Return ResourceManager.GetString("LogErrorDataEntryNoAdrFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorDataEntryNoInvAdrFound() As String
        Get
            Return ResourceManager.GetString("LogErrorDataEntryNoInvAdrFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorDataEntryObjItemIsInactive() As String
        Get
            Return ResourceManager.GetString("LogErrorDataEntryObjItemIsInactive", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorInvoiceRunCanceled() As String
        Get
            Return ResourceManager.GetString("LogErrorInvoiceRunCanceled", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorNoDockingFeeFound() As String
        Get
            Return ResourceManager.GetString("LogErrorNoDockingFeeFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorNoDocType() As String
        Get
            Return ResourceManager.GetString("LogErrorNoDocType", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorNoInstallFeeFound() As String
        Get
            Return ResourceManager.GetString("LogErrorNoInstallFeeFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorObjItmPriceNotFound() As String
        Get
            Return ResourceManager.GetString("LogErrorObjItmPriceNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorObjItmPriceNotFoundWithLocation() As String
        Get
            Return ResourceManager.GetString("LogErrorObjItmPriceNotFoundWithLocation", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorSaveInvoice() As String
        Get
            Return ResourceManager.GetString("LogErrorSaveInvoice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorSaveInvoiceRun() As String
        Get
            Return ResourceManager.GetString("LogErrorSaveInvoiceRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorSaveProcessedData() As String
        Get
            Return ResourceManager.GetString("LogErrorSaveProcessedData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrorSysParamNotFound() As String
        Get
            Return ResourceManager.GetString("LogErrorSysParamNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoCreatedInvoice() As String
        Get
            Return ResourceManager.GetString("LogInfoCreatedInvoice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoInvoiceRunDuration() As String
        Get
            Return ResourceManager.GetString("LogInfoInvoiceRunDuration", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoInvoiceRunEnded() As String
        Get
            Return ResourceManager.GetString("LogInfoInvoiceRunEnded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoInvoiceRunStarted() As String
        Get
            Return ResourceManager.GetString("LogInfoInvoiceRunStarted", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoInvoiceRunSuccessfully() As String
        Get
            Return ResourceManager.GetString("LogInfoInvoiceRunSuccessfully", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoSaveInvoice() As String
        Get
            Return ResourceManager.GetString("LogInfoSaveInvoice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoSaveInvoiceRun() As String
        Get
            Return ResourceManager.GetString("LogInfoSaveInvoiceRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoSaveProcessedData() As String
        Get
            Return ResourceManager.GetString("LogInfoSaveProcessedData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfoTheNextInvoiceNrIs() As String
        Get
            Return ResourceManager.GetString("LogInfoTheNextInvoiceNrIs", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogNoData() As String
        Get
            Return ResourceManager.GetString("LogNoData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogProtocolName() As String
        Get
            Return ResourceManager.GetString("LogProtocolName", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogProtocolNameSummary() As String
        Get
            Return ResourceManager.GetString("LogProtocolNameSummary", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSaveToDB() As String
        Get
            Return ResourceManager.GetString("LogSaveToDB", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogStartProcessing() As String
        Get
            Return ResourceManager.GetString("LogStartProcessing", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogStartTime() As String
        Get
            Return ResourceManager.GetString("LogStartTime", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryCountOfErrors() As String
        Get
            Return ResourceManager.GetString("LogSummaryCountOfErrors", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryCountOfInvoices() As String
        Get
            Return ResourceManager.GetString("LogSummaryCountOfInvoices", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryCountOfWarnings() As String
        Get
            Return ResourceManager.GetString("LogSummaryCountOfWarnings", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryInvNrFromTo() As String
        Get
            Return ResourceManager.GetString("LogSummaryInvNrFromTo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryInvRunInfo() As String
        Get
            Return ResourceManager.GetString("LogSummaryInvRunInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryTotAmountGross() As String
        Get
            Return ResourceManager.GetString("LogSummaryTotAmountGross", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryTotAmountNet() As String
        Get
            Return ResourceManager.GetString("LogSummaryTotAmountNet", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSummaryTotAmountVat() As String
        Get
            Return ResourceManager.GetString("LogSummaryTotAmountVat", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTaxNotFound() As String
        Get
            Return ResourceManager.GetString("LogTaxNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTaxNotFoundDocking() As String
        Get
            Return ResourceManager.GetString("LogTaxNotFoundDocking", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTaxNotFoundInstallFee() As String
        Get
            Return ResourceManager.GetString("LogTaxNotFoundInstallFee", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTaxNotFoundUseDefault() As String
        Get
            Return ResourceManager.GetString("LogTaxNotFoundUseDefault", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTaxNotFoundUseDefaultDocking() As String
        Get
            Return ResourceManager.GetString("LogTaxNotFoundUseDefaultDocking", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTaxNotFoundUseDefaultInstallFee() As String
        Get
            Return ResourceManager.GetString("LogTaxNotFoundUseDefaultInstallFee", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceCreateInvoice() As String
        Get
            Return ResourceManager.GetString("LogTraceCreateInvoice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceDataLoaded() As String
        Get
            Return ResourceManager.GetString("LogTraceDataLoaded", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceGetNextInvoiceRunNr() As String
        Get
            Return ResourceManager.GetString("LogTraceGetNextInvoiceRunNr", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceLoadData() As String
        Get
            Return ResourceManager.GetString("LogTraceLoadData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceNoPriceListsForAdrFound() As String
        Get
            Return ResourceManager.GetString("LogTraceNoPriceListsForAdrFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceObjItemPriceFound() As String
        Get
            Return ResourceManager.GetString("LogTraceObjItemPriceFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceSaveInvoice() As String
        Get
            Return ResourceManager.GetString("LogTraceSaveInvoice", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceSaveInvoiceRun() As String
        Get
            Return ResourceManager.GetString("LogTraceSaveInvoiceRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTraceSaveProcessedData() As String
        Get
            Return ResourceManager.GetString("LogTraceSaveProcessedData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogUnitNotFound() As String
        Get
            Return ResourceManager.GetString("LogUnitNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogUnitNotFoundDocking() As String
        Get
            Return ResourceManager.GetString("LogUnitNotFoundDocking", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningAdrInvPerNoCode() As String
        Get
            Return ResourceManager.GetString("LogWarningAdrInvPerNoCode", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningDataIsInvoiced() As String
        Get
            Return ResourceManager.GetString("LogWarningDataIsInvoiced", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningDataIsInvoicedAndClosed() As String
        Get
            Return ResourceManager.GetString("LogWarningDataIsInvoicedAndClosed", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningDockingPriceNotActivated() As String
        Get
            Return ResourceManager.GetString("LogWarningDockingPriceNotActivated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningNoActivePriceListForAdrFound() As String
        Get
            Return ResourceManager.GetString("LogWarningNoActivePriceListForAdrFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningNoPriceListDetailsExists() As String
        Get
            Return ResourceManager.GetString("LogWarningNoPriceListDetailsExists", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningNoPriceListInDateRangeForAdrFound() As String
        Get
            Return ResourceManager.GetString("LogWarningNoPriceListInDateRangeForAdrFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningNoSourceDataFound() As String
        Get
            Return ResourceManager.GetString("LogWarningNoSourceDataFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjItemInPriceListFoundMoreThanOnce() As String
        Get
            Return ResourceManager.GetString("LogWarningObjItemInPriceListFoundMoreThanOnce", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjItemInPriceListNotFound() As String
        Get
            Return ResourceManager.GetString("LogWarningObjItemInPriceListNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjItemPriceListDateRangeNotFound() As String
        Get
            Return ResourceManager.GetString("LogWarningObjItemPriceListDateRangeNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjPriceNotFoundInPriceList() As String
        Get
            Return ResourceManager.GetString("LogWarningObjPriceNotFoundInPriceList", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjTypeInPriceListFoundMoreThanOnce() As String
        Get
            Return ResourceManager.GetString("LogWarningObjTypeInPriceListFoundMoreThanOnce", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjTypeInPriceListNotFound() As String
        Get
            Return ResourceManager.GetString("LogWarningObjTypeInPriceListNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningObjTypePriceListDateRangeNotFound() As String
        Get
            Return ResourceManager.GetString("LogWarningObjTypePriceListDateRangeNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningRecyclePriceNotActivated() As String
        Get
            Return ResourceManager.GetString("LogWarningRecyclePriceNotActivated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningWastePriceNotActivated() As String
        Get
            Return ResourceManager.GetString("LogWarningWastePriceNotActivated", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningWasteTypeInPriceListFoundMoreThanOnce() As String
        Get
            Return ResourceManager.GetString("LogWarningWasteTypeInPriceListFoundMoreThanOnce", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningWasteTypeInPriceListNotFound() As String
        Get
            Return ResourceManager.GetString("LogWarningWasteTypeInPriceListNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogWarningWasteTypePriceListDateRangeNotFound() As String
        Get
            Return ResourceManager.GetString("LogWarningWasteTypePriceListDateRangeNotFound", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property MsgEndOfSendingInv() As String
        Get
            Return ResourceManager.GetString("MsgEndOfSendingInv", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextCloseInvRun() As String
        Get
            Return ResourceManager.GetString("RepTextCloseInvRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextCloseInvRunCloseCleaningData() As String
        Get
            Return ResourceManager.GetString("RepTextCloseInvRunCloseCleaningData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextCloseInvRunCloseInvoices() As String
        Get
            Return ResourceManager.GetString("RepTextCloseInvRunCloseInvoices", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextCloseInvRunCloseWasteData() As String
        Get
            Return ResourceManager.GetString("RepTextCloseInvRunCloseWasteData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextCloseInvRunSuccessfully() As String
        Get
            Return ResourceManager.GetString("RepTextCloseInvRunSuccessfully", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextDeleteInvRun() As String
        Get
            Return ResourceManager.GetString("RepTextDeleteInvRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextDelInvRunDeleteInvoices() As String
        Get
            Return ResourceManager.GetString("RepTextDelInvRunDeleteInvoices", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextDelInvRunResetCleaningData() As String
        Get
            Return ResourceManager.GetString("RepTextDelInvRunResetCleaningData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextDelInvRunResetWasteData() As String
        Get
            Return ResourceManager.GetString("RepTextDelInvRunResetWasteData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextDelInvRunSuccessfully() As String
        Get
            Return ResourceManager.GetString("RepTextDelInvRunSuccessfully", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextLoadingCleaningData() As String
        Get
            Return ResourceManager.GetString("RepTextLoadingCleaningData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextLoadingInvoices() As String
        Get
            Return ResourceManager.GetString("RepTextLoadingInvoices", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextLoadingWasteData() As String
        Get
            Return ResourceManager.GetString("RepTextLoadingWasteData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextReOpenInvRun() As String
        Get
            Return ResourceManager.GetString("RepTextReOpenInvRun", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextReOpenInvRunReOpenCleaningData() As String
        Get
            Return ResourceManager.GetString("RepTextReOpenInvRunReOpenCleaningData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextReOpenInvRunReOpenInvoices() As String
        Get
            Return ResourceManager.GetString("RepTextReOpenInvRunReOpenInvoices", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextReOpenInvRunReOpenWasteData() As String
        Get
            Return ResourceManager.GetString("RepTextReOpenInvRunReOpenWasteData", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RepTextReOpenInvRunSuccessfully() As String
        Get
            Return ResourceManager.GetString("RepTextReOpenInvRunSuccessfully", resourceCulture)
        End Get
    End Property
End Class
