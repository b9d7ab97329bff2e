' Backs the object items window: it edits one ObjectItem at a time, taken from the parts manager's
' object item list, and offers commands to open a related invoice or address and to add or remove
' the item's part links. CurrentObjectItm and the base Current are kept the same instance in both
' directions. The CurrentChanged handler copies Current into CurrentObjectItm, and the
' OnPropertyChanged override copies CurrentObjectItm back into Current. Each non-empty selection
' also publishes the item's key to the report server's active object number variable. Removing
' part links saves the link collection at once, while the item itself is saved only through Save.
Imports Api
Imports Api.Parts
Imports Api.AppSettings
Imports Api.Balance
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Api.Invoice

Public Class ObjectItemsViewModel
	Inherits MainViewModel


#Region "Fields"
	Private _partsManager As PartsManager
	Private _app As Application
	''' <summary>
	''' Cached current item; while it is Nothing the getter falls back to the base Current.
	''' </summary>
	Private _currentObjectItm As ObjectItem
	Private _addressWin As System.Windows.Window
	Private _SelWasteData As Balance.WasteData
	Private _SelObjectItmsToPart As ObjectItemsToPart
	Private _selTabIndex As Integer
#End Region

#Region "Ctor"
	''' <summary>
	''' Binds the base class to the object item list of the application's parts manager.
	''' </summary>
	Public Sub New(app As Application)
		MyBase.New(app.PartsManager.ObjectItems)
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

	Public Property CurrentObjectItm As ObjectItem
		Get
			' Lazily fills the cache from Current on first read, so bindings see an item even
			' before CurrentChanged has fired.
			If _currentObjectItm Is Nothing Then _currentObjectItm = CType(Current, ObjectItem)
			Return _currentObjectItm
		End Get
		Set(value As ObjectItem)
			' Identity comparison: assigning the same instance raises no notification, which also
			' ends the round trip through Current started by the CurrentChanged handler.
			If Not _currentObjectItm Is value Then
				_currentObjectItm = value
				OnPropertyChanged("CurrentObjectItm")
			End If
		End Set
	End Property

	Public Property SelTabIndex As Integer
		Get
			Return _selTabIndex
		End Get
		Set(value As Integer)
			If value <> _selTabIndex Then
				_selTabIndex = value
				OnPropertyChanged("SelTabIndex")
			End If
		End Set
	End Property

	Public Property SelWasteData As WasteData
		Get
			Return _SelWasteData
		End Get
		Set(value As WasteData)
			If Not _SelWasteData Is value Then
				_SelWasteData = value
				OnPropertyChanged("SelWasteData")
			End If
		End Set
	End Property

	Public ReadOnly Property AddressWin As System.Windows.Window
		Get
			Return _addressWin
		End Get
	End Property


#End Region


	Protected Overrides Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)

		' Raising CurrentObjectItm first pushes the value into the base Current, so both refer to
		' the same instance before listeners are told.
		Select Case propertyName
			Case "CurrentObjectItm" : Current = CurrentObjectItm
		End Select

		MyBase.OnPropertyChanged(propertyName)
	End Sub

	''' <summary>
	''' Deletes every link row that has no part attached, then saves the collection; does nothing
	''' without a current item.
	''' </summary>
	Friend Sub RemoveEmptyObjectItemsToPart()
		If CurrentObjectItm Is Nothing Then Return
		SetBusyState()
		' ToList takes a snapshot first, so deleting rows does not alter the sequence being
		' enumerated.
		For Each oitp As ObjectItemsToPart In CurrentObjectItm.ObjectItemsToParts.Where(Function(obj) obj.Part Is Nothing).ToList
			oitp.Delete()
		Next
		CurrentObjectItm.ObjectItemsToParts.Save()
	End Sub

	Private Sub ObjectItemsViewModel_CurrentChanged(sender As Object, e As System.EventArgs) Handles Me.CurrentChanged
		' Routes the base selection into CurrentObjectItm; for a Nothing selection the report
		' server variable keeps its previous value.
		CurrentObjectItm = CType(Current, ObjectItem)

		If Not CurrentObjectItm Is Nothing Then
			'Daten an den ReportServer übergeben
			PartsManager.Application.ReportServer.Variables.Update(Ixtelix.ReportServer.Api.RptVariables.ActObjectNumber, CurrentObjectItm.Key)
		End If
	End Sub

	Public Overrides Function CreateNew() As Boolean
		' The new item is added to the bound list first and then given defaults before it becomes
		' current.
		Dim oItm As ObjectItem = DirectCast(ItemsSource, ObjectItems).AddNew
		'#3673 - 28.11.2014 - A -> Standard Steuersaetze gehen die
		Dim objTax = App.AppSettingsManager.GetObjectDefTaxCodeVK
		Dim tax = App.FinancialManager.Taxes.FindByCode(objTax)
		If tax IsNot Nothing Then
			oItm.ObjectTaxKey = tax.Key
			oItm.IdentTaxKey = tax.Key
			oItm.RentTaxKey = tax.Key
		End If

		'#3673 - 28.11.2014 - E
		Dim key As Guid? = PartsManager.ObjectTypes.FirstOrDefault?.Key
		' FirstOrDefault?.Key yields Nothing for an empty list, so for example with no object
		' types ObjectTypeKey is left untouched.
		Dim key2 As Guid? = PartsManager.ObjectItemTypes.FirstOrDefault?.Key
		Dim key3 As Guid? = PartsManager.ObjectIdentifiers.FirstOrDefault?.Key

		If key IsNot Nothing Then oItm.ObjectTypeKey = key
		If key2 IsNot Nothing Then oItm.ObjectItemTypeKey = key2
		If key3 IsNot Nothing Then oItm.ObjectIdentifierKey = key3

		CurrentObjectItm = oItm
		' Shows the first tab for the fresh item.
		SelTabIndex = 0
		Return True
	End Function

	Public Overrides Function Save() As Boolean
		If CurrentObjectItm Is Nothing Then Return False

		Dim retValue As Boolean = False

		SetBusyState()

		'Überprüfen der Ungereimtheiten vor dem Speichern
		If DataUIHelper.CheckData(CurrentObjectItm, PartsStrings.PartsWindowTitle) Then

			' Reached only after CheckData accepts the item; otherwise False is returned and
			' nothing is saved.
			retValue = CurrentObjectItm.Save

			' Re-raising CurrentObjectItm re-assigns Current and refreshes bindings with the saved
			' state.
			If retValue Then OnPropertyChanged("CurrentObjectItm")

		End If

		Return retValue
	End Function


	Public Overrides Function Cancel() As Boolean
		If CurrentObjectItm Is Nothing Then Return False

		' True is returned whatever Cancel did, as long as there is a current item.
		CurrentObjectItm.Cancel()

		Return True
	End Function


	Public Overrides Function Delete() As Boolean
		If CurrentObjectItm Is Nothing Then Return False

		' The result of DeleteWithMsg is returned as is; unlike the parts view model, the current
		' item is not moved to another entry afterwards.
		Return DataUIHelper.DeleteWithMsg(CurrentObjectItm, PartsStrings.ObjectItemsWindowTitle)

	End Function

#Region "Open Invoice"
	Private _OpenInvoice As System.Windows.Input.ICommand
	<ComponentModel.DisplayName("öffen Faktura")>
	Public ReadOnly Property OpenInvoiceCommand() As System.Windows.Input.ICommand
		Get
			' Built once and cached; CanExecute requires a selected waste record with a non-empty
			' invoice number.
			If _OpenInvoice Is Nothing Then
				_OpenInvoice = New Ixtelix.UserManagement.Api.UMRelayCommand(Me.GetType.Name, AddressOf OpenInvoice,
					Function()
						If SelWasteData Is Nothing Then
							Return False
						ElseIf SelWasteData.InvoiceNbr = "" Then
							Return False
						Else
							Return True
						End If
					End Function, "OpenInvoiceCommand")
			End If
			Return _OpenInvoice
		End Get
	End Property

	Private Sub OpenInvoice()
		' Opens the invoice window and sets SelDoc on its DataContext by reflection to the
		' document header whose InvNbr equals the selected invoice number; the DataContext must
		' expose SelDoc, since GetProperty returns Nothing otherwise.
		Dim win As System.Windows.Window = App.WinService.OpenWindow("InvoiceWindow", Nothing, 0)
		win.DataContext.GetType.GetProperty("SelDoc").SetValue(win.DataContext, App.InvoiceManager.DocHdrs.FindItem("InvNbr", SelWasteData.InvoiceNbr))
	End Sub
#End Region

#Region "Open Address"
	''' <summary>
	''' AddressWinCommand
	''' </summary>
	Private _OpenAddressWin As System.Windows.Input.ICommand
	<ComponentModel.DisplayName("öffen Adressen")>
	Public ReadOnly Property OpenAddressWinCommand() As System.Windows.Input.ICommand
		Get
			' Always executable; the parameter decides what gets opened.
			If _OpenAddressWin Is Nothing Then _OpenAddressWin = New Ixtelix.UserManagement.Api.UMRelayCommand(Of Object)(Me.GetType.Name, AddressOf OpenAddressWin, Function(a) True, "OpenAddressWinCommand")
			Return _OpenAddressWin
		End Get
	End Property

	Private Sub OpenAddressWin(obj As Object)
		' Opens the addresses window for an Address or a Contact parameter; Nothing or any other
		' object type opens nothing.
		If obj Is Nothing Then Return
		SetBusyState()
		Dim addr As Address.Address = TryCast(obj, Address.Address)
		If addr IsNot Nothing Then
			App.WinService.OpenWindow("AddressesWindow", addr, 0)
		Else
			Dim cont As Address.Contact = TryCast(obj, Address.Contact)
			If cont IsNot Nothing Then

				App.WinService.OpenWindow("AddressesWindow", cont, 0)
			End If
		End If


	End Sub

#End Region

#Region "Add ObjectItemsToPart"
	Private _AddObjectItemsToPart As System.Windows.Input.ICommand
	Public ReadOnly Property AddObjectItemsToPartCommand() As System.Windows.Input.ICommand
		Get
			' The command parameter is expected to be the link DataGrid; a non-grid parameter
			' becomes Nothing and the handler returns early.
			If _AddObjectItemsToPart Is Nothing Then _AddObjectItemsToPart = New Ixtelix.UserManagement.Api.UMRelayCommand(Of Object)(Me.GetType.Name, Sub(dg) AddObjectItemsToPart(TryCast(dg, System.Windows.Controls.DataGrid)), Function(a) True, "AddObjectItemsToPartCommand")
			Return _AddObjectItemsToPart
		End Get
	End Property

	Private Sub AddObjectItemsToPart(dg As System.Windows.Controls.DataGrid)
		If CurrentObjectItm Is Nothing OrElse dg Is Nothing Then Return

		' Reuses an existing blank link row, one without a part, instead of adding another, so
		' repeated clicks add no further empty rows.
		Dim blankRow = (From itm In CurrentObjectItm.ObjectItemsToParts Where itm.Part Is Nothing).FirstOrDefault
		If blankRow Is Nothing Then
			SelObjectItmsToPart = CurrentObjectItm.ObjectItemsToParts.AddNew
		Else
			SelObjectItmsToPart = blankRow
		End If
		' Moves keyboard focus into the grid so the selected row can be edited directly.
		DataGridExtensions.TrySetFocusAndSelectCell(dg)

	End Sub
#End Region

#Region "RemoveObjectItemsToParts"
	''' <summary>
	''' RemoveObjectItemsToPartsCommand
	''' </summary>
	Private _RemoveObjectItemsToPart As System.Windows.Input.ICommand
	Public ReadOnly Property RemoveObjectItemsToPartCommand() As System.Windows.Input.ICommand
		Get
			If _RemoveObjectItemsToPart Is Nothing Then
				' Enabled only while a link row is selected.
				_RemoveObjectItemsToPart = New Ixtelix.UserManagement.Api.UMRelayCommand(Me.GetType.Name, AddressOf RemoveObjectItemsToPart,
					Function()
						If SelObjectItmsToPart Is Nothing Then
							Return False
						Else
							Return True
						End If
					End Function, "RemoveObjectItemsToPartCommand")
			End If
			Return _RemoveObjectItemsToPart
		End Get
	End Property

	Private Sub RemoveObjectItemsToPart()
		If SelObjectItmsToPart Is Nothing OrElse CurrentObjectItm Is Nothing Then Return
		SetBusyState()
		' Removes the selected link and saves the link collection immediately, independent of the
		' item's own Save.
		CurrentObjectItm.ObjectItemsToParts.Remove(SelObjectItmsToPart)
		CurrentObjectItm.ObjectItemsToParts.Save()

	End Sub
#End Region

	''' <summary>
	''' Selected row of the link grid; set by AddObjectItemsToPart and checked by the remove
	''' command's CanExecute.
	''' </summary>
	Public Property SelObjectItmsToPart As ObjectItemsToPart
		Get
			Return _SelObjectItmsToPart
		End Get
		Set(value As ObjectItemsToPart)
			If Not _SelObjectItmsToPart Is value Then
				_SelObjectItmsToPart = value
				OnPropertyChanged("SelObjectItmsToPart")
			End If
		End Set
	End Property

End Class
