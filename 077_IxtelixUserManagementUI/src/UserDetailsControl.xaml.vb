' Code-behind for the user details form, keeping the password boxes, the AD account selector and
' the company grid in step with the UserViewModel from the DataContext. Toggling the AD checkbox
' swaps which inputs are enabled, and for new or edited users it clears or carries over the
' password fields. The IsPasswordChanged flag gates a ChangePasswordWindow, which appears before
' password typing or an AD switch on an existing user. Company checkboxes push their row into
' SelectedCompany before the view model applies the selection.
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.UserManagement.Api
Imports System.Windows
Public Class UserDetailsControl
    Public Sub New()
        InitializeComponent()
    End Sub

    Private WithEvents chbCompanies As System.Windows.Controls.CheckBox

    ''' <summary>
    ''' Yields Nothing whenever the DataContext is not a UserViewModel, which is why the handlers
    ''' test it before use.
    ''' </summary>
    Public ReadOnly Property UserViewModel As UserViewModel
#Region "[ Load View ]"
        Get
            Return TryCast(Me.DataContext, UserViewModel)
        End Get
    End Property
#End Region

    Private Sub UserDetailsControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.tbLogin.Focus()
    End Sub
    Private Sub chbActiveDir_Checked(sender As Object, e As RoutedEventArgs) Handles chbActiveDir.Checked
        Me.pbPassword.IsEnabled = False
        Me.pbConfirmPassword.IsEnabled = False
        Me.iscActiveDir.IsEnabled = True
        Me.pbPassword.ShowButtonVisibility = Visibility.Collapsed
        ' For a new or edited user, switching to AD wipes the typed password and confirmation and
        ' resets IsPasswordChanged, so the next keystroke in pbPassword would again open the
        ' confirmation dialog.
        If (Me.UserViewModel?.CurrentUser IsNot Nothing) Then
            If (Me.UserViewModel.CurrentUser.IsNew OrElse Me.UserViewModel.CurrentUser.HasChanges) Then
                If (Me.UserViewModel.IsPasswordChanged) Then Me.UserViewModel.IsPasswordChanged = False
                Me.UserViewModel.CurrentUser.Password = String.Empty
                Me.UserViewModel.ConfirmPass = String.Empty
            End If

        End If

    End Sub
    ''' <summary>
    ''' Leaving AD login drops the chosen AD account and disables the selector before the password
    ''' fields are restored.
    ''' </summary>
    Private Sub chbActiveDir_Unchecked(sender As Object, e As RoutedEventArgs) Handles chbActiveDir.Unchecked
        Me.pbPassword.IsEnabled = True
        Me.pbConfirmPassword.IsEnabled = True

        If (Me.UserViewModel?.CurrentUser IsNot Nothing) Then
            Me.UserViewModel.CurrentUser.ADLogin = String.Empty
        End If
        Me.iscActiveDir.IsEnabled = False
        If (Me.UserViewModel?.CurrentUser IsNot Nothing) Then
            If (Me.UserViewModel.CurrentUser.IsNew OrElse Me.UserViewModel.CurrentUser.HasChanges) Then
                Me.pbConfirmPassword.Text = Me.UserViewModel.CurrentUser.Password
                ' Marking the password as changed here lets later keystrokes in pbPassword go
                ' straight through instead of opening ChangePasswordWindow.
                If Not Me.UserViewModel.IsPasswordChanged Then
                    Me.UserViewModel.IsPasswordChanged = True
                    Me.pbConfirmPassword.ShowPassword = False
                    Me.pbPassword.ShowButtonVisibility = Visibility.Visible

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The company grid is editable only while chbMandant is checked.
    ''' </summary>
    Private Sub chbMandant_Checked(sender As Object, e As RoutedEventArgs) Handles chbMandant.Checked
        Me.dg_Companies.IsEnabled = True
    End Sub
    Private Sub chbMandant_Unchecked(sender As Object, e As RoutedEventArgs) Handles chbMandant.Unchecked
        Me.dg_Companies.IsEnabled = False
    End Sub

    Private Sub chbCompanies_Checked(sender As Object, e As RoutedEventArgs) Handles chbCompanies.Checked
        Me.ChangedCheckBox(sender)
    End Sub

    Private Sub chbCompanies_UnChecked(sender As Object, e As RoutedEventArgs) Handles chbCompanies.Unchecked
        Me.ChangedCheckBox(sender)
    End Sub

    ''' <summary>
    ''' Acts only on a CheckBox whose DataContext is an IUMRow; any other sender is ignored.
    ''' </summary>
    Private Sub ChangedCheckBox(ByVal sender As Object)
        'get sender source checkbox
        If TypeOf (sender) Is CheckBox AndAlso CType(sender, CheckBox).DataContext IsNot Nothing AndAlso
           TypeOf (CType(sender, CheckBox).DataContext) Is IUMRow Then
            If Me.UserViewModel IsNot Nothing Then
                ' The box's row is the company whose access changed, also when the row was not selected.
                Me.UserViewModel.SelectedCompany = CType(CType(sender, CheckBox).DataContext, IUMRow)
                ' The row is assigned before ChangeSelectionCompany is called, so the call runs
                ' with the clicked row selected.
                Me.UserViewModel.ChangeSelectionCompany()
            End If

        End If
    End Sub
   
    Private Sub iscActiveDir_SelectedValueChanged(sender As Object, e As RoutedEventArgs) Handles iscActiveDir.SelectedValueChanged
        If (Me.UserViewModel?.CurrentUser IsNot Nothing) Then
            If (Me.UserViewModel.CurrentUser.IsNew OrElse Me.UserViewModel.CurrentUser.HasChanges) Then
                If (Me.UserViewModel.CurrentUser.IsADLogin AndAlso
                   Me.iscActiveDir.SelectedValue IsNot Nothing) Then
                    Me.UserViewModel.SelectedADUser = CType(Me.iscActiveDir.SelectedItem, ADUser)
                    ' The AD account's SamAccountName fills Login only when Login is blank; a
                    ' login already typed is kept.
                    If (Me.UserViewModel.SelectedADUser IsNot Nothing AndAlso
                       String.IsNullOrWhiteSpace(Me.UserViewModel.CurrentUser.Login)) Then
                        Me.UserViewModel.CurrentUser.Login = Me.UserViewModel.SelectedADUser.SamAccountName
                    End If
                    ' SelectedADUser holds the chosen item only for this step and is cleared
                    ' afterwards.
                    Me.UserViewModel.SelectedADUser = Nothing
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The first keystroke for an unchanged password is swallowed, keeping the character out of the
    ''' box, and ChangePasswordWindow opens seeded with the stored CurrentUserPassword instead.
    ''' </summary>
    Private Sub pbPassword_PreviewTextInput(sender As Object, e As TextCompositionEventArgs) Handles pbPassword.PreviewTextInput
        If (Me.UserViewModel IsNot Nothing AndAlso Me.UserViewModel.CurrentUser IsNot Nothing AndAlso
            Not Me.UserViewModel.IsPasswordChanged) Then
            e.Handled = True
            Dim psd As New ChangePasswordWindow() With {
                .DataContext = Me.UserViewModel,
                .Password = Me.UserViewModel.CurrentUserPassword
            }
            If (psd.ShowDialog().GetValueOrDefault()) Then
                ' Confirming marks the password as changed, so later keystrokes are typed
                ' normally, and empties both boxes so the new password is entered from scratch.
                Me.UserViewModel.IsPasswordChanged = True
                Me.UserViewModel.ConfirmPass = String.Empty
                Me.UserViewModel.CurrentUser.Password = String.Empty
                Me.pbPassword.ShowButtonVisibility = Visibility.Visible
                Me.pbConfirmPassword.ShowPassword = False
            Else
                ' Cancelling puts the stored password back and keeps the reveal button hidden.
                Me.UserViewModel.CurrentUser.Password = Me.UserViewModel.CurrentUserPassword
                Me.pbPassword.ShowButtonVisibility = Visibility.Collapsed
            End If
        End If
    End Sub


    ''' <summary>
    ''' The preview event runs before the checkbox toggles, so for an existing user with a
    ''' non-empty, unchanged password the switch is first confirmed through ChangePasswordWindow.
    ''' </summary>
    Private Sub chbActiveDir_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles chbActiveDir.PreviewMouseLeftButtonDown

        If Me.UserViewModel IsNot Nothing Then
            If (Me.UserViewModel?.CurrentUser IsNot Nothing AndAlso
               Not Me.UserViewModel.CurrentUser.IsNew AndAlso
               Not String.IsNullOrWhiteSpace(Me.UserViewModel.CurrentUser.Password) AndAlso
               Not Me.UserViewModel.IsPasswordChanged) Then
                Dim psd As New ChangePasswordWindow() With {
                        .DataContext = Me.UserViewModel,
                        .Password = Me.UserViewModel.CurrentUserPassword
                    }
                If (psd.ShowDialog().GetValueOrDefault()) Then
                    Me.UserViewModel.IsPasswordChanged = True
                    Me.UserViewModel.CurrentUser.IsADLogin = True
                Else
                    Me.UserViewModel.CurrentUser.Password = Me.UserViewModel.CurrentUserPassword
                    Me.pbConfirmPassword.Visibility = Visibility.Visible
                    Me.UserViewModel.CurrentUser.IsADLogin = False
                    ' Marking the click as handled on cancel stops it from reaching the checkbox,
                    ' so the box keeps its state while IsADLogin stays False.
                    e.Handled = True
                End If
            End If
        End If
    End Sub


End Class
