Imports Api.Disposition
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for ClientManagementControl.xaml
''' </summary>
Partial Public Class ClientManagementControl
    Inherits UserControl


#Region "Properties"

    ''' <summary>
    ''' Returns View Model
    ''' </summary>
    Private ReadOnly Property ClientManagementViewModel As ClientManagementViewModel
	
		Get
			' Nothing when DataContext is another type; saving then writes no logo.
			Return TryCast(DataContext, ClientManagementViewModel)
		End Get
	End Property

#End Region

    Private Sub ctrlEditBtns_SaveButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.SaveButtonClick
        If ClientManagementViewModel IsNot Nothing Then
            ' The logo is written only for a company that is not new. DirectCast throws if
            ' SelCompany is not a DataRowObject.
            If ClientManagementViewModel.SelCompany IsNot Nothing AndAlso DirectCast(ClientManagementViewModel.SelCompany, DataRowObject).IsNew = False Then

                ClientManagementViewModel.SelCompany.CompanyLogoWrite(ClientManagementViewModel.SelCompanyLogo)

            End If

        End If
    End Sub

    ''' <summary>
    ''' New adds a company (AddCompany keeps a single unsaved one).
    ''' </summary>
    Private Sub ctrlEditBtns_NewData(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.NewButtonClick
        If ClientManagementViewModel Is Nothing Then Return
        ClientManagementViewModel.AddCompany()
    End Sub

    ''' <summary>
    ''' Save stores the companies and the selected company's financial years.
    ''' </summary>
    Private Sub ctrlEditBtns_SaveData(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.SaveButtonClick
        Dim vm As ClientManagementViewModel = ClientManagementViewModel
        If vm Is Nothing Then Return
        e.Cancel = Not vm.BaseDataManager.Companies.Save() OrElse (vm.SelCompany IsNot Nothing AndAlso Not vm.SelCompany.FinYears.Save())
    End Sub

    ''' <summary>
    ''' Cancel drops the unsaved changes of companies and the selected company's years.
    ''' </summary>
    Private Sub ctrlEditBtns_CancelData(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.CancelButtonClick
        Dim vm As ClientManagementViewModel = ClientManagementViewModel
        If vm Is Nothing Then Return
        If vm.SelCompany IsNot Nothing Then vm.SelCompany.FinYears.Cancel()
        vm.BaseDataManager.Companies.Cancel()
        If vm.SelCompany IsNot Nothing AndAlso vm.SelCompany.IsNew Then vm.SelCompany = Nothing
    End Sub

    ''' <summary>
    ''' Delete removes the selected company through the view model's command (refused while it
    ''' has financial years).
    ''' </summary>
    Private Sub ctrlEditBtns_DeleteData(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditBtns.DeleteButtonClick
        Dim vm As ClientManagementViewModel = ClientManagementViewModel
        If vm IsNot Nothing AndAlso vm.RemoveCompanyCommand.CanExecute(Nothing) Then vm.RemoveCompanyCommand.Execute(Nothing)
    End Sub

End Class
