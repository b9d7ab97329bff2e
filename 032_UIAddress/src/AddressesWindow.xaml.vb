' Restores the window's saved size and position and tags it with a menu group and item. On closing
' it stores the current address key in settings, then tries to save customer notes and address
' tours, cancelling the close if a save does not succeed.
Imports System.ComponentModel
Imports System.Windows.Controls
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.ReportServer.UI
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports UI.Common

<RptButtonsSupport(True, "AddressWindowTitle", GetType(ResMngr))>
Public Class AddressesWindow

   Private Sub AddressesWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized

      WinStateSaver.Current.GetWindowSizeAndPosition(Me)

      Tag = $"1|{MenuStrings.MenuGrpBaseData}|{MenuStrings.MenuItmAddresses}"

   End Sub

   Private Sub AddressesWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

      WinStateSaver.Current.SetWindowSizeAndPosition(Me)

      Dim wndVM As AddressViewModel = DataContext

      If (wndVM.CurrentAddress IsNot Nothing) Then
         Settings.Default.LastSelectedAddress = wndVM.CurrentAddress.Key.ToString()
      End If


      ' Each save runs only while the close is still going ahead, so a failed notes save stops the
      ' close before the tour data is tried.
      If Not e.Cancel AndAlso (wndVM.CrmDmsViewModel.CustomerNotes IsNot Nothing) Then
         e.Cancel = Not DataUIHelper.TrySave(wndVM.CrmDmsViewModel.CustomerNotes, UIHelper.GetWindowTitle(Me), False, False, True)
      End If

      If Not e.Cancel AndAlso (wndVM.AddressToursViewModel.ToursAdrs IsNot Nothing) Then
         e.Cancel = Not DataUIHelper.TrySave(wndVM.AddressToursViewModel.ToursAdrs, UIHelper.GetWindowTitle(Me), False, False, True)
      End If

   End Sub
End Class
