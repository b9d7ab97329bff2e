' Code-behind for a cash device details view, whose button passes the bound device to the
' application's window service to open a cash desk window.
Imports Api.CashDesk
Imports Ixtelix.Data

''' <summary>
''' Interaction logic for CashDeviceDetailsControl.xaml
''' </summary>
Partial Public Class CashDeviceDetailsControl

#Region "Properties"

  Private ReadOnly Property CashDevice As CashDevice
    Get
      ' Gives Nothing when the DataContext is not a CashDevice, so the click handler does nothing
      ' then.
      Return TryCast(DataContext, CashDevice)
    End Get
  End Property

#End Region

#Region "Private Methods"

  Private Sub btnCashDesk_Click(sender As Object, e As RoutedEventArgs) Handles btnCashDesk.Click
    If CashDevice IsNot Nothing Then CashDevice.Manager.Application.WinService.OpenWindow("CashDeskWindow", CashDevice, 0)
  End Sub

#End Region

End Class
