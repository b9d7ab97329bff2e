' Lets a user pick a category of host records, each carrying up to four tax references, narrow the
' records to those holding chosen old taxes, and replace those references with chosen new taxes
' before saving each record. SelectedTabIndex decides which host collection is loaded and cached
' per category, and which of the four tax slots are active through the IsCheckedFilterTax flags.
' FilterVAT fills each active slot's dropdown list with the taxes actually used by the loaded
' records. Search builds ConvertionItemsFiltered from the old-tax choices, and StartConversion
' rewrites and saves the records in SelectedItems, the host's shared ItemsForVatConvertion list.
' Tab 2 is special: it works on the third slot but takes its candidates and its old and new
' choices through the first-slot properties.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Input
Imports Api.Common
Imports Api.Financial
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class VatConverterViewModel : Inherits ViewModelBase
    Public Sub New(app As Api.Application)
        ' The constructor sets up the tab 0 state directly rather than through
        ' UpdateFullCollection, so _PartItemsFull stays empty and the first later visit to tab 0
        ' builds a fresh copy of Parts.
        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))

        _HostApp = app
        ' ConvertionItemsFiltered starts as the same instance as ConvertionItemsFull, so the view
        ' shows every part until a search runs.
        ConvertionItemsFull = New ObservableCollection(Of IVatConvertion)(app.PartsManager.Parts) 'Liste abrufen bevor man die View lädt
        ConvertionItemsFiltered = ConvertionItemsFull
        ' The four filtered-tax collections must exist before FilterVAT runs, since it only clears
        ' and refills them and never creates them; the flags match the tab 0 setup in
        ' UpdateFullCollection, with slots 1 and 2 active.
        _FilteredTaxes = New ObservableCollection(Of Tax)
        _IsCheckedFilterTax = True
        _FilteredTaxes2 = New ObservableCollection(Of Tax)
        _IsCheckedFilterTax2 = True
        _FilteredTaxes3 = New ObservableCollection(Of Tax)
        _IsCheckedFilterTax3 = False
        _FilteredTaxes4 = New ObservableCollection(Of Tax)
        _IsCheckedFilterTax4 = False
        ' With slots 1 and 2 active, this fills FilteredTaxes and FilteredTaxes2 from the parts'
        ' Tax1 and Tax2 values.
        FilterVAT()
    End Sub

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
#Region " ViewModel Specifics "

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Friend ReadOnly Property SelectedItems As ObservableCollection(Of IVatConvertion)
        Get
            ' Returns the host's own collection, so clearing it here, as the tab change and Close
            ' do, also empties it for the host.
            Return HostApp.ItemsForVatConvertion
        End Get
    End Property

    Public ReadOnly Property Taxes As Taxes
        Get
            ' This is the full tax list; FilterVAT maps each tax found on the records onto the
            ' matching entry of this list.
            Return HostApp.FinancialManager.Taxes
        End Get
    End Property

    ''' <summary>
    ''' The Old properties hold the tax each slot is searched for and replaced from; setting an
    ''' equal value, including Nothing over Nothing, raises no notification.
    ''' </summary>
    Public Property SelectedTaxOld As Tax
        Get
            Return _SelectedTaxOld
        End Get
        Set
            If Equals(_SelectedTaxOld, Value) Then Return
            _SelectedTaxOld = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTaxOld2 As Tax
        Get
            Return _SelectedTaxOld2
        End Get
        Set
            If Equals(_SelectedTaxOld2, Value) Then Return
            _SelectedTaxOld2 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTaxOld3 As Tax
        Get
            Return _SelectedTaxOld3
        End Get
        Set
            If Equals(_SelectedTaxOld3, Value) Then Return
            _SelectedTaxOld3 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTaxOld4 As Tax
        Get
            Return _SelectedTaxOld4
        End Get
        Set
            If Equals(_SelectedTaxOld4, Value) Then Return
            _SelectedTaxOld4 = Value
            OnPropertyChanged()
        End Set
    End Property

    ''' <summary>
    ''' The New properties hold the replacement tax per slot; StartConversion only writes a slot
    ''' whose New value is set.
    ''' </summary>
    Public Property SelectedTaxNew As Tax
        Get
            Return _SelectedTaxNew
        End Get
        Set
            If Equals(_SelectedTaxNew, Value) Then Return
            _SelectedTaxNew = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTaxNew2 As Tax
        Get
            Return _SelectedTaxNew2
        End Get
        Set
            If Equals(_SelectedTaxNew2, Value) Then Return
            _SelectedTaxNew2 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTaxNew3 As Tax
        Get
            Return _SelectedTaxNew3
        End Get
        Set
            If Equals(_SelectedTaxNew3, Value) Then Return
            _SelectedTaxNew3 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTaxNew4 As Tax
        Get
            Return _SelectedTaxNew4
        End Get
        Set
            If Equals(_SelectedTaxNew4, Value) Then Return
            _SelectedTaxNew4 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property IsAllSelected As Boolean
        Get
            Return _IsAllSelected
        End Get
        Set
            ' A real change reaches the OnPropertyChanged override, which pushes the value onto
            ' every filtered record through UpdateAllSelection.
            If _IsAllSelected = Value Then Return
            _IsAllSelected = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property SelectedTabIndex As Integer
        Get
            Return _selectedTabIndex
        End Get
        Set(value As Integer)
            ' A real change triggers the full reset and reload in the OnPropertyChanged override.
            If _selectedTabIndex = value Then Return
            _selectedTabIndex = value
            OnPropertyChanged()
        End Set
    End Property

    Public Property FilteredTaxes As ObservableCollection(Of Tax)
        Get
            Return _FilteredTaxes
        End Get
        Set
            ' These setters raise a notification on every assignment, but the class itself only
            ' clears and refills the instances made in the constructor, so the view sees updates
            ' through collection change events.
            _FilteredTaxes = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property FilteredTaxes2 As ObservableCollection(Of Tax)
        Get
            Return _FilteredTaxes2
        End Get
        Set
            _FilteredTaxes2 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property FilteredTaxes3 As ObservableCollection(Of Tax)
        Get
            Return _FilteredTaxes3
        End Get
        Set
            _FilteredTaxes3 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property FilteredTaxes4 As ObservableCollection(Of Tax)
        Get
            Return _FilteredTaxes4
        End Get
        Set
            _FilteredTaxes4 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property IsCheckedFilterTax As Boolean
        Get
            Return _IsCheckedFilterTax
        End Get
        Set
            ' The flags are set per tab by UpdateFullCollection and read by FilterVAT and Search
            ' to decide which slots take part.
            If _IsCheckedFilterTax = Value Then Return
            _IsCheckedFilterTax = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property IsCheckedFilterTax2 As Boolean
        Get
            Return _IsCheckedFilterTax2
        End Get
        Set
            If _IsCheckedFilterTax2 = Value Then Return
            _IsCheckedFilterTax2 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property IsCheckedFilterTax3 As Boolean
        Get
            Return _IsCheckedFilterTax3
        End Get
        Set
            If _IsCheckedFilterTax3 = Value Then Return
            _IsCheckedFilterTax3 = Value
            OnPropertyChanged()
        End Set
    End Property

    Public Property IsCheckedFilterTax4 As Boolean
        Get
            Return _IsCheckedFilterTax4
        End Get
        Set
            If _IsCheckedFilterTax4 = Value Then Return
            _IsCheckedFilterTax4 = Value
            OnPropertyChanged()
        End Set
    End Property

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Protected Overrides Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
        ' Side effects run before the base notification, so by the time listeners hear of a new
        ' SelectedTabIndex, the new category is already loaded and the old choices are cleared.
        Select Case propertyName
            Case NameOf(IsAllSelected)
                UpdateAllSelection()

            Case NameOf(SelectedTabIndex)
                ' The shared selection and the tax lists are emptied before the new category
                ' loads, so FilterVAT refills them only from the new records. The old and new
                ' choices are reset after loading because taxes from the previous tab may not
                ' appear in the new lists.
                SelectedItems.Clear()
                FilteredTaxes.Clear()
                FilteredTaxes2.Clear()
                FilteredTaxes3.Clear()
                FilteredTaxes4.Clear()
                ConvertionItemsFiltered = Nothing
                UpdateFullCollection()
                SelectedTaxOld = Nothing
                SelectedTaxOld2 = Nothing
                SelectedTaxOld3 = Nothing
                SelectedTaxOld4 = Nothing
                SelectedTaxNew = Nothing
                SelectedTaxNew2 = Nothing
                SelectedTaxNew3 = Nothing
                SelectedTaxNew4 = Nothing

        End Select

        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Compares counts only: with 5 filtered records and 4 in SelectedItems, IsAllSelected becomes
    ''' False. The flag keeps that change from reaching UpdateAllSelection, which would otherwise
    ''' untick all 5 records and wipe the 4 selections. ConvertionItemsFiltered must be set when
    ''' this is called.
    ''' </summary>
    Friend Sub UpdateAllSelected()
        If UpdatingAllSelInProgress Then Return
        UpdatingAllSelInProgress = True

        'Wenn alle Elemente in der Liste selektiert sind
        If SelectedItems.Count = ConvertionItemsFiltered.Count Then
            IsAllSelected = True
        Else
            IsAllSelected = False
        End If

        UpdatingAllSelInProgress = False
    End Sub

    ''' <summary>
    ''' The flag makes any UpdateAllSelected call made while records are being ticked here return at
    ''' once, so IsAllSelected is not recomputed from partial counts in the middle of the loop.
    ''' </summary>
    Private Sub UpdateAllSelection()
        If UpdatingAllSelInProgress Then Return
        UpdatingAllSelInProgress = True

        ' The check is needed because a tab change sets ConvertionItemsFiltered to Nothing, and it
        ' stays Nothing for an unknown tab index.
        If ConvertionItemsFiltered IsNot Nothing Then
            For Each itm In ConvertionItemsFiltered
                itm.IsSelectedForConvertion = IsAllSelected
            Next
        End If

        UpdatingAllSelInProgress = False
    End Sub

    ''' <summary>
    ''' Each tab copies its host collection into a cache field once and reuses it on later visits,
    ''' so records added to the host afterwards are not picked up. Tabs 1 and 2 share the
    ''' ObjectItems cache: tab 1 activates slots 1 and 2, and tab 2 activates slots 1 and 3. Tab 4
    ''' activates all four slots, and tabs 3 and 5 to 8 activate slot 1 only.
    ''' </summary>
    Private Sub UpdateFullCollection()
        Select Case SelectedTabIndex
            Case 0 'Parts
                If _PartItemsFull Is Nothing Then _PartItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.PartsManager.Parts)
                ConvertionItemsFull = _PartItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = True
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()
            Case 1 'ObjItems
                If _ObjItemItemsFull Is Nothing Then _ObjItemItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.PartsManager.ObjectItems)
                ConvertionItemsFull = _ObjItemItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = True
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()
            Case 2
                If _ObjItemItemsFull Is Nothing Then _ObjItemItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.PartsManager.ObjectItems)
                ConvertionItemsFull = _ObjItemItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = False
                IsCheckedFilterTax3 = True
                IsCheckedFilterTax4 = False
                FilterVAT()
            Case 3 'PricingPrices
                If _PriceItemsFull Is Nothing Then _PriceItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.PricingManager.PriceListDets)
                ConvertionItemsFull = _PriceItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = False
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()

            Case 4 'DocParams
                If _DocParamItemsFull Is Nothing Then _DocParamItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.InvoiceManager.DocParams)
                ConvertionItemsFull = _DocParamItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = True
                IsCheckedFilterTax3 = True
                IsCheckedFilterTax4 = True
                FilterVAT()

            Case 5 'CashDevice
                If _CashDeviceItemsFull Is Nothing Then _CashDeviceItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.CashDeskManager.CashDevices)
                ConvertionItemsFull = _CashDeviceItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = False
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()

            Case 6 'Buchhaltungskonto
                If _AccountItemsFull Is Nothing Then _AccountItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.FinancialManager.Accounts)
                ConvertionItemsFull = _AccountItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = False
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()
            Case 7 'Surcharges
                If _SurchargesItemsFull Is Nothing Then _SurchargesItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.InvoiceManager.InvAdditions)
                ConvertionItemsFull = _SurchargesItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = False
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()
            Case 8 'Discounts
                If _DeductionsItemsFull Is Nothing Then _DeductionsItemsFull = New ObservableCollection(Of IVatConvertion)(HostApp.InvoiceManager.Deductions)
                ConvertionItemsFull = _DeductionsItemsFull
                ConvertionItemsFiltered = ConvertionItemsFull

                IsCheckedFilterTax = True
                IsCheckedFilterTax2 = False
                IsCheckedFilterTax3 = False
                IsCheckedFilterTax4 = False
                FilterVAT()

            Case Else
                ' For an unknown index, FilterVAT is not called and Search returns early, because
                ' ConvertionItemsFull is Nothing.
                ConvertionItemsFull = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' For each active slot, this clears the slot's list, takes the distinct tax values of that
    ''' slot over all of ConvertionItemsFull rather than the filtered set, and adds the matching
    ''' entry from Taxes. Inactive slots keep their contents. Example: Tax1 values A, A, B and
    ''' Nothing give the distinct set {A, B, Nothing}, and FilteredTaxes receives A and B if Taxes
    ''' holds them. ConvertionItemsFull must not be Nothing.
    ''' </summary>
    Friend Sub FilterVAT()
        Dim allTaxes As Taxes = HostApp.FinancialManager.Taxes

        ' Slot 1 is skipped on tab 2, because there FilteredTaxes is filled from Tax3 in the third
        ' block.
        If IsCheckedFilterTax And Not SelectedTabIndex = 2 Then
            FilteredTaxes.Clear()
            Dim VAT = ConvertionItemsFull.SelectMany(Function(itm) {itm.Tax1}).Distinct().ToList() 'List of all Taxes einer ObsColl
            For Each VATItm In VAT
                ' The list gets the instance from Taxes rather than the record's own value, so the
                ' dropdown entries are the master tax objects; a value that matches no entry is
                ' skipped.
                Dim taxReal = allTaxes.FirstOrDefault(Function(tax) tax.Equals(VATItm))
                If taxReal IsNot Nothing Then FilteredTaxes.Add(taxReal)
            Next
        End If

        If IsCheckedFilterTax2 Then
            FilteredTaxes2.Clear()
            Dim VAT2 = ConvertionItemsFull.SelectMany(Function(itm) {itm.Tax2}).Distinct().ToList()
            For Each VAT2Itm In VAT2
                Dim taxReal2 = allTaxes.FirstOrDefault(Function(tax) tax.Equals(VAT2Itm))
                If taxReal2 IsNot Nothing Then FilteredTaxes2.Add(taxReal2)
            Next
        End If

        If IsCheckedFilterTax3 Then
            FilteredTaxes3.Clear()
            ' On tab 2, FilteredTaxes receives the slot-3 taxes, matching Search and
            ' StartConversion, which read SelectedTaxOld and SelectedTaxNew for Tax3 on that tab;
            ' FilteredTaxes3 stays empty.
            If SelectedTabIndex = 2 Then FilteredTaxes.Clear()

            Dim VAT3 = ConvertionItemsFull.SelectMany(Function(itm) {itm.Tax3}).Distinct().ToList()
            For Each VAT3Itm In VAT3
                Dim taxReal3 = allTaxes.FirstOrDefault(Function(tax) tax.Equals(VAT3Itm))
                If taxReal3 IsNot Nothing Then
                    If SelectedTabIndex <> 2 Then
                        FilteredTaxes3.Add(taxReal3)
                    Else
                        FilteredTaxes.Add(taxReal3)
                    End If
                End If
            Next
        End If

        ' Slot 4 is only active on tab 4.
        If IsCheckedFilterTax4 Then
            FilteredTaxes4.Clear()
            Dim VAT4 = ConvertionItemsFull.SelectMany(Function(itm) {itm.Tax4}).Distinct().ToList()
            For Each VAT4Itm In VAT4
                Dim taxReal4 = allTaxes.FirstOrDefault(Function(tax) tax.Equals(VAT4Itm))
                If taxReal4 IsNot Nothing Then FilteredTaxes4.Add(taxReal4)
            Next
        End If

    End Sub

#Region " Commands "

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Public ReadOnly Property SearchCommand As ICommand
        Get
            ' The command is created lazily on first access and cached; it can always execute.
            If _Search Is Nothing Then _Search = New UMRelayCommand(Me.GetType.Name, AddressOf Search, Function() True, NameOf(SearchCommand))
            Return _Search
        End Get
    End Property

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Private Sub Search()
        ' This builds one predicate per active slot, each requiring the record's tax in that slot
        ' to equal the chosen old tax, and keeps a record only when all the predicates hold. An
        ' active slot with no old tax chosen matches only records whose tax in that slot is
        ' Nothing. Example: on tab 0 with SelectedTaxOld = A and SelectedTaxOld2 = Nothing, only
        ' records with Tax1 = A and Tax2 = Nothing remain.
        If ConvertionItemsFull Is Nothing Then Return

        Dim filteredItems As IEnumerable(Of IVatConvertion) = New List(Of IVatConvertion)()
        Dim conditions As List(Of Func(Of IVatConvertion, Boolean)) = New List(Of Func(Of IVatConvertion, Boolean))()

        ' Tab 2 tests Tax3 against the first-slot choice, tabs 3, 5 and 6 test Tax1 alone, and
        ' every other tab follows its active flags.
        If SelectedTabIndex = 2 Then
            conditions.Add(Function(itm) Equals(itm.Tax3, SelectedTaxOld))
        ElseIf SelectedTabIndex = 3 OrElse SelectedTabIndex = 5 OrElse SelectedTabIndex = 6 Then 'DocParams: PriceListDets, CashBoxes alles die eine konvertible (FK) Preisliste habe
            conditions.Add(Function(itm) Equals(itm.Tax1, SelectedTaxOld))
        Else
            If IsCheckedFilterTax Then
                conditions.Add(Function(itm) Equals(itm.Tax1, SelectedTaxOld))
            End If
            If IsCheckedFilterTax2 Then
                conditions.Add(Function(itm) Equals(itm.Tax2, SelectedTaxOld2))
            End If
            If IsCheckedFilterTax3 Then
                conditions.Add(Function(itm) Equals(itm.Tax3, SelectedTaxOld3))
            End If
            If IsCheckedFilterTax4 Then
                conditions.Add(Function(itm) Equals(itm.Tax4, SelectedTaxOld4))
            End If
        End If

        ' The query is lazy, but the collection constructor on the next line enumerates it at
        ' once, and the condition list is not changed afterwards.
        filteredItems = ConvertionItemsFull.Where(Function(itm) conditions.All(Function(condition) condition.Invoke(itm)))
        ConvertionItemsFiltered = New ObservableCollection(Of IVatConvertion)(filteredItems)

        ' When no old tax is chosen in any slot and nothing matched, the full list is shown
        ' instead of an empty one, as the same instance as ConvertionItemsFull.
        If SelectedTaxOld Is Nothing AndAlso SelectedTaxOld2 Is Nothing AndAlso SelectedTaxOld3 Is Nothing AndAlso SelectedTaxOld4 Is Nothing AndAlso ConvertionItemsFiltered.Count = 0 Then
            ConvertionItemsFiltered = ConvertionItemsFull
        End If

        ' Every record in the category is unticked, not only the visible ones, so no hidden record
        ' stays ticked from before the search; IsAllSelected raises a notification only if it was
        ' True.
        For Each itm In ConvertionItemsFull
            If itm.IsSelectedForConvertion Then itm.IsSelectedForConvertion = False
        Next
        IsAllSelected = False

    End Sub

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Public ReadOnly Property StartConversionCommand As ICommand
        Get
            ' Conversion is enabled only when SelectedItems holds at least one record and at least
            ' one new tax is chosen.
            If _StartConversion Is Nothing Then _StartConversion = New UMRelayCommand(Me.GetType.Name, AddressOf StartConversion, Function() SelectedItems.Count > 0 AndAlso (SelectedTaxNew IsNot Nothing OrElse SelectedTaxNew2 IsNot Nothing OrElse SelectedTaxNew3 IsNot Nothing OrElse SelectedTaxNew4 IsNot Nothing), NameOf(StartConversionCommand))
            Return _StartConversion
        End Get
    End Property

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Private Sub StartConversion()
        ' Per selected record, each slot is replaced only where its current tax equals the chosen
        ' old tax and a new tax is set; SaveVat is called for every selected record, even one left
        ' unchanged. Example: with Old = A and New = B, a record with Tax1 = A gets B, and a
        ' record with Tax1 = C keeps C but is still saved.
        If SelectedTaxNew Is Nothing And SelectedTaxNew2 Is Nothing And SelectedTaxNew3 Is Nothing And SelectedTaxNew4 Is Nothing Then Return
        UIServices.SetBusyState()

        ' Only a No answer stops the run; the prompt warns that the selected data will be changed
        ' permanently.
        If MessageBox.Show("Achtung! Die selektierten Daten werden definitiv auf den neuen Mehrwertsteuersatz angepasst! Weiterfahren Ja/Nein?", "Konfirmation", MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then Return

        If SelectedTabIndex = 2 Then
            ' On tab 2, the first-slot choices are copied into the slot-3 properties, so the Tax3
            ' test below uses the taxes picked through the first-slot dropdown.
            SelectedTaxOld3 = SelectedTaxOld
            SelectedTaxNew3 = SelectedTaxNew
            For Each itm In SelectedItems
                If Equals(itm.Tax3, SelectedTaxOld3) AndAlso SelectedTaxNew3 IsNot Nothing Then itm.Tax3 = SelectedTaxNew3
                itm.SaveVat()
            Next
        Else
            For Each itm In SelectedItems
                If Equals(itm.Tax1, SelectedTaxOld) AndAlso SelectedTaxNew IsNot Nothing Then itm.Tax1 = SelectedTaxNew
                ' Because Equals(Nothing, Nothing) is True, an unset old tax combined with a set
                ' new tax fills the slot: with SelectedTaxOld2 = Nothing and SelectedTaxNew2 = B,
                ' every record with an empty Tax2 gets B.
                If Equals(itm.Tax2, SelectedTaxOld2) AndAlso SelectedTaxNew2 IsNot Nothing Then itm.Tax2 = SelectedTaxNew2
                If Equals(itm.Tax3, SelectedTaxOld3) AndAlso SelectedTaxNew3 IsNot Nothing Then itm.Tax3 = SelectedTaxNew3
                If Equals(itm.Tax4, SelectedTaxOld4) AndAlso SelectedTaxNew4 IsNot Nothing Then itm.Tax4 = SelectedTaxNew4
                itm.SaveVat()
            Next
        End If

        ' Every branch refreshes the dropdown lists from the now-changed records; after all A
        ' taxes are converted to B, A drops out of the list.
        If SelectedTabIndex = 3 OrElse SelectedTabIndex = 5 OrElse SelectedTabIndex = 6 Then 'DocParams: PriceListDets, CashBoxes alles die eine konvertible (FK) Preisliste haben
            FilterVAT()
        ElseIf SelectedTabIndex = 2 Then
            FilterVAT()
        Else
            FilterVAT()
        End If

        ' Only the old choices are cleared; the new choices, SelectedItems and
        ' ConvertionItemsFiltered keep their values.
        SelectedTaxOld = Nothing
        SelectedTaxOld2 = Nothing
        SelectedTaxOld3 = Nothing
        SelectedTaxOld4 = Nothing

        MessageBox.Show("Die Konvertierung war erfolgreich", "Gelungene Konvertierung")
    End Sub

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then _Close = New UMRelayCommand(Of Object)(Me.GetType.Name, AddressOf Close, Function() True, NameOf(CloseCommand))
            Return _Close
        End Get
    End Property

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Private Sub Close(win As Windows.Window)
        ' The window arrives as the command parameter; without one, nothing happens and the shared
        ' selection is kept. Otherwise, the host's selection list is emptied before the window
        ' closes.
        If win Is Nothing Then Return
        SelectedItems.Clear()
        win.Close()
    End Sub

#End Region

#End Region


#Region " Declarations "

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Private UpdatingAllSelInProgress As Boolean

    Private _ConvertionItemsFiltered As ObservableCollection(Of IVatConvertion)
    Private _FilteredTaxes As ObservableCollection(Of Tax)
    Private _SelectedTaxOld As Tax
    Private _SelectedTaxNew As Tax
    Private _FilteredTaxes2 As ObservableCollection(Of Tax)
    Private _SelectedTaxOld2 As Tax
    Private _SelectedTaxNew2 As Tax
    Private _FilteredTaxes3 As ObservableCollection(Of Tax)
    Private _SelectedTaxOld3 As Tax
    Private _SelectedTaxNew3 As Tax
    Private _FilteredTaxes4 As ObservableCollection(Of Tax)
    Private _SelectedTaxOld4 As Tax
    Private _SelectedTaxNew4 As Tax
    Private _IsAllSelected As Boolean
    Private _IsCheckedFilterTax As Boolean
    Private _IsCheckedFilterTax2 As Boolean
    Private _IsCheckedFilterTax3 As Boolean
    Private _IsCheckedFilterTax4 As Boolean
    Private _selectedTabIndex As Integer

    ''' <summary>
    ''' The per-category caches are filled on first visit by UpdateFullCollection and never reset in
    ''' this class; tabs 1 and 2 share _ObjItemItemsFull.
    ''' </summary>
    Private _PartItemsFull As ObservableCollection(Of IVatConvertion)
    Private _ObjItemItemsFull As ObservableCollection(Of IVatConvertion)

    Private _PriceItemsFull As ObservableCollection(Of IVatConvertion)
    Private _DocParamItemsFull As ObservableCollection(Of IVatConvertion)
    Private _AccountItemsFull As ObservableCollection(Of IVatConvertion)
    Private _CashDeviceItemsFull As ObservableCollection(Of IVatConvertion)
    Private _SurchargesItemsFull As ObservableCollection(Of IVatConvertion)
    Private _DeductionsItemsFull As ObservableCollection(Of IVatConvertion)

    ''' <summary>
    ''' HostApp is assigned only in the constructor, through its backing field.
    ''' </summary>
    Private ReadOnly Property HostApp As Api.Application

    Private _ConvertionItemsFull As ObservableCollection(Of IVatConvertion)
    ''' <summary>
    ''' This property raises no notification; it is the source for FilterVAT and Search, while the
    ''' view is told of changes through ConvertionItemsFiltered.
    ''' </summary>
    Private Property ConvertionItemsFull As ObservableCollection(Of IVatConvertion)
        Get
            Return _ConvertionItemsFull
        End Get
        Set
            _ConvertionItemsFull = Value
        End Set
    End Property

    ''' <summary>
    ''' This property notifies on every assignment. It holds either the same instance as
    ''' ConvertionItemsFull, after a tab load or the search fallback, or a new collection built by
    ''' Search.
    ''' </summary>
    Public Property ConvertionItemsFiltered As ObservableCollection(Of IVatConvertion)
        Get
            Return _ConvertionItemsFiltered
        End Get
        Set
            _ConvertionItemsFiltered = Value
            OnPropertyChanged()
        End Set
    End Property

#End Region


#Region " Commands "

    '-----------------------------------------------------------------------------
    '-----------------------------------------------------------------------------
    Private _Search As ICommand
    ''' <summary>
    ''' The command fields are filled lazily by their property getters and kept for the view model's
    ''' lifetime.
    ''' </summary>
    Private _StartConversion As ICommand
    Private _Close As ICommand

#End Region

End Class
