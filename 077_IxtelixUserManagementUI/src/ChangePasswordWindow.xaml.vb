Imports System.Windows

''' <summary>
''' Asks for the user's current password before it or the login type may change; True as
''' DialogResult when the typed password equals Password.
''' </summary>
Public Class ChangePasswordWindow

    ''' <summary>
    ''' The stored password the typed one is compared with.
    ''' </summary>
    Public Property Password As String

    Private Sub cmdOk_Click(sender As Object, e As RoutedEventArgs) Handles cmdOk.Click
        If String.Equals(pbOldPassword.Text, Password) Then
            DialogResult = True
        Else
            MessageBox.Show(UserManagementStrings.MsgMismatchedPass, UserManagementStrings.TitleMismatchedPass, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

End Class
