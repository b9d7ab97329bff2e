' Gives one entry point to the disposition tables, each exposed as a typed table object over the
' GallanixDataSet that the constructor hands to the base manager. Each table property creates its
' object on first read and stores it with SetCollection under a name, then returns that stored
' object on later reads, so callers share one instance per name. Each table also has an Nld form,
' stored under the name plus "Nld" and built with the noLoadData flag. The IDispositionManager
' members forward to these properties. CurrentUser, CompanyNr and FinYearNr live on the data set
' DS rather than on the manager.
Option Explicit On
Option Infer Off
Imports Ixtelix.Data
Imports Api.Common

''' <summary>
''' GetCollection, SetCollection and the data set DS used below come from the BaseManager this class
''' inherits.
''' </summary>
<System.ComponentModel.DisplayName("DispositionManager")>
<System.ComponentModel.Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class DispositionManager
  Inherits Ixtelix.Data.BaseManager(Of Gallanix.Dal.GallanixDataSet)
  Implements IDispositionManager

#Region "public properties"

  ''' <summary>
  ''' Returns the application given to the constructor. DispoOrderType.DocParam goes through it to
  ''' reach the InvoiceManager and checks it for Nothing first.
  ''' </summary>
  Public ReadOnly Property Application() As IApplication Implements IDispositionManager.Application
    Get
      Return _application
    End Get
  End Property

  ''' <summary>
  ''' The value is stored on the data set DS and the manager keeps no copy, so a read returns
  ''' whatever DS holds at that moment.
  ''' </summary>
  Public Property CurrentUser() As String Implements IDispositionManager.CurrentUser
    Get
      Return DS.CurrentUser
    End Get
    Set(Value As String)
      DS.CurrentUser = Value
    End Set
  End Property

  ''' <summary>
  ''' The company number is passed through to DS in the same way, with nothing kept on the manager.
  ''' </summary>
  Public Property CompanyNr() As Integer Implements IDispositionManager.CompanyNr
    Get
      Return DS.CompanyNr
    End Get
    Set(Value As Integer)
      DS.CompanyNr = Value
    End Set
  End Property

  ''' <summary>
  ''' The financial year number is likewise read from and written to DS only.
  ''' </summary>
  Public Property FinYearNr() As Integer Implements IDispositionManager.FinYearNr
    Get
      Return DS.FinYearNr
    End Get
    Set(Value As Integer)
      DS.FinYearNr = Value
    End Set
  End Property

  ''' <summary>
  ''' The lookup key is NameOf(DispoDocs), which is "DispoDocs". The first read creates a DispoDocs
  ''' for this manager and stores it, later reads return that instance, and GetCollection's result
  ''' is converted to DispoDocs on return.
  ''' </summary>
  Public ReadOnly Property DispoDocs() As DispoDocs
    Get
      If GetCollection(NameOf(DispoDocs)) Is Nothing Then SetCollection(NameOf(DispoDocs), New DispoDocs(Me))
      Return GetCollection(NameOf(DispoDocs))
    End Get
  End Property

  ''' <summary>
  ''' This is the default property, so manager(True) reads it. It uses the fixed key "DispoDocsNld"
  ''' regardless of the flag: manager(True) followed by manager(False) returns the table built with
  ''' True both times, and that table is separate from the one under "DispoDocs".
  ''' </summary>
  Default Public ReadOnly Property DispoDocsNld(noLoadData As Boolean) As DispoDocs
    Get
      If GetCollection(NameOf(DispoDocs) & "Nld") Is Nothing Then SetCollection(NameOf(DispoDocs) & "Nld", New DispoDocs(Me, noLoadData))
      Return GetCollection(NameOf(DispoDocs) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' Document details; the interface member IDispositionManager.DispoDocDetails returns this same
  ''' stored instance.
  ''' </summary>
  Public ReadOnly Property DispoDocDetails() As DispoDocDetails
    Get
      If GetCollection(NameOf(DispoDocDetails)) Is Nothing Then SetCollection(NameOf(DispoDocDetails), New DispoDocDetails(Me))
      Return GetCollection(NameOf(DispoDocDetails))
    End Get
  End Property

  ''' <summary>
  ''' As with every Nld property, only the flag from the first read takes effect, because the key
  ''' "DispoDocDetailsNld" does not depend on it.
  ''' </summary>
  Public ReadOnly Property DispoDocDetailsNld(noLoadData As Boolean) As DispoDocDetails
    Get
      If GetCollection(NameOf(DispoDocDetails) & "Nld") Is Nothing Then SetCollection(NameOf(DispoDocDetails) & "Nld", New DispoDocDetails(Me, noLoadData))
      Return GetCollection(NameOf(DispoDocDetails) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' All order types of the manager; DispoOrderTypes.ItemByPk searches this table by Key.
  ''' </summary>
  Public ReadOnly Property DispoOrderTypes() As DispoOrderTypes
    Get
      If GetCollection(NameOf(DispoOrderTypes)) Is Nothing Then SetCollection(NameOf(DispoOrderTypes), New DispoOrderTypes(Me))
      Return GetCollection(NameOf(DispoOrderTypes))
    End Get
  End Property

  ''' <summary>
  ''' Created through the DispoOrderTypes constructor that takes noLoadData, under the key
  ''' "DispoOrderTypesNld".
  ''' </summary>
  Public ReadOnly Property DispoOrderTypesNld(noLoadData As Boolean) As DispoOrderTypes
    Get
      If GetCollection(NameOf(DispoOrderTypes) & "Nld") Is Nothing Then SetCollection(NameOf(DispoOrderTypes) & "Nld", New DispoOrderTypes(Me, noLoadData))
      Return GetCollection(NameOf(DispoOrderTypes) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' Priorities table, created with the single-argument constructor on first read.
  ''' </summary>
  Public ReadOnly Property DispoPrios() As DispoPrios
    Get
      If GetCollection(NameOf(DispoPrios)) Is Nothing Then SetCollection(NameOf(DispoPrios), New DispoPrios(Me))
      Return GetCollection(NameOf(DispoPrios))
    End Get
  End Property

  Public ReadOnly Property DispoPriosNld(noLoadData As Boolean) As DispoPrios
    Get
      If GetCollection(NameOf(DispoPrios) & "Nld") Is Nothing Then SetCollection(NameOf(DispoPrios) & "Nld", New DispoPrios(Me, noLoadData))
      Return GetCollection(NameOf(DispoPrios) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' Manager-wide shorts table; each DispoOrderType builds its own DispoShorts with itself as
  ''' parent, and that object is not this instance.
  ''' </summary>
  Public ReadOnly Property DispoShorts() As DispoShorts
    Get
      If GetCollection(NameOf(DispoShorts)) Is Nothing Then SetCollection(NameOf(DispoShorts), New DispoShorts(Me))
      Return GetCollection(NameOf(DispoShorts))
    End Get
  End Property

  Public ReadOnly Property DispoShortsNld(noLoadData As Boolean) As DispoShorts
    Get
      If GetCollection(NameOf(DispoShorts) & "Nld") Is Nothing Then SetCollection(NameOf(DispoShorts) & "Nld", New DispoShorts(Me, noLoadData))
      Return GetCollection(NameOf(DispoShorts) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' The shorts' details, objects, parts and relations follow the same create-once pattern, each
  ''' stored under its own type name as key.
  ''' </summary>
  Public ReadOnly Property DispoShortDetails() As DispoShortDetails
    Get
      If GetCollection(NameOf(DispoShortDetails)) Is Nothing Then SetCollection(NameOf(DispoShortDetails), New DispoShortDetails(Me))
      Return GetCollection(NameOf(DispoShortDetails))
    End Get
  End Property

  Public ReadOnly Property DispoShortDetailsNld(noLoadData As Boolean) As DispoShortDetails
    Get
      If GetCollection(NameOf(DispoShortDetails) & "Nld") Is Nothing Then SetCollection(NameOf(DispoShortDetails) & "Nld", New DispoShortDetails(Me, noLoadData))
      Return GetCollection(NameOf(DispoShortDetails) & "Nld")
    End Get
  End Property

  Public ReadOnly Property DispoShortObjects() As DispoShortObjects
    Get
      If GetCollection(NameOf(DispoShortObjects)) Is Nothing Then SetCollection(NameOf(DispoShortObjects), New DispoShortObjects(Me))
      Return GetCollection(NameOf(DispoShortObjects))
    End Get
  End Property

  Public ReadOnly Property DispoShortObjectsNld(noLoadData As Boolean) As DispoShortObjects
    Get
      If GetCollection(NameOf(DispoShortObjects) & "Nld") Is Nothing Then SetCollection(NameOf(DispoShortObjects) & "Nld", New DispoShortObjects(Me, noLoadData))
      Return GetCollection(NameOf(DispoShortObjects) & "Nld")
    End Get
  End Property

  Public ReadOnly Property DispoShortParts() As DispoShortParts
    Get
      If GetCollection(NameOf(DispoShortParts)) Is Nothing Then SetCollection(NameOf(DispoShortParts), New DispoShortParts(Me))
      Return GetCollection(NameOf(DispoShortParts))
    End Get
  End Property

  Public ReadOnly Property DispoShortPartsNld(noLoadData As Boolean) As DispoShortParts
    Get
      If GetCollection(NameOf(DispoShortParts) & "Nld") Is Nothing Then SetCollection(NameOf(DispoShortParts) & "Nld", New DispoShortParts(Me, noLoadData))
      Return GetCollection(NameOf(DispoShortParts) & "Nld")
    End Get
  End Property

  Public ReadOnly Property DispoShortRelations() As DispoShortRelations
    Get
      If GetCollection(NameOf(DispoShortRelations)) Is Nothing Then SetCollection(NameOf(DispoShortRelations), New DispoShortRelations(Me))
      Return GetCollection(NameOf(DispoShortRelations))
    End Get
  End Property

  Public ReadOnly Property DispoShortRelationsNld(noLoadData As Boolean) As DispoShortRelations
    Get
      If GetCollection(NameOf(DispoShortRelations) & "Nld") Is Nothing Then SetCollection(NameOf(DispoShortRelations) & "Nld", New DispoShortRelations(Me, noLoadData))
      Return GetCollection(NameOf(DispoShortRelations) & "Nld")
    End Get
  End Property

  Public ReadOnly Property Todos() As Todos
    Get
      If GetCollection(NameOf(Todos)) Is Nothing Then SetCollection(NameOf(Todos), New Todos(Me))
      Return GetCollection(NameOf(Todos))
    End Get
  End Property

  Public ReadOnly Property TodosNld(noLoadData As Boolean) As Todos
    Get
      If GetCollection(NameOf(Todos) & "Nld") Is Nothing Then SetCollection(NameOf(Todos) & "Nld", New Todos(Me, noLoadData))
      Return GetCollection(NameOf(Todos) & "Nld")
    End Get
  End Property

  Public ReadOnly Property TodoTypes() As TodoTypes
    Get
      If GetCollection(NameOf(TodoTypes)) Is Nothing Then SetCollection(NameOf(TodoTypes), New TodoTypes(Me))
      Return GetCollection(NameOf(TodoTypes))
    End Get
  End Property

  Public ReadOnly Property TodoTypesNld(noLoadData As Boolean) As TodoTypes
    Get
      If GetCollection(NameOf(TodoTypes) & "Nld") Is Nothing Then SetCollection(NameOf(TodoTypes) & "Nld", New TodoTypes(Me, noLoadData))
      Return GetCollection(NameOf(TodoTypes) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' Dashboard parameters, stored under "DashboardParams", with the Nld form under
  ''' "DashboardParamsNld".
  ''' </summary>
  Public ReadOnly Property DashboardParams() As DashboardParams
    Get
      If GetCollection(NameOf(DashboardParams)) Is Nothing Then SetCollection(NameOf(DashboardParams), New DashboardParams(Me))
      Return GetCollection(NameOf(DashboardParams))
    End Get
  End Property

  Public ReadOnly Property DashboardParamsNld(noLoadData As Boolean) As DashboardParams
    Get
      If GetCollection(NameOf(DashboardParams) & "Nld") Is Nothing Then SetCollection(NameOf(DashboardParams) & "Nld", New DashboardParams(Me, noLoadData))
      Return GetCollection(NameOf(DashboardParams) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' Groups and their definitions are two independent stored tables, and reading one does not
  ''' create the other.
  ''' </summary>
  Public ReadOnly Property DispoGroups() As DispoGroups
    Get
      If GetCollection(NameOf(DispoGroups)) Is Nothing Then SetCollection(NameOf(DispoGroups), New DispoGroups(Me))
      Return GetCollection(NameOf(DispoGroups))
    End Get
  End Property

  Public ReadOnly Property DispoGroupsNld(noLoadData As Boolean) As DispoGroups
    Get
      If GetCollection(NameOf(DispoGroups) & "Nld") Is Nothing Then SetCollection(NameOf(DispoGroups) & "Nld", New DispoGroups(Me, noLoadData))
      Return GetCollection(NameOf(DispoGroups) & "Nld")
    End Get
  End Property

  Public ReadOnly Property DispoGroupsDefs() As DispoGroupsDefs
    Get
      If GetCollection(NameOf(DispoGroupsDefs)) Is Nothing Then SetCollection(NameOf(DispoGroupsDefs), New DispoGroupsDefs(Me))
      Return GetCollection(NameOf(DispoGroupsDefs))
    End Get
  End Property

  Public ReadOnly Property DispoGroupsDefsNld(noLoadData As Boolean) As DispoGroupsDefs
    Get
      If GetCollection(NameOf(DispoGroupsDefs) & "Nld") Is Nothing Then SetCollection(NameOf(DispoGroupsDefs) & "Nld", New DispoGroupsDefs(Me, noLoadData))
      Return GetCollection(NameOf(DispoGroupsDefs) & "Nld")
    End Get
  End Property

  ''' <summary>
  ''' Manager-wide order type definitions. DispoOrderType.UserDispoOrderTypeDef works on a per-row
  ''' DispoOrderTypesDefs built with the row as parent, not on this table.
  ''' </summary>
  Public ReadOnly Property DispoOrderTypesDefs() As DispoOrderTypesDefs
    Get
      If GetCollection(NameOf(DispoOrderTypesDefs)) Is Nothing Then SetCollection(NameOf(DispoOrderTypesDefs), New DispoOrderTypesDefs(Me))
      Return GetCollection(NameOf(DispoOrderTypesDefs))
    End Get
  End Property

  Public ReadOnly Property DispoOrderTypesDefsNld(noLoadData As Boolean) As DispoOrderTypesDefs
    Get
      If GetCollection(NameOf(DispoOrderTypesDefs) & "Nld") Is Nothing Then SetCollection(NameOf(DispoOrderTypesDefs) & "Nld", New DispoOrderTypesDefs(Me, noLoadData))
      Return GetCollection(NameOf(DispoOrderTypesDefs) & "Nld")
    End Get
  End Property

#End Region

  ''' <summary>
  ''' MyBase.New must come first in a VB constructor. It is given the GallanixDataSet instance.
  ''' _application is assigned only after the base
  ''' constructor returns, so any read of Application during base construction sees Nothing.
  ''' </summary>
  Public Sub New(application As IApplication)
    ' The data set returned by GetInstance becomes DS, which CurrentUser, CompanyNr and FinYearNr
    ' read and write.
    MyBase.New(Gallanix.Dal.GallanixDataSet.GetInstance)
    _application = application
  End Sub

#Region "explicit interface implementations"
  ''' <summary>
  ''' Interface members return the typed tables as IDataTableObject and forward to the public
  ''' properties, so interface callers and direct callers get the same stored instance.
  ''' </summary>
  Private ReadOnly Property IDispositionManager_DispoDocs() As IDataTableObject Implements IDispositionManager.DispoDocs
    Get
      Return DispoDocs
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoDocDetails() As IDataTableObject Implements IDispositionManager.DispoDocDetails
    Get
      Return DispoDocDetails
    End Get
  End Property
  ''' <summary>
  ''' Overloads that take noLoadData forward to the matching Nld property and so share its
  ''' first-flag-wins behaviour.
  ''' </summary>
  Private ReadOnly Property IDispositionManager_DispoDocDetails(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoDocDetails
    Get
      Return DispoDocDetailsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoOrderTypes() As IDataTableObject Implements IDispositionManager.DispoOrderTypes
    Get
      Return DispoOrderTypes
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoOrderTypes(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoOrderTypes
    Get
      Return DispoOrderTypesNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoPrios() As IDataTableObject Implements IDispositionManager.DispoPrios
    Get
      Return DispoPrios
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoPrios(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoPrios
    Get
      Return DispoPriosNld(noLoadData)
    End Get
  End Property
  ''' <summary>
  ''' The shorts table reached through the interface is the same object as DispoShorts, so loading
  ''' or changing it through either route affects both.
  ''' </summary>
  Private ReadOnly Property IDispositionManager_DispoShorts() As IDataTableObject Implements IDispositionManager.DispoShorts
    Get
      Return DispoShorts
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShorts(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoShorts
    Get
      Return DispoShortsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortDetails() As IDataTableObject Implements IDispositionManager.DispoShortDetails
    Get
      Return DispoShortDetails
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortDetails(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoShortDetails
    Get
      Return DispoShortDetailsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortObjects() As IDataTableObject Implements IDispositionManager.DispoShortObjects
    Get
      Return DispoShortObjects
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortObjects(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoShortObjects
    Get
      Return DispoShortObjectsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortParts() As IDataTableObject Implements IDispositionManager.DispoShortParts
    Get
      Return DispoShortParts
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortParts(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoShortParts
    Get
      Return DispoShortPartsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortRelations() As IDataTableObject Implements IDispositionManager.DispoShortRelations
    Get
      Return DispoShortRelations
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoShortRelations(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoShortRelations
    Get
      Return DispoShortRelationsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_Todos() As IDataTableObject Implements IDispositionManager.Todos
    Get
      Return Todos
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_Todos(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.Todos
    Get
      Return TodosNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_TodoTypes() As IDataTableObject Implements IDispositionManager.TodoTypes
    Get
      Return TodoTypes
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_TodoTypes(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.TodoTypes
    Get
      Return TodoTypesNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DashboardParams() As IDataTableObject Implements IDispositionManager.DashboardParams
    Get
      Return DashboardParams
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DashboardParams(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DashboardParams
    Get
      Return DashboardParamsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoGroups() As IDataTableObject Implements IDispositionManager.DispoGroups
    Get
      Return DispoGroups
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoGroups(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoGroups
    Get
      Return DispoGroupsNld(noLoadData)
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoGroupsDefs() As IDataTableObject Implements IDispositionManager.DispoGroupsDefs
    Get
      Return DispoGroupsDefs
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoGroupsDefs(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoGroupsDefs
    Get
      Return DispoGroupsDefsNld(noLoadData)
    End Get
  End Property
  ''' <summary>
  ''' Order type definitions, plain and Nld, forward like the others and return the same objects as
  ''' DispoOrderTypesDefs and DispoOrderTypesDefsNld.
  ''' </summary>
  Private ReadOnly Property IDispositionManager_DispoOrderTypesDefs() As IDataTableObject Implements IDispositionManager.DispoOrderTypesDefs
    Get
      Return DispoOrderTypesDefs
    End Get
  End Property
  Private ReadOnly Property IDispositionManager_DispoOrderTypesDefs(noLoadData As Boolean) As IDataTableObject Implements IDispositionManager.DispoOrderTypesDefs
    Get
      Return DispoOrderTypesDefsNld(noLoadData)
    End Get
  End Property
#End Region

#Region "private variables"
  ''' <summary>
  ''' Set only in the constructor and never replaced, so it stays Nothing if the caller passes
  ''' Nothing; DispoOrderType.DocParam returns Nothing in that case.
  ''' </summary>
  Private _application As IApplication

#End Region
End Class
