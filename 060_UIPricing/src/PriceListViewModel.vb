' Provides the view model behind the price list screen. It keeps the selected price list in sync
' with the base class's Current item and exposes that list's detail rows. It validates those rows
' (date ranges, quantity or weight bands, overlaps) before either the list or the selected row is
' saved, and it offers commands to copy a single row or the whole list. Validation runs from the
' BeforeSaving events of the two WithEvents fields. Save, copy and delete go through DataUIHelper
' so that save failures and confirmations are shown to the user.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Api
Imports Api.Pricing
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Core
Imports UI.Common

Public Class PriceListViewModel
    Inherits MainViewModel

#Region "Declarations"

    ''' <summary>
    ''' Raised once per failed date validation with the first offending row, so a view can bring
    ''' that row into view after the message box closes.
    ''' </summary>
    Public Event ScrollToErrorRequested As EventHandler(Of ScrollToErrorEventArgs)

    Private _App As Api.Application

    ''' <summary>
    ''' Declared WithEvents so that BeforeSaving on the current list triggers row validation;
    ''' replacing the reference moves the event subscription to the new list.
    ''' </summary>
    Private WithEvents _currentPriceList As PriceList
    ''' <summary>
    ''' Also WithEvents, so saving a single selected detail row runs the same validation across all
    ''' rows of the current list.
    ''' </summary>
    Private WithEvents _selectedPriceListDet As PriceListDet

#End Region

#Region "Ctor"

    Private _newCopyValidFrom As Nullable(Of Date)

    ''' <summary>
    ''' The base class receives the manager's PriceLists collection as its items source, which is
    ''' what Current and CreateNew work against.
    ''' </summary>
    Public Sub New(app As Api.Application)
        MyBase.New(app.PricingManager.PriceLists)

        If app Is Nothing Then Throw New ArgumentNullException(NameOf(app))
        _App = app
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property App As Api.Application
        Get
            Return _App
        End Get
    End Property

    Public ReadOnly Property PricingManager As PricingManager
        Get
            Return App.PricingManager
        End Get
    End Property

    ''' <summary>
    ''' The getter falls back to the base Current on first read. The setter's Equals guard stops the
    ''' loop Current → CurrentChanged → CurrentPriceList → OnPropertyChanged → Current from
    ''' repeating once both values agree.
    ''' </summary>
    Public Property CurrentPriceList As PriceList
        Get
            If _currentPriceList Is Nothing Then _currentPriceList = Current
            Return _currentPriceList
        End Get
        Set(ByVal value As PriceList)
            If Not Equals(_currentPriceList, value) Then
                _currentPriceList = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing while no list is selected, which is why the validation routines check
    ''' CurrentPriceList before touching the rows.
    ''' </summary>
    Public ReadOnly Property PriceListDets As PriceListDets
        Get
            If CurrentPriceList Is Nothing Then Return Nothing
            Return CurrentPriceList.PriceListDets
        End Get
    End Property

    Public Property SelectedPriceListDet As PriceListDet
        Get
            Return _selectedPriceListDet
        End Get
        Set(ByVal value As PriceListDet)
            If Not Equals(_selectedPriceListDet, value) Then
                _selectedPriceListDet = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the earliest ValidFrom among the rows. Example: rows from 1 Mar, 15 Feb and 1 Apr
    ''' give 15 Feb. A Nothing ValidFrom compares as Nothing in VB, so that row is never chosen; if
    ''' the first row's value is Nothing, every comparison fails and the result stays Nothing.
    ''' </summary>
    Public ReadOnly Property PListValidFromEnd As Date?
        Get
            If PriceListDets Is Nothing OrElse PriceListDets.Count = 0 Then Return Nothing
            Dim result As Date? = PriceListDets.First.ValidFrom
            For Each itm In PriceListDets
                If itm.ValidFrom <= result Then
                    result = itm.ValidFrom
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The mirror of PListValidFromEnd: it returns the latest ValidTo among the rows, with the same
    ''' handling of Nothing values.
    ''' </summary>
    Public ReadOnly Property PListValidToStart As Date?
        Get
            If PriceListDets Is Nothing OrElse PriceListDets.Count = 0 Then Return Nothing
            Dim result As Date? = PriceListDets.First.ValidTo
            For Each itm In PriceListDets
                If itm.ValidTo >= result Then
                    result = itm.ValidTo
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Holds the start date chosen in the copy window; CopyPriceListDetCommand can execute only
    ''' while this has a value.
    ''' </summary>
    Public Property NewCopyValidFrom As Date?
        Get
            Return _newCopyValidFrom
        End Get
        Set(value As Date?)
            If Not Equals(_newCopyValidFrom, value) Then
                _newCopyValidFrom = value
                OnPropertyChanged()
            End If
        End Set
    End Property

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Shared, so the flag is visible to every instance and to other code in the assembly;
    ''' CreateNew sets it but nothing in this class clears it.
    ''' </summary>
    Friend Shared AddNewInProgress As Boolean

    ''' <summary>
    ''' Decides whether two rows price the same thing. It compares only the key that matches the
    ''' list's PLType, for example PartKey for Article lists. Nullable key comparisons yield Nothing
    ''' when a key is missing, and GetValueOrDefault turns that into False, so rows with no key
    ''' never match.
    ''' </summary>
    Private Function HasSameObject(itm As PriceListDet, cmp As PriceListDet) As Boolean
        If CurrentPriceList Is Nothing Then Return False
        Return (((itm.PartKey = cmp.PartKey) AndAlso CurrentPriceList.PLType = PLType.Article) OrElse
               ((itm.ObjectItemKey = cmp.ObjectItemKey) AndAlso CurrentPriceList.PLType = PLType.ObjectItem) OrElse
               ((itm.ObjectTypeKey = cmp.ObjectTypeKey) AndAlso CurrentPriceList.PLType = PLType.ObjectType) OrElse
               ((itm.WasteTypeKey = cmp.WasteTypeKey) AndAlso CurrentPriceList.PLType = PLType.WasteType)).GetValueOrDefault()
    End Function

    ''' <summary>
    ''' True when the start or the end of dateRange lies within DateRangeCMP, inclusive. Example:
    ''' 1–10 Jan checked against 5–20 Jan is true because 10 Jan falls inside.
    ''' </summary>
    Private Function InsideDateRange(dateRange As CalendarDateRange, DateRangeCMP As CalendarDateRange) As Boolean
        Return ((dateRange.Start >= DateRangeCMP.Start AndAlso dateRange.Start <= DateRangeCMP.End) OrElse
                (dateRange.End >= DateRangeCMP.Start AndAlso dateRange.End <= DateRangeCMP.End))
    End Function

    ''' <summary>
    ''' Article lists compare the quantity band (NbrFrom/NbrTo); all other list types compare the
    ''' weight band. Rows only conflict by date when this returns True.
    ''' </summary>
    Private Function HasSameNbrs(errorItm As PriceListDet, cmp As PriceListDet) As Boolean
        If CurrentPriceList Is Nothing Then Return False
        If CurrentPriceList.PLType = PLType.Article Then Return errorItm.NbrFrom = cmp.NbrFrom AndAlso errorItm.NbrTo = cmp.NbrTo
        Return errorItm.WeightFrom = cmp.WeightFrom AndAlso errorItm.WeightTo = cmp.WeightTo
    End Function

    ''' <summary>
    ''' Checks quantity or weight bands row by row and stops at the first problem. It shows one
    ''' message and selects the offending row so the user lands on it.
    ''' </summary>
    Private Function CorrectNbrs() As Boolean
        If CurrentPriceList IsNot Nothing Then
            For Each itm In PriceListDets
                ' Rows whose band is 0–0 have no band set, so they skip every band check.
                If itm.NbrFrom = 0 AndAlso itm.NbrTo = 0 AndAlso CurrentPriceList.PLType = PLType.Article Then
                    Continue For
                End If
                If itm.WeightFrom = 0 AndAlso itm.WeightTo = 0 AndAlso CurrentPriceList.PLType <> PLType.Article Then
                    Continue For
                End If
                If CurrentPriceList.PLType = PLType.Article Then
                    If itm.NbrFrom > itm.NbrTo Then
                        System.Windows.MessageBox.Show("Anzahl From can not be greater than Anzahl To in the selected item",
                      PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        SelectedPriceListDet = itm
                        Return False
                    End If
                Else
                    If itm.WeightFrom > itm.WeightTo Then
                        System.Windows.MessageBox.Show("weight From can not be greater than weight To in the selected item",
                       PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        SelectedPriceListDet = itm
                        Return False
                    End If
                End If
                ' Collects the other rows that price the same object; Count is converted to
                ' Boolean on the next line, so any non-zero count takes the overlap branch.
                Dim itemsLst = PriceListDets.Where(Function(c) c IsNot itm AndAlso HasSameObject(itm, c))
                If itemsLst.Count Then
                    For Each nbrItm In itemsLst
                        If CurrentPriceList.PLType = PLType.Article Then
                            ' Overlap test for Article lists only: the row fails if either of its
                            ' bounds falls inside another row's band. Example: 5–10 against 8–20
                            ' fails because 10 lies within 8..20.
                            If (itm.NbrFrom >= nbrItm.NbrFrom AndAlso itm.NbrFrom <= nbrItm.NbrTo) OrElse
                          (itm.NbrTo >= nbrItm.NbrFrom AndAlso itm.NbrTo <= nbrItm.NbrTo) Then
                                SelectedPriceListDet = itm
                                System.Windows.MessageBox.Show($"Die Anzahl ({itm.NbrFrom}-{itm.NbrTo}) liegt innerhalb des Anzahlbereichs desselben Artikle «{nbrItm.NbrFrom}-{nbrItm.NbrTo}»." _
                                     , PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                Return False
                            End If
                        End If
                    Next
                Else
                    ' A row that is the only one for its object must start at 0 or below, so the
                    ' band begins at zero.
                    If CurrentPriceList.PLType = PLType.Article Then
                        If itm.NbrFrom > 0 Then
                            System.Windows.MessageBox.Show("Die Anzahl von des ersten Eintrags muss kleiner oder gleich 0 sein",
                            PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            SelectedPriceListDet = itm
                            Return False
                        End If
                    Else
                        If itm.WeightFrom > 0 Then
                            System.Windows.MessageBox.Show("Die Gewicht von des ersten Eintrags muss kleiner oder gleich 0 sein",
                                   PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                            SelectedPriceListDet = itm
                            Return False
                        End If
                    End If
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Unlike CorrectNbrs, this collects every problem before reporting, so all rows with errors
    ''' get HasValidationError set in one pass and the user sees one combined message.
    ''' </summary>
    Private Function CorrectDates() As Boolean
        If CurrentPriceList Is Nothing Then Return True

        ' Flags from an earlier run are reset first, so only rows failing this run stay marked.
        ClearValidationErrors()

        Dim validationMessages As New List(Of String)
        Dim firstErrorPriceListDets As PriceListDet = Nothing

        For i = 0 To PriceListDets.Count - 1
            Dim priceListDet = PriceListDets(i)
            ' One-based so that the numbers in the messages count rows from 1.
            Dim rowNum = i + 1
            ' First check: a row with none of the four object keys set cannot be priced, and its
            ' date checks are skipped.
            If priceListDet.PartKey.GetValueOrDefault() = Guid.Empty AndAlso priceListDet.ObjectItemKey.GetValueOrDefault() = Guid.Empty AndAlso
               priceListDet.WasteTypeKey.GetValueOrDefault() = Guid.Empty AndAlso priceListDet.ObjectTypeKey.GetValueOrDefault() = Guid.Empty Then

                priceListDet.HasValidationError = True
                validationMessages.Add($"Zeile {rowNum}: {PricingStrings.MsgEmptyPLType}")
                If firstErrorPriceListDets Is Nothing Then firstErrorPriceListDets = priceListDet

            Else

                ' If either date is Nothing, the comparison yields Nothing, which counts as False,
                ' so the row continues to the range check with Date.MinValue standing in for the
                ' missing date.
                If priceListDet.ValidFrom > priceListDet.ValidTo Then
                    priceListDet.HasValidationError = True
                    validationMessages.Add(String.Format(PricingStrings.PricValBiggerThanDate, rowNum))
                    If firstErrorPriceListDets Is Nothing Then firstErrorPriceListDets = priceListDet
                Else
                    Dim priceListDetDateRange As New CalendarDateRange(priceListDet.ValidFrom.GetValueOrDefault(), priceListDet.ValidTo.GetValueOrDefault())

                    ' The row must touch the list's own validity period. Example: a list valid 1
                    ' Jan–31 Dec accepts a row 1 Nov–31 Jan, because its start lies inside.
                    If Not InsideDateRange(priceListDetDateRange, New CalendarDateRange(CurrentPriceList.ValidFrom.GetValueOrDefault(), CurrentPriceList.ValidTo.GetValueOrDefault())) Then
                        priceListDet.HasValidationError = True
                        validationMessages.Add(String.Format(PricingStrings.PricValDateRange, rowNum))
                        If firstErrorPriceListDets Is Nothing Then firstErrorPriceListDets = priceListDet
                    Else
                        ' Every row is compared with every other row, so both rows of a
                        ' conflicting pair can be flagged, each with its own message.
                        For j = 0 To PriceListDets.Count - 1
                            Dim priceListDetCMPRow = PriceListDets(j)
                            If Not priceListDet Is priceListDetCMPRow Then
                                ' Only rows for the same object with identical bands compete for
                                ' the same dates; rows with different bands may overlap in time.
                                If HasSameObject(priceListDet, priceListDetCMPRow) AndAlso HasSameNbrs(priceListDet, priceListDetCMPRow) Then
                                    Dim dr As New CalendarDateRange(priceListDetCMPRow.ValidFrom.GetValueOrDefault(), priceListDetCMPRow.ValidTo.GetValueOrDefault)

                                    If InsideDateRange(priceListDetDateRange, dr) Then

                                        priceListDet.HasValidationError = True

                                        validationMessages.Add(String.Format(PricingStrings.PricValSameDateCont, rowNum, priceListDetDateRange.Start.ToShortDateString(), priceListDetDateRange.End.ToShortDateString(), dr.Start.ToShortDateString(), dr.End.ToShortDateString()))
                                        If firstErrorPriceListDets Is Nothing Then firstErrorPriceListDets = priceListDet

                                        ' Stops after the first conflict for this row, so each row
                                        ' adds at most one message.
                                        Exit For

                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
        If validationMessages.Count > 0 Then

            ' The header shows the number of messages, followed by a blank line and then one line
            ' per message.
            System.Windows.MessageBox.Show(String.Format("Validierungsfehler gefunden ({0}): {1}{2}", validationMessages.Count, vbCrLf, vbCrLf) & String.Join(vbCrLf, validationMessages),
                       PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)

            ' Selecting the row and raising the event happen after the modal message box returns.
            If firstErrorPriceListDets IsNot Nothing Then
                SelectedPriceListDet = firstErrorPriceListDets
                RaiseEvent ScrollToErrorRequested(Me, New ScrollToErrorEventArgs(firstErrorPriceListDets))
            End If

            Return False
        End If

        Return True
    End Function

    Private Sub ClearValidationErrors()
        If PriceListDets IsNot Nothing Then
            For Each priceListDet In PriceListDets
                priceListDet.HasValidationError = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Re-raises the change for CurrentPriceList so the OnPropertyChanged override pushes it back
    ''' into Current and refreshes bindings to PriceListDets after a reload.
    ''' </summary>
    Friend Sub AfterDataRefresh()
        OnPropertyChanged(NameOf(CurrentPriceList))
    End Sub

    ' Copy detail record
    Private _OpenCopyWin As ICommand
    ''' <summary>
    ''' The command is created on first access and reused. It can execute only while a detail row is
    ''' selected, since OpenCopyWin reads that row.
    ''' </summary>
    <DisplayName("Fenster Kopieren öffnen")>
    Public ReadOnly Property OpenCopyWinCommand As ICommand
        Get
            If _OpenCopyWin Is Nothing Then
                _OpenCopyWin = New UMRelayCommand(Me.GetType.Name, AddressOf OpenCopyWin, Function() If(SelectedPriceListDet Is Nothing, False, True), NameOf(OpenCopyWinCommand))
            End If
            Return _OpenCopyWin
        End Get
    End Property

    Private Sub OpenCopyWin()
        Common.WindowsManager.OpenWindow(Of CopyPriceListDetsWindow)(Me, False, "", Nothing, Nothing)
        ' Seeds the copy window's date with the selected row's own start, which also enables
        ' CopyPriceListDetCommand.
        Me.NewCopyValidFrom = SelectedPriceListDet.ValidFrom
    End Sub

    Private _CopyPriceListDet As ICommand
    Public ReadOnly Property CopyPriceListDetCommand As ICommand
        Get
            If _CopyPriceListDet Is Nothing Then
                ' The command parameter is expected to be the copy window itself; anything else
                ' becomes Nothing and the copy does nothing.
                _CopyPriceListDet = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(win) CopyPriceListDet(TryCast(win, Window)), Function(win) If(NewCopyValidFrom Is Nothing, False, True), NameOf(CopyPriceListDetCommand))
            End If
            Return _CopyPriceListDet
        End Get
    End Property

    ''' <summary>
    ''' The source row is saved first, which also runs the BeforeSaving validation; if the save
    ''' fails, nothing is copied and the window stays open.
    ''' </summary>
    Private Sub CopyPriceListDet(win As Window)
        If win IsNot Nothing AndAlso SelectedPriceListDet IsNot Nothing Then
            Dim w = TryCast(win, CopyPriceListDetsWindow)
            UIServices.SetBusyState()
            If Not DataUIHelper.TrySave(SelectedPriceListDet, PricingStrings.PricingWindowTitle, True, True, False) Then
                Return
            Else
                Dim newItem As PriceListDet = SelectedPriceListDet.СopyPriceListDet(NewCopyValidFrom.GetValueOrDefault())
                With w
                    ' Only the selector that the window shows for this list type replaces the
                    ' corresponding key, so the copy can point at a different object than the
                    ' source.
                    If .iscParts.Visibility = Visibility.Visible Then
                        newItem.PartKey = CType(.iscParts.SelectedValue, Guid)
                    End If
                    If .iscObjectItems.Visibility = Visibility.Visible Then
                        newItem.ObjectItemKey = CType(.iscObjectItems.SelectedValue, Guid)
                    End If
                    If .iscWasteType.Visibility = Visibility.Visible Then
                        newItem.WasteTypeKey = CType(.iscWasteType.SelectedValue, Guid)
                    End If
                    If .iscObjectType.Visibility = Visibility.Visible Then
                        newItem.ObjectTypeKey = CType(.iscObjectType.SelectedValue, Guid)
                    End If
                    ' The copy joins the same PriceList as the source row. Its dates are then set
                    ' explicitly: the chosen start, and the list's own end date.
                    SelectedPriceListDet.PriceList.PriceListDets.Add(newItem)
                    newItem.ValidFrom = NewCopyValidFrom.GetValueOrDefault()
                    newItem.ValidTo = CurrentPriceList.ValidTo
                    ' Selecting the new row makes it the target for a following copy or save.
                    SelectedPriceListDet = newItem
                    win.Close()
                End With
                System.Windows.MessageBox.Show("Detailzeile erfolgreich kopiert", PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            End If
        End If
    End Sub

    Private _CopyCurrentPriceList As ICommand
    <DisplayName("Aktuelle Preisliste kopieren")>
    Public ReadOnly Property CopyCurrentPriceListCommand As ICommand
        Get
            If _CopyCurrentPriceList Is Nothing Then
                ' The parameter is expected to be the list grid; after copying, the grid's first
                ' row is selected.
                _CopyCurrentPriceList = New UMRelayCommand(Of Object)(Me.GetType.Name, Sub(dg) CopyCurrentPriceList(TryCast(dg, DataGrid)), Function() True, NameOf(CopyCurrentPriceListCommand))
            End If
            Return _CopyCurrentPriceList
        End Get
    End Property

    Private Sub CopyCurrentPriceList(dg As DataGrid)
        If CurrentPriceList IsNot Nothing Then
            ' The current list is saved before copying so that unsaved edits are not lost and the
            ' copy reflects the stored state.
            If Not DataUIHelper.TrySave(CurrentPriceList, PricingStrings.PricingWindowTitle, True, True, False) Then
                Return
            Else
                PriceListCopyExtensions.CopyPriceList(CurrentPriceList)
                System.Windows.MessageBox.Show("Preisliste erfolgreich kopiert", PricingStrings.PricingWindowTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                dg.SelectedIndex = 0
            End If
        End If
    End Sub

#End Region

#Region "Contextmenu commands"

    ''' <summary>
    ''' Adds a blank list to the bound collection and makes it current. Its type defaults to the
    ''' first available price list type, if any.
    ''' </summary>
    Public Overrides Function CreateNew() As Boolean
        Dim plcoll = TryCast(Me.ItemsSource, PriceLists)
        If plcoll Is Nothing Then Return False
        AddNewInProgress = True
        Dim pl = plcoll.AddNew()

        Dim pltype = PricingManager.PriceListTypes.FirstOrDefault()?.Key
        If pltype.HasValue Then
            pl.PListTypeKey = pltype.Value
        End If

        CurrentPriceList = pl
        Return True
    End Function

    Public Overrides Function Save() As Boolean
        If CurrentPriceList Is Nothing Then Return False
        ' Required fields are checked up front. A list with any of them missing lists every
        ' missing field in one message and is never saved.
        If Not (CurrentPriceList.PListName <> "" AndAlso Not CurrentPriceList.PListTypeKey = Guid.Empty AndAlso Not CurrentPriceList.ValidFrom.GetValueOrDefault() = Date.MinValue AndAlso Not CurrentPriceList.ValidTo.GetValueOrDefault() = Date.MinValue) Then
            Dim msgString As String = "Die folgenden Elemente sind erforderlich oder ungültig:" & Environment.NewLine
            If CurrentPriceList.PListName = "" Then msgString &= "- Listenname" & Environment.NewLine
            If CurrentPriceList.PListTypeKey = Guid.Empty Then msgString &= "- Listentyp" & Environment.NewLine
            If CurrentPriceList.ValidFrom.GetValueOrDefault() = Date.MinValue Then msgString &= "- Gültig vom" & Environment.NewLine
            If CurrentPriceList.ValidTo.GetValueOrDefault() = Date.MinValue Then msgString &= "- Gültig bis" & Environment.NewLine
            System.Windows.MessageBox.Show(msgString, "Fehler Fehlende oder ungültige Informationen", MessageBoxButton.OK, MessageBoxImage.Information)
            Return False
        End If
        Dim success As Boolean = False
        ' Detail-row validation runs separately, through the BeforeSaving handler raised by
        ' CurrentPriceList.Save.
        If DataUIHelper.CheckData(CurrentPriceList, PricingStrings.PricingWindowTitle, False, False) Then
            UIServices.SetBusyState()
            success = CurrentPriceList.Save(False)
            If success Then
                ' Re-raising the change after a successful save makes Current and the row bindings
                ' pick up the saved state.
                OnPropertyChanged(NameOf(CurrentPriceList))
            End If
        End If
        Return success
    End Function

    Public Overrides Function Cancel() As Boolean
        If CurrentPriceList Is Nothing Then Return False
        UIServices.SetBusyState()
        CurrentPriceList.Cancel()
        Return True
    End Function

    ''' <summary>
    ''' After a confirmed delete, the first remaining list becomes current, or Nothing if none
    ''' remain.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If CurrentPriceList Is Nothing Then Return False
        If DataUIHelper.DeleteWithMsg(CurrentPriceList, PricingStrings.PricingWindowTitle) Then
            CurrentPriceList = PricingManager.PriceLists.FirstOrDefault()
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Base implementations"

    ''' <summary>
    ''' Keeps CurrentPriceList in step when the base selection changes, and passes the list key to
    ''' the report server so reports run against the selected list.
    ''' </summary>
    Private Sub PriceListViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles Me.CurrentChanged
        CurrentPriceList = TryCast(Current, PriceList)
        If CurrentPriceList IsNot Nothing Then
            PricingManager.Application.ReportServer.Variables.Update(RptVariables.PriceList, CurrentPriceList.Key)
        End If
    End Sub

    ''' <summary>
    ''' A change to CurrentPriceList is forwarded to the base Current and also raises a change for
    ''' PriceListDets, because that property is derived from it.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        Select Case propertyName
            Case NameOf(CurrentPriceList)
                Me.Current = CurrentPriceList
                OnPropertyChanged(NameOf(PriceListDets))
        End Select
        MyBase.OnPropertyChanged(propertyName)
    End Sub

#End Region

    Private Sub _selectedPriceListDet_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _selectedPriceListDet.PropertyChanged
        Select Case e.PropertyName
        End Select
    End Sub

    ''' <summary>
    ''' CorrectDates runs first. Because of OrElse, CorrectNbrs runs only when the dates pass.
    ''' Either failure cancels the save of the list or of the single row.
    ''' </summary>
    Private Sub BeforeSaving_Handler(sender As Object, e As SavingCancelEventArgs) Handles _currentPriceList.BeforeSaving, _selectedPriceListDet.BeforeSaving
        If Not CorrectDates() OrElse Not CorrectNbrs() Then e.Cancel = True
    End Sub

End Class
