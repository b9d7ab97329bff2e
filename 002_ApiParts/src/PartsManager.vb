Imports System.ComponentModel
Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' The manager hands out each table collection lazily. Every collection property creates its
''' object on first access and caches it by name, so repeated reads return the same instance
''' until that name is removed.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
<DisplayName("PartsManager")>
Public Class PartsManager
	Inherits BaseManager(Of GallanixDataSet)
	Implements IPartsManager

	''' <summary>
	''' Applikationsobjekt per Referenz
	''' </summary>
	''' <returns></returns>
	Public ReadOnly Property Application As IApplication Implements IPartsManager.Application

	''' <summary>
	''' Konstruktor
	''' </summary>
	''' <param name="application">Applikationsobjekt</param>
	Public Sub New(application As IApplication)
		' The data set comes from the factory GallanixDataSet.GetInstance, which is handed to
		' the base class. Application is set only after the base constructor has run, so it is
		' still Nothing while that constructor runs.
		MyBase.New(GallanixDataSet.GetInstance)
		Me.Application = application
	End Sub

	''' <summary>
	''' Kürzel des aktuellen Benzers
	''' </summary>
	''' <value></value>
	Public Property CurrentUser As String Implements IPartsManager.CurrentUser
		Get
			' The value is held on DS and not on the manager. Setting it here changes it for
			' everything that reads the same DS.
			Return MyBase.DS.CurrentUser
		End Get
		Set(Value As String)
			MyBase.DS.CurrentUser = Value
		End Set
	End Property

	''' <summary>
	''' Wert der aktuellen Firmennummer
	''' </summary>
	''' <returns>Nummer der Firma</returns>
	Public Property CompanyNr As Integer Implements IPartsManager.CompanyNr
		Get
			' Read from and written to DS on every access; the manager keeps no copy of its
			' own.
			Return MyBase.DS.CompanyNr
		End Get
		Set(Value As Integer)
			MyBase.DS.CompanyNr = Value
		End Set
	End Property

	''' <summary>
	''' Liefert aktuell eingestellte bearbeitbare Wirtschaftsjahr
	''' </summary>
	''' <value></value>
	Public Property FinYearNr As Integer Implements IPartsManager.FinYearNr
		Get
			' Same pass-through to DS as CurrentUser and CompanyNr.
			Return MyBase.DS.FinYearNr
		End Get
		Set(Value As Integer)
			MyBase.DS.FinYearNr = Value
		End Set
	End Property
#Region "Collection Properties"
	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle VeVaCodes
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property VeVaCodes() As VeVaCodes
		Get
			' The first read builds the collection and stores it under "VeVaCodes". Every
			' later read returns that same object until it is removed from the store.
			If MyBase.GetCollection(Of VeVaCodes)("VeVaCodes") Is Nothing Then
				MyBase.SetCollection(Of VeVaCodes)("VeVaCodes", New VeVaCodes(Me))
			End If
			Return MyBase.GetCollection(Of VeVaCodes)("VeVaCodes")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse VeVaCodes ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="VeVaCodes">VeVa-Codes (VeVaCodes)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Default Public ReadOnly Property VeVaCodesNld(noLoadData As Boolean) As VeVaCodes
		Get
			' This is cached under a different name from VeVaCodes, so the partial collection
			' and the full one never share an instance. The noLoadData argument is used only
			' on the first call; later calls return the cached object whatever value is
			' passed. Because this is the Default property, manager(True) reaches it.
			If MyBase.GetCollection(Of VeVaCodes)("VeVaCodesNld") Is Nothing Then
				MyBase.SetCollection(Of VeVaCodes)("VeVaCodesNld", New VeVaCodes(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of VeVaCodes)("VeVaCodesNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle PartGroups
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property PartGroups() As PartGroups
		Get
			' Same lazy pattern: one PartGroups instance per manager, shared by every caller.
			If MyBase.GetCollection(Of PartGroups)("PartGroups") Is Nothing Then
				MyBase.SetCollection(Of PartGroups)("PartGroups", New PartGroups(Me))
			End If
			Return MyBase.GetCollection(Of PartGroups)("PartGroups")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse PartGroups ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="PartGroups">Artikelgruppen (PartGroups)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property PartGroupsNld(noLoadData As Boolean) As PartGroups
		Get
			' As with VeVaCodesNld, only the first noLoadData value counts, and the argument
			' is ignored after that.
			If MyBase.GetCollection(Of PartGroups)("PartGroupsNld") Is Nothing Then
				MyBase.SetCollection(Of PartGroups)("PartGroupsNld", New PartGroups(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of PartGroups)("PartGroupsNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle PartPlaces
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property PartPlaces() As PartPlaces
		Get
			If MyBase.GetCollection(Of PartPlaces)("PartPlaces") Is Nothing Then
				MyBase.SetCollection(Of PartPlaces)("PartPlaces", New PartPlaces(Me))
			End If
			Return MyBase.GetCollection(Of PartPlaces)("PartPlaces")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse PartPlaces ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="PartPlaces">Lagerplätze (PartPlaces)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property PartPlacesNld(noLoadData As Boolean) As PartPlaces
		Get
			If MyBase.GetCollection(Of PartPlaces)("PartPlacesNld") Is Nothing Then
				MyBase.SetCollection(Of PartPlaces)("PartPlacesNld", New PartPlaces(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of PartPlaces)("PartPlacesNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle Parts
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property Parts() As Parts
		Get
			' This instance is also the source that CashRgstValidParts and
			' WeighingDevValidParts filter from.
			If MyBase.GetCollection(Of Parts)("Parts") Is Nothing Then
				MyBase.SetCollection(Of Parts)("Parts", New Parts(Me))
			End If
			Return MyBase.GetCollection(Of Parts)("Parts")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse Parts ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="Parts">Artikelstamm (Parts)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property PartsNld(noLoadData As Boolean) As Parts
		Get
			' This is separate from Parts; the filtered lists below are drawn from Parts, not
			' from this collection.
			If MyBase.GetCollection(Of Parts)("PartsNld") Is Nothing Then
				MyBase.SetCollection(Of Parts)("PartsNld", New Parts(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of Parts)("PartsNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle OrderTypes
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property OrderTypes() As OrderTypes
		Get
			If MyBase.GetCollection(Of OrderTypes)("OrderTypes") Is Nothing Then
				MyBase.SetCollection(Of OrderTypes)("OrderTypes", New OrderTypes(Me))
			End If
			Return MyBase.GetCollection(Of OrderTypes)("OrderTypes")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse OrderTypes ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="OrderTypes">Auftragsarten (OrderTypes)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property OrderTypesNld(noLoadData As Boolean) As OrderTypes
		Get
			If MyBase.GetCollection(Of OrderTypes)("OrderTypesNld") Is Nothing Then
				MyBase.SetCollection(Of OrderTypes)("OrderTypesNld", New OrderTypes(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of OrderTypes)("OrderTypesNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle ObjectItems
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectItems() As ObjectItems
		Get
			If MyBase.GetCollection(Of ObjectItems)("ObjectItems") Is Nothing Then
				MyBase.SetCollection(Of ObjectItems)("ObjectItems", New ObjectItems(Me))
			End If
			Return MyBase.GetCollection(Of ObjectItems)("ObjectItems")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse ObjectItems ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="ObjectItems">Objektkomponenten (ObjectItems)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectItemsNld(noLoadData As Boolean) As ObjectItems
		Get
			If MyBase.GetCollection(Of ObjectItems)("ObjectItemsNld") Is Nothing Then
				MyBase.SetCollection(Of ObjectItems)("ObjectItemsNld", New ObjectItems(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of ObjectItems)("ObjectItemsNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle ObjectItemTypes
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectItemTypes() As ObjectitemTypes
		Get
			If MyBase.GetCollection(Of ObjectitemTypes)("ObjectItemTypes") Is Nothing Then
				MyBase.SetCollection(Of ObjectitemTypes)("ObjectItemTypes", New ObjectitemTypes(Me))
			End If
			Return MyBase.GetCollection(Of ObjectitemTypes)("ObjectItemTypes")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse ObjectItemTypes ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="ObjectitemTypes">Objektkomponenten-Typen (ObjectitemTypes)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectItemTypesNld(noLoadData As Boolean) As ObjectitemTypes
		Get
			If MyBase.GetCollection(Of ObjectitemTypes)("ObjectItemTypesNld") Is Nothing Then
				MyBase.SetCollection(Of ObjectitemTypes)("ObjectItemTypesNld", New ObjectitemTypes(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of ObjectitemTypes)("ObjectItemTypesNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle ObjectTypes
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectTypes() As ObjectTypes
		Get
			If MyBase.GetCollection(Of ObjectTypes)("ObjectTypes") Is Nothing Then
				MyBase.SetCollection(Of ObjectTypes)("ObjectTypes", New ObjectTypes(Me))
			End If
			Return MyBase.GetCollection(Of ObjectTypes)("ObjectTypes")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse ObjectTypes ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="ObjectTypes">Objekttypen (ObjectTypes)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectTypesNld(noLoadData As Boolean) As ObjectTypes
		Get
			If MyBase.GetCollection(Of ObjectTypes)("ObjectTypesNld") Is Nothing Then
				MyBase.SetCollection(Of ObjectTypes)("ObjectTypesNld", New ObjectTypes(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of ObjectTypes)("ObjectTypesNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle ObjectIdentifiers
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectIdentifiers() As ObjectIdentifiers
		Get
			If MyBase.GetCollection(Of ObjectIdentifiers)("ObjectIdentifiers") Is Nothing Then
				MyBase.SetCollection(Of ObjectIdentifiers)("ObjectIdentifiers", New ObjectIdentifiers(Me))
			End If
			Return MyBase.GetCollection(Of ObjectIdentifiers)("ObjectIdentifiers")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse ObjectIdentifiers ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="ObjectIdentifiers">Objektbeziehungen (ObjectIdentifiers)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectIdentifiersNld(noLoadData As Boolean) As ObjectIdentifiers
		Get
			If MyBase.GetCollection(Of ObjectIdentifiers)("ObjectIdentifiersNld") Is Nothing Then
				MyBase.SetCollection(Of ObjectIdentifiers)("ObjectIdentifiersNld", New ObjectIdentifiers(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of ObjectIdentifiers)("ObjectIdentifiersNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle ObjectItemsToParts
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectItemsToParts() As ObjectItemsToParts
		Get
			If MyBase.GetCollection(Of ObjectItemsToParts)("ObjectItemsToParts") Is Nothing Then
				MyBase.SetCollection(Of ObjectItemsToParts)("ObjectItemsToParts", New ObjectItemsToParts(Me))
			End If
			Return MyBase.GetCollection(Of ObjectItemsToParts)("ObjectItemsToParts")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse ObjectItemsToParts ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="ObjectItemsToParts">Zuordnung Objektkomponenten zu Artikel (ObjectItemsToParts)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectItemsToPartsNld(noLoadData As Boolean) As ObjectItemsToParts
		Get
			If MyBase.GetCollection(Of ObjectItemsToParts)("ObjectItemsToPartsNld") Is Nothing Then
				MyBase.SetCollection(Of ObjectItemsToParts)("ObjectItemsToPartsNld", New ObjectItemsToParts(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of ObjectItemsToParts)("ObjectItemsToPartsNld")
		End Get
	End Property

	''' <summary>
	''' Collection-Eigenschaft nach eingebetteter Tabelle ObjectUses
	''' </summary>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectUses() As ObjectUses
		Get
			If MyBase.GetCollection(Of ObjectUses)("ObjectUses") Is Nothing Then
				MyBase.SetCollection(Of ObjectUses)("ObjectUses", New ObjectUses(Me))
			End If
			Return MyBase.GetCollection(Of ObjectUses)("ObjectUses")
		End Get
	End Property

	''' <summary>
	''' Properties zur selektiven Abfrage nach Objekt der Entitätsklasse ObjectUses ohne dass alle Items geladen werden
	''' </summary>
	''' <param name="noLoadData">Parameter muss den Wert TRUE besitzen</param>
	''' <returns>Objekt der Entitätsklasse <see cref="ObjectUses">Objektnutzungen (ObjectUses)</see> beinhaltend nur die abgefragten Items</returns>
	''' <remarks></remarks>
	Public ReadOnly Property ObjectUsesNld(noLoadData As Boolean) As ObjectUses
		Get
			If MyBase.GetCollection(Of ObjectUses)("ObjectUsesNld") Is Nothing Then
				MyBase.SetCollection(Of ObjectUses)("ObjectUsesNld", New ObjectUses(Me, noLoadData))
			End If
			Return MyBase.GetCollection(Of ObjectUses)("ObjectUsesNld")
		End Get
	End Property
#End Region

#Region "Interface Properties"
	''' <summary>
	''' The interface members return the same cached objects as the public properties, so access
	''' through IPartsManager and direct access share state.
	''' </summary>
	Private ReadOnly Property IPartsManager_VeVaCodes As IDataTableObject Implements IPartsManager.VeVaCodes
		Get
			Return Me.VeVaCodes
		End Get
	End Property

	Private ReadOnly Property IPartsManager_VeVaCodesNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.VeVaCodesNld
		Get
			Return Me.VeVaCodesNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_PartGroups As IDataTableObject Implements IPartsManager.PartGroups
		Get
			Return Me.PartGroups
		End Get
	End Property

	''' <summary>
	''' The argument is handed straight on, so the first-call rule of PartGroupsNld applies
	''' through the interface too.
	''' </summary>
	Private ReadOnly Property IPartsManager_PartGroupsNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.PartGroupsNld
		Get
			Return Me.PartGroupsNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_PartPlaces As IDataTableObject Implements IPartsManager.PartPlaces
		Get
			Return Me.PartPlaces
		End Get
	End Property

	Private ReadOnly Property IPartsManager_PartPlacesNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.PartPlacesNld
		Get
			Return Me.PartPlacesNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_Parts As IDataTableObject Implements IPartsManager.Parts
		Get
			Return Me.Parts
		End Get
	End Property

	Private ReadOnly Property IPartsManager_PartsNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.PartsNld
		Get
			Return Me.PartsNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_OrderTypes As IDataTableObject Implements IPartsManager.OrderTypes
		Get
			Return Me.OrderTypes
		End Get
	End Property

	Private ReadOnly Property IPartsManager_OrderTypesNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.OrderTypesNld
		Get
			Return Me.OrderTypesNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectItems As IDataTableObject Implements IPartsManager.ObjectItems
		Get
			Return Me.ObjectItems
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectItemsNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.ObjectItemsNld
		Get
			Return Me.ObjectItemsNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectItemTypes As IDataTableObject Implements IPartsManager.ObjectItemTypes
		Get
			Return Me.ObjectItemTypes
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectItemTypesNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.ObjectItemTypesNld
		Get
			Return Me.ObjectItemTypesNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectTypes As IDataTableObject Implements IPartsManager.ObjectTypes
		Get
			Return Me.ObjectTypes
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectTypesNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.ObjectTypesNld
		Get
			Return Me.ObjectTypesNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectIdentifiers As IDataTableObject Implements IPartsManager.ObjectIdentifiers
		Get
			Return Me.ObjectIdentifiers
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectIdentifiersNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.ObjectIdentifiersNld
		Get
			Return Me.ObjectIdentifiersNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectItemsToParts As IDataTableObject Implements IPartsManager.ObjectItemsToParts
		Get
			Return Me.ObjectItemsToParts
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectItemsToPartsNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.ObjectItemsToPartsNld
		Get
			Return Me.ObjectItemsToPartsNld(noLoadData)
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectUses As IDataTableObject Implements IPartsManager.ObjectUses
		Get
			Return Me.ObjectUses
		End Get
	End Property

	Private ReadOnly Property IPartsManager_ObjectUsesNld(noLoadData As Boolean) As IDataTableObject Implements IPartsManager.ObjectUsesNld
		Get
			Return Me.ObjectUsesNld(noLoadData)
		End Get
	End Property
#End Region

#Region "Data"

#Region "Virtual Properties"
	''' <summary>
	''' Collection aus Parts, welche für das Kassenregister zugelassen wurden
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public ReadOnly Property CashRgstValidParts() As Parts
		Get
			' The list is built from the items in Parts whose CashRegisterValid is True and is
			' then cached under its own name. It stays cached until ResetCashRgstValidParts
			' removes it; only after that does the next read apply the filter again to the
			' current Parts.
			If MyBase.GetCollection(Of Parts)("CashRgstValidParts") Is Nothing Then
				MyBase.SetCollection(Of Parts)("CashRgstValidParts", New Parts(Me, Me.Parts.Where(Function(itm) itm.CashRegisterValid)))
			End If
			Return MyBase.GetCollection(Of Parts)("CashRgstValidParts")
		End Get
	End Property

	''' <summary>
	''' Collection aus Parts, welche für die Waage zugelassen wurden
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public ReadOnly Property WeighingDevValidParts() As Parts
		Get
			' Same pattern as CashRgstValidParts, filtered on WeighingDeiveValid and cleared
			' by ResetWeighingDevValidParts.
			If MyBase.GetCollection(Of Parts)("WeighingDevValidParts") Is Nothing Then
				MyBase.SetCollection(Of Parts)("WeighingDevValidParts", New Parts(Me, Me.Parts.Where(Function(itm) itm.WeighingDeiveValid)))
			End If
			Return MyBase.GetCollection(Of Parts)("WeighingDevValidParts")
		End Get
	End Property

	''' <summary>
	''' Collection aus ObjectItems, welche als Einzelkomponenten erkannt wurden
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	Public ReadOnly Property SingleObjectItems() As ObjectItems
		Get
			If MyBase.GetCollection(Of ObjectItems)("SingleObjectItems") Is Nothing Then
				' Same pattern over ObjectItems, filtered on SingleObject and cleared by
				' ResetSingleObjectItems.
				MyBase.SetCollection(Of ObjectItems)("SingleObjectItems", New ObjectItems(Me, Me.ObjectItems.Where(Function(itm) itm.SingleObject)))
			End If
			Return MyBase.GetCollection(Of ObjectItems)("SingleObjectItems")
		End Get
	End Property

	Friend Sub ResetCashRgstValidParts()
		' Removes only the cached filtered list, not Parts itself. The next read of
		' CashRgstValidParts builds a new one. The method is Friend, so only code in this
		' assembly can force the rebuild.
		MyBase.RemoveCollection("CashRgstValidParts", True)
	End Sub

	Friend Sub ResetWeighingDevValidParts()
		' Same as ResetCashRgstValidParts, for the list of weighing-device parts.
		MyBase.RemoveCollection("WeighingDevValidParts", True)
	End Sub

	Friend Sub ResetSingleObjectItems()
		' Same as ResetCashRgstValidParts, for the single-object items.
		MyBase.RemoveCollection("SingleObjectItems", True)
	End Sub


#End Region

#End Region

End Class
