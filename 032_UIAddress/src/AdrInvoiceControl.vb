' Lists the current address's invoices and reloads them each time the control becomes visible.
' Double-clicking a row opens the invoice window filtered to that address, with the clicked
' invoice selected. The window's data context is driven by reflection, so it must expose
' ChangeItemsSource, FilterInfo and SelDoc.
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Api.Address

Public Class AdrInvoiceControl
    Private Sub DataGridRow_PreviewMouseDoubleClick(ByVal sender As Object, e As MouseButtonEventArgs)


        If dgAdrInvoice.SelectedItem IsNot Nothing Then
            Dim vm As AddressViewModel
            vm = TryCast(DataContext, AddressViewModel)
            If vm IsNot Nothing Then
                Dim win As Window = vm.App.WinService.OpenWindow("InvoiceWindow", Nothing, 0)

                ' Quotes in the key are doubled so they cannot end the filter literal, so the key
                ' ab'c becomes 'ab''c'.
                Dim LEdocHdrs As New Api.Invoice.DocHdrs(vm.App.InvoiceManager, $"[InvAddressKey] = '{$"{vm.CurrentAddress.Key}".Replace("'", "''")}'", Nothing)

                ' GetMethod and GetProperty return Nothing when the member is absent, so the
                ' chained call would then throw a NullReferenceException.
                win.DataContext.GetType().GetMethod("ChangeItemsSource").Invoke(win.DataContext, {LEdocHdrs})
                win.DataContext.GetType().GetProperty("FilterInfo").SetValue(win.DataContext, vm.CurrentAddress.AdrInfo)
                win.DataContext.GetType().GetProperty("SelDoc").SetValue(win.DataContext, dgAdrInvoice.SelectedItem)


            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows the invoices of the current address whenever the tab comes into view.
    ''' </summary>
    Private Sub AdrInvoiceControl_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        Dim vm = TryCast(DataContext, AddressViewModel)
        ' Returning while hidden means the query runs only when the tab is shown.
        If Not IsVisible OrElse vm Is Nothing OrElse vm.CurrentAddress Is Nothing Then Return
        dgAdrInvoice.ItemsSource = New Api.Invoice.DocHdrs(vm.App.InvoiceManager, $"[InvAddressKey] = '{vm.CurrentAddress.Key}'", Nothing)
    End Sub
End Class
