' Code-behind for a ribbon panel that, at runtime, collapses the ribbon's top row, closes its host
' window from the close command, forwards ribbon button clicks to the application by button name,
' and hides two window-opening buttons when licensing is inactive.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Controls.Ribbon
Imports Ixtelix.Windows.Tools

Public Class TopRibbonPanel

    ''' <summary>
    ''' Disable the Main-Ribbon Expander.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Ribbon_Loaded(sender As Object, e As RoutedEventArgs)
        If DesignerProperties.GetIsInDesignMode(Me) = False Then
            ' The ribbon's first visual child is assumed to be a Grid; its first row is given zero
            ' height.
            Dim g As Grid = Media.VisualTreeHelper.GetChild(CType(sender, DependencyObject), 0)
            If g IsNot Nothing Then
                g.RowDefinitions(0).Height = New GridLength(0)
            End If
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As RoutedEventArgs) Handles cmdClose.Click
        Dim wnd As Window = UIHelper.GetWindow(Me)
        wnd.Close()
    End Sub

    ''' <summary>A click on a button opens its window or runs its action (MainApp.MenuWindows, MenuActions).</summary>
    Private Sub RibbonButton_Click(sender As Object, e As RoutedEventArgs)
        ' OriginalSource is the element actually clicked, so only Button instances are forwarded,
        ' with their Name as the menu item key.
        Dim btn = TryCast(e.OriginalSource, Button)
        If btn IsNot Nothing Then MainApp.Instance.RunMenuItem(btn.Name)
    End Sub

    Private Sub TopRibbonControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim app As MainApp = TryCast(Me.DataContext, MainApp)
        ' When the DataContext is not a MainApp, both buttons stay visible.
        If app IsNot Nothing AndAlso app IsNot Nothing AndAlso (app.Application.LicensingManager.IsLicensingActive = False) Then
            cmdOpenUserDefWin.Visibility = Visibility.Collapsed
            cmdOpenLoginWin.Visibility = Visibility.Collapsed
        End If
    End Sub

End Class
