' Restores the support window's saved size and position when it opens and saves them when it
' closes. A button click is dispatched to the application by the button's name.
Imports System.ComponentModel
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools

Partial Public Class SupportWindow
    Inherits UMWindowRights

    Private Sub SupportWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub SupportWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    ''' <summary>A click on a button opens its window or runs its action (MainApp.MenuWindows, MenuActions).</summary>
    Private Sub SupportButton_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ' The element that raised the click is checked, and a click from anything other than a
        ' Button is ignored.
        Dim btn = TryCast(e.OriginalSource, System.Windows.Controls.Button)
        ' The button's Name serves as the menu item key.
        If btn IsNot Nothing Then MainApp.Instance.RunMenuItem(btn.Name)
    End Sub

End Class
