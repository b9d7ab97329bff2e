''' <summary>
''' Holds one UI object's access setting for one system module. On construction it looks up the
''' stored LicenseModuleAccess that matches the UI object's id, the module number and the
''' AccessInfo's app type. A match supplies the access type; otherwise Show_Disable is used. Setting
''' AccessType raises AccessTypeChanged on every assignment, even for an unchanged value, and
''' AccessInfo passes that event on. ModAccessID is a per-instance string used as the radio button
''' group name in the grid's cell template.
''' </summary>
Public Class ModuleAccess
#Region "Declarations"
	Private _accessType As Api.AppSettings.AccessType
	Private _modAccessID As String = $"g{Rnd()}"
#End Region

#Region "Constructor"
	Public Sub New(accessInfo As AccessInfo, systemModule As Api.AppSettings.SystemModule)
		_AccessInfo = accessInfo
		_UIObject = accessInfo.UIObject
		_SystemModule = systemModule
		_LicensingManager = accessInfo.AccessInfoManager.App.LicensingManager
		InitAccessType()
	End Sub
#End Region

#Region "Public Events"
	Public Event AccessTypeChanged()
#End Region

#Region "Private Properties"
	Private _AccessInfo As AccessInfo
	Private _UIObject As UIObject
	Private _SystemModule As Api.AppSettings.SystemModule
	Private _LicensingManager As Api.Licensing.LicensingManager

	Public ReadOnly Property AccessInfo As AccessInfo
		Get
			Return _AccessInfo
		End Get
	End Property
	Public ReadOnly Property UIObject As UIObject
		Get
			Return _UIObject
		End Get
	End Property
	Public ReadOnly Property SystemModule As Api.AppSettings.SystemModule
		Get
			Return _SystemModule
		End Get
	End Property
	Private ReadOnly Property LicensingManager As Api.Licensing.LicensingManager
		Get
			Return _LicensingManager
		End Get
	End Property
	Public Property AccessType As Api.AppSettings.AccessType
		Get
			Return _accessType
		End Get
		Set(value As Api.AppSettings.AccessType)
			_accessType = value
			RaiseEvent AccessTypeChanged()
		End Set
	End Property

	Public ReadOnly Property ModAccessID As String
		Get
			Return _modAccessID
		End Get
	End Property
#End Region

	Private Sub InitAccessType()
		If LicensingManager Is Nothing Then
			Throw New ArgumentNullException("LicenseManager is not initialized")
		End If

		Dim accessInDb = Enumerable.Where(Of Api.Licensing.LicenseModuleAccess)(LicensingManager.LicenseModuleAccesses, Function(itm As Api.Licensing.LicenseModuleAccess) As Boolean
																														 Return itm.UiIdentification = Me.UIObject.ObjId AndAlso itm.ModuleNbr = Me.SystemModule.ModuleNbr AndAlso itm.AppType = Me.AccessInfo.AppType
																													 End Function).FirstOrDefault

		If accessInDb IsNot Nothing Then
			' _accessType is set directly, so no AccessTypeChanged fires during construction.
			_accessType = accessInDb.Access
			' The stored record is brought in line with the current sort order, menu name and menu
			' sort order. Each differing field triggers its own Save, so up to three saves can
			' happen.
			If accessInDb.SortOrder <> AccessInfo.SortOrder Then
				accessInDb.SortOrder = AccessInfo.SortOrder
				accessInDb.Save(False)
			End If
			If accessInDb.MenuName <> AccessInfo.MenuName Then
				accessInDb.MenuName = AccessInfo.MenuName
				accessInDb.Save(False)
			End If

			If Not accessInDb.SortOrderMenu = AccessInfo.ParentWindow.SortOrderMenu Then
				accessInDb.SortOrderMenu = AccessInfo.ParentWindow.SortOrderMenu
				accessInDb.Save(False)
			End If
		Else
			_accessType = Api.AppSettings.AccessType.Show_Disable
		End If
	End Sub
End Class
