' Maps a window name string to a concrete WPF window type and the object that becomes its
' DataContext, then opens it and returns the window. The public OpenWindow switches on the name.
' When the caller passes no data context, it supplies a default: a new view model, a manager taken
' from MainApp.Instance.Application, or the user-management manager instance. A few names also
' wrap a passed domain object into a new view model. Every name except the login window goes
' through the private generic OpenWindow, which hands the window to UI.Common.WindowsManager
' together with the application's licensing manager. The class is a lazily created singleton
' reached only through Instance, because the constructor is private.
Imports System.Windows
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' Class which opens windows in the different projects
''' </summary>
Public Class WinService
    Implements IWinService
#Region "Singelton"
    ' Locking object
    Private Shared ReadOnly _lock As New Object
    ' instance holder
    Private Shared _instance As WinService

    ''' <summary>
    ''' Singelton-instance
    ''' </summary>
    Public Shared ReadOnly Property Instance() As WinService
        Get
            ' The lock is taken on every read of Instance, not just the first. This way two
            ' threads that arrive before the instance exists cannot both see Nothing and each
            ' construct a separate WinService.
            SyncLock _lock
                ' The instance is created only on first access. _instance is never set back to
                ' Nothing in this class, so every later call returns the same object.
                If _instance Is Nothing Then
                    _instance = New WinService()
                End If
            End SyncLock

            Return _instance
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Privater Konstruktor
    ''' </summary>
    Private Sub New()
    End Sub

#End Region 'Constructor

#Region "Methods"
    ''' <summary>
    ''' Opens window with corresponding name
    ''' </summary>
    ''' <param name="winName">WindowName</param>
    ''' <param name="DataContext">DataContext</param>
    ''' <returns>Window</returns>
    Public Function OpenWindow(ByVal winName As String, Optional ByVal DataContext As Object = Nothing, Optional SelectedTabIndex As Integer = 0) As Window _
        Implements IWinService.OpenWindow
        ' Mouse Busy-Cursor
        Ixtelix.Windows.Tools.UIServices.SetBusyState()

        ' The name must equal one of the Case literals below. Any other string, including Nothing
        ' or an empty string, reaches Case Else and throws. Each branch returns directly, so
        ' nothing runs after the Select.
        Select Case winName
            Case "AddressesWindow"
                ' There are three paths for the addresses window. With no context, it gets a blank
                ' view model. With an Address, that address becomes Current and the caller's tab
                ' index is used. With a Contact, the contact's address becomes Current and the
                ' contact is preselected. Any other non-Nothing object, such as a view model the
                ' caller already built, is passed to the window unchanged.
                If DataContext Is Nothing Then
                    DataContext = New UI.Address.AddressViewModel(MainApp.Instance.Application)
                ElseIf TypeOf DataContext Is Api.Address.Address Then
                    Dim model As New UI.Address.AddressViewModel(MainApp.Instance.Application)
                    model.Current = DataContext
                    ' This is the only branch that uses SelectedTabIndex. For every other window
                    ' name the argument is accepted but ignored, and its default is 0.
                    model.SelTabIndex = SelectedTabIndex
                    DataContext = model
                ElseIf TypeOf DataContext Is Api.Address.Contact Then
                    ' The contact is assigned from an Object typed value. The TypeOf test just
                    ' above guarantees that this conversion succeeds.
                    Dim contact As Api.Address.Contact = DataContext
                    Dim model As New UI.Address.AddressViewModel(MainApp.Instance.Application)
                    model.Current = contact.Adr
                    model.SelContact = contact
                    ' When a Contact is passed, the tab index is fixed at 2 whatever
                    ' SelectedTabIndex holds. For example, calling with a Contact and
                    ' SelectedTabIndex 0 still opens on tab 2.
                    model.SelTabIndex = 2
                    DataContext = model
                End If
                If DataContext Is Nothing Then
                    DataContext = New UI.Address.AddressViewModel(MainApp.Instance.Application)
                End If
                ' This goes to the private generic overload below. The type argument picks the
                ' window class, and the resolved DataContext is handed over as-is.
                Return OpenWindow(Of UI.Address.AddressesWindow)(DataContext)
            Case "PartsWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Parts.PartsViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Parts.PartsWindow)(DataContext)
            Case "ObjectItemsWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Parts.ObjectItemsViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Parts.ObjectItemsWindow)(DataContext)
            Case "PricingWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Pricing.PriceListViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Pricing.PricingWindow)(DataContext)
            Case "DriversWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.CarsPool.DriversViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.CarsPool.DriversWindow)(DataContext)
            Case "VehiclesWindow"
                If DataContext Is Nothing Then
                    ' Here the default context is the vehicles collection of the cars-pool
                    ' manager, not a view model. The window binds directly to that shared object,
                    ' so changes made in the window act on the manager's own data.
                    DataContext = MainApp.Instance.Application.CarsPoolManager.Vehicles
                End If
                Return OpenWindow(Of UI.CarsPool.VehiclesWindow)(DataContext)
            Case "EmployeeWindow"
                If DataContext Is Nothing Then
                    ' As with vehicles, the default context is a collection owned by the base-data
                    ' manager and shared with the rest of the application.
                    DataContext = MainApp.Instance.Application.BaseDataManager.Employees
                End If
                Return OpenWindow(Of UI.Base.EmployeeWindow)(DataContext)
            Case "WasteDataWindow"
                If DataContext Is Nothing Then
                    ' The waste-data view model is built from the balance manager alone rather
                    ' than the whole application object. The import view model below is built the
                    ' same way.
                    DataContext = New UI.Balance.WasteDataViewModel(MainApp.Instance.Application.BalanceManager)
                End If
                Return OpenWindow(Of UI.Balance.WasteDataWindow)(DataContext)
            Case "WasteDataBulkDeleteWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Balance.WasteDataBulkDeleteViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Balance.WasteDataBulkDeleteWindow)(DataContext)
            Case "ImportWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Balance.ImportViewModel(MainApp.Instance.Application.BalanceManager)
                End If
                Return OpenWindow(Of UI.Balance.ImportWindow)(DataContext)
            Case "ContainerGeneratorWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Parts.ContainerGeneratorViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Parts.ContainerGeneratorWindow)(DataContext)
            Case "AddressBaseDataWindow"
                If DataContext Is Nothing Then
                    ' The address and contact base-data windows both default to the same
                    ' AddressManager instance. Both windows therefore see the same underlying
                    ' state when opened with no context.
                    DataContext = MainApp.Instance.Application.AddressManager
                End If
                Return OpenWindow(Of UI.BaseData.AddressBaseDataWindow)(DataContext)
            Case "ContactBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.AddressManager
                End If
                Return OpenWindow(Of UI.BaseData.ContactBaseDataWindow)(DataContext)
            Case "PartsBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.PartsManager
                End If
                Return OpenWindow(Of UI.BaseData.PartsBaseDataWindow)(DataContext)
            Case "FinanceBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.FinancialManager
                End If
                Return OpenWindow(Of UI.BaseData.FinanceBaseDataWindow)(DataContext)
            Case "DiverseBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.BaseDataManager
                End If
                Return OpenWindow(Of UI.BaseData.DiverseBaseDataWindow)(DataContext)
            Case "SystemBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.TechnicalDataManager
                End If
                Return OpenWindow(Of UI.BaseData.SystemBaseDataWindow)(DataContext)
            Case "CarsPoolBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.CarsPoolManager
                End If
                Return OpenWindow(Of UI.BaseData.CarsPoolBaseDataWindow)(DataContext)
            Case "PricingBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.PricingManager
                End If
                Return OpenWindow(Of UI.BaseData.PricingBaseDataWindow)(DataContext)
            Case "PropertyWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.AppSettingsManager
                End If
                Return OpenWindow(Of UI.AppSettings.PropertyWindow)(DataContext)
            Case "ProtocolWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.TechnicalData.ProtocolViewModel(MainApp.Instance.Application.TechnicalDataManager)
                End If
                Return OpenWindow(Of UI.TechnicalData.ProtocolWindow)(DataContext)
            Case "TourManagementWindow"
                If DataContext Is Nothing Then
                    ' The tour management window and the cleaned-data window further down both
                    ' default to a ContainerTrackingViewModel over the containers-cleaning
                    ' manager. Each call builds a new view model, so two open windows do not share
                    ' view-model state, though they share the manager.
                    DataContext = New UI.ContainersCleaning.ContainerTrackingViewModel(MainApp.Instance.Application.ContainersCleaningManager)
                End If
                Return OpenWindow(Of UI.ContainersCleaning.TourManagementWindow)(DataContext)

                ' Invoice Windows'
            Case "InvoiceWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Invoice.InvoiceViewModel(MainApp.Instance.Application)
                End If
                ' The window is opened first, and the filter setting is applied afterwards to the
                ' window instance that the helper returned.
                Dim model = OpenWindow(Of UI.Invoice.InvoiceWindow)(DataContext)
                ' This relies on the returned window being an InvoiceWindow. TryCast yields
                ' Nothing for any other type, and the member access would then throw a
                ' NullReferenceException. Visibility.Hidden keeps the text block's layout space
                ' while making it invisible.
                TryCast(model, UI.Invoice.InvoiceWindow).DocmainControl.FilterTextBlockVisibility = Visibility.Hidden
                Return model
            Case "DocParamWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Invoice.DocParamViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Invoice.DocParamWindow)(DataContext)
            Case "CleanedStatisticWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.ContainersCleaningManager
                End If
                Return OpenWindow(Of UI.ContainersCleaning.CleanedStatisticWindow)(DataContext)
            Case "DocTypeWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Invoice.DocTypeViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Invoice.DocTypeWindow)(DataContext)
            Case "DispositionBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.DispositionManager
                End If
                Return OpenWindow(Of UI.BaseData.DispositionBaseDataWindow)(DataContext)
            Case "InvoiceBaseDataWindow"
                If DataContext Is Nothing Then
                    DataContext = MainApp.Instance.Application.InvoiceManager
                End If
                Return OpenWindow(Of UI.BaseData.InvoiceBaseDataWindow)(DataContext)
            Case "InvoiceBrowserWindow"
                If DataContext Is Nothing Then
                    ' The invoice browser view model receives Nothing as its second constructor
                    ' argument when opened without a context.
                    DataContext = New UI.Invoice.InvoiceBrowserViewModel(MainApp.Instance.Application, Nothing)
                End If
                Return OpenWindow(Of UI.Invoice.InvoiceBrowserWindow)(DataContext)
            Case "MobileMonitorWindow"
                ' Mouse Busy-Cursor
                Ixtelix.Windows.Tools.UIServices.SetBusyState()
                If DataContext Is Nothing Then
                    DataContext = New UI.MobileSync.MobileMonitorViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.MobileSync.MobileMonitorWindow)(DataContext)
            Case "InvoiceRunStartWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Invoice.Generator.InvoiceRunStartViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Invoice.Generator.InvoiceRunStartWindow)(DataContext)
            Case "CashDeskWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.CashDesk.CashDeskViewModel(MainApp.Instance.Application)
                ElseIf TypeOf DataContext Is Api.CashDesk.CashDevice Then
                    DataContext = New UI.CashDesk.CashDeskViewModel(MainApp.Instance.Application, CType(DataContext, Api.CashDesk.CashDevice))
                End If
                Return OpenWindow(Of UI.CashDesk.CashDeskWindow)(DataContext)
            Case "CashDropWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.CashDesk.CashDropViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.CashDesk.CashDropWindow)(DataContext)
            Case "FloorScaleWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.CashDesk.FloorScaleViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.CashDesk.FloorScaleWindow)(DataContext)
            Case "StatisticWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Statistic.StatisticViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Statistic.StatisticWindow)(DataContext)
            ' The small cash-desk window shares the CashDeskViewModel type but has no CashDevice
            ' branch. A device passed here would become the DataContext itself instead of being
            ' wrapped.
            Case "CashDeskWindowSmall"
                If DataContext Is Nothing Then
                    DataContext = New UI.CashDesk.CashDeskViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.CashDesk.CashDeskWindowSmall)(DataContext)

            Case "CrmDmsWindow"
                If DataContext Is Nothing Then
                    ' The CRM/DMS window binds directly to the application's CrmDmsManager, not to
                    ' a view model.
                    DataContext = MainApp.Instance.Application.CrmDmsManager
                End If
                Return OpenWindow(Of UI.BaseData.CrmDmsWindow)(DataContext)
            Case "ClientManagementWindow"
                If DataContext Is Nothing Then
                    ' The client management view model is built from the base-data manager rather
                    ' than the whole application object.
                    DataContext = New UI.BaseData.ClientManagementViewModel(MainApp.Instance.Application.BaseDataManager)
                End If
                Return OpenWindow(Of UI.BaseData.ClientManagementWindow)(DataContext)
            Case "SupportWindow"
                If DataContext Is Nothing Then
                    ' The support window's default context is the MainApp instance itself, not its
                    ' Application property like the other branches.
                    DataContext = MainApp.Instance
                End If
                Return OpenWindow(Of Gallanix.SupportWindow)(DataContext)
            Case "MobileDBViewerWindow"
                If DataContext Is Nothing Then
                    ' This view model is the only default here constructed with no arguments, so
                    ' it gets nothing from MainApp.
                    DataContext = New UI.MobileSync.MobileDBViewerViewModel()
                End If
                Return OpenWindow(Of UI.MobileSync.MobileDBViewerWindow)(DataContext)
            Case "ShortDispoCreationWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.ShortDispoCreationViewModel(MainApp.Instance.Application)
                ElseIf TypeOf DataContext Is Api.Disposition.DispoShort Then
                    Dim model As New UI.Disposition.ShortDispoCreationViewModel(MainApp.Instance.Application)
                    model.Current = DataContext
                    DataContext = model
                End If
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.ShortDispoCreationViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Disposition.ShortDispoCreationWindow)(DataContext)
            Case "ShortDispoOverviewWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.DispositionDashboardViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Disposition.ShortDispoOverviewWindow)(DataContext)
            Case "DispoDocWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.DispoDocViewModel(MainApp.Instance.Application)
                ElseIf TypeOf DataContext Is Api.Disposition.DispoDoc Then
                    ' The object initializer sets CurrentDispoDoc at construction. The TypeOf
                    ' check just above means the TryCast always succeeds on this path.
                    DataContext = New UI.Disposition.DispoDocViewModel(MainApp.Instance.Application) With {.CurrentDispoDoc = TryCast(DataContext, Api.Disposition.DispoDoc)}
                End If
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.DispoDocViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Disposition.DispoDocWindow)(DataContext)
            Case "TodoCreationWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.TodoCreationViewModel(MainApp.Instance.Application)
                ElseIf TypeOf DataContext Is Api.Disposition.Todo Then
                    Dim model As New UI.Disposition.TodoCreationViewModel(MainApp.Instance.Application)
                    model.Current = DataContext
                    DataContext = model
                End If
                If DataContext Is Nothing Then
                    DataContext = New UI.Disposition.TodoCreationViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Disposition.TodoCreationWindow)(DataContext)
            Case "LicensingAdminWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Licensing.LicensingViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Licensing.LicensingAdminWindow)(DataContext)
            Case "ErrorCorrectionTasksWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.MobileSync.ErrorCorrectionTasksViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.MobileSync.ErrorCorrectionTasksWindow)(DataContext)
            Case "ImportExportWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.ExportImport.ImportExportViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.ExportImport.ImportExportWindow)(DataContext)
            Case "AbaInvExportWindow"
                If DataContext Is Nothing Then
                    DataContext = New Gallanix.[Interface].Manager.InvoiceExportViewModel(MainApp.Instance.Application)
                End If
                ' This window name opens the ParamWindow class from the interface manager
                ' namespace with an invoice-export view model. The name passed in does not match
                ' the class that is shown.
                Return OpenWindow(Of Gallanix.[Interface].Manager.ParamWindow)(DataContext)
            Case "VatConverterWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.Financial.VATConverter.VatConverterViewModel(MainApp.Instance.Application)
                End If
                Return OpenWindow(Of UI.Financial.VATConverter.VatConverterWindow)(DataContext)
            Case "CleanedDataWindow"
                If DataContext Is Nothing Then
                    DataContext = New UI.ContainersCleaning.ContainerTrackingViewModel(MainApp.Instance.Application.ContainersCleaningManager)
                End If
                Return OpenWindow(Of UI.ContainersCleaning.CleanedDataWindow)(DataContext)

                ' User management windows
            Case "LoginWindow"
                ' The user-management windows take their default view models from
                ' UserMngmtManager.Instance instead of from the application object.
                If DataContext Is Nothing Then
                    DataContext = New Ixtelix.UserManagement.UI.LoginViewModel(Ixtelix.UserManagement.Api.UserMngmtManager.Instance)
                End If
                ' The login closes by setting DialogResult, which WPF allows only on a modal window.
                Dim loginWin As New Ixtelix.UserManagement.UI.LoginWindow With {.DataContext = DataContext}
                ' ShowDialog blocks until the login window closes, so this call does not return
                ' until the user has finished. The window is created directly instead of through
                ' WindowsManager, so the licensing manager and other helper arguments are not
                ' involved here.
                loginWin.ShowDialog()
                ' The window is already closed when it is returned. Callers can read its
                ' DialogResult or DataContext but cannot show it again.
                Return loginWin
            Case "UserWindow"
                If DataContext Is Nothing Then
                    DataContext = New Ixtelix.UserManagement.UI.UserViewModel(Ixtelix.UserManagement.Api.UserMngmtManager.Instance)
                End If
                Return OpenWindow(Of Ixtelix.UserManagement.UI.UserWindow)(DataContext)
            Case "GroupWindow"
                If DataContext Is Nothing Then
                    DataContext = New Ixtelix.UserManagement.UI.GroupViewModel(Ixtelix.UserManagement.Api.UserMngmtManager.Instance)
                End If
                Return OpenWindow(Of Ixtelix.UserManagement.UI.GroupWindow)(DataContext)
            Case "CommandDefinitionWindow"
                If DataContext Is Nothing Then
                    DataContext = New Ixtelix.UserManagement.UI.CommandDefinitionViewModel(Ixtelix.UserManagement.Api.UserMngmtManager.Instance)
                End If
                Return OpenWindow(Of Ixtelix.UserManagement.UI.CommandDefinitionWindow)(DataContext)
            Case "WinModuleDefinitionWindow"
                If DataContext Is Nothing Then
                    DataContext = New Ixtelix.UserManagement.UI.WinModuleDefViewModel(Ixtelix.UserManagement.Api.UserMngmtManager.Instance)
                End If
                Return OpenWindow(Of Ixtelix.UserManagement.UI.WinModuleDefinitionWindow)(DataContext)

            Case Else
                ' This is reached for every name without a matching Case, including a misspelled
                ' or wrongly cased one. The busy cursor has already been requested at the top of
                ' the method before this throws.
                Throw New InvalidOperationException("Incorrect Window Name")
        End Select

    End Function

    ''' <summary>
    ''' The generic constraint requires a Window subclass with a public parameterless constructor,
    ''' so every window type used above must provide one. This overload fixes the remaining
    ''' WindowsManager arguments to the same values for every name and always passes the
    ''' application's licensing manager.
    ''' </summary>
    Private Function OpenWindow(Of windowType As {Window, New})(Datacontext As Object) As Window
        Return UI.Common.WindowsManager.OpenWindow(Of windowType)(Datacontext, False, "", Nothing, MainApp.Instance.Application.LicensingManager)
    End Function
#End Region

End Class 'WinService
