Imports System.Windows
Imports System.Windows.Controls
Imports Api.ContainersCleaning

''' <summary>
''' The stops of a tour and the load locations of the selected stop. DataContext is a
''' <see cref="LocationListViewModel"/>.
''' </summary>
Partial Public Class LocationListControl

    Public Event SelectedLocationChanged As RoutedEventHandler

    Public ReadOnly Property SelectedLocation As ToursAdr
        Get
            Return TryCast(lbLocations.SelectedItem, ToursAdr)
        End Get
    End Property

    Private Sub lbLocations_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles lbLocations.SelectionChanged
        RaiseEvent SelectedLocationChanged(Me, New RoutedEventArgs())
    End Sub

End Class
