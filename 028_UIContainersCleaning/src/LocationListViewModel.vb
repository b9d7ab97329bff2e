Imports Api.ContainersCleaning
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' Selection state of the location list: the tour whose stops are listed, the selected stop and
''' the selected load location of that stop. ContainerTrackingViewModel sets and mirrors these.
''' </summary>
Public Class LocationListViewModel
    Inherits ViewModelBase

    Private _SelectedTour As Tour
    Public Property SelectedTour As Tour
        Set(value As Tour)
            If Not Equals(_SelectedTour, value) Then
                _SelectedTour = value
                OnPropertyChanged(NameOf(SelectedTour))
                SelectedLocation = Nothing
            End If
        End Set
        Get
            Return _SelectedTour
        End Get
    End Property

    Private _SelectedLocation As ToursAdr
    Public Property SelectedLocation As ToursAdr
        Set(value As ToursAdr)
            If Not Equals(_SelectedLocation, value) Then
                _SelectedLocation = value
                OnPropertyChanged(NameOf(SelectedLocation))
                SelectedLoadLocation = Nothing
            End If
        End Set
        Get
            Return _SelectedLocation
        End Get
    End Property

    Private _SelectedLoadLocation As ToursAdr
    Public Property SelectedLoadLocation As ToursAdr
        Set(value As ToursAdr)
            If Not Equals(_SelectedLoadLocation, value) Then
                _SelectedLoadLocation = value
                OnPropertyChanged(NameOf(SelectedLoadLocation))
            End If
        End Set
        Get
            Return _SelectedLoadLocation
        End Get
    End Property

    Private _ShowAllAddresses As Boolean
    ''' <summary>
    ''' Also lists the inactive load locations of the selected tour's stops.
    ''' </summary>
    Public Property ShowAllAddresses As Boolean
        Set(value As Boolean)
            If _ShowAllAddresses <> value Then
                _ShowAllAddresses = value
                If SelectedTour IsNot Nothing Then SelectedTour.SetShowAddresses(value)
                OnPropertyChanged(NameOf(ShowAllAddresses))
                OnPropertyChanged(NameOf(SelectedLocation))
            End If
        End Set
        Get
            Return _ShowAllAddresses
        End Get
    End Property

End Class
