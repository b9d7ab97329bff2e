' Reveals the favourite menu buttons in MenuFav when the control loads, and sends clicks on them
' to the application's menu runner. A button is matched to a favourite by its Name, so button
' names must equal the MenuItemKey values.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Public Class FavouritesControl
    Private Sub FavouritesControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The designer never reads favourites.
        If DesignerProperties.GetIsInDesignMode(Me) Then Return

        Dim m = TryCast(Me.DataContext, MainApp)

        If m IsNot Nothing Then
            For Each favorite In m.UserMenuFavorites
                For Each comp As UIElement In MenuFav.Children
                    Dim btn = TryCast(comp, Button)
                    If btn IsNot Nothing AndAlso btn.Name = favorite.MenuItemKey Then
                        btn.Visibility = Visibility.Visible
                        btn.Content = favorite.MenuItemName
                        ' Walks backward from the button to the nearest earlier TextBlock and
                        ' shows it too. For example, a button at index 5 with a TextBlock at index
                        ' 2 checks indexes 5, 4, 3 and 2, then reveals index 2.
                        For i = MenuFav.Children.IndexOf(btn) To 0 Step -1
                            If MenuFav.Children(i).GetType() = GetType(TextBlock) Then
                                MenuFav.Children(i).Visibility = Visibility.Visible
                                Exit For
                            End If
                        Next
                        ' After the first matching button, the scan of children stops for this
                        ' favourite.
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>A click on a button opens its window or runs its action (MainApp.MenuWindows, MenuActions).</summary>
    Private Sub MenuButton_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(e.OriginalSource, Button)
        ' Uses the shared MainApp.Instance, not the DataContext. A source that is not a Button
        ' does nothing.
        If btn IsNot Nothing Then MainApp.Instance.RunMenuItem(btn.Name)
    End Sub

End Class
