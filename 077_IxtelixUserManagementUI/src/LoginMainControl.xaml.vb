' Code-behind for the login view: it takes its view model from the DataContext and puts focus in
' the user box on load. It asks the view model to check the login against the hosting window when
' the start button is clicked. It re-evaluates the AD login state on every change to the user
' name.
Imports System.Windows.Controls
Imports System.ComponentModel
Imports System.Windows
Partial Public Class LoginMainControl
    Inherits System.Windows.Controls.UserControl

      Private ReadOnly Property LoginViewModel As LoginViewModel
#Region "[ Load View ]"
        Get
            Return TryCast(Me.DataContext, LoginViewModel)
        End Get
    End Property

    Private Sub LoginMainControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        tbUser.Focus()

    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdStart.Click
        Dim main As Window = Window.GetWindow(Me)
        ' A failed check returns focus to the user box so the name can be corrected at once.
        If (Not LoginViewModel.CheckLogin(main)) Then
            tbUser.Focus()
        End If


    End Sub

#End Region

    Private Sub tbUser_TextChanged(sender As Object, e As TextChangedEventArgs) Handles tbUser.TextChanged
        If Me.LoginViewModel IsNot Nothing Then
            ' FindIsADLogin runs first so that IsUserADLogin reflects the newly typed name before
            ' the password box is cleared.
            Me.LoginViewModel.FindIsADLogin()
            If (Not Me.LoginViewModel.IsUserADLogin) Then
                Me.pbUserPassword.Text = String.Empty
            End If
        End If
    End Sub

End Class
