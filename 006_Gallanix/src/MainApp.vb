Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Tools
Imports A = Api

''' <summary>
''' The program's application object (DataContext of MainWindow and SupportWindow): the data
''' (Api.Application), user management, the report server, the menu favourites and what the buttons
''' of the menu, the favourites, the ribbon and the support window open or run.
''' </summary>
Public Class MainApp
    ''' <summary>
    ''' There is one MainApp per process; the only way to reach it is the Instance property.
    ''' </summary>
    Private Shared _instance As MainApp
    Private Shared ReadOnly _lock As New Object
    ''' <summary>
    ''' The constructor is private, so New MainApp is possible only inside this class.
    ''' </summary>
    Private Sub New() ' Make sure no other object can create an instance of the MainApp class
    End Sub

    ''' <summary>
    ''' The lock ensures that two threads calling Instance for the first time cannot create two
    ''' MainApps or apply the saved settings twice.
    ''' </summary>
    Public Shared ReadOnly Property Instance As MainApp
        Get
            SyncLock _lock
                If _instance Is Nothing Then
                    ' The instance is assigned before the settings are applied. The lines below
                    ' therefore go through the lazy Application getter, which creates the
                    ' Api.Application at that point.
                    _instance = New MainApp
                    ' Company and financial year of the last session.
                    _instance.Application.CompanyNr = MySettings.Default.LastCompanyNr
                    _instance.Application.FinYearNr = MySettings.Default.LastFinYearNr
                End If
            End SyncLock
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' The Application getter has no lock. Its first use happens inside Instance's SyncLock, which
    ''' covers creation.
    ''' </summary>
    Private _app As A.Application
    Public ReadOnly Property Application As A.Application
        Get
            ' Created on first use, with CurrentUser set to the Windows logon name.
            If _app Is Nothing Then
                _app = New A.Application
                _app.CurrentUser = Environment.UserName
            End If
            Return _app
        End Get
    End Property

    ''' <summary>
    ''' UMManager does not hold its own manager; it always returns UserMngmtManager's shared
    ''' Instance.
    ''' </summary>
    Public ReadOnly Property UMManager As UserMngmtManager
        Get
            Return UserMngmtManager.Instance
        End Get
    End Property

    ''' <summary>
    ''' This cache is shared by all callers. SetConnection asks for silent False, so if
    ''' SetConnection is the first caller, the options stay non-silent for the whole process.
    ''' </summary>
    Private Shared _dbMigOptions As DBMigrationOptions
    Public Shared Function GetDBMigOptions(Optional silent As Boolean = False) As DBMigrationOptions
        ' Built once and cached, so silent only counts on the first call.
        If _dbMigOptions Is Nothing Then
            _dbMigOptions = New DBMigrationOptions With {
                .DBShemaFilePath = Global.Gallanix.Dal.Extensions.GetSchemaFilePath(),
                .LogDirPath = Global.Gallanix.Dal.Extensions.LogDir,
                .RelNoCheck = True,
                .NoRelations = False,
                .Silent = silent
            }
        End If
        Return _dbMigOptions
    End Function

    ''' <summary>
    ''' Provider and ConnectionString only pass through the values stored on Application.
    ''' ChangeDatabaseConnection reads them as the defaults it shows the user.
    ''' </summary>
    Public ReadOnly Property Provider As ProviderName
        Get
            Return Application.ProviderName
        End Get
    End Property

    Public ReadOnly Property ConnectionString As String
        Get
            Return Application.ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Connects the program's data (schema migrated first), user management and the report server
    ''' (its own connection from the registry, else the program's database). False when one fails.
    ''' </summary>
    Public Function SetConnection(provider As ProviderName, connString As String) As Boolean
        ' Order matters here. The program's database is connected and migrated first, then user
        ' management on the same connection. If a step fails, the method returns at once, but the
        ' steps that already succeeded stay connected.
        If Not Application.SetConnection(provider, connString, GetDBMigOptions(False)) Then Return False
        If Not UMManager.SetConnection(provider, connString) Then Return False
        ' A report server connection saved in the registry takes precedence. When the registry
        ' string is empty or blank, both the provider and the string fall back to the program's
        ' own.
        Dim repProvider As ProviderName = Global.Gallanix.Dal.ConnStrExtensions.ReportSrvProvider
        Dim repConnStr As String = Global.Gallanix.Dal.ConnStrExtensions.GetRepSrvConnStrFromRegistry()
        If String.IsNullOrWhiteSpace(repConnStr) Then
            repProvider = provider
            repConnStr = connString
        End If
        ' The reports read the program's data.
        Application.ReportServer.RepDataProviderName = provider
        Application.ReportServer.RepDataConnectionString = connString
        ' The start's StartAutoImport hands a standard reports' dump to 049's import.
        Application.ReportServer.AutoImportEnabled = True
        Application.ReportServer.AutoImportHandler = AddressOf ImportStandardReports
        ' The method's result is the report server's result. The earlier steps already returned
        ' False on failure, so True means all three connected.
        Return Application.ReportServer.SetConnection(repProvider, repConnStr, ReportServerManager.GetDBMigOptions(True))
    End Function

    ''' <summary>
    ''' Imports the standard reports' dump with its progress window; the dispatcher keeps running
    ''' while it waits (a blocking wait on the UI thread would never see the import end).
    ''' </summary>
    Private Shared Function ImportStandardReports(manager As ReportServerManager, path As String) As Boolean
        ' ImportAsync starts a task; the code below waits for it without blocking the dispatcher.
        Dim import = New Ixtelix.ReportServer.DBExpImp.StandardReportAutoImportService().ImportAsync(manager, path, Nothing)
        Dim frame As New System.Windows.Threading.DispatcherFrame()
        ' The continuation runs whether the import succeeds, fails or is cancelled. It clears
        ' Continue, which lets PushFrame return.
        import.ContinueWith(Sub(t) frame.Continue = False)
        ' PushFrame runs a nested message loop, so windows keep repainting and the import's
        ' progress window stays live until the frame ends.
        System.Windows.Threading.Dispatcher.PushFrame(frame)
        ' The method returns True exactly when the task ran to completion; a faulted or cancelled
        ' import gives False.
        Return import.Status = System.Threading.Tasks.TaskStatus.RanToCompletion
    End Function

    ''' <summary>
    ''' Checks that the database answers before the program goes on; the tables I_Filters and
    ''' S_ReportstyleSettings the start names are defined nowhere in this program, so their columns
    ''' cannot be checked. False (with a message) when the database cannot be reached.
    ''' </summary>
    Public Shared Function CheckDBBrowserFiltersTable(provider As ProviderName, connStr As String) As Boolean
        Dim connException As Exception = Nothing
        ' TestConnection reports success directly. On failure it hands back the exception it
        ' caught, if any.
        If DbProviderExtensions.TestConnection(provider, connStr, connException) Then Return True
        ' The ?. operator allows for a Nothing exception, in which case only the prefix is
        ' written. The failure goes to Trace only.
        Trace.WriteLine("CheckDBBrowserFiltersTable: " & connException?.Message)
        Return False
    End Function

#Region "Employees for user management"

    Private _infoEmployees As New List(Of InfoEmployees)
    Public ReadOnly Property InfoEmployees As IEnumerable(Of InfoEmployees)
        Get
            Return _infoEmployees
        End Get
    End Property

    ''' <summary>The employees with their contact's name, read from the database.</summary>
    Public Sub FillInfoEmployees()
        ' The list is built locally and swapped in at the end, so InfoEmployees never exposes a
        ' half-filled list.
        Dim list As New List(Of InfoEmployees)
        For Each emp In Application.BaseDataManager.Employees
            ' An employee whose Contact is missing or not an Address.Contact still gets an entry,
            ' with Name and SurName set to Nothing.
            Dim contact = TryCast(emp.Contact, A.Address.Contact)
            list.Add(New InfoEmployees With {.Key = emp.Key, .ContactKey = emp.ContactKey,
                                             .Name = contact?.Name, .SurName = contact?.Surname})
        Next
        _infoEmployees = list
    End Sub

#End Region

#Region "Company, financial year, tabs"

    Public ReadOnly Property Companies As A.Base.Companies
        Get
            Return Application.BaseDataManager.Companies
        End Get
    End Property

    Public ReadOnly Property FinYears As A.Base.FinYears
        Get
            Return Application.BaseDataManager.FinYears
        End Get
    End Property

    ''' <summary>A new company or financial year reloads the data on next use and is kept for the next start.</summary>
    Public Property CompanyNr As Integer
        Get
            Return Application.CompanyNr
        End Get
        Set(value As Integer)
            ' Setting the current value again returns early, with no collection reset and no
            ' settings write.
            If value = Application.CompanyNr Then Return
            Application.CompanyNr = value
            ' Collections are reset before the new number is saved, so in-memory data matches the
            ' company in use. FinYearNr does the same for the financial year.
            Application.ResetCollections(False)
            ' Save runs on every real change, so the next start's Instance restores this number.
            MySettings.Default.LastCompanyNr = value
            MySettings.Default.Save()
        End Set
    End Property

    Public Property FinYearNr As Integer
        Get
            Return Application.FinYearNr
        End Get
        Set(value As Integer)
            If value = Application.FinYearNr Then Return
            Application.FinYearNr = value
            Application.ResetCollections(False)
            MySettings.Default.LastFinYearNr = value
            MySettings.Default.Save()
        End Set
    End Property

    ''' <summary>
    ''' SelectedTabIndex has no equality check, so each assignment writes and saves the settings,
    ''' even when the value is unchanged.
    ''' </summary>
    Public Property SelectedTabIndex As Integer
        Get
            Return MySettings.Default.LastTabIndex
        End Get
        Set(value As Integer)
            MySettings.Default.LastTabIndex = value
            MySettings.Default.Save()
        End Set
    End Property

#End Region

    Private _todoNotes As UI.Disposition.TodoNotesVisualizerViewModel
    ''' <summary>The to-do notes panel of the main window, shown and hidden by the ribbon's notes button.</summary>
    Public ReadOnly Property TodoNotes As UI.Disposition.TodoNotesVisualizerViewModel
        Get
            ' The notes view model is created on first access, with the same Application, and kept
            ' for the process.
            If _todoNotes Is Nothing Then _todoNotes = New UI.Disposition.TodoNotesVisualizerViewModel(Application)
            Return _todoNotes
        End Get
    End Property

#Region "Favourites"

    Private _userMenuFavorites As A.Security.UserMenuFavorites
    ''' <summary>The menu favourites of the Windows user.</summary>
    Public ReadOnly Property UserMenuFavorites As A.Security.UserMenuFavorites
        Get
            ' Favourites are loaded once per Windows user and cached. ChangeDatabaseConnection
            ' clears the cache so that they are read again from the new database.
            If _userMenuFavorites Is Nothing Then
                _userMenuFavorites = Application.SecurityManager.UserMenuFavorites.GetItemsByWinUserKey(Application.CurrentUser)
            End If
            Return _userMenuFavorites
        End Get
    End Property

    ''' <summary>Stores the menu button (or the button holding the dropped text) as a favourite.</summary>
    Public Sub AddToFavourites(element As FrameworkElement)
        ' When the element is not a Button itself, for example a TextBlock inside one, the nearest
        ' enclosing Button is used.
        Dim btn = If(TryCast(element, Button), UIHelper.TryFindParent(Of Button)(element))
        ' A button already stored as a favourite, matched by its x:Name, is not added a second
        ' time. Elements outside any button are ignored.
        If btn Is Nothing OrElse UserMenuFavorites.FindItem(btn.Name) IsNot Nothing Then Return
        Dim fav = UserMenuFavorites.AddNew()
        fav.WinUserKey = Application.CurrentUser
        fav.MenuItemKey = btn.Name
        ' The caption is the text of the button's first TextBlock, or Nothing when the button has
        ' none.
        fav.MenuItemName = UIHelper.FindVisualChildren(Of TextBlock)(btn).FirstOrDefault()?.Text
        fav.Save()
    End Sub

#End Region

#Region "Buttons"

    ''' <summary>
    ''' Button (x:Name) of the menu, the favourites, the ribbon and the support window → the window
    ''' WinService.OpenWindow opens for it (menu order as the windows' Tag numbers).
    ''' </summary>
    Public Shared ReadOnly MenuWindows As New Dictionary(Of String, String) From {
        {"btnAddres", "AddressesWindow"}, {"btnParts", "PartsWindow"}, {"btnObjectItems", "ObjectItemsWindow"},
        {"btnPreise", "PricingWindow"}, {"btnEmployee", "EmployeeWindow"}, {"btnDriver", "DriversWindow"},
        {"btnVehicles", "VehiclesWindow"}, {"btnTodoCreationWindow", "TodoCreationWindow"},
        {"btnContainernummern", "ContainerGeneratorWindow"}, {"btnWägedaten", "WasteDataWindow"},
        {"btneinführendaten", "ImportWindow"}, {"btnShortDispoCreation", "ShortDispoCreationWindow"},
        {"btnInvoiceOverview", "InvoiceBrowserWindow"}, {"btnInvoice", "InvoiceWindow"},
        {"btnInvoiceRun", "InvoiceRunStartWindow"}, {"btnInvoiceParameter", "DocParamWindow"},
        {"btnNewDocType", "DocTypeWindow"}, {"btnCashDesk", "CashDeskWindow"}, {"btnCashDeskSmall", "CashDeskWindowSmall"},
        {"btnCashDrop", "CashDropWindow"}, {"btnFloorScale", "FloorScaleWindow"}, {"btnContainerCleaning", "TourManagementWindow"},
        {"btnScanMonitor", "MobileMonitorWindow"}, {"btnErrorCorrectionTasks", "ErrorCorrectionTasksWindow"},
        {"btnCleaningData", "CleanedDataWindow"}, {"btnBasAddr", "AddressBaseDataWindow"}, {"btnBasAddr2", "ContactBaseDataWindow"},
        {"btnBasArtikel", "PartsBaseDataWindow"}, {"btnContainerType", "PartsBaseDataWindow"},
        {"btnBasDisposition", "DispositionBaseDataWindow"}, {"btnBasInvoice", "InvoiceBaseDataWindow"},
        {"btnBasFinanzen", "FinanceBaseDataWindow"}, {"btnBasDiverse", "DiverseBaseDataWindow"},
        {"btnBasCarPool", "CarsPoolBaseDataWindow"}, {"btnBasPricing", "PricingBaseDataWindow"}, {"btnCrm", "CrmDmsWindow"},
        {"btnBasSystem", "SystemBaseDataWindow"}, {"btnBenutzer", "UserWindow"}, {"btnProtocol", "ProtocolWindow"},
        {"btnPropTest", "PropertyWindow"}, {"btnRecyclingStatistic", "StatisticWindow"},
        {"btnCommandDefinitionWindow", "CommandDefinitionWindow"}, {"btnlicensingTest", "LicensingAdminWindow"},
        {"cmdOpenUserDefWin", "UserWindow"}, {"cmdOpenLoginWin", "LoginWindow"}, {"cmdCompanyFinYear", "ClientManagementWindow"},
        {"cmdAdressen", "AddressesWindow"}, {"cmdArtikel", "PartsWindow"}, {"cmdBehalter", "ObjectItemsWindow"},
        {"cmdPreise", "PricingWindow"}, {"cmdCashDropRun", "CashDropWindow"}, {"cmdDriver", "DriversWindow"},
        {"cmdVehicles", "VehiclesWindow"}, {"cmdWasteData", "WasteDataWindow"}, {"cmdDeleteWasteData", "WasteDataBulkDeleteWindow"},
        {"cmdAbacusInterface", "AbaInvExportWindow"}, {"cmdScannerMonitor", "MobileMonitorWindow"}, {"cmdSettings", "PropertyWindow"},
        {"cmdImportExport", "ImportExportWindow"}, {"cmdBaseAddress", "AddressBaseDataWindow"}, {"cmdBaseParts", "PartsBaseDataWindow"},
        {"cmdBaseFinancial", "FinanceBaseDataWindow"}, {"cmdBaseDiverse", "DiverseBaseDataWindow"},
        {"cmdBaseCarsPool", "CarsPoolBaseDataWindow"}, {"cmdSupport", "SupportWindow"}, {"cmdVatConverter", "VatConverterWindow"},
        {"cmdMobileDBViewer", "MobileDBViewerWindow"}, {"cmdDispoDashboard", "ShortDispoOverviewWindow"},
        {"cmdOpenUserDefinitionWindow", "UserWindow"}, {"cmdOpenUMGroupWindowCommand", "GroupWindow"},
        {"cmdOpenUMCommandDefinitionWindowCommand", "CommandDefinitionWindow"}}

    ''' <summary>Buttons of the ribbon and the support window that run an action instead.</summary>
    Public Shared ReadOnly MenuActions As New Dictionary(Of String, Action(Of MainApp)) From {
        {"cmdDatabaseConnection", Sub(m) m.ChangeDatabaseConnection()},
        {"cmdToggleNotes", Sub(m) m.TodoNotes.ToggleTodoNotesCommand.Execute(Nothing)},
        {"cmdRepSrvConnStr", Sub(m) m.ChangeReportServerConnection()},
        {"cmdCreateSQLiteDB", Sub(m) m.CreateMobileFile()},
        {"cmdImportSQLiteDB", Sub(m) m.ImportMobileFile()},
        {"cmdUpdateCleanedsHashCodes", Sub(m) m.UpdateCleanedsHashCodes()},
        {"cmdResetWindowsSettings", Sub(m) m.ResetWindowsSettings()},
        {"cmdResetDgManagerSettings", Sub(m) m.ResetDgManagerSettings()},
        {"cmdUpdatePartNameRaw", Sub(m) m.UpdatePartNameRaw()},
        {"cmdUpdateProffixAddressesCommand", Sub(m) m.UpdateProffixAddresses()}}

    ''' <summary>Opens the window of a button, or runs its action; other names do nothing.</summary>
    Public Sub RunMenuItem(buttonName As String)
        Dim winName As String = Nothing
        Dim act As Action(Of MainApp) = Nothing
        ' Dictionary.TryGetValue throws on a Nothing key, so a Nothing name must return here
        ' first.
        If buttonName Is Nothing Then Return
        ' The window table is checked first, so a name present in both tables would open a window
        ' and skip the action.
        If MenuWindows.TryGetValue(buttonName, winName) Then
            WinService.Instance.OpenWindow(winName)
        ElseIf MenuActions.TryGetValue(buttonName, act) Then
            act(Me)
        End If
    End Sub

    Private Sub ChangeDatabaseConnection()
        Dim prov As ProviderName = Provider
        Dim connStr As String = ConnectionString
        ' Cancelling the dialog leaves everything unchanged.
        If Not UIHelper.TryGetDataConnectionStringFromUser(prov, connStr) Then Return
        ' All windows are closed before reconnecting. If one of them refuses to close, the change
        ' is abandoned and the old connection stays.
        If Not WindowsManagerCloseAll() Then Return
        ' The registry is written only after a successful connect, so a failed attempt does not
        ' become the next start's connection.
        If SetConnection(prov, connStr) Then
            Global.Gallanix.Dal.ConnStrExtensions.SetProviderToRegistry(prov)
            Global.Gallanix.Dal.ConnStrExtensions.SetConnStrToRegistry(connStr)
            _userMenuFavorites = Nothing
        Else
            ' On failure the windows are already closed, and any part of SetConnection that
            ' succeeded stays on the new connection.
            MessageBox.Show(AppStrings.MsgConnectionError, AppStrings.MsgTitleConnectionError, MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    Private Sub ChangeReportServerConnection()
        Dim prov As ProviderName = Application.ReportServer.ProviderName
        Dim connStr As String = Application.ReportServer.ConnectionString
        If Not UIHelper.TryGetDataConnectionStringFromUser(prov, connStr) Then Return
        ' Unlike the database change, no windows are closed, and only the report server is
        ' reconnected.
        If Application.ReportServer.SetConnection(prov, connStr, ReportServerManager.GetDBMigOptions(True)) Then
            Global.Gallanix.Dal.ConnStrExtensions.SetRepSrvProviderToRegistry(prov)
            Global.Gallanix.Dal.ConnStrExtensions.SetRepSrvConnStrToRegistry(connStr)
        Else
            MessageBox.Show(AppStrings.MsgConnectionError, AppStrings.MsgTitleConnectionError, MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    Private Shared Function WindowsManagerCloseAll() As Boolean
        Return UI.Common.WindowsManager.CloseAllWindows()
    End Function

    Private Async Sub CreateMobileFile()
        ' This is an Async Sub, so RunMenuItem returns before the file exists. The confirmation
        ' appears only when the manager reports True.
        If Await UI.MobileSync.MobileSyncManager.Instance(Application).CreateMobileFile() Then
            MessageBox.Show(AppStrings.MsgTextMobileDbCreatedSuccessfully, AppStrings.AppTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Private Async Sub ImportMobileFile()
        If Await UI.MobileSync.MobileSyncManager.Instance(Application).ImportMobileFile() Then
            MessageBox.Show(AppStrings.MsgTextMobileDataImportedSuccessfully, AppStrings.AppTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Private Sub UpdateCleanedsHashCodes()
        ' Anything other than Yes, including closing the dialog, aborts before any hash is
        ' recomputed.
        If MessageBox.Show(AppStrings.MsgQuestionSureWantToRecreateCleanedsHashCodes, AppStrings.AppTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        If A.DataMigration.UpdateCleanedHashCode(Application) Then
            MessageBox.Show(AppStrings.MsgTextCleanedsHashCodesUpdatedSuccessfully, AppStrings.AppTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub

    Private Sub UpdatePartNameRaw()
        A.DataMigration.UpdatePartNameRaw(Application)
    End Sub

    Private Sub ResetWindowsSettings()
        If MessageBox.Show(AppStrings.MsgQuestionSureWantToDeleteWinSettings, AppStrings.AppTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        ' The positions are cleared in memory and then saved, so the change survives a restart.
        WinStateSaver.Current.Settings.WindowPositions.Clear()
        WinStateSaver.Current.Save()
    End Sub

    Private Sub ResetDgManagerSettings()
        If MessageBox.Show(AppStrings.MsgQuestionSureWantToDeleteDGManagerSetting, AppStrings.AppTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return
        ' Only the current user's grid settings are cleared before saving.
        Ixtelix.Windows.Controls.DgManager.Current.GetUserDgUser().DgSettings.Clear()
        Ixtelix.Windows.Controls.DgManager.Current.Save()
    End Sub

    Private Async Sub UpdateProffixAddresses()
        Dim log As New Ixtelix.Core.Logging.SimpleLogger()
        Dim tsk As New Global.Gallanix.[Interface].Proffix.ProffixExportTask(Application, Nothing, log) With {
            .ConnectionSettings = New Global.Gallanix.[Interface].Proffix.ConnectionSettingsViewModel(log)}
        ' Exceptions from the export task are caught here and shown as a warning, so they do not
        ' escape the Async Sub.
        Try
            Await tsk.UpdateProffixAddresses()
        Catch ex As Exception
            MessageBox.Show(ex.Message, AppStrings.AppTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        End Try
    End Sub

#End Region

End Class
