' Routes the edit button bar's New, Cancel, Save and Delete clicks to the AddressToursViewModel
' taken from DataContext. Every handler does nothing when the DataContext is another type.
Imports System.Windows.Input
Imports Ixtelix.Windows.Controls.Core

Public Class AddressToursControl

    Public ReadOnly Property AddressToursViewModel() As AddressToursViewModel
        Get
            Return TryCast(DataContext, AddressToursViewModel)
        End Get
    End Property

    Private Sub ctrlEditBtns_NewButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.NewButtonClick
        If AddressToursViewModel IsNot Nothing Then
            AddressToursViewModel.CreateNew()
            ' Focus() sets logical focus. Keyboard.Focus() also gives it keyboard focus, so typing
            ' goes straight into the new tour's field.
            TourMngmntControl.TourMngmntDet.iscTour.Focus()
            Keyboard.Focus(TourMngmntControl.TourMngmntDet.iscTour)
        End If
    End Sub

    Private Sub ctrlEditBtns_CancelButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.CancelButtonClick
        If AddressToursViewModel IsNot Nothing Then AddressToursViewModel.Cancel()
    End Sub

    Private Sub ctrlEditBtns_SaveButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.SaveButtonClick
        ' A failed Save sets e.Cancel to True, which reports the failure back to the button bar.
        If AddressToursViewModel IsNot Nothing Then e.Cancel = Not AddressToursViewModel.Save()
    End Sub

    Private Sub ctrlEditBtns_DeleteButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.DeleteButtonClick
        If AddressToursViewModel IsNot Nothing Then AddressToursViewModel.Delete()
    End Sub
End Class
