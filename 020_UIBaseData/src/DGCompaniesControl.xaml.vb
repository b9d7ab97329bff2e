' Code-behind for a company list. Its add button asks the bound client management view model to
' add a company. It then moves input to the first name box of the embedded company details
' control, so typing can begin at once.
Imports Ixtelix.Data
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' Interaction logic for DGCompaniesControl.xaml
''' </summary>
Partial Public Class DGCompaniesControl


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


  Private Sub btnAddCompany_Click(sender As Object, e As RoutedEventArgs) Handles btnAddCompany.Click
    If ViewModel IsNot Nothing Then
      ViewModel.AddCompany()
      ' Both focus calls target the same text box so it gets logical and keyboard focus together.
      CompanyDetailsCtrl.txtCompanyName1.Focus()
      Keyboard.Focus(CompanyDetailsCtrl.txtCompanyName1)
    End If
  End Sub

#End Region

End Class
