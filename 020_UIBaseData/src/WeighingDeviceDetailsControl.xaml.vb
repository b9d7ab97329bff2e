' Code-behind for a weighing device details view. The password box is synced by hand with the
' bound device's SQL password. Typing writes to the device, and each DataContext change loads the
' stored value back into the box. A test button asks the device for a connection error text and
' shows a warning with it, or a success message.
Imports Api.CashDesk
Imports Api.StationaryWeighing
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools

''' <summary>
''' Interaction logic for WeighingDeviceDetailsControl.xaml
''' </summary>
Partial Public Class WeighingDeviceDetailsControl

#Region "Properties"

  Private ReadOnly Property WeighingDevice As WeighingDevice
    Get
      Return TryCast(DataContext, WeighingDevice)
    End Get
  End Property

#End Region

#Region "Constructor"

#End Region

#Region "Private Methods"

  Private Sub pbxPassword_PasswordChanged(sender As Object, e As RoutedEventArgs) Handles pbxPassword.PasswordChanged
    If WeighingDevice IsNot Nothing Then
      WeighingDevice.SQLPassword = pbxPassword.Password
    End If
  End Sub

  ''' <summary>
  ''' Loads the stored password on every new DataContext. A missing password clears the box.
  ''' </summary>
  Private Sub WeighingDeviceDetailsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
    If WeighingDevice IsNot Nothing Then
      ' Setting Password raises PasswordChanged, so the handler above writes this value back and a
      ' Nothing password becomes an empty string.
      pbxPassword.Password = If(WeighingDevice.SQLPassword, String.Empty)
    End If
  End Sub

  Private Sub btnTestSql_Click(sender As Object, e As RoutedEventArgs) Handles btnTestSql.Click
    If WeighingDevice IsNot Nothing Then
      ' Signals busy before the synchronous connection check below.
      UIServices.SetBusyState()
      Dim msg = WeighingDevice.GetConectionError
      ' Empty or whitespace text counts as success; other text follows two line breaks in the
      ' warning.
      If Not String.IsNullOrWhiteSpace(msg) Then
        MessageBox.Show($"{BaseDataStrings.MsgSqlConnWrong} {vbNewLine} {vbNewLine} {msg}", BaseDataStrings.TitleSQLConnection, MessageBoxButton.OK, MessageBoxImage.Warning)
      Else
        MessageBox.Show(BaseDataStrings.MsgSglConnOk, BaseDataStrings.TitleSQLConnection, MessageBoxButton.OK, MessageBoxImage.Information)
      End If
    End If
  End Sub

#End Region

End Class
