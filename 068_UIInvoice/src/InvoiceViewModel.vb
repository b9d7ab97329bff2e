' Drives the invoice list and the selected invoice header (DocHdr) in the invoice windows. The
' base view model holds a DocHdrs collection that starts with the open-invoice filter, and SelDoc
' is kept in step with the base class's Current item. Selecting a document clears the cached
' address, addition and deduction objects, points the details view model and the report server
' variables at it, and sets the manager's language code. Watched property changes on the selected
' document refresh dependent notifications, and a document type change also saves the document.
' Commands save the document before they print, preview, export, mail or lock it, and the shared
' AddNewInProgress flag holds off selection syncing and autosave while a document is being
' created.
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Input
Imports Api
Imports Api.Base
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports System.Windows
Imports UI.Common

''' <summary>
''' Overrides CreateNew, Save, Delete and Cancel of MainViewModel so that they act on SelDoc or, for
''' Delete, on the multi-selection.
''' </summary>
Public Class InvoiceViewModel

    Inherits MainViewModel

#Region "Public Delegates"
    ''' <summary>
    ''' Parameterless handler type for CloseDocDetailBrowser.
    ''' </summary>
    Public Delegate Sub CloseDocDetailBrowserEventHandler()
#End Region

#Region "Private Constants"
    ''' <summary>
    ''' Selects only documents whose InvCompleted is 0, so locked documents are hidden by default.
    ''' RemoveFilterCommand compares the current filter to this exact text, so any other text, even
    ''' one that differs only in spacing, counts as a custom filter.
    ''' </summary>
    Private Const DEFAULT_FILTER As String = "[InvCompleted] = 0"
#End Region

#Region "Private Fields"
    ''' <summary>
    ''' Define the current selected document
    ''' </summary>
    Private WithEvents _selDoc As Api.Invoice.DocHdr
    ''' <summary>
    ''' Define the current invoice address
    ''' </summary>
    Private _invoiceAddress As Api.Address.Address
    ''' <summary>
    ''' Define the current delivery address
    ''' </summary>
    Private _shippingAddress As Api.Address.Address
    ''' <summary>
    ''' Define the current invoice owner address
    ''' </summary>
    Private _ownerAddress As Api.Address.Address
    ''' <summary>
    ''' Define the current delivery address
    ''' </summary>
    Private _deliveryAddress As Api.Address.Address
    ''' <summary>
    ''' Defines the current selected invoice addition
    ''' </summary>
    Private _selectedInvAdd As InvAddition
    ''' <summary>
    ''' Defines the current selected invoice deduction
    ''' </summary>
    Private _selectedInvDeduction As Deduction
    ''' <summary>
    ''' Define the current printdef
    ''' </summary>
    Private _printDefsUsers As PrintDefsUsers
    ''' <summary>
    ''' Text describing the active custom filter. RemoveFilter sets it back to Nothing.
    ''' </summary>
    Private _filterInfo As String
    ''' <summary>
    ''' Multi-selection from the list. Delete and StartPrinting switch to their batch paths when it
    ''' holds more than one item.
    ''' </summary>
    Private _selectedDocs As IList
    ''' <summary>
    ''' Backing fields for the commands below. Each is created on first read of its property and
    ''' reused after that.
    ''' </summary>
    Private _DeleteDeductionCommand As ICommand
    Private _DeleteAdditionCommand As ICommand
    Private _Print As ICommand
    Private _PreviewRepDoc As ICommand
    Private _OpenBrowser As ICommand
    Private _LockDocument As ICommand
    Private _SendMail As ICommand
    Private _RemoveFilter As ICommand
    Private _GetPdf As ICommand
    Private _Copy As ICommand
    Private _SearchDetails As ICommand
    Private _Internet As ICommand
#End Region

#Region "Friend Fields"
    ''' <summary>
    ''' Shared by every InvoiceViewModel instance. It is True while CreateNew or CreateNewDoc is
    ''' building a document, so CurrentChanged leaves SelDoc alone and the change handlers do not
    ''' save or copy to history. A creation in one instance therefore silences these handlers in all
    ''' instances.
    ''' </summary>
    Friend Shared AddNewInProgress As Boolean
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Builds a new DocHdrs collection on the manager and selects rows matching filter, using the
    ''' default sort defined for the DocHdrs type. The constructor and RemoveFilter both call it, so
    ''' each call returns a separate collection rather than re-filtering the current one.
    ''' </summary>
    Private Shared Function GetItemSource(manager As InvoiceManager, filter As String) As DocHdrs
        Dim docHdrs As DocHdrs = New DocHdrs(manager, True)
        docHdrs.Select(filter, GetType(DocHdrs).GetDefaultSort())
        Return docHdrs
    End Function


#End Region

#Region "Public Constructors"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="app">Application</param>
    Public Sub New(app As Api.Application)
        ' The items source has to be passed to MyBase.New as the first statement, so the list is
        ' loaded from app.InvoiceManager with DEFAULT_FILTER before the rest of the constructor
        ' runs.
        MyBase.New(GetItemSource(app.InvoiceManager, DEFAULT_FILTER))
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        Me._App = app
        ' Reading SelDoc here falls back to the base Current item, so the details view model
        ' starts on whatever document the list points at.
        Me._InvoiceDetailsViewModel = New InvoiceDetailsViewModel(Me.App) With {.SelDoc = Me.SelDoc}
        Me._InvoiceDetailsBrowserViewModel = New InvoiceDetailsBrowserViewModel(Me.App)
        ' When a line is picked in the details browser, InvoiceDetailsBrowser_OnItemSelected
        ' closes the browser and selects that line's header.
        AddHandler Me.InvoiceDetailsBrowserViewModel.DocDetailSelected, AddressOf Me.InvoiceDetailsBrowser_OnItemSelected
    End Sub
#End Region

#Region "Public Properties"
    Public ReadOnly Property App As Api.Application
    Public ReadOnly Property InvoiceDetailsViewModel As InvoiceDetailsViewModel
    Public ReadOnly Property InvoiceDetailsBrowserViewModel As InvoiceDetailsBrowserViewModel

    ''' <summary>
    ''' Set or gets the current selected document
    ''' </summary>
    Public Property SelDoc As DocHdr
        Get
            ' When nothing has been assigned yet, the getter uses the base Current item and caches
            ' it. Later list navigation reaches this field through
            ' InvoiceViewModel_CurrentChanged.
            If Me._selDoc Is Nothing Then Me._selDoc = CType(Me.Current, DocHdr)
            Return Me._selDoc
        End Get
        Set

            ' The equality guard ends the loop between SelDocChanged and CurrentChanged. If
            ' setting Current raises CurrentChanged, the handler assigns the same value again and
            ' nothing more happens.
            If Not Object.Equals(Me._selDoc, Value) Then
                Me._selDoc = Value
                Me.SelDocChanged()
            End If

        End Set
    End Property

    Public Property SelectedDocs As IList
        Get
            Return Me._selectedDocs
        End Get
        Set(value As IList)
            ' Compares with Object.Equals, so assigning the same list instance raises no
            ' notification.
            If Not Object.Equals(Me._selectedDocs, value) Then
                Me._selectedDocs = value
                Me.OnPropertyChanged(NameOf(Me.SelectedDocs))
            End If
        End Set
    End Property

    Public Property FilterInfo As String
        Get
            Return Me._filterInfo
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between the two
            ' raises no notification.
            If Me._filterInfo <> value Then
                Me._filterInfo = value
                Me.OnPropertyChanged(NameOf(Me.FilterInfo))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set or gets the current invoice address
    ''' </summary>
    Public Property InvoiceAddress As Api.Address.Address
        Get
            ' The cache stays filled until SelDocChanged, the document's PropertyChanged handler
            ' or an InvoiceAddress notification clears it. TryCast yields Nothing when the
            ' document's value is not an Address, and in that case the lookup runs again on the
            ' next read.
            If Me._invoiceAddress Is Nothing AndAlso Me.SelDoc IsNot Nothing Then Me._invoiceAddress = TryCast(Me.SelDoc.InvAddress, Api.Address.Address)
            Return Me._invoiceAddress
        End Get
        Set

            If Not Object.Equals(Me._invoiceAddress, Value) Then
                Me._invoiceAddress = Value
                ' Writes the key back to the document. Assigning Nothing stores New Guid(), which
                ' equals Guid.Empty and unlinks the address. The InvoiceAddress notification also
                ' clears the DeliveryAddress cache through the OnPropertyChanged override.
                If Me.SelDoc IsNot Nothing Then Me.SelDoc.InvAddressKey = If(Me._invoiceAddress Is Nothing, New Guid(), Me._invoiceAddress.Key)
                Me.OnPropertyChanged(NameOf(Me.InvoiceAddress))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set or gets the current delivery address
    ''' </summary>
    Public Property ShippingAddress As Api.Address.Address
        Get
            ' Reads the document's DeliveryAddress. The DeliveryAddress property below reads
            ' InvDeliveryAddress instead, so the two properties are bound to different document
            ' fields.
            If Me._shippingAddress Is Nothing AndAlso Me.SelDoc IsNot Nothing Then Me._shippingAddress = TryCast(Me.SelDoc.DeliveryAddress, Api.Address.Address)
            Return Me._shippingAddress
        End Get
        Set

            If Not Object.Equals(Me._shippingAddress, Value) Then
                Me._shippingAddress = Value
                ' Same pattern as InvoiceAddress: the key comes from the chosen address, and
                ' Guid.Empty is stored when the address is cleared.
                If Me.SelDoc IsNot Nothing Then Me.SelDoc.DeliveryAddressKey = If(Me._shippingAddress Is Nothing, New Guid(), Me._shippingAddress.Key)
                Me.OnPropertyChanged(NameOf(Me.ShippingAddress))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set or gets the current invoice owner address
    ''' </summary>
    Public Property OwnerAddress As Api.Address.Address
        Get
            ' Cached from the document's OwnerAddress and resolved again after a reset, as in the
            ' other address getters.
            If Me._ownerAddress Is Nothing AndAlso Me.SelDoc IsNot Nothing Then Me._ownerAddress = TryCast(Me.SelDoc.OwnerAddress, Api.Address.Address)
            Return Me._ownerAddress
        End Get
        Set

            If Not Object.Equals(Me._ownerAddress, Value) Then
                Me._ownerAddress = Value
                ' Keeps OwnerAddressKey on the document in line with the chosen owner address.
                If Me.SelDoc IsNot Nothing Then Me.SelDoc.OwnerAddressKey = If(Me._ownerAddress Is Nothing, New Guid(), Me._ownerAddress.Key)
                Me.OnPropertyChanged(NameOf(Me.OwnerAddress))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set or gets the current delivery address
    ''' </summary>
    Public Property DeliveryAddress As Api.Address.Address
        Get
            ' Maps to InvDeliveryAddress. This cache is also cleared every time InvoiceAddress is
            ' notified, so a new invoice address makes bindings read the delivery address again.
            If Me._deliveryAddress Is Nothing AndAlso Me.SelDoc IsNot Nothing Then Me._deliveryAddress = TryCast(Me.SelDoc.InvDeliveryAddress, Api.Address.Address)
            Return Me._deliveryAddress
        End Get
        Set

            If Not Object.Equals(Me._deliveryAddress, Value) Then
                Me._deliveryAddress = Value
                ' Stores the new key, or Guid.Empty when the address is cleared, in
                ' InvDeliveryAddressKey.
                If Me.SelDoc IsNot Nothing Then Me.SelDoc.InvDeliveryAddressKey = If(Me._deliveryAddress Is Nothing, New Guid(), Me._deliveryAddress.Key)
                Me.OnPropertyChanged(NameOf(Me.DeliveryAddress))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set or gets the current invoice addition
    ''' </summary>
    Public Property SelectedInvAdd As InvAddition
        Get
            ' Cached from the document's InvAdd with no type check. It is reloaded after
            ' SelDocChanged or an InvAdd change clears it.
            If Me._selectedInvAdd Is Nothing AndAlso Me.SelDoc IsNot Nothing Then Me._selectedInvAdd = Me.SelDoc.InvAdd
            Return Me._selectedInvAdd
        End Get
        Set

            If Not Object.Equals(Me._selectedInvAdd, Value) Then
                Me._selectedInvAdd = Value
                ' Setting the addition changes only InvAddKey. DeleteAddition clears the text,
                ' percentage and VAT fields separately.
                If Me.SelDoc IsNot Nothing Then Me.SelDoc.InvAddKey = If(Me._selectedInvAdd Is Nothing, New Guid(), Me._selectedInvAdd.Key)
                Me.OnPropertyChanged(NameOf(Me.SelectedInvAdd))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set or gets the current invoice deduction
    ''' </summary>
    Public Property SelectedInvDeduction As Deduction
        Get
            ' Cached from InvDeduction and reloaded after SelDocChanged or an InvDeduction change
            ' clears it.
            If Me._selectedInvDeduction Is Nothing AndAlso Me.SelDoc IsNot Nothing Then Me._selectedInvDeduction = Me.SelDoc.InvDeduction
            Return Me._selectedInvDeduction
        End Get
        Set

            If Not Object.Equals(Me._selectedInvDeduction, Value) Then
                Me._selectedInvDeduction = Value
                ' Stores the deduction key, or Guid.Empty when the deduction is cleared, in
                ' InvDeductionKey.
                If Me.SelDoc IsNot Nothing Then Me.SelDoc.InvDeductionKey = If(Me._selectedInvDeduction Is Nothing, New Guid(), Me._selectedInvDeduction.Key)
                Me.OnPropertyChanged(NameOf(Me.SelectedInvDeduction))
            End If

        End Set
    End Property

    ''' <summary>
    ''' Gets the invoice (DocHdrs) manager
    ''' </summary>
    Public ReadOnly Property InvManager As InvoiceManager
        Get
            ' Read through App every time, without caching.
            Return Me.App.InvoiceManager
        End Get
    End Property

    Public ReadOnly Property FinManager As FinancialManager
        Get
            Return Me.App.FinancialManager
        End Get
    End Property

    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return Me.App.BaseDataManager
        End Get
    End Property

    ''' <summary>
    ''' Gets the invoice (PrintDefsUsers) manager
    ''' </summary>
    Public ReadOnly Property PrintDefsUsers As PrintDefsUsers
        Get
            ' Taken from the manager on first read and kept, so later replacing the manager's
            ' PrintDefsUsers does not reach this view model.
            If Me._printDefsUsers Is Nothing Then Me._printDefsUsers = Me.InvManager.PrintDefsUsers
            Return Me._printDefsUsers
        End Get
    End Property

    ''' <summary>
    ''' Gets all DocHdr that is not completed
    ''' </summary>
    ''' <returns>Returns all DocHdr that is not completed</returns>
    Public ReadOnly Property InvNotCompletedDocHdrs As IEnumerable
        Get
            ' Runs over the manager's full DocHdrs rather than the filtered ItemsSource. Where is
            ' deferred, so the result is evaluated again on each enumeration.
            Return App.InvoiceManager.DocHdrs.Where(Function(itm As DocHdr) Not itm.InvCompleted)
        End Get
    End Property
#End Region

#Region "Public Validator Properties"
    ''' <summary>
    ''' A completed document is read-only. With no selection the view counts as editable.
    ''' </summary>
    Public ReadOnly Property IsViewOnly As Boolean
        Get
            If Me.SelDoc Is Nothing Then
                Return False
            Else
                Return Me.SelDoc.InvCompleted
            End If
        End Get
    End Property

    ''' <summary>
    ''' Enabled for an open document whose type settles, or whose type is missing. Example: an open
    ''' document with DocType.Settle = True gives True here and False for IsLockDocEnabled, and a
    ''' completed document gives False for both.
    ''' </summary>
    Public ReadOnly Property IsLockBillingDocEnabled() As Boolean
        Get
            If Me.SelDoc Is Nothing Then
                Return False
            ElseIf Me.SelDoc.DocType Is Nothing Then
                Return Not Me.SelDoc.InvCompleted
            Else
                Return Not Me.SelDoc.InvCompleted AndAlso Me.SelDoc.DocType.Settle
            End If
        End Get
    End Property

    ''' <summary>
    ''' The counterpart of IsLockBillingDocEnabled for non-settling types. An open document without
    ''' a DocType enables both lock variants.
    ''' </summary>
    Public ReadOnly Property IsLockDocEnabled() As Boolean
        Get
            If Me.SelDoc Is Nothing Then
                Return False
            ElseIf Me.SelDoc.DocType Is Nothing Then
                Return Not Me.SelDoc.InvCompleted
            Else
                Return Not Me.SelDoc.InvCompleted AndAlso Not Me.SelDoc.DocType.Settle
            End If
        End Get
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Does nothing when the same instance is passed in. A reload therefore needs a new collection,
    ''' as RemoveFilter creates.
    ''' </summary>
    Public Sub ChangeItemsSource(itemsSource As IEnumerable)
        If Not (Me.ItemsSource Is itemsSource) Then MyBase.SetItemsSource(itemsSource)
    End Sub

    ''' <summary>
    ''' Runs after every real change of the selected document. It syncs the list position, resets
    ''' caches, sets the language, updates the report variables and the details view, and then
    ''' closes the notes window.
    ''' </summary>
    Private Sub SelDocChanged()
        ' Moves the base Current item so the list highlight follows the selection.
        Me.Current = Me._selDoc
        Me.OnPropertyChanged(NameOf(Me.SelDoc))

        ' Reset delivery and invoice addresses
        Me._invoiceAddress = Nothing
        ' The notification after the reset makes bindings call the getter again, which loads the
        ' address from the new document.
        Me.OnPropertyChanged(NameOf(Me.InvoiceAddress))
        Me._shippingAddress = Nothing
        Me.OnPropertyChanged(NameOf(Me.ShippingAddress))
        Me._ownerAddress = Nothing
        Me.OnPropertyChanged(NameOf(Me.OwnerAddress))
        Me._deliveryAddress = Nothing
        Me.OnPropertyChanged(NameOf(Me.DeliveryAddress))

        ' Reset addition and deduction
        Me._selectedInvAdd = Nothing
        Me.OnPropertyChanged(NameOf(Me.SelectedInvAdd))
        Me._selectedInvDeduction = Nothing
        Me.OnPropertyChanged(NameOf(Me.SelectedInvDeduction))

        ' The document's PropertyChanged handler repeats this when LanguageCode changes, so the
        ' manager keeps using the selected document's language.
        If Me._selDoc IsNot Nothing AndAlso Me.InvManager IsNot Nothing Then
            Me.InvManager.CurrentLanguageCode = Me._selDoc.LanguageCode
        End If

        If Me.SelDoc IsNot Nothing Then
            ' Publishes the key, document number and invoice run number, so reports run afterwards
            ' use the selected document.
            Me.App.ReportServer.Variables.Update(RptVariables.ActDocument, Me.SelDoc.Key)
            Me.App.ReportServer.Variables.Update(RptVariables.ActInvNumber, Me.SelDoc.DocNr)
            Me.App.ReportServer.Variables.Update(RptVariables.ActInvRunNumber, Me.SelDoc.InvoiceRunNbr)
        End If

        ' Passed on after the caches are reset, so the details view model receives the final
        ' selection.
        Me.InvoiceDetailsViewModel.SelDoc = Me.SelDoc

        ' Close address note window if open
        Dim wnd = WindowsManager.ListOfOpenedWindows.Find(Function(w) TypeOf w Is AddressNotesWindow)
        ' Find returns only the first AddressNotesWindow, so only one such window is closed per
        ' selection change.
        If wnd IsNot Nothing Then wnd.Close()
    End Sub

    ''' <summary>
    ''' Runs before a property of the selected document changes. New documents and documents being
    ''' created are skipped.
    ''' </summary>
    Private Sub _selDoc_PropertyChanging(sender As Object, e As PropertyChangingEventArgs) Handles _selDoc.PropertyChanging
        If Me.SelDoc Is Nothing Then
            Return
        ElseIf AddNewInProgress OrElse Me.SelDoc.IsNew Then
            Return
        End If

        ' TrySave runs only for a DocTypeKey change because of AndAlso. If the save succeeds,
        ' CopyToHist runs before the new type is applied. A failed save skips the history copy but
        ' does not stop the change.
        If e.PropertyName = NameOf(Me.SelDoc.DocTypeKey) _
           AndAlso DataUIHelper.TrySave(Me.SelDoc, "Fakturierung", True, True, False) Then
            Me.SelDoc.CopyToHist()
        End If
    End Sub

    ''' <summary>
    ''' Reacts after a change on an existing document. New documents are ignored until they have
    ''' been saved.
    ''' </summary>
    Private Sub _selDoc_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _selDoc.PropertyChanged
        If Me.SelDoc Is Nothing Then
            Return
        ElseIf Me.SelDoc.IsNew Then
            Return
        End If

        Select Case e.PropertyName
            ' The lock flags depend on DocType.Settle, so they are refreshed here. The document is
            ' then saved through Save, except during creation or while IsCancelling is set.
            Case NameOf(Me.SelDoc.DocTypeKey)
                If AddNewInProgress Then
                    ' DO NOT SAVE
                Else
                    Me.OnPropertyChanged(NameOf(Me.IsLockBillingDocEnabled))
                    Me.OnPropertyChanged(NameOf(Me.IsLockDocEnabled))

                    If Me.SelDoc.IsCancelling Then
                        ' DO NOT SAVE
                    Else
                        Me.Save()
                    End If
                End If

            Case NameOf(Me.SelDoc.InvCompleted)
                ' The IsViewOnly notification also refreshes both lock flags through the
                ' OnPropertyChanged override.
                Me.OnPropertyChanged(NameOf(Me.IsViewOnly))

            Case NameOf(Me.SelDoc.InvAddress)
                ' Each address, addition or deduction change clears the matching cache. The
                ' notification that follows makes the getter reload from the document.
                Me._invoiceAddress = Nothing
                Me.OnPropertyChanged(NameOf(Me.InvoiceAddress))

            Case NameOf(Me.SelDoc.DeliveryAddress)
                Me._shippingAddress = Nothing
                Me.OnPropertyChanged(NameOf(Me.ShippingAddress))

            Case NameOf(Me.SelDoc.OwnerAddress)
                Me._ownerAddress = Nothing
                Me.OnPropertyChanged(NameOf(Me.OwnerAddress))

            Case NameOf(Me.SelDoc.InvDeliveryAddress)
                Me._deliveryAddress = Nothing
                Me.OnPropertyChanged(NameOf(Me.DeliveryAddress))

            Case NameOf(Me.SelDoc.InvDeduction)
                Me._selectedInvDeduction = Nothing
                Me.OnPropertyChanged(NameOf(Me.SelectedInvDeduction))

            Case NameOf(Me.SelDoc.InvAdd)
                Me._selectedInvAdd = Nothing
                Me.OnPropertyChanged(NameOf(Me.SelectedInvAdd))

            Case NameOf(Me.SelDoc.LanguageCode)
                ' Keeps the manager's language in step when the document's language is edited.
                If Me.InvManager IsNot Nothing Then
                    Me.InvManager.CurrentLanguageCode = Me._selDoc.LanguageCode
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Clearing and then reassigning makes the details view model see a change even when the
    ''' selected document is the same instance, so an equality check in its setter cannot skip the
    ''' refresh.
    ''' </summary>
    Private Sub DocHdrs_DataReloaded(sender As Object, e As EventArgs)
        Me.InvoiceDetailsViewModel.SelDoc = Nothing
        Me.InvoiceDetailsViewModel.SelDoc = Me.SelDoc
    End Sub

    ''' <summary>
    ''' Uses the last document type saved in settings if it still exists. If the setting holds a key
    ''' that is no longer found, the manager's default type is used. If the setting is empty, the
    ''' result is Guid.Empty and the manager's default is not consulted.
    ''' </summary>
    Private Function GetDefaultDocTypeKey() As Guid
        If InvoiceSettings.Default.LastDocTypeKey = Guid.Empty Then Return Guid.Empty
        Dim obj As DocType = Me.InvManager.DocTypes.FindItem("Key", InvoiceSettings.Default.LastDocTypeKey)
        If obj IsNot Nothing Then
            Return obj.Key
        Else
            obj = Me.InvManager.GetDefaultDocType
            If obj IsNot Nothing Then
                ' Setting the DocType to the Default DocType
                Return obj.Key
            Else
                Return Guid.Empty
            End If
        End If
    End Function

    Private Function GetDefaultDocParamKey() As Guid
        ' Returns the manager's default parameter set, or Guid.Empty when there is none.
        Dim obj As DocParam = Me.InvManager.GetDefaultDocParam
        If obj IsNot Nothing Then
            Return obj.Key
        Else
            Return Guid.Empty
        End If
    End Function

    ''' <summary>
    ''' Shared by CreateNew and CopyDoc. It shows the creation dialog, assigns numbers, advances the
    ''' number counters, fills defaults and texts, saves, and selects the result. Both
    ''' AddNewInProgress and CopyInProgress are cleared on every path after the null check.
    ''' </summary>
    Friend Function CreateNewDoc(newDoc As DocHdr) As Boolean
        If newDoc Is Nothing Then
            Return False
        End If

        ' Set before the dialog opens, so edits made in the dialog do not move the selection or
        ' trigger autosave.
        AddNewInProgress = True
        Dim wnd As NewInvoicesWindow = New NewInvoicesWindow With {.DataContext = newDoc}
        ' Any dialog result other than True is handled as a cancel.
        Dim result As Boolean? = wnd.ShowDialog
        If Not result Then
            ' On cancel, the flag is cleared, the document's edits are rolled back and the copy
            ' flag is reset, so the next creation is not treated as a copy.
            AddNewInProgress = False
            newDoc.Cancel()
            DocHdrCopyExtensions.CopyInProgress = False
            Return False
        End If

        ' DocParams are read again from storage only when no local changes are pending, so unsaved
        ' parameter edits are not lost.
        If Not Me.App.InvoiceManager.DocParams.HasChanges Then
            Me.App.InvoiceManager.DocParams.Requery()
        End If
        newDoc.GetDocInvNumbers()

        If newDoc.DocParam IsNot Nothing Then
            ' Each numbering kind enabled on the parameter set stores the number just assigned as
            ' its actual counter. CInt throws when the number cannot be converted to Integer.
            If newDoc.DocParam.UseDocNbr Then
                newDoc.DocParam.DocNbrActual = CInt(newDoc.DocNr)
            End If

            If newDoc.DocParam.UseInvNbr Then
                newDoc.DocParam.InvNbrActual = CInt(newDoc.InvNbr)
            End If

            If newDoc.DocParam.UseAccNbr Then
                newDoc.DocParam.AccNbrActual = CInt(newDoc.AccNbr)
            End If

            ' For central numbering, the shared DocInvNumbering row that matches the key gets this
            ' document's number as CurrentNbr and is saved immediately. A null key becomes
            ' Guid.Empty through GetValueOrDefault.
            If newDoc.DocParam.DocNbrCentral And Not Object.Equals(newDoc.DocParam.DocNbrKey, Guid.Empty) Then
                Dim number As DocInvNumbering = (From DocInvNbr As DocInvNumbering In Me.App.InvoiceManager.DocInvNumberings
                                                 Where DocInvNbr.Key = newDoc.DocParam.DocNbrKey.GetValueOrDefault).FirstOrDefault
                If number IsNot Nothing Then
                    number.CurrentNbr = CInt(newDoc.DocNr)
                    number.Save(False)
                End If
            End If

            ' Same central update for the invoice number series.
            If newDoc.DocParam.InvNbrCentral And Not Object.Equals(newDoc.DocParam.InvNbrKey, Guid.Empty) Then
                Dim number As DocInvNumbering = (From DocInvNbr As DocInvNumbering In Me.App.InvoiceManager.DocInvNumberings
                                                 Where DocInvNbr.Key = newDoc.DocParam.InvNbrKey.GetValueOrDefault).FirstOrDefault
                If number IsNot Nothing Then
                    number.CurrentNbr = CInt(newDoc.InvNbr)
                    number.Save(False)
                End If
            End If

            ' Same central update for the account number series.
            If newDoc.DocParam.AccNbrCentral AndAlso Not Object.Equals(newDoc.DocParam.AccNbrKey, Guid.Empty) Then
                Dim number As DocInvNumbering = (From DocInvNbr As DocInvNumbering In Me.App.InvoiceManager.DocInvNumberings
                                                 Where DocInvNbr.Key = newDoc.DocParam.AccNbrKey.GetValueOrDefault).FirstOrDefault
                If number IsNot Nothing Then
                    number.CurrentNbr = CInt(newDoc.AccNbr)
                    number.Save(False)
                End If
            End If

            ' Source, biller address and IBAN are taken from the parameter set and override
            ' whatever the dialog held.
            newDoc.DocSourceKey = newDoc.DocParam.DocSourceKey
            newDoc.BillerAddressKey = newDoc.DocParam.BillerAddressKey
            newDoc.IBANNumber = newDoc.DocParam.IBANNumber
        End If

        ' A plain new document gets its four individual text fields cleared and refilled, first
        ' from the invoice address and then from the parameter set. A copy keeps the texts of its
        ' source.
        If Not Api.Invoice.DocHdrCopyExtensions.CopyInProgress Then
            newDoc.IndInvoiceTxtxT1 = ""
            newDoc.IndInvoiceTxtxT2 = ""
            newDoc.IndInvoiceTxtxB1 = ""
            newDoc.IndInvoiceTxtxB2 = ""

            newDoc.TakeTextsFromInvAdr()
            newDoc.TakeTextsFromDocParam()
        End If


        ' The parameter set with its updated counters is saved before the document. With no
        ' DocParam the null-conditional skips that save.
        newDoc.DocParam?.Save(False)
        newDoc.Save(False)
        ' Assigned while AddNewInProgress is still True, so CurrentChanged does not interfere.
        Me.SelDoc = newDoc

        InvoiceViewModel.AddNewInProgress = False
        ' Called again after the flag is cleared, so the refresh also happens when the setter saw
        ' the same document and skipped SelDocChanged.
        Me.SelDocChanged()
        DocHdrCopyExtensions.CopyInProgress = False
        Return True
    End Function

    ''' <summary>
    ''' Saves the source first. If that works, the copy is numbered, added to the list and passed
    ''' through CreateNewDoc, which shows the dialog. After a confirmed creation the invoice window
    ''' opens.
    ''' </summary>
    Public Sub CopyDoc()
        If Me.SelDoc IsNot Nothing Then
            DocHdrCopyExtensions.CopyInProgress = True
            If DataUIHelper.TrySave(Me.SelDoc, InvoiceStrings.InvoiceWindowTitle, True, True, False) Then
                Dim newDoc As DocHdr = Me.SelDoc.CopyDocHdr()
                newDoc.GetDocInvNumbers()
                ' The copy is added only when ItemsSource is a DocHdrs collection. Otherwise no
                ' copy is created.
                Dim docHdrs As DocHdrs = TryCast(Me.ItemsSource, DocHdrs)
                If docHdrs IsNot Nothing Then
                    docHdrs.Add(newDoc)
                    If Me.CreateNewDoc(newDoc) Then
                        Me.OpenDocument()
                    End If
                End If
            End If
        End If
    End Sub

    Friend Sub OpenDocument()
        WindowsManager.OpenWindow(Of InvoiceWindow)(Me, False, "", Nothing, Nothing)
    End Sub
#End Region

#Region "MainWindow Commands"
    ''' <summary>
    ''' List navigation drives SelDoc, except while a document is being created, when the new row
    ''' would otherwise be selected early.
    ''' </summary>
    Private Sub InvoiceViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles MyBase.CurrentChanged
        If AddNewInProgress Then Return
        Me.SelDoc = CType(Me.Current, DocHdr)
    End Sub

    ''' <summary>
    ''' Returns False when the list is not a DocHdrs collection. Otherwise it adds a row dated today
    ''' with the default type and parameter set, then hands it to CreateNewDoc.
    ''' </summary>
    Public Overrides Function CreateNew() As Boolean
        Dim docHdrs As DocHdrs = TryCast(Me.ItemsSource, DocHdrs)
        If docHdrs Is Nothing Then Return False
        AddNewInProgress = True
        Dim newDoc As DocHdr = docHdrs.AddNew()
        newDoc.InvDate = DateTime.Today
        newDoc.DocTypeKey = Me.GetDefaultDocTypeKey()
        newDoc.DocParamKey = Me.GetDefaultDocParamKey()
        ' A parameter set whose accounting ranges fail CheckAccRanges blocks creation. The message
        ' asks the user to fix the ranges, the row is rolled back and the flag is cleared.
        If newDoc.DocParam IsNot Nothing AndAlso newDoc.DocParam.CheckAccRanges() = False Then
            Dim errorMsg As String = $"Die Buchhaltungsbereiche für ""{newDoc.DocParam.Name}"" sind 0. Bitte ändern Sie die Bereiche, bevor Sie eine neue Rechnung erstellen."
            MessageBox.Show(errorMsg, "Keine gültigen Bereiche", MessageBoxButton.OK, MessageBoxImage.Error)
            AddNewInProgress = False
            newDoc.Cancel()
            Return False
        End If
        ' CreateNewDoc clears AddNewInProgress whether it succeeds or not.
        Dim result As Boolean = Me.CreateNewDoc(newDoc)
        If result Then
            If Me.InvoiceDetailsViewModel Is Nothing Then Return result
            ' A successfully created document starts with one empty position line.
            Me.InvoiceDetailsViewModel.AddNewPosition(LineType.Position, Nothing, False)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Completed documents count as saved without writing anything. Otherwise the data is checked,
    ''' the QR reference rebuilt, the accounting delivery mark cleared and the document stored.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If Me.SelDoc Is Nothing Then
            Return False
        ElseIf Me.SelDoc.InvCompleted Then
            Return True
        End If
        Dim result As Boolean = False
        If DataUIHelper.CheckData(Me.SelDoc, InvoiceStrings.InvoiceWindowTitle, False, False) Then
            UIHelper.SetWaitCursor()
            CreateQrReference()
            ' Every save through this method drops any earlier accounting delivery mark and its
            ' date.
            Me.SelDoc.AccDelivered = False
            Me.SelDoc.AccDeliveredDate = Nothing
            result = Me.SelDoc.Save(False)
            UIHelper.RemoveWaitCursor()
            ' Also clears any WPF override cursor that RemoveWaitCursor may leave in place.
            Mouse.OverrideCursor = Nothing
        End If
        Return result
    End Function

    ''' <summary>
    ''' With more than one item selected, it confirms once and deletes the items as a batch.
    ''' Otherwise it deletes SelDoc with the standard message.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If Me.SelDoc Is Nothing Then
            Return False
        ElseIf SelectedDocs IsNot Nothing AndAlso SelectedDocs.Count > 1 Then
            If MessageBox.Show($"Sind Sie sicher, dass Sie die {SelectedDocs.Count} ausgewählten Rechnungen löschen wollen?",
                               "Löschen Bestätigung", MessageBoxButton.YesNo, MessageBoxImage.Exclamation) = MessageBoxResult.No Then
                Return False
            End If

            ' The selection is copied into a list first, because deleting could change the
            ' collection that For Each is running over.
            Dim docDtoDelete As New List(Of DocHdr)
            For Each item As Object In SelectedDocs
                docDtoDelete.Add(TryCast(item, DocHdr))
            Next item

            ' Goes through the list from the end. Items that are not DocHdr become Nothing and are
            ' skipped. Each parameter set is captured before its document is deleted and has its
            ' actual numbers checked afterwards.
            For i = docDtoDelete.Count - 1 To 0 Step -1
                Dim doc As DocHdr = docDtoDelete(i)
                If doc IsNot Nothing Then
                    Dim param As DocParam = doc.DocParam
                    If DataUIHelper.TryDelete(doc) Then
                        param?.CheckActualNumbers(True)
                    End If
                End If
            Next i
            ' The batch path returns True even when some TryDelete calls failed.
            Return True
        End If

        ' Number validation is turned off only around the delete. Finally restores it even if
        ' DeleteWithMsg throws.
        Me.SelDoc.DoNotValidateNumbers = True
        Dim docParam As DocParam = Me.SelDoc.DocParam
        Dim result As Boolean
        Try
            result = DataUIHelper.DeleteWithMsg(Me.SelDoc, InvoiceStrings.InvoiceWindowTitle)
        Finally
            Me.SelDoc.DoNotValidateNumbers = False
        End Try
        If result Then
            docParam?.CheckActualNumbers(True)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Rolls back unsaved changes on the selected document under a wait cursor.
    ''' </summary>
    Public Overrides Function Cancel() As Boolean
        If Me.SelDoc Is Nothing Then
            Return False
        End If
        UIHelper.SetWaitCursor()
        Me.SelDoc.Cancel()
        UIHelper.RemoveWaitCursor()
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Enabled only for a selected, editable document.
    ''' </summary>
    <DisplayName("Abzug löschen")>
    Public ReadOnly Property DeleteDeductionCommand As ICommand
        Get
            If _DeleteDeductionCommand Is Nothing Then
                _DeleteDeductionCommand = New UMRelayCommand(Me.GetType().Name, Sub() Me.DeleteDeduction(), Function()
                                                                                                                 If Me.SelDoc Is Nothing Then Return False
                                                                                                                 If IsViewOnly Then Return False
                                                                                                                 Return True
                                                                                                             End Function, "DeleteDeductionCommand")
            End If
            Return _DeleteDeductionCommand
        End Get
    End Property

    ''' <summary>
    ''' Resets every deduction field to empty or zero. The key change then clears the cached
    ''' deduction through the document's change notifications.
    ''' </summary>
    Friend Sub DeleteDeduction()
        If Me.SelDoc IsNot Nothing Then
            Me.SelDoc.InvDeductionKey = Guid.Empty
            Me.SelDoc.InvDeductionText = ""
            Me.SelDoc.InvDeductionPct = 0.0F
            Me.SelDoc.InvDeductionVatAmt = Decimal.Zero
            Me.SelDoc.InvDeductionVatCode = ""
        End If
    End Sub

    ''' <summary>
    ''' Enabled only for a selected, editable document.
    ''' </summary>
    <DisplayName("Zusatz löschen")>
    Public ReadOnly Property DeleteAdditionCommand As ICommand
        Get
            If _DeleteAdditionCommand Is Nothing Then
                _DeleteAdditionCommand = New UMRelayCommand(Me.GetType().Name, Sub() Me.DeleteAddition(), Function()
                                                                                                               If Me.SelDoc Is Nothing Then Return False
                                                                                                               If IsViewOnly Then Return False
                                                                                                               Return True
                                                                                                           End Function, "DeleteAdditionCommand")
            End If
            Return _DeleteAdditionCommand
        End Get
    End Property

    ''' <summary>
    ''' Resets every addition field to empty or zero.
    ''' </summary>
    Friend Sub DeleteAddition()
        If Me.SelDoc IsNot Nothing Then
            Me.SelDoc.InvAddKey = Guid.Empty
            Me.SelDoc.InvAddText = ""
            Me.SelDoc.InvAddPct = 0.0F
            Me.SelDoc.InvAddVatAmt = Decimal.Zero
            Me.SelDoc.InvAddVatCode = ""
        End If
    End Sub

    ''' <summary>
    ''' Always enabled. StartPrinting returns early when nothing is selected.
    ''' </summary>
    Public ReadOnly Property PrintCommand As ICommand
        Get
            If _Print Is Nothing Then
                _Print = New UMRelayCommand(Me.GetType().Name, Sub() Me.StartPrinting(), Function() True, "PrintCommand")
            End If
            Return _Print
        End Get
    End Property

    ''' <summary>
    ''' A failed save stops printing. With more than one document selected, each one is printed in
    ''' turn.
    ''' </summary>
    Friend Sub StartPrinting()
        If Me.SelDoc Is Nothing Then
            Return
        ElseIf Not Me.Save Then
            UIHelper.RemoveWaitCursor()
            Return
        End If

        ' Refreshes the QR reference of the selected document only, even on the batch path.
        Api.Invoice.QrReferenceExtension.UpdateQrReference(SelDoc)

        If SelectedDocs IsNot Nothing AndAlso SelectedDocs.Count > 1 Then
            ' These flags make the mail-dispatch warning and the printer-settings prompt appear at
            ' most once per batch, and the printer settings chosen at that prompt are reused for
            ' the following documents.
            Dim showOneTime As Boolean = False
            Dim show2Time As Boolean = False
            Dim docUsePrinterSettings As PrinterSettings = Nothing
            For Each itm As Object In SelectedDocs
                Dim objDoc As DocHdr = TryCast(itm, DocHdr)
                If objDoc.InvoiceDispatchMail AndAlso Not showOneTime Then
                    Dim result = MessageBox.Show(InvoiceStrings.MsgTextInvoiceDispatchEMail, InvoiceStrings.MsgTitleInvoiceDispatchEMail, MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No)
                    If result = MessageBoxResult.No Then
                        Return
                    End If
                    showOneTime = True
                End If
                ' Documents without a document type are skipped silently.
                If objDoc.DocType Is Nothing Then Continue For
                ' When the type's first-page print definition is missing, Yes lets the user pick
                ' printer settings, and cancelling that picker ends printing. No exits the loop,
                ' so the remaining documents are not printed.
                If Me.PrintDefsUsers.Find(objDoc.DocType.PrintFPageKey.GetValueOrDefault) Is Nothing AndAlso Not show2Time Then
                    Dim result = MessageBox.Show(InvoiceStrings.PrinterSettingsIsNotSet, InvoiceStrings.InvoiceWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Error)
                    If result = MessageBoxResult.Yes Then
                        docUsePrinterSettings = DocPreviewAndPrint.SelectPrinterSettings()
                        If docUsePrinterSettings Is Nothing Then
                            Return
                        End If
                        show2Time = True
                    Else
                        Exit For
                    End If
                End If
                ' The report variables are set per document right before it prints, so each
                ' printout uses its own key and numbers.
                objDoc.UpdateReportServerVariables()
                DocPreviewAndPrint.StartPrinting(objDoc, Me.PrintDefsUsers, show2Time, docUsePrinterSettings)
            Next
        Else
            ' The single-document path asks about mail dispatch and prints with the stored print
            ' definitions, with no printer override.
            If Me.SelDoc.InvoiceDispatchMail Then
                Dim result = MessageBox.Show(InvoiceStrings.MsgTextInvoiceDispatchEMail, InvoiceStrings.MsgTitleInvoiceDispatchEMail, MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No)
                If result = MessageBoxResult.No Then
                    Return
                End If
            End If
            Me.SelDoc.UpdateReportServerVariables()
            DocPreviewAndPrint.StartPrinting(Me.SelDoc, Me.PrintDefsUsers, False, Nothing)
        End If


    End Sub


    ''' <summary>
    ''' Always enabled. PreviewRepDoc checks the selection and document type itself.
    ''' </summary>
    Public ReadOnly Property PreviewRepDocCommand As ICommand
        Get
            If _PreviewRepDoc Is Nothing Then
                _PreviewRepDoc = New UMRelayCommand(Me.GetType().Name, Sub() Me.PreviewRepDoc(), Function() True, "PreviewRepDocCommand")
            End If
            Return _PreviewRepDoc
        End Get
    End Property

    ''' <summary>
    ''' Needs a selected document with a type and a successful save. The report is found by
    ''' resolving the type's ReportOri to a path and looking that path up on the report server.
    ''' </summary>
    Friend Sub PreviewRepDoc()
        If Me.SelDoc Is Nothing Then
            Return
        ElseIf Me.SelDoc.DocType Is Nothing Then
            Return
        ElseIf Not Me.Save Then
            UIHelper.RemoveWaitCursor()
            Return
        End If
        ' Set All Variables
        Api.Invoice.QrReferenceExtension.UpdateQrReference(SelDoc)
        Me.SelDoc.UpdateReportServerVariables()
        Dim reportFilePath As String = DocPreviewAndPrint.FindFilePath(Me.SelDoc.DocType.ReportOri)
        Dim report As Report = Me.App.ReportServer.Reports.FindbyPath(reportFilePath)
        DocPreviewAndPrint.PreviewRepDoc(Me.SelDoc, report)
    End Sub

    ''' <summary>
    ''' Always enabled. OpenBrowser saves first.
    ''' </summary>
    Public ReadOnly Property OpenBrowserCommand As ICommand
        Get
            If _OpenBrowser Is Nothing Then
                _OpenBrowser = New UMRelayCommand(Me.GetType().Name, Sub() Me.OpenBrowser(), Function() True, "OpenBrowserCommand")
            End If
            Return _OpenBrowser
        End Get
    End Property

    ''' <summary>
    ''' Save returns False when nothing is selected, so the browser opens only with a selected,
    ''' successfully saved document.
    ''' </summary>
    Friend Sub OpenBrowser()
        If Not Me.Save Then
            UIHelper.RemoveWaitCursor()
            Return
        End If
        QrReferenceExtension.UpdateQrReference(SelDoc)
        ' Each call opens a browser with a new InvoiceBrowserViewModel.
        WindowsManager.OpenWindow(Of InvoiceBrowserWindow)(New InvoiceBrowserViewModel(App, Nothing), False, "", Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Always enabled. LockDocument returns early without a selection.
    ''' </summary>
    Public ReadOnly Property LockDocumentCommand As ICommand
        Get
            If _LockDocument Is Nothing Then
                _LockDocument = New UMRelayCommand(Me.GetType().Name, Sub() Me.LockDocument(), Function() True, "LockDocumentCommand")
            End If
            Return _LockDocument
        End Get
    End Property

    ''' <summary>
    ''' Saves, asks for confirmation, then marks the document completed with a timestamp.
    ''' </summary>
    Private Sub LockDocument()
        If Me.SelDoc Is Nothing Then Return
        If Not Me.Save Then
            UIHelper.RemoveWaitCursor()
            Return
        End If
        ' Return if user chooses "No" in Messagebox, ask to continue LockDocument
        If MessageBox.Show("Sind Sie sicher, dass Sie das Dokument verrechnen wollen?",
                           "Verrechnen?",
                            MessageBoxButton.YesNo,
                            MessageBoxImage.Exclamation) = MessageBoxResult.No Then
            Return
        End If

        Me.SelDoc.InvCompleted = True
        Me.SelDoc.InvCompleteDate = DateTime.Now
        ' Saves through SelDoc directly, because Me.Save returns early for completed documents and
        ' would skip writing the lock.
        Me.SelDoc.Save(False)
    End Sub

    Public ReadOnly Property SendMailCommand As ICommand
        Get
            If _SendMail Is Nothing Then
                ' Enabled only while a document is selected.
                _SendMail = New UMRelayCommand(Me.GetType().Name, Sub() Me.SendMail(), Function() Me.SelDoc IsNot Nothing, "SendMailCommand")
            End If
            Return _SendMail
        End Get
    End Property

    ''' <summary>
    ''' Saves, exports the invoice to a temporary PDF and opens a new mail with it attached.
    ''' </summary>
    Private Sub SendMail()
        If Me.SelDoc Is Nothing Then
            Return
        ElseIf Me.SelDoc.DocType Is Nothing Then
            Return
        ElseIf Not Me.Save Then
            UIHelper.RemoveWaitCursor()
            Return
        End If

        ' Set All Variables
        Api.Invoice.QrReferenceExtension.UpdateQrReference(SelDoc)
        Ixtelix.Windows.Tools.UIServices.SetBusyState()
        Me.SelDoc.UpdateReportServerVariables()

        Dim reportFilePath As String = DocPreviewAndPrint.FindFilePath(Me.SelDoc.DocType.ReportOri)
        Dim report As Report = Me.App.ReportServer.Reports.FindbyPath(reportFilePath)
        ' Uses a fixed subfolder of the user's temp path, created if missing. The file name
        ' depends only on InvNbr, so mailing the same invoice again overwrites the earlier export.
        Dim tempFolderInvoicePath As String = Path.Combine(Path.GetTempPath(), "AtEmailTemp")
        Directory.CreateDirectory(tempFolderInvoicePath)
        Dim tempFileInvoicePath As String = Path.Combine(tempFolderInvoicePath, $"Rechnung_{Me.SelDoc.InvNbr}.pdf")
        ' Export the Invoice as a Pdf to the temp Folder
        DocPreviewAndPrint.ExportToPdf(Me.SelDoc, report, tempFileInvoicePath)

        ' Define Address for Possible Emails
        Dim strAddressInvoice As String = ""
        ' The recipient comes from the InvDeliveryAddress mail address, with the InvAddress one as
        ' fallback.
        Dim strAddressDeliveryAdress As String = ""

        ' Check the DeliveryAddress and give it to the Variable
        Dim DeliveryAddress As Api.Address.Address = TryCast(Me.SelDoc.InvDeliveryAddress, Api.Address.Address)
        If DeliveryAddress IsNot Nothing Then
            strAddressDeliveryAdress = DeliveryAddress.InvMailAdresse
        End If

        ' Check the Invoice and give it to the Variable
        Dim InvoiceAddress As Api.Address.Address = TryCast(Me.SelDoc.InvAddress, Api.Address.Address)
        If InvoiceAddress IsNot Nothing Then
            strAddressInvoice = InvoiceAddress.InvMailAdresse
        End If

        ' If there is no Email Address give Variable the possible Email Address
        Dim strAddressToUse As String = strAddressDeliveryAdress
        ' Example: a blank delivery mail address with an invoice mail address set sends to the
        ' invoice address. When both are blank, the user is asked whether to create the mail
        ' anyway.
        If String.IsNullOrWhiteSpace(strAddressToUse) Then
            strAddressToUse = strAddressInvoice
        End If

        ' If there is no Email Address, ask to create an Email without adress
        If String.IsNullOrWhiteSpace(strAddressToUse) = False OrElse
           MessageBox.Show("Es ist keine Mailadresse definiert. Wollen Sie trotzdem das Mail erstellen?",
                            "Email Address Missing",
                            MessageBoxButton.YesNo,
                            MessageBoxImage.Exclamation) = MessageBoxResult.Yes Then

            ' Define the Email Subject and the Text
            Dim strEmailSubject As String = Me.SelDoc.DocType.EmailSubjectD
            ' Subject and body come from the document type. The mail is created only with a
            ' recipient or after the user confirms without one.
            Dim strEmailText As String = Me.SelDoc.DocType.EmailTextD
            ' Create a new Email
            Ixtelix.EMailUtility.EmailManager.CreateNewMail(strAddressToUse, "", strEmailSubject, strEmailText, tempFileInvoicePath)
        End If
    End Sub

    ''' <summary>
    ''' Enabled whenever the current filter differs from DEFAULT_FILTER. If ItemsSource is not a
    ''' DocHdrs, the comparison with Nothing is False, so the command stays enabled.
    ''' </summary>
    <DisplayName("Filter entfernen")>
    Public ReadOnly Property RemoveFilterCommand As ICommand
        Get
            If _RemoveFilter Is Nothing Then
                _RemoveFilter = New UMRelayCommand(Me.GetType().Name, Sub() Me.RemoveFilter(), Function()
                                                                                                    Dim docHdrs As DocHdrs = TryCast(Me.ItemsSource, DocHdrs)
                                                                                                    If docHdrs?.Filter = DEFAULT_FILTER Then Return False
                                                                                                    Return True
                                                                                                End Function, "RemoveFilterCommand")
            End If
            Return _RemoveFilter
        End Get
    End Property

    Private Sub RemoveFilter()
        ' Always loads a new collection, so ChangeItemsSource replaces the list.
        Me.ChangeItemsSource(GetItemSource(Me.App.InvoiceManager, DEFAULT_FILTER))

        Dim docHdrs As DocHdrs = TryCast(Me.ItemsSource, DocHdrs)
        ' When the list is empty or not a DocHdrs, the comparison yields False or Nothing and
        ' SelDoc is left as it was. Otherwise the first row is selected.
        If docHdrs?.Count > 0 Then
            Me.SelDoc = docHdrs.First
        End If
        Me.FilterInfo = Nothing
    End Sub

    Public ReadOnly Property GetPdfCommand As ICommand
        Get
            If _GetPdf Is Nothing Then
                _GetPdf = New UMRelayCommand(Me.GetType().Name, Sub() Me.GetPdf(), Function() True, "GetPdfCommand")
            End If
            Return _GetPdf
        End Get
    End Property

    ''' <summary>
    ''' Needs a selected document with a type and a successful save. It stops with a message if the
    ''' report cannot be found, and otherwise builds a file name and exports the report as a PDF.
    ''' </summary>
    Private Sub GetPdf()
        If Me.SelDoc Is Nothing Then
            Return
        ElseIf Me.SelDoc.DocType Is Nothing Then
            Return
        ElseIf Not Me.Save Then
            UIHelper.RemoveWaitCursor()
            Return
        End If
        ' Set All Variables
        Api.Invoice.QrReferenceExtension.UpdateQrReference(SelDoc)
        UIHelper.SetWaitCursor()
        Me.SelDoc.UpdateReportServerVariables()
        Dim reportFilePath As String = DocPreviewAndPrint.FindFilePath(Me.SelDoc.DocType.ReportOri)
        Dim report As Report = Me.App.ReportServer.Reports.FindbyPath(reportFilePath)
        If report Is Nothing Then
            UIHelper.RemoveWaitCursor()
            MessageBox.Show("Report file not found.", "", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        Dim fileName As String = ""
        ' Day stamp in the yyyyMMdd pattern appended to the file name.
        Dim fileExt As String = DateTime.Now.ToString("yyyyMMdd")
        ' Takes the invoice address full name without hyphens or dots, then passes it through
        ' ValidateFilename. Example: "Muster A.G.-Nord" becomes "Muster AGNord" before validation,
        ' and with DocNr 1042 the name becomes that text, then "_1042_" and the day stamp. With no
        ' invoice address the name part is empty.
        Dim adrName As String = Ixtelix.Core.FileExtensions.ValidateFilename(If(Me.InvoiceAddress?.GetFullName(False), "").Replace("-", "").Replace(".", ""), False, ChrW(0))
        fileName &= $"{adrName}_{Me.SelDoc.DocNr}_{fileExt}"
        ' Only the base file name is passed. The report helper decides where the PDF goes.
        CrRepHelpers.GetRptAsPdf(report, fileName)
        UIHelper.RemoveWaitCursor()
    End Sub

    Public ReadOnly Property CopyCommand As ICommand
        Get
            If _Copy Is Nothing Then
                _Copy = New UMRelayCommand(Me.GetType().Name, Sub() Me.Copy(), Function() True, "CopyCommand")
            End If
            Return _Copy
        End Get
    End Property

    ''' <summary>
    ''' Same path as CopyDoc.
    ''' </summary>
    Private Sub Copy()
        Me.CopyDoc()
    End Sub

    Public ReadOnly Property SearchDetailsCommand As ICommand
        Get
            If _SearchDetails Is Nothing Then
                _SearchDetails = New UMRelayCommand(Me.GetType().Name, Sub() Me.SearchDetails(), Function() True, "SearchDetailsCommand")
            End If
            Return _SearchDetails
        End Get
    End Property

    Private Sub SearchDetails()

    End Sub
    Public ReadOnly Property InternetCommand As ICommand
        Get
            If _Internet Is Nothing Then
                _Internet = New UMRelayCommand(Me.GetType().Name, Sub() Me.Internet(), Function() True, "InternetCommand")
            End If
            Return _Internet
        End Get
    End Property

    Private Sub Internet()

    End Sub
    ''' <summary>
    ''' Always raises CloseDocDetailBrowser first. It then selects the header of the picked line if
    ''' that header is in the current list; a header hidden by the filter leaves the selection
    ''' unchanged.
    ''' </summary>
    Private Sub InvoiceDetailsBrowser_OnItemSelected(docDetail As DocDetail)
        RaiseEvent CloseDocDetailBrowser()

        If docDetail IsNot Nothing Then
            Dim docHdr As DocHdr = CType(ItemsSource, DocHdrs).FindItem("Key", docDetail.DocHdrKey)
            If docHdr IsNot Nothing Then
                Me.SelDoc = docHdr
            End If
        End If
    End Sub
    ''' <summary>
    ''' Raised on every pick in the details browser, before the selection moves.
    ''' </summary>
    Public Event CloseDocDetailBrowser As CloseDocDetailBrowserEventHandler

    ''' <summary>
    ''' Adds dependent notifications. SelDoc raises IsViewOnly, which again raises both lock flags,
    ''' so each lock flag is notified twice per selection change. InvoiceAddress clears and notifies
    ''' DeliveryAddress.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional ByVal propertyName As String = Nothing)
        Select Case propertyName
            Case NameOf(Me.SelDoc)
                Me.OnPropertyChanged(NameOf(Me.IsViewOnly))
                Me.OnPropertyChanged(NameOf(Me.IsLockBillingDocEnabled))
                Me.OnPropertyChanged(NameOf(Me.IsLockDocEnabled))
            Case NameOf(Me.IsViewOnly)
                Me.OnPropertyChanged(NameOf(Me.IsLockBillingDocEnabled))
                Me.OnPropertyChanged(NameOf(Me.IsLockDocEnabled))
            Case NameOf(Me.InvoiceAddress)
                Me._deliveryAddress = Nothing
                Me.OnPropertyChanged(NameOf(Me.DeliveryAddress))
        End Select
        ' The named property is raised after its dependents, so its listeners see the dependent
        ' values already announced.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Called by Save. Errors while building the reference are shown in a message box and not
    ''' passed on, so the save continues with the previous VESRCode.
    ''' </summary>
    Private Sub CreateQrReference()
        Try
            ' QrReference nur neu erstellen, wenn das Dokument nicht verrechnet ist.
            If Me.SelDoc.InvCompleted Then Return

            Dim QrReference = Api.Invoice.QrReferenceExtension.CreateQrReference(SelDoc)
            SelDoc.VESRCode = QrReference
        Catch ex As Exception
            MessageBox.Show(ex.Message, InvoiceStrings.InvoiceWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try
    End Sub

End Class
