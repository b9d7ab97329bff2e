' Code-behind for a contact grid with a detail panel, which is enabled only while a contact is
' selected, and for the edit buttons' new, save and cancel events. Before a contact is saved, the
' address held by the Contacts data context is saved first, and a failed address save cancels the
' contact save.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.Address
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Public Class AddressContactControl
    Private ReadOnly Property CurrentContact As Contact
        Get
            ' Yields Nothing when no row is selected or the selected item is not a Contact, which
            ' disables the detail panel.
            Return TryCast(dgvContacts.SelectedItem, Contact)
        End Get
    End Property

    Private Sub dgvContacts_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles dgvContacts.SelectionChanged
        contactDet.IsEnabled = CurrentContact IsNot Nothing
    End Sub

    Private Sub AddressContactControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Sets the initial enabled state, since SelectionChanged may not have fired yet.
        contactDet.IsEnabled = CurrentContact IsNot Nothing
    End Sub

    Private Sub editButtonsCtrlContactDet_NewButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles editButtonsCtrlContactDet.NewButtonClick
        contactDet.iscSalutCode.Focus()
    End Sub

    Private Sub editButtonsCtrlContactDet_BeforeSave(sender As Object, e As CancelRoutedEventArgs) Handles editButtonsCtrlContactDet.BeforeSave
        Dim LEcontacts As Contacts = TryCast(DataContext, Contacts)
        ' The save goes ahead when there is no Contacts context or no address; only a failed
        ' address save cancels it.
        If LEcontacts IsNot Nothing AndAlso LEcontacts.Adr IsNot Nothing AndAlso Not LEcontacts.Adr.Save(False) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub editButtonsCtrlContactDet_CancelButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles editButtonsCtrlContactDet.CancelButtonClick
        If (CurrentContact IsNot Nothing) Then
            ' The boxes are only forced back to checked and never cleared.
            If CurrentContact.IsInvoiceContact Then contactDet.chkIsInvoiceContact.IsChecked = True
            If CurrentContact.IsLocationContact Then contactDet.chkIsLocationContact.IsChecked = True
        End If
    End Sub
End Class
