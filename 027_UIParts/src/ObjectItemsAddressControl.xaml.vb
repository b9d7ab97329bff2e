' Keeps the current object item's place and invoice contact keys in step with its chosen address
' keys: on each address selection change it stores the key of the first matching location or
' invoice contact, or clears it when the address key is empty or nothing matches. The view model
' comes from DataContext on load; before that, or if it is another type, the handlers do nothing.
Imports System.Windows
Imports System.Windows.Controls

Public Class ObjectItemsAddressControl
  Private ObjItmsViewModel As ObjectItemsViewModel

  Private Sub ObjectItemsAddressControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ObjItmsViewModel = TryCast(DataContext, ObjectItemsViewModel)

  End Sub

  Private Sub iscPlaceAdrKey_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscPlaceAdrKey.SelectedItemChanged
    If ObjItmsViewModel IsNot Nothing AndAlso ObjItmsViewModel.CurrentObjectItm IsNot Nothing Then
      If ObjItmsViewModel.CurrentObjectItm.PlaceAdrKey <> Guid.Empty Then
        ' Deferred query; Any and First each enumerate the contacts, and the And operator
        ' evaluates both conditions.
        Dim con = From s In ObjItmsViewModel.App.AddressManager.Contacts Where s.IsLocationContact And s.AdrKey = ObjItmsViewModel.CurrentObjectItm.PlaceAdrKey
        If con.Any Then
          ObjItmsViewModel.CurrentObjectItm.PlaceContactKey = con.First.Key
          Return
        End If
      End If
      ObjItmsViewModel.CurrentObjectItm.PlaceContactKey = Nothing
    End If
  End Sub

  Private Sub iscInvoiceAdrKey_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscInvoiceAdrKey.SelectedItemChanged
    If ObjItmsViewModel IsNot Nothing AndAlso ObjItmsViewModel.CurrentObjectItm IsNot Nothing Then
      If ObjItmsViewModel.CurrentObjectItm.InvoiceAdrKey <> Guid.Empty Then
        Dim con = From s In ObjItmsViewModel.App.AddressManager.Contacts Where s.IsInvoiceContact And s.AdrKey = ObjItmsViewModel.CurrentObjectItm.InvoiceAdrKey
        If con.Any Then
          ObjItmsViewModel.CurrentObjectItm.InvoiceContactKey = con.First.Key
          Return
        End If
      End If
      ObjItmsViewModel.CurrentObjectItm.InvoiceContactKey = Nothing
    End If
  End Sub

End Class
