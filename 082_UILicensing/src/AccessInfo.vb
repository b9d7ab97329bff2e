' Represents one UI object's access settings as an observable list holding one ModuleAccess for
' each root system module of the licensing manager. The constructor stores the UI object, its
' parent window and that window's AccessInfoManager before it creates the modules, because each
' ModuleAccess reads them while loading its stored access type. Each module's change is passed on
' as this list's own AccessTypeChanged event and as a HasChanges property notification. The string
' indexer lets bindings reach a module by its number.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Public Class AccessInfo
	Inherits ObservableCollection(Of ModuleAccess)

#Region "Constructors"
	Public Sub New(UiObj As UIObject, apptype As AppType)
		_AppType = apptype
		_UIObject = UiObj
		_ParentWindow = UiObj.ParentWindow
		_AccessInfoManager = ParentWindow.AccessInfoManager
		_AppType = apptype

		For Each sysmod In AccessInfoManager.App.LicensingManager.RootSysModules
			Dim accessModule As New ModuleAccess(Me, sysmod)
			' accessModule is declared inside the loop body, so each handler refers to its own
			' module and not to the last one created.
			AddHandler accessModule.AccessTypeChanged, Sub()
														   RaiseEvent AccessTypeChanged(accessModule)
														   OnPropertyChanged(New PropertyChangedEventArgs("HasChanges"))
													   End Sub
			Add(accessModule)
		Next
	End Sub
#End Region

#Region "Declarations"
	Private _AccessInfoManager As AccessInfoManager
	Private _UIObject As UIObject
	Private _ParentWindow As LicWindow
	Private _AppType As AppType
#End Region

#Region "Properties"
	Public ReadOnly Property AccessInfoManager As AccessInfoManager
		Get
			Return _AccessInfoManager
		End Get
	End Property
	Public ReadOnly Property UIObject As UIObject
		Get
			Return _UIObject
		End Get
	End Property
	Public ReadOnly Property ParentWindow As LicWindow
		Get
			Return _ParentWindow
		End Get
	End Property
	Public ReadOnly Property AppType As AppType
		Get
			Return _AppType
		End Get
	End Property
	Public ReadOnly Property HasChanges As Boolean
		Get
			' True as soon as one module holds anything other than Show_Disable, the value
			' ModuleAccess gives to modules without a stored record; an empty list yields False.
			Return Enumerable.Where(Of ModuleAccess)(Me, Function(itm As ModuleAccess) As Boolean
															 Return itm.AccessType <> Api.AppSettings.AccessType.Show_Disable
														 End Function).FirstOrDefault IsNot Nothing
		End Get
	End Property
	Public ReadOnly Property DisplayName As String
		Get
			Return UIObject.DisplayName
		End Get
	End Property
	Public ReadOnly Property MenuName As String
		Get
			Return ParentWindow?.MenuName
		End Get
	End Property
	Public ReadOnly Property SortOrder As Integer
		Get
			Return UIObject.SortOrder
		End Get
	End Property
#End Region

#Region "Indexer"
	Default Public ReadOnly Property ModuleAccess(ByVal Modulenbr As String) As ModuleAccess
		Get
			' Modulenbr is parsed for each item, and a non-numeric key makes Integer.Parse throw,
			' which is caught below. Both a non-numeric key and an unknown number therefore return
			' Nothing. Example: "7" returns the module whose ModuleNbr is 7.
			Try
				Return (From itm
						In Me
						Where itm.SystemModule.ModuleNbr = Integer.Parse(Modulenbr)).FirstOrDefault
			Catch ex As Exception
				Return Nothing
			End Try
		End Get
	End Property
#End Region

#Region "Public Events"
	Public Event AccessTypeChanged(ByVal moduleAccess As ModuleAccess)
#End Region

End Class
