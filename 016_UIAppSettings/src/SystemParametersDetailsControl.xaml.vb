' Code-behind for a WPF details control whose data context may be a SystemParameter. Checking a
' dialog radio button sets the value-type combo box, and a change of that combo's selection
' enables or disables the password check box.
Imports Api.AppSettings
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools.FormControlTools
Imports UI.Common
Imports System.Windows
Imports System.Windows.Controls

Public Class SystemParametersDetailsControl

  ''' <summary>
  ''' Returns Nothing when the DataContext is not a SystemParameter.
  ''' </summary>
  Private ReadOnly Property Parameter() As SystemParameter
    Get
      Return TryCast(Me.DataContext, SystemParameter)
    End Get
  End Property

  Private Sub RadioButtonChecked(sender As Object, e As RoutedEventArgs)

    Dim rdb = TryCast(sender, RadioButton)

    If rdb IsNot Nothing Then

      ' Matching on the sender's Name lets one handler serve every dialog radio button.
      Select Case rdb.Name
        Case rdbPathDialog.Name
          cboValueType.SelectedValue = SystemParameter.ValueTypes.Picture
        Case rdbFileDialog.Name
          cboValueType.SelectedValue = SystemParameter.ValueTypes.Picture
        Case rdbPrinterDialog.Name
          cboValueType.SelectedValue = SystemParameter.ValueTypes.Picture
        Case rdbColorDialog.Name
          cboValueType.SelectedValue = SystemParameter.ValueTypes.Color
        Case rdbDateDialog.Name
          ' Keeps an existing MonthYear or FullDate choice and falls back to MonthYear otherwise.
          If Not Equals(cboValueType.SelectedValue, SystemParameter.ValueTypes.MonthYear) AndAlso Not Equals(cboValueType.SelectedValue, SystemParameter.ValueTypes.FullDate) Then
            cboValueType.SelectedValue = SystemParameter.ValueTypes.MonthYear
          End If
        Case rdbFontDialog.Name
          cboValueType.SelectedValue = SystemParameter.ValueTypes.Picture
      End Select

    End If

  End Sub

  Private Sub cboValueType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboValueType.SelectionChanged
    ' This tests position, not value, so reordering the combo's items changes which entry enables
    ' the check box.
    If cboValueType.SelectedIndex = 5 Then
      isPasswordChckBox.IsEnabled = True
    Else
      isPasswordChckBox.IsEnabled = False
    End If
  End Sub
End Class
