Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.AppSettings

''' <summary>
''' Preislisten und Preisgrundlagen
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
<DisplayName("PricingManager")>
Public Class PricingManager
  Inherits BaseManager(Of GallanixDataSet)
  Implements Api.Common.IPricingManager

  ''' <summary>
  ''' Set only in the constructor and may be Nothing. It is this manager's only route to the
  ''' application and its other managers, and AppSettingsMngr checks it for Nothing.
  ''' </summary>
  Private ReadOnly _application As Api.Common.IApplication

  Public Sub New(application As Api.Common.IApplication)
    ' All tables work on the dataset that GallanixDataSet.GetInstance returns. CurrentUser,
    ' CompanyNr and FinYearNr below keep no fields of their own; they read and write that dataset
    ' directly.
    MyBase.New(GallanixDataSet.GetInstance)
    _application = application
  End Sub

  Public ReadOnly Property Application As Api.Common.IApplication Implements Api.Common.IPricingManager.Application
    Get
      Return _application
    End Get
  End Property

  ''' <summary>
  ''' The settings manager of the application; the price codes of the list types are read from it.
  ''' </summary>
  Friend ReadOnly Property AppSettingsMngr As AppSettingsManager
    Get
      ' With no application there is no settings manager. The TryCast also yields Nothing when the
      ' application's settings manager is not the concrete AppSettingsManager type, so callers
      ' must handle Nothing.
      If Application Is Nothing Then Return Nothing
      Return TryCast(Application.AppSettingsManager, AppSettingsManager)
    End Get
  End Property

  ''' <summary>
  ''' Reads and writes go straight to DS, so any other holder of the same dataset object sees the
  ''' same user, company and financial year.
  ''' </summary>
  Public Property CurrentUser As String Implements Api.Common.IPricingManager.CurrentUser
    Get
      Return DS.CurrentUser
    End Get
    Set(value As String)
      DS.CurrentUser = value
    End Set
  End Property

  Public Property CompanyNr As Integer Implements Api.Common.IPricingManager.CompanyNr
    Get
      Return DS.CompanyNr
    End Get
    Set(value As Integer)
      DS.CompanyNr = value
    End Set
  End Property

  Public Property FinYearNr As Integer Implements Api.Common.IPricingManager.FinYearNr
    Get
      Return DS.FinYearNr
    End Get
    Set(value As Integer)
      DS.FinYearNr = value
    End Set
  End Property

  ''' <summary>
  ''' Each table is built on first access and kept under its name (the Nld variant under name &amp; "Nld").
  ''' </summary>
  Private Function GetTable(Of T)(name As String, create As Func(Of T)) As T
    ' create runs only when nothing is stored under name yet. After that, the stored object is
    ' returned unchanged on every call. DirectCast throws if an object of another type was stored
    ' under the same name.
    If GetCollection(name) Is Nothing Then SetCollection(name, create())
    Return DirectCast(GetCollection(name), T)
  End Function

  Public ReadOnly Property PriceLists As PriceLists
    Get
      ' One PriceLists instance per manager: every later access returns the table built here,
      ' together with its loaded rows and pending changes.
      Return GetTable("PriceLists", Function() New PriceLists(Me))
    End Get
  End Property
  Public ReadOnly Property PriceListsNld(noLoadData As Boolean) As PriceLists
    Get
      ' The first call fixes the noLoadData choice. For example, PriceListsNld(True) followed by
      ' PriceListsNld(False) returns the table built with True both times. That table is a
      ' separate object from the one PriceLists returns.
      Return GetTable("PriceListsNld", Function() New PriceLists(Me, noLoadData))
    End Get
  End Property

  Public ReadOnly Property PriceListTypes As PriceListTypes
    Get
      Return GetTable("PriceListTypes", Function() New PriceListTypes(Me))
    End Get
  End Property
  Public ReadOnly Property PriceListTypesNld(noLoadData As Boolean) As PriceListTypes
    Get
      ' Same first-call rule as PriceListsNld, kept under "PriceListTypesNld". The Nld properties
      ' below follow the same pattern.
      Return GetTable("PriceListTypesNld", Function() New PriceListTypes(Me, noLoadData))
    End Get
  End Property

  Public ReadOnly Property PricingBases As PricingBases
    Get
      Return GetTable("PricingBases", Function() New PricingBases(Me))
    End Get
  End Property
  Public ReadOnly Property PricingBasesNld(noLoadData As Boolean) As PricingBases
    Get
      Return GetTable("PricingBasesNld", Function() New PricingBases(Me, noLoadData))
    End Get
  End Property

  Public ReadOnly Property PricingTypes As PricingTypes
    Get
      Return GetTable("PricingTypes", Function() New PricingTypes(Me))
    End Get
  End Property
  Public ReadOnly Property PricingTypesNld(noLoadData As Boolean) As PricingTypes
    Get
      Return GetTable("PricingTypesNld", Function() New PricingTypes(Me, noLoadData))
    End Get
  End Property

  Public ReadOnly Property PriceSources As PriceSources
    Get
      Return GetTable("PriceSources", Function() New PriceSources(Me))
    End Get
  End Property
  Public ReadOnly Property PriceSourcesNld(noLoadData As Boolean) As PriceSources
    Get
      Return GetTable("PriceSourcesNld", Function() New PriceSources(Me, noLoadData))
    End Get
  End Property

  Public ReadOnly Property PriceListDets As PriceListDets
    Get
      Return GetTable("PriceListDets", Function() New PriceListDets(Me))
    End Get
  End Property
  Public ReadOnly Property PriceListDetsNld(noLoadData As Boolean) As PriceListDets
    Get
      Return GetTable("PriceListDetsNld", Function() New PriceListDets(Me, noLoadData))
    End Get
  End Property

#Region "IPricingManager"
  ''' <summary>
  ''' The interface members hand out the same cached objects as the typed properties, only typed as
  ''' IDataTableObject. Code that knows only IPricingManager and code that uses PricingManager
  ''' therefore share one table.
  ''' </summary>
  Private ReadOnly Property IPricingManager_PriceLists As IDataTableObject Implements Api.Common.IPricingManager.PriceLists
    Get
      Return PriceLists
    End Get
  End Property
  ''' <summary>
  ''' noLoadData passes through unchanged, so the first-call rule of PriceListsNld holds for
  ''' interface callers as well.
  ''' </summary>
  Private ReadOnly Property IPricingManager_PriceListsNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IPricingManager.PriceListsNld
    Get
      Return PriceListsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PriceListTypes As IDataTableObject Implements Api.Common.IPricingManager.PriceListTypes
    Get
      Return PriceListTypes
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PriceListTypesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IPricingManager.PriceListTypesNld
    Get
      Return PriceListTypesNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PricingBases As IDataTableObject Implements Api.Common.IPricingManager.PricingBases
    Get
      Return PricingBases
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PricingBasesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IPricingManager.PricingBasesNld
    Get
      Return PricingBasesNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PricingTypes As IDataTableObject Implements Api.Common.IPricingManager.PricingTypes
    Get
      Return PricingTypes
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PricingTypesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IPricingManager.PricingTypesNld
    Get
      Return PricingTypesNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PriceSources As IDataTableObject Implements Api.Common.IPricingManager.PriceSources
    Get
      Return PriceSources
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PriceSourcesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IPricingManager.PriceSourcesNld
    Get
      Return PriceSourcesNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PriceListDets As IDataTableObject Implements Api.Common.IPricingManager.PriceListDets
    Get
      Return PriceListDets
    End Get
  End Property
  Private ReadOnly Property IPricingManager_PriceListDetsNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IPricingManager.PriceListDetsNld
    Get
      ' Like every Nld member, this returns whichever table the first call under
      ' "PriceListDetsNld" built, whatever argument is passed now.
      Return PriceListDetsNld(noLoadData)
    End Get
  End Property
#End Region

End Class
