' Holds the application object and the LicWindows built for it; App is assigned before
' LicWindowHelper.CreateLicWindows receives this manager, and AccessInfo later reaches the
' licensing manager through App.
Imports Api

Public Class AccessInfoManager
#Region "Declarations"
	Private _App As Api.Application
	Private _LicWindows As IEnumerable(Of LicWindow)
#End Region

#Region "Constructors"
	Public Sub New(app As Api.Application)
		Me.App = app
		_LicWindows = LicWindowHelper.CreateLicWindows(Me)
	End Sub
#End Region

#Region "Properties"
	Public Property App As Api.Application
		Get
			Return _App
		End Get
		Set(value As Api.Application)
			_App = value
		End Set
	End Property

	Public ReadOnly Property LicWindows As IEnumerable(Of LicWindow)
		Get
			Return _LicWindows
		End Get
	End Property

#End Region

End Class
