' Refreshes address tours on the AddressToursViewModel in DataContext each time iscSamel raises
' BrowserOpening; any other DataContext value is ignored.
Imports Ixtelix.Api.AdrssTour
Imports Ixtelix.Windows.Controls
Imports System.Windows


Class TourMngmntDetailsControl

    Private Sub iscSamel_BrowserOpening(sender As Object, e As RoutedEventArgs) Handles iscSamel.BrowserOpening
        Dim orm As AddressToursViewModel = TryCast(DataContext, AddressToursViewModel)

        If IsNothing(orm) = False Then
            orm.RefreshAdrsTours()
        End If

    End Sub

End Class
