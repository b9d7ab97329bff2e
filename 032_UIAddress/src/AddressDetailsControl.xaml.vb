' Keeps a postcode selector and a place selector in step, and writes the chosen entry's country
' into the current address of the view model bound as DataContext. A selection in either control
' copies that item and its search text into the other control. A shared flag stops the change
' event this raises from syncing back. Clearing either selection sets the country key to
' Guid.Empty.
Imports System.Windows

Public Class AddressDetailsControl

#Region "Members"
    ''' <summary>
    ''' Set while either handler runs, so the change event raised by assigning the other control's
    ''' SelectedItem returns at once.
    ''' </summary>
    Dim isInProgress As Boolean
#End Region

#Region "Props"

    Private ReadOnly Property AddressViewModel As AddressViewModel
        Get
            ' Nothing when the DataContext is unset or of another type, and then both handlers
            ' return without changing anything.
            Return TryCast(DataContext, AddressViewModel)
        End Get
    End Property

    Private ReadOnly Property CurrentAddress As Api.Address.Address
        Get
            Return AddressViewModel?.CurrentAddress
        End Get
    End Property

#End Region

#Region "Eventhandler"

    Private Sub iscZip_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscZip.SelectedItemChanged

        If CurrentAddress Is Nothing OrElse isInProgress Then
            Return
        Else
            isInProgress = True
        End If

        If iscZip.SelectedItem Is Nothing Then
            CurrentAddress.CountryKey = Guid.Empty
        Else
            iscPlace.SelectedItem = iscZip.SelectedItem
            iscPlace.SearchText = CType(iscZip.SelectedItem, Api.Address.Zip).Place
            CurrentAddress.CountryKey = CType(iscZip.SelectedItem, Api.Address.Zip).CountryKey
        End If

        ' Reads iscPlace after the sync so both handlers pass the same Zip; passes Nothing when
        ' the postcode is cleared, and TryCast gives Nothing when a non-Zip is selected.
        CurrentAddress.SetFullCountry(If(iscZip.SelectedItem Is Nothing, Nothing, TryCast(iscPlace.SelectedItem, Api.Address.Zip)))
        isInProgress = False

    End Sub

    Private Sub iscPlace_SelectedItemChanged(sender As Object, e As RoutedEventArgs) Handles iscPlace.SelectedItemChanged
        If CurrentAddress Is Nothing OrElse isInProgress Then
            Return
        Else
            isInProgress = True
        End If

        If iscPlace.SelectedItem Is Nothing Then
            CurrentAddress.CountryKey = Guid.Empty
        Else
            iscZip.SelectedItem = iscPlace.SelectedItem
            iscZip.SearchText = CType(iscPlace.SelectedItem, Api.Address.Zip).ZipCode
            iscPlace.SearchText = CType(iscPlace.SelectedItem, Api.Address.Zip).Place
            CurrentAddress.CountryKey = CType(iscPlace.SelectedItem, Api.Address.Zip).CountryKey
        End If

        ' When the place is cleared, TryCast already yields Nothing, so no separate check is
        ' needed.
        CurrentAddress.SetFullCountry(TryCast(iscPlace.SelectedItem, Api.Address.Zip))
        isInProgress = False

    End Sub


#End Region


End Class
