Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' The root object of the program (Api.Application): it creates the managers and holds the
''' context they share.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IApplication

    ''' <summary>
    ''' The same three context properties appear on every manager interface shown. PricingManager
    ''' forwards its own three to its dataset, not to these.
    ''' </summary>
    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ''' <summary>
    ''' Every manager is exposed through its interface, so callers of IApplication see only the
    ''' Api.Common contracts. PricingManager, for example, receives this object in its constructor
    ''' and reads AppSettingsManager from it.
    ''' </summary>
    ReadOnly Property AddressManager As IAddressManager
    ReadOnly Property AppSettingsManager As IAppSettingsManager
    ReadOnly Property BalanceManager As IBalanceManager
    ReadOnly Property BaseDataManager As IBaseDataManager
    ReadOnly Property CarsPoolManager As ICarsPoolManager
    ReadOnly Property CashDeskManager As ICashDeskManager
    ReadOnly Property ContainersCleaningManager As IContainersCleaningManager
    ReadOnly Property CrmDmsManager As ICrmDmsManager
    ReadOnly Property DispositionManager As IDispositionManager
    ReadOnly Property FinancialManager As IFinancialManager
    ReadOnly Property InvoiceManager As IInvoiceManager
    ReadOnly Property LicensingManager As ILicensingManager
    ReadOnly Property PartsManager As IPartsManager
    ReadOnly Property PricingManager As IPricingManager
    ReadOnly Property SecurityManager As ISecurityManager
    ReadOnly Property StationaryWeighingManager As IStationaryWeighingManager
    ReadOnly Property StatisticManager As IStatisticManager
    ReadOnly Property TechnicalDataManager As ITechnicalDataManager

    ReadOnly Property ReportServer As ReportServerManager
    ReadOnly Property WinService As IWinService
    ''' <summary>
    ''' Though the property is read-only, the ObservableCollection it returns is mutable. Callers
    ''' can add or remove IVatConvertion items, and observers are notified of each change.
    ''' </summary>
    ReadOnly Property ItemsForVatConvertion As ObservableCollection(Of IVatConvertion)
    ReadOnly Property DBSchemaVersion As Integer

    Function CheckGridEditable(type As Type) As Boolean

End Interface
