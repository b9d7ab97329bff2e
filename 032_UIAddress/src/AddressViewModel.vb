' Backs an address editing window: it holds the current address and keeps the base class's Current
' item, two child view models and the invoice manager in step with it. Changing the address,
' through the property setter or through the base CurrentChanged event, runs
' CurrentAddressChanged. That method drops the cached object-item and waste-data lists, so their
' getters reload them filtered by the new key on the next read. Save checks the invoice mail
' settings and the data before writing, then refreshes the lists and re-copies the address into
' the selected document of an open invoice window. Commands are created once on first read and
' cached; they add or remove the address's category, group, marketing, price-list and contact
' mail-code rows, show the address on a map, open its website or start a mail.
Imports System.ComponentModel
Imports System.Windows 
Imports System.Windows.Controls 
Imports System.Windows.Input
Imports System.Text
Imports System.Linq
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports UI.Common
Imports UI.CrmDms
Imports UI.Parts
Imports UI.ContainersCleaning
Imports Api
Imports Api.Address
Imports Api.AppSettings
Imports Api.Parts
Imports Api.Balance
Imports Api.CrmDms
Imports Api.Invoice
Imports Api.ContainersCleaning
Imports Ixtelix
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Maps
Imports Ixtelix.Maps.Api
Imports Ixtelix.EMailUtility
 

''' <summary>
''' The address list passed to the base constructor is the collection that the inherited Current and
''' ItemsSource navigate; CreateNew casts ItemsSource back to Addresses.
''' </summary>
Public Class AddressViewModel 
    Inherits MainViewModel

#Region "private"

    Private ReadOnly _app As Api.Application
    Private ReadOnly _addressToursViewModel As  AddressToursViewModel
    Private ReadOnly _crmDmsViewModel As CrmDmsViewModel

    ''' <summary>
    ''' Cached current address; while it is Nothing the CurrentAddress getter falls back to the base
    ''' Current item.
    ''' </summary>
    Private _currentAddress As Api.Address.Address  
    ''' <summary>
    ''' Built lazily by ObjectItemsByAdr and set back to Nothing on every address change, so it
    ''' always belongs to the address it was loaded for.
    ''' </summary>
    Private _ObjectItemsByAdr As ObjectItems
    ''' <summary>
    ''' Built lazily by WasteDatas and cleared together with _ObjectItemsByAdr in
    ''' CurrentAddressChanged.
    ''' </summary>
    Private _wasteDatas As WasteDatas
    ''' <summary>
    ''' Selected tab of the window; SendMail handles only tab 0 (address) and tab 2 (contact).
    ''' </summary>
    Private _selTabIndex As Integer
    ''' <summary>
    ''' Contact that SendMail addresses when tab 2 is selected.
    ''' </summary>
    Private _selContact As Contact 
    Public WinName As String

#End Region

#Region "Ctor"

    ''' <summary>
    ''' The child view models must exist before GetLastAdr runs, because setting CurrentAddress
    ''' there runs CurrentAddressChanged, which writes to both of them. The two explicit assignments
    ''' afterwards cover the case where no stored address was found and the setter never fired.
    ''' </summary>
    Public Sub New( ByVal app As Api.Application)
        MyBase.New(app.AddressManager.Addresses )
        If app Is Nothing Then Throw New ArgumentNullException("app")

        _app = app

        ' Both managers are cached before any address is chosen, because the lazy list getters
        ' read them.
        _PartsManager = _app.PartsManager
        Me._BalanceManager = _app.BalanceManager

        _addressToursViewModel = New AddressToursViewModel(_app)
        _crmDmsViewModel = New CrmDmsViewModel(_app)

        GetLastAdr()
        _addressToursViewModel.CurrentAddress = CurrentAddress

        _crmDmsViewModel.CurrentAddress = Me.CurrentAddress 

        If Not Me.CurrentAddress Is Nothing Then
            app.InvoiceManager.SelectedAdrKey = Me.CurrentAddress.Key
        End If

    End Sub

#End Region 'Ctor

#Region "Public"

    Public ReadOnly Property App() As Api.Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Me.App.AddressManager
        End Get
    End Property


    Private _PartsManager As PartsManager
    Public ReadOnly Property PartsManager() As PartsManager
        Get
            Return Me._PartsManager
        End Get
    End Property

    Private _BalanceManager As BalanceManager
    Public ReadOnly Property BalanceManager() As BalanceManager
        Get
            Return Me._BalanceManager
        End Get
    End Property

    ''' <summary>
    ''' The getter caches the base Current on first read without raising change notifications. The
    ''' setter ignores a value that Object.Equals finds equal, including Nothing replacing Nothing,
    ''' so reloads happen only on a real change.
    ''' </summary>
    Public Property CurrentAddress() As Api.Address.Address
        Get
            If _currentAddress Is Nothing Then
                _currentAddress = CType(Me.Current, Api.Address.Address)
            End If

            Return _currentAddress
        End Get
        Set(ByVal value As Api.Address.Address)
            If Not Object.Equals(_currentAddress, value) Then
                _currentAddress = value
                CurrentAddressChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property AddressToursViewModel() As AddressToursViewModel
        Get
            Return _addressToursViewModel
        End Get
    End Property

    Public ReadOnly Property CrmDmsViewModel() As CrmDmsViewModel
        Get
            Return _crmDmsViewModel
        End Get
    End Property

    ''' <summary>
    ''' Raises PropertyChanged only when the index changes; SendMailCommand's CanExecute reads this
    ''' value.
    ''' </summary>
    Public Property SelTabIndex() As Integer
        Get
            Return _selTabIndex
        End Get
        Set(ByVal value As Integer)
            If _selTabIndex <> value Then
                _selTabIndex = value
                OnPropertyChanged("SelTabIndex")
            End If
        End Set
    End Property

    Public Property SelContact() As Contact
        Get
            Return _selContact
        End Get
        Set(ByVal value As Contact)
            If Not Object.Equals(_selContact, value) Then
                _selContact = value
                OnPropertyChanged("SelContact")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing while no address is current. Otherwise it loads the object items once,
    ''' filtered by GetObjectItemsFilterStr and sorted by ObjectIDMan, and keeps them until
    ''' CurrentAddressChanged clears the cache.
    ''' </summary>
    Public ReadOnly Property ObjectItemsByAdr() As ObjectItems
        Get
            If Me.CurrentAddress Is Nothing Then
                Return Nothing
            End If
            If _ObjectItemsByAdr Is Nothing Then
                _ObjectItemsByAdr = New ObjectItems(Me.PartsManager, True)
                _ObjectItemsByAdr.Select(GetObjectItemsFilterStr(Me.CurrentAddress.Key), "ObjectIDMan")
            End If

            Return _ObjectItemsByAdr
        End Get
    End Property

    ''' <summary>
    ''' The key is compared with Nothing, which for a Guid means Guid.Empty, so an empty key gives
    ''' Nothing instead of a filter. For key k the result is "(PlaceAdrKey = 'k')OR (OwnerAdrKey =
    ''' 'k')OR (InvoiceAdrKey = 'k')OR (SupKey = 'k')", so an item matches when any of the four
    ''' columns refers to the address.
    ''' </summary>
    Private Shared Function GetObjectItemsFilterStr(adrKey As Guid) As String

        If adrKey = Nothing Then Return Nothing
        Dim s As New StringBuilder
        s.Append("(PlaceAdrKey = '" & adrKey.ToString() & "')")
        s.Append("OR (OwnerAdrKey = '" & adrKey.ToString() & "')")
        s.Append("OR (InvoiceAdrKey = '" & adrKey.ToString() & "')") 'set to nothing after INV deleted 
        s.Append("OR (SupKey = '" & adrKey.ToString() & "')")  'set to nothing after Sup deleted
        Return s.ToString
    End Function

    ''' <summary>
    ''' The collection is created even without a current address, in which case no Select is run on
    ''' it. With key k the filter becomes "(InvAdressKey = 'k' OR PlaceAdressKey = 'k') AND (Deleted
    ''' = 0)". The rows are ordered newest first by the bracketed Date column, then by Time.
    ''' </summary>
    Public ReadOnly Property WasteDatas() As WasteDatas
        Get
            If _wasteDatas Is Nothing Then
                Dim sb As StringBuilder = New StringBuilder

                _wasteDatas = New WasteDatas(Me.BalanceManager, True)
                If Not CurrentAddress Is Nothing Then
                    sb.Append("(InvAdressKey = '" & CurrentAddress.Key.ToString() & "'")
                    sb.Append(" OR PlaceAdressKey = '" & CurrentAddress.Key.ToString() & "')")
                    sb.Append(" AND (Deleted = 0)")
                    If sb.Length = 0 Then
                        Return Nothing
                    End If
                    _wasteDatas.Select(sb.ToString(), "[Date] DESC, [Time] DESC")
                End If

            End If
            Return _wasteDatas
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Looks up the address stored in the LastSelectedAddress setting; if it is not in the list,
    ''' the current address is left as it was.
    ''' </summary>
    Private Sub GetLastAdr()
        Dim LastAddr As Api.Address.Address = AddressManager.Addresses.Find(Settings.Default.LastSelectedAddress)
        If Not LastAddr Is Nothing Then
            CurrentAddress = LastAddr
        End If
    End Sub

    ''' <summary>
    ''' Base Current is assigned first. If that raises CurrentChanged, the handler writes back the
    ''' same object, which the setter's equality check ignores, so no loop forms. Clearing the
    ''' caches and then raising PropertyChanged makes bindings read the lazy getters again, which
    ''' rebuild the lists for the new key. Save calls this too, so the lists reload after writing.
    ''' </summary>
    Friend Sub CurrentAddressChanged()
        Me.Current = Me._currentAddress
        OnPropertyChanged("CurrentAddress")
        Me._ObjectItemsByAdr = Nothing
        OnPropertyChanged("ObjectItemsByAdr")
        Me._wasteDatas = Nothing
        OnPropertyChanged("WasteDatas")

        AddressToursViewModel.CurrentAddress = Me.CurrentAddress

        CrmDmsViewModel.CurrentAddress = Me.CurrentAddress

    End Sub

    ''' <summary>
    ''' Does nothing for Nothing. The window's main control gets the item found by ObjectIDMan in
    ''' the application-wide PartsManager list, not the instance from the filtered ObjectItemsByAdr
    ''' list.
    ''' </summary>
    Friend Sub OpenObjectItemWin(ByVal selObjectItem As ObjectItem)
        If selObjectItem Is Nothing Then Return

        With CType(App.WinService.OpenWindow("ObjectItemsWindow", New ObjectItemsViewModel(App), 0), ObjectItemsWindow)
            .ctrlObjectItemsMain.Current = App.PartsManager.ObjectItems.Find(selObjectItem.ObjectIDMan)
        End With

    End Sub

    ''' <summary>
    ''' The matching rows are copied into a list with ToList before any is deleted, so deleting does
    ''' not change the collection being enumerated. Only rows whose Error equals one of the two
    ''' codes are removed, which drops rows left unfinished by an earlier add. Every grid item is
    ''' cast to DataRowObject.
    ''' </summary>
    Friend Sub DeleteEmptyEntries(ByVal dg As DataGrid)
        For Each itm In (From itm2 As Object In dg.Items Where String.Equals(CType(itm2, DataRowObject).Error, Api.Address.AddressStrings.ErrorCodeCanNotBeEmpty) _
                         OrElse String.Equals(CType(itm2, DataRowObject).Error, Api.Address.AddressStrings.ErrorMustSelectPriceLlist)).ToList()
            CType(itm, DataRowObject).Delete()
        Next
    End Sub


    ''' <summary>
    ''' Disposes only the fields that were created and sets each to Nothing, then lets the base
    ''' class run its own disposal last.
    ''' </summary>
    Protected Overrides Sub OnDispose()

        If Not _currentAddress Is Nothing Then
            _currentAddress.Dispose()
            _currentAddress = Nothing
        End If

        If Not _ObjectItemsByAdr Is Nothing Then
            _ObjectItemsByAdr.Dispose()
            _ObjectItemsByAdr = Nothing
        End If

        If Not _wasteDatas Is Nothing Then
            _wasteDatas.Dispose()
            _wasteDatas = Nothing
        End If

        MyBase.OnDispose()
    End Sub

    ''' <summary>
    ''' Finds the first open window whose type full name matches the invoice window and reads the
    ''' SelDoc property from its DataContext by reflection. If any step yields Nothing or the value
    ''' is not a DocHdr, nothing happens. Otherwise the address is copied into the document header,
    ''' which is then saved.
    ''' </summary>
    Private Sub ResetInvoiceAddresses()
        Dim win = (From w As Window In WindowsManager.ListOfOpenedWindows Where w.GetType().FullName.Equals("UI.Invoice.InvoiceWindow")).FirstOrDefault
        If Not win Is Nothing Then
            Dim obj As Object = win.DataContext
            If Not obj Is Nothing Then
                Dim selInvc2 = obj.GetType().GetProperty("SelDoc")
                If Not selInvc2 Is Nothing Then
                    Dim invc2 As DocHdr = TryCast(selInvc2.GetValue(obj), DocHdr)

                    If Not invc2 Is Nothing Then
                        invc2.CopyAdrToDocHdr()
                        invc2.Save(False)
                    End If
                End If
            End If
        End If
    End Sub


#End Region 'Methods

#Region "Event Handler"


    ''' <summary>
    ''' Runs when the base selection moves. It mirrors the new item into CurrentAddress and tells
    ''' the invoice manager the selected address key; when the new item is Nothing the key is left
    ''' unchanged.
    ''' </summary>
    Private Sub AddressViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles Me.CurrentChanged
        Me.CurrentAddress = CType(Me.Current, Api.Address.Address)
        If Not Me.CurrentAddress Is Nothing Then
            App.InvoiceManager.SelectedAdrKey = Me.CurrentAddress.Key
        End If
    End Sub

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Adds a new address to the bound Addresses list and makes it current; returns False only if
    ''' AddNew gave Nothing.
    ''' </summary>
    Public Overrides Function CreateNew() As Boolean
        Dim adr As Api.Address.Address = CType(ItemsSource, Addresses).AddNew
        Me.CurrentAddress = adr
        Return Not adr Is Nothing
    End Function

    ''' <summary>
    ''' Three checks run in order, and each failure shows a message and returns False without
    ''' saving. Mail billing needs a non-empty invoice mail address, a non-empty invoice mail value
    ''' must pass the mail format check, and then the general data check must pass. After a
    ''' successful save the lists reload, an open invoice document gets the new address data, and
    ''' the manager's marketing and category codes are reset.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If Me.CurrentAddress Is Nothing Then Return False

        If Me.CurrentAddress.BillingPathMail AndAlso String.IsNullOrEmpty(Me.CurrentAddress.InvMailAdresse) Then
            MessageBox.Show(AddressStrings.MsgInvEmailAddCantBeEmptyIfBillingPathMailIsChecked, _
                            AddressStrings.MsgTitleInvalidEMail, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        If Not String.IsNullOrEmpty(Me.CurrentAddress.InvMailAdresse) AndAlso Not StringValidation.IsEMailStringValid(Me.CurrentAddress.InvMailAdresses) Then
            MessageBox.Show(String.Format(AddressStrings.MsgWrongInvoiceEmailFormat, Me.CurrentAddress.InvMailAdresse), _
                            AddressStrings.MsgTitleInvalidEMail, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        If Not DataUIHelper.CheckData(Me.CurrentAddress, AddressStrings.AddressWindowTitle, False, False) Then Return False

        UIServices.SetBusyState()

        Dim ret As Boolean = Me.CurrentAddress.Save(False)
        If ret Then
            CurrentAddressChanged()
            ResetInvoiceAddresses()
            App.AddressManager.ResetMarketingAndCategoryCodes()

        End If
        Return ret

    End Function

    ''' <summary>
    ''' Rolls back the unsaved edits of the current address; returns False only when there is no
    ''' address.
    ''' </summary>
    Public Overrides Function Cancel() As Boolean
        If Me.CurrentAddress Is Nothing Then Return False
        Me.CurrentAddress.Cancel()
        Return True
    End Function

    ''' <summary>
    ''' Returns whatever DataUIHelper.DeleteWithMsg reports; False without calling it when no
    ''' address is current.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If Me.CurrentAddress Is Nothing Then Return False
        If DataUIHelper.DeleteWithMsg(Me.CurrentAddress, AddressStrings.AddressWindowTitle) Then
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Commands"

#Region "Open Google Map"
    ''' <summary>
    ''' The command is built on first access and reused afterwards. Its CanExecute is always True,
    ''' so OpenMap checks its own preconditions.
    ''' </summary>
    Dim _OpenMap As ICommand
    Public ReadOnly Property OpenMapCommand() As ICommand
        Get
            If (_OpenMap Is Nothing) Then
                _OpenMap = New UMRelayCommand(Me.GetType().Name,
                    Sub() OpenMap(),
                    Function() True, "OpenMapCommand")
            End If

            Return _OpenMap
        End Get
    End Property
  
    ''' <summary>
    ''' Needs a settings manager and a current address, otherwise it does nothing. A missing or
    ''' empty API key, or one that fails the online check, shows a message and stops before a map is
    ''' shown. A stored GeoPos takes precedence over locating by street, zip and place. The name
    ''' joins Name1 to Name3 with single spaces, so empty parts leave extra spaces. When the dialog
    ''' returns True, the shared MapsWindow.GeoPos is assigned to the address but not saved here.
    ''' </summary>
    Private Sub OpenMap()
        UIServices.SetBusyState()
        Dim vm = Me

        If Not vm Is Nothing AndAlso Not Me.App.AppSettingsManager Is Nothing AndAlso Not Me.CurrentAddress Is Nothing Then
            Dim googleapiKey = AppSettingsHelper.GetGoogleApiKey(Me.App.AppSettingsManager)
            If googleapiKey Is Nothing Or googleapiKey = "" Then
                MessageBox.Show(AddressStrings.MsgTextGoogleKeyNotFound, AddressStrings.AddressWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            If Not IsValidGoogleApiKey(googleapiKey) Then
                MessageBox.Show(AddressStrings.MsgInvalidAPIKey, AddressStrings.MsgTitleInvalidAPIKey, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            End If
            Dim strAPiKey As String = googleapiKey.ToString
            Dim mapwin As New MapsWindow() With {.KeyGMaps = strAPiKey}

            Dim strStrasse = CurrentAddress.Street
            Dim strPLZ = CurrentAddress.Zip
            Dim strOrt = CurrentAddress.Place
            Dim strName = String.Format("{0} {1} {2}", CurrentAddress.Name1, CurrentAddress.Name2, CurrentAddress.Name3)
            Dim strGeoPos As String = CurrentAddress.GeoPos

            If String.IsNullOrEmpty(strGeoPos) Then
                mapwin.SetAddress(strStrasse, strPLZ, strOrt, strName)
            Else
                mapwin.SetGeoPos(strStrasse, strPLZ, strOrt, strGeoPos, strName)
            End If

            mapwin.ShowDialog()

            If mapwin.DialogResult.Value Then
                Me.CurrentAddress.GeoPos = MapsWindow.GeoPos
            End If

        End If

    End Sub
    ''' <summary>
    ''' Sends a request to the Google Maps Geocoding API with the key and waits synchronously on the
    ''' results. It returns True only when the HTTP status is a success and the JSON "status" field
    ''' equals "OK". A non-success status, any other status value, or any exception, such as a
    ''' network error or a missing field, gives False.
    ''' </summary>
    Public Function IsValidGoogleApiKey(apiKey As String) As Boolean
        Try
            Using httpClient As New HttpClient()
                Dim uri As New Uri(String.Format("https://maps.googleapis.com/maps/api/geocode/json?address=1600+CA&key={0}", apiKey))
                Using response = httpClient.GetAsync(uri).Result

                    If response.IsSuccessStatusCode Then
                        Dim json = JObject.Parse(response.Content.ReadAsStringAsync().Result)
                        Dim status As String = json("status").ToString()
                        If status = "OK" Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try

        Return False
    End Function
#End Region

#Region "AdrToAdrCat"
    ''' <summary>
    ''' Category, group, marketing, price-list and mail-code commands share one pattern: the command
    ''' parameter is the target grid, or the selected row for removal, and CanExecute is False only
    ''' when that parameter is Nothing.
    ''' </summary>
    Dim _AddAdrToAdrCat As ICommand
    <DisplayName("Kategorie Hinzufügen")>
    Public ReadOnly Property AddAdrToAdrCatCommand() As ICommand
        Get
            If (_AddAdrToAdrCat Is Nothing) Then
                _AddAdrToAdrCat = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) AddAdrToAdrCat(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True), "AddAdrToAdrCatCommand")
            End If

            Return _AddAdrToAdrCat
        End Get
    End Property
    ''' <summary>
    ''' Removes unfinished rows first, so repeated clicks do not pile up empty links. The new link
    ''' is then tied to the current address key and selected, and the grid is focused so input can
    ''' start at once.
    ''' </summary>
    Private Sub AddAdrToAdrCat(ByVal dg As DataGrid)
        If Not dg Is Nothing Then
            If Not Me.CurrentAddress Is Nothing Then
                DeleteEmptyEntries(dg)
                Dim adrToAdrcat = Me.CurrentAddress.AdrToAdrCats.AddNew()
                adrToAdrcat.AdrKey = CurrentAddress.Key
                dg.SelectedItem = adrToAdrcat
                dg.TrySetFocusAndSelectCell()
            End If
        End If
    End Sub

    Dim _RemoveAdrToAdrCat As ICommand
    <DisplayName("Kategorie Entfernen")>
    Public ReadOnly Property RemoveAdrToAdrCatCommand() As ICommand
        Get
            If (_RemoveAdrToAdrCat Is Nothing) Then
                _RemoveAdrToAdrCat = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm) RemoveAdrToAdrCat(TryCast(itm, AdrToAdrCat)),
                    Function(itm) If(itm Is Nothing, False, True), "RemoveAdrToAdrCatCommand")
            End If

            Return _RemoveAdrToAdrCat
        End Get
    End Property

    ''' <summary>
    ''' Pending edits on the row are rolled back before it leaves the current address's collection.
    ''' </summary>
    Private Sub RemoveAdrToAdrCat(ByVal selItm As AdrToAdrCat)
        If Not selItm Is Nothing Then
            If selItm.HasChanges Then selItm.Cancel()
            Me.CurrentAddress.AdrToAdrCats.Remove(selItm)
        End If
    End Sub

#End Region

#Region "AdrToGroups"

    Dim _AddAdrToGroup As ICommand
    <DisplayName("Gruppen Hinzufügen")>
    Public ReadOnly Property AddAdrToGroupCommand() As ICommand
        Get
            If (_AddAdrToGroup Is Nothing) Then
                _AddAdrToGroup = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) AddAdrToGroup(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True), "AddAdrToGroupCommand")
            End If

            Return _AddAdrToGroup
        End Get
    End Property

    ''' <summary>
    ''' Same steps as AddAdrToAdrCat, with both checks joined into one condition.
    ''' </summary>
    Private Sub AddAdrToGroup(ByVal dg As DataGrid)
        If Not dg Is Nothing AndAlso Not Me.CurrentAddress Is Nothing Then
            DeleteEmptyEntries(dg)
            Dim adrToGroup = Me.CurrentAddress.AdrToGroups.AddNew()
            adrToGroup.AdrKey = CurrentAddress.Key
            dg.SelectedItem = adrToGroup
            dg.TrySetFocusAndSelectCell()
        End If
    End Sub

    Dim _RemoveAdrToGroup As ICommand
    <DisplayName("Gruppen Entfernen")>
    Public ReadOnly Property RemoveAdrToGroupCommand() As ICommand
        Get
            If (_RemoveAdrToGroup Is Nothing) Then
                _RemoveAdrToGroup = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm) RemoveAdrToGroup(TryCast(itm, AdrToGroup)),
                    Function(itm) If(itm Is Nothing, False, True), "RemoveAdrToGroupCommand")
            End If

            Return _RemoveAdrToGroup
        End Get
    End Property

    Private Sub RemoveAdrToGroup(ByVal selItm As AdrToGroup)
        If Not selItm Is Nothing Then
            If selItm.HasChanges Then selItm.Cancel()
            Me.CurrentAddress.AdrToGroups.Remove(selItm)
        End If
    End Sub

#End Region

#Region "AdrToMktg"

    Dim _AddAdrToMktg As ICommand
    <DisplayName("Marketing Codes Hinzufügen")>
    Public ReadOnly Property AddAdrToMktgCommand() As ICommand
        Get
            If (_AddAdrToMktg Is Nothing) Then
                _AddAdrToMktg = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) AddAdrToMktg(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True), "AddAdrToMktgCommand")
            End If

            Return _AddAdrToMktg
        End Get
    End Property

    ''' <summary>
    ''' Same steps as AddAdrToAdrCat, applied to the marketing-code links.
    ''' </summary>
    Private Sub AddAdrToMktg(ByVal dg As DataGrid)
        If Not dg Is Nothing AndAlso Not Me.CurrentAddress Is Nothing Then
            DeleteEmptyEntries(dg)
            Dim adrToMktg = Me.CurrentAddress.AdrToMktgs.AddNew()
            adrToMktg.AdrKey = CurrentAddress.Key
            dg.SelectedItem = adrToMktg
            dg.TrySetFocusAndSelectCell()
        End If
    End Sub

    Dim _RemoveAdrToMktg As ICommand
    <DisplayName("Marketing Codes Entfernen")>
    Public ReadOnly Property RemoveAdrToMktgCommand() As ICommand
        Get
            If (_RemoveAdrToMktg Is Nothing) Then
                _RemoveAdrToMktg = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm) RemoveAdrToMktg(TryCast(itm, AdrToMktg)),
                    Function(itm) If(itm Is Nothing, False, True), "RemoveAdrToMktgCommand")
            End If

            Return _RemoveAdrToMktg
        End Get
    End Property

    Private Sub RemoveAdrToMktg(ByVal selItm As AdrToMktg)
        If Not selItm Is Nothing Then
            If selItm.HasChanges Then selItm.Cancel()
            Me.CurrentAddress.AdrToMktgs.Remove(selItm)
        End If
    End Sub

#End Region

#Region "ContactMailCode"

    Dim _AddContToMailCode As ICommand
    <DisplayName("Mail Codes Hinzufügen")>
    Public ReadOnly Property AddContToMailCodeCommand() As ICommand
        Get
            If (_AddContToMailCode Is Nothing) Then
                _AddContToMailCode = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) AddContToMailCode(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True), "AddContToMailCodeCommand")
            End If

            Return _AddContToMailCode
        End Get
    End Property

    ''' <summary>
    ''' The contact comes from the grid's DataContext, not from SelContact, and the new mail-code
    ''' row gets that contact's key.
    ''' </summary>
    Private Sub AddContToMailCode(ByVal dg As DataGrid)
        If Not dg Is Nothing Then

            DeleteEmptyEntries(dg)

            Dim selCont As Contact = TryCast(dg.DataContext, Contact)
            Dim cont2MailCode = selCont.ContactToMailcodes.AddNew()
            cont2MailCode.ContactKey = selCont.Key
            dg.SelectedItem = cont2MailCode
            dg.TrySetFocusAndSelectCell()
        End If
    End Sub

    Dim _RemoveContToMailCode As ICommand
    <DisplayName("Mail Codes Entfernen")>
    Public ReadOnly Property RemoveContToMailCodeCommand() As ICommand
        Get
            If (_RemoveContToMailCode Is Nothing) Then
                _RemoveContToMailCode = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm) RemoveContToMailCode(TryCast(itm, ContactToMailcode)),
                    Function(itm) If(itm Is Nothing, False, True), "RemoveContToMailCodeCommand")
            End If

            Return _RemoveContToMailCode
        End Get
    End Property

    ''' <summary>
    ''' Removal goes through the row's own Contact, so a row without a Contact is only rolled back
    ''' and stays in place.
    ''' </summary>
    Private Sub RemoveContToMailCode(ByVal selItm As ContactToMailcode)
        If Not selItm Is Nothing Then
            If selItm.HasChanges Then selItm.Cancel()
            If Not selItm.Contact Is Nothing Then
                selItm.Contact.ContactToMailcodes.Remove(selItm)
            End If
        End If
    End Sub

#End Region

#Region "AdrPreise"

    Dim _AddAdrToPreis As ICommand
    <DisplayName("Preisliste Hinzufügen")>
    Public ReadOnly Property AddAdrToPreisCommand() As ICommand
        Get
            If (_AddAdrToPreis Is Nothing) Then
                _AddAdrToPreis = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(dg) AddAdrToPreis(TryCast(dg, DataGrid)),
                    Function(dg) If(dg Is Nothing, False, True), "AddAdrToPreisCommand")
            End If

            Return _AddAdrToPreis
        End Get
    End Property

    ''' <summary>
    ''' Also requires a price-list collection on the address. Unlike the other add commands it calls
    ''' BeginEdit, so the new row opens in edit mode. Rows flagged ErrorMustSelectPriceLlist are
    ''' among those cleared by DeleteEmptyEntries.
    ''' </summary>
    Private Sub AddAdrToPreis(ByVal dg As DataGrid)
        If Not dg Is Nothing AndAlso Not Me.CurrentAddress Is Nothing Then
            If Not Me.CurrentAddress.AdrToPriceLists Is Nothing Then
                DeleteEmptyEntries(dg)
                Dim adrToPriceList = Me.CurrentAddress.AdrToPriceLists.AddNew()
                adrToPriceList.AdrKey = CurrentAddress.Key
                dg.SelectedItem = adrToPriceList
                dg.TrySetFocusAndSelectCell()
                dg.BeginEdit()
            End If
        End If
    End Sub

    Dim _RemoveAdrToPreis As ICommand
    <DisplayName("Preise Entfernen")>
    Public ReadOnly Property RemoveAdrToPreisCommand() As ICommand
        Get
            If (_RemoveAdrToPreis Is Nothing) Then
                _RemoveAdrToPreis = New UMRelayCommand(Of Object)(Me.GetType().Name,
                    Sub(itm) RemoveAdrToPreis(TryCast(itm, AdrToPriceList)),
                    Function(itm) If(itm Is Nothing, False, True), "RemoveAdrToPreisCommand")
            End If

            Return _RemoveAdrToPreis
        End Get
    End Property

    ''' <summary>
    ''' Rolls back pending edits, then removes the row only when the address has a price-list
    ''' collection.
    ''' </summary>
    Private Sub RemoveAdrToPreis(ByVal selItm As AdrToPriceList)
        If Not selItm Is Nothing Then
            If selItm.HasChanges Then selItm.Cancel()
            If Not Me.CurrentAddress.AdrToPriceLists Is Nothing Then
                Me.CurrentAddress.AdrToPriceLists.Remove(selItm)
            End If
        End If
    End Sub

#End Region

#Region "Open HomePage"
    ''' <summary>
    ''' Enabled only when an address is current and its WebSite is non-blank and contains a dot, so
    ''' a value with no dot keeps the command disabled.
    ''' </summary>
    Dim _OpneHomePage As ICommand
    <DisplayName("Open Website")>
    Public ReadOnly Property OpneHomePageCommand() As ICommand
        Get
            If _OpneHomePage Is Nothing Then
                _OpneHomePage = New UMRelayCommand(Me.GetType().Name,
                   Sub() OpneHomePage(),
                   Function()
                       If CurrentAddress Is Nothing Then Return False
                       If String.IsNullOrWhiteSpace(CurrentAddress.WebSite) Then Return False
                       If Not CurrentAddress.WebSite.Contains(".") Then Return False
                       Return True
                   End Function, "OpneHomePageCommand")
            End If

            Return _OpneHomePage
        End Get
    End Property

    Private Sub OpneHomePage()
        UIHelper.SetWaitCursor()

        Dim urlCheck As RegularExpressions.Regex = New Text.RegularExpressions.Regex("https?:\/\/(www\.)?[-a-zA-Z0-9@:%._\+~#=]{1,256}\.[a-zA-Z0-9()]{1,6}\b([-a-zA-Z0-9()@:%_\+.~#?&//=]*)")

        Dim tmp As String = CurrentAddress.WebSite

        If Not urlCheck.IsMatch(tmp) Then
            tmp = String.Format("http://{0}", tmp)
        End If

        System.Diagnostics.Process.Start(tmp)

        UIHelper.RemoveWaitCursor()
    End Sub

#End Region


#Region "SendMail"

    ''' <summary>
    ''' Enabled on tab 0 with a current address or on tab 2 with a selected contact; every other tab
    ''' disables sending.
    ''' </summary>
    Dim _SendMail As ICommand
    Public ReadOnly Property SendMailCommand() As ICommand
        Get
            If _SendMail Is Nothing Then
                _SendMail = New UMRelayCommand(Me.GetType().Name,
                     Sub() SendMail(),
                    Function()
                        If Not (SelTabIndex = 0 OrElse SelTabIndex = 2) Then Return False
                        If SelTabIndex = 0 AndAlso CurrentAddress Is Nothing Then Return False
                        If SelTabIndex = 2 AndAlso SelContact Is Nothing Then Return False
                        Return True
                    End Function, "SendMailCommand")
            End If

            Return _SendMail
        End Get
    End Property

    ''' <summary>
    ''' On tab 0 the mail goes to the address's Email. On tab 2 it goes to the contact's Email, with
    ''' a salutation built from SLetter and Surname plus a comma, for example "X Y,". The salutation
    ''' is empty when the contact has no salutation code. A blank mail address shows a message and
    ''' returns without calling EmailManager.CreateNewMail.
    ''' </summary>
    Private Sub SendMail()
        UIServices.SetBusyState()

        Select Case SelTabIndex
            Case 0
                If String.IsNullOrWhiteSpace(CurrentAddress.Email) Then
                    MessageBox.Show(
                        String.Format("Es ist keine Mailadresse vorhanden.{0}Bitte erfassen Sie zuerst eine Mailadresse und versuchen Sie es erneut", vbNewLine),
                        AddressStrings.AddressWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If

                EmailManager.CreateNewMail(CurrentAddress.Email, "", "", "", "")
            Case 2

                Dim salut As String = ""
                If Not SelContact.SalutCode Is Nothing Then
                    salut = String.Format("{0} {1},", SelContact.SalutCode.SLetter, SelContact.Surname)
                End If

                If String.IsNullOrWhiteSpace(SelContact.Email) Then
                    MessageBox.Show(
                        String.Format("Es ist keine Mailadresse vorhanden.{0}Bitte erfassen Sie zuerst eine Mailadresse und versuchen Sie es erneut", vbNewLine),
                        AddressStrings.AddressWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If

                EmailManager.CreateNewMail(SelContact.Email, "", "", salut, "")
        End Select

    End Sub

#End Region


#End Region

End Class
