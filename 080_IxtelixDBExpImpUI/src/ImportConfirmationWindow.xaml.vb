' Code-behind for the import confirmation dialog. Each button sets DialogResult before closing, so
' ShowDialog returns True for Import and False for Cancel.
Imports System.Windows

Partial Friend Class ImportConfirmationWindow
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub cmdImport_Click(sender As Object, e As RoutedEventArgs) Handles cmdImport.Click
        DialogResult = True
        Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As RoutedEventArgs) Handles cmdCancel.Click
        DialogResult = False
        Close()
    End Sub

End Class
