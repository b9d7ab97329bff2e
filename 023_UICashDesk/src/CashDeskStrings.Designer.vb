
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Public Class CashDeskStrings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.CashDesk.CashDeskStrings", GetType(CashDeskStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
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
    
    Public Shared ReadOnly Property CashDeskWindowTitle() As String
        Get
            Return ResourceManager.GetString("CashDeskWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property CashDropWindowTitle() As String
        Get
            Return ResourceManager.GetString("CashDropWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property FloorScaleWindowTitle() As String
        Get
            Return ResourceManager.GetString("FloorScaleWindowTitle", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgChoseOnlyNeg() As String
        Get
            Return ResourceManager.GetString("MsgChoseOnlyNeg", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgChoseOnlyPo() As String
        Get
            Return ResourceManager.GetString("MsgChoseOnlyPo", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgNoPaymentType() As String
        Get
            Return ResourceManager.GetString("MsgNoPaymentType", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgNotCorrectSglConn() As String
        Get
            Return ResourceManager.GetString("MsgNotCorrectSglConn", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstBalanceOnProgress() As String
        Get
            Return ResourceManager.GetString("MsgQstBalanceOnProgress", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstChangeCashDevPc() As String
        Get
            Return ResourceManager.GetString("MsgQstChangeCashDevPc", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstnDeleteItmFromPeceipt() As String
        Get
            Return ResourceManager.GetString("MsgQstnDeleteItmFromPeceipt", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstNotFinishedProccess() As String
        Get
            Return ResourceManager.GetString("MsgQstNotFinishedProccess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstOpenInvoiceWindow() As String
        Get
            Return ResourceManager.GetString("MsgQstOpenInvoiceWindow", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstPrintJournal() As String
        Get
            Return ResourceManager.GetString("MsgQstPrintJournal", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstReallyCancel() As String
        Get
            Return ResourceManager.GetString("MsgQstReallyCancel", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstReallyResetReceipNbr() As String
        Get
            Return ResourceManager.GetString("MsgQstReallyResetReceipNbr", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstSaveCashDeskChanges() As String
        Get
            Return ResourceManager.GetString("MsgQstSaveCashDeskChanges", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgQstSaveFloorScaleChanges() As String
        Get
            Return ResourceManager.GetString("MsgQstSaveFloorScaleChanges", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSelAddrToInvoic() As String
        Get
            Return ResourceManager.GetString("MsgSelAddrToInvoic", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSelectDeviceWinDesc() As String
        Get
            Return ResourceManager.GetString("MsgSelectDeviceWinDesc", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgSelPartsHasPoAndNeg() As String
        Get
            Return ResourceManager.GetString("MsgSelPartsHasPoAndNeg", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtAlreadyCanceled() As String
        Get
            Return ResourceManager.GetString("MsgTxtAlreadyCanceled", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtCashJournalNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTxtCashJournalNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtConnectionFailed() As String
        Get
            Return ResourceManager.GetString("MsgTxtConnectionFailed", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtEndOrCancelCashDeskProcess() As String
        Get
            Return ResourceManager.GetString("MsgTxtEndOrCancelCashDeskProcess", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtMissingDevSqlParams() As String
        Get
            Return ResourceManager.GetString("MsgTxtMissingDevSqlParams", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtNoPriceDefindedInPart() As String
        Get
            Return ResourceManager.GetString("MsgTxtNoPriceDefindedInPart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtPartNbrNotFoundSelectPart() As String
        Get
            Return ResourceManager.GetString("MsgTxtPartNbrNotFoundSelectPart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtPartPriceNotDefined() As String
        Get
            Return ResourceManager.GetString("MsgTxtPartPriceNotDefined", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtPrinterNotValid() As String
        Get
            Return ResourceManager.GetString("MsgTxtPrinterNotValid", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtPrinterSettingNotFound() As String
        Get
            Return ResourceManager.GetString("MsgTxtPrinterSettingNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtSaveChangesInPreDefParts() As String
        Get
            Return ResourceManager.GetString("MsgTxtSaveChangesInPreDefParts", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtSelectAddress() As String
        Get
            Return ResourceManager.GetString("MsgTxtSelectAddress", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtSelectDocParamForDevice() As String
        Get
            Return ResourceManager.GetString("MsgTxtSelectDocParamForDevice", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsgTxtSelectPart() As String
        Get
            Return ResourceManager.GetString("MsgTxtSelectPart", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property MsqTxtReceiptNumberNotFound() As String
        Get
            Return ResourceManager.GetString("MsqTxtReceiptNumberNotFound", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property SelectCashDevice() As String
        Get
            Return ResourceManager.GetString("SelectCashDevice", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property TitleSelectWeighingDevice() As String
        Get
            Return ResourceManager.GetString("TitleSelectWeighingDevice", resourceCulture)
        End Get
    End Property
End Class
