' Binds the containers grid to the selected location's ContToAdrTours list.
Imports System.Windows

Partial Public Class LocationSortingControl

#Region "Methods"

    Private Sub CtrlLocations_SelectedLocationChanged(sender As Object, e As RoutedEventArgs)
        If ctrlLocations.SelectedLocation IsNot Nothing Then
            dgContainers.ItemsSource = ctrlLocations.SelectedLocation.ContToAdrTours
        Else
            ' No selection clears the grid instead of leaving stale rows.
            dgContainers.ItemsSource = Nothing
        End If
    End Sub

#End Region

End Class
