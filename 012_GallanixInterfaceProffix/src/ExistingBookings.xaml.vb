' Shows a dialog listing bookings, each wrapped in a selectable row, and lets the user export the
' selected ones, delete the selected ones or skip all of them. The constructor wraps every booking
' in an ExportItem and subscribes to its change events, so any row toggle recomputes the
' three-state select-all box. After the window closes, callers read Outcome and SelectedItems to
' learn the choice and which bookings were ticked.
Imports System.Collections.ObjectModel
Imports System.Windows

Public Class ExistingBookings
    Public Enum DialogOutcome
        Closed
        ExportSelected
        DeleteSelected
        SkipAll
    End Enum

    Private _items As ObservableCollection(Of ExportItem)
    ''' <summary>
    ''' Stays Closed when the window is dismissed without any of the three buttons.
    ''' </summary>
    Property Outcome As DialogOutcome = DialogOutcome.Closed
    Public ReadOnly Property SelectedItems As List(Of Booking)
        Get
            If _items Is Nothing Then Return New List(Of Booking)()
            ' Maps the ticked rows back to their bookings in list order; nothing ticked gives an
            ' empty list.
            Return _items.Where(Function(i) i.IsSelected).Select(Function(i) i.Invoice).ToList()
        End Get
    End Property

    Sub New(failedItems As IEnumerable(Of Booking))
        InitializeComponent()
        _items = New ObservableCollection(Of ExportItem)(failedItems.Select(Function(inv) New ExportItem(inv)))
        ItemsList.ItemsSource = _items
        For Each item In _items
            ' Without this subscription, toggling a single row would leave the select-all box out
            ' of date.
            AddHandler item.PropertyChanged, AddressOf OnItemPropertyChanged
        Next
        UpdateSelectAllState()
    End Sub

    Private Sub OnExportSelected(sender As Object, e As RoutedEventArgs)
        Outcome = DialogOutcome.ExportSelected
        DialogResult = True
        Close()
    End Sub

    Private Sub OnDeleteSelected(sender As Object, e As RoutedEventArgs)
        Outcome = DialogOutcome.DeleteSelected
        DialogResult = True
        Close()
    End Sub

    Private Sub OnSkipAll(sender As Object, e As RoutedEventArgs)
        Outcome = DialogOutcome.SkipAll
        ' Unlike the other two buttons, this makes ShowDialog return False.
        DialogResult = False
        Close()
    End Sub

    Private Sub OnSelectAllClicked(sender As Object, e As RoutedEventArgs)
        ' An indeterminate (Nothing) state counts as True, so a partly ticked list gets fully
        ' selected.
        Dim value As Boolean = If(ChkSelectAll.IsChecked, True)

        For Each it In _items
            it.IsSelected = value
        Next
        UpdateSelectAllState()
    End Sub

    Private Sub UpdateSelectAllState()
        If _items Is Nothing OrElse _items.Count = 0 Then
            ChkSelectAll.IsChecked = False
            Return
        End If

        Dim selectedCount = _items.Where(Function(it) it.IsSelected).Count()
        If selectedCount = 0 Then
            ChkSelectAll.IsChecked = False
        ElseIf selectedCount = _items.Count Then
            ChkSelectAll.IsChecked = True
        Else
            ' Nothing shows as indeterminate, for example with 2 of 5 rows ticked.
            ChkSelectAll.IsChecked = Nothing
        End If
    End Sub

    Private Sub OnItemPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = NameOf(ExportItem.IsSelected) Then
            UpdateSelectAllState()
        End If
    End Sub

    Public Class ExportItem
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _invoice As Booking
        Private _isSelected As Boolean
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


        Public Property Invoice As Booking
            Get
                Return _invoice
            End Get
            Set(value As Booking)
                _invoice = value
                OnPropertyChanged(NameOf(Invoice))
            End Set
        End Property

        Public Property IsSelected As Boolean
            Get
                Return _isSelected
            End Get
            Set(ByVal value As Boolean)
                ' Only a real change raises PropertyChanged, so re-setting a value does not
                ' trigger another recount.
                If _isSelected <> value Then
                    _isSelected = value
                    OnPropertyChanged(NameOf(IsSelected))
                End If
            End Set
        End Property

        Public Sub New(inv As Booking)
            Invoice = inv
            IsSelected = False
        End Sub

        Protected Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional propName As String = Nothing)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
    End Class
End Class
