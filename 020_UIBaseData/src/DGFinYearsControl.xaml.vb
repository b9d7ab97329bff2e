' Code-behind for a financial years list. Its add button asks the bound client management view
' model to add a year. It then moves input to the year begin picker of the embedded year details
' control, ready for entry.
Imports Ixtelix.Data
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' Interaction logic for DGFinYearsControl.xaml
''' </summary>
Partial Public Class DGFinYearsControl


#Region "Properties"

  Private ReadOnly Property ViewModel As ClientManagementViewModel
    Get
      Return TryCast(DataContext, ClientManagementViewModel)
    End Get
  End Property

#End Region

#Region "Constructor"

#End Region

#Region "Private Methods"


  Private Sub btnAddFinYear_Click(sender As Object, e As RoutedEventArgs) Handles btnAddFinYear.Click
    If ViewModel IsNot Nothing Then
      ViewModel.AddFinYear()
      ' Both focus calls target the same picker so it gets logical and keyboard focus together.
      YearDetailsCtrl.dtpYearBegin.Focus()
      Keyboard.Focus(YearDetailsCtrl.dtpYearBegin)
    End If
  End Sub

#End Region

End Class
