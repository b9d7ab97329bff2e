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
End Class
