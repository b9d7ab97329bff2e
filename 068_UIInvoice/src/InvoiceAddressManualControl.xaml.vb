' Code-behind for a manual invoice address entry control, whose delete button empties all eight
' address text boxes.
Imports System.Windows
Imports System.Windows.Controls

Public Class InvoiceAddressManualControl

    ''' <summary>
    ''' TryCast returns Nothing instead of throwing when DataContext is unset or holds another type,
    ''' so callers must check for Nothing.
    ''' </summary>
    Private ReadOnly Property InvoiceViewModel() As InvoiceViewModel
        Get
            Return TryCast(DataContext, InvoiceViewModel)
        End Get
    End Property

    Private Sub cmdDeleteAddress_Click(sender As Object, e As RoutedEventArgs) Handles cmdDeleteAddress.Click
        tbxName1.Text = ""
        tbxName2.Text = ""
        tbxName3.Text = ""
        tbxStreet.Text = ""
        tbxPOBox.Text = ""
        tbxPLZ.Text = ""
        tbxPlace.Text = ""
        tbxCountry.Text = ""
    End Sub

End Class
