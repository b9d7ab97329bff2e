' Code-behind for a view with two grids of waste data on tabs: `searchGrid` on tab 0 and
' `browserShowDeleted` on tab 1. Both grids read from a `WasteDataViewModel` taken from
' `DataContext`. Button states follow the active tab and the selection, so New and Delete work
' only on the first tab. New adds an item to `FilteredWasteDatas` and edits it in a modal window,
' then saves or cancels it. Delete opens a modal window for the selected row and afterwards
' requeries both the filtered list and `BalanceManager.WasteDatasDeleted`.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Api.Balance
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class WasteDataControl

    ''' <summary>
    ''' Gives Nothing when `DataContext` is not a `WasteDataViewModel`, and the handlers below use
    ''' it without a check, so a wrong context fails at the first click.
    ''' </summary>
    Private ReadOnly Property WasteDataViewModel As WasteDataViewModel
        Get
            Return TryCast(Me.DataContext, WasteDataViewModel)
        End Get
    End Property

    Private Sub WasteDataControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Both search panels start hidden, and `cmdBrowse_Click` is the only code here that shows
        ' them again.
        searchGrid.SearchPanel.Visibility = Windows.Visibility.Collapsed
        browserShowDeleted.SearchPanel.Visibility = Windows.Visibility.Collapsed
    End Sub

    Private Sub cmdBrowse_Click(sender As Object, e As RoutedEventArgs)

        ' Each grid's panel is flipped on its own, so a panel left in any state other than Visible
        ' or Collapsed is not changed.
        If searchGrid.SearchPanel.Visibility = Windows.Visibility.Collapsed Then
            searchGrid.SearchPanel.Visibility = Windows.Visibility.Visible
        ElseIf searchGrid.SearchPanel.Visibility = Windows.Visibility.Visible Then
            searchGrid.SearchPanel.Visibility = Windows.Visibility.Collapsed
        End If

        If browserShowDeleted.SearchPanel.Visibility = Windows.Visibility.Collapsed Then
            browserShowDeleted.SearchPanel.Visibility = Windows.Visibility.Visible
        ElseIf browserShowDeleted.SearchPanel.Visibility = Windows.Visibility.Visible Then
            browserShowDeleted.SearchPanel.Visibility = Windows.Visibility.Collapsed
        End If

    End Sub

    Private Sub btnNew_Click(sender As Object, e As RoutedEventArgs) Handles btnNew.Click

        ' The detail window edits the pending item created by `AddNew`, which stays pending until
        ' `Save` or `Cancel` below settles it.
        Dim win As New WasteDataDetailWindow
        win.DataContext = WasteDataViewModel.FilteredWasteDatas.AddNew()
        ' New, Delete and Close stay disabled until the dialog returns and the pending item is
        ' settled.
        btnNew.IsEnabled = False
        btnDelete.IsEnabled = False
        btnClose.IsEnabled = False

        ' `ShowDialog` returns a nullable Boolean, and a Nothing result counts as False here, so
        ' closing the window without a result cancels the new item.
        If win.ShowDialog Then

            UIServices.SetBusyState()
            WasteDataViewModel.FilteredWasteDatas.Save(False)

        Else

            UIServices.SetBusyState()
            WasteDataViewModel.FilteredWasteDatas.Cancel()
        End If

        btnNew.IsEnabled = True
        ' Delete comes back only if the first grid still has a selected row.
        btnDelete.IsEnabled = Not searchGrid.SelectedItem Is Nothing
        btnClose.IsEnabled = True
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As RoutedEventArgs) Handles btnDelete.Click

        Dim win As New WasteDataDeleteWindow
        win.Owner = UIHelper.GetWindow(Me)
        win.DataContext = searchGrid.SelectedItem
        win.ShowDialog()

        ' The requery runs whether or not the user confirmed, so both tabs reload after any delete
        ' dialog.
        UIServices.SetBusyState()
        WasteDataViewModel.FilteredWasteDatas.Requery()
        WasteDataViewModel.BalanceManager.WasteDatasDeleted.Requery()

        btnDelete.IsEnabled = Not searchGrid.SelectedItem Is Nothing
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        UIHelper.GetWindow(Me).Close()
    End Sub

    Private Sub searchGrid_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles searchGrid.SelectedItemChanged

        ' Delete is offered only on the first tab with a row selected, and it is disabled on every
        ' other tab.
        If tabGrids.SelectedIndex = 0 Then

            If Not searchGrid.SelectedItem Is Nothing Then
                btnDelete.IsEnabled = True
            Else
                btnDelete.IsEnabled = False
            End If

        Else
            btnDelete.IsEnabled = False

        End If

    End Sub

    Private Sub tabGrids_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles tabGrids.SelectionChanged

        ' The same rule as for selection applies, and New is also tied to the first tab.
        If tabGrids.SelectedIndex = 0 Then
            btnNew.IsEnabled = True
            btnDelete.IsEnabled = Not searchGrid.SelectedItem Is Nothing
        Else
            btnNew.IsEnabled = False
            btnDelete.IsEnabled = False
        End If

    End Sub

    Private Sub Grid_RowDoubleClick(sender As Object, e As RoutedEventArgs)

        ' A double-click opens the selected row of the grid on the current tab, and tab indexes
        ' other than 0 and 1 do nothing.
        If tabGrids.SelectedIndex = 0 Then

            If Not searchGrid.SelectedItem Is Nothing Then
                WasteDataViewModel.OpenObjWin(searchGrid.SelectedItem)
            End If

        ElseIf tabGrids.SelectedIndex = 1 Then

            If Not browserShowDeleted.SelectedItem Is Nothing Then
                WasteDataViewModel.OpenObjWin(browserShowDeleted.SelectedItem)
            End If

        End If

    End Sub
End Class
