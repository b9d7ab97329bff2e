' Moves keyboard focus via iscRentalPeriod when the control loads or the rental checkbox gets
' checked, both handlers sharing one helper.
Imports System.Windows

Public Class ObjectItemsRentControl
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        '' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

#Region " Events "

    Private Sub chkRentalYN_Checked(sender As Object, e As RoutedEventArgs) Handles chkRentalYN.Checked
        Call SetFocusFirst()
    End Sub

    Private Sub ObjectItemsRentControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call SetFocusFirst()
    End Sub

#End Region

#Region " Procedures "

    Private Sub SetFocusFirst()

        ' IsChecked is nullable, and Nothing counts as false here, so focus moves only when the
        ' box is really checked.
        If chkRentalYN.IsChecked Then iscRentalPeriod.MoveFocus(New System.Windows.Input.TraversalRequest(System.Windows.Input.FocusNavigationDirection.Next))

    End Sub

#End Region

End Class
