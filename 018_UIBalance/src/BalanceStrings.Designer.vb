Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Class BalanceStrings

  Private Shared resourceMan As Global.System.Resources.ResourceManager

  Private Shared resourceCulture As Global.System.Globalization.CultureInfo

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
        Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UI.Balance.BalanceStrings", GetType(BalanceStrings).Assembly)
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
  '''  Looks up a localized string similar to Select Balance File.
  '''</summary>
  Public Shared ReadOnly Property DlgSelectImpFile() As String
    Get
      Return ResourceManager.GetString("DlgSelectImpFile", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Problem occurred and wasn't possible to import balance data.
  '''</summary>
  Public Shared ReadOnly Property ExErrorBalanceImport() As String
    Get
      Return ResourceManager.GetString("ExErrorBalanceImport", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Balance Import.
  '''</summary>
  Public Shared ReadOnly Property ImportWindowTitle() As String
    Get
      Return ResourceManager.GetString("ImportWindowTitle", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Import canceled by the user.
  '''</summary>
  Public Shared ReadOnly Property LogImportCanceledByUser() As String
    Get
      Return ResourceManager.GetString("LogImportCanceledByUser", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to No valid data is found in the provided file.
  '''</summary>
  Public Shared ReadOnly Property LogNoValidDataFound() As String
    Get
      Return ResourceManager.GetString("LogNoValidDataFound", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to This data in database table will be deleted! Continue?.
  '''</summary>
  Public Shared ReadOnly Property MsgBulkDeleteWasteDataWarning() As String
    Get
      Return ResourceManager.GetString("MsgBulkDeleteWasteDataWarning", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Cannot load data from provided file.
  '''</summary>
  Public Shared ReadOnly Property MsgCanNotLoadImportFile() As String
    Get
      Return ResourceManager.GetString("MsgCanNotLoadImportFile", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Can not store to database because of errors..
  '''</summary>
  Public Shared ReadOnly Property MsgCanNotStoreToDB() As String
    Get
      Return ResourceManager.GetString("MsgCanNotStoreToDB", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Can store to database, no errors found..
  '''</summary>
  Public Shared ReadOnly Property MsgCanStoreToDBNoErrors() As String
    Get
      Return ResourceManager.GetString("MsgCanStoreToDBNoErrors", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Can store to database, but errors found in log..
  '''</summary>
  Public Shared ReadOnly Property MsgCanStoreToDBWithErrors() As String
    Get
      Return ResourceManager.GetString("MsgCanStoreToDBWithErrors", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Warning, Error, Info log reduced only to first 5000 lines.
  '''</summary>
  Public Shared ReadOnly Property MsgLogInfo() As String
    Get
      Return ResourceManager.GetString("MsgLogInfo", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to  Are you sure you want to cancel invoice run process?.
  '''</summary>
  Public Shared ReadOnly Property MsgQstnTextCancelInvRunProcess() As String
    Get
      Return ResourceManager.GetString("MsgQstnTextCancelInvRunProcess", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Are you sure you want to import current data into database?.
  '''</summary>
  Public Shared ReadOnly Property MsgQuestionAreYouSureAboutImportIntoDB() As String
    Get
      Return ResourceManager.GetString("MsgQuestionAreYouSureAboutImportIntoDB", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Current balance data will not be saved. Do you want to leave without saving?.
  '''</summary>
  Public Shared ReadOnly Property MsgQuestionDoNotSave() As String
    Get
      Return ResourceManager.GetString("MsgQuestionDoNotSave", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Do you want to see Import Log window?.
  '''</summary>
  Public Shared ReadOnly Property MsgQuestionDoYouWantOpenLogWin() As String
    Get
      Return ResourceManager.GetString("MsgQuestionDoYouWantOpenLogWin", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Are you sure you want to leave edit mode without deleting?.
  '''</summary>
  Public Shared ReadOnly Property MsgQuestionLeaveWithoutDeleting() As String
    Get
      Return ResourceManager.GetString("MsgQuestionLeaveWithoutDeleting", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Are you sure you want to stop the process?.
  '''</summary>
  Public Shared ReadOnly Property MsgQuestionSureWantToStopProcess() As String
    Get
      Return ResourceManager.GetString("MsgQuestionSureWantToStopProcess", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Balance data import completed, but it needs to fix errors..
  '''</summary>
  Public Shared ReadOnly Property MsgResultLogText() As String
    Get
      Return ResourceManager.GetString("MsgResultLogText", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Problem occurred and wasn&apos;t possible to store balance data to database.
  '''</summary>
  Public Shared ReadOnly Property MsgStoreToDBFailed() As String
    Get
      Return ResourceManager.GetString("MsgStoreToDBFailed", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Balance data successfully stored to database.
  '''</summary>
  Public Shared ReadOnly Property MsgStoreToDBSuccess() As String
    Get
      Return ResourceManager.GetString("MsgStoreToDBSuccess", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Cannot import selected file. Please check logs for more details..
  '''</summary>
  Public Shared ReadOnly Property MsgTextCannotImportCheckLogs() As String
    Get
      Return ResourceManager.GetString("MsgTextCannotImportCheckLogs", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Cannot import selected file..
  '''</summary>
  Public Shared ReadOnly Property MsgTextCannotImportSelectedFile() As String
    Get
      Return ResourceManager.GetString("MsgTextCannotImportSelectedFile", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Error in reading system parameter data..
  '''</summary>
  Public Shared ReadOnly Property MsgTextErrorInReadingSysParamData() As String
    Get
      Return ResourceManager.GetString("MsgTextErrorInReadingSysParamData", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to The file or path does not exists. Please reselect an target file..
  '''</summary>
  Public Shared ReadOnly Property MsgTextFileOrPathDoesNotExists() As String
    Get
      Return ResourceManager.GetString("MsgTextFileOrPathDoesNotExists", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Import of the balance package has been completed successfully.
  '''</summary>
  Public Shared ReadOnly Property MsgTextImportedSuccessfully() As String
    Get
      Return ResourceManager.GetString("MsgTextImportedSuccessfully", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Error reading from the import file..
  '''</summary>
  Public Shared ReadOnly Property MsgTextImportNotPossibleErrorOrEmptyFile() As String
    Get
      Return ResourceManager.GetString("MsgTextImportNotPossibleErrorOrEmptyFile", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to The import has been stopped by the user.
  '''</summary>
  Public Shared ReadOnly Property MsgTextImportNotPossibleStoppedByUser() As String
    Get
      Return ResourceManager.GetString("MsgTextImportNotPossibleStoppedByUser", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Net weigth value is much bigger than specified limit value.
  '''</summary>
  Public Shared ReadOnly Property MsgTextNettoWeigthOverTheLimit() As String
    Get
      Return ResourceManager.GetString("MsgTextNettoWeigthOverTheLimit", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to No remarks..
  '''</summary>
  Public Shared ReadOnly Property MsgTextNoRemarks() As String
    Get
      Return ResourceManager.GetString("MsgTextNoRemarks", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to The path was saved as default directory for balance import..
  '''</summary>
  Public Shared ReadOnly Property MsgTextPathSavedAsDefault() As String
    Get
      Return ResourceManager.GetString("MsgTextPathSavedAsDefault", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Problem in importing data into database..
  '''</summary>
  Public Shared ReadOnly Property MsgTextProblemImportingData() As String
    Get
      Return ResourceManager.GetString("MsgTextProblemImportingData", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Temporary file &apos;{0}&apos; cannot be deleted. It is locked by another process..
  '''</summary>
  Public Shared ReadOnly Property MsgTextTempFileCannotBeDeleted() As String
    Get
      Return ResourceManager.GetString("MsgTextTempFileCannotBeDeleted", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Import file is not recognized as supported or not found.
  '''</summary>
  Public Shared ReadOnly Property MsgTextUnsupportedOrNotFoundImportFile() As String
    Get
      Return ResourceManager.GetString("MsgTextUnsupportedOrNotFoundImportFile", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to The operator has selected not to import. Please check logs for details..
  '''</summary>
  Public Shared ReadOnly Property MsgTextUserAbortedImportCheckLogs() As String
    Get
      Return ResourceManager.GetString("MsgTextUserAbortedImportCheckLogs", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Delete Data?.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleDeleteExclamation() As String
    Get
      Return ResourceManager.GetString("MsgTitleDeleteExclamation", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Delete Data ?.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleDeleteQuestion() As String
    Get
      Return ResourceManager.GetString("MsgTitleDeleteQuestion", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to File Info.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleFileInfo() As String
    Get
      Return ResourceManager.GetString("MsgTitleFileInfo", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Import Confirmation.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleImportConfirmation() As String
    Get
      Return ResourceManager.GetString("MsgTitleImportConfirmation", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Question.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleQuestion() As String
    Get
      Return ResourceManager.GetString("MsgTitleQuestion", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Remarks.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleRemarks() As String
    Get
      Return ResourceManager.GetString("MsgTitleRemarks", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Save Changes ?.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleSaveQuestion() As String
    Get
      Return ResourceManager.GetString("MsgTitleSaveQuestion", resourceCulture)
    End Get
  End Property

  '''<summary>
  '''  Looks up a localized string similar to Warning.
  '''</summary>
  Public Shared ReadOnly Property MsgTitleWarning() As String
    Get
      Return ResourceManager.GetString("MsgTitleWarning", resourceCulture)
    End Get
  End Property
End Class
