' Backs the parts window, editing one Part at a time from the parts manager's part list.
' CurrentPart and the base Current are kept the same instance. CurrentChanged copies Current into
' CurrentPart, and the setter writes it back through CurrentObjectItemChanged, which also raises
' CurrentPart. Each non-empty selection publishes the part's key to the report server's active
' part number variable, and new parts receive default tax keys from the application settings.
Imports Api
Imports Api.Parts
Imports Api.AppSettings
Imports Api.Financial
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools

Public Class PartsViewModel
	Inherits MainViewModel

#Region "Fields"
	Private _partsManager As PartsManager
	Private _app As Application
	Private _currentPart As Part
	Private _selectedTabIndex As Integer
#End Region

#Region "Ctor"
	Public Sub New(app As Application)
		MyBase.New(app.PartsManager.Parts)
		If app Is Nothing Then
			Throw New ArgumentNullException("app")
		End If

		_app = app
		_partsManager = _app.PartsManager

	End Sub
#End Region

#Region "Properties"
	Public ReadOnly Property App As Application
		Get
			Return _app
		End Get
	End Property

	Public ReadOnly Property PartsManager As PartsManager
		Get
			Return _partsManager
		End Get
	End Property

	Public Property CurrentPart As Part
		Get
			' Falls back to the base Current while nothing is cached yet.
			If _currentPart Is Nothing Then _currentPart = Current
			Return _currentPart
		End Get
		Set(value As Part)
			' Object.Equals treats two Nothing values, or equal parts, as unchanged, so no sync or
			' notification follows.
			If Not Object.Equals(_currentPart, value) Then
				_currentPart = value
				CurrentObjectItemChanged()
			End If
		End Set
	End Property

	Public Property SelectedTabIndex As Integer
		Get
			Return _selectedTabIndex
		End Get
		Set(value As Integer)
			If _selectedTabIndex <> value Then
				_selectedTabIndex = value
				OnPropertyChanged("SelectedTabIndex")
			End If
		End Set
	End Property

#End Region

	''' <summary>
	''' Keeps the base Current in step with the cached part, then notifies bindings of CurrentPart.
	''' </summary>
	Friend Sub CurrentObjectItemChanged()
		Current = _currentPart
		OnPropertyChanged("CurrentPart")
	End Sub

	Private Sub PartsViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles Me.CurrentChanged
		CurrentPart = Current

		If CurrentPart IsNot Nothing Then
			'Daten an den ReportServer übergeben
			PartsManager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActPartnumber, CurrentPart.Key)
		End If


	End Sub

	Public Overrides Function CreateNew() As Boolean
		Dim newPart As Part = DirectCast(ItemsSource, Api.Parts.Parts).AddNew
		'#3673 - 28.11.2014 - A
		Dim objTaxEK = App.AppSettingsManager.GetPartDefTaxCodeEK
		Dim objTaxVK = App.AppSettingsManager.GetPartDefTaxCodeVK
		Dim taxEK As Tax = App.FinancialManager.Taxes.FindByCode(objTaxEK)
		If taxEK IsNot Nothing Then
			newPart.TaxCodeA = taxEK.Key
		End If
		Dim tax2 As Tax = App.FinancialManager.Taxes.FindByCode(objTaxVK)
		If tax2 IsNot Nothing Then
			newPart.TaxCodeER = tax2.Key
		End If
		'#3673 - 28.11.2014 - E
		SelectedTabIndex = 0
		CurrentPart = newPart
		Return True
	End Function

	Public Overrides Function Save() As Boolean

		If CurrentPart Is Nothing Then Return False

		Dim retValue As Boolean

		' If CheckData rejects the part, False is returned and nothing is saved.
		If DataUIHelper.CheckData(CurrentPart, PartsStrings.PartsWindowTitle) Then

			SetBusyState()

			retValue = CurrentPart.Save

			If retValue Then
				' After a successful save, Current is re-synced and CurrentPart re-raised so
				' bindings show the saved state.
				CurrentObjectItemChanged()
			End If
		End If

		Return retValue
	End Function

	Public Overrides Function Cancel() As Boolean
		If CurrentPart Is Nothing Then Return False

		' Delete and then Cancel are called on the current part; True is returned whatever they
		' do.
		CurrentPart.Delete()
		CurrentPart.Cancel()

		Return True
	End Function

	Public Overrides Function Delete() As Boolean
		If CurrentPart Is Nothing Then Return False

		If DataUIHelper.DeleteWithMsg(CurrentPart, PartsStrings.PartsWindowTitle) Then
			' After a confirmed delete, the first remaining part becomes current, or Nothing if
			' the list is empty.
			CurrentPart = PartsManager.Parts.FirstOrDefault()
			Return True
		Else
			Return False
		End If
	End Function

End Class
