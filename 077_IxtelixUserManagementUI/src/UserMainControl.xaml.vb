' Keeps the password box's reveal button in step with whether the user being edited is new. When
' the current record changes, a new user gets the reveal button, is flagged as having a changed
' password and has the confirmation masked. After Save or Cancel on an existing user, the button
' is hidden again.
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Controls.Core
Imports System.Windows
Imports System.Windows.Controls

Public Class UserMainControl
    Inherits Ixtelix.Windows.Controls.MainControl
    Public Sub New()
        InitializeComponent()
    End Sub
    Public ReadOnly Property UserViewModel As UserViewModel
        Get
            Return TryCast(DataContext, UserViewModel)
        End Get
    End Property
    Private Sub UserMainControl_CurrentChanged(sender As Object, e As RoutedEventArgs) Handles MyBase.CurrentChanged
        Dim User = DirectCast(Current, UMUser)
        If Not User Is Nothing Then
            If User.IsNew = True Then
                UserDetails.pbPassword.ShowButtonVisibility = Visibility.Visible
                ' Set only for new users; for existing users the flag is left as the view model
                ' holds it.
                UserViewModel.IsPasswordChanged = True
                UserDetails.pbConfirmPassword.ShowPassword = False
            Else
                UserDetails.pbPassword.ShowButtonVisibility = Visibility.Collapsed
            End If
            UserDetails.tbLogin.Focus()
        End If
    End Sub
    Private Sub UserMainControl_ButtonClick(sender As Object, e As ButtonClickRoutedEventArgs) Handles MyBase.ButtonClick
        If UserViewModel IsNot Nothing Then
            If UserViewModel.CurrentUser IsNot Nothing Then
                ' Other buttons leave the reveal button alone, and a new user keeps it visible
                ' even after Save or Cancel.
                If e.Button = ButtonType.Cancel OrElse e.Button = ButtonType.Save Then
                    If Not UserViewModel.CurrentUser.IsNew Then
                        UserDetails.pbPassword.ShowButtonVisibility = Visibility.Collapsed
                    End If
                End If
            End If
        End If
    End Sub

End Class
