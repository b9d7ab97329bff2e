' Drives a price list detail grid and its detail editor. When the control's DataContext becomes a
' PriceListDets collection, it listens to that collection's PropertyChanged and reshapes the
' grid's columns to the collection's PLType. On load it hooks the hosting window's
' PriceListViewModel, so error requests scroll to and select the offending row. The edit buttons
' focus the first visible input on New, and they save the parent PriceList before a detail save,
' cancelling the detail save on failure.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Api.Pricing
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

Public Class PriceListDetWithGridView
    
    ''' <summary>
    ''' Guards against adding the scroll handler twice, since Loaded can fire again when the control
    ''' is re-added to the visual tree.
    ''' </summary>
    Private _viewModelEventSubscribed As Boolean = False

    ''' <summary>
    ''' Read from the hosting window's DataContext rather than this control's, which holds the
    ''' detail collection; returns Nothing when there is no window or it holds another type.
    ''' </summary>
    Private ReadOnly Property PriceListViewModel As PriceListViewModel
        Get
            Return TryCast(UIHelper.GetWindow(Me)?.DataContext, PriceListViewModel)
        End Get
    End Property
    

    Private ReadOnly Property PriceListDets As PriceListDets
        Get
            Return TryCast(DataContext, PriceListDets)
        End Get
    End Property

    Private Sub PriceListDetWithGridControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Subscribe to ViewModel events
        SubscribeToViewModelEvents()
    End Sub

    Private Sub SubscribeToViewModelEvents()
        If _viewModelEventSubscribed Then Return

        Dim vm = PriceListViewModel
        ' With no view model yet the flag stays False, so a later Loaded tries again.
        If vm Is Nothing Then Return

        ' Subscribe to scroll to error event
        AddHandler vm.ScrollToErrorRequested, AddressOf ViewModel_ScrollToErrorRequested
        _viewModelEventSubscribed = True
    End Sub

    Private Sub ViewModel_ScrollToErrorRequested(sender As Object, e As ScrollToErrorEventArgs)
        ' Scroll to the first error item
        If e.ErrorItem IsNot Nothing Then
            ' Scrolling first brings the row into view before it becomes the selection.
            DgPriceListDets.ScrollIntoView(e.ErrorItem)
            DgPriceListDets.SelectedItem = e.ErrorItem
        End If
    End Sub

    ' https://learn.microsoft.com/en-us/dotnet/framework/wpf/data/how-to-bind-to-data-when-the-data-is-a-collection
    Private Sub PriceListDetWithGridControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Moves the PropertyChanged handler from the old collection to the new one, so only the
        ' current collection triggers column changes.
        If (Object.Equals(e.OldValue, e.NewValue) = False) Then
            Dim oldCollection = TryCast(e.OldValue, PriceListDets)
            If oldCollection IsNot Nothing Then RemoveHandler oldCollection.PropertyChanged, AddressOf PriceListDets_PropertyChanged
            Dim collection = TryCast(DataContext, PriceListDets)

            If collection Is Nothing = False Then
                AddHandler collection.PropertyChanged, AddressOf PriceListDets_PropertyChanged

                ' Applies the layout at once, because the new collection may not raise
                ' PropertyChanged until something in it changes.
                If PriceListDets IsNot Nothing Then
                    ManageActiveDataGridColumns(PriceListDets.PLType)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Any property change, not only PLType, re-runs the column layout for the current DataContext.
    ''' </summary>
    Private Sub PriceListDets_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
        If PriceListDets IsNot Nothing Then
            ManageActiveDataGridColumns(PriceListDets.PLType)
        End If
    End Sub

    Private Sub ManageActiveDataGridColumns(listType As PLType)
        ' Resetting every column to visible first means each type below only lists what to hide;
        ' DisplayIndex changes are not reset.
        For Each dgc As DataGridColumn In DgPriceListDets.Columns
            dgc.Visibility = Visibility.Visible
        Next

        ' Nothing for an enum is its zero value, so for that type every column stays visible.
        If listType <> Nothing Then
            Select Case listType
                ' Example: Containers puts dgcObjectItem first and keeps the weight range columns,
                ' while Scraps puts dgcParts first and keeps the count range columns instead.
                Case PLType.Containers
                    dgcObjectItem.DisplayIndex = 0
                    dgcWasteType.Visibility = Visibility.Collapsed
                    dgcParts.Visibility = Visibility.Collapsed
                    dgcObjectType.Visibility = Visibility.Collapsed
                    dgcNbrFrom.Visibility = Visibility.Collapsed
                    dgcNbrTo.Visibility = Visibility.Collapsed
                Case PLType.Oil
                    dgcWasteType.DisplayIndex = 0
                    dgcObjectItem.Visibility = Visibility.Collapsed
                    dgcParts.Visibility = Visibility.Collapsed
                    dgcObjectType.Visibility = Visibility.Collapsed
                    dgcNbrFrom.Visibility = Visibility.Collapsed
                    dgcNbrTo.Visibility = Visibility.Collapsed
                Case PLType.Scraps
                    dgcParts.DisplayIndex = 0
                    dgcObjectItem.Visibility = Visibility.Collapsed
                    dgcWasteType.Visibility = Visibility.Collapsed
                    dgcObjectType.Visibility = Visibility.Collapsed
                    dgcWeightFrom.Visibility = Visibility.Collapsed
                    dgcWeightTo.Visibility = Visibility.Collapsed
                Case PLType.Textile
                    dgcObjectType.DisplayIndex = 0
                    dgcObjectItem.Visibility = Visibility.Collapsed
                    dgcWasteType.Visibility = Visibility.Collapsed
                    dgcParts.Visibility = Visibility.Collapsed
                    dgcNbrFrom.Visibility = Visibility.Collapsed
                    dgcNbrTo.Visibility = Visibility.Collapsed
                ' Any other type hides all eight columns named here, leaving only the shared ones.
                Case Else
                    dgcObjectItem.Visibility = Visibility.Collapsed
                    dgcWasteType.Visibility = Visibility.Collapsed
                    dgcParts.Visibility = Visibility.Collapsed
                    dgcObjectType.Visibility = Visibility.Collapsed
                    dgcWeightFrom.Visibility = Visibility.Collapsed
                    dgcWeightTo.Visibility = Visibility.Collapsed
                    dgcNbrFrom.Visibility = Visibility.Collapsed
                    dgcNbrTo.Visibility = Visibility.Collapsed
            End Select
        End If
    End Sub

    Private Function DateValidation() As Boolean
        Dim dgcount As Integer
        Dim i As Integer
        Dim stb1 As TextBlock
        Dim stb2 As TextBlock
        Dim x As Date
        Dim y As Date


        dgcount = DgPriceListDets.Items.Count

        Dim startD As DateTime = priceListDetDetailsControl.dtpValidFrom.ToString()
        Dim endD As DateTime = priceListDetDetailsControl.dtpValidTo.ToString()

        For i = 0 To dgcount - 2 'falls die letzte Zeile leer ist oder definitv so

            Dim o As Object

            o = DgPriceListDets.Items(i)
            stb1 = TryCast(DgPriceListDets.GetCell(i, 1).Content, TextBlock)
            stb2 = TryCast(DgPriceListDets.GetCell(i, 2).Content, TextBlock)
            x = stb1.Text
            y = stb2.Text

            If startD = x And endD = y Then
                Return True
            End If

            If Not ((startD < x And endD < x) Or (startD > y And endD > y)) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' New clicks only move focus; the handler leaves the event uncancelled.
    ''' </summary>
    Private Sub editButtonsCtrlPriceListDet_NewButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles editButtonsCtrlPriceListDet.NewButtonClick
        FocusFirst()
    End Sub

    ''' <summary>
    ''' Focuses the first visible input in the order parts, object items, waste type, text code, and
    ''' falls back to the valid-from date, which is never checked for visibility.
    ''' </summary>
    Private Sub FocusFirst()
        If priceListDetDetailsControl.iscParts.IsVisible Then
            priceListDetDetailsControl.iscParts.Focus()
        Else
            If priceListDetDetailsControl.iscObjectItems.IsVisible Then
                priceListDetDetailsControl.iscObjectItems.Focus()
            Else
                If priceListDetDetailsControl.iscWasteType.IsVisible Then
                    priceListDetDetailsControl.iscWasteType.Focus()
                Else
                    If priceListDetDetailsControl.iscTextcode.IsVisible Then
                        priceListDetDetailsControl.iscTextcode.Focus()
                    Else
                        priceListDetDetailsControl.dtpValidFrom.Focus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the detail save: the parent PriceList is saved first, and a False result cancels
    ''' the detail save; without a PriceListDets or its PriceList the save goes ahead.
    ''' </summary>
    Private Sub editButtonsCtrlPriceListDet_BeforeSave(sender As Object, e As CancelRoutedEventArgs) Handles editButtonsCtrlPriceListDet.BeforeSave
        Dim plDets = TryCast(DataContext, PriceListDets)
        If plDets Is Nothing = False AndAlso plDets.PriceList IsNot Nothing Then
            If plDets.PriceList.Save(False) = False Then
                e.Cancel = True
            End If
        End If
    End Sub


End Class
