' Gives typed access to the cash desk data collections on a data set obtained from
' GallanixDataSet.GetInstance and passed to the base manager. Each collection property creates its
' object on first access, stores it in the base class under a fixed string key with SetCollection,
' and returns it through GetCollection on every later access. The user, company and financial year
' properties read and write DS directly. The private interface members hand out the same cached
' objects typed as IDataTableObject. ExistsReceiptNr builds its own CashJournals object and does
' not cache it.
Imports System.ComponentModel
Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.
''' </summary>
<DisplayName("CashDeskManager"), Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class CashDeskManager
   Inherits BaseManager(Of GallanixDataSet)
   Implements ICashDeskManager

   ''' <summary>
   ''' Die Variable wird bei der Instanzierung übergeben
   ''' und gibt den Zugriff auf die Application
   ''' </summary>
   Private _application As IApplication

   ''' <summary>
   ''' Referenz auf die Hauptapplikation
   ''' </summary>
   Public ReadOnly Property Application() As IApplication Implements ICashDeskManager.Application
      Get
         ' Holds whatever reference the constructor received. It is never reassigned afterwards.
         Return _application
      End Get
   End Property

   ''' <summary>
   ''' The value is kept on DS, not in the manager. Reading it returns whatever DS currently holds.
   ''' </summary>
   Public Property CurrentUser As String Implements ICashDeskManager.CurrentUser
      Get
         Return DS.CurrentUser
      End Get
      Set(Value As String)
         DS.CurrentUser = Value
      End Set
   End Property

   Public Property CompanyNr As Integer Implements ICashDeskManager.CompanyNr
      Get
         Return DS.CompanyNr
      End Get
      Set(Value As Integer)
         DS.CompanyNr = Value
      End Set
   End Property

   Public Property FinYearNr As Integer Implements ICashDeskManager.FinYearNr
      Get
         Return DS.FinYearNr
      End Get
      Set(Value As Integer)
         DS.FinYearNr = Value
      End Set
   End Property

   Public ReadOnly Property CashDevices As CashDevices
      Get
         ' The object is built only when the key has nothing stored. It receives Me, so it is tied
         ' to this manager. Every later access returns the stored instance.
         If GetCollection("CashDevices") Is Nothing Then
            SetCollection("CashDevices", New CashDevices(Me))
         End If
         Return GetCollection("CashDevices")
      End Get
   End Property

   ''' <summary>
   ''' Default property, so manager(True) is the same as manager.CashDevicesNld(True). The cache key
   ''' ignores noLoadData. The value passed on the first access decides how the object is built, and
   ''' later calls with a different value return that same object.
   ''' </summary>
   Default Public ReadOnly Property CashDevicesNld(noLoadData As Boolean) As CashDevices
      Get
         ' Uses a key of its own, so this instance is kept apart from the one returned by
         ' CashDevices even though both are CashDevices objects.
         If GetCollection("CashDevicesNld") Is Nothing Then
            SetCollection("CashDevicesNld", New CashDevices(Me, noLoadData))
         End If
         Return GetCollection("CashDevicesNld")
      End Get
   End Property

   Public ReadOnly Property CashJournals As CashJournals
      Get
         If GetCollection("CashJournals") Is Nothing Then
            SetCollection("CashJournals", New CashJournals(Me))
         End If
         Return GetCollection("CashJournals")
      End Get
   End Property

   ''' <summary>
   ''' As with CashDevicesNld, only the first noLoadData value reaches the constructor. After that
   ''' the object cached under "CashJournalsNld" is returned.
   ''' </summary>
   Public ReadOnly Property CashJournalsNld(noLoadData As Boolean) As CashJournals
      Get
         If GetCollection("CashJournalsNld") Is Nothing Then
            SetCollection("CashJournalsNld", New CashJournals(Me, noLoadData))
         End If
         Return GetCollection("CashJournalsNld")
      End Get
   End Property

   Public ReadOnly Property CashJournalDetails As CashJournalDetails
      Get
         If GetCollection("CashJournalDetails") Is Nothing Then
            SetCollection("CashJournalDetails", New CashJournalDetails(Me))
         End If
         Return GetCollection("CashJournalDetails")
      End Get
   End Property

   ''' <summary>
   ''' The same first-call caching under "CashJournalDetailsNld" applies here.
   ''' </summary>
   Public ReadOnly Property CashJournalDetailsNld(noLoadData As Boolean) As CashJournalDetails
      Get
         If GetCollection("CashJournalDetailsNld") Is Nothing Then
            SetCollection("CashJournalDetailsNld", New CashJournalDetails(Me, noLoadData))
         End If
         Return GetCollection("CashJournalDetailsNld")
      End Get
   End Property

   Public ReadOnly Property PreDefParts As PreDefParts
      Get
         If GetCollection("PreDefParts") Is Nothing Then
            SetCollection("PreDefParts", New PreDefParts(Me))
         End If
         Return GetCollection("PreDefParts")
      End Get
   End Property

   ''' <summary>
   ''' The object is created once under "PreDefPartsNld", and later noLoadData values have no
   ''' effect.
   ''' </summary>
   Public ReadOnly Property PreDefPartsNld(noLoadData As Boolean) As PreDefParts
      Get
         If GetCollection("PreDefPartsNld") Is Nothing Then
            SetCollection("PreDefPartsNld", New PreDefParts(Me, noLoadData))
         End If
         Return GetCollection("PreDefPartsNld")
      End Get
   End Property

   Public ReadOnly Property Journalizeds As Journalizeds
      Get
         If GetCollection("Journalizeds") Is Nothing Then
            SetCollection("Journalizeds", New Journalizeds(Me))
         End If
         Return GetCollection("Journalizeds")
      End Get
   End Property

   ''' <summary>
   ''' The object is created once under "JournalizedsNld", and later noLoadData values have no
   ''' effect.
   ''' </summary>
   Public ReadOnly Property JournalizedsNld(noLoadData As Boolean) As Journalizeds
      Get
         If GetCollection("JournalizedsNld") Is Nothing Then
            SetCollection("JournalizedsNld", New Journalizeds(Me, noLoadData))
         End If
         Return GetCollection("JournalizedsNld")
      End Get
   End Property

   ''' <summary>
   ''' Calls through ICashDeskManager go to the public properties. Interface callers and typed
   ''' callers therefore share one cached object per key.
   ''' </summary>
   Private ReadOnly Property ICashDeskManager_CashDevices As IDataTableObject Implements ICashDeskManager.CashDevices
      Get
         Return CashDevices
      End Get
   End Property
   ''' <summary>
   ''' Passes noLoadData on, so the same first-call caching rule applies through the interface.
   ''' </summary>
   Private ReadOnly Property ICashDeskManager_CashDevicesNld(noLoadData As Boolean) As IDataTableObject Implements ICashDeskManager.CashDevicesNld
      Get
         Return CashDevicesNld(noLoadData)
      End Get
   End Property

   Private ReadOnly Property ICashDeskManager_CashJournals As IDataTableObject Implements ICashDeskManager.CashJournals
      Get
         Return CashJournals
      End Get
   End Property
   Private ReadOnly Property ICashDeskManager_CashJournalsNld(noLoadData As Boolean) As IDataTableObject Implements ICashDeskManager.CashJournalsNld
      Get
         Return CashJournalsNld(noLoadData)
      End Get
   End Property

   Private ReadOnly Property ICashDeskManager_CashJournalDetails As IDataTableObject Implements ICashDeskManager.CashJournalDetails
      Get
         Return CashJournalDetails
      End Get
   End Property
   Private ReadOnly Property ICashDeskManager_CashJournalDetailsNld(noLoadData As Boolean) As IDataTableObject Implements ICashDeskManager.CashJournalDetailsNld
      Get
         Return CashJournalDetailsNld(noLoadData)
      End Get
   End Property

   Private ReadOnly Property ICashDeskManager_PreDefParts As IDataTableObject Implements ICashDeskManager.PreDefParts
      Get
         Return PreDefParts
      End Get
   End Property
   Private ReadOnly Property ICashDeskManager_PreDefPartsNld(noLoadData As Boolean) As IDataTableObject Implements ICashDeskManager.PreDefPartsNld
      Get
         Return PreDefPartsNld(noLoadData)
      End Get
   End Property

   Private ReadOnly Property ICashDeskManager_Journalizeds As IDataTableObject Implements ICashDeskManager.Journalizeds
      Get
         Return Journalizeds
      End Get
   End Property
   ''' <summary>
   ''' Like the other Nld members, this returns the public cached instance.
   ''' </summary>
   Private ReadOnly Property ICashDeskManager_JournalizedsNld(noLoadData As Boolean) As IDataTableObject Implements ICashDeskManager.JournalizedsNld
      Get
         Return JournalizedsNld(noLoadData)
      End Get
   End Property

   ''' <summary>
   ''' True when a journal entry with this receipt number is stored.
   ''' </summary>
   Public Function ExistsReceiptNr(receiptNr As Integer) As Boolean
      ' Builds a new CashJournals from the receipt number on every call instead of using the
      ' cached CashJournals property. The result is True when that object holds at least one
      ' entry, so a count of 0 gives False.
      Return New CashJournals(Me, receiptNr).Count > 0
   End Function

   Sub New(application As IApplication)
      ' The base manager receives the data set before _application is set. Code that runs during
      ' base construction therefore sees Application as Nothing.
      MyBase.New(GallanixDataSet.GetInstance)
      _application = application
   End Sub

End Class
