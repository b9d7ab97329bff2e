' Code-behind for the user login history search. Loading the screen clears the search box, the
' history grid and the not-found message. Pressing Enter or Tab, or picking an item, passes a
' login to the view model's SearchHistoryUser. The message is shown whenever DGUserHistory ends up
' empty.
Imports System.Windows
Imports System.Windows.Input

Public Class HistoryMainControl

  Public ReadOnly Property UserViewModel() As UserViewModel
    Get
      Return TryCast(DataContext, UserViewModel)
    End Get
  End Property

  Private Sub HistoryMainControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    If UserViewModel IsNot Nothing Then
      If tbNoFoundMsg.Visibility = System.Windows.Visibility.Visible Then
        tbNoFoundMsg.Visibility = System.Windows.Visibility.Hidden
      End If
      iscUserlogin.SearchText = String.Empty
      ' Clearing here stops the results of an earlier visit from showing before a new search.
      UserViewModel.DGUserHistory.Clear()
      iscUserlogin.Focus()
    End If
  End Sub

  Private Sub tbUserlogin_KeyDown(sender As Object, e As KeyEventArgs) Handles iscUserlogin.KeyDown
    If e.Key = Key.Enter Or e.Key = Key.Tab Then
      If UserViewModel IsNot Nothing Then
        Dim userlogin As String
        ' A selected user's login takes precedence over whatever text has been typed.
        If UserViewModel.SelectedUser IsNot Nothing Then
          userlogin = UserViewModel.SelectedUser.Login
        Else
          userlogin = iscUserlogin.SearchText
        End If
        UserViewModel.SearchHistoryUser(userlogin)
        ' The grid count after the search decides the message. An unknown login leaves it empty,
        ' so the message becomes visible.
        If UserViewModel.DGUserHistory.Count = 0 Then
          tbNoFoundMsg.Visibility = System.Windows.Visibility.Visible
          Return
        End If
        tbNoFoundMsg.Visibility = System.Windows.Visibility.Hidden
      End If
    End If
  End Sub

  Private Sub iscUserlogin_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscUserlogin.SelectedItemChanged
    If UserViewModel IsNot Nothing AndAlso Not iscUserlogin Is Nothing Then
      Dim userlogin As String
      If UserViewModel.SelectedUser IsNot Nothing Then
        userlogin = UserViewModel.SelectedUser.Login
      Else
        ' With no selected user, an empty login is searched, and the message then depends on what
        ' the search returns.
        userlogin = ""
      End If
      UserViewModel.SearchHistoryUser(userlogin)
      If UserViewModel.DGUserHistory.Count = 0 Then
        tbNoFoundMsg.Visibility = System.Windows.Visibility.Visible
        Return
      End If
      tbNoFoundMsg.Visibility = System.Windows.Visibility.Hidden
    End If
  End Sub

End Class
