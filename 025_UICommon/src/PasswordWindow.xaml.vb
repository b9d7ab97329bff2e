' Modal password check. The caller sets Password to the expected value before showing the dialog.
' OK ends it with DialogResult True only when the typed text equals that value, and Cancel ends it
' with False.
Imports System.Windows
Imports Ixtelix.UserManagement.UI

''' <summary>
''' Interaction logic for PasswordWindow.xaml
''' </summary>
Public Class PasswordWindow
  Inherits UMWindowRights

#Region " Initialization "

  Public Sub New()
    Me.InitializeComponent()
  End Sub

#End Region

#Region " Public properties "

  Public Property Password As String

#End Region

#Region " Event Handlers "

  Private Sub PasswordWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' IsDefault makes the Enter key trigger btnOk without a mouse click.
    btnOk.IsDefault = True
    txtPassword.Focus()
  End Sub

  Private Sub btnOk_Click(sender As Object, e As RoutedEventArgs)

    If txtPassword.Password = Me.Password Then
      Me.DialogResult = True
      Me.Close()
    Else
      MessageBox.Show("Ungültiges Kennwort.", "Fehler", MessageBoxButton.OK, MessageBoxImage.Error)
      txtPassword.Focus()
      ' Selecting the rejected entry lets the next keystrokes replace it for another try.
      txtPassword.SelectAll()
    End If

  End Sub

  Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
    Me.DialogResult = False
    Me.Close()
  End Sub

#End Region

End Class
