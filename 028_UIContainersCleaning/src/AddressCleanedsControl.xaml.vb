' Shows the cleaned records for the address in the DataContext. When the DataContext changes, the
' control drops its cached address and manager and tells the containers-cleaning manager which
' address key is selected. It then binds the bcCleaned grid to the manager's CleanedsAdrsByAdrKey
' list. A wait cursor is shown while this happens.
Imports System.ComponentModel
Imports System.Windows

Public Class AddressCleanedsControl

    Private _address As Api.Address.Address
    Private ReadOnly Property Address As Api.Address.Address
        Get
            ' Cached until the next DataContext change. A DataContext of another type yields
            ' Nothing.
            If _address Is Nothing Then
                _address = TryCast(DataContext, Api.Address.Address)
            End If
            Return _address
        End Get
    End Property
    Private _contManager As Api.ContainersCleaning.ContainersCleaningManager
    Private ReadOnly Property ContManager As Api.ContainersCleaning.ContainersCleaningManager
        Get
            If _contManager Is Nothing Then
                _contManager = TryCast(Address.Manager.Application.ContainersCleaningManager,
                                       Api.ContainersCleaning.ContainersCleaningManager)
            End If
            Return _contManager
        End Get
    End Property

    Private ReadOnly Property CleanedAdrs As Api.ContainersCleaning.Cleaneds
        Get
            ' Returns Nothing unless both the address and its manager resolve. Otherwise it
            ' returns the list the grid is currently bound to.
            If Address Is Nothing Then Return Nothing
            If ContManager Is Nothing Then Return Nothing

            Return DirectCast(bcCleaned.ItemsSource, Api.ContainersCleaning.Cleaneds)
        End Get
    End Property


    Private Sub AddressCleanedsControl_DataContextChanged(sender As Object, e As Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged

        If DesignerProperties.GetIsInDesignMode(Me) Then Exit Sub
        ' The same object set again skips the reload.
        If Object.Equals(e.NewValue, e.OldValue) Then Exit Sub

        Ixtelix.Windows.Tools.UIHelper.SetWaitCursor()
        ' Clearing both caches makes the getters re-read from the new DataContext. Without this,
        ' the previous address and manager would stay in use.
        _address = Nothing
        _contManager = Nothing

        If Address IsNot Nothing Then
            ' The key is set before CleanedsAdrsByAdrKey is read, so the list is fetched after the
            ' selection changes. If the new DataContext is not an address, the grid keeps its
            ' previous items.
            ContManager.SelectedAdrKey = Address.Key
            bcCleaned.ItemsSource = ContManager.CleanedsAdrsByAdrKey
        End If

        Ixtelix.Windows.Tools.UIHelper.RemoveWaitCursor()
    End Sub

    Private Sub AddressCleanedsControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        bcCleaned.SearchPanel.Visibility = Visibility.Collapsed
    End Sub
End Class
